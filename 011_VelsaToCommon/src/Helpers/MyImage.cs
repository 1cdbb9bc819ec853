/*
 * Converts images between files, Base64 text, GDI+ bitmaps and WPF image sources, and re-encodes
 * them as JPEG at a chosen quality. The WPF loaders read the whole file or Base64 data into memory
 * and decode with OnLoad caching, so no file or stream stays in use; ToJPG loads its input through
 * GetBitmapImage this way. The GDI+ paths decode into a Bitmap, redraw it onto a new Bitmap of the
 * same size and save it through the JPEG encoder found by GetEncoderInfo. ByteToBase64LimitSize
 * repeats that at falling quality until a size target is met.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using System.Windows;
using System.Windows.Media.Imaging;
using System.Windows.Interop;
using System.Runtime.InteropServices;
using static System.Drawing.Drawing2D.CompositingMode;
using static System.Drawing.Drawing2D.CompositingQuality;
using static System.Drawing.Drawing2D.InterpolationMode;
using static System.Drawing.Drawing2D.SmoothingMode;
using static System.Drawing.GraphicsUnit;
using static System.Drawing.Imaging.ImageFormat;
using System.Windows.Media;

namespace VelsaTo.Common.Helpers
{
    public class MyImage
    {
        /// <summary>
        /// Native GDI call that frees an object handle such as the HBITMAP from GetHbitmap; it
        /// returns true on success.
        /// </summary>
        [DllImport("gdi32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        private static extern bool DeleteObject(IntPtr hObject);
        /// <summary>
        /// 将Bitmap转ImageSource
        /// </summary>
        /// <param name="bitmap">传入的Bitmap</param>
        /// <returns></returns>
        public static ImageSource BitmapToImageSource(System.Drawing.Bitmap bitmap)
        {
            // GetHbitmap creates a GDI handle that is released once the source is created.
            IntPtr hBitmap = bitmap.GetHbitmap();
            try
            {
                // Int32Rect.Empty takes the whole bitmap, and IntPtr.Zero supplies no palette.
                return Imaging.CreateBitmapSourceFromHBitmap(
                           hBitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions()
                           );
            }
            finally
            {
                DeleteObject(hBitmap);
            }
        }

        /// <summary>
        /// 根据路径获取Imaging.BitmapImage
        /// </summary>
        /// <param name="imagePath"></param>
        /// <returns></returns>
        public static BitmapImage GetBitmapImage(string imagePath)
        {
            try
            {
                BitmapImage bitmapImage = new BitmapImage();

                // A missing file does not throw: the new BitmapImage is returned without BeginInit
                // or EndInit, and null comes back only when decoding fails.
                if (File.Exists(imagePath))
                {
                    //读取文件的方式会导致文件一直被占用
                    bitmapImage.BeginInit();
                    // OnLoad decodes everything during EndInit, so the memory stream can be
                    // disposed at the end of the using block; Freeze makes the image read-only so
                    // it can be used from other threads.
                    bitmapImage.CacheOption = BitmapCacheOption.OnLoad;
                    using (Stream ms = new MemoryStream(File.ReadAllBytes(imagePath)))
                    {
                        bitmapImage.StreamSource = ms;
                        bitmapImage.EndInit();
                        bitmapImage.Freeze();
                    }
                }

                return bitmapImage;
            }
            catch (Exception ee)
            {
                return null;
            }
        }


        /// <summary>
        /// 将base64转换为ImageSource
        /// </summary>
        /// <returns></returns>
        public static BitmapImage Base64ToBitmapImage(string imageBASE64)
        {
            try
            {
                // Null or empty input gives null straight away; malformed Base64 or undecodable
                // data gives null through the catch.
                if (string.IsNullOrEmpty(imageBASE64)) return null;
                BitmapImage bitmapImage = new BitmapImage();
                bitmapImage.BeginInit();
                bitmapImage.CacheOption = BitmapCacheOption.OnLoad;
                using (Stream ms = new MemoryStream(Convert.FromBase64String(imageBASE64)))
                {
                    bitmapImage.StreamSource = ms;
                    bitmapImage.EndInit();
                    bitmapImage.Freeze();
                }
                return bitmapImage;
            }
            catch (Exception exception)
            {
                return null;
            }
        }

        /// <summary>
        ///  根据路径获取base64字符串
        /// </summary>
        /// <returns></returns>
        public static string GetBase64ByPath(string Imagefilename)
        {
            try
            {
                // The file is re-encoded as JPEG at the encoder's default quality whatever its
                // original format, so any transparency is lost. A Bitmap opened from a path keeps
                // the file open until it is disposed.
                Bitmap bmp = new Bitmap(Imagefilename);
                System.IO.MemoryStream ms = new System.IO.MemoryStream();
                bmp.Save(ms, ImageFormat.Jpeg);
                byte[] arr = new byte[ms.Length];
                ms.Position = 0;
                ms.Read(arr, 0, (int)ms.Length);
                ms.Close();
                bmp.Dispose();
                return Convert.ToBase64String(arr);
            }
            catch(Exception ee)
            {
                return null;
            }
            
        }

        /// <summary>  
        /// 通过指定品质压缩图片 
        /// </summary>  
        /// <param name="sourceFile">源文件</param>  
        /// <param name="quality">压缩品质,越高压缩越小</param>  
        /// <param name="outputFile">输出文件</param>  
        /// <returns></returns>  
        public static bool CompressByQuality(string sourceFile, int quality, string outputFile)
        {
            bool result = false;
            try
            {
                // quality is the GDI+ JPEG Quality value from 0 to 100, where a higher number
                // keeps more detail and gives a larger file.
                result = ThumImageByQuality(sourceFile, quality, outputFile);
            }
            catch
            {
                result = false;
            }
            return result;
        }

        /// <summary>
        /// 通过指定品质压缩图片  原文件压缩后覆盖
        /// </summary>
        /// <param name="sourceFile"></param>
        /// <param name="quality"></param>
        /// <returns></returns>
        public static bool CompressByQuality(string sourceFile, int quality)
        {
            bool result = false;
            try
            {
                // Input and output are the same path. This works because ThumImageByQuality
                // disposes the source Bitmap, which releases the file, before it saves.
                result = ThumImageByQuality(sourceFile, quality, sourceFile);
            }
            catch
            {
                result = false;
            }
            return result;
        }


        /// <summary>
        /// byte[]转BASE64 
        /// </summary>  
        /// <param name="sourceFile">源文件</param>  
        /// <returns></returns>  
        ///
        public static string ByteToBase64(byte[] sourceFile)
        {
            return Convert.ToBase64String(sourceFile);
        }


        /// <summary>
        ///  byte[]转BASE64  带大小限制
        /// </summary>
        /// <param name="sourceFile">源文件</param>
        /// <param name="size">压缩大小KB</param>
        /// <returns></returns>
        public static string ByteToBase64LimitSize(byte[] sourceFile, double size)
        {
            // size is compared with the length of the Base64 text in KB, which is about 4/3 of the
            // JPEG byte size. The first pass uses quality 80; each later pass lowers it by 10,
            // down to 0 on the eighth, and re-encodes the previous pass's output rather than the
            // original.
            string str = ByteToBase64LimitQuality(sourceFile, 80);
          
            double size1 = str.Length / 1024d;
            // Stops as soon as the text fits. For size 100, a first result of 150 KB and a
            // quality-70 result of 95 KB end the loop after one pass. If even quality 0 is too
            // large, that last result is returned anyway.
            for (int i = 1; i <= 8 && size1 > size; i++)
            {
                byte[] arr = Convert.FromBase64String(str);
                str = ByteToBase64LimitQuality(arr, 80 - (i * 10));
                size1 = str.Length / 1024d;
            }

            return str;
        }
      
        /// <summary>
        /// 按质量转BASE64
        /// </summary>
        /// <param name="sourceFile"></param>
        /// <param name="quality"></param>
        /// <returns></returns>
        public static string ByteToBase64LimitQuality(byte[] sourceFile, int quality)
        {
            // The source bytes may be in any format GDI+ can decode; the output is always JPEG.
            System.IO.MemoryStream ms = new System.IO.MemoryStream(sourceFile);
            System.Drawing.Image sourceImage = new System.Drawing.Bitmap(ms);
            ImageCodecInfo imageEncoder = GetEncoderInfo("image/jpeg");
            System.Drawing.Imaging.Encoder imageEncoderParam = System.Drawing.Imaging.Encoder.Quality;
            EncoderParameters imageEncoderParams = new EncoderParameters(1);
            EncoderParameter imageEncoderParamEncoderParameter = new EncoderParameter(imageEncoderParam, quality);
            imageEncoderParams.Param[0] = imageEncoderParamEncoderParameter;
            float width = sourceImage.Width;
            float height = sourceImage.Height;
            // Drawing with an explicit width and height keeps the output at the source's pixel
            // size rather than scaling by its DPI, and the copy lets the source image be disposed
            // before the save.
            Bitmap destBitmap = new Bitmap((int)width, (int)height);
            Graphics destGraphics = Graphics.FromImage(destBitmap);
            destGraphics.DrawImage(sourceImage, 0, 0, width, height);
            sourceImage.Dispose();
            destGraphics.Dispose();
            ms = new System.IO.MemoryStream();
            destBitmap.Save(ms, imageEncoder, imageEncoderParams);
            byte[] arr = new byte[ms.Length];
            ms.Seek(0, System.IO.SeekOrigin.Begin);
            ms.Read(arr, 0, arr.Length);
            return Convert.ToBase64String(arr);
        }

        /// <summary>  
        /// 生成指定品质和大小的图片  
        /// </summary>  
        /// <param name="sourceFile">源文件</param>  
        /// <param name="quality">图片品质</param>  
        /// <param name="outputPath">图片输出路径</param>  
        /// <returns></returns>  
        private static bool ThumImageByQuality(string sourceFile, long quality, string outputFile)
        {
            // Same decode, redraw and encode steps as ByteToBase64LimitQuality, but reading from
            // and writing to files; any exception, including an unreadable source, returns false.
            bool bSuccess = false;
            try
            {
                long quality1 = quality;
                System.Drawing.Image sourceImage;
                sourceImage = new System.Drawing.Bitmap(sourceFile);
                ImageCodecInfo imageEncoder = GetEncoderInfo("image/jpeg");
                System.Drawing.Imaging.Encoder imageEncoderParam = System.Drawing.Imaging.Encoder.Quality;
                EncoderParameters imageEncoderParams = new EncoderParameters(1);
                EncoderParameter imageEncoderParamEncoderParameter = new EncoderParameter(imageEncoderParam, quality1);
                imageEncoderParams.Param[0] = imageEncoderParamEncoderParameter;
                float width = sourceImage.Width;
                float height = sourceImage.Height;
                Bitmap destBitmap = new Bitmap((int)width, (int)height);
                Graphics destGraphics = Graphics.FromImage(destBitmap);
                destGraphics.DrawImage(sourceImage, 0, 0, width, height);
                // Disposing the source before Save releases its file, which lets outputFile be the
                // same path as sourceFile.
                sourceImage.Dispose();
                destGraphics.Dispose();
                destBitmap.Save(outputFile, imageEncoder, imageEncoderParams);
                bSuccess = true;
            }
            catch
            {
                bSuccess = false;
            }
            return bSuccess;
        }

        /// <summary>
        /// 任何转JPG
        /// </summary>
        /// <param name="filepath"></param>
        /// <returns></returns>
        public static string ToJPG(string filepath,bool deleteOld = false)
        {
            try
            {
                var oldpath = filepath;
                BitmapImage bitmapImage = GetBitmapImage(filepath);
                JpegBitmapEncoder encoder = new JpegBitmapEncoder();
                encoder.Frames.Add(BitmapFrame.Create(bitmapImage));
                // The output always goes to temp/picture under the base directory, keeping the
                // original base name: "C:\x\scan.png" becomes ...temp/picture/scan.jpg, and an
                // earlier file with that name is overwritten.
                string newpath = AppDomain.CurrentDomain.BaseDirectory + "temp/picture/" + Path.GetFileNameWithoutExtension(filepath) + ".jpg";
                MyIO.CreateDirectory(Path.GetDirectoryName(newpath));
                FileStream fs = new FileStream(newpath, FileMode.Create, FileAccess.ReadWrite);
                encoder.Save(fs);
                fs.Close();
                // The source is deleted only after the JPEG has been written and closed.
                if (deleteOld)
                {
                    File.Delete(filepath);
                }
                return newpath;
            }
            catch (Exception ee)
            {
                MyLog.Log(ee.Message);
                // On failure there is no path: null is returned and the message is only logged.
                return null;
            }
        }

        /// <summary>  
        /// 获取图片编码信息  
        /// </summary>  
        /// <param name="mimeType">编码类型</param>  
        /// <returns></returns>  
        public static ImageCodecInfo GetEncoderInfo(String mimeType)
        {
            // Linear search by exact MIME string; an unknown or differently spelled type such as
            // "image/jpg" returns null.
            int j;
            ImageCodecInfo[] encoders;
            encoders = ImageCodecInfo.GetImageEncoders();
            for (j = 0; j < encoders.Length; j++)
            {
                if (encoders[j].MimeType == mimeType)
                    return encoders[j];
            }
            return null;
        }
        /// <summary>
        /// 图片base64转化为image
        /// </summary>
        public static System.Drawing.Image GetImgByBase64String(string imgStr)
        {
            // Unlike Base64ToBitmapImage, nothing is caught here: malformed Base64 throws
            // FormatException, and undecodable data throws from FromStream.
            byte[] arr = Convert.FromBase64String(imgStr);
            MemoryStream ms = new MemoryStream(arr);
            // The stream is left open because GDI+ needs it for the lifetime of a
            // stream-backed Image.
            System.Drawing.Image img = System.Drawing.Image.FromStream(ms);
            return img;
        }
    }
}
