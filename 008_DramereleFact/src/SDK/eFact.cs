namespace Dramerel.eFact.SDK {
    using System.Drawing.Imaging;

    /// <summary>Formato de la imagen del código QR.</summary>
    public enum FormatoQR { JPG = 0, PNG = 1, BMP = 2 }

    /// <summary>
    /// API anterior del SDK, para Comprobantes Fiscales Digitales por Internet 3.2.
    /// </summary>
    public class eFact {
        /// <summary>Determina si el componente se ejecuta con fines de prueba.</summary>
        public static bool TestMode { get; set; }

        /// <summary>
        /// Genera la imagen del código QR de un comprobante timbrado (?re=...&amp;rr=...&amp;tt=...&amp;id=...).
        /// </summary>
        public static void GenerarQC(CFDI.Comprobante comprobante, string rutaArchivo, FormatoQR formatoQR) {
            CFDI.TimbreFiscalDigital timbre = CFDI.TimbreFiscalDigital.Deserialize(comprobante);
            string qrData = string.Format("?re={0}&rr={1}&tt={2}&id={3}", comprobante.Emisor.rfc, comprobante.Receptor.rfc,
                comprobante.total.ToString("0000000000.000000", System.Globalization.CultureInfo.InvariantCulture), timbre.UUID);

            ThoughtWorks.QRCode.Codec.QRCodeEncoder encoder = new ThoughtWorks.QRCode.Codec.QRCodeEncoder();
            encoder.QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE;
            encoder.QRCodeScale = 8;
            encoder.QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.M;
            encoder.QRCodeVersion = 0;
            using (System.Drawing.Bitmap imagen = encoder.Encode(qrData, System.Text.Encoding.UTF8))
                imagen.Save(rutaArchivo, formatoQR == FormatoQR.JPG ? ImageFormat.Jpeg : formatoQR == FormatoQR.PNG ? ImageFormat.Png : ImageFormat.Bmp);
        }
    }
}
