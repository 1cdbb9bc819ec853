// Stand-in for MahApps.Metro.Controls.MetroTabControl and MetroTabItem: plain TabControl and TabItem.
using System.Windows.Controls;

namespace MahApps.Metro.Controls
{
    public class MetroTabControl : TabControl
    {
    }

    public class MetroTabItem : TabItem
    {
    }
}
