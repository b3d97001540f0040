// A stand-in for the BarcodeLib library, which no package registry here serves: it has only the members
// the program calls, and hands the drawing of the bars on to ZXing.Net. Like the library, it draws no text
// under the bars unless asked for a label, which the program never does.
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using ZXing;
using ZXing.Common;
using ZXing.Rendering;

namespace BarcodeLib
{
    /// <summary>Symbologies; the program asks only for CODE128, as the number 28.</summary>
    public enum TYPE { CODE128 = 28 }
    public enum AlignmentPositions { CENTER }
    public enum LabelPositions { BOTTOMCENTER }
    public enum SaveTypes { BMP }

    public class Barcode
    {
        Image encoded;
        public Color BackColor { get; set; } = Color.White;
        public Color ForeColor { get; set; } = Color.Black;
        public AlignmentPositions Alignment { get; set; }
        public LabelPositions LabelPosition { get; set; }
        public ImageFormat ImageFormat { get; set; } = ImageFormat.Bmp;
        public Font LabelFont { get; set; }
        public int Width { get; set; } = 300;
        public int Height { get; set; } = 150;

        /// <summary>Draws data as centred bars of the given type, without its text.</summary>
        public Image Encode(TYPE type, string data)
        {
            var writer = new BarcodeWriter
            {
                Format = BarcodeFormat.CODE_128,
                Options = new EncodingOptions { Width = Width, Height = Height, Margin = 0, PureBarcode = true },
                Renderer = new BitmapRenderer { Background = BackColor, Foreground = ForeColor }
            };
            encoded = writer.Write(data);
            return encoded;
        }

        public byte[] GetImageData(SaveTypes saveType)
        {
            using (var stream = new MemoryStream())
            {
                encoded.Save(stream, ImageFormat.Bmp);
                return stream.ToArray();
            }
        }
    }
}
