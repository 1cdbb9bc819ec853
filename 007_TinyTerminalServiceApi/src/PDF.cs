using System;
using System.Drawing;
using System.IO;

namespace TinyTerminalServiceApi
{
    /// <summary>
    /// PDF操作类
    /// </summary>
    public class PDF
    {
        /// <summary>
        /// PDF文档对象
        /// </summary>
        private Spire.Pdf.PdfDocument doc = new Spire.Pdf.PdfDocument();
        /// <summary>
        /// 印章
        /// </summary>
        private Spire.Pdf.Annotations.PdfRubberStampAnnotation loStamp;

        #region 初始化
        /// <summary>
        /// PDF初始化
        /// </summary>
        /// <param name="pdfData">PDF文件字节数组</param>
        public PDF(byte[] pdfData)
        {
            this.doc.LoadFromBytes(pdfData);
        }

        /// <summary>
        /// PDF初始化
        /// </summary>
        /// <param name="pdfPath">PDF文件路径</param>
        public PDF(string pdfPath)
        {

            this.doc.LoadFromFile(pdfPath);
        }

        /// <summary>
        /// PDF初始化
        /// </summary>
        /// <param name="pdfStream">PDF文件流</param>
        public PDF(Stream pdfStream)
        {

            this.doc.LoadFromStream(pdfStream);
        }
        #endregion

        #region 写入

        /// <summary>
        /// 设置指定PDF页码的印章
        /// </summary>
        /// <param name="x">印章X位置</param>
        /// <param name="y">印章Y位置</param>
        /// <param name="w">印章宽度</param>
        /// <param name="h">印章高度</param>
        public void SetStamp(float x, float y, float w, float h)
        {
            // Must be called before Draw, which reads loStamp.Size. Without it, Draw throws
            // NullReferenceException.
            this.loStamp = new Spire.Pdf.Annotations.PdfRubberStampAnnotation(
                new RectangleF(
                    new PointF(x, y),
                    new SizeF(w, h)
                )
            );
        }
        /// <summary>
        /// 获取页面大小
        /// </summary>
        /// <param name="index">页码</param>
        /// <returns>返回页面大小</returns>
        public SizeF GetPage(int index = 0)
        {
            // index is zero-based. An out-of-range page throws.
            return this.doc.Pages[index].Size;
        }
        /// <summary>
        /// 写入印章
        /// </summary>
        /// <param name="fileImage">图片路径</param>
        /// <param name="w">印章宽度</param>
        /// <param name="h">印章高度</param>
        /// <param name="pageIndex">页面索引</param>
        public void Draw(string fileImage, float w, float h, int pageIndex = 0)
        {
            this.Draw(Tools.ReadImageFile(fileImage), w, h, pageIndex);
        }
        /// <summary>
        /// 写入印章
        /// </summary>
        /// <param name="image">图片对象</param>
        /// <param name="w">印章宽度</param>
        /// <param name="h">印章高度</param>
        /// <param name="pageIndex">页面索引</param>
        public void Draw(Bitmap image, float w = -1, float h = -1, int pageIndex = 0)
        {
            // The image is scaled to the stamp rectangle, rounded by Convert.ToInt32 (to even). A
            // 75 x 56.25 stamp gives a 75 x 56 image.
            image = Tools.KiResizeImage(image, Convert.ToInt32(loStamp.Size.Width), Convert.ToInt32(loStamp.Size.Height), 0);//按指定大小调整图片尺寸
            // -1 means "use the resized image size", so w/h default to the stamp size, not the
            // source image size.
            if (w == -1)
            {
                w = image.Width;
            }
            if (h == -1)
            {
                h = image.Height;
            }

            #region 添加水印到PDF文档
            Spire.Pdf.PdfPageBase page = doc.Pages[pageIndex];
            // MakeTransparent() clears the colour of the lower-left pixel. The seal's background
            // colour must reach that corner.
            image = Tools.ToPng(image);
            image.MakeTransparent();

            Spire.Pdf.Graphics.PdfImage pdfImage = Spire.Pdf.Graphics.PdfImage.FromImage(image);//转成pdf格式的图片
            Spire.Pdf.Graphics.PdfTemplate pdfTemplate = new Spire.Pdf.Graphics.PdfTemplate(w, h);//印章画板
            pdfTemplate.Graphics.DrawImage(pdfImage, 0, 0);
            //设置印章属性
            Spire.Pdf.Annotations.Appearance.PdfAppearance apr = new Spire.Pdf.Annotations.Appearance.PdfAppearance(this.loStamp);
            apr.Normal = pdfTemplate;
            this.loStamp.Appearance = apr;
            page.AnnotationsWidget.Insert(0, this.loStamp);
            page.Canvas.Save();
            #endregion
        }
        /// <summary>
        /// 保存
        /// </summary>
        /// <param name="saveFile">保存路径</param>
        public void Save(string saveFile)
        {
            this.doc.SaveToFile(saveFile);
        }
        /// <summary>
        /// 保存
        /// </summary>
        /// <returns>返回文件流</returns>
        public Stream[] Save()
        {
            return this.doc.SaveToStream(Spire.Pdf.FileFormat.PDF);
        }
        /// <summary>
        /// 把pdf文件指定页数转化位Image
        /// </summary>
        /// <param name="index">页码</param>
        /// <returns>转化位Image的结果</returns>
        public Image Save(int index = 0)
        {
            return this.doc.SaveAsImage(index);
        }
        /// <summary>
        /// 将pdf文件指定页数转化位Image,然后将Image转换成Base64
        /// </summary>
        /// <param name="index">页码</param>
        /// <returns>返回一个Base64</returns>
        public string SaveBase64(int index = 0)
        {
            // The prefix says JPEG because ToBase64 encodes with ImageFormat.Jpeg. Change both
            // together.
            return "data:image/jpeg;base64," + Tools.ToBase64(this.Save(index), System.Drawing.Imaging.ImageFormat.Jpeg);//Jpeg格式转Base64
        }

        #endregion

        #region 静态方法

        /// <summary>
        /// 打印测试
        /// </summary>
        /// <param name="saveFile">保存路径</param>
        /// <param name="pdfFile">PDF文件路径</param>
        /// <param name="image">图片对象</param>
        /// <param name="pageIndex">页面索引</param>
        public static void test(string saveFile, string pdfFile, Bitmap image, int pageIndex = 0)
        {
            PDF pdf = new PDF(pdfFile);
            // Width is fixed at 75 and height keeps the aspect ratio. A 300x200 image gives
            // 200*75f/300 = 50. The 75f keeps the division in float.
            pdf.SetStamp(435, 405, 75, image.Height * 75f / image.Width);
            pdf.Draw(image, -1, -1, 0);
            pdf.Save(saveFile);
        }
        /// <summary>
        /// 打印测试
        /// </summary>
        /// <param name="saveFile">保存路径</param>
        /// <param name="pdfFile">PDF文件路径</param>
        /// <param name="imageFile">图片对象</param>
        /// <param name="pageIndex">页面索引</param>
        public static void test(string saveFile, string pdfFile, string imageFile, int pageIndex = 0)
        {
            PDF pdf = new PDF(pdfFile);
            Bitmap image = Tools.ReadImageFile(imageFile);
            // Same aspect-ratio sizing as the Bitmap overload.
            pdf.SetStamp(435, 405, 75, image.Height * 75f / image.Width);
            pdf.Draw(image, -1, -1, 0);
            pdf.Save(saveFile);
        }

        #endregion
    }
}
