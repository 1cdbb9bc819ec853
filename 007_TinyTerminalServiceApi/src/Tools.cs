using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using Newtonsoft.Json;

namespace TinyTerminalServiceApi
{
    /// <summary>
    /// JSON, Base64, image and time helpers (026's Tools extends this one).
    /// </summary>
    public class Tools
    {
        public static string ToJsonString(object obj) { return JsonConvert.SerializeObject(obj); }

        public static T ToObject<T>(string json) { return JsonConvert.DeserializeObject<T>(json); }

        /// <summary>Milliseconds since 1970-01-01 UTC.</summary>
        public static long GetTimeStamp() { return DateTimeOffset.UtcNow.ToUnixTimeMilliseconds(); }

        public static byte[] BitmapToByte(Image bmp, ImageFormat format = null)
        {
            using (var ms = new MemoryStream())
            {
                bmp.Save(ms, format ?? ImageFormat.Jpeg);
                return ms.ToArray();
            }
        }

        public static string ToBase64(Image bmp, ImageFormat format = null) { return Convert.ToBase64String(BitmapToByte(bmp, format)); }

        /// <summary>The stream stays open, as a Bitmap needs it.</summary>
        public static Bitmap ByteToBitmap(byte[] data) { return new Bitmap(new MemoryStream(data)); }

        /// <summary>Drops a "data:...;base64," prefix where there is one.</summary>
        private static byte[] FromBase64(string base64) { return Convert.FromBase64String(base64.Substring(base64.IndexOf(',') + 1)); }

        public static Bitmap Base64ToBitmap(string base64) { return ByteToBitmap(FromBase64(base64)); }

        public static void Base64ToOriFile(string base64, string path) { File.WriteAllBytes(path, FromBase64(base64)); }

        /// <summary>Reads the image into memory, so the file is not held open.</summary>
        public static Bitmap ReadImageFile(string path) { return ByteToBitmap(File.ReadAllBytes(path)); }

        /// <summary>Scales the image to newW x newH; mode 0 is high quality, any other value the default.</summary>
        public static Bitmap KiResizeImage(Bitmap bmp, int newW, int newH, int mode)
        {
            var b = new Bitmap(newW, newH);
            using (Graphics g = Graphics.FromImage(b))
            {
                if (mode == 0) g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                g.DrawImage(bmp, new Rectangle(0, 0, newW, newH), new Rectangle(0, 0, bmp.Width, bmp.Height), GraphicsUnit.Pixel);
            }
            return b;
        }

        /// <summary>The image re-encoded as PNG (32 bit with alpha).</summary>
        public static Bitmap ToPng(Bitmap bmp) { return ByteToBitmap(BitmapToByte(bmp, ImageFormat.Png)); }
    }
}
