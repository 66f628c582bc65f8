/*
 * Produces QR images for CFDI verification and a plain PDF rendering of a stamped XML.
 * ActualizaXsl fills the placeholders of a series' stylesheet to make a per-receipt copy.
 * GeneraPDF applies a stylesheet to the XML and lays the text output onto pages with PdfSharp,
 * drawing an image for each "[imagen]" line. Every public method catches all exceptions and
 * returns false, leaving the message in the shared static Error, which nothing here clears after a
 * success.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Xsl;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;
using ThoughtWorks.QRCode.Codec;

namespace Dramerel.eFact.ConfigParser
{
    /// <summary>
    /// The QR code (CBB) of a stamped receipt and its PDF: the series' stylesheet, with the receipt's
    /// extra data written into it, turns the XML into the lines of the printed form.
    /// </summary>
    public class EspecialesPdf
    {
        public static string Error = "";

        /// <summary>
        /// The order is a contract with ActualizaXsl: Valores[i] fills Campos[i], which makes index
        /// 12 Serie and 13 Folio. Callers must pass one value per entry, since fewer throws and
        /// gives false.
        /// </summary>
        static readonly string[] Campos = { "TipoDocumento", "TolandeTro", "Vendedor", "Referencia", "Comentario", "Telefono", "Telefono1", "Email", "Email1", "Web", "Web1",
            "Cliente", "Serie", "Folio", "TelefonoCliente", "EmailCliente", "OrdCompra", "Cancelado", "CelularCliente", "Boleto", "FechaVtaC", "Caja", "Venta", "Sucursal",
            "cfdiEmisorDIR1", "cfdiEmisorDIR2", "cfdiEmisorDIR3", "cfdiEmisorDIR4", "cfdiEmisorExpedidoEn",
            "CFDIReceptorCalle", "CFDIReceptorColonia", "CFDIReceptorCiudad", "CFDIReceptorEstado", "CFDIReceptorPais", "CFDIReceptorCP", "NumCtaPago",
            "UsoCFDI_L", "FormaPago_L", "MetodoPago_L", "RegimenFiscal_L", "LugarExpedicion_L" };

        /// <summary>QR of a CFDI 3.3/4.0: SAT's verification address with the last 8 characters of the seal.</summary>
        public static bool GeneraCBBJPEGv3(string RFCEmisor, string RFCReceptor, double Total, string UUID, string Archivo, string SelloDigital)
        {
            // Keeps the last 8 characters of the seal; a seal shorter than that is used whole.
            string fe = SelloDigital.Length > 8 ? SelloDigital.Substring(SelloDigital.Length - 8) : SelloDigital;
            // "0.######" allows up to six decimals and drops trailing zeros, so 1160.5 gives
            // "1160.5" and 100 gives "100". The invariant culture keeps the dot as the decimal
            // separator.
            return GuardaQR("https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?id=" + UUID + "&re=" + RFCEmisor + "&rr=" + RFCReceptor
                + "&tt=" + Total.ToString("0.######", CultureInfo.InvariantCulture) + "&fe=" + fe, Archivo, ImageFormat.Jpeg);
        }

        public static bool GeneraCBBbmp(string RFCEmisor, string RFCReceptor, double Total, string UUID, string Archivo)
        {
            return GuardaQR(CadenaCBB(RFCEmisor, RFCReceptor, Total, UUID), Archivo, ImageFormat.Bmp);
        }

        public static bool GeneraCBBjpeg(string RFCEmisor, string RFCReceptor, double Total, string UUID, string Archivo)
        {
            return GuardaQR(CadenaCBB(RFCEmisor, RFCReceptor, Total, UUID), Archivo, ImageFormat.Jpeg);
        }

        /// <summary>The CBB text of a CFDI 3.2: RFCs, total with 17 digits, UUID.</summary>
        static string CadenaCBB(string RFCEmisor, string RFCReceptor, double Total, string UUID)
        {
            // Pads to 10 integer and 6 decimal digits, so 1160.5 becomes "0000001160.500000".
            return "?re=" + RFCEmisor + "&rr=" + RFCReceptor + "&tt=" + Total.ToString("0000000000.000000", CultureInfo.InvariantCulture) + "&id=" + UUID;
        }

        static bool GuardaQR(string Texto, string Archivo, ImageFormat Formato)
        {
            try
            {
                var qr = new QRCodeEncoder { QRCodeVersion = 0, QRCodeScale = 4 };
                using (Bitmap imagen = qr.Encode(Texto, Encoding.UTF8))
                using (var salida = File.Create(Archivo))
                    imagen.Save(salida, Formato);
                return true;
            }
            catch (Exception ex)
            {
                Error = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Writes CFDDirectorio + Serie + Folio + "Temp" + NombreXsl: the series' stylesheet with each
        /// %Campo% replaced by its value and %CodigoQR% by the QR image's path.
        /// </summary>
        public static bool ActualizaXsl(string CFDDirectorio, string ArchivoQR, string NombreXsl, params string[] Valores)
        {
            try
            {
                // The QR path is escaped with Texto like every other value before it goes into the
                // stylesheet.
                string xsl = File.ReadAllText(CFDDirectorio + NombreXsl).Replace("%CodigoQR%", Texto(ArchivoQR));
                for (int i = 0; i < Campos.Length; i++)
                    xsl = xsl.Replace("%" + Campos[i] + "%", Texto(Valores[i]));
                // With CFDDirectorio "cfd\", Serie "A", Folio "120" and NombreXsl "factura.xsl"
                // this writes "cfd\A120Tempfactura.xsl".
                File.WriteAllText(CFDDirectorio + Valores[12] + Valores[13] + "Temp" + NombreXsl, xsl);
                return true;
            }
            catch (Exception ex)
            {
                Error = ex.Message;
                return false;
            }
        }

        /// <summary>The value as XSL text; character references such as &amp;#160; stay.</summary>
        static string Texto(string Valor)
        {
            // "A & B" becomes "A &amp; B". "&#160;" first becomes "&amp;#160;" and then returns to
            // "&#160;". An input that already holds "&amp;" becomes "&amp;amp;".
            return (Valor ?? "").Replace("&", "&amp;").Replace("&amp;#", "&#").Replace("<", "&lt;").Replace(">", "&gt;");
        }

        /// <summary>
        /// Transforms the XML with the stylesheet into text and writes it, line by line, into
        /// FolderSalida + NombrePdf; a line "[imagen]path" draws that image.
        /// </summary>
        public static bool GeneraPDF(string ArchivoXml, string ArchivoXsl, string FolderSalida, string NombrePdf)
        {
            try
            {
                var xslt = new XslCompiledTransform();
                xslt.Load(ArchivoXsl);
                var texto = new StringWriter();
                using (var archivo = File.OpenRead(ArchivoXml))
                using (var xml = XmlReader.Create(archivo))
                    xslt.Transform(xml, null, texto);

                // The fallback resolver is installed only when none is set, so a resolver set
                // elsewhere in the process is kept.
                if (GlobalFontSettings.FontResolver == null) GlobalFontSettings.FontResolver = new PdfSharp.Snippets.Font.FailsafeFontResolver();
                var documento = new PdfDocument();
                var fuente = new XFont("Arial", 8);
                XGraphics g = null;
                double y = 0, alto = fuente.GetHeight();
                // Long lines (the seals) are cut into pieces of 110 characters.
                foreach (string linea in texto.ToString().Replace("\r", "").Split('\n').SelectMany(l => l.StartsWith("[imagen]") || l.Length <= 110 ? new[] { l }
                    : Enumerable.Range(0, (l.Length + 109) / 110).Select(i => l.Substring(i * 110, Math.Min(110, l.Length - i * 110)))))
                {
                    // A page is added for the first line and whenever y has passed the page height
                    // minus a 40-point bottom margin, and each page starts at y = 40. Splitting
                    // gives a 250-character line (250 + 109) / 110 = 3 pieces of 110, 110 and 30
                    // characters.
                    if (g == null || y > documento.Pages[documento.PageCount - 1].Height.Point - 40)
                    {
                        if (g != null) g.Dispose();
                        g = XGraphics.FromPdfPage(documento.AddPage());
                        y = 40;
                    }
                    if (linea.StartsWith("[imagen]"))
                    {
                        // Substring(8) drops the eight characters of "[imagen]", leaving the image
                        // path. The image is drawn at 100 by 100 points and y moves 105, leaving a
                        // 5-point gap.
                        using (var archivo = File.OpenRead(linea.Substring(8)))
                        using (XImage imagen = XImage.FromStream(archivo))
                        {
                            g.DrawImage(imagen, 40, y, 100, 100);
                            y += 105;
                        }
                    }
                    else
                    {
                        // DrawString places text on its baseline, so adding alto puts the line
                        // below the current y.
                        g.DrawString(linea, fuente, XBrushes.Black, 40, y + alto);
                        y += alto;
                    }
                }
                // Splitting even an empty output yields one line, so g has always been created by
                // this point.
                g.Dispose();
                documento.Save(FolderSalida + NombrePdf);
                return true;
            }
            catch (Exception ex)
            {
                Error = ex.Message;
                return false;
            }
        }
    }
}
