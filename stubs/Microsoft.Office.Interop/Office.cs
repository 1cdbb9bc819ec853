// Stand-in for the Office primary interop assemblies Microsoft.Office.Interop.Word and .Excel (Word and Excel, host
// programs not on this machine): starting either application fails as it does where Office is not installed
// (REGDB_E_CLASSNOTREG), so no document is ever opened or converted.
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop
{
    internal static class NotInstalled
    {
        public static COMException Error(string program) =>
            new COMException("没有安装 " + program + "（类没有注册）", unchecked((int)0x80040154));
    }
}

namespace Microsoft.Office.Interop.Word
{
    public enum WdExportFormat { wdExportFormatXPS }

    public class Application
    {
        public Application() { throw NotInstalled.Error("Microsoft Word"); }
        public Documents Documents { get; }
        public void Quit() { }
    }

    public class Documents
    {
        public Document Open(string fileName) { throw NotInstalled.Error("Microsoft Word"); }
    }

    public class Document
    {
        public void ExportAsFixedFormat(string outputFileName, WdExportFormat exportFormat) { throw NotInstalled.Error("Microsoft Word"); }
        public void Close() { }
    }
}

namespace Microsoft.Office.Interop.Excel
{
    public enum XlFixedFormatType { xlTypeXPS }

    public class Application
    {
        public Application() { throw NotInstalled.Error("Microsoft Excel"); }
        public Workbooks Workbooks { get; }
        public void Quit() { }
    }

    public class Workbooks
    {
        public Workbook Open(string fileName) { throw NotInstalled.Error("Microsoft Excel"); }
    }

    public class Workbook
    {
        public void ExportAsFixedFormat(XlFixedFormatType type, string fileName) { throw NotInstalled.Error("Microsoft Excel"); }
        public void Close() { }
    }
}
