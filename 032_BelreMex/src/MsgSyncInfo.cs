/*
 * Defines a protobuf-net message for one sync entry: two flags, a server type, a list of
 * MsgFtpServer entries and a list of MsgSyncFile entries, under tags 32 to 36. MsgAnywriteSignInfo
 * holds a list of these. The whole tree is written as nested messages inside that one outer
 * message.
 */
using System;
using System.Collections.Generic;
using BelreMex.Properties;
using System.ComponentModel;

using ProtoBuf;

#pragma warning disable CS1591, CS0612, CS3021
namespace BelreMex
{
    [global::System.Serializable, ProtoContract(Name = @"MsgSyncInfo")]
    public class MsgSyncInfo : global::ProtoBuf.IExtensible
    {
        /// <summary>
        /// False is the default and is not written, so only a true flag reaches the wire.
        /// </summary>
        private bool _SyncFlag = false;
        [global::ProtoBuf.ProtoMember(32, IsRequired = false, Name = @"SyncFlag", DataFormat = global::ProtoBuf.DataFormat.Default), global::System.ComponentModel.DefaultValue(default(bool))]
        public bool SyncFlag
        {
            get { return _SyncFlag; }
            set { _SyncFlag = value; }
        }

        private bool _TiffFlag = false;
        [global::ProtoBuf.ProtoMember(33, IsRequired = false, Name = @"TiffFlag", DataFormat = global::ProtoBuf.DataFormat.Default), global::System.ComponentModel.DefaultValue(default(bool))]
        public bool TiffFlag
        {
            get { return _TiffFlag; }
            set { _TiffFlag = value; }
        }

        /// <summary>
        /// Starts at MsgServerType.FTP, and the matching DefaultValue keeps that value across a
        /// round trip. Nothing links it to the FtpServer list, which may be empty whatever type is
        /// set.
        /// </summary>
        private MsgServerType _ServerType = MsgServerType.FTP;
        [global::ProtoBuf.ProtoMember(34, IsRequired = false, Name = @"ServerType", DataFormat = global::ProtoBuf.DataFormat.TwosComplement), global::System.ComponentModel.DefaultValue(MsgServerType.FTP)]
        public MsgServerType ServerType
        {
            get { return _ServerType; }
            set { _ServerType = value; }
        }

        /// <summary>
        /// A read-only list that is never null. Deserialization adds one MsgFtpServer for each
        /// incoming field 35 entry.
        /// </summary>
        private readonly global::System.Collections.Generic.List<MsgFtpServer> _FtpServer = new global::System.Collections.Generic.List<MsgFtpServer>();

        [global::ProtoBuf.ProtoMember(35, Name = @"FtpServer", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public global::System.Collections.Generic.List<MsgFtpServer> FtpServer
        {
            get { return _FtpServer; }
        }


        private readonly global::System.Collections.Generic.List<MsgSyncFile> _SyncFile = new global::System.Collections.Generic.List<MsgSyncFile>();

        [global::ProtoBuf.ProtoMember(36, Name = @"SyncFile", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public global::System.Collections.Generic.List<MsgSyncFile> SyncFile
        {
            get { return _SyncFile; }
        }

        /// <summary>
        /// Holds fields from the wire that this class does not recognize.
        /// </summary>
        private global::ProtoBuf.IExtension extensionObject;

        global::ProtoBuf.IExtension global::ProtoBuf.IExtensible.GetExtensionObject(bool createIfMissing)
        { return global::ProtoBuf.Extensible.GetExtensionObject(ref extensionObject, createIfMissing); }
    }
}
