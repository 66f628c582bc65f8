/*
 * Builds the printable PDF for a stamped document by chaining three static EspecialesPdf calls: a
 * QR JPEG named after the UUID in FolderSalida, ActualizaXsl with all display fields, then
 * GeneraPDF on the XML. The result of each step decides whether the next one runs. Failures are
 * reported in Error instead of being thrown, and progress lines are appended to the log through
 * StrWrite. ConstruirQRbmp and ConstruirQRjpeg each produce a QR image file and load it into
 * CodigoQR.
 */
using System;
using QRCoder;
using ThoughtWorks.QRCode.Codec;
using System.IO.Compression;
using System.Xml.XPath;
using System.IO;
using System.Net.Mail;
using Dramerel.eFact.ConfigParser;
using System.Configuration;
using System.Drawing;
using System.Drawing.Printing;
using System.Data.SqlClient;
using System.Drawing.Imaging;

namespace NorbeRia
{
    public class PrintPdf
    {
        // manejo de errores y bitacorización
        public string Error = "";
        /// <summary>
        /// Logger instance used to append timestamped lines to the log path held in R.
        /// </summary>
        StrWrite Str = new StrWrite();

        // variables de control    
        string R = Globales.R;
        string RutaCfdTxt = ConfigurationManager.AppSettings["DirectorioDefault"];

        /// <summary>
        /// Holds the last image loaded by ConstruirQRbmp or ConstruirQRjpeg. Image.FromFile keeps
        /// the file locked until the image is disposed, so the caller must dispose it before the
        /// file can be replaced.
        /// </summary>
        public System.Drawing.Image CodigoQR;

        /// <summary>
        /// Success is signaled only by Error being "" when the method returns.
        /// </summary>
        public void ConstruirPdf(string CFDDirectorio, string FolderSalida, string NombreArchivo, string RFCEmisor, string RFCReceptor, decimal Total, string NombreXsl, string UUID,
            string TipoDocumento, string TolandeTro,
            string Vendedor, string Referencia, string Comentario, string Telefono, string Telefono1, string Email, string Email1, string Web, string Web1,
            string Cliente, string Serie, string Folio, string TelefonoCliente, string EmailCliente, string OrdCompra, string Cancelado, string CelularCliente, string Boleto, string FechaVtaC, string Caja, string Venta, string Sucursal,
            string cfdiEmisorDIR1, string cfdiEmisorDIR2, string cfdiEmisorDIR3, string cfdiEmisorDIR4, string cfdiEmisorExpedidoEn,
            string CFDIReceptorCalle, string CFDIReceptorColonia, string CFDIReceptorCiudad, string CFDIReceptorEstado, string CFDIReceptorPais, string CFDIReceptorCP,string NumCtaPago,
            string UsoCFDI_L, string FormaPago_L, string MetodoPago_L, string RegimenFiscal_L, string LugarExpedicion_L, string SelloDigital)
        {
            try
            {
            Error = "";
            bool b = false;
            EspecialesPdf EspecialPrintPdf = new EspecialesPdf();
            string RutaArchivoLog = ConfigurationManager.AppSettings["DirectorioDefault"];
            R = RutaArchivoLog + R;

            // The same JPEG path, FolderSalida + UUID + ".jpg", is passed on to ActualizaXsl.
            try {
                // Any exception from generating the QR is swallowed and leaves b false, so the
                // "not generated" branch below is taken.
                b = EspecialesPdf.GeneraCBBJPEGv3(RFCEmisor,RFCReceptor, (double) Total, UUID, FolderSalida + UUID + ".jpg", SelloDigital);
            } catch (Exception){

            }
            if (b)
            {
                Str.WriteStr("Actualiza Xsl", R);

                b = EspecialesPdf.ActualizaXsl(CFDDirectorio, FolderSalida + UUID + ".jpg", NombreXsl, TipoDocumento, TolandeTro, Vendedor, Referencia, Comentario
            , Telefono, Telefono1, Email, Email1, Web, Web1,
                                                Cliente, Serie, Folio, TelefonoCliente, EmailCliente, OrdCompra, Cancelado, CelularCliente, Boleto, FechaVtaC, Caja, Venta, Sucursal,
                    cfdiEmisorDIR1, cfdiEmisorDIR2, cfdiEmisorDIR3, cfdiEmisorDIR4, cfdiEmisorExpedidoEn, CFDIReceptorCalle, CFDIReceptorColonia, CFDIReceptorCiudad, CFDIReceptorEstado, CFDIReceptorPais,
                    CFDIReceptorCP,NumCtaPago,
                    UsoCFDI_L, FormaPago_L, MetodoPago_L, RegimenFiscal_L, LugarExpedicion_L);
                Str.WriteStr("Fin actualiza Xsl", R);

                if (b)
                {
                    Str.WriteStr("Genera genera pdf", R);
                    // The PDF is rendered from FolderSalida + NombreArchivo + ".xml". The output
                    // name drops "Temp" and appends Cancelado: NombreArchivo "A123Temp" with
                    // Cancelado "C" gives "A123C.pdf", and with Cancelado "" it gives "A123.pdf".
                    b = EspecialesPdf.GeneraPDF(FolderSalida + NombreArchivo + ".xml", CFDDirectorio + Serie + Folio + "Temp" + NombreXsl, FolderSalida, NombreArchivo.Replace("Temp", "") + (Cancelado).ToString() + ".pdf");
                    Str.WriteStr("Fin Genera genera pdf", R);

                    if (!b)
                    {
                         Str.WriteStr("No se generó el archivo pdf", R);
                        // Carries the static EspecialesPdf.Error text, which holds whatever the
                        // helper last stored there.
                        Error = "Error::" + EspecialesPdf.Error + "::No se generó el archivo pdf";
                    }
                    else
                    {
                       Str.WriteStr("Generado generado pdf", R);
                        // The Serie + Folio + "Temp" XSL is deleted only after a successful PDF;
                        // on failure it stays in CFDDirectorio.
                        System.IO.File.Delete(CFDDirectorio + Serie + Folio + "Temp"  + NombreXsl);       
                    }
                }
                else
                {
                    Error = "No se actualizó el archivo xsl";
                }
            }
                else
            {
                Str.WriteStr("No se generó el Código Bidimensional", R);
                Error = "No se generó el Código Bidimensional";
            }
            } catch (Exception ex) {
               // Error keeps any earlier stage message. With none, the result is "Error.."
               // followed by the exception message.
               Str.WriteStr("Error.ConstruirPdf." + EspecialesPdf.Error + "::" + ex.Message, R);
                Error = "Error." + Error + "." + ex.Message;
            }
        }

        /// <summary>
        /// If FolderSalida already holds Ubicacion + UUID + ".bmp", that file is reused as it is
        /// and no new code is generated.
        /// </summary>
        public System.Drawing.Image ConstruirQRbmp(string RFCEmisor, string RFCReceptor, decimal Total, string UUID, string Ubicacion)
        {
            EspecialesPdf EspecialPrintPdf = new EspecialesPdf();

            bool b;

            if (!System.IO.File.Exists(Ubicacion + UUID + ".bmp"))
            {
                b = EspecialesPdf.GeneraCBBbmp(RFCEmisor, RFCReceptor, (double)Total, UUID, Ubicacion + UUID + ".bmp");
            }
            else
            {
                b = true;
            }

            if (b)
            {
                CodigoQR = System.Drawing.Image.FromFile(Ubicacion + UUID + ".bmp");

                return CodigoQR;
            }
            else
            {
                // On failure this clears CodigoQR and returns null.
                CodigoQR = null;
                return CodigoQR;
            }
        }

        /// <summary>
        /// Unlike the bmp variant, this always calls GeneraCBBjpeg, even when the JPEG already
        /// exists.
        /// </summary>
        public System.Drawing.Image ConstruirQRjpeg(string RFCEmisor, string RFCReceptor, decimal Total, string UUID, string Ubicacion)
        {
            EspecialesPdf EspecialPrintPdf = new EspecialesPdf();

            bool b;

            b = EspecialesPdf.GeneraCBBjpeg(RFCEmisor, RFCReceptor, (double)Total, UUID, Ubicacion + UUID + ".jpg");

            if (b)
            {
                CodigoQR = System.Drawing.Image.FromFile(Ubicacion + UUID + ".jpg");

                return CodigoQR;
            }
            else
            {
                CodigoQR = null;
                return CodigoQR;
            }
        }

    }
}
