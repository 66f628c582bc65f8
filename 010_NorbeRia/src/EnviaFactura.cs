/*
 * Builds an HTML mail from the Globales.MensajeCorreo template, attaches the invoice's PDF and XML
 * when those files exist, and sends it through SMTP, logging in with the sender's address. Nothing
 * is thrown to the caller. Any exception becomes a false return, with the message in Error and the
 * server, port, recipient, database and inner exception in Error2.
 */
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Mail;

namespace NorbeRia
{
    /// <summary>
    /// Sends a stamped invoice (its PDF and XML in FolderF) to the receiver by SMTP. Returns false
    /// with Error (and the details in Error2) when the mail could not be sent.
    /// </summary>
    public class EnviaFactura
    {
        /// <summary>
        /// Both fields are reset at the start of each call, so they only describe the last send.
        /// </summary>
        public string Error = "";
        public string Error2 = "";

        public bool EnviarFactura(string FolderF, string MailServer, string Puerto, string CorreoOrigen, string Password,
            string NombreOrigen, string Asunto, string CorreoCopia, string Mensaje, string NombreCFD, string Serie,
            string Folio, string CorreoReceptor, string UUID, bool ParamTicket, string Ticket, string BaseDeDatos, bool EnableSsl)
        {
            Error = "";
            Error2 = "";
            try
            {
                MailMessage message = new MailMessage();
                message.From = new MailAddress(CorreoOrigen, NombreOrigen);
                message.To.Add(CorreoReceptor);
                // CorreoCopia is a semicolon-separated list in which blank entries are skipped.
                // Copies go as Bcc, so the receiver does not see them.
                foreach (string copia in (CorreoCopia ?? "").Split(';'))
                {
                    if (copia.Trim() != "")
                    {
                        message.Bcc.Add(copia.Trim());
                    }
                }
                message.Subject = Asunto;
                message.IsBodyHtml = true;
                string cuerpo = Globales.MensajeCorreo.Replace("<#MENSAJE>", Mensaje);
                // Gives the day without a leading zero, the Spanish month name and the four-digit
                // year, joined by hyphens.
                cuerpo = cuerpo.Replace("<#FECHA>", String.Format(new CultureInfo("es-ES"), "{0:d-MMMM-yyyy}", DateTime.Today));
                // With ParamTicket the ticket text replaces "Serie-Folio"; otherwise Serie "A" and
                // Folio "120" give "A-120".
                cuerpo = cuerpo.Replace("<#FACTURA>", ParamTicket ? Ticket : Serie + "-" + Folio);
                cuerpo = cuerpo.Replace("<#UUID>", UUID);
                message.Body = cuerpo;

                foreach (string extension in new[] { ".pdf", ".xml" })
                {
                    // FolderF is joined by plain concatenation, so it must end with a path
                    // separator. A missing file is skipped without error, so the mail can go out
                    // with no attachments.
                    if (File.Exists(FolderF + NombreCFD + extension))
                    {
                        message.Attachments.Add(new Attachment(FolderF + NombreCFD + extension));
                    }
                }

                // A Puerto value that is not numeric throws FormatException here, and the catch
                // below reports it.
                SmtpClient smtp = new SmtpClient(MailServer, Convert.ToInt32(Puerto));
                smtp.EnableSsl = EnableSsl;
                smtp.Credentials = new NetworkCredential(CorreoOrigen, Password);
                smtp.Send(message);
                message.Dispose();
                return true;
            }
            catch (Exception ex)
            {
                Error = ex.Message;
                Error2 = "Servidor:" + MailServer + " Puerto:" + Puerto + " Para:" + CorreoReceptor + " Base:" + BaseDeDatos + " " + ex.InnerException;
                return false;
            }
        }
    }
}
