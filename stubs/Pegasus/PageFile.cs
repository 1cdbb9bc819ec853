// Stand-in for the Pegasus ImagXpress 7 file layer: reads and writes picture files page by page, TIFF through BitMiracle.LibTiff.NET (served), the rest through System.Drawing.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using BitMiracle.LibTiff.Classic;

namespace PegasusImaging.WinForms
{
    internal static class PageFile
    {
        public static bool IsTiff(string file)
        {
            var b = new byte[4];
            using (var fs = File.OpenRead(file)) if (fs.Read(b, 0, 4) < 4) return false;
            return (b[0] == 'I' && b[1] == 'I' && b[2] == 42) || (b[0] == 'M' && b[1] == 'M' && b[3] == 42);
        }

        public static int Count(string file)
        {
            if (new FileInfo(file).Length == 0) return 0;
            if (!IsTiff(file)) return 1;
            using (Tiff tif = Tiff.Open(file, "r")) return tif.NumberOfDirectories();
        }

        /// <summary>One page (from 0) as a 24-bit picture held in memory, so the file stays free.</summary>
        public static Bitmap Read(string file, int page)
        {
            if (!IsTiff(file))
                using (var img = Image.FromStream(new MemoryStream(File.ReadAllBytes(file)))) return To24(img);
            using (Tiff tif = Tiff.Open(file, "r"))
            {
                if (!tif.SetDirectory((short)page)) throw new ArgumentOutOfRangeException("page");
                int w = tif.GetField(TiffTag.IMAGEWIDTH)[0].ToInt(), h = tif.GetField(TiffTag.IMAGELENGTH)[0].ToInt();
                var raster = new int[w * h];
                if (!tif.ReadRGBAImageOriented(w, h, raster, Orientation.TOPLEFT)) throw new IOException("unreadable TIFF page");
                var bmp = new Bitmap(w, h, PixelFormat.Format24bppRgb);
                BitmapData bd = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, bmp.PixelFormat);
                var row = new byte[bd.Stride];
                for (int y = 0; y < h; y++)
                {
                    for (int x = 0; x < w; x++)
                    {
                        int p = raster[y * w + x];
                        row[x * 3] = (byte)Tiff.GetB(p); row[x * 3 + 1] = (byte)Tiff.GetG(p); row[x * 3 + 2] = (byte)Tiff.GetR(p);
                    }
                    Marshal.Copy(row, 0, bd.Scan0 + y * bd.Stride, bd.Stride);
                }
                bmp.UnlockBits(bd);
                return bmp;
            }
        }

        public static List<Bitmap> ReadAll(string file)
        {
            var pages = new List<Bitmap>();
            if (File.Exists(file))
                for (int i = 0, n = Count(file); i < n; i++) pages.Add(Read(file, i));
            return pages;
        }

        /// <summary>Writes the pages as one RGB TIFF (LZW); no pages leave an empty file.</summary>
        public static void WriteTiff(string file, IList<Bitmap> pages)
        {
            if (pages.Count == 0) { File.WriteAllBytes(file, new byte[0]); return; }
            using (Tiff tif = Tiff.Open(file, "w"))
                foreach (Bitmap page in pages)
                    using (Bitmap bmp = To24(page))
                    {
                        int w = bmp.Width, h = bmp.Height;
                        tif.SetField(TiffTag.IMAGEWIDTH, w); tif.SetField(TiffTag.IMAGELENGTH, h);
                        tif.SetField(TiffTag.SAMPLESPERPIXEL, 3); tif.SetField(TiffTag.BITSPERSAMPLE, 8);
                        tif.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB); tif.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG);
                        tif.SetField(TiffTag.COMPRESSION, Compression.LZW); tif.SetField(TiffTag.ROWSPERSTRIP, h);
                        tif.SetField(TiffTag.SUBFILETYPE, FileType.PAGE);
                        BitmapData bd = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, bmp.PixelFormat);
                        var row = new byte[bd.Stride];
                        for (int y = 0; y < h; y++)
                        {
                            Marshal.Copy(bd.Scan0 + y * bd.Stride, row, 0, bd.Stride);
                            for (int x = 0; x < w; x++) { byte t = row[x * 3]; row[x * 3] = row[x * 3 + 2]; row[x * 3 + 2] = t; }
                            tif.WriteScanline(row, y);
                        }
                        bmp.UnlockBits(bd);
                        tif.WriteDirectory();
                    }
        }

        public static void WriteJpeg(string file, Image img)
        {
            using (var ms = new MemoryStream())
            {
                img.Save(ms, ImageFormat.Jpeg);
                File.WriteAllBytes(file, ms.ToArray());
            }
        }

        public static Bitmap To24(Image img)
        {
            var bmp = new Bitmap(img.Width, img.Height, PixelFormat.Format24bppRgb);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                g.DrawImage(img, 0, 0, img.Width, img.Height);
            }
            return bmp;
        }
    }
}
