// Stand-in for Pegasus PrintPro 3 (PegasusImaging.WinForms.PrintPro3): printers are devices not to be had here, so it lists none and a print job cannot start.
using System;
using System.Drawing;

namespace PegasusImaging.WinForms.PrintPro3
{
    public enum peScaleMode { peMillimeter, ScaleInMillimeters = peMillimeter }
    public enum pePrintError { PRN_NO_ERR }

    /// <summary>Licence unlock: the stand-in holds no valid key, so every code is refused.</summary>
    public static class UnlockPICPrintPro
    {
        public static void PS_Unlock(int pw1, int pw2, int pw3, int pw4) { throw new UnauthorizedAccessException("PrintPro: unlock code refused"); }
    }

    public class PICPrintPro
    {
        const string NoPrinter = "没有可用的打印机";

        public peScaleMode ScaleMode { get; set; }
        public bool UseDefaultPrinter { get; set; }
        public bool AutoMargin { get; set; }
        public double Lmargin { get; set; }
        public double TMargin { get; set; }
        public double BMargin { get; set; }
        public double ScaleWidth { get { return 0; } }
        public double ScaleHeight { get { return 0; } }
        public int PaperSize { get; set; }
        public int ColorMode { get; set; }
        public int PrintQuality { get; set; }
        public double Zoom { get; set; }
        public int Orientation { get; set; }
        public bool PrintPreviewOnly { get; set; }
        public Image Picture { get; set; }
        public Image PrintPreviewPicture { get { return null; } }
        public int PrintError { get { return (int)pePrintError.PRN_NO_ERR; } }

        public int NumPrinters { get { return 0; } }
        public string PrinterName { get { return string.Empty; } }
        public int NumPapers { get { return 0; } }
        public string PaperName(int index) { throw new ArgumentOutOfRangeException("index"); }
        public int PaperID(int index) { throw new ArgumentOutOfRangeException("index"); }

        public void SelectPrinter(int number) { throw new InvalidOperationException(NoPrinter); }
        public void StartPrintDoc() { throw new InvalidOperationException(NoPrinter); }
        public void StartPrintPreview() { throw new InvalidOperationException(NoPrinter); }
        public void PrintPicture(double left, double top, double width, double height, double srcLeft, double srcTop, double srcWidth, double srcHeight, bool keepAspect) { throw new InvalidOperationException(NoPrinter); }
        public void NewPage() { throw new InvalidOperationException(NoPrinter); }
        public void GetPrintPreview(int page) { throw new InvalidOperationException(NoPrinter); }
        public void EndPrintDoc() { }
        public void EndPrintPreview() { }
    }
}
