// Stand-in for O2S.Components.PDFRender4NET.PDFFile: the page count is read with PDFsharp; no PDF renderer is to be had, so a page image is refused.
using System;
using System.Drawing;
using PdfSharp.Pdf.IO;

namespace O2S.Components.PDFRender4NET
{
    public class PDFFile : IDisposable
    {
        private PDFFile(int pageCount)
        {
            PageCount = pageCount;
        }

        public int PageCount { get; }

        public static PDFFile Open(string path)
        {
            using (var document = PdfReader.Open(path, PdfDocumentOpenMode.Import))
                return new PDFFile(document.PageCount);
        }

        public Bitmap GetPageImage(int pageIndex, float dpi)
        {
            throw new NotSupportedException("PDF page rendering (PDFRender4NET) is not available.");
        }

        public void Dispose()
        {
        }
    }
}
