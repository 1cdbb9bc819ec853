/*
 * Shows image files as a wrapping grid of 120-pixel thumbnails in a WPF ListBox. Each item's Tag
 * holds its file path, which is what the selection properties read and match. AddFiles replaces
 * the whole list. A click raises ItemClick only once an item is selected.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Imaging;

namespace VelsaTo.Common
{
    /// <summary>
    /// 缩略图列表：显示一组图片文件，可单选、多选，点击时发出 ItemClick
    /// </summary>
    public class ImageThumbs : UserControl
    {
        public delegate void ImageItemClick();

        public event ImageItemClick ItemClick;

        private readonly ListBox m_list = new ListBox { SelectionMode = SelectionMode.Extended };

        private const int ThumbWidth = 120;

        public ImageThumbs()
        {
            // Without horizontal scrolling the WrapPanel wraps at the control's width instead of
            // laying out one long row.
            ScrollViewer.SetHorizontalScrollBarVisibility(m_list, ScrollBarVisibility.Disabled);
            m_list.ItemsPanel = new ItemsPanelTemplate(new FrameworkElementFactory(typeof(WrapPanel)));
            // The check is deferred so that it sees the selection after the ListBox has handled
            // the click.
            m_list.PreviewMouseLeftButtonUp += (s, e) => Dispatcher.BeginInvoke(new Action(() =>
            {
                if (m_list.SelectedItem != null) ItemClick?.Invoke();
            }));
            Content = m_list;
        }

        /// <summary>
        /// 显示这些文件：元素是文件路径，或带 FilePath 属性的对象（如 ImageInfo）
        /// </summary>
        public void AddFiles(IEnumerable files)
        {
            m_list.Items.Clear();
            foreach (object item in files ?? new object[0])
            {
                // Other objects are read through a FilePath property found by reflection; items
                // without a path are skipped.
                string strPath = item as string ?? item?.GetType().GetProperty("FilePath")?.GetValue(item) as string;
                if (!string.IsNullOrEmpty(strPath))
                    m_list.Items.Add(CreateItem(strPath));
            }
        }

        private ListBoxItem CreateItem(string strPath)
        {
            var panel = new StackPanel { Width = ThumbWidth, Margin = new Thickness(4) };
            try
            {
                var bmp = new BitmapImage();
                bmp.BeginInit();
                // OnLoad reads the file fully at EndInit, so the file is not held open, and
                // DecodePixelWidth decodes it at thumbnail width to save memory.
                bmp.CacheOption = BitmapCacheOption.OnLoad;
                bmp.DecodePixelWidth = ThumbWidth;
                // A relative path makes the Uri constructor throw, which also leaves only the file
                // name.
                bmp.UriSource = new Uri(strPath);
                bmp.EndInit();
                panel.Children.Add(new Image { Source = bmp, Height = ThumbWidth });
            }
            catch (Exception)
            {
                // 不是图片（如PDF）或文件不存在：只显示文件名
            }
            panel.Children.Add(new TextBlock { Text = Path.GetFileName(strPath), TextTrimming = TextTrimming.CharacterEllipsis, HorizontalAlignment = HorizontalAlignment.Center });
            // Tag holds the path that SelectedFileName and SelectedFileNames return.
            return new ListBoxItem { Content = panel, Tag = strPath, ToolTip = strPath };
        }

        public int CellsCount => m_list.Items.Count;

        public int SelectedIndex
        {
            get { return m_list.SelectedIndex; }
            set { m_list.SelectedIndex = value; }
        }

        /// <summary>
        /// 当前选中的文件；设为空或不在列表中的文件时清除选择，回到第一张
        /// </summary>
        public string SelectedFileName
        {
            // Gives an empty string rather than null when nothing is selected.
            get { return (m_list.SelectedItem as ListBoxItem)?.Tag as string ?? string.Empty; }
            set
            {
                // The match ignores case, so a path given in different casing still selects the
                // item; null matches nothing.
                var item = m_list.Items.Cast<ListBoxItem>().FirstOrDefault(i => string.Equals((string)i.Tag, value, StringComparison.OrdinalIgnoreCase));
                m_list.SelectedItem = item;
                if (item != null) m_list.ScrollIntoView(item);
                else if (m_list.Items.Count > 0) m_list.ScrollIntoView(m_list.Items[0]);
            }
        }

        public string[] SelectedFileNames => m_list.SelectedItems.Cast<ListBoxItem>().Select(i => (string)i.Tag).ToArray();
    }
}
