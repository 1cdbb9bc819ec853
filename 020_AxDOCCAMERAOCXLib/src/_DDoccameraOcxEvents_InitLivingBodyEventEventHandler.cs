/*
 * Handler type for InitLivingBodyEvent notifications; e carries the short iResult argument.
 */
namespace AxDOCCAMERAOCXLib
{
    public delegate void _DDoccameraOcxEvents_InitLivingBodyEventEventHandler(object sender, _DDoccameraOcxEvents_InitLivingBodyEventEvent e);
}
