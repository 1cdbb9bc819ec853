/*
 * Declares the managed class for a COM coclass identified by the Guid below. Creating it with new
 * makes the runtime create that COM object, and each extern method is a call into it through the
 * _DEvbeMex dispatch interface. The class also names _DEvbeMexEvents as its event source, so
 * handlers attach through _DEvbeMexEvents_Event.
 */
namespace BrabeNex;

[System.Runtime.InteropServices.ComImport]
[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate | System.Runtime.InteropServices.TypeLibTypeFlags.FControl)]
[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
[System.Runtime.InteropServices.Guid("61DFD765-70DF-4465-A951-E2DD3DB8B8A6")]
[System.Runtime.InteropServices.ComSourceInterfaces("BrabeNex._DEvbeMexEvents\0\0")]
public class EvbeMexClass : _DEvbeMex, EvbeMex, _DEvbeMexEvents_Event
{
    /// <summary>
    /// These DispId values must match those in _DEvbeMex, because calls reach the COM object by
    /// number rather than by name.
    /// </summary>
    [System.Runtime.InteropServices.DispId(1)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    public virtual extern int CheckKeyInfo();

    [System.Runtime.InteropServices.DispId(2)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    public virtual extern int GetKeyCount(int iIndex);

    /// <summary>
    /// The BStr result comes back as a managed string.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
    [System.Runtime.InteropServices.DispId(3)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    public virtual extern string GetSerialNumber(int iIndex);

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
    [System.Runtime.InteropServices.DispId(4)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    public virtual extern string GetKeySouthApplication(int iIndex);

    /// <summary>
    /// strApplocation is passed as a BStr. Because of PreserveSig, the int result is handed back as
    /// returned.
    /// </summary>
    [System.Runtime.InteropServices.DispId(5)]
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    public virtual extern int WriteSouthApplication(int iIndex, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string strApplocation);
}
