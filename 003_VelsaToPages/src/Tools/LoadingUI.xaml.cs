using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;

namespace VelsaTo.Pages.Tools
{
    public partial class LoadingUI : System.Windows.Controls.UserControl
    {
        private readonly DispatcherTimer animationTimer;
        public LoadingUI()
        {
            this.InitializeComponent();
            // ContextIdle priority lets ticks wait until layout, input and rendering work is done,
            // so the animation does not hold up the UI it sits on.
            this.animationTimer = new DispatcherTimer(DispatcherPriority.ContextIdle, this.Dispatcher);
            // 90 ms between ticks, about 11 per second.
            this.animationTimer.Interval = new TimeSpan(0, 0, 0, 0, 90);
        }

        /// <summary>
        /// Starts the animation.
        /// </summary>
        private void Start()
        {
            this.animationTimer.Start();
        }

        /// <summary>
        /// Stops the animation.
        /// </summary>
        private void Stop()
        {
            this.animationTimer.Stop();
        }

        /// <summary>
        /// Handles the Unloaded event of the UserControl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
        private void HandleUnloaded(object sender, RoutedEventArgs e)
        {
            this.Stop();
        }

        /// <summary>
        /// Handles the VisibleChanged event of the UserControl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="DependencyPropertyChangedEventArgs"/> instance containing the event data.</param>
        private void HandleVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // The timer runs only while the control is visible, so a hidden indicator costs no
            // ticks.
            bool newValue = (bool)e.NewValue;
            if (newValue) this.Start(); else this.Stop();
        }
    }
}
