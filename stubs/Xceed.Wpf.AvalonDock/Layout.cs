// Stand-in for the Xceed AvalonDock layout model (Xceed.Wpf.AvalonDock.Layout): root, panel, document pane and the contents it holds as tabs.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows.Markup;

namespace Xceed.Wpf.AvalonDock.Layout
{
    public abstract class LayoutElement
    {
        internal LayoutElement Owner { get; set; }

        // Every change in the model reaches the root, which has the DockingManager show it.
        internal virtual void OnLayoutChanged()
        {
            Owner?.OnLayoutChanged();
        }

        internal ObservableCollection<T> OwnedCollection<T>() where T : LayoutElement
        {
            var items = new ObservableCollection<T>();
            items.CollectionChanged += (s, e) =>
            {
                if (e.OldItems != null) foreach (LayoutElement item in e.OldItems) if (item.Owner == this) item.Owner = null;
                if (e.NewItems != null) foreach (LayoutElement item in e.NewItems) item.Owner = this;
                OnLayoutChanged();
            };
            return items;
        }
    }

    [ContentProperty("RootPanel")]
    public class LayoutRoot : LayoutElement
    {
        private LayoutPanel rootPanel;

        public LayoutRoot()
        {
            RootPanel = new LayoutPanel();
        }

        internal DockingManager Manager { get; set; }

        public LayoutPanel RootPanel
        {
            get { return rootPanel; }
            set
            {
                if (rootPanel != null) rootPanel.Owner = null;
                rootPanel = value;
                if (value != null) value.Owner = this;
                OnLayoutChanged();
            }
        }

        internal override void OnLayoutChanged()
        {
            Manager?.Refresh();
        }
    }

    [ContentProperty("Children")]
    public class LayoutPanel : LayoutElement
    {
        public LayoutPanel()
        {
            Children = OwnedCollection<LayoutDocumentPane>();
        }

        /// <summary>
        /// Only document panes can be children here. AvalonDock's LayoutPanel also holds nested
        /// panels and anchorable panes.
        /// </summary>
        public ObservableCollection<LayoutDocumentPane> Children { get; }
    }

    [ContentProperty("Children")]
    public class LayoutDocumentPane : LayoutElement
    {
        public LayoutDocumentPane()
        {
            Children = OwnedCollection<LayoutContent>();
        }

        public ObservableCollection<LayoutContent> Children { get; }
    }

    [ContentProperty("Content")]
    public abstract class LayoutContent : LayoutElement
    {
        private string title;
        private object content;
        private bool isSelected;

        public event EventHandler<CancelEventArgs> Closing;
        public event EventHandler Closed;

        public string Title
        {
            get { return title; }
            set { title = value; OnLayoutChanged(); }
        }

        public object Content
        {
            get { return content; }
            set { content = value; OnLayoutChanged(); }
        }

        // One selected content a pane: selecting this one clears its siblings.
        public bool IsSelected
        {
            get { return isSelected; }
            set
            {
                if (value && Owner is LayoutDocumentPane pane)
                    foreach (var sibling in pane.Children) sibling.isSelected = false;
                isSelected = value;
                OnLayoutChanged();
            }
        }

        internal void SetSelectedFromView(bool value)
        {
            isSelected = value;
        }

        // Closing may cancel; otherwise the content leaves its pane, and so its tab.
        public void Close()
        {
            var e = new CancelEventArgs();
            Closing?.Invoke(this, e);
            if (e.Cancel) return;
            (Owner as LayoutDocumentPane)?.Children.Remove(this);
            Closed?.Invoke(this, EventArgs.Empty);
        }
    }

    public class LayoutDocument : LayoutContent
    {
    }

    public class LayoutAnchorable : LayoutContent
    {
        public bool CanFloat { get; set; } = true;
    }
}
