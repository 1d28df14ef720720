// Stand-in for CSaveToTiff of the AdvImageProc image library, which is not served by any
// registry. It writes page images as a PDF (one page per image, each image embedded as JPEG at
// 96 dpi) and as a multi-page TIFF through BitMiracle.LibTiff.NET.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using BitMiracle.LibTiff.Classic;

namespace AdvImageProc
{
    public class CSaveToTiff
    {
        /// <summary>Writes the first <paramref name="count"/> images as the pages of a PDF; missing images are skipped.</summary>
        public void ConvertImgToPdf(Image[] images, int count, string fileName)
        {
            var pages = new List<Image>();
            for (int i = 0; i < Math.Min(count, images.Length); i++) if (images[i] != null) pages.Add(images[i]);
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
            {
                var offsets = new List<long>();
                Action<string> write = s => { byte[] b = Encoding.ASCII.GetBytes(s); fs.Write(b, 0, b.Length); };
                Action<int> begin = n => { while (offsets.Count < n) offsets.Add(0); offsets[n - 1] = fs.Position; write(n + " 0 obj\n"); };
                write("%PDF-1.4\n");
                begin(1); write("<< /Type /Catalog /Pages 2 0 R >>\nendobj\n");
                var kids = new StringBuilder();
                for (int i = 0; i < pages.Count; i++) kids.Append(3 + i * 3).Append(" 0 R ");
                begin(2); write("<< /Type /Pages /Kids [" + kids + "] /Count " + pages.Count + " >>\nendobj\n");
                for (int i = 0; i < pages.Count; i++)
                {
                    int page = 3 + i * 3;
                    float w = pages[i].Width * 0.75f, h = pages[i].Height * 0.75f;
                    string size = w.ToString("0.##", System.Globalization.CultureInfo.InvariantCulture) + " " + h.ToString("0.##", System.Globalization.CultureInfo.InvariantCulture);
                    begin(page);
                    write("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " + size + "] /Resources << /XObject << /Im0 " + (page + 2) + " 0 R >> >> /Contents " + (page + 1) + " 0 R >>\nendobj\n");
                    string content = "q " + size.Replace(" ", " 0 0 ") + " 0 0 cm /Im0 Do Q";
                    begin(page + 1); write("<< /Length " + content.Length + " >>\nstream\n" + content + "\nendstream\nendobj\n");
                    byte[] jpeg;
                    using (var ms = new MemoryStream()) { pages[i].Save(ms, ImageFormat.Jpeg); jpeg = ms.ToArray(); }
                    begin(page + 2);
                    write("<< /Type /XObject /Subtype /Image /Width " + pages[i].Width + " /Height " + pages[i].Height +
                          " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " + jpeg.Length + " >>\nstream\n");
                    fs.Write(jpeg, 0, jpeg.Length);
                    write("\nendstream\nendobj\n");
                }
                long xref = fs.Position;
                var sb = new StringBuilder("xref\n0 " + (offsets.Count + 1) + "\n0000000000 65535 f \n");
                foreach (long o in offsets) sb.Append(o.ToString("0000000000")).Append(" 00000 n \n");
                sb.Append("trailer\n<< /Size " + (offsets.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
                write(sb.ToString());
            }
        }

        /// <summary>Writes the images (missing ones skipped) as the pages of one RGB TIFF; type names the format, only "TIFF" is written.</summary>
        public void saveMultipage(Image[] images, string fileName, string type)
        {
            if (!string.Equals(type, "TIFF", StringComparison.OrdinalIgnoreCase)) throw new NotSupportedException(type);
            var pages = new List<Image>();
            foreach (Image img in images) if (img != null) pages.Add(img);
            using (Tiff tif = Tiff.Open(fileName, "w"))
            {
                for (int p = 0; p < pages.Count; p++)
                {
                    using (var bmp = new Bitmap(pages[p].Width, pages[p].Height, PixelFormat.Format24bppRgb))
                    {
                        using (Graphics g = Graphics.FromImage(bmp)) { g.Clear(Color.White); g.DrawImage(pages[p], 0, 0, bmp.Width, bmp.Height); }
                        tif.SetField(TiffTag.IMAGEWIDTH, bmp.Width);
                        tif.SetField(TiffTag.IMAGELENGTH, bmp.Height);
                        tif.SetField(TiffTag.SAMPLESPERPIXEL, 3);
                        tif.SetField(TiffTag.BITSPERSAMPLE, 8);
                        tif.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB);
                        tif.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG);
                        tif.SetField(TiffTag.COMPRESSION, Compression.LZW);
                        tif.SetField(TiffTag.ROWSPERSTRIP, bmp.Height);
                        tif.SetField(TiffTag.SUBFILETYPE, FileType.PAGE);
                        tif.SetField(TiffTag.PAGENUMBER, p, pages.Count);
                        BitmapData data = bmp.LockBits(new Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
                        var row = new byte[bmp.Width * 3];
                        for (int y = 0; y < bmp.Height; y++)
                        {
                            System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, row.Length);
                            for (int x = 0; x < row.Length; x += 3) { byte b = row[x]; row[x] = row[x + 2]; row[x + 2] = b; }
                            tif.WriteScanline(row, y);
                        }
                        bmp.UnlockBits(data);
                        tif.WriteDirectory();
                    }
                }
            }
        }
    }
}
