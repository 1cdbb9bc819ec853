// Stand-in for Spire.PDF (not served): load, page size, image stamp and save, handed on to PDFsharp 6 (served). No page renderer.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using PdfSharp.Drawing;
using PdfSharp.Pdf.IO;
using Spire.Pdf.Annotations;

namespace Spire.Pdf
{
    public enum FileFormat { PDF, XPS }

    public class PdfDocument
    {
        private PdfSharp.Pdf.PdfDocument doc;
        public PdfPageCollection Pages { get { return new PdfPageCollection(doc); } }

        public void LoadFromBytes(byte[] data) { LoadFromStream(new MemoryStream(data)); }
        public void LoadFromFile(string path) { using (var s = File.OpenRead(path)) LoadFromStream(s); }
        public void LoadFromStream(Stream stream)
        {
            doc = PdfReader.Open(stream, PdfDocumentOpenMode.Modify);
        }
        /// <summary>PDFsharp saves a document once: the saved bytes are loaded again so it can be changed and saved later.</summary>
        private byte[] Bytes()
        {
            var ms = new MemoryStream();
            doc.Save(ms, false);
            LoadFromBytes(ms.ToArray());
            return ms.ToArray();
        }
        public void SaveToFile(string path) { File.WriteAllBytes(path, Bytes()); }
        /// <summary>XPS is written by rendering the pages, which this stand-in can't do (003 shows PDFs as XPS).</summary>
        public void SaveToFile(string path, FileFormat format)
        {
            if (format != FileFormat.PDF) throw new NotSupportedException("Spire.Pdf stand-in: no page renderer for " + format);
            SaveToFile(path);
        }
        public Stream[] SaveToStream(FileFormat format) { return new Stream[] { new MemoryStream(Bytes()) }; }
        /// <summary>Rendering a page needs a PDF renderer, which this stand-in does not have.</summary>
        public Image SaveAsImage(int index)
        {
            throw new NotSupportedException("Spire.Pdf stand-in: no page renderer");
        }
    }

    public class PdfPageCollection
    {
        private readonly PdfSharp.Pdf.PdfDocument doc;
        internal PdfPageCollection(PdfSharp.Pdf.PdfDocument doc) { this.doc = doc; }
        public PdfPageBase this[int index] { get { return new PdfPageBase(doc.Pages[index]); } }
    }

    public class PdfPageBase
    {
        private readonly PdfSharp.Pdf.PdfPage page;
        internal PdfPageBase(PdfSharp.Pdf.PdfPage page) { this.page = page; AnnotationsWidget = new PdfAnnotationCollection(page); Canvas = new PdfCanvas(); }
        /// <summary>Page size in points, origin top left.</summary>
        public SizeF Size { get { return new SizeF((float)page.Width.Point, (float)page.Height.Point); } }
        public PdfAnnotationCollection AnnotationsWidget { get; private set; }
        public PdfCanvas Canvas { get; private set; }
    }

    public class PdfCanvas
    {
        /// <summary>Stamps are written into the page when inserted; nothing is pending here.</summary>
        public void Save() { }
    }

    public class PdfAnnotationCollection
    {
        private readonly PdfSharp.Pdf.PdfPage page;
        internal PdfAnnotationCollection(PdfSharp.Pdf.PdfPage page) { this.page = page; }
        /// <summary>Draws the stamp's normal appearance into the page at the stamp's rectangle, scaled from the template size.</summary>
        public void Insert(int index, PdfRubberStampAnnotation annotation)
        {
            var template = annotation.Appearance.Normal;
            float sx = annotation.Bounds.Width / template.Width, sy = annotation.Bounds.Height / template.Height;
            using (var gfx = XGraphics.FromPdfPage(page, XGraphicsPdfPageOptions.Append))
                foreach (var d in template.Graphics.Drawn)
                    using (var ms = new MemoryStream())
                    {
                        d.Image.Image.Save(ms, ImageFormat.Png);
                        ms.Position = 0;
                        var img = XImage.FromStream(ms);
                        gfx.DrawImage(img, annotation.Bounds.X + d.X * sx, annotation.Bounds.Y + d.Y * sy, d.Image.Image.Width * sx, d.Image.Image.Height * sy);
                    }
        }
    }
}

namespace Spire.Pdf.Graphics
{
    public class PdfImage
    {
        internal Image Image;
        public static PdfImage FromImage(Image image) { return new PdfImage { Image = image }; }
    }

    public class PdfTemplate
    {
        public float Width { get; private set; }
        public float Height { get; private set; }
        public PdfGraphics Graphics { get; } = new PdfGraphics();
        public PdfTemplate(float width, float height) { Width = width; Height = height; }
    }

    public class PdfGraphics
    {
        internal readonly List<(PdfImage Image, float X, float Y)> Drawn = new List<(PdfImage, float, float)>();
        /// <summary>Image at (x, y) in points, one point a pixel.</summary>
        public void DrawImage(PdfImage image, float x, float y) { Drawn.Add((image, x, y)); }
    }
}

namespace Spire.Pdf.Annotations
{
    public class PdfRubberStampAnnotation
    {
        internal RectangleF Bounds;
        public PdfRubberStampAnnotation(RectangleF rectangle) { Bounds = rectangle; }
        public SizeF Size { get { return Bounds.Size; } }
        public Appearance.PdfAppearance Appearance { get; set; }
    }
}

namespace Spire.Pdf.Annotations.Appearance
{
    public class PdfAppearance
    {
        public PdfAppearance(PdfRubberStampAnnotation annotation) { }
        public Graphics.PdfTemplate Normal { get; set; }
    }
}
