// Stand-in for AxMSChart20Lib.AxMSChart (MSChart 6.0 ActiveX): a plain Control holding the chart grid
// (rows, columns, labels, data of the current cell) and drawing it as a bar chart with System.Drawing.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace AxMSChart20Lib
{
    /// <summary>
    /// Keeps the chart grid in memory. RowCount and ColumnCount clamp negative values to 0 and
    /// resize the label lists, and Row and Column pick the current cell. RowLabel, ColumnLabel and
    /// Data read or write that cell, and Data throws when Row or Column falls outside 1..count.
    /// Painting draws one group of bars per row, scaled to the largest value, and cell text that
    /// does not parse counts as zero.
    /// </summary>
    public class AxMSChart : Control
    {
        private int rowCount = 1, columnCount = 1, row = 1, column = 1;
        private readonly List<string> rowLabels = new List<string> { "" };
        private readonly List<string> columnLabels = new List<string> { "" };
        private readonly Dictionary<long, string> data = new Dictionary<long, string>();

        public AxMSChart() { DoubleBuffered = true; BackColor = Color.White; }

        public int RowCount { get { return rowCount; } set { rowCount = Math.Max(0, value); SetLength(rowLabels, rowCount); Invalidate(); } }
        public int ColumnCount { get { return columnCount; } set { columnCount = Math.Max(0, value); SetLength(columnLabels, columnCount); Invalidate(); } }
        public int Row { get { return row; } set { row = value; } }
        public int Column { get { return column; } set { column = value; } }
        public int SeriesColumn { get; set; }

        public string RowLabel { get { return rowLabels[row - 1]; } set { rowLabels[row - 1] = value ?? ""; Invalidate(); } }
        public string ColumnLabel { get { return columnLabels[column - 1]; } set { columnLabels[column - 1] = value ?? ""; Invalidate(); } }

        /// <summary>The value of the cell at Row, Column (as MSChart, text of a number; "0" when unset).</summary>
        public string Data
        {
            get { CheckCell(); string v; return data.TryGetValue(Key(row, column), out v) ? v : "0"; }
            set { CheckCell(); data[Key(row, column)] = value; Invalidate(); }
        }

        private void CheckCell()
        {
            if (row < 1 || row > rowCount || column < 1 || column > columnCount)
                throw new ArgumentOutOfRangeException("Row/Column");
        }

        private static long Key(int r, int c) { return ((long)r << 32) | (uint)c; }

        private static void SetLength(List<string> list, int n)
        {
            while (list.Count < n) list.Add("");
            if (list.Count > n) list.RemoveRange(n, list.Count - n);
        }

        private double Value(int r, int c)
        {
            string v; double d;
            return data.TryGetValue(Key(r, c), out v) && double.TryParse(v, NumberStyles.Any, CultureInfo.InvariantCulture, out d) ? d : 0;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (rowCount == 0 || columnCount == 0) return;
            double max = 0;
            for (int r = 1; r <= rowCount; r++) for (int c = 1; c <= columnCount; c++) max = Math.Max(max, Value(r, c));
            if (max <= 0) max = 1;
            Rectangle area = new Rectangle(30, 10, Math.Max(1, Width - 40), Math.Max(1, Height - 40));
            float groupWidth = area.Width / (float)rowCount;
            float barWidth = groupWidth * 0.8f / columnCount;
            using (Brush text = new SolidBrush(ForeColor))
            {
                for (int r = 1; r <= rowCount; r++)
                {
                    float x = area.Left + (r - 1) * groupWidth + groupWidth * 0.1f;
                    for (int c = 1; c <= columnCount; c++)
                    {
                        float h = (float)(Value(r, c) / max * area.Height);
                        Color color = Color.FromArgb(unchecked((int)0xFF000000) | ((c * 0x5F3A91) & 0xFFFFFF));
                        using (Brush b = new SolidBrush(color))
                            e.Graphics.FillRectangle(b, x + (c - 1) * barWidth, area.Bottom - h, barWidth, h);
                    }
                    e.Graphics.DrawString(rowLabels[r - 1], Font, text, x, area.Bottom + 4);
                }
                e.Graphics.DrawLine(Pens.Black, area.Left, area.Bottom, area.Right, area.Bottom);
                e.Graphics.DrawLine(Pens.Black, area.Left, area.Top, area.Left, area.Bottom);
            }
        }
    }
}
