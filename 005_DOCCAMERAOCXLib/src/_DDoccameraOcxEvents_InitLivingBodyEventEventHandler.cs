/*
 * Delegate matching the living-body init callback, which passes a short result.
 */
namespace DOCCAMERAOCXLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DDoccameraOcxEvents_InitLivingBodyEventEventHandler(short iResult);
}
