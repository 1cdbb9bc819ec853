// Stand-in for Hardcodet.NotifyIcon.Wpf: the XAML namespace 004 MainWindow maps (xmlns:tb).
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://www.hardcodet.net/taskbar", "Hardcodet.Wpf.TaskbarNotification")]
[assembly: XmlnsPrefix("http://www.hardcodet.net/taskbar", "tb")]
