/*
 * Defines a protobuf-net message with three members, a required byte array tagged 11 and two
 * optional strings tagged 12 and 13, plus the extension storage protobuf-net uses for extra
 * fields.
 */
using System;

namespace BelreMex
{
    #region Designer generated code
    using System;
    using System.ComponentModel;
    using ProtoBuf;


    /// <summary>

    /// Class for holding additional info about PDF sign

    /// </summary>
    [global::System.Serializable, ProtoBuf.ProtoContract(Name = "MsgDataSignInfo")]
    public class MsgDataSignInfo : ProtoBuf.IExtensible
    {
        private string _encPhoto = "";

        private string _extInfo = "";

        private byte[] _encData;

        private ProtoBuf.IExtension extensionObject;

        /// <summary>
        /// Lets protobuf-net store and fetch extension data in extensionObject, creating it only
        /// when createIfMissing is true.
        /// </summary>
        ProtoBuf.IExtension ProtoBuf.IExtensible.GetExtensionObject(bool createIfMissing)
        {
            return ProtoBuf.Extensible.GetExtensionObject(ref extensionObject, createIfMissing);
        }

        /// <summary>
        /// Marked required yet given no initializer, so it stays null until set.
        /// </summary>
        [global::ProtoBuf.ProtoMember(11, IsRequired = true, Name = "encData", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public byte[] encData
        {
            get { return _encData; }
            set { _encData = value; }
        }


        /// <summary>
        /// The field initializer matches the declared default of an empty string, so a fresh
        /// instance already holds the value protobuf-net treats as the default.
        /// </summary>
        [DefaultValue("")]
        [global::ProtoBuf.ProtoMember(12, IsRequired = false, Name = "encPhoto", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string encPhoto
        {
            get { return _encPhoto; }
            set { _encPhoto = value; }
        }


        [global::ProtoBuf.ProtoMember(13, IsRequired = false, Name = "extInfo", DataFormat = global::ProtoBuf.DataFormat.Default)]
        [DefaultValue("")]
        public string extInfo
        {
            get { return _extInfo; }
            set { _extInfo = value; }


        }
    }
}
#endregion
