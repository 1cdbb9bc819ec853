/*
 * Writes a JPEG thumbnail of an image file by drawing a chosen source rectangle onto a white
 * bitmap of the target size.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace VelsaTo.Common
{
    /// <summary>
    /// 图片处理
    /// </summary>
    public static class ImageProcess
    {
        /// <summary>
        /// 生成缩略图：高宽缩放（可能变形）、按宽缩放（高按比例）、按高缩放（宽按比例）、指定宽高（居中裁剪）
        /// </summary>
        public static void MakeThumbnail(string strSrcFile, string strThumbFile, int iWidth, int iHeight, ThumbnailMode mode)
        {
            using (Image src = Image.FromFile(strSrcFile))
            {
                int x = 0, y = 0, w = src.Width, h = src.Height;
                switch (mode)
                {
                    case ThumbnailMode.按宽缩放:
                        // Integer math rounds down, e.g. 800x600 at width 200 gives height
                        // 600*200/800 = 150.
                        iHeight = src.Height * iWidth / src.Width;
                        break;
                    case ThumbnailMode.按高缩放:
                        iWidth = src.Width * iHeight / src.Height;
                        break;
                    case ThumbnailMode.指定宽高:
                        // A source wider than the target ratio is cropped at the sides, otherwise
                        // at top and bottom. For example, 800x600 into 200x200 gives w =
                        // 600*200/200 = 600 and x = (800-600)/2 = 100, a centred 600x600 square.
                        if ((double)src.Width / src.Height > (double)iWidth / iHeight)
                        {
                            w = src.Height * iWidth / iHeight;
                            x = (src.Width - w) / 2;
                        }
                        else
                        {
                            h = src.Width * iHeight / iWidth;
                            y = (src.Height - h) / 2;
                        }
                        break;
                }
                // Other modes keep the given size and draw the whole image, stretching it; Max(1,
                // ...) keeps the bitmap at least 1x1.
                using (var bmp = new Bitmap(Math.Max(1, iWidth), Math.Max(1, iHeight)))
                {
                    using (Graphics g = Graphics.FromImage(bmp))
                    {
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                        g.Clear(Color.White);
                        g.DrawImage(src, new Rectangle(0, 0, bmp.Width, bmp.Height), new Rectangle(x, y, w, h), GraphicsUnit.Pixel);
                    }
                    bmp.Save(strThumbFile, ImageFormat.Jpeg);
                }
            }
        }
    }
}
