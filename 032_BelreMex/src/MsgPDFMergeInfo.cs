/*
 * Defines a protobuf-net message for one merge entry: a page number, a byte array and that array's
 * document type, under tags 55 to 57. MsgAnywriteSignInfo holds a list of these in mergeInfo.
 */
using System;
using BelreMex.Properties;
using System.ComponentModel;

using ProtoBuf;

#pragma warning disable CS1591, CS0612, CS3021
namespace BelreMex
{
    [global::System.Serializable, ProtoContract(Name = @"MsgPDFMergeInfo")]
    public class MsgPDFMergeInfo : global::ProtoBuf.IExtensible
    {
        /// <summary>
        /// Defaults to 0, and a 0 is not written. Nothing here sets whether pages count from 0 or
        /// from 1.
        /// </summary>
        private int _pageNo = 0;

        [global::System.ComponentModel.DefaultValue(0)]
        [global::ProtoBuf.ProtoMember(55, IsRequired = false, Name = @"pageNo", DataFormat = global::ProtoBuf.DataFormat.TwosComplement)]
        public int pageNo
        {
            get { return _pageNo; }
            set { _pageNo = value; }
        }

        /// <summary>
        /// Null by default, and then omitted from the output.
        /// </summary>
        private byte[] _dataSource2 = null;
        [global::ProtoBuf.ProtoMember(56, IsRequired = false, Name = @"dataSource2", DataFormat = global::ProtoBuf.DataFormat.Default), global::System.ComponentModel.DefaultValue(null)]
        public byte[] dataSource2
        {
            get { return _dataSource2; }
            set { _dataSource2 = value; }
        }


        /// <summary>
        /// The initializer and DefaultValue must both stay MsgDocumentType.PDF. Otherwise a PDF
        /// value skipped on write would read back as the initializer.
        /// </summary>
        private MsgDocumentType _docType2 = MsgDocumentType.PDF;
        [global::ProtoBuf.ProtoMember(57, IsRequired = false, Name = @"docType2", DataFormat = global::ProtoBuf.DataFormat.TwosComplement), global::System.ComponentModel.DefaultValue(MsgDocumentType.PDF)]
        public MsgDocumentType docType2
        {
            get { return _docType2; }
            set { _docType2 = value; }
        }

        private global::ProtoBuf.IExtension extensionObject;
        global::ProtoBuf.IExtension global::ProtoBuf.IExtensible.GetExtensionObject(bool createIfMissing)
        { return global::ProtoBuf.Extensible.GetExtensionObject(ref extensionObject, createIfMissing); }
    }
}
