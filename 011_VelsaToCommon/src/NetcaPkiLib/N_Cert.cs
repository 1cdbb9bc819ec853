/*
 * Declares early-bound COM interop views of an external PKI component for enveloping and signing
 * data, handling certificates, checking certificate paths, enumerating devices, and converting
 * bytes, text and times. Each interface is imported by its GUID, so casting a COM object to it
 * runs QueryInterface, and calls go through the vtable or, because the types are dual, through
 * IDispatch using the DispId values. Untyped object parameters and results travel as VARIANTs,
 * strings as BSTRs, and Certificate, Store, Device and EnvelopedData values as interface pointers.
 * That lets an object returned by one interface be passed straight into another's method.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace NetcaPkiLib
{
    /// <summary>
    /// Declaration order sets the vtable slot of each member for early-bound calls, so inserting or
    /// reordering members here or in any other imported interface sends calls to the wrong native
    /// method. The DispId values only steer late-bound calls.
    /// </summary>
    [Guid("27C02898-5D6C-4063-932E-D99351637E11")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComVisible(true)]
    public interface IEnvelopedData
    {
        /// <summary>
        /// The getter and setter are separate COM methods that share DispId 1, which is why each
        /// accessor carries its own attributes.
        /// </summary>
        [DispId(1)]
        int EncryptAlgorithm
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1)]
            get;
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1)]
            set;
        }

        /// <summary>
        /// No member uses PreserveSig, so a failing HRESULT from the component is thrown as an
        /// exception. The declared return value is the native [out, retval], and a bool result is
        /// marshalled as VARIANT_BOOL. usekeyid is sent as false when omitted.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool AddCert([MarshalAs(UnmanagedType.Interface), In] NetcaPkiLib.Certificate cert, [In] bool usekeyid = false);
        /// <summary>
        /// Both clear and the result are VARIANTs, so a byte[] argument crosses as a SAFEARRAY of
        /// bytes. flag is 1 unless the caller gives it.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Encrypt([MarshalAs(UnmanagedType.Struct), In] object clear, [In] int flag = 1);
        [DispId(8)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Decrypt([MarshalAs(UnmanagedType.Struct), In] object env);
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetStore([MarshalAs(UnmanagedType.Interface), In] Store Store);
    }

    /// <summary>
    /// Because this imported interface extends IEnumerable, foreach over a device set is served by
    /// the object's COM enumerator through the interop layer, not by any managed code.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("80BA1120-D467-413B-B581-D929F906324F")]
    [ComVisible(true)]
    public interface IDeviceSet : IEnumerable
    {
        [DispId(1)]
        int Count
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1)]
            get;
        }

        /// <summary>
        /// DispId 0 makes the indexer the default member, so late-bound callers reach it without
        /// naming it. The index is passed unchanged, and the component alone decides which values
        /// are valid.
        /// </summary>
        [DispId(0)]
        Device this[[In] int index]
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetAllDevice([In] int Type, [In] int flag = 0);
        /// <summary>
        /// filter goes out as a BSTR and flag defaults to 1. The found certificate comes back as an
        /// interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Certificate FindCertificate([MarshalAs(UnmanagedType.BStr), In] string filter, [In] int flag = 1);
    }

    [ComImport]
    [Guid("E03491E0-D393-425B-A86E-5106B360CCA2")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComVisible(true)]
    public interface ISignedData
    {
        /// <summary>
        /// Detached is a readable and writable property of the signing object, so its value stays
        /// on that instance between calls.
        /// </summary>
        [DispId(1)]
        bool Detached
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1)]
            get;
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1)]
            set;
        }
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool SetSignCertificate([MarshalAs(UnmanagedType.Interface), In] Certificate cert, [MarshalAs(UnmanagedType.BStr), In] string pwd, [In] bool usekeyid = false);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void SetSignAlgorithm([In] int index, [In] int algo);
        /// <summary>
        /// tbs and the returned value are VARIANTs, so a byte[] crosses as a SAFEARRAY, and flag is
        /// 1 when omitted.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Sign([MarshalAs(UnmanagedType.Struct), In] object tbs, [In] int flag = 1);
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetSignerCount();
        /// <summary>
        /// index defaults to -1 here and in HasTSATimeStamp and GetTSATimeStamp, and the value
        /// reaches the component as is.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Certificate GetSignCertificate([In] int index = -1);
        [DispId(9)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Verify([MarshalAs(UnmanagedType.Struct), In] object Sign, [In] bool keeptbs = false);
        /// <summary>
        /// Unlike Verify, which takes one VARIANT and returns a VARIANT, this takes tbs and Sign as
        /// two separate VARIANTs and returns only a bool. keeptbs is false in both unless it is
        /// given.
        /// </summary>
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool DetachedVerify([MarshalAs(UnmanagedType.Struct), In] object tbs, [MarshalAs(UnmanagedType.Struct), In] object Sign, [In] bool keeptbs = false);
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetIncludeCertificateOption([In] int value);
        /// <summary>
        /// TsaUrl is marshalled as a BSTR ahead of the data, and flag defaults to 1 as in Sign.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SignWithTSATimeStamp([MarshalAs(UnmanagedType.BStr), In] string TsaUrl, [MarshalAs(UnmanagedType.Struct), In] object tbs, [In] int flag = 1);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        bool HasTSATimeStamp([In] int index = -1);
        /// <summary>
        /// The COM DATE result is converted to System.DateTime. DATE carries no time zone, so the
        /// caller must know which zone the component reports.
        /// </summary>
        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        System.DateTime GetTSATimeStamp([In] int index = -1);
        [DispId(21)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetVerifyValidity([In] bool value);
        /// <summary>
        /// IsSign and IsDetachedSign take the candidate data as a VARIANT and answer with a
        /// VARIANT_BOOL marshalled to bool.
        /// </summary>
        [DispId(38)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsSign([MarshalAsAttribute(UnmanagedType.Struct)] [In] object data);
        [DispId(39)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsDetachedSign([MarshalAsAttribute(UnmanagedType.Struct)] [In] object data);
    }

    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("48043E3B-4F1E-401A-A900-0A9C2804FC43")]
    [ComVisible(true)]
    public interface ICertPath
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool Build([MarshalAs(UnmanagedType.Interface), In] Certificate cert);
        /// <summary>
        /// Both verify methods return an int, not a bool, so the result is a code whose meanings
        /// come from the component.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int VerifyWithCRL([MarshalAs(UnmanagedType.Interface), In] Certificate cert, [MarshalAs(UnmanagedType.Struct), In] object crl);
        /// <summary>
        /// ocspcert is Optional with no default value. When a C# caller omits it, the compiler
        /// passes Type.Missing, which reaches COM as a missing-parameter VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        int VerifyWithOCSP([MarshalAs(UnmanagedType.Interface), In] Certificate cert, [MarshalAs(UnmanagedType.BStr), In] string ocspurl, [MarshalAs(UnmanagedType.Struct), In, Optional] object ocspcert);
    }

    /// <summary>
    /// Read-only properties expose the fields of the certificate held by the object. Encode and
    /// Decode move that certificate to and from a VARIANT, and Sign, Encrypt, Decrypt and VerifyEx
    /// take an algorithm number along with their VARIANT data.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComVisible(true)]
    [Guid("810FE0BE-032A-4395-9429-AC824F2BAD51")]
    public interface ICertificate
    {
        [DispId(1)]
        string SerialNumber
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        [DispId(2)]
        int PublicKeyAlgorithm
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(2)]
            get;
        }
        [DispId(4)]
        int KeyUsage
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(4)]
            get;
        }
        /// <summary>
        /// Like the other DATE values in this file, ValidFromDate and ValidToDate arrive as
        /// DateTime values with no time-zone information.
        /// </summary>
        [DispId(5)]
        System.DateTime ValidFromDate
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(5)]
            get;
        }
        [DispId(6)]
        System.DateTime ValidToDate
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(6)]
            get;
        }
        [DispId(7)]
        string Issuer
        {
            [DispId(7)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        [DispId(8)]
        string Subject
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(8)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        /// <summary>
        /// IndexerName exposes this indexer under the property name ThumbPrint, while C# still
        /// calls it as cert[algo]. When algo is omitted, 8192 is sent.
        /// </summary>
        [IndexerName("ThumbPrint")]
        [DispId(9)]
        object this[[In] int algo = 8192]
        {
            [DispId(9)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
        }
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Encode([In] int Type);
        /// <summary>
        /// Decode returns nothing, so a failure can only show up as an exception raised from the
        /// HRESULT.
        /// </summary>
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Decode([MarshalAs(UnmanagedType.Struct), In] object cert);
        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Sign([In] int algo, [MarshalAs(UnmanagedType.Struct), In] object tbs);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Encrypt([In] int algo, [MarshalAs(UnmanagedType.Struct), In] object clear);
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Decrypt([In] int algo, [MarshalAs(UnmanagedType.Struct), In] object cipher);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(20)]
        string GetStringInfo([In] int id);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(21)]
        void Display();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(22)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetExtension([MarshalAs(UnmanagedType.BStr), In] string oid);
        /// <summary>
        /// Type and filter are both marshalled as BSTRs, and filter has a default when omitted.
        /// </summary>
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Select([MarshalAs(UnmanagedType.BStr), In] string Type, [MarshalAs(UnmanagedType.BStr), In] string filter = "");
        /// <summary>
        /// None of the four parameters has a default, so every call must supply the algorithm, the
        /// tbs and signature VARIANTs, and the validity flag.
        /// </summary>
        [DispId(27)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool VerifyEx([In] int algo, [MarshalAs(UnmanagedType.Struct), In] object tbs, [MarshalAs(UnmanagedType.Struct), In] object signature, [In] bool verifyValidity);
    }


    /// <summary>
    /// Groups helpers that convert between VARIANT byte data and BSTR text, together with a factory
    /// for EnvelopedData objects and queries for errors and times.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComVisible(true)]
    [Guid("F0759F46-051E-4BA9-B978-283057D14C76")]
    public interface IUtilities
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool ByteArrayCompare([MarshalAs(UnmanagedType.Struct), In] object barray1, [MarshalAs(UnmanagedType.Struct), In] object barray2);
        /// <summary>
        /// capital is true when omitted.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string BinaryToHex([MarshalAs(UnmanagedType.Struct), In] object bin, [In] bool capital = true);
        /// <summary>
        /// Encode turns a BSTR into VARIANT data and Decode turns it back, with cp passed through
        /// as a plain int.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        object Encode([MarshalAs(UnmanagedType.BStr), In] string str, [In] int cp);
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Decode([MarshalAs(UnmanagedType.Struct), In] object data, [In] int cp);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Base64Encode([MarshalAs(UnmanagedType.Struct), In] object data, [In] int flag);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Base64Decode([MarshalAs(UnmanagedType.BStr), In] string str, [In] int flag = 0);
        /// <summary>
        /// The new EnvelopedData comes back as an interface pointer ready for AddCert and Encrypt.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        EnvelopedData CreateEnvelopedDataObject();
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(18)]
        string DecodeASN1String([In] int Type, [MarshalAs(UnmanagedType.Struct), In] object data);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(22)]
        void ClearPwdCache();
        /// <summary>
        /// This is a COM method on the component and is unrelated to Marshal.GetLastWin32Error.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(32)]
        int GetLastError();
        [DispId(58)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        System.DateTime TimeStampVerifyToken([MarshalAs(UnmanagedType.Struct), In] object data, [MarshalAs(UnmanagedType.Struct), In] object token);
        /// <summary>
        /// time is marshalled as a COM DATE, so any part of it below a millisecond is lost on the
        /// way.
        /// </summary>
        [DispId(87)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsValidTime([In] System.DateTime time);
    }
}
