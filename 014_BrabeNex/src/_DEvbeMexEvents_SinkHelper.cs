/*
 * Hidden, sealed implementation of _DEvbeMexEvents whose only state, m_dwCookie, starts at zero;
 * only this assembly constructs it.
 */
namespace BrabeNex;

[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
public sealed class _DEvbeMexEvents_SinkHelper : _DEvbeMexEvents
{
    public int m_dwCookie;

    internal _DEvbeMexEvents_SinkHelper()
    {
        m_dwCookie = 0;
    }
}
