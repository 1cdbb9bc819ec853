using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using Newtonsoft.Json.Linq;

namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// 007's Tools (JSON, Base64, images, time) plus the tablet wire, process and raw-image helpers.
    /// </summary>
    public class Tools : TinyTerminalServiceApi.Tools
    {
        /// <summary>
        /// Runs each command line ("adb.exe forward ...") with its program taken from dir, waiting up to waitSeconds
        /// for each. A program that can't be started is noted in the output and the next command runs.
        /// </summary>
        public static string RunExe(string[] commands, string dir, int waitSeconds)
        {
            var output = new StringBuilder();
            foreach (string command in commands)
            {
                int space = command.IndexOf(' ');
                string exe = space < 0 ? command : command.Substring(0, space);
                try
                {
                    using (var p = Process.Start(new ProcessStartInfo(Path.Combine(dir, exe), space < 0 ? "" : command.Substring(space + 1))
                    {
                        WorkingDirectory = dir, UseShellExecute = false, CreateNoWindow = true, RedirectStandardOutput = true
                    }))
                    {
                        var read = p.StandardOutput.ReadToEndAsync();
                        if (!p.WaitForExit(waitSeconds * 1000)) p.Kill();
                        output.AppendLine(read.Result);
                    }
                }
                catch (Exception e)
                {
                    output.AppendLine(command + ": " + e.Message);
                }
            }
            return output.ToString();
        }

        /// <summary>The frame length as 4 bytes, high byte first.</summary>
        public static byte[] ToHBytes(int value) { return new[] { (byte)(value >> 24), (byte)(value >> 16), (byte)(value >> 8), (byte)value }; }

        /// <summary>4 bytes, high byte first, as an int.</summary>
        public static int ToHInt(byte[] data) { return data[0] << 24 | data[1] << 16 | data[2] << 8 | data[3]; }

        public static byte[] ToBytes(string text, Encoding encoding = null) { return (encoding ?? Encoding.UTF8).GetBytes(text); }

        public static string ByteToString(byte[] data, Encoding encoding = null) { return (encoding ?? Encoding.UTF8).GetString(data); }

        public static JObject ToJSON(string json) { return JObject.Parse(json); }

        /// <summary>Hex text ("4D42...") to bytes.</summary>
        public static byte[] StrToHexByte(string hex)
        {
            hex = hex.Replace(" ", "");
            return Enumerable.Range(0, hex.Length / 2).Select(i => Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray();
        }

        /// <summary>A raw RGB565 frame (2 bytes a pixel, low byte first, rows top down) as a 32-bit bitmap.</summary>
        public static Bitmap ToBitmap(byte[] rgb565, int width, int height)
        {
            var argb = new int[width * height];
            for (int i = 0; i < argb.Length; i++)
            {
                int v = rgb565[i * 2] | rgb565[i * 2 + 1] << 8, r = v >> 11, g = v >> 5 & 0x3F, b = v & 0x1F;
                argb[i] = unchecked((int)0xFF000000) | (r << 3 | r >> 2) << 16 | (g << 2 | g >> 4) << 8 | (b << 3 | b >> 2);
            }
            var bmp = new Bitmap(width, height, PixelFormat.Format32bppArgb);
            BitmapData data = bmp.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, bmp.PixelFormat);
            for (int y = 0; y < height; y++)
                Marshal.Copy(argb, y * width, data.Scan0 + y * data.Stride, width);
            bmp.UnlockBits(data);
            return bmp;
        }

        /// <summary>The image encoded in format; quality (0-100) applies to JPEG.</summary>
        public static byte[] BitmapToBytes(Image bmp, ImageFormat format, long quality)
        {
            ImageCodecInfo codec = ImageCodecInfo.GetImageEncoders().First(c => c.FormatID == format.Guid);
            var parameters = new EncoderParameters(1);
            parameters.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, quality);
            using (var ms = new MemoryStream())
            {
                bmp.Save(ms, codec, parameters);
                return ms.ToArray();
            }
        }
    }
}
