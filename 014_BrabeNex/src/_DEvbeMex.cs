/*
 * Declares the dispatch interface through which the five methods of EvbeMexClass reach the COM
 * object. It is hidden in the type library.
 */
using BrabeNex;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace BrabeNex;

/// <summary>
/// Because this interface is InterfaceIsIDispatch, each call goes through IDispatch::Invoke with
/// its DispId. Reordering the methods has no effect, but changing a DispId breaks the binding.
/// </summary>
[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
[Guid("7594598f-6073-41d0-9d65-79af15e49106")]
public interface _DEvbeMex
{
    [DispId(1)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [PreserveSig]
    int CheckKeyInfo();

    [DispId(2)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [PreserveSig]
    int GetKeyCount(int iIndex);

    [return: MarshalAs(UnmanagedType.BStr)]
    [DispId(3)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [PreserveSig]
    string GetSerialNumber(int iIndex);

    [return: MarshalAs(UnmanagedType.BStr)]
    [DispId(4)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [PreserveSig]
    string GetKeySouthApplication(int iIndex);

    [DispId(5)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [PreserveSig]
    int WriteSouthApplication(int iIndex, [MarshalAs(UnmanagedType.BStr)] string strApplocation);
}
