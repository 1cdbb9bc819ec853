/*
 * Prints a Word or Excel document named by CellName. PreWork downloads it. DoWork then either
 * launches it in the system's default program, in which case no tab is shown, or converts it
 * through Office automation into an XPS file beside it. UIForm shows that XPS in an XpsPrint
 * viewer, and DoClear makes the viewer let go of the file before deleting both the download and
 * the XPS.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Controls;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using Excel = Microsoft.Office.Interop.Excel;
using Word = Microsoft.Office.Interop.Word;

namespace VelsaTo.Pages.Print
{
    /// <summary>
    /// 打印 Office 文档（cmd=print，CellName/FILE 为 .docx/.xlsx）：从主机下载；按基础设置用默认程序打开，
    /// 或由 Word/Excel 转为 XPS 在标签页中显示（可打印）
    /// </summary>
    public class XpsPrintWorker : PrintWorkBase
    {
        private string m_strOfficeFile;
        private string m_strXpsFile;
        /// <summary>
        /// Kept so that DoClear can make the viewer close its document before the files are
        /// deleted.
        /// </summary>
        private object m_ui;

        /// <summary>同一文档共用一个标签页，另一文档替换它</summary>
        protected override void ExtractQuery()
        {
            base.ExtractQuery();
            // Tabs are keyed by file name rather than DJBH.
            m_strKeyWorld = m_QueryColl["CellName"] ?? string.Empty;
        }

        public override bool PreWork()
        {
            string strFileName = m_QueryColl["CellName"];
            if (string.IsNullOrEmpty(strFileName))
            {
                m_strErrorMsg = "没有指定要打印的文件";
                return false;
            }
            m_strOfficeFile = PrintFile.Download(m_strHost, ApiUrl.PrintByXPS, OriginQueryString, m_strFileDir, strFileName, out m_strErrorMsg);
            if (m_strOfficeFile == null) return false;
            m_lsFilesToClear.Add(m_strOfficeFile);
            return true;
        }

        public override bool DoWork()
        {
            try
            {
                // The BaseSetting OpenOfficeWith option decides the path. With the default-program
                // option ShowUCInTab becomes false, no XPS is made, and only the downloaded file
                // stays in the clear list.
                if (SettingsService.Instance.GetSetting<BaseSetting>().OpenOfficeWith == OfficeOpenType.默认程序打开)
                {
                    m_bShowUCInTab = false;
                    Process.Start(m_strOfficeFile);
                    return true;
                }
                // The XPS goes beside the download with its extension replaced, so
                // temp\report.docx becomes temp\report.xps.
                m_strXpsFile = Path.ChangeExtension(m_strOfficeFile, ".xps");
                // Only .xlsx, in any letter case, goes to Excel; every other extension, .docx
                // included, goes to Word.
                if (Path.GetExtension(m_strOfficeFile).ToLower() == ".xlsx")
                    ExcelToXps(m_strOfficeFile, m_strXpsFile);
                else
                    WordToXps(m_strOfficeFile, m_strXpsFile);
                m_lsFilesToClear.Add(m_strXpsFile);
                return true;
            }
            catch (Exception ex)
            {
                // Any launch or Office exception becomes an error message and a false result
                // instead of propagating.
                m_strErrorMsg = "打开文件[" + Path.GetFileName(m_strOfficeFile) + "]出现异常：" + ex.Message;
                return false;
            }
        }

        private static void WordToXps(string strFile, string strXpsFile)
        {
            Word.Application app = new Word.Application();
            try
            {
                Word.Document doc = app.Documents.Open(strFile);
                doc.ExportAsFixedFormat(strXpsFile, Word.WdExportFormat.wdExportFormatXPS);
                doc.Close();
            }
            finally
            {
                // Quit sits in finally so the Word instance is closed even when opening or
                // exporting throws.
                app.Quit();
            }
        }

        private static void ExcelToXps(string strFile, string strXpsFile)
        {
            Excel.Application app = new Excel.Application();
            try
            {
                Excel.Workbook book = app.Workbooks.Open(strFile);
                book.ExportAsFixedFormat(Excel.XlFixedFormatType.xlTypeXPS, strXpsFile);
                book.Close();
            }
            finally
            {
                // As on the Word path, Quit in finally closes Excel whether or not the export
                // succeeded.
                app.Quit();
            }
        }

        public override ContentControl UIForm()
        {
            XpsPrint ui = new XpsPrint();
            // After the default-program path m_strXpsFile is null, so the viewer returns early and
            // stays empty.
            ui.OpenWordFile(m_strXpsFile);
            m_ui = ui;
            return ui;
        }

        public override bool DoClear()
        {
            // The viewer holds the XPS file open until it lets go of the document.
            (m_ui as XpsPrint)?.OpenWordFile(null);
            // Deletes the download and, when one was created, the XPS file.
            ClearUpFiles();
            return base.DoClear();
        }
    }
}
