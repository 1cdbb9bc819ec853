// Stand-in for the vendor's AxCELL50Lib.AxCell (ActiveX Cell grid control, not in the tree): a plain WinForms Control
// keeping sheets of cells (text, numbers, formula text, the formats callers set, merges, images, page breaks) in memory.
// Its .cll files are this stand-in's own format (a serialized document), not the vendor's. Formulas are kept as text,
// not calculated. Printing, preview, PDF/HTML/Excel export and the vendor's dialogs need the vendor's renderer: they
// do nothing and report failure. Login refuses every key: the control stays unregistered.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Windows.Forms;

namespace AxCELL50Lib
{
    public delegate void _DCell2000Events_SelChangedEventHandler(object sender, _DCell2000Events_SelChangedEvent e);
    public delegate void _DCell2000Events_MenuStartEventHandler(object sender, _DCell2000Events_MenuStartEvent e);
    public delegate void _DCell2000Events_MouseLClickEventHandler(object sender, _DCell2000Events_MouseLClickEvent e);
    public delegate void _DCell2000Events_MouseRClickEventHandler(object sender, _DCell2000Events_MouseRClickEvent e);

    /// <summary>The current cell moved from (oldcol, oldrow) to (newcol, newrow).</summary>
    public class _DCell2000Events_SelChangedEvent
    {
        public int oldcol, oldrow, newcol, newrow;
        public _DCell2000Events_SelChangedEvent(int oldcol, int oldrow, int newcol, int newrow)
        { this.oldcol = oldcol; this.oldrow = oldrow; this.newcol = newcol; this.newrow = newrow; }
    }

    /// <summary>A context menu is asked for: section 1 cell, 2 row header, 3 column header.</summary>
    public class _DCell2000Events_MenuStartEvent
    {
        public int col, row, section;
        public _DCell2000Events_MenuStartEvent(int col, int row, int section) { this.col = col; this.row = row; this.section = section; }
    }

    public class _DCell2000Events_MouseLClickEvent
    {
        public int col, row;
        public _DCell2000Events_MouseLClickEvent(int col, int row) { this.col = col; this.row = row; }
    }

    public class _DCell2000Events_MouseRClickEvent
    {
        public int col, row;
        public _DCell2000Events_MouseRClickEvent(int col, int row) { this.col = col; this.row = row; }
    }

    public class AxCell : Control, System.ComponentModel.ISupportInitialize
    {
        [Serializable]
        class CellData
        {
            public string Text = "";
            public double? Number;
            public string Formula = "";
            public int Align, FontStyle, Font, FontSize = 10, TextColor = -1, BackColor = -1, TextStyle, Orientation,
                NumType, Digital = 2, HideZero, DateStyle, TimeStyle, Special, Image = -1, PrintHide, Border = -1;
            public CellData Copy() { return (CellData)MemberwiseClone(); }
        }

        [Serializable]
        class Sheet
        {
            public int Cols = 11, Rows = 21;
            public string Label;
            public Dictionary<long, CellData> Cells = new Dictionary<long, CellData>();
            public Dictionary<int, int> ColWidth = new Dictionary<int, int>(), RowHeight = new Dictionary<int, int>();
            public HashSet<int> RowBreaks = new HashSet<int>(), ColBreaks = new HashSet<int>(), HiddenRows = new HashSet<int>(), HiddenCols = new HashSet<int>();
            public List<Rectangle> Merges = new List<Rectangle>(); // X=first col, Y=first row, Right-1/Bottom-1 = last
            public int GridLine = 1, TopTitle1, TopTitle2, LeftTitle1, LeftTitle2, BottomTitle1, BottomTitle2;
            public int Paper = 9, PaperWidth = 2100, PaperHeight = 2970, Orient;
            public double Scale = 1;
            public Sheet Copy()
            {
                using (var ms = new MemoryStream()) { var f = new BinaryFormatter(); f.Serialize(ms, this); ms.Position = 0; return (Sheet)f.Deserialize(ms); }
            }
        }

        [Serializable]
        class Document
        {
            public const string Magic = "AxCELL50Lib.Stub document";
            public string Header = Magic;
            public List<Sheet> Sheets = new List<Sheet> { new Sheet { Label = "第1页" } };
            public List<byte[]> Images = new List<byte[]>();
            public List<string> Fonts = new List<string> { "宋体" };
            public List<int> Colors = new List<int> { 0, 0xFFFFFF };
        }

        Document m_doc = new Document();
        string m_fileName = "";
        bool m_modified;
        int m_sheet, m_col = 1, m_row = 1, m_selCol2 = 1, m_selRow2 = 1;
        Dictionary<long, CellData> m_clip;
        int m_clipCols, m_clipRows;
        TextBox m_editor;

        public AxCell() { DoubleBuffered = true; BackColor = Color.White; }

        public event _DCell2000Events_SelChangedEventHandler SelChanged;
        public event _DCell2000Events_MenuStartEventHandler MenuStart;
        public event _DCell2000Events_MouseLClickEventHandler MouseLClick;
        public event _DCell2000Events_MouseRClickEventHandler MouseRClick;

        /// <summary>Designer state of the ActiveX control; nothing to restore here.</summary>
        public AxHost.State OcxState { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>The vendor's registration: no key is accepted by this stand-in.</summary>
        public int Login(string user, string serial, string key) { return 0; }
        public void EnableUndo(int enable) { }

        static long Key(int col, int row) { return ((long)col << 32) | (uint)row; }
        Sheet Sh(int sheet) { return m_doc.Sheets[sheet >= 0 && sheet < m_doc.Sheets.Count ? sheet : m_sheet]; }
        Sheet Cur { get { return m_doc.Sheets[m_sheet]; } }
        CellData Get(int col, int row, int sheet) { CellData c; return Sh(sheet).Cells.TryGetValue(Key(col, row), out c) ? c : null; }
        CellData At(int col, int row, int sheet)
        {
            var s = Sh(sheet); CellData c;
            if (!s.Cells.TryGetValue(Key(col, row), out c)) s.Cells[Key(col, row)] = c = new CellData();
            m_modified = true;
            return c;
        }
        CellData Read(int col, int row, int sheet) { return Get(col, row, sheet) ?? new CellData(); }

        #region Files
        public int OpenFile(string fileName, string password)
        {
            if (!File.Exists(fileName)) return -1;
            try
            {
                Document doc;
                using (var fs = File.OpenRead(fileName)) doc = (Document)new BinaryFormatter().Deserialize(fs);
                if (doc.Header != Document.Magic) return -3;
                m_doc = doc; m_fileName = fileName; m_modified = false; m_sheet = 0; m_col = m_row = m_selCol2 = m_selRow2 = 1;
                Invalidate();
                return 1;
            }
            catch (IOException) { return -2; }
            catch (Exception) { return -3; }
        }

        public int SaveFile(string fileName, int fileType)
        {
            if (string.IsNullOrEmpty(fileName)) return 0;
            try
            {
                using (var fs = File.Create(fileName)) new BinaryFormatter().Serialize(fs, m_doc);
                m_fileName = fileName; m_modified = false;
                return 1;
            }
            catch (Exception) { return 0; }
        }

        public int SaveSheet(int sheet, string fileName)
        {
            if (string.IsNullOrEmpty(fileName)) return 0;
            var doc = new Document { Images = m_doc.Images, Fonts = m_doc.Fonts, Colors = m_doc.Colors };
            doc.Sheets[0] = Sh(sheet).Copy();
            try { using (var fs = File.Create(fileName)) new BinaryFormatter().Serialize(fs, doc); return 1; }
            catch (Exception) { return -1; }
        }

        public int AppendSheetFromFile(string fileName, int sheet, int count)
        {
            var other = new AxCell();
            if (other.OpenFile(fileName, "") != 1 || sheet >= other.m_doc.Sheets.Count) return 0;
            for (int i = 0; i < Math.Max(count, 1); i++) m_doc.Sheets.Add(other.m_doc.Sheets[sheet].Copy());
            m_modified = true; Invalidate();
            return 1;
        }

        public void closefile() { m_doc = new Document(); m_fileName = ""; m_modified = false; m_sheet = 0; m_col = m_row = m_selCol2 = m_selRow2 = 1; Invalidate(); }
        public string GetFileName() { return m_fileName; }
        public int IsModified() { return m_modified ? 1 : 0; }

        /// <summary>Writes the sheet's used range as comma-separated lines (fields with commas or quotes quoted).</summary>
        public bool ExportCSVFile(string fileName, int sheet) { return Export(fileName, sheet, ','); }
        public bool ImportCSVFile(string fileName, int sheet) { return Import(fileName, sheet, ','); }

        bool Export(string fileName, int sheet, char sep)
        {
            var s = Sh(sheet);
            try
            {
                var sb = new StringBuilder();
                for (int r = 1; r < s.Rows; r++)
                {
                    var fields = new List<string>();
                    for (int c = 1; c < s.Cols; c++)
                    {
                        string v = GetCellString(c, r, sheet);
                        fields.Add(v.IndexOfAny(new[] { sep, '"', '\n' }) >= 0 ? "\"" + v.Replace("\"", "\"\"") + "\"" : v);
                    }
                    sb.Append(string.Join(sep.ToString(), fields)).Append("\r\n");
                }
                File.WriteAllText(fileName, sb.ToString(), Encoding.UTF8);
                return true;
            }
            catch (Exception) { return false; }
        }

        bool Import(string fileName, int sheet, char sep)
        {
            if (!File.Exists(fileName)) return false;
            var lines = File.ReadAllLines(fileName, Encoding.UTF8);
            for (int r = 0; r < lines.Length; r++)
            {
                var fields = SplitLine(lines[r], sep);
                if (Sh(sheet).Rows < r + 2) SetRows(r + 2, sheet);
                if (Sh(sheet).Cols < fields.Count + 1) SetCols(fields.Count + 1, sheet);
                for (int c = 0; c < fields.Count; c++)
                {
                    double d;
                    if (double.TryParse(fields[c], NumberStyles.Float, CultureInfo.InvariantCulture, out d)) D(c + 1, r + 1, sheet, d);
                    else S(c + 1, r + 1, sheet, fields[c]);
                }
            }
            Invalidate();
            return true;
        }

        static List<string> SplitLine(string line, char sep)
        {
            var result = new List<string>(); var sb = new StringBuilder(); bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                char ch = line[i];
                if (quoted) { if (ch == '"' && i + 1 < line.Length && line[i + 1] == '"') { sb.Append('"'); i++; } else if (ch == '"') quoted = false; else sb.Append(ch); }
                else if (ch == '"') quoted = true;
                else if (ch == sep) { result.Add(sb.ToString()); sb.Clear(); }
                else sb.Append(ch);
            }
            result.Add(sb.ToString());
            return result;
        }

        /// <summary>Text export/import: tab-separated, through a file dialog.</summary>
        public int ExportTextDlg()
        {
            using (var dlg = new SaveFileDialog { Filter = "文本文件|*.txt" })
                return dlg.ShowDialog() == DialogResult.OK && Export(dlg.FileName, m_sheet, '\t') ? 1 : 0;
        }
        public int ImportTextDlg()
        {
            using (var dlg = new OpenFileDialog { Filter = "文本文件|*.txt" })
                return dlg.ShowDialog() == DialogResult.OK && Import(dlg.FileName, m_sheet, '\t') ? 1 : 0;
        }

        // The vendor's renderer and dialogs: not to be had here.
        public bool ExportPdfFile(string fileName, int sheet, int startPage, int pages) { return false; }
        public bool ExportHtmlFile(string fileName) { return false; }
        public int ExportExcelDlg() { return 0; }
        public int ImportExcelDlg() { return 0; }
        public int BacthExcelDlg() { return 0; }
        public int CellPropertyDlg() { return 0; }
        public int HyperlinkDlg() { return 0; }
        public int DrawLineDlg() { return 0; }
        public int SetCellImageDlg() { return 0; }
        public int SortStyleSheetDlg() { return 0; }
        public int FormulaWizard(int col, int row) { return 0; }
        public int FindDialogEx(int mode, string text) { return 0; }
        public int ReplaceDialog(string find, string replace) { return 0; }
        public int PrintPageSetup() { return 0; }
        public int PrintPreview(int pageSetup, int sheet) { return 0; }
        public int PrintSheet(int withDialog, int sheet) { return 0; }
        public int PrintGetPages(int sheet) { return 1; }
        #endregion

        #region Print settings (kept, not printed)
        public int PrintGetPaper() { return Cur.Paper; }
        public int PrintSetPaper(int paper) { Cur.Paper = paper; return 1; }
        public int PrintGetPaperWidth(int sheet) { return Sh(sheet).PaperWidth; }
        public int PrintGetPaperHeight(int sheet) { return Sh(sheet).PaperHeight; }
        public int PrintGetOrient() { return Cur.Orient; }
        public int SetPrinter(string printerName) { return 1; }
        public void PrintSetMargin(int top, int left, int bottom, int right) { }
        public void PrintSetPrintRange(int first, int last) { }
        public void PrintSetTopTitle(int row1, int row2) { Cur.TopTitle1 = row1; Cur.TopTitle2 = row2; }
        public void PrintSetLeftTitle(int col1, int col2) { Cur.LeftTitle1 = col1; Cur.LeftTitle2 = col2; }
        public void PrintSetBottomTitle(int row1, int row2) { Cur.BottomTitle1 = row1; Cur.BottomTitle2 = row2; }
        public void PrintGetBottomTitle(ref int row1, ref int row2) { row1 = Cur.BottomTitle1; row2 = Cur.BottomTitle2; }
        public void SetCellPrintHide(int col, int row, int sheet, int hide) { At(col, row, sheet).PrintHide = hide; }
        #endregion

        #region Values
        public void S(int col, int row, int sheet, string text)
        {
            var c = At(col, row, sheet); c.Text = text ?? ""; c.Number = null; c.Formula = ""; Invalidate();
        }
        public void D(int col, int row, int sheet, double value)
        {
            var c = At(col, row, sheet); c.Number = value; c.Text = ""; c.Formula = ""; Invalidate();
        }
        public string GetCellString(int col, int row, int sheet)
        {
            var c = Get(col, row, sheet);
            if (c == null) return "";
            if (c.Number.HasValue) return c.HideZero != 0 && c.Number.Value == 0 ? "" : c.Number.Value.ToString(CultureInfo.InvariantCulture);
            return c.Text;
        }
        public double GetCellDouble(int col, int row, int sheet)
        {
            var c = Get(col, row, sheet); double d;
            if (c == null) return 0;
            return c.Number ?? (double.TryParse(c.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : 0);
        }
        /// <summary>0 empty, 1 text, 2 number.</summary>
        public int GetCellDataType(int col, int row, int sheet)
        {
            var c = Get(col, row, sheet);
            return c == null ? 0 : c.Number.HasValue ? 2 : c.Text.Length > 0 ? 1 : 0;
        }
        public bool SetCellDateTime(int col, int row, int sheet, string value)
        {
            DateTime dt;
            if (!DateTime.TryParse(value, out dt)) return false;
            var c = At(col, row, sheet); c.Text = value; c.Number = null; Invalidate();
            return true;
        }
        public void SetFormula(int col, int row, int sheet, string formula) { At(col, row, sheet).Formula = formula ?? ""; }
        public string GetFormula(int col, int row, int sheet) { return Read(col, row, sheet).Formula; }
        public void CalculateAll() { }
        public void Clear(int mode)
        {
            ForSelection(c =>
            {
                if ((mode & 1) != 0 || (mode & 32) != 0) { c.Text = ""; c.Number = null; }
                if ((mode & 2) != 0 || (mode & 32) != 0) c.Formula = "";
                if ((mode & 16) != 0 || (mode & 32) != 0) c.Image = -1;
            });
        }
        void ForSelection(Action<CellData> act)
        {
            for (int r = Math.Min(m_row, m_selRow2); r <= Math.Max(m_row, m_selRow2); r++)
                for (int c = Math.Min(m_col, m_selCol2); c <= Math.Max(m_col, m_selCol2); c++) act(At(c, r, m_sheet));
            Invalidate();
        }
        #endregion

        #region Formats
        public int GetCellAlign(int col, int row, int sheet) { return Read(col, row, sheet).Align; }
        public void SetCellAlign(int col, int row, int sheet, int align) { At(col, row, sheet).Align = align; Invalidate(); }
        public int GetCellFontStyle(int col, int row, int sheet) { return Read(col, row, sheet).FontStyle; }
        public void SetCellFontStyle(int col, int row, int sheet, int style) { At(col, row, sheet).FontStyle = style; Invalidate(); }
        public int GetCellFont(int col, int row, int sheet) { return Read(col, row, sheet).Font; }
        public void SetCellFont(int col, int row, int sheet, int font) { At(col, row, sheet).Font = font; Invalidate(); }
        public int GetCellFontSize(int col, int row, int sheet) { return Read(col, row, sheet).FontSize; }
        public void SetCellFontSize(int col, int row, int sheet, int size) { At(col, row, sheet).FontSize = size; Invalidate(); }
        public int GetCellTextColor(int col, int row, int sheet) { return Read(col, row, sheet).TextColor; }
        public void SetCellTextColor(int col, int row, int sheet, int color) { At(col, row, sheet).TextColor = color; Invalidate(); }
        public void SetCellBackColor(int col, int row, int sheet, int color) { At(col, row, sheet).BackColor = color; Invalidate(); }
        public int GetCellTextStyle(int col, int row, int sheet) { return Read(col, row, sheet).TextStyle; }
        public void SetCellTextStyle(int col, int row, int sheet, int style) { At(col, row, sheet).TextStyle = style; }
        public int GetCellTextOrientation(int col, int row, int sheet) { return Read(col, row, sheet).Orientation; }
        public void SetCellTextOrientation(int col, int row, int sheet, int value) { At(col, row, sheet).Orientation = value; }
        public int GetCellNumType(int col, int row, int sheet) { return Read(col, row, sheet).NumType; }
        public void SetCellNumType(int col, int row, int sheet, int type) { At(col, row, sheet).NumType = type; }
        public int GetCellDigital(int col, int row, int sheet) { return Read(col, row, sheet).Digital; }
        public void SetCellDigital(int col, int row, int sheet, int digits) { At(col, row, sheet).Digital = digits; }
        public int GetCellHideZero(int col, int row, int sheet) { return Read(col, row, sheet).HideZero; }
        public void SetCellHideZero(int col, int row, int sheet, int hide) { At(col, row, sheet).HideZero = hide; }
        public int GetCellDateStyle(int col, int row, int sheet) { return Read(col, row, sheet).DateStyle; }
        public void SetCellDateStyle(int col, int row, int sheet, int style) { At(col, row, sheet).DateStyle = style; }
        public int GetCellTimeStyle(int col, int row, int sheet) { return Read(col, row, sheet).TimeStyle; }
        public void SetCellTimeStyle(int col, int row, int sheet, int style) { At(col, row, sheet).TimeStyle = style; }
        public int GetCellSpecial(int col, int row, int sheet) { return Read(col, row, sheet).Special; }

        /// <summary>Index of a font name in the document's font table; added when add is 1, else -1 when absent.</summary>
        public int FindFontIndex(string name, int add) { return Find(m_doc.Fonts, name, add); }
        public string GetFontName(int index) { return index >= 0 && index < m_doc.Fonts.Count ? m_doc.Fonts[index] : ""; }
        public int FindColorIndex(int rgb, int add) { return Find(m_doc.Colors, rgb, add); }
        int Find<T>(List<T> list, T value, int add)
        {
            int i = list.IndexOf(value);
            if (i < 0 && add == 1) { list.Add(value); i = list.Count - 1; m_modified = true; }
            return i;
        }

        /// <summary>Border lines: type 0 grid (all), 1 outline, 2-5 left/right/top/bottom; line style kept per cell.</summary>
        public void DrawGridLine(int col1, int row1, int col2, int row2, int type, int line, int color)
        {
            for (int r = row1; r <= Math.Min(row2, Cur.Rows - 1); r++)
                for (int c = col1; c <= Math.Min(col2, Cur.Cols - 1); c++) At(c, r, m_sheet).Border = line;
            Invalidate();
        }
        public void ClearGridLine(int col1, int row1, int col2, int row2, int type) { DrawGridLine(col1, row1, col2, row2, type, -1, -1); }
        public int GetGridLineState(int sheet) { return Sh(sheet).GridLine; }
        public void ShowGridLine(int state, int sheet) { Sh(sheet).GridLine = state; Invalidate(); }
        public void SetScreenScale(int sheet, double scale) { Sh(sheet).Scale = scale; Invalidate(); }
        #endregion

        #region Images
        public int AddImage(string fileName)
        {
            if (!File.Exists(fileName)) return -1;
            m_doc.Images.Add(File.ReadAllBytes(fileName)); m_modified = true;
            return m_doc.Images.Count - 1;
        }
        public void SetCellImage(int col, int row, int sheet, int image, int style, int halign, int valign) { At(col, row, sheet).Image = image; Invalidate(); }
        public int GetCellImageIndex(int col, int row, int sheet) { return Read(col, row, sheet).Image; }
        byte[] GetImageData(int index) { return index >= 0 && index < m_doc.Images.Count ? m_doc.Images[index] : null; }
        public void DeleteImage(int index)
        {
            if (index < 0 || index >= m_doc.Images.Count) return;
            m_doc.Images[index] = null;
            foreach (var s in m_doc.Sheets) foreach (var c in s.Cells.Values) if (c.Image == index) c.Image = -1;
            m_modified = true; Invalidate();
        }
        #endregion

        #region Rows, columns, sheets
        public int GetRows(int sheet) { return Sh(sheet).Rows; }
        public int GetCols(int sheet) { return Sh(sheet).Cols; }
        public void SetRows(int rows, int sheet) { Sh(sheet).Rows = Math.Max(rows, 1); m_modified = true; Invalidate(); }
        public void SetCols(int cols, int sheet) { Sh(sheet).Cols = Math.Max(cols, 1); m_modified = true; Invalidate(); }

        public void InsertRow(int row, int count, int sheet) { Shift(Sh(sheet), false, row, count); }
        public void DeleteRow(int row, int count, int sheet) { Shift(Sh(sheet), false, row, -Math.Min(count, Sh(sheet).Rows - row)); }
        public void InsertCol(int col, int count, int sheet) { Shift(Sh(sheet), true, col, count); }
        public void DeleteCol(int col, int count, int sheet) { Shift(Sh(sheet), true, col, -Math.Min(count, Sh(sheet).Cols - col)); }

        /// <summary>Moves everything at or after index by delta rows/columns (deleting the ones a negative delta covers).</summary>
        void Shift(Sheet s, bool cols, int index, int delta)
        {
            if (delta == 0) return;
            Func<int, int> move = i => i < index ? i : (delta < 0 && i < index - delta ? -1 : i + delta);
            var cells = new Dictionary<long, CellData>();
            foreach (var kv in s.Cells)
            {
                int c = (int)(kv.Key >> 32), r = (int)(kv.Key & 0xFFFFFFFF);
                if (cols) c = move(c); else r = move(r);
                if (c >= 0 && r >= 0) cells[Key(c, r)] = kv.Value;
            }
            s.Cells = cells;
            s.Merges = s.Merges.Select(m =>
            {
                int a = cols ? m.X : m.Y, b = (cols ? m.Right : m.Bottom) - 1;
                int na = move(a) < 0 ? index : move(a), nb = move(b) < 0 ? index + delta - 1 : move(b);
                if (nb < na) return Rectangle.Empty;
                return cols ? Rectangle.FromLTRB(na, m.Y, nb + 1, m.Bottom) : Rectangle.FromLTRB(m.X, na, m.Right, nb + 1);
            }).Where(m => m.Width * m.Height > 1).ToList();
            var sizes = cols ? s.ColWidth : s.RowHeight;
            var moved = sizes.Where(kv => move(kv.Key) >= 0).ToDictionary(kv => move(kv.Key), kv => kv.Value);
            if (cols) s.ColWidth = moved; else s.RowHeight = moved;
            if (cols) s.ColBreaks = new HashSet<int>(s.ColBreaks.Select(move).Where(i => i >= 0));
            else s.RowBreaks = new HashSet<int>(s.RowBreaks.Select(move).Where(i => i >= 0));
            if (cols) s.Cols = Math.Max(1, s.Cols + delta); else s.Rows = Math.Max(1, s.Rows + delta);
            m_modified = true; Invalidate();
        }

        public int GetTotalSheets() { return m_doc.Sheets.Count; }
        public int GetCurSheet() { return m_sheet; }
        public void SetCurSheet(int sheet) { if (sheet >= 0 && sheet < m_doc.Sheets.Count) { m_sheet = sheet; Invalidate(); } }
        public void InsertSheet(int index, int count)
        {
            index = Math.Max(0, Math.Min(index, m_doc.Sheets.Count));
            for (int i = 0; i < count; i++) m_doc.Sheets.Insert(index, new Sheet { Label = "第" + (m_doc.Sheets.Count + 1) + "页" });
            m_modified = true;
        }
        public void DeleteSheet(int index, int count)
        {
            count = Math.Min(count, m_doc.Sheets.Count - index);
            if (index < 0 || count <= 0 || count >= m_doc.Sheets.Count) return;
            m_doc.Sheets.RemoveRange(index, count);
            m_sheet = Math.Min(m_sheet, m_doc.Sheets.Count - 1); m_modified = true; Invalidate();
        }
        /// <summary>Copies sheet source's content over sheet target (the target keeps its label).</summary>
        public void CopySheet(int target, int source)
        {
            if (target == source || target < 0 || source < 0 || target >= m_doc.Sheets.Count || source >= m_doc.Sheets.Count) return;
            var copy = m_doc.Sheets[source].Copy(); copy.Label = m_doc.Sheets[target].Label;
            m_doc.Sheets[target] = copy; m_modified = true;
        }
        public string GetSheetLabel(int sheet) { return Sh(sheet).Label; }
        public void SetSheetLabel(int sheet, string label) { Sh(sheet).Label = label; m_modified = true; }

        // Heights and widths: unit 1 is pixels, unit 0 tenths of a pixel.
        public int GetRowHeight(int unit, int row, int sheet) { int h; h = Sh(sheet).RowHeight.TryGetValue(row, out h) ? h : 20; return unit == 1 ? h : h * 10; }
        public void SetRowHeight(int unit, int height, int row, int sheet) { Sh(sheet).RowHeight[row] = unit == 1 ? height : height / 10; m_modified = true; Invalidate(); }
        public int GetColWidth(int unit, int col, int sheet) { int w; w = Sh(sheet).ColWidth.TryGetValue(col, out w) ? w : 72; return unit == 1 ? w : w * 10; }
        public void SetColWidth(int unit, int width, int col, int sheet) { Sh(sheet).ColWidth[col] = unit == 1 ? width : width / 10; m_modified = true; Invalidate(); }
        public int GetRowBestHeight(int row)
        {
            int best = 20;
            for (int c = 1; c < Cur.Cols; c++)
            {
                string t = GetCellString(c, row, m_sheet);
                if (t.Length == 0) continue;
                var size = TextRenderer.MeasureText(t, Font, new Size(GetColWidth(1, c, m_sheet), 0), TextFormatFlags.WordBreak);
                best = Math.Max(best, size.Height + 4);
            }
            return best;
        }
        public int GetColBestWidth(int col)
        {
            int best = 20;
            for (int r = 1; r < Cur.Rows; r++) best = Math.Max(best, TextRenderer.MeasureText(GetCellString(col, r, m_sheet), Font).Width + 6);
            return best;
        }
        public void SetRowHidden(int row1, int row2) { for (int r = row1; r <= row2; r++) Cur.HiddenRows.Add(r); Invalidate(); }
        public void SetRowUnhidden(int row1, int row2) { for (int r = row1; r <= row2; r++) Cur.HiddenRows.Remove(r); Invalidate(); }
        public void SetColHidden(int col1, int col2) { for (int c = col1; c <= col2; c++) Cur.HiddenCols.Add(c); Invalidate(); }
        public void SetColUnhidden(int col1, int col2) { for (int c = col1; c <= col2; c++) Cur.HiddenCols.Remove(c); Invalidate(); }
        public void SetRowPageBreak(int row, int flag) { if (flag != 0) Cur.RowBreaks.Add(row); else Cur.RowBreaks.Remove(row); m_modified = true; }
        public void SetColPageBreak(int col, int flag) { if (flag != 0) Cur.ColBreaks.Add(col); else Cur.ColBreaks.Remove(col); m_modified = true; }
        public int IsRowPageBreak(int row) { return Cur.RowBreaks.Contains(row) ? 1 : 0; }
        public int IsColPageBreak(int col) { return Cur.ColBreaks.Contains(col) ? 1 : 0; }
        public void ShowPageBreak(int show) { }
        #endregion

        #region Merges, selection, clipboard
        public void MergeCells(int col1, int row1, int col2, int row2)
        {
            var r = Rectangle.FromLTRB(Math.Min(col1, col2), Math.Min(row1, row2), Math.Max(col1, col2) + 1, Math.Max(row1, row2) + 1);
            if (r.Width * r.Height <= 1) return;
            Cur.Merges.RemoveAll(m => m.IntersectsWith(r));
            Cur.Merges.Add(r); m_modified = true; Invalidate();
        }
        public void UnmergeCells(int col1, int row1, int col2, int row2)
        {
            var r = Rectangle.FromLTRB(col1, row1, col2 + 1, row2 + 1);
            Cur.Merges.RemoveAll(m => m.IntersectsWith(r)); m_modified = true; Invalidate();
        }
        /// <summary>The merged range holding (col, row); answers 1 when the cell is merged, 0 when it stands alone.</summary>
        public int GetMergeRange(int col, int row, ref int col1, ref int row1, ref int col2, ref int row2)
        {
            foreach (var m in Cur.Merges)
                if (m.Contains(col, row)) { col1 = m.X; row1 = m.Y; col2 = m.Right - 1; row2 = m.Bottom - 1; return 1; }
            col1 = col2 = col; row1 = row2 = row;
            return 0;
        }

        public int GetCurrentCol() { return m_col; }
        public int GetCurrentRow() { return m_row; }
        public void GetSelectRange(ref int col1, ref int row1, ref int col2, ref int row2)
        {
            col1 = Math.Min(m_col, m_selCol2); row1 = Math.Min(m_row, m_selRow2); col2 = Math.Max(m_col, m_selCol2); row2 = Math.Max(m_row, m_selRow2);
        }
        public void SelectRange(int col1, int row1, int col2, int row2) { m_col = col1; m_row = row1; m_selCol2 = col2; m_selRow2 = row2; Invalidate(); }
        public void ClearSelection() { m_selCol2 = m_col; m_selRow2 = m_row; Invalidate(); }
        /// <summary>Moves to a cell given by its label ("B3") on a sheet.</summary>
        public void GoTo(string label, int sheet)
        {
            SetCurSheet(sheet);
            var m = System.Text.RegularExpressions.Regex.Match((label ?? "").Trim().ToUpperInvariant(), "^([A-Z]+)([0-9]+)$");
            if (!m.Success) return;
            int col = m.Groups[1].Value.Aggregate(0, (a, ch) => a * 26 + ch - 'A' + 1);
            MoveTo(col, int.Parse(m.Groups[2].Value));
        }
        public string CellToLabel(int col, int row)
        {
            string letters = "";
            for (int c = col; c > 0; c = (c - 1) / 26) letters = (char)('A' + (c - 1) % 26) + letters;
            return letters + row;
        }

        public void CopyRange(int col1, int row1, int col2, int row2)
        {
            m_clip = new Dictionary<long, CellData>(); m_clipCols = col2 - col1; m_clipRows = row2 - row1;
            for (int r = row1; r <= row2; r++) for (int c = col1; c <= col2; c++) { var d = Get(c, r, m_sheet); if (d != null) m_clip[Key(c - col1, r - row1)] = d.Copy(); }
        }
        public void CutRange(int col1, int row1, int col2, int row2)
        {
            CopyRange(col1, row1, col2, row2);
            for (int r = row1; r <= row2; r++) for (int c = col1; c <= col2; c++) Cur.Cells.Remove(Key(c, r));
            m_modified = true; Invalidate();
        }
        /// <summary>Pastes the copied range at (col, row): type 0 all, 1 values only, 2 formats only; ignoreNull skips empty cells.</summary>
        public void Paste(int col, int row, int type, int skipBlanks, int ignoreNull)
        {
            if (m_clip == null) return;
            for (int r = 0; r <= m_clipRows; r++)
                for (int c = 0; c <= m_clipCols; c++)
                {
                    CellData src; m_clip.TryGetValue(Key(c, r), out src);
                    if (src == null && ignoreNull != 0) continue;
                    src = src ?? new CellData();
                    var dst = At(col + c, row + r, m_sheet);
                    var copy = src.Copy();
                    if (type == 1) { var f = dst.Copy(); f.Text = copy.Text; f.Number = copy.Number; f.Formula = copy.Formula; copy = f; }
                    else if (type == 2) { copy.Text = dst.Text; copy.Number = dst.Number; copy.Formula = dst.Formula; }
                    Cur.Cells[Key(col + c, row + r)] = copy;
                }
            Invalidate();
        }
        public int GetUndoState() { return 0; }
        public int GetRedoState() { return 0; }
        public void Undo() { }
        public void Redo() { }
        #endregion

        #region Screen
        const int HeaderWidth = 40;
        int ColWidthPx(int c) { return c == 0 ? HeaderWidth : Cur.HiddenCols.Contains(c) ? 0 : (int)(GetColWidth(1, c, m_sheet) * Cur.Scale); }
        int RowHeightPx(int r) { return r == 0 ? 20 : Cur.HiddenRows.Contains(r) ? 0 : (int)(GetRowHeight(1, r, m_sheet) * Cur.Scale); }
        int ColLeft(int col) { int x = 0; for (int c = 0; c < col; c++) x += ColWidthPx(c); return x; }
        int RowTop(int row) { int y = 0; for (int r = 0; r < row; r++) y += RowHeightPx(r); return y; }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics; var s = Cur;
            using (var gridPen = new Pen(Color.LightGray))
            using (var head = new SolidBrush(SystemColors.Control))
                for (int r = 0, y = 0; r < s.Rows && y < Height; y += RowHeightPx(r), r++)
                    for (int c = 0, x = 0; c < s.Cols && x < Width; x += ColWidthPx(c), c++)
                    {
                        var rect = new Rectangle(x, y, ColWidthPx(c), RowHeightPx(r));
                        if (rect.Width == 0 || rect.Height == 0) continue;
                        string text;
                        if (r == 0 || c == 0)
                        {
                            g.FillRectangle(head, rect);
                            text = r == 0 && c == 0 ? "" : r == 0 ? CellToLabel(c, 1).TrimEnd('1') : r.ToString();
                        }
                        else
                        {
                            int c1 = c, r1 = r, c2 = c, r2 = r;
                            GetMergeRange(c, r, ref c1, ref r1, ref c2, ref r2);
                            if (c1 != c || r1 != r) continue;
                            rect = new Rectangle(x, y, ColLeft(c2 + 1) - x, RowTop(r2 + 1) - y);
                            var d = Read(c, r, m_sheet);
                            if (d.BackColor >= 0 && d.BackColor < m_doc.Colors.Count)
                                using (var b = new SolidBrush(ColorTranslator.FromWin32(m_doc.Colors[d.BackColor]))) g.FillRectangle(b, rect);
                            var img = d.Image >= 0 ? GetImageData(d.Image) : null;
                            if (img != null)
                                using (var ms = new MemoryStream(img)) using (var bmp = Image.FromStream(ms)) g.DrawImage(bmp, rect);
                            text = GetCellString(c, r, m_sheet);
                        }
                        if (s.GridLine != 0 || r == 0 || c == 0) g.DrawRectangle(gridPen, rect);
                        if (r > 0 && c > 0 && Read(c, r, m_sheet).Border > 0) g.DrawRectangle(Pens.Black, rect);
                        var align = (r > 0 && c > 0 ? Read(c, r, m_sheet).Align : 36);
                        var flags = TextFormatFlags.WordBreak | ((align & 4) != 0 ? TextFormatFlags.HorizontalCenter : (align & 2) != 0 ? TextFormatFlags.Right : TextFormatFlags.Left)
                            | ((align & 32) != 0 ? TextFormatFlags.VerticalCenter : (align & 16) != 0 ? TextFormatFlags.Bottom : TextFormatFlags.Top);
                        TextRenderer.DrawText(g, text, Font, rect, ForeColor, flags);
                    }
            int sx = ColLeft(Math.Min(m_col, m_selCol2)), sy = RowTop(Math.Min(m_row, m_selRow2));
            g.DrawRectangle(Pens.Black, sx, sy, ColLeft(Math.Max(m_col, m_selCol2) + 1) - sx, RowTop(Math.Max(m_row, m_selRow2) + 1) - sy);
        }

        void HitTest(Point p, out int col, out int row)
        {
            col = 0; row = 0;
            for (int x = 0; col < Cur.Cols - 1 && x + ColWidthPx(col) <= p.X; col++) x += ColWidthPx(col);
            for (int y = 0; row < Cur.Rows - 1 && y + RowHeightPx(row) <= p.Y; row++) y += RowHeightPx(row);
        }

        void MoveTo(int col, int row)
        {
            int oldCol = m_col, oldRow = m_row;
            m_col = m_selCol2 = Math.Max(col, 1); m_row = m_selRow2 = Math.Max(row, 1);
            Invalidate();
            if (oldCol != m_col || oldRow != m_row)
                SelChanged?.Invoke(this, new _DCell2000Events_SelChangedEvent(oldCol, oldRow, m_col, m_row));
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus(); CommitEdit();
            int col, row; HitTest(e.Location, out col, out row);
            if (e.Button == MouseButtons.Left)
            {
                if ((ModifierKeys & Keys.Shift) != 0 && col > 0 && row > 0) { m_selCol2 = col; m_selRow2 = row; Invalidate(); }
                else if (col > 0 && row > 0) MoveTo(col, row);
                MouseLClick?.Invoke(this, new _DCell2000Events_MouseLClickEvent(col, row));
            }
            else if (e.Button == MouseButtons.Right)
            {
                MouseRClick?.Invoke(this, new _DCell2000Events_MouseRClickEvent(col, row));
                MenuStart?.Invoke(this, new _DCell2000Events_MenuStartEvent(col, row, col == 0 && row > 0 ? 2 : row == 0 && col > 0 ? 3 : 1));
            }
        }

        /// <summary>Double-click edits the current cell in place; Enter or a click elsewhere stores the text.</summary>
        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            m_editor = new TextBox { Text = GetCellString(m_col, m_row, m_sheet), Bounds = new Rectangle(ColLeft(m_col), RowTop(m_row), ColWidthPx(m_col), RowHeightPx(m_row)) };
            m_editor.KeyDown += (o, k) => { if (k.KeyCode == Keys.Enter) CommitEdit(); };
            Controls.Add(m_editor); m_editor.Focus();
        }

        void CommitEdit()
        {
            if (m_editor == null) return;
            var editor = m_editor; m_editor = null;
            double d;
            if (double.TryParse(editor.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) D(m_col, m_row, m_sheet, d); else S(m_col, m_row, m_sheet, editor.Text);
            Controls.Remove(editor); editor.Dispose();
        }
        #endregion
    }
}
