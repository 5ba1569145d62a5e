// Stand-in for the PDF core (BelvoRo.Pdf2.Module.exe): writes a page image as a TIFF file (RGB, Deflate, with its
// resolution), since libgdiplus writes TIFF uncompressed and without a resolution.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Compression;
using System.Runtime.InteropServices;

namespace BelvoRo.Pdf2.Module
{
    internal static class Tiff
    {
        public static void Write(Bitmap image, double dpi, string path)
        {
            int width = image.Width, height = image.Height;
            BitmapData data = image.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
            var row = new byte[data.Stride];
            var rgb = new byte[width * 3];
            var packed = new MemoryStream();
            uint a = 1, b = 0;
            // zlib stream (RFC 1950): header, raw deflate, Adler-32 of the uncompressed data.
            packed.WriteByte(0x78);
            packed.WriteByte(0x9C);
            using (var deflate = new DeflateStream(packed, CompressionLevel.Optimal, true))
            {
                for (int y = 0; y < height; y++)
                {
                    Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, row.Length);
                    for (int x = 0; x < width; x++)
                    {
                        rgb[x * 3] = row[x * 3 + 2];
                        rgb[x * 3 + 1] = row[x * 3 + 1];
                        rgb[x * 3 + 2] = row[x * 3];
                    }
                    foreach (byte v in rgb)
                    {
                        a = (a + v) % 65521;
                        b = (b + a) % 65521;
                    }
                    deflate.Write(rgb, 0, rgb.Length);
                }
            }
            image.UnlockBits(data);
            uint adler = (b << 16) | a;
            packed.Write(new[] { (byte)(adler >> 24), (byte)(adler >> 16), (byte)(adler >> 8), (byte)adler }, 0, 4);

            const int Entries = 12;
            uint ifd = 8, extra = ifd + 2 + Entries * 12 + 4, pixels = extra + 6 + 16;
            uint resolution = (uint)Math.Round(dpi * 100);
            using (var output = new BinaryWriter(File.Create(path)))
            {
                output.Write(new byte[] { (byte)'I', (byte)'I', 42, 0 });
                output.Write(ifd);
                output.Write((ushort)Entries);
                Entry(output, 256, 4, 1, (uint)width);
                Entry(output, 257, 4, 1, (uint)height);
                Entry(output, 258, 3, 3, extra);            // BitsPerSample 8,8,8
                Entry(output, 259, 3, 1, 8);                // Deflate
                Entry(output, 262, 3, 1, 2);                // RGB
                Entry(output, 273, 4, 1, pixels);
                Entry(output, 277, 3, 1, 3);
                Entry(output, 278, 4, 1, (uint)height);
                Entry(output, 279, 4, 1, (uint)packed.Length);
                Entry(output, 282, 5, 1, extra + 6);
                Entry(output, 283, 5, 1, extra + 14);
                Entry(output, 296, 3, 1, 2);                // inch
                output.Write(0u);
                output.Write((ushort)8); output.Write((ushort)8); output.Write((ushort)8);
                output.Write(resolution); output.Write(100u);
                output.Write(resolution); output.Write(100u);
                packed.WriteTo(output.BaseStream);
            }
        }

        private static void Entry(BinaryWriter output, ushort tag, ushort type, uint count, uint value)
        {
            output.Write(tag);
            output.Write(type);
            output.Write(count);
            // A SHORT value sits in the first two bytes of the value field.
            output.Write(type == 3 && count == 1 ? value & 0xFFFF : value);
        }
    }
}
