/*
 * Exercises SDK4's web-service calls (stamping, recovery, cancellation, status queries,
 * validation) and its external mail sender. The stamping tests chain their calls on one stamped
 * receipt and assert the state the service reports after each step. For example, a receipt is
 * Vigente before cancelling and Cancelado after. The mail test runs a local netDumbster SMTP
 * server and points eFact's static mail settings at it.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using Dramerel.eFact.SDK.Comun;
using Dramerel.eFact.SDK4.CFDI;
using netDumbster.smtp;
using E4 = Dramerel.eFact.SDK4.eFact;
using Xunit;

namespace Dramerel.eFact.Tests
{
    // The SDK's web calls, behind the licence check, against the Services stand-in (App.config: Dramerel.eFact.ServiciosUrl).
    public class ServiciosTests
    {
        /// <summary>
        /// No ClaveLicenciaSDK is set; the service calls below are still expected to succeed with
        /// only the RFC and the PAC user and password.
        /// </summary>
        static readonly Licencia licencia = new Licencia { RFC = "EKU9003173C9", PACUsuario = "u", PACContraseña = "p" };

        // A sealed receipt not stamped before (the stand-in hands back the same stamp for the same seal).
        static Comprobante Sellado(int veces = 1)
        {
            var c = Cfdi40Tests.Nuevo();
            // Clock ticks make the folio, and so the seal, differ on each call.
            c.Folio = DateTime.Now.Ticks.ToString();
            if (veces > 1)
            {
                // With veces = 10, every amount is scaled. The concepts become 1000.00 and
                // 2000.00, the IVA becomes 480.00, SubTotal 3000.00 and Total 3480.00. The total
                // transferred tax is then recalculated from the scaled receipt transfer.
                foreach (var con in c.Conceptos) { con.Cantidad = veces; con.Importe *= veces; con.Impuestos.Traslados[0].Base *= veces; con.Impuestos.Traslados[0].Importe *= veces; }
                c.Impuestos.Traslados[0].Base *= veces; c.Impuestos.Traslados[0].Importe *= veces; c.SubTotal *= veces; c.Total *= veces;
                c.CalculaTotalImpuestosTrasladados();
            }
            return E4.FirmarComprobante(Cfdi40Tests.Csd(), c);
        }

        [Fact]
        public void TimbraRecuperaCancelaYConsultaUnCfdi40()
        {
            var timbrado = E4.TimbrarComprobanteServicio(licencia, Sellado(), null);
            var tfd = TimbreFiscalDigital.Deserialize(timbrado);
            var sat = new X509Certificate2(Cfdi40Tests.Dato("sat_test.cer")).GetRSAPublicKey();
            // SelloSAT must be an RSA SHA-256 PKCS#1 signature of the UTF-8 stamp chain, checked
            // with the public key in Data/sat_test.cer.
            Assert.True(sat.VerifyData(Encoding.UTF8.GetBytes(tfd.CadenaOriginalTimbreFiscalDigital), Convert.FromBase64String(tfd.SelloSAT), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1));
            // The stamp carries the receipt's own seal as SelloCFD.
            Assert.Equal(timbrado.Sello, tfd.SelloCFD);

            var recuperado = E4.CFDIRecoveryComprobanteServicio(licencia, timbrado, null);
            Assert.Equal(tfd.UUID, TimbreFiscalDigital.Deserialize(recuperado).UUID);
            Assert.Equal("Vigente", E4.ConsultaQRSATServicio(licencia, timbrado, null).Estado);

            // Cancels with motive "02" and no replacement UUID. The acuse must carry EstatusUUID
            // 201, after which both status queries report Cancelado.
            string acuse = E4.CancelarComprobanteServicio(licencia, Cfdi40Tests.Csd(), timbrado, null, "02", null);
            Assert.Contains("<EstatusUUID>201</EstatusUUID>", acuse);
            Assert.Equal("Cancelado", E4.ConsultaVigenciaServicio(licencia, timbrado, null).Estado);
            Assert.Equal("Cancelado", E4.ConsultaQRSATServicio(licencia, timbrado, null).Estado);
        }

        [Fact]
        public void CancelarUnUuidDesconocidoDa205()
        {
            var c = Sellado();
            // A stamp with a random UUID the service never issued. Cancelling it must return text
            // starting "Error 205" instead of throwing.
            c.AgregarComplementoTimbre(new TimbreFiscalDigital { UUID = Guid.NewGuid().ToString().ToUpper(), FechaTimbrado = DateTime.Now, RfcProvCertif = "SAT970701NN3", SelloCFD = c.Sello, NoCertificadoSAT = "99001000000000000001", SelloSAT = "X" });
            Assert.StartsWith("Error 205", E4.CancelarComprobanteServicio(licencia, Cfdi40Tests.Csd(), c, null, "02", null));
        }

        [Fact]
        public void UnIngresoDeMilOMasSeCancelaCuandoElReceptorAcepta()
        {
            // Sellado(10) gives a Total of 3480.00. At that amount the request leaves the
            // cancellation "En proceso" until AceptacionORechazoServicio accepts it on the
            // receptor's behalf.
            var timbrado = E4.TimbrarComprobanteServicio(licencia, Sellado(10), null);
            var solicitud = E4.SolicitudCancelacionServicio(licencia, Cfdi40Tests.Csd(), timbrado, null, "02", null);
            Assert.True(string.IsNullOrEmpty(solicitud.CodigoError), solicitud.Mensaje);
            Assert.Equal("En proceso", E4.ConsultaVigenciaServicio(licencia, timbrado, null).EstatusCancelacion);

            var respuesta = E4.AceptacionORechazoServicio(licencia, Cfdi40Tests.Csd(), timbrado, E4.RespuestaSolicitud.Aceptacion, null);
            Assert.True(string.IsNullOrEmpty(respuesta.CodigoError), respuesta.Mensaje);
            Assert.Contains("<EstatusUUID>1000</EstatusUUID>", respuesta.XmlAcuseSAT);
            Assert.Equal("Cancelado", E4.ConsultaQRSATServicio(licencia, timbrado, null).Estado);
        }

        [Fact]
        public void ValidarComprobanteVerificaSelloYTimbre()
        {
            E4.TestMode = true;
            var timbrado = E4.TimbrarComprobanteServicio(licencia, Sellado(), null);
            string archivo = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            timbrado.GuardarArchivo(archivo, false);
            Assert.StartsWith("Comprobante válido", E4.ValidarComprobante(archivo, licencia));
            // Editing the receptor name in the saved XML leaves the seal unchanged but alters the
            // chain, so validation must report Error 302.
            File.WriteAllText(archivo, File.ReadAllText(archivo).Replace("PUBLICO EN GENERAL", "OTRO RECEPTOR"));
            Assert.StartsWith("Error 302", E4.ValidarComprobante(archivo, licencia));
            File.Delete(archivo);
        }

        [Fact]
        public void ValidarLicenciaValidacionDiceAlQueLlamaQueNoTieneValidaciones()
        {
            E4.TestMode = true;
            // Both ref values start at -1 so the asserts show the call wrote them. disponibles
            // becomes 0, and realizadas becomes the count the result reports.
            int disponibles = -1, realizadas = -1;
            var resultado = E4.ValidarLicenciaValidacion(new Licencia { RFC = "EKU9003173C9" }, ref disponibles, ref realizadas, 1);
            Assert.Equal(0, resultado.NumDisponibles);
            Assert.Equal(0, disponibles);
            Assert.Equal(resultado.NumRealizadas, realizadas);
            Assert.True(realizadas >= 0);
        }

        [Fact]
        public void ElCorreoExternoLlegaAlServidorSmtp()
        {
            using (var smtp = SimpleSmtpServer.Start())
            {
                // These static settings send mail to the local server on the port it was given.
                // The password is passed already encrypted with Licencia.Encrypt.
                E4.ServerMail = "127.0.0.1";
                E4.PuertoSMTP = smtp.Configuration.Port;
                E4.userIdMail = "facturacion";
                E4.PasswordMail = Licencia.Encrypt("secreto");
                // An empty string means the mail was sent. The server must then hold exactly one
                // message, addressed to the recipient given.
                Assert.Equal("", E4.SendLogMailExterno("facturacion@empresa.example", "cliente@empresa.example", "Estadísticas", "<b>3 válidos</b>", "", false));
                Assert.Equal(1, smtp.ReceivedEmailCount);
                Assert.Equal("cliente@empresa.example", smtp.ReceivedEmail[0].ToAddresses[0].Address);
            }
        }
    }
}
