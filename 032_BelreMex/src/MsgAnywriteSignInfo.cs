/*
 * Defines a protobuf-net message that carries document bytes together with sync and merge
 * instructions. It holds one pdfData payload, a repeated dataSource of byte arrays, a document
 * type, three strings, and nested lists of MsgSyncInfo and MsgPDFMergeInfo messages. Serializing
 * writes each member under its ProtoMember tag, 20 to 27, with the nested messages written inside
 * it. Deserializing fills the same members back and appends to the read-only lists. Fields with
 * tags that are not declared here are kept in extensionObject, so they survive a round trip.
 */
using System;
using System.Collections.Generic;
using BelreMex.Properties;
using System.ComponentModel;

using ProtoBuf;

#pragma warning disable CS1591, CS0612, CS3021
namespace BelreMex
{
    [global::System.Serializable, ProtoContract(Name = @"MsgAnywriteSignInfo")]
    public class MsgAnywriteSignInfo : global::ProtoBuf.IExtensible
    {
        /// <summary>
        /// Null by default, and a null array is not written. A message with no PDF bytes therefore
        /// has no field 21 on the wire.
        /// </summary>
        private byte[] _pdfData = null;
        [global::ProtoBuf.ProtoMember(21, IsRequired = false, Name = @"pdfData", DataFormat = global::ProtoBuf.DataFormat.Default), global::System.ComponentModel.DefaultValue(null)]
        public byte[] pdfData
        {
            get { return _pdfData; }
            set { _pdfData = value; }
        }

        /// <summary>
        /// Read-only and created up front, so the getter never returns null. On read, each incoming
        /// element of repeated field 20 is added to this list.
        /// </summary>
        private readonly global::System.Collections.Generic.List<byte[]> _dataSource = new global::System.Collections.Generic.List<byte[]>();

        [global::ProtoBuf.ProtoMember(20, Name = @"dataSource", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public global::System.Collections.Generic.List<byte[]> dataSource
        {
            get { return _dataSource; }
        }


        /// <summary>
        /// The initializer and DefaultValue must stay equal. A value equal to DefaultValue is
        /// skipped on write, and a reader that finds no field 22 keeps the initializer. If the two
        /// differed, a PDF value would come back as the initializer.
        /// </summary>
        private MsgDocumentType _docType = MsgDocumentType.PDF;
        [global::ProtoBuf.ProtoMember(22, IsRequired = false, Name = @"docType", DataFormat = global::ProtoBuf.DataFormat.TwosComplement), global::System.ComponentModel.DefaultValue(MsgDocumentType.PDF)]
        public MsgDocumentType docType
        {
            get { return _docType; }
            set { _docType = value; }
        }

        /// <summary>
        /// The same rule covers the strings: an empty value is not written and reads back as "",
        /// never null.
        /// </summary>
        private string _extNote = "";

        [global::System.ComponentModel.DefaultValue("")]
        [global::ProtoBuf.ProtoMember(23, IsRequired = false, Name = @"extNote", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string extNote
        {
            get { return _extNote; }
            set { _extNote = value; }
        }
        private string _woNo = "";

        [global::System.ComponentModel.DefaultValue("")]
        [global::ProtoBuf.ProtoMember(24, IsRequired = false, Name = @"woNo", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string woNo
        {
            get { return _woNo; }
            set { _woNo = value; }
        }
        private string _inputPdfPath = "";
        [global::System.ComponentModel.DefaultValue("")]
        [global::ProtoBuf.ProtoMember(25, IsRequired = false, Name = @"inputPdfPath", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public string inputPdfPath
        {
            get { return _inputPdfPath; }
            set { _inputPdfPath = value; }
        }

        /// <summary>
        /// An empty list writes nothing and reads back empty. Each MsgSyncInfo is encoded as a
        /// nested message with its own tags, 32 to 36.
        /// </summary>
        private readonly global::System.Collections.Generic.List<MsgSyncInfo> _syncInfo = new global::System.Collections.Generic.List<MsgSyncInfo>();

        [global::ProtoBuf.ProtoMember(26, Name = @"syncInfo", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public global::System.Collections.Generic.List<MsgSyncInfo> syncInfo
        {
            get { return _syncInfo; }
        }


        private readonly global::System.Collections.Generic.List<MsgPDFMergeInfo> _mergeInfo = new global::System.Collections.Generic.List<MsgPDFMergeInfo>();

        [global::ProtoBuf.ProtoMember(27, Name = @"mergeInfo", DataFormat = global::ProtoBuf.DataFormat.Default)]
        public global::System.Collections.Generic.List<MsgPDFMergeInfo> mergeInfo
        {
            get { return _mergeInfo; }
        }

        /// <summary>
        /// Stores fields whose tags this class does not declare. GetExtensionObject called with
        /// createIfMissing false can return null when nothing was stored.
        /// </summary>
        private global::ProtoBuf.IExtension extensionObject;

        global::ProtoBuf.IExtension global::ProtoBuf.IExtensible.GetExtensionObject(bool createIfMissing)
        { return global::ProtoBuf.Extensible.GetExtensionObject(ref extensionObject, createIfMissing); }
    }
}
