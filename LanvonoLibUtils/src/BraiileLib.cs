/*
 * Wraps one row of Braille print bytes into a record made of a single count byte, the data, then
 * CR LF. The List overload forwards to the array overload. Both return null on null input, and the
 * array overload also returns null, after tracing the message, if building the record throws.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace Lanvono.Lib.Utils
{
    public class BraiileLib
    {
        /// <summary>
        /// 取得列印行資料
        /// </summary>
        /// <param name="data">出印資料</param>
        /// <returns></returns>
        public static byte[] GetBraiileRowData(List<byte> data)
        {
            if (data == null) return null;
            return GetBraiileRowData(data.ToArray());
        }

        /// <summary>
        /// 取得列印行資料
        /// </summary>
        /// <param name="data">出印資料</param>
        /// <returns></returns>
        public static byte[] GetBraiileRowData(byte[] data)
        {
            try
            {
                if (data == null) return null;
                //添加 Braiile List 行 CRLF
                byte[] EndTag = new byte[] { 0x0D, 0x0A };
                // The count covers the data plus the two end bytes, e.g. 3 data bytes give 5. It
                // fits one byte only while data.Length is at most 253.
                byte count = (byte)(data.Length + EndTag.Length);

                List<byte> returnData = new List<byte>();
                returnData.Add(count);
                returnData.AddRange(data);
                returnData.AddRange(EndTag);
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
