// Stand-in for Hardcodet.Wpf.TaskbarNotification.TaskbarIcon: a tray icon through System.Windows.Forms.NotifyIcon, raising the routed tray events and opening the WPF ContextMenu.
using System;
using System.Drawing;
using System.IO;
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using Forms = System.Windows.Forms;

namespace Hardcodet.Wpf.TaskbarNotification
{
    public class TaskbarIcon : FrameworkElement, IDisposable
    {
        private readonly Forms.NotifyIcon notifyIcon = new Forms.NotifyIcon();

        public static readonly RoutedEvent TrayMouseDoubleClickEvent =
            EventManager.RegisterRoutedEvent(nameof(TrayMouseDoubleClick), RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(TaskbarIcon));

        public static readonly RoutedEvent TrayContextMenuOpenEvent =
            EventManager.RegisterRoutedEvent(nameof(TrayContextMenuOpen), RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(TaskbarIcon));

        public static readonly DependencyProperty ToolTipTextProperty =
            DependencyProperty.Register(nameof(ToolTipText), typeof(string), typeof(TaskbarIcon),
                new PropertyMetadata(null, (d, e) => ((TaskbarIcon)d).SetText((string)e.NewValue)));

        public static readonly DependencyProperty IconSourceProperty =
            DependencyProperty.Register(nameof(IconSource), typeof(ImageSource), typeof(TaskbarIcon),
                new PropertyMetadata(null, (d, e) => ((TaskbarIcon)d).SetIcon((ImageSource)e.NewValue)));

        public TaskbarIcon()
        {
            // Collapsed only keeps this element out of layout, and the tray icon's visibility here
            // follows IconSource. In the library, Visibility itself shows or hides the tray icon.
            Visibility = Visibility.Collapsed;
            notifyIcon.MouseDoubleClick += (s, e) => RaiseEvent(new RoutedEventArgs(TrayMouseDoubleClickEvent, this));
            notifyIcon.MouseUp += (s, e) => { if (e.Button == Forms.MouseButtons.Right) OpenContextMenu(); };
            // The icon leaves the tray when the application's dispatcher shuts down.
            Dispatcher.ShutdownStarted += (s, e) => Dispose();
        }

        public event RoutedEventHandler TrayMouseDoubleClick
        {
            add { AddHandler(TrayMouseDoubleClickEvent, value); }
            remove { RemoveHandler(TrayMouseDoubleClickEvent, value); }
        }

        public event RoutedEventHandler TrayContextMenuOpen
        {
            add { AddHandler(TrayContextMenuOpenEvent, value); }
            remove { RemoveHandler(TrayContextMenuOpenEvent, value); }
        }

        public string ToolTipText
        {
            get { return (string)GetValue(ToolTipTextProperty); }
            set { SetValue(ToolTipTextProperty, value); }
        }

        public ImageSource IconSource
        {
            get { return (ImageSource)GetValue(IconSourceProperty); }
            set { SetValue(IconSourceProperty, value); }
        }

        private void SetText(string text)
        {
            // The tray tooltip holds at most 63 characters.
            notifyIcon.Text = text == null || text.Length < 64 ? text : text.Substring(0, 63);
        }

        // Any bitmap (an .ico or image from XAML) becomes the tray icon; the tray shows nothing without one.
        private void SetIcon(ImageSource source)
        {
            notifyIcon.Visible = false;
            notifyIcon.Icon = null;
            // A source that is not a BitmapSource leaves the tray icon hidden. A bitmap is
            // re-encoded as a single PNG frame and turned into the icon.
            if (!(source is BitmapSource bitmap)) return;
            var encoder = new PngBitmapEncoder();
            encoder.Frames.Add(BitmapFrame.Create(bitmap));
            using (var stream = new MemoryStream())
            {
                encoder.Save(stream);
                using (var image = new Bitmap(stream)) notifyIcon.Icon = Icon.FromHandle(image.GetHicon());
            }
            notifyIcon.Visible = true;
        }

        private void OpenContextMenu()
        {
            RaiseEvent(new RoutedEventArgs(TrayContextMenuOpenEvent, this));
            if (ContextMenu == null) return;
            ContextMenu.Placement = PlacementMode.MousePoint;
            ContextMenu.IsOpen = true;
        }

        public void Dispose()
        {
            notifyIcon.Visible = false;
            notifyIcon.Dispose();
        }
    }
}
