using System.Runtime.InteropServices;

namespace BrabeNex;

/// <summary>
/// The control's event source interface; it declares no events.
/// </summary>
[ComImport]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[TypeLibType(TypeLibTypeFlags.FHidden)]
[Guid("a0218f06-bdb4-4dd2-a669-fe95c02dc09a")]
public interface _DEvbeMexEvents
{
}

/// <summary>
/// The coclass interface: what <c>new EvbeMex()</c> creates.
/// </summary>
[ComImport]
[Guid("7594598f-6073-41d0-9d65-79af15e49106")]
[CoClass(typeof(EvbeMexClass))]
public interface EvbeMex : _DEvbeMex, _DEvbeMexEvents_Event
{
}

[ComVisible(false)]
[ComEventInterface(typeof(_DEvbeMexEvents), typeof(_DEvbeMexEvents_EventProvider))]
[TypeLibType(TypeLibTypeFlags.FHidden)]
public interface _DEvbeMexEvents_Event
{
}
