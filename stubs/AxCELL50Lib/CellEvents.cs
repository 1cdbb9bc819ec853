// Stand-in for event classes of the vendor's AxCELL50Lib (ActiveX wrapper of the Cell grid control, not in the tree).
// The two that 015's delegates carry; no caller reads their data, so they hold none. AxCell's own events are in AxCell.cs.
namespace AxCELL50Lib
{
    /// <summary>Data of the control's StartPrintDoc event.</summary>
    public class _DCell2000Events_StartPrintDocEvent
    {
    }

    /// <summary>Data of the control's TopRowChange event.</summary>
    public class _DCell2000Events_TopRowChangeEvent
    {
    }
}
