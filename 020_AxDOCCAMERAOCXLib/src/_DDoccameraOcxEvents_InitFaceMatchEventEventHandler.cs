/*
 * Handler type for InitFaceMatchEvent notifications; e carries the short iResult argument.
 */
namespace AxDOCCAMERAOCXLib
{
    public delegate void _DDoccameraOcxEvents_InitFaceMatchEventEventHandler(object sender, _DDoccameraOcxEvents_InitFaceMatchEventEvent e);
}
