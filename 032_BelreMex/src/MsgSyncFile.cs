/*
 * Defines a protobuf-net message that names files together with one path: a repeated list of names
 * under tag 53 and a path string under tag 54. MsgSyncInfo carries a list of these.
 */
using System;
using System.Collections.Generic;
using BelreMex.Properties;
using System.ComponentModel;

using ProtoBuf;

#pragma warning disable CS1591, CS0612, CS3021
namespace BelreMex
{
    [global::System.Serializable, ProtoContract(Name = @"MsgSyncFile")]
    public class MsgSyncFile : global::ProtoBuf.IExtensible
    {
        /// <summary>
        /// Never null. Each name in repeated field 53 is appended on read, and an empty list writes
        /// nothing.
        /// </summary>
        private readonly global::System.Collections.Generic.List<string> _nameList = new global::System.Collections.Generic.List<string>();

        [global::ProtoBuf.ProtoMember(53, Name = @"nameList", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public global::System.Collections.Generic.List<string> nameList
        {
            get { return _nameList; }
        }

        /// <summary>
        /// Empty by default, and omitted when empty.
        /// </summary>
        private string _path = "";
        [global::System.ComponentModel.DefaultValue("")]
        [global::ProtoBuf.ProtoMember(54, IsRequired = false, Name = @"path", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string path
        {
            get { return _path; }
            set { _path = value; }
        }

        private global::ProtoBuf.IExtension extensionObject;

        global::ProtoBuf.IExtension global::ProtoBuf.IExtensible.GetExtensionObject(bool createIfMissing)
        { return global::ProtoBuf.Extensible.GetExtensionObject(ref extensionObject, createIfMissing); }

    }
}
