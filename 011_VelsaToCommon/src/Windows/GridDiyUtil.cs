/*
 * Builds a questionnaire-style table in a WPF Grid. InitRowColumn clears the grid and defines
 * auto-height rows and the given columns. LoadData places a text, link or button in each cell, and
 * AddBorder then puts gray borders beneath the existing children. UpdtaeShowText rewrites one
 * cell. GridX is the row and GridY the column throughout, so click handlers receive the column
 * before the row.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;

namespace VelsaTo.Common.Windows
{
    /// <summary>
    /// 表格的一列：宽度及其单位
    /// </summary>
    public class GridColumnInfoModel
    {
        /// <summary>
        /// The width defaults to one star unit, so columns left at their defaults share the width
        /// equally.
        /// </summary>
        public double Width { get; set; } = 1;
        public GridUnitType WidthType { get; set; } = GridUnitType.Star;
    }

    /// <summary>
    /// 表格的一个单元格：第 GridX 行、第 GridY 列；链接或按钮被点击时调用 ClickEvent(控件, 列, 行)
    /// </summary>
    public class GridDataModel
    {
        public int GridX { get; set; }
        public int GridY { get; set; }
        public string ShowText { get; set; }
        public ShowTypeEnum ShowType { get; set; } = ShowTypeEnum.Label;
        public Action<object, int, int> ClickEvent { get; set; }
    }

    /// <summary>
    /// 用 Grid 画出问询表：行列、单元格内容、边框
    /// </summary>
    public static class GridDiyUtil
    {
        public static void InitRowColumn(Grid grid, int iRowCount, List<GridColumnInfoModel> columns)
        {
            grid.Children.Clear();
            grid.RowDefinitions.Clear();
            grid.ColumnDefinitions.Clear();
            for (int i = 0; i < iRowCount; i++)
                grid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
            foreach (var column in columns)
                grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(column.Width, column.WidthType) });
        }

        public static void LoadData(Grid grid, List<GridDataModel> data)
        {
            foreach (var model in data)
            {
                FrameworkElement element;
                if (model.ShowType == ShowTypeEnum.Button)
                {
                    var button = new Button { Content = model.ShowText, Tag = model.ShowText, Margin = new Thickness(4) };
                    // The handler captures model and reads ClickEvent at click time, so a
                    // ClickEvent assigned after LoadData still takes effect.
                    button.Click += (s, e) => model.ClickEvent?.Invoke(button, model.GridY, model.GridX);
                    element = button;
                }
                else
                {
                    var text = new TextBlock { TextWrapping = TextWrapping.Wrap, Margin = new Thickness(4), VerticalAlignment = VerticalAlignment.Center };
                    if (model.ShowType == ShowTypeEnum.Hyperlink)
                    {
                        var link = new Hyperlink(new Run(model.ShowText)) { Tag = model.ShowText };
                        link.Click += (s, e) => model.ClickEvent?.Invoke(link, model.GridY, model.GridX);
                        text.Inlines.Add(link);
                    }
                    else
                        text.Text = model.ShowText;
                    element = text;
                }
                // Duplicate coordinates are not checked. A second model for the same cell is added
                // on top of the first.
                Grid.SetRow(element, model.GridX);
                Grid.SetColumn(element, model.GridY);
                grid.Children.Add(element);
            }
        }

        /// <summary>给每个单元格加边框（放在内容之下）</summary>
        public static void AddBorder(Grid grid, double dThickness = 1)
        {
            // Math.Max gives a grid with no definitions one border in cell 0,0. Only the first row
            // and column draw top and left edges, so adjacent cells share a single line. With
            // thickness 1, cell (0,0) gets 1,1,1,1 and cell (1,2) gets 0,0,1,1.
            for (int r = 0; r < Math.Max(1, grid.RowDefinitions.Count); r++)
                for (int c = 0; c < Math.Max(1, grid.ColumnDefinitions.Count); c++)
                {
                    var border = new Border
                    {
                        BorderBrush = Brushes.Gray,
                        BorderThickness = new Thickness(c == 0 ? dThickness : 0, r == 0 ? dThickness : 0, dThickness, dThickness)
                    };
                    Grid.SetRow(border, r);
                    Grid.SetColumn(border, c);
                    // Inserting at index 0 puts the border first in Z order, so it is drawn
                    // underneath the cell content.
                    grid.Children.Insert(0, border);
                }
        }

        /// <summary>改写第 iRow 行、第 iCol 列的文字</summary>
        public static void UpdtaeShowText(Grid grid, int iRow, int iCol, string strText)
        {
            // A hyperlink cell's TextBlock also matches here, and setting Text replaces its link
            // with plain text. Button cells have no TextBlock, so a new label is added over the
            // button.
            var text = grid.Children.OfType<TextBlock>().FirstOrDefault(t => Grid.GetRow(t) == iRow && Grid.GetColumn(t) == iCol);
            if (text != null)
                text.Text = strText;
            else
                LoadData(grid, new List<GridDataModel> { new GridDataModel { GridX = iRow, GridY = iCol, ShowText = strText } });
        }
    }
}
