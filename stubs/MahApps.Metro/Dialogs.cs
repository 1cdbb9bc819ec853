// Stand-in for the namespace MahApps.Metro.Controls.Dialogs: 003 CSMQScan and 004 App import it and call none of its dialogs.
namespace MahApps.Metro.Controls.Dialogs
{
    public static class DialogManager
    {
    }
}
