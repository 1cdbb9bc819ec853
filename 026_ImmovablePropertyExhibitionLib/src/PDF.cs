/*
 * Wraps one Spire.Pdf document loaded from bytes, a file or a stream, and stamps an image onto a
 * page as a rubber-stamp annotation. The result can be written to a file, to streams, to a page
 * image or to a Base64 JPEG data URI. Stamping needs SetStamp first to fix the annotation
 * rectangle, then Draw, which scales the picture to that rectangle and attaches it, then Save. The
 * static test helpers run that sequence.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Spire.Pdf.Annotations.Appearance;
using Spire.Pdf.Graphics;
using Spire.Pdf;
using Spire.Pdf.Annotations;
using System.IO;
using System.Drawing.Imaging;

namespace ImmovablePropertyExhibitionLib
{
    public class PDF
    {
        PdfDocument doc = new PdfDocument();

        public PDF(byte[] pdfData)
        {
            this.doc.LoadFromBytes(pdfData);
        }
        public PDF(string pdfPath)
        {
            this.doc.LoadFromFile(pdfPath);
        }

        public PDF(Stream pdfStream)
        {
            this.doc.LoadFromStream(pdfStream);
        }





        /// <summary>
        /// Set by SetStamp and read by Draw; it stays null until SetStamp runs, so Draw called
        /// first fails on loStamp.Size.
        /// </summary>
        PdfRubberStampAnnotation loStamp;
        /// <summary>
        /// 设置图章属性
        /// </summary>
        /// <param name="x">距离X轴</param>
        /// <param name="y">距离Y轴</param>
        /// <param name="w">宽(毫米)</param>
        /// <param name="h">高(毫米)</param>
        public void SetStamp(float x, float y, float w, float h)
        {
            loStamp = new PdfRubberStampAnnotation(new RectangleF(new PointF(x, y), new SizeF(w, h)));
        }

        /// <summary>
        /// 取得PDF页面尺寸
        /// </summary>
        /// <param name="index">页码</param>
        /// <returns></returns>
        public SizeF GetPage(int index = 0)
        {
            return doc.Pages[index].Size;
        }


        /// <summary>
        /// 添加图片
        /// </summary>
        /// <param name="fileImage"></param>
        /// <param name="w"></param>
        /// <param name="h"></param>
        /// <param name="pageIndex"></param>
        public void Draw(string fileImage, float w, float h, int pageIndex = 0)
        {
            Draw(Tools.ReadImageFile(fileImage), w, h, pageIndex);
        }

        /// <summary>
        /// 添加图片
        /// </summary>
        /// <param name="image"></param>
        /// <param name="w"></param>
        /// <param name="h"></param>
        /// <param name="pageIndex"></param>
        public void Draw(Bitmap image, float w = -1, float h = -1, int pageIndex = 0)//添加图片
        {
            // The picture is scaled to the stamp rectangle with sizes rounded to whole pixels, so
            // a 75 by 30 stamp yields a 75 by 30 bitmap, and w and h left at -1 then take that
            // scaled size.
            image = Tools.KiResizeImage(image, Convert.ToInt32(loStamp.Size.Width), Convert.ToInt32(loStamp.Size.Height), 0);
            if (w == -1) w = image.Width;
            if (h == -1) h = image.Height;

            PdfPageBase page = doc.Pages[pageIndex];
            image = Tools.ToPng(image);
            image.MakeTransparent();
            PdfImage img = PdfImage.FromImage(image);//创建图片
            // The template is w by h and the image is drawn at its top-left corner without further
            // scaling.
            PdfTemplate overlayStampTemplate = new PdfTemplate(w, h);
            overlayStampTemplate.Graphics.DrawImage(img, 0, 0);
            PdfAppearance appearance = new PdfAppearance(loStamp);
            appearance.Normal = overlayStampTemplate;
            loStamp.Appearance = appearance;
            //insert the stamp at the first index. So that the overlayStampTemplate will not hide the text
            page.AnnotationsWidget.Insert(0, loStamp);
            page.Canvas.Save();

        }


        /// <summary>
        /// 保存成PDF文档
        /// </summary>
        /// <param name="saveFile">保存文件</param>
        public void Save(string saveFile)
        {
            doc.SaveToFile(saveFile);
        }



        /// <summary>
        /// 保存成流
        /// </summary>
        /// <returns></returns>
        public Stream[] Save()
        {
            // A call to Save() with no arguments binds to this overload rather than to Save(int)
            // with its default, so it returns the streams Spire.Pdf produces for the PDF format.
            return doc.SaveToStream(FileFormat.PDF);
        }


        public Image Save(int index = 0)
        {
            // Renders the page at index as an image through Spire.Pdf; callers need the explicit
            // index to reach this overload.
            return doc.SaveAsImage(index);
        }
        public string SaveBase64(int index = 0)
        {
            // The data URI names JPEG to match the format passed to Tools.ToBase64 for the
            // rendered page.
            return "data:image/jpeg;base64," + Tools.ToBase64(Save(index), ImageFormat.Jpeg);
        }



        //test
        public static void test(string saveFile, string pdfFile, Bitmap image, int pageIndex = 0)
        {

            // Loads the PDF, places a stamp 75 wide at (435, 405) that keeps the image's
            // proportions, draws the image at the stamp's size on the first page and saves to
            // saveFile.
            PDF oper = new PDF(pdfFile);
            // Width is 75 and height keeps the image's proportions. A 300x120 image gives
            // 120 * 75 / 300 = 30.
            oper.SetStamp(435, 405, 75, image.Height * 75f / image.Width);
            oper.Draw(image, -1, -1, 0);
            oper.Save(saveFile);
        }
        public static void test(string saveFile, string pdfFile, string imageFile, int pageIndex = 0)
        {

            PDF oper = new PDF(pdfFile);
            // Same sequence as the Bitmap overload, after reading the image from imageFile.
            var image = Tools.ReadImageFile(imageFile);
            oper.SetStamp(435, 405, 75, image.Height * 75f / image.Width);
            oper.Draw(image, -1, -1, 0);
            oper.Save(saveFile);
        }
    }


}
