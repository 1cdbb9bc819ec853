using System.Runtime.InteropServices;

namespace XTXLogProxyLib
{
	/// <summary>
	/// The library's event source interface, by the IID its event provider connects to. Its events
	/// are not in the tree.
	/// </summary>
	[ComImport]
	[Guid("07FA3F12-F1CB-45EC-B499-CA5BE8AE0220")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface _IXTXLogProxyCOMEvents
	{
	}

	[ComVisible(false)]
	[ComEventInterface(typeof(_IXTXLogProxyCOMEvents), typeof(_IXTXLogProxyCOMEvents_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface _IXTXLogProxyCOMEvents_Event
	{
	}
}
