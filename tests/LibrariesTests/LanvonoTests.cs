using System.Collections.Generic;
using System.Drawing;
using Lanvono.Lib.Utils;
using Xunit;

public class LanvonoTests
{
    [Fact]
    public void BrailleRowIsFramedByLengthAndCrLf()
    {
        byte[] row = BraiileLib.GetBraiileRowData(new List<byte> { 0x01, 0x02, 0x03 });
        Assert.Equal(new byte[] { 5, 0x01, 0x02, 0x03, 0x0D, 0x0A }, row);
        Assert.Null(BraiileLib.GetBraiileRowData((byte[])null));
    }

    [Fact]
    public void InkjetDataPacksEachColumnIntoThreeBytesWithLittleEndianLength()
    {
        using (var bmp = new Bitmap(3, 24))
        {
            using (var g = Graphics.FromImage(bmp)) g.Clear(Color.White);
            bmp.SetPixel(0, 0, Color.Black);   // top dot of the first column
            bmp.SetPixel(1, 23, Color.Black);  // bottom dot of the second column
            byte[] data = InkjetLib.GetInkjetData(bmp, 2, false);
            // width 2 of 3 columns: 6 dot bytes + CRLF = 8, written as 0x08 0x00
            Assert.Equal(new byte[] { 8, 0, 0x80, 0, 0, 0, 0, 0x01, 0x0D, 0x0A }, data);
        }
        using (var small = new Bitmap(3, 23))
            Assert.Null(InkjetLib.GetInkjetData(small, 3, false));
    }
}
