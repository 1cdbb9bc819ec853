// Stand-in for Xceed.Wpf.AvalonDock.DockingManager: a ContentControl showing each document pane of its Layout as a row of tabs; the tabs' contents are its logical children.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Markup;
using Xceed.Wpf.AvalonDock.Controls;
using Xceed.Wpf.AvalonDock.Layout;

namespace Xceed.Wpf.AvalonDock
{
    [ContentProperty("Layout")]
    public class DockingManager : ContentControl
    {
        /// <summary>
        /// Panes are laid out side by side in one row of equal widths, with no splitters and no
        /// orientation. AvalonDock arranges them by the panel's Orientation and puts resizable
        /// splitters between them.
        /// </summary>
        private readonly UniformGrid panesView = new UniformGrid { Rows = 1 };
        private readonly Dictionary<LayoutDocumentPane, LayoutDocumentPaneControl> paneControls = new Dictionary<LayoutDocumentPane, LayoutDocumentPaneControl>();
        private readonly List<object> documents = new List<object>();
        private LayoutRoot layout;

        public DockingManager()
        {
            Content = panesView;
            Layout = new LayoutRoot();
        }

        public LayoutRoot Layout
        {
            get { return layout; }
            set
            {
                if (layout != null) layout.Manager = null;
                layout = value;
                if (value != null) value.Manager = this;
                Refresh();
            }
        }

        internal void Refresh()
        {
            var panes = layout?.RootPanel?.Children.ToList() ?? new List<LayoutDocumentPane>();
            foreach (var gone in paneControls.Keys.Except(panes).ToList()) paneControls.Remove(gone);
            foreach (var pane in panes)
                if (!paneControls.ContainsKey(pane)) paneControls[pane] = new LayoutDocumentPaneControl(pane);
            // The view is rebuilt only when the panes change, so open pages are not unloaded by every tab change.
            var shown = panes.Select(p => paneControls[p]).ToList();
            if (!panesView.Children.Cast<object>().SequenceEqual(shown))
            {
                panesView.Children.Clear();
                foreach (var control in shown) panesView.Children.Add(control);
            }

            var now = panes.SelectMany(p => p.Children).Select(c => c.Content).Where(o => o != null).Distinct().ToList();
            foreach (var old in documents.Except(now).ToList()) { RemoveLogicalChild(old); documents.Remove(old); }
            foreach (var added in now.Except(documents).ToList()) { AddLogicalChild(added); documents.Add(added); }
            foreach (var control in paneControls.Values) control.Sync();
        }

        protected override IEnumerator LogicalChildren
        {
            get { return new object[] { Content }.Concat(documents).GetEnumerator(); }
        }
    }
}
