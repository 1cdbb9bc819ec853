// Stand-in for MahApps.Metro.Controls.Flyout: a HeaderedContentControl at the right edge of the window (the one Position its caller sets), shown while IsOpen.
using System.Windows;
using System.Windows.Controls;

namespace MahApps.Metro.Controls
{
    public enum Position
    {
        Right
    }

    public class Flyout : HeaderedContentControl
    {
        public static readonly DependencyProperty IsOpenProperty =
            DependencyProperty.Register(nameof(IsOpen), typeof(bool), typeof(Flyout),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((Flyout)d).Place()));

        /// <summary>
        /// Stored but never read: the flyout always sits at the right through HorizontalAlignment,
        /// whereas the library places it by Position and also offers Left, Top and Bottom.
        /// </summary>
        public static readonly DependencyProperty PositionProperty =
            DependencyProperty.Register(nameof(Position), typeof(Position), typeof(Flyout), new PropertyMetadata(Position.Right));

        public Flyout()
        {
            SetResourceReference(BackgroundProperty, SystemColors.WindowBrushKey);
            HorizontalAlignment = HorizontalAlignment.Right;
            Place();
        }

        public bool IsOpen
        {
            get { return (bool)GetValue(IsOpenProperty); }
            set { SetValue(IsOpenProperty, value); }
        }

        public Position Position
        {
            get { return (Position)GetValue(PositionProperty); }
            set { SetValue(PositionProperty, value); }
        }

        private void Place()
        {
            Visibility = IsOpen ? Visibility.Visible : Visibility.Collapsed;
        }
    }
}
