/*
 * Turns the left strip of a bitmap into one inkjet print row. The top 24 pixels of each column
 * become three bytes, one bit per pixel, with the bit set when the pixel is not exactly white. The
 * packed bytes may be passed through BPEConvert.Encode, and inkjetRowData then appends CR LF and
 * prefixes a two-byte length. Any exception is traced and makes the result null.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Diagnostics;
using System.Drawing;
using BPELib_DotNet;

namespace Lanvono.Lib.Utils
{
    public class InkjetLib
    {
        /// <summary>
        /// Pixel rows read per column. Shorter bitmaps are rejected up front because GetPixel is
        /// called for every y from 0 through 23.
        /// </summary>
        private const int BMP_HEIGHT = 24;

        /// <summary>
        /// 取得墨水資料
        /// </summary>
        /// <param name="bmp">圖片</param>
        /// <param name="width">寬度</param>
        /// <param name="isCompress">是否壓縮</param>
        /// <returns></returns>
        public static byte[] GetInkjetData(Bitmap bmp, int width, bool isCompress)
        {
            try
            {
                if (bmp == null || bmp.Height < BMP_HEIGHT) return null;
                // Columns beyond width are ignored, e.g. a 300-pixel-wide bitmap with width 200
                // yields 200 columns and 600 packed bytes.
                int pixelWidth = bmp.Width > width ? width : bmp.Width;
                // Reused for every column. Each byte is first set with = and then built up with
                // +=, so no bits carry over from the previous column before AddRange copies it.
                byte[] pixelData = new byte[3];

                
                List<byte> rowData = new List<byte>();

                for (int x = 0; x < pixelWidth; x++)
                {
                    int y = 0;
                    // Row y goes to bit 7 - (y mod 8) of byte y / 8, most significant bit first.
                    // For example, if only pixels 0 and 9 are non-white, the bytes are 0x80, 0x40,
                    // 0x00. The test compares full ARGB values, so near-white or transparent
                    // pixels also count as ink.
                    pixelData[0] = (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x80 : 0x00);
                    y++;//64
                    pixelData[0] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x40 : 0x00);
                    y++;//32
                    pixelData[0] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x20 : 0x00);
                    y++;//16
                    pixelData[0] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x10 : 0x00);
                    y++;//8
                    pixelData[0] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x08 : 0x00);
                    y++;//4
                    pixelData[0] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x04 : 0x00);
                    y++;//2
                    pixelData[0] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x02 : 0x00);
                    y++;//1
                    pixelData[0] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x01 : 0x00);
                    y++;  //0



                    // Pixels 8 to 15 fill the second byte in the same top-down order.
                    pixelData[1] = (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x80 : 0x00);
                    y++;//64
                    pixelData[1] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x40 : 0x00);
                    y++;//32
                    pixelData[1] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x20 : 0x00);
                    y++;//16
                    pixelData[1] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x10 : 0x00);
                    y++;//8
                    pixelData[1] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x08 : 0x00);
                    y++;//4
                    pixelData[1] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x04 : 0x00);
                    y++;//2
                    pixelData[1] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x02 : 0x00);
                    y++;//1
                    pixelData[1] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x01 : 0x00);
                    y++;  //0

                    // Pixels 16 to 23 fill the third byte; rows below 23 are never read.
                    pixelData[2] = (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x80 : 0x00);
                    y++;//64
                    pixelData[2] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x40 : 0x00);
                    y++;//32
                    pixelData[2] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x20 : 0x00);
                    y++;//16
                    pixelData[2] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x10 : 0x00);
                    y++;//8
                    pixelData[2] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x08 : 0x00);
                    y++;//4
                    pixelData[2] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x04 : 0x00);
                    y++;//2
                    pixelData[2] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x02 : 0x00);
                    y++;//1
                    pixelData[2] += (byte)(bmp.GetPixel(x, y).ToArgb() != Color.White.ToArgb() ? 0x01 : 0x00);
                    y++;  //0

                    rowData.AddRange(pixelData);

                }

                byte[] compressedData;
                if (isCompress)
                {
                    // The encoded bytes replace the packed row entirely, so the length prefix
                    // added later counts the compressed size.
                    compressedData = BPEConvert.Encode(rowData.ToArray(), 1024);
                    rowData.Clear();
                    rowData.AddRange(compressedData);
                }

                // Without compression, the row passed on is 3 bytes per column, e.g. 600 bytes for
                // 200 columns.
                return inkjetRowData(rowData);
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message);
                return null;
            }
            finally
            {
            }
        }

        /// <summary>
        /// 取得墨水列印行資料
        /// </summary>
        /// <param name="data">出印資料</param>
        /// <returns></returns>
        private static byte[] inkjetRowData(List<byte> data)
        {
            try
            {
                // The CR LF is added to the caller's list itself, so the list passed in is
                // changed.
                if (data == null) return null;
                //添加 inkjet List 行 CRLF
                data.Add(0x0D);
                data.Add(0x0A);
                                
                // The length counts the data plus CR LF in the machine's byte order. On a
                // little-endian host, 600 bytes + 2 = 602 = 0x025A gives 0x5A, 0x02. Counts above
                // 65535 do not fit the UInt16.
                byte[] length = BitConverter.GetBytes((UInt16)data.Count);

                List<byte> returnData = new List<byte>();
                returnData.AddRange(length);
                returnData.AddRange(data);

                return returnData.ToArray();
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message);
                return null;
            }
        }
    }
}
