// Stands in for ThoughtWorks.QRCode.Codec.QRCodeEncoder (ThoughtWorks QRCode library): the members the
// programs call, encoding through the QRCoder package.
using System.Drawing;
using System.Text;
using QRCoder;

namespace ThoughtWorks.QRCode.Codec
{
    public class QRCodeEncoder
    {
        public enum ENCODE_MODE { ALPHA_NUMERIC, NUMERIC, BYTE }
        public enum ERROR_CORRECTION { L, M, Q, H }

        public ENCODE_MODE QRCodeEncodeMode { get; set; } = ENCODE_MODE.BYTE;
        public ERROR_CORRECTION QRCodeErrorCorrect { get; set; } = ERROR_CORRECTION.M;
        /// <summary>0 chooses the smallest version that holds the data.</summary>
        public int QRCodeVersion { get; set; } = 7;
        public int QRCodeScale { get; set; } = 4;
        public Color QRCodeBackgroundColor { get; set; } = Color.White;
        public Color QRCodeForegroundColor { get; set; } = Color.Black;

        public Bitmap Encode(string content, Encoding encoding)
        {
            var ecc = (QRCodeGenerator.ECCLevel)(int)QRCodeErrorCorrect;
            bool utf8 = encoding is UTF8Encoding;
            QRCodeData data;
            using (var gen = new QRCodeGenerator())
            {
                try
                {
                    data = gen.CreateQrCode(content, ecc, utf8, false, QRCodeGenerator.EciMode.Default, QRCodeVersion > 0 ? QRCodeVersion : -1);
                }
                catch (QRCoder.Exceptions.DataTooLongException)
                {
                    // The requested version is too small for the data: take the smallest that holds it.
                    data = gen.CreateQrCode(content, ecc, utf8);
                }
            }
            using (data)
            using (var qr = new QRCoder.QRCode(data))
                return qr.GetGraphic(QRCodeScale, QRCodeForegroundColor, QRCodeBackgroundColor, false);
        }
    }
}

namespace ThoughtWorks.QRCode.Codec.Data
{
    /// <summary>Holds the library's Data namespace, which callers import.</summary>
    public interface QRCodeImage { }
}

namespace ThoughtWorks.QRCode.Codec.Util
{
    /// <summary>Holds the library's Util namespace, which callers import.</summary>
    public static class QRCodeUtility { }
}
