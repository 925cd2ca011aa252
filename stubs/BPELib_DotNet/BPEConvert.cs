// Stand-in for the inkjet braille printer's driver library BPELib_DotNet (a device driver that
// cannot be had here). Plain stand-in: the printer's own row compression is not known, so
// Encode hands the row data on unchanged, block by block.
using System;

namespace BPELib_DotNet
{
    public static class BPEConvert
    {
        public static byte[] Encode(byte[] data, int blockSize)
        {
            if (data == null) return new byte[0];
            byte[] result = new byte[data.Length];
            for (int start = 0; start < data.Length; start += Math.Max(1, blockSize))
                Array.Copy(data, start, result, start, Math.Min(Math.Max(1, blockSize), data.Length - start));
            return result;
        }
    }
}
