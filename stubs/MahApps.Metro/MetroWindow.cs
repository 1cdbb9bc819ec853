// Stand-in for MahApps.Metro.Controls.MetroWindow: a plain Window that shows its RightWindowCommands above the content and its Flyouts over it.
using System.Collections;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace MahApps.Metro.Controls
{
    public class MetroWindow : Window
    {
        static MetroWindow()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(MetroWindow), new FrameworkPropertyMetadata(typeof(MetroWindow)));
        }

        /// <summary>
        /// Kept but never drawn in this stub, unlike the library, which draws a glow border of this
        /// brush around the window.
        /// </summary>
        public static readonly DependencyProperty GlowBrushProperty =
            DependencyProperty.Register("GlowBrush", typeof(Brush), typeof(MetroWindow));

        public static readonly DependencyProperty RightWindowCommandsProperty =
            DependencyProperty.Register(nameof(RightWindowCommands), typeof(WindowCommands), typeof(MetroWindow),
                new PropertyMetadata(null, OnLogicalPartChanged));

        public static readonly DependencyProperty FlyoutsProperty =
            DependencyProperty.Register(nameof(Flyouts), typeof(FlyoutsControl), typeof(MetroWindow),
                new PropertyMetadata(null, OnLogicalPartChanged));

        public WindowCommands RightWindowCommands
        {
            get { return (WindowCommands)GetValue(RightWindowCommandsProperty); }
            set { SetValue(RightWindowCommandsProperty, value); }
        }

        public FlyoutsControl Flyouts
        {
            get { return (FlyoutsControl)GetValue(FlyoutsProperty); }
            set { SetValue(FlyoutsProperty, value); }
        }

        // The commands and flyouts are logical children of the window, so names and ElementName bindings inside them resolve.
        private static void OnLogicalPartChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var window = (MetroWindow)d;
            if (e.OldValue != null) window.RemoveLogicalChild(e.OldValue);
            if (e.NewValue != null) window.AddLogicalChild(e.NewValue);
        }

        protected override IEnumerator LogicalChildren
        {
            get { return new[] { Content, RightWindowCommands, Flyouts }.Where(o => o != null).GetEnumerator(); }
        }
    }
}
