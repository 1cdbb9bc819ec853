/*
 * Delegate matching the face-match init callback, which passes a short result.
 */
namespace DOCCAMERAOCXLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DDoccameraOcxEvents_InitFaceMatchEventEventHandler(short iResult);
}
