// Stand-in for Xceed.Wpf.AvalonDock.Controls.LayoutDocumentPaneControl: a TabControl with one closable tab for each content of a document pane.
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Xceed.Wpf.AvalonDock.Layout;

namespace Xceed.Wpf.AvalonDock.Controls
{
    public class LayoutDocumentPaneControl : TabControl
    {
        internal LayoutDocumentPaneControl(LayoutDocumentPane model)
        {
            Model = model;
        }

        public LayoutDocumentPane Model { get; }

        internal void Sync()
        {
            foreach (var stale in Items.OfType<ContentTab>().Where(t => !Model.Children.Contains(t.Model)).ToList()) Items.Remove(stale);
            for (int i = 0; i < Model.Children.Count; i++)
            {
                var content = Model.Children[i];
                var tab = Items.OfType<ContentTab>().FirstOrDefault(t => t.Model == content);
                if (tab == null) Items.Insert(i, tab = new ContentTab(content));
                else if (Items.IndexOf(tab) != i) { Items.Remove(tab); Items.Insert(i, tab); }
                tab.Update();
            }
            var selected = Items.OfType<ContentTab>().FirstOrDefault(t => t.Model.IsSelected);
            if (selected != null) SelectedItem = selected;
        }

        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);
            foreach (var tab in Items.OfType<ContentTab>()) tab.Model.SetSelectedFromView(tab == SelectedItem);
        }

        // The content sits in a bare ContentPresenter, which leaves its logical parent to the DockingManager.
        private class ContentTab : TabItem
        {
            private readonly TextBlock title = new TextBlock { VerticalAlignment = VerticalAlignment.Center };
            private readonly ContentPresenter presenter = new ContentPresenter();

            public ContentTab(LayoutContent model)
            {
                Model = model;
                var close = new Button { Content = "×", Margin = new Thickness(6, 0, 0, 0), Padding = new Thickness(2, 0, 2, 0), BorderThickness = new Thickness(0), Background = null };
                close.Click += (s, e) => Model.Close();
                var header = new DockPanel();
                DockPanel.SetDock(close, Dock.Right);
                header.Children.Add(close);
                header.Children.Add(title);
                Header = header;
                Content = presenter;
            }

            public LayoutContent Model { get; }

            public void Update()
            {
                title.Text = Model.Title;
                presenter.Content = Model.Content;
            }
        }
    }
}
