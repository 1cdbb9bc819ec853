// Stand-in for the namespace Hardcodet.Wpf.TaskbarNotification.Interop: 004 CmdDispatch imports it and calls nothing in it.
namespace Hardcodet.Wpf.TaskbarNotification.Interop
{
    public static class WinApi
    {
    }
}
