/*
 * Defines a protobuf-net message with the connection details for one FTP server: host, port, user,
 * password and path, under tags 48 to 52. MsgSyncInfo keeps a list of these. Each member defaults
 * to an empty string or 0, and a member still at its default is left out when written.
 */
using System;
using System.IO;
using BelreMex.Properties;
using System.ComponentModel;

using ProtoBuf;

#pragma warning disable CS1591, CS0612, CS3021
namespace BelreMex
{
    [global::System.Serializable, ProtoContract(Name = @"MsgFtpServer")]
    public class MsgFtpServer : global::ProtoBuf.IExtensible
    {
        private string _Host = "";
        [global::System.ComponentModel.DefaultValue("")]
        [global::ProtoBuf.ProtoMember(48, IsRequired = false, Name = @"Host", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string Host
        {
            get { return _Host; }
            set { _Host = value; }
        }

        /// <summary>
        /// Written as a varint. Because 0 is the default and is not written, a reader cannot tell
        /// an explicit 0 from a missing port. There is no range check, so a value outside 0 to
        /// 65535 is stored as given.
        /// </summary>
        private int _Port = 0;
        [global::ProtoBuf.ProtoMember(49, IsRequired = false, Name = @"Port", DataFormat = global::ProtoBuf.DataFormat.TwosComplement), global::System.ComponentModel.DefaultValue(default(int))]
        public int Port
        {
            get { return _Port; }
            set { _Port = value; }
        }

        private string _User = "";
        [global::System.ComponentModel.DefaultValue("")]
        [global::ProtoBuf.ProtoMember(50, IsRequired = false, Name = @"User", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string User
        {
            get { return _User; }
            set { _User = value; }
        }

        private string _Passwd = "";
        [global::System.ComponentModel.DefaultValue("")]
        [global::ProtoBuf.ProtoMember(51, IsRequired = false, Name = @"Passwd", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string Passwd
        {
            get { return _Passwd; }
            set { _Passwd = value; }
        }

        /// <summary>
        /// Stored exactly as given. Nothing here joins it with Host or checks its separators.
        /// </summary>
        private string _Path = "";
        [global::System.ComponentModel.DefaultValue("")]
        [global::ProtoBuf.ProtoMember(52, IsRequired = false, Name = @"Path", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string Path
        {
            get { return _Path; }
            set { _Path = value; }
        }

        /// <summary>
        /// Keeps fields with tags not declared here, so they are written back unchanged.
        /// </summary>
        private global::ProtoBuf.IExtension extensionObject;

        global::ProtoBuf.IExtension global::ProtoBuf.IExtensible.GetExtensionObject(bool createIfMissing)
        { return global::ProtoBuf.Extensible.GetExtensionObject(ref extensionObject, createIfMissing); }
    }
}
