/*
 * Assembles a whole print job from prepared inkjet and Braille rows: a fixed header, an inkjet
 * count block with its rows, a Braille count block with its rows, then an ETX byte. The two public
 * methods differ only in their header tables. Rows are copied byte for byte and get no framing
 * here. A null list or row makes the build throw, which is traced and returns null.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace Lanvono.Lib.Utils
{
    /// <summary>
    /// 輸出資料
    /// </summary>
    public class OutputData
    {
        #region Constant Values

        /// <summary>
        /// ETX (03)
        /// </summary>
        private const byte ETX_DATA = 0x03;

        #endregion
        /// <summary>
        /// 正常輸出資訊
        /// </summary>
        /// <param name="inkjetData">墨水列印資料</param>
        /// <param name="brailleData">點字列印資料</param>
        /// <returns></returns>
        public static byte[] NomalOutputData(List<byte[]> inkjetData, List<byte[]> brailleData)
        {
            try
            {
                // Sent verbatim at the start of each normal job. It differs from the compressed
                // header in its second byte and lacks that header's last three bytes.
                byte[] header = new byte[] { 0x01, 0x18, 0x00, 0x1B, 0x1B, 0x43, 0x20, 0x1B, 0x1B, 0x48, 0x50, 0x1B, 0x1B, 0x56, 0x64, 0x1B, 0x1B, 0x49, 0x00, 0x1B, 0x1B, 0x42, 0x02, 0x1B, 0x1B, 0x4D, 0x02 };

                // Each block holds two fixed bytes, the second 0x00 for inkjet and 0x01 for
                // Braille, then the row count in one byte. For example, 24 rows give 0x02, 0x00,
                // 0x18; the count fits only up to 255 rows.
                byte[] inkjetDataCount = { 0x02, 0x00, (byte)inkjetData.Count };
                byte[] BrailleDataCount = { 0x02, 0x01, (byte)brailleData.Count };

                List<byte> allData = new List<byte>();
                allData.AddRange(header);
                allData.AddRange(inkjetDataCount);
                // Rows follow in list order with nothing between them, so row boundaries come only
                // from the rows' own content.
                foreach (byte[] row in inkjetData)
                {
                    allData.AddRange(row);
                }
                allData.AddRange(BrailleDataCount);
                foreach (byte[] row in brailleData)
                {
                    allData.AddRange(row);
                }
                // ETX closes the job after the last Braille row, even when both lists are empty.
                allData.Add(ETX_DATA);
             
                return allData.ToArray();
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
        /// 壓縮輸出資訊
        /// </summary>
        /// <param name="inkjetData">墨水列印資料</param>
        /// <param name="brailleData">點字列印資料</param>
        /// <returns></returns>
        public static byte[] CompressedOutputData(List<byte[]> inkjetData, List<byte[]> brailleData)
        {
            try
            {
                // Same layout as NomalOutputData except for this longer header. Nothing is
                // compressed here: inkjet rows already encoded by GetInkjetData with isCompress
                // set pass through unchanged.
                byte[] header = new byte[] { 0x01, 0x1B, 0x00, 0x1B, 0x1B, 0x43, 0x20, 0x1B, 0x1B, 0x48, 0x50, 0x1B, 0x1B, 0x56, 0x64, 0x1B, 0x1B, 0x49, 0x00, 0x1B, 0x1B, 0x42, 0x02, 0x1B, 0x1B, 0x4D, 0x02, 0x1B, 0x1B, 0x58 };
                
                byte[] inkjetDataCount = { 0x02, 0x00, (byte)inkjetData.Count };
                byte[] BrailleDataCount = { 0x02, 0x01, (byte)brailleData.Count };

                List<byte> allData = new List<byte>();
                allData.AddRange(header);
                allData.AddRange(inkjetDataCount);
                foreach (byte[] row in inkjetData)
                {
                    allData.AddRange(row);
                }
                allData.AddRange(BrailleDataCount);
                foreach (byte[] row in brailleData)
                {
                    allData.AddRange(row);
                }
                // As in the normal job, ETX is the final byte after the Braille rows.
                allData.Add(ETX_DATA);

                return allData.ToArray();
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
    }
}
