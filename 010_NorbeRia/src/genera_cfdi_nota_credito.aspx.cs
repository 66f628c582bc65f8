/*
 * Builds, signs, stamps and delivers an electronic credit note (CFDI) for one stored document, all
 * inside a single ASP.NET Page_Load. The Folio query value names the document by five
 * comma-separated keys, and SId names a session. The handler opens two SQL connections, checks the
 * session, and reads the system parameters, the note header and lines, the office, the serie, the
 * certificate and the client, filling an SDK Comprobante along the way. If a CFDI for the document
 * is already stored, it writes that XML back to disk and only rebuilds the PDF. Otherwise it signs
 * and stamps the Comprobante, stores the result, updates the note and builds the PDF. Either path
 * can then email the files, and progress goes to a text log throughout.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Xml;
using System.Xml.Serialization;
using Dramerel.eFact.SDK.Comun;
using Dramerel.eFact.SDK4;
using Dramerel.eFact.SDK4.CFDI;
using NorbeRia.dbSAC;
using Dramerel.eFact.ConfigParser;

namespace NorbeRia
{
    /// <summary>
    /// Code-behind page whose whole work runs in Page_Load on each request; EscapaSql and
    /// RemoveDigits are self-contained static string helpers that keep no state of their own.
    /// </summary>
    public class genera_cfdi_nota_credito : Page
    {
        /// <summary>
        /// Controls bound from the page markup. Page_Load writes its results into LVersion,
        /// LAvisoF, LFolioElectronico, LUUID, LRespuesta and LEnvioResult, while error notices are
        /// written straight to Response through the avisoError template.
        /// </summary>
        protected HtmlForm form1;
        protected Label LRespuesta;
        protected Label Label3;
        protected Label LFolioElectronico;
        protected Label Label1;
        protected Label LUUID;
        protected Label LAvisoF;
        protected Label LEnvioResult;
        protected Button Button1;
        protected Label LVersion;

        /// <summary>
        /// Runs the whole pipeline in a fixed order, because later steps read values set by earlier
        /// ones: the parameters steer the serie step, the serie gives the output folder and
        /// certificate used when signing, the client gives the receptor, and the stored-CFDI lookup
        /// chooses between reprinting and stamping. Failures are reported by writing the avisoError
        /// text to Response and then either returning or calling Response.End, and most are also
        /// logged. Any exception not handled inside falls to the outer catch, which writes only a
        /// generic notice.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            // avisoError is a text template from Globales with %Empresa% and %Error% markers.
            // %Empresa% is filled once below; each error then calls Replace on %Error%, which
            // returns a new string, so the template keeps its %Error% marker and can be reused for
            // several messages in one response.
            var avisoError = Globales.AvisoError.ToString();
            try
            {
                // mywrite writes the run log and is given the text and the log path on every call.
                // stempresa is a Globales instance used for the database version, the emission
                // date and the single-column lookups. miConeccion resolves the connection string.
                var mywrite = new StrWrite();
                var stempresa = new Globales();
                var miConeccion = new dbSAC.Conexion();
                // SId identifies the session to validate against the database, and Folio carries
                // the document keys. Both are read raw from the query string and are null when
                // absent, which is why Folio is checked before anything else happens.
                string sesionid = Request.QueryString["SId"];
                string docto = Request.QueryString["Folio"];
                avisoError = avisoError.Replace("%Empresa%", Globales.NombreEmpresa);
                // The log path is the DirectorioDefault app setting followed directly by
                // Globales.RNCredito, with no separator inserted, so the setting is expected to
                // end with one when the second part is a bare file name.
                string rutaArchivoDebitosExel = Globales.RNCredito;
                rutaArchivoDebitosExel = System.Configuration.ConfigurationManager.AppSettings["DirectorioDefault"] +
                                         rutaArchivoDebitosExel;

                // The INI marker here and the FIN marker at the end bracket one run in the log.
                // Most lines in between start with the session id and a dot, so the lines of
                // concurrent runs can be told apart.
                mywrite.WriteStr(sesionid + ".-----------------------------------------------------------INI",
                    rutaArchivoDebitosExel);
                mywrite.WriteStr(
                    sesionid + ".Proceso Inicializado Nota de Crédito. SesionId:" + sesionid + " Folio Documento:" +
                    docto,
                    rutaArchivoDebitosExel);
                // The application version goes to the log and to LVersion. The CFDI text in this
                // log line is a literal and is not read from the Comprobante.
                var versiVal = Globales.Version.ToString();
                mywrite.WriteStr("Version: " + versiVal + ", CFDI: 3.3", rutaArchivoDebitosExel);
                LVersion.Text = versiVal;
                // Every local gets an initial value because C# requires definite assignment before
                // use, and many of these are set only inside try blocks or conditional branches.
                // Empty strings also keep later concatenations and empty-string checks working
                // when a source field was never read, for example Numctapago when the header has
                // no account.
                var oficina = "";
                var textFacTitulo = "";
                var rfcreceptor = "";
                var anoEmision = "";
                var mesEmision = "";
                var diaEmision = "";
                var tipdoc = "";
                var TolandeTro = "";
                var nombreVendedor = "";
                var referencia = "";
                var comentario = "";
                var cliente = "";
                var fechaVenta = "";
                var telefonoOficina = "";
                var telefonoFiscal = "";
                var emailref = "";
                var emailFiscal = "";
                var emailOfiga = "";
                var viscal = "";
                var telefonoCliente = "";
                var emailCliente = "";
                var emailServidor = "";
                var emailConsultas = "";
                var emailFE = "";
                var emailCopiaFE2 = "";
                var emailCopiaFE = "";
                var emailPass = "";
                var textoRegimen = "";
                var dirExpedicion = "";
                var nombreArchivoCFDDocto = "";
                var serieCFD = "";
                var sxMLErrorFC = "";
                var sucursal = "";
                var llaveDoc1 = "";
                var llaveDoc2 = "";
                var llaveDoc3 = "";
                var llaveDoc4 = "";
                var auxvta1 = "";
                var CFDDirectiorio = "";
                var CFDCertificado = "";
                var CFDLlavePrivada = "";
                var CFDCertificadoPass = "";
                var CFDFolderSalida = "";
                var XsltFile = "";
                var uuidCFD = "";
                var selloCFD = "";
                var nocertificado = "";
                var fechaTimbrado = "";
                var noCertificadoSAT = "";
                var selloSAT = "";
                var CadenaOriginal = "";
                var ano = "";
                var mes = "";
                var vracuse = "";
                var vranocol = "";
                var simplemente = "";
                var vrconstanciarl = "";
                var domicilioFiscal = "";
                var Numctapago = "";
                var vccalle = "";
                var vcnoco = "";
                var vcsimple = "";
                var vcsiestades = "";
                var vcconstanciasr = "";
                var vccp = "";
                var desTipoUsoCFDI = "";
                var desFormaPago = "";
                var desMetodoPago = "";
                var desRegimenFiscal = "";
                var uuidCFDIRelacionado = "";

                // Totals summed over the detail lines by SACNCredD. They are compared with the
                // header amounts further down and replace them when they differ.
                decimal sumaSubtotal = 0;
                decimal sumaDescuento = 0;
                decimal sumaImpuestosTrasladados = 0;

                // convertirExtra is the next free index into the ExtraType array. folioNCred is
                // the numeric folio of the note, used in file names, in the serie-plus-folio
                // labels and as the Comprobante Folio.
                var difHoras = 0;
                var folioNCred = 0;
                var convertirExtra = 0;
                var puertoemail = 0;
                var directorioAgeMes = false;
                // Email delivery is on only when the EnviarFactura app setting is exactly the
                // string "1"; a missing setting reads as null, compares false and turns delivery
                // off.
                var enviarEmail = Convert.ToBoolean(System.Configuration.ConfigurationManager.AppSettings["EnviarFactura"] == "1");
                var bejecutaproceso = false;
                var decode = false;
                var modoPrueba = false;
                // vrfechadocto is assigned only in the stamping branch, from the emission date
                // read back out of the stamped XML file.
                DateTime vrfechadocto;
                var xmlCFD = "";
                var existeIvaCero = false;
                var envio = false;
                // Without a Folio value nothing is processed; the else branch at the end shows
                // folio 0 and writes an error notice.
                if (docto != null)
                {
                    try
                    {
                        // Folio must hold at least five comma-separated parts: sucursal, then
                        // llaveDoc1 to llaveDoc4. For example "S1,10,20,30,40" gives sucursal "S1"
                        // and the keys "10" to "40" as strings. Fewer parts throw
                        // IndexOutOfRangeException, which the catch reports; extra parts are
                        // ignored. Nothing is trimmed, so a space after a comma stays part of the
                        // key.
                        var valoresDoc = docto.Split(',');
                        sucursal = valoresDoc[0].ToString();
                        llaveDoc1 = valoresDoc[1].ToString();
                        llaveDoc2 = valoresDoc[2].ToString();
                        llaveDoc3 = valoresDoc[3].ToString();
                        llaveDoc4 = valoresDoc[4].ToString();
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(
                            sesionid + ".No se tienen los parametros necesarios para el proceso.." + ex.Message,
                            rutaArchivoDebitosExel);
                        Response.Write(avisoError.Replace("%Error%",
                            "No se tienen los parametros necesarios para el proceso.." + ex.Message));
                        Response.End();
                        return;
                    }
                    // After LeeBaseDeDatos, a non-empty miConeccion.Error stops the run before any
                    // connection is opened. MiConeccionS2 supplies the connection string for both
                    // connections.
                    miConeccion.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                    var conn = new SqlConnection(miConeccion.MiConeccionS2);
                    var dataConnReader = new SqlConnection(miConeccion.MiConeccionS2);
                    if (miConeccion.Error != "")
                    {
                        mywrite.WriteStr(sesionid + ".No se ha podido establecer el ODBC de la Base.",
                            rutaArchivoDebitosExel);
                        Response.Write(avisoError.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                        return;
                    }
                    else
                    {
                        mywrite.WriteStr(
                            sesionid + "." + miConeccion.BaseValor + " Base:" + Globales.BaseDeDatos,
                            rutaArchivoDebitosExel);
                        conn = new SqlConnection(miConeccion.MiConeccionS2);
                        dataConnReader = new SqlConnection(miConeccion.MiConeccionS2);
                        try
                        {
                            // Two connections to the same database are opened. conn serves most
                            // reads and writes, and dataConnReader is passed as a second
                            // connection to the readers that take one: the header, the lines and
                            // the serie.
                            conn.ConnectionString = miConeccion.MiConeccionS2;
                            conn.Open();
                            dataConnReader.ConnectionString = miConeccion.MiConeccionS2;
                            dataConnReader.Open();
                            // The Unload handler disposes both connections when the page finishes,
                            // so they are released even on the paths that simply return from
                            // Page_Load, several of which close only conn.
                            Unload += delegate { conn.Dispose(); dataConnReader.Dispose(); };
                        }
                        catch (Exception ex)
                        {
                            // When opening fails, both connections are closed and disposed here,
                            // since the Unload handler is registered only after both opens have
                            // succeeded.
                            mywrite.WriteStr(
                                sesionid + ".No se ha podido establecer la conexión con el servidor." + ex.Message,
                                rutaArchivoDebitosExel);
                            Response.Write(avisoError.Replace("%Error%",
                                "No se ha podido establecer la conexión con el servidor." + ex.Message));
                            conn.Close();
                            conn.Dispose();
                            dataConnReader.Close();
                            dataConnReader.Dispose();
                            Response.End();
                            return;
                        }
                    }

                    // SDK objects for the license, the certificate and the CFDI pieces. The
                    // Comprobante is filled step by step, while Emisor and Receptor are built
                    // separately and attached only after both the serie and the client have been
                    // read.
                    var dramerelValidationPortal = new Licencia();
                    var certificado = new CertificadoSelloDigital();
                    var dramerelDocumentoFiscalPortal = new eFact();
                    var cfdiComprobante = new Comprobante();
                    var cfdiComprobanteAddenda = new ComprobanteAddenda();
                    var cfdiComprobanteConcepto = new ComprobanteConcepto();
                    var cfdiComprobanteEmisor = new ComprobanteEmisor();
                    var cfdiComprobanteComplemento = new ComprobanteComplemento();
                    var cfdiComprobanteImpuestos = new ComprobanteImpuestos();
                    var cfdiComprobanteImpuestosTraslados = new ComprobanteImpuestosTraslado();
                    var cfdiComprobanteReceptor = new ComprobanteReceptor();
                    // comprobanteFirmado stays null unless the stamping branch signs the document.
                    Comprobante comprobanteFirmado = null;

                    // Data-access objects for the tables this page reads or writes. Most report
                    // failure through an Error string that is empty on success rather than by
                    // throwing, so each call is followed by an Error check as well as being
                    // wrapped in a try block for exceptions.
                    var sacsesion = new dbSAC.SACSesion();
                    var miOficina = new dbSAC.SACOficina();
                    var miOficinaS = new dbSAC.SACOficinaSerie();
                    var miOficinaSF = new dbSAC.SACOficinaSerieF();
                    var miNCredC = new dbSAC.SACNCredC();
                    var miNCredD = new dbSAC.SACNCredD();
                    var miNCredCFD = new dbSAC.SACNCredCFD();
                    var miParam = new SACParam();
                    var miCliente = new SACCliente();
                    var miClienteE = new SACClienteE();
                    var misucursal = new SACSucursal();
                    var logop = new dbSAC.SACLogOpH();
                    var xml = new Xml();
                    var miPDF = new PrintPdf();
                    var rviva = new EspecialesPdf();
                    var addendaBuzonFiscalType = new AddendaBuzonFiscalType();
                    // Fixed array of 99 extra attribute slots; only the first five, indexes 0 to
                    // 4, are filled below through convertirExtra.
                    var dramerelDocumentoFiscalFormatos = new ExtraType[99];
                    var miEspacios = new EspaciosBlanco();

                    try
                    {
                        // LeeSesion returning false means the SId session was not found in the
                        // database; the response is then ended with a notice.
                        if (sacsesion.LeeSesion(sesionid, conn) == false)
                        {
                            Response.Write(avisoError.Replace("%Error%", "No existe la sesion"));
                            conn.Close();
                            conn.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ex)
                    {
                        Response.Write(avisoError.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                        Response.Write(avisoError.Replace("%Error%", "sacsesion.LeeSesion. " + ex.Message));
                        conn.Close();
                        conn.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // Reading the database version is informative only: a failure is logged
                        // and the run continues without it.
                        stempresa.LeeVersionBD(conn);
                        mywrite.WriteStr(
                            sesionid + ".Version: " + versiVal + " DBVersionFecha:" + Globales.VersionBD,
                            rutaArchivoDebitosExel);
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(sesionid + ".Error. LeeVersionBD. " + ex.Message, rutaArchivoDebitosExel);
                    }

                    // The system parameters supply the dated-folder switch, the mail server and
                    // port, a flag later passed to the mailer as bejecutaproceso, and the
                    // LlaveMaestra switch that selects which license data are used for signing.
                    // They are read before the serie because directorioAgeMes and decode are
                    // consulted there.
                    miParam.LeeParametros(conn);
                    if (miParam.Error == "")
                    {
                        directorioAgeMes = miParam.DirectorioFacElectronicaAgeMes;
                        emailServidor = miParam.MailServer;
                        puertoemail = miParam.MailServerPort;
                        bejecutaproceso = miParam.ParamTicket;
                        decode = miParam.LlaveMaestra;
                    }
                    else
                    {
                        mywrite.WriteStr(sesionid + ".Error al Leer los parámetros." + miParam.Error,
                            rutaArchivoDebitosExel);
                        // A parameter read error is shown with the raw Error text from SACParam as
                        // the %Error% value, and the response is ended.
                        Response.Write(avisoError.Replace("%Error%", miParam.Error));
                        conn.Close();
                        conn.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // Header of the note, located by sucursal and the four keys. Its amounts,
                        // dates, payment fields, serie, folio, receptor RFC and related UUID seed
                        // both the Comprobante and the PDF texts.
                        miNCredC.LeeNCredC(sucursal, llaveDoc1, llaveDoc2, llaveDoc3, llaveDoc4, conn, dataConnReader);
                        if (miNCredC.Error == "")
                        {
                            // The document type code is set here for every note this page
                            // produces, not read from the database.
                            cfdiComprobante.TipoDeComprobante = "E";
                            cfdiComprobante.Fecha = miNCredC.Fecha.Subtract(new TimeSpan(0, 0, 0));
                            // ano and mes come from the note date before any hour offset is
                            // applied, and they name the year and month subfolders when dated
                            // folders are on; PadLeft turns month 3 into "03".
                            ano = cfdiComprobante.Fecha.Year.ToString();
                            mes = cfdiComprobante.Fecha.Month.ToString().PadLeft(2, '0');
                            // The emission date parts come from stempresa.FechaEmision,
                            // zero-padded by hand (day 7 becomes "07"). They go into the base file
                            // name built further down; the stamping branch later overwrites them
                            // from the stamped XML, but by then the file name is already fixed.
                            anoEmision = stempresa.FechaEmision.Year.ToString();
                            mesEmision = stempresa.FechaEmision.Month.ToString();
                            if (mesEmision.Length == 1)
                            {
                                mesEmision = "0" + mesEmision;
                            }
                            diaEmision = stempresa.FechaEmision.Day.ToString();
                            if (diaEmision.Length == 1)
                            {
                                diaEmision = "0" + diaEmision;
                            }
                            // Payment conditions, method and form are copied as stored in the
                            // header; no catalog check is made here, and FormaPago is later looked
                            // up only to get its description.
                            cfdiComprobante.CondicionesDePago = miNCredC.CondicionesDePago;
                            cfdiComprobante.MetodoPago = miNCredC.MetododePago;
                            // Numctapago keeps its empty default unless the header carries an
                            // account number; it only feeds the PDF.
                            if (miNCredC.NumCtaPago != "")
                            {
                                Numctapago = miNCredC.NumCtaPago;
                            }
                            cfdiComprobante.SubTotal = miNCredC.SubTotal;
                            cfdiComprobante.Total = miNCredC.Total;
                            // The Specified flags follow the XmlSerializer convention: when false,
                            // the matching attribute is left out of the XML. Retained taxes are
                            // switched off here and Retenciones is set to null further down, so
                            // only transferred taxes appear.
                            cfdiComprobante.Impuestos.TotalImpuestosTrasladados = miNCredC.TotalImpuestosTrasladados;
                            cfdiComprobante.Impuestos.TotalImpuestosTrasladadosSpecified =
                                miNCredC.TotalImpuestosTrasladadosSpecified;
                            cfdiComprobante.Impuestos.TotalImpuestosRetenidosSpecified =
                                false; //sin retenciones = no impuestos retenidos
                            // Currency and exchange rate are taken from the header unchanged.
                            cfdiComprobante.Moneda = miNCredC.Moneda;
                            cfdiComprobante.TipoCambio = miNCredC.TipoCambio;
                            cfdiComprobante.FormaPago = miNCredC.FormaPago;
                            tipdoc = "NOTA DE CRÉDITO";
                            // TolandeTro starts with the header's value and is replaced by
                            // montoLetra.EnLetras of the new Total when the totals are rebuilt
                            // from the lines, so the printed text follows the corrected figure.
                            TolandeTro = miNCredC.TolandeTro;
                            nombreVendedor = miNCredC.Vendedor;
                            referencia = miNCredC.Referencia;
                            comentario = miNCredC.Comentario;
                            auxvta1 = miNCredC.AuxVta1;
                            cliente = miNCredC.Cliente;
                            fechaVenta = miNCredC.FechaC;
                            serieCFD = miNCredC.SerieCFD;
                            folioNCred = miNCredC.NCreditoC;
                            rfcreceptor = miNCredC.RFCReceptor;
                            // A non-empty related UUID makes the note reference an earlier CFDI
                            // through CfdiRelacionados further down; an empty one adds no
                            // relation.
                            uuidCFDIRelacionado = miNCredC.UUIDCFDIRelacionado;

                            try
                            {
                                // LeeConceptos returns the concept list using Globales.TipoIva and
                                // leaves on miNCredD the zero-rate flag, the per-rate percentages
                                // and subtotals, and the summed totals read right after. An
                                // exception here is only logged: nothing is written to Response
                                // before returning.
                                cfdiComprobante.Conceptos = miNCredD.LeeConceptos(
                                    sucursal, llaveDoc1, llaveDoc2, llaveDoc3, llaveDoc4,
                                    Globales.TipoIva, conn,
                                    dataConnReader);
                                existeIvaCero = miNCredD.ExisteIvaCero;
                            }
                            catch (Exception ex)
                            {
                                mywrite.WriteStr(
                                    sesionid + ".Error al leer los conceptos de la Nota de Crédio - SACNCreditoD." +
                                    ex.Message, rutaArchivoDebitosExel);
                                conn.Close();
                                conn.Dispose();
                                return;
                            }

                            try
                            {
                                // LeeImpuestos builds the transferred-tax list from the IEPS
                                // percentages and per-rate subtotals as miNCredD holds them after
                                // LeeConceptos, so the two calls must stay in this order.
                                // existeIvaCero is passed through as read from the lines.
                                cfdiComprobante.Impuestos.Traslados = miNCredD.LeeImpuestos(
                                    sucursal, llaveDoc1, llaveDoc2, llaveDoc3, llaveDoc4,
                                    miNCredD.PorcIEPS01, miNCredD.PorcIEPS02, miNCredD.PorcIEPS03,
                                    miNCredD.PorcIEPS04, miNCredD.PorcIEPS05,
                                    miNCredD.SubTotalIva16,
                                    miNCredD.SubTotalIEPS01, miNCredD.SubTotalIEPS02, miNCredD.SubTotalIEPS03,
                                    miNCredD.SubTotalIEPS04, miNCredD.SubTotalIEPS05,
                                    existeIvaCero,
                                    conn);
                            }
                            catch (Exception ex)
                            {
                                mywrite.WriteStr(
                                    sesionid + ".Error al leer los impuestos de la Nota de Crédito - SACNCreditoD." +
                                    ex.Message, rutaArchivoDebitosExel);
                                conn.Close();
                                conn.Dispose();
                                return;
                            }

                            // These sums are taken even if ErrorC or ErrorI is set, but the check
                            // just below returns before they are used.
                            sumaSubtotal = miNCredD.TotalSubtotal;
                            sumaDescuento = miNCredD.TotalDescuento;
                            sumaImpuestosTrasladados = miNCredD.TotalImpuestoTrasladado;
                            // The detail reader records problems in ErrorC and ErrorI instead of
                            // throwing; either one being non-empty stops the run, and both values
                            // are logged.
                            if ((miNCredD.ErrorC != "") || (miNCredD.ErrorI != ""))
                            {
                                mywrite.WriteStr(sesionid + "." + miNCredD.ErrorC, rutaArchivoDebitosExel);
                                mywrite.WriteStr(sesionid + "." + miNCredD.ErrorI, rutaArchivoDebitosExel);
                                conn.Close();
                                conn.Dispose();
                                return;
                            }
                        }
                        else
                        {
                            // A header read error is logged and the run stops without writing
                            // anything to the response.
                            mywrite.WriteStr(sesionid + "." + miNCredC.Error, rutaArchivoDebitosExel);
                            conn.Close();
                            conn.Dispose();
                            return;
                        }
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(
                            sesionid + ".Error al leer los datos generales de la Nota de Crédito - sacncredc." +
                            ex.Message, rutaArchivoDebitosExel);
                        conn.Close();
                        conn.Dispose();
                        return;
                    }

                    // When the lines sum to a positive subtotal, the header totals are checked
                    // against them and, on any mismatch, rebuilt from the lines rounded to 2
                    // decimals away from zero. Example: line subtotal 100.005, discount 0 and tax
                    // 16.004 give SubTotal 100.01, TotalImpuestosTrasladados 16.00 and Total
                    // 116.01. A zero or negative line sum leaves the header amounts untouched.
                    if (sumaSubtotal > 0)
                    {
                        if ((cfdiComprobante.SubTotal != sumaSubtotal) ||
                            (cfdiComprobante.Impuestos.TotalImpuestosTrasladados != sumaImpuestosTrasladados) ||
                            (cfdiComprobante.Total != sumaSubtotal - sumaDescuento + sumaImpuestosTrasladados) ||
                            (cfdiComprobante.Descuento != sumaDescuento))
                        {
                            cfdiComprobante.SubTotal =
                                Math.Round(sumaSubtotal, 2, MidpointRounding.AwayFromZero);
                            cfdiComprobante.Descuento =
                                Math.Round(sumaDescuento, 2, MidpointRounding.AwayFromZero);
                            // Descuento and the tax total are marked present only when their sums
                            // are positive, so zero amounts are left out of the XML.
                            cfdiComprobante.DescuentoSpecified =
                                sumaDescuento > 0;
                            cfdiComprobante.Impuestos.TotalImpuestosTrasladados = Math.Round(sumaImpuestosTrasladados, 2,
                                MidpointRounding.AwayFromZero);
                            cfdiComprobante.Impuestos.TotalImpuestosTrasladadosSpecified = sumaImpuestosTrasladados > 0;
                            cfdiComprobante.Total = sumaSubtotal - sumaDescuento + sumaImpuestosTrasladados;
                            // The final Total is computed from the already rounded parts, so
                            // SubTotal minus Descuento plus tax always equals it exactly; in the
                            // example above 100.01 - 0 + 16.00 gives 116.01.
                            cfdiComprobante.Total = Math.Round(
                                cfdiComprobante.SubTotal - cfdiComprobante.Descuento +
                                cfdiComprobante.Impuestos.TotalImpuestosTrasladados, 2, MidpointRounding.AwayFromZero);

                            MontoLetra montoLetra;

                            montoLetra = new MontoLetra();

                            // The amount in words is regenerated from the new Total so the printed
                            // text matches the corrected figure.
                            TolandeTro = montoLetra.EnLetras(cfdiComprobante.Total);
                        }
                    }

                    // When some line is taxed at zero and the tax total is 0, the attribute is
                    // forced to be written with value 0 instead of being omitted by the Specified
                    // rule.
                    if (existeIvaCero && cfdiComprobante.Impuestos.TotalImpuestosTrasladados == 0)
                    {
                        cfdiComprobante.Impuestos.TotalImpuestosTrasladados = 0;
                        cfdiComprobante.Impuestos.TotalImpuestosTrasladadosSpecified = true;
                    }

                    // The related-documents list always exists but stays empty unless the header
                    // had a related UUID; in that case one relation of type "01" holding that
                    // single UUID is added.
                    cfdiComprobante.CfdiRelacionados = new System.Collections.Generic.List<ComprobanteCfdiRelacionados>();
                    if (uuidCFDIRelacionado != "")
                    {
                        cfdiComprobante.CfdiRelacionados.Add(new ComprobanteCfdiRelacionados()
                                         {TipoRelacion = "01",CfdiRelacionado = new System.Collections.Generic.List<ComprobanteCfdiRelacionadosCfdiRelacionado>() {    new ComprobanteCfdiRelacionadosCfdiRelacionado() { UUID = uuidCFDIRelacionado }  }  });
                    }

                    // Five name/value extras are stored in this order: TipoDocumento, TolandeTro,
                    // Vendedor, Referencia and Comentario, at indexes 0 to 4.
                    dramerelDocumentoFiscalFormatos[convertirExtra] = new ExtraType();
                    dramerelDocumentoFiscalFormatos[convertirExtra].atributo = "TipoDocumento";
                    dramerelDocumentoFiscalFormatos[convertirExtra].valor = tipdoc;
                    convertirExtra++;

                    dramerelDocumentoFiscalFormatos[convertirExtra] = new ExtraType();
                    dramerelDocumentoFiscalFormatos[convertirExtra].atributo = "TolandeTro";
                    dramerelDocumentoFiscalFormatos[convertirExtra].valor = TolandeTro;
                    convertirExtra++;

                    dramerelDocumentoFiscalFormatos[convertirExtra] = new ExtraType();
                    dramerelDocumentoFiscalFormatos[convertirExtra].atributo = "Vendedor";
                    dramerelDocumentoFiscalFormatos[convertirExtra].valor = nombreVendedor;
                    convertirExtra++;

                    dramerelDocumentoFiscalFormatos[convertirExtra] = new ExtraType();
                    dramerelDocumentoFiscalFormatos[convertirExtra].atributo = "Referencia";
                    dramerelDocumentoFiscalFormatos[convertirExtra].valor = referencia;
                    convertirExtra++;

                    dramerelDocumentoFiscalFormatos[convertirExtra] = new ExtraType();
                    dramerelDocumentoFiscalFormatos[convertirExtra].atributo = "Comentario";
                    dramerelDocumentoFiscalFormatos[convertirExtra].valor = comentario;
                    convertirExtra++;

                    try
                    {
                        mywrite.WriteStr("Sucursal:" + sucursal, rutaArchivoDebitosExel);
                        mywrite.WriteStr("SerieCFD:" + serieCFD, rutaArchivoDebitosExel);
                        // The office is found from sucursal and the credit-note serie. Its record
                        // gives the sender account, password, display name and copy address for
                        // mail, the regime text and the expedition place shown on the PDF.
                        misucursal.LeeSucursalNCredito(sucursal, serieCFD, conn);
                        oficina = misucursal.Oficina;

                        mywrite.WriteStr("Oficina:" + oficina, rutaArchivoDebitosExel);
                        miOficina.LeeOficina(oficina, conn);
                        if (miOficina.Error == "")
                        {
                            emailConsultas = miOficina.CorreoFactElect;
                            emailPass = miOficina.PasswordCorreoFactElect;
                            emailFE = miOficina.NombreFactElect;
                            emailCopiaFE = miOficina.CorreoCopiaFactElect;
                            textoRegimen = miOficina.TextoFactElect;
                            dirExpedicion = miOficina.LugarExpedicion;
                        }
                        else
                        {
                            // An office read error is logged and written to the response before it
                            // is ended, since later steps need the mail and expedition data.
                            mywrite.WriteStr(
                                sesionid + ".Error al leer los datos de la Oficina." + miOficina.Error,
                                rutaArchivoDebitosExel);
                            Response.Write(avisoError.Replace("%Error%",
                                "Error al leer los datos de la Oficina." + miOficina.Error));
                            conn.Close();
                            conn.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(sesionid + ".Error al leer los datos de la Oficina." + ex.Message,
                            rutaArchivoDebitosExel);
                        Response.Write(avisoError.Replace("%Error%",
                            "sacoficina.LeeOficina. Error al leer los datos de la Oficina."));
                        Response.Write(avisoError.Replace("%Error%", "sacoficina.LeeOficina. " + ex.Message));
                        conn.Close();
                        conn.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // The serie record, keyed by office, serie and folio, supplies the issuer
                        // RFC, name and regime, both address blocks, the certificate files, the
                        // output folder, the XSLT name, license and PAC data, the test-mode flag,
                        // the notice text and the hour offset.
                        miOficinaS.LeeSeriesNCredito(oficina, serieCFD, folioNCred, conn, dataConnReader);
                        if (miOficinaS.Error == "")
                        {
                            cfdiComprobanteEmisor.Rfc = miOficinaS.RFC;
                            cfdiComprobanteEmisor.Nombre = miEspacios.QuitaEspaciosBlanco(miOficinaS.Emisor);

                            // Issuer address lines for the PDF use the HTML entity &#160; as a
                            // non-breaking space. Example: Calle "Reforma", NumExterior "10",
                            // NumInterior "B" gives "Reforma&#160;# 10, B". Empty number parts are
                            // skipped, but CP is always appended, so an empty Colonia leaves
                            // vranocol starting with the entity.
                            vracuse = miEspacios.QuitaEspaciosBlanco(miOficinaS.Calle);
                            if (miOficinaS.NumExterior != "")
                            {
                                vracuse = vracuse + "&#160;# " + miEspacios.QuitaEspaciosBlanco(miOficinaS.NumExterior);
                            }
                            if (miOficinaS.NumInterior != "")
                            {
                                vracuse = vracuse + ", " + miEspacios.QuitaEspaciosBlanco(miOficinaS.NumInterior);
                            }
                            if (miOficinaS.Colonia != "")
                            {
                                vranocol = miEspacios.QuitaEspaciosBlanco(miOficinaS.Colonia);
                            }
                            vranocol = vranocol + "&#160;C.P. " + miEspacios.QuitaEspaciosBlanco(miOficinaS.CP);
                            // Municipio and Estado are always included, while Ciudad is inserted
                            // between them with a comma only when present, e.g. "Centro,Norte" or
                            // "Centro,Ciudad,Norte".
                            simplemente = miEspacios.QuitaEspaciosBlanco(miOficinaS.Municipio);
                            if (miOficinaS.Ciudad != "")
                            {
                                simplemente = simplemente + "," + miEspacios.QuitaEspaciosBlanco(miOficinaS.Ciudad);
                            }
                            simplemente = simplemente + "," + miEspacios.QuitaEspaciosBlanco(miOficinaS.Estado);
                            vrconstanciarl = miEspacios.QuitaEspaciosBlanco(miOficinaS.Pais);
                            telefonoOficina = miEspacios.QuitaEspaciosBlanco(miOficinaS.Telefono);
                            emailref = miEspacios.QuitaEspaciosBlanco(miOficinaS.Email);
                            emailOfiga = miEspacios.QuitaEspaciosBlanco(miOficinaS.Web);
                            // The fiscal address uses plain spaces, commas and \r\n line breaks
                            // instead of entities: the street line, then colonia when present with
                            // the CP, then municipality, city and state, then country, each on its
                            // own line.
                            domicilioFiscal = miEspacios.QuitaEspaciosBlanco(miOficinaS.Calle1);
                            if (miOficinaS.NumExterior1 != "")
                            {
                                domicilioFiscal = domicilioFiscal + " " + miEspacios.QuitaEspaciosBlanco(miOficinaS.NumExterior1);
                            }
                            if (miOficinaS.NumInterior1 != "")
                            {
                                domicilioFiscal = domicilioFiscal + " " + miEspacios.QuitaEspaciosBlanco(miOficinaS.NumInterior1);
                            }
                            if (miOficinaS.Colonia1 != "")
                            {
                                domicilioFiscal = domicilioFiscal + "\r\n" + miEspacios.QuitaEspaciosBlanco(miOficinaS.Colonia1);
                            }
                            domicilioFiscal = domicilioFiscal + " " + miEspacios.QuitaEspaciosBlanco(miOficinaS.CP1);
                            domicilioFiscal = domicilioFiscal + "\r\n" + miEspacios.QuitaEspaciosBlanco(miOficinaS.Municipio1);
                            domicilioFiscal = domicilioFiscal + "," + miEspacios.QuitaEspaciosBlanco(miOficinaS.Ciudad1);
                            domicilioFiscal = domicilioFiscal + "," + miEspacios.QuitaEspaciosBlanco(miOficinaS.Estado1);
                            domicilioFiscal = domicilioFiscal + "\r\n" + miEspacios.QuitaEspaciosBlanco(miOficinaS.Pais1);
                            telefonoFiscal = miEspacios.QuitaEspaciosBlanco(miOficinaS.Telefono1);
                            emailFiscal = miEspacios.QuitaEspaciosBlanco(miOficinaS.Email1);
                            viscal = miEspacios.QuitaEspaciosBlanco(miOficinaS.Web1);
                            // LugarExpedicion on the Comprobante comes from the serie, while
                            // dirExpedicion from the office is used only on the PDF.
                            cfdiComprobante.LugarExpedicion =
                                miEspacios.QuitaEspaciosBlanco(miOficinaS.LugarExpedicion);
                            cfdiComprobanteEmisor.RegimenFiscal = miOficinaS.RegimenFiscal;
                            // The certificate directory and file names are kept apart here and
                            // joined only when the certificate is loaded.
                            CFDDirectiorio = miOficinaS.CFDDirectorio;
                            CFDCertificado = miOficinaS.CFDCertificado;
                            CFDLlavePrivada = miOficinaS.CFDLlavePrivada;
                            CFDCertificadoPass = miOficinaS.CFDCertificadoPass;

                            // With dated folders on, output goes to CFDFolderSalida plus year and
                            // month subfolders, created if missing (month 3 gives ...\03\). The
                            // serie value is joined directly, so a trailing backslash is expected
                            // in it. Without the option the serie folder is used as is.
                            if (directorioAgeMes)
                            {
                                CFDFolderSalida = miOficinaS.CFDFolderSalida + ano + @"\" + mes + @"\";
                                Directory.CreateDirectory(CFDFolderSalida);
                            }
                            else
                            {
                                CFDFolderSalida = miOficinaS.CFDFolderSalida;
                            }

                            // NombreXsl names the stylesheet handed to ConstruirPdf.
                            XsltFile = miOficinaS.NombreXsl;

                            // The LlaveMaestra parameter picks the license data: when set, the RFC
                            // and SDK license key are the literals in the code; otherwise they are
                            // the serie's RFC and CFDLicencia. Serie, folio range and PAC user and
                            // password come from the serie in both cases.
                            if (decode)
                            {
                                dramerelValidationPortal.RFC = "AAA010101AAA";
                                dramerelValidationPortal.Serie = serieCFD;
                                dramerelValidationPortal.FolioInicial = (Int64) miOficinaS.FolioInicial;
                                dramerelValidationPortal.FolioFinal = (Int64) miOficinaS.FolioFinal;
                                dramerelValidationPortal.ClaveLicenciaSDK = "<CLAVE_LICENCIA_SDK>";
                                dramerelValidationPortal.PACUsuario = miOficinaS.PACUsuario;
                                dramerelValidationPortal.PACContraseña =
                                    miOficinaS.PACContraseña;
                            }
                            else
                            {
                                dramerelValidationPortal.RFC = miOficinaS.RFC;
                                dramerelValidationPortal.Serie = serieCFD;
                                dramerelValidationPortal.FolioInicial = (Int64) miOficinaS.FolioInicial;
                                dramerelValidationPortal.FolioFinal = (Int64) miOficinaS.FolioFinal;
                                dramerelValidationPortal.ClaveLicenciaSDK =
                                    miOficinaS.CFDLicencia;
                                dramerelValidationPortal.PACUsuario = miOficinaS.PACUsuario;
                                dramerelValidationPortal.PACContraseña =
                                    miOficinaS.PACContraseña;
                            }
                            // ModoPrueba takes effect later through eFact.TestMode just before
                            // stamping; Aviso is shown in LAvisoF.
                            modoPrueba = miOficinaS.ModoPrueba;
                            LAvisoF.Text = miOficinaS.Aviso;

                            //read time diff
                            difHoras = miOficinaS.DiferenciaHoras;
                            // A non-zero DiferenciaHoras shifts the Comprobante date by that many
                            // hours, so -1 moves it one hour back. Only Fecha moves: ano and mes,
                            // and so the dated output folder, were taken before the shift.
                            if (Math.Abs(difHoras) > 0)
                            {
                                mywrite.WriteStr("DiferenciaHoras:" + difHoras, rutaArchivoDebitosExel);
                                cfdiComprobante.Fecha = cfdiComprobante.Fecha.AddHours(difHoras);
                                mywrite.WriteStr("cfdiComprobante.Fecha:" + cfdiComprobante.Fecha, rutaArchivoDebitosExel);
                            }

                            mywrite.WriteStr("Modo Pruebas:" + modoPrueba, rutaArchivoDebitosExel);
                        }
                        else
                        {
                            // A serie read error stops the run with return; conn is closed here
                            // and dataConnReader is left to the Unload handler.
                            mywrite.WriteStr(sesionid + ".Error al leer la Serie." + miOficinaS.Error,
                                rutaArchivoDebitosExel);
                            Response.Write(avisoError.Replace("%Error%", miOficinaS.Error));
                            conn.Close();
                            conn.Dispose();
                            return;
                        }
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(sesionid + ".Error al leer la Serie." + ex.Message, rutaArchivoDebitosExel);
                        Response.Write(avisoError.Replace("%Error%",
                            "sacoficinaserie.LeeSeries. Error al leer la Serie"));
                        Response.Write(avisoError.Replace("%Error%",
                            "sacoficinaserie.LeeSeries. " + miOficinaS.Error));
                        Response.Write(avisoError.Replace("%Error%",
                            "sacoficinaserie.LeeSeries. " + ex.Message));
                        conn.Close();
                        conn.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // The certificate and key paths are CFDDirectiorio followed directly by
                        // the file names from the serie. A missing directory is logged, and the
                        // certificate is loaded only when the directory value is non-empty and
                        // exists, using the serie's password.
                        bool existeDirectorio = Directory.Exists(CFDDirectiorio);
                        if (!existeDirectorio)
                        {
                            mywrite.WriteStr(sesionid + ".No existen la Ruta:" + CFDDirectiorio,
                                rutaArchivoDebitosExel);
                        }

                        if ((CFDDirectiorio != "") & existeDirectorio)
                        {
                            try
                            {
                                certificado = CertificadoSelloDigital.CargarDesdeArchivo(CFDDirectiorio + CFDCertificado,
                                    CFDDirectiorio + CFDLlavePrivada, CFDCertificadoPass);
                            }
                            catch (Exception ex)
                            {
                                // On a load failure the log gets the directory and both full file
                                // paths followed by the exception text, and then the response is
                                // ended.
                                mywrite.WriteStr(sesionid + ".Fact. Certificado:", rutaArchivoDebitosExel);
                                mywrite.WriteStr(sesionid + "." + CFDDirectiorio + CFDCertificado,
                                    rutaArchivoDebitosExel);
                                mywrite.WriteStr(sesionid + "." + CFDDirectiorio + CFDLlavePrivada,
                                    rutaArchivoDebitosExel);

                                mywrite.WriteStr(sesionid + ".Error al Leer el Certificado." + ex.Message,
                                    rutaArchivoDebitosExel);
                                conn.Close();
                                conn.Dispose();
                                Response.End();
                            }
                        }
                        else
                        {
                            mywrite.WriteStr(
                                sesionid +
                                ".No existen los datos del Certificado para generar El Sello Digital",
                                rutaArchivoDebitosExel);
                            conn.Close();
                            conn.Dispose();
                        }
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(sesionid + ".Error al leer la Licencia." + ex.Message,
                            rutaArchivoDebitosExel);
                        Response.Write(avisoError.Replace("%Error%", "Error al leer el Certificado."));
                        Response.Write(avisoError.Replace("%Error%", ex.Message));
                        conn.Close();
                        conn.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // The client is read by its code together with the receptor RFC from the
                        // header. The receptor's fiscal domicile is the client's postal code, and
                        // UsoCFDI is a fixed code rather than a client value.
                        miCliente.LeeCliente(cliente, rfcreceptor, conn);
                        if (miCliente.Error == "")
                        {
                            cfdiComprobanteReceptor.Nombre = miEspacios.QuitaEspaciosBlanco(miCliente.Nombre);
                            cfdiComprobanteReceptor.Rfc = miEspacios.QuitaEspaciosBlanco(rfcreceptor);

                            cfdiComprobanteReceptor.UsoCFDI = "G02";
                            cfdiComprobanteReceptor.DomicilioFiscalReceptor = miCliente.CP;
                            cfdiComprobanteReceptor.RegimenFiscalReceptor = miCliente.RegimenFiscal;

                            // Client address parts follow the same pattern as the issuer's: &#160;
                            // joins street and numbers, and Ciudad and Delegacion are joined with
                            // a comma when Delegacion is present.
                            vccalle = miEspacios.QuitaEspaciosBlanco(miCliente.Calle);
                            if (miCliente.NumExterior != "")
                            {
                                vccalle = vccalle + "&#160;#" + miEspacios.QuitaEspaciosBlanco(miCliente.NumExterior);
                            }
                            if (miCliente.NumInterior != "")
                            {
                                vccalle = vccalle + ", " + miEspacios.QuitaEspaciosBlanco(miCliente.NumInterior);
                            }
                            if (miCliente.Colonia != "")
                            {
                                vcnoco = miEspacios.QuitaEspaciosBlanco(miCliente.Colonia);
                            }
                            if (miCliente.Ciudad != "")
                            {
                                vcsimple = miEspacios.QuitaEspaciosBlanco(miCliente.Ciudad);
                            }
                            if (miCliente.Delegacion != "")
                            {
                                vcsimple = vcsimple + "," + miEspacios.QuitaEspaciosBlanco(miCliente.Delegacion);
                            }
                            vcsiestades = miEspacios.QuitaEspaciosBlanco(miCliente.Estado);
                            vcconstanciasr = miEspacios.QuitaEspaciosBlanco(miCliente.Pais);
                            vccp = miEspacios.QuitaEspaciosBlanco(miCliente.CP);
                            telefonoCliente = miCliente.Telefono;
                            emailCliente = miCliente.Email;
                            // One log line records client, email, AuxVta1, header total and sale
                            // date, so a run can be matched to its sale.
                            mywrite.WriteStr(sesionid + ".Cliente:" + cliente +
                                             ". Email:" + emailCliente +
                                             ". Boleto: " + auxvta1 +
                                             ". Total: " + miNCredC.Total +
                                             ". Fecha:" + fechaVenta, rutaArchivoDebitosExel);
                        }
                        else
                        {
                            mywrite.WriteStr(sesionid + ".Error al leer Cliente." + miCliente.Error,
                                rutaArchivoDebitosExel);
                            // A client read error ends the response, as no receptor can be built
                            // without it.
                            Response.Write(avisoError.Replace("%Error%", miCliente.Error));
                            conn.Close();
                            conn.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(sesionid + ".Error al leer al Cliente." + ex.Message,
                            rutaArchivoDebitosExel);
                        Response.Write(avisoError.Replace("%Error%",
                            "saccliente.LeeCliente. Error al obtener los datos del Cliente"));
                        Response.Write(avisoError.Replace("%Error%", "saccliente.LeeCliente. " + ex.Message));
                        conn.Close();
                        conn.Dispose();
                        Response.End();
                    }

                    tipdoc = "NOTA DE CRÉDITO";

                    // Version, serie, folio and export code are set just before the stored-CFDI
                    // check; the folio string is the numeric folio without padding, so 15 gives
                    // "15".
                    cfdiComprobante.Version = "4.0";
                    cfdiComprobante.Serie = serieCFD;
                    cfdiComprobante.Folio = folioNCred.ToString();
                    cfdiComprobante.Exportacion = "01";

                    cfdiComprobanteAddenda.Any = new System.Collections.Generic.List<XmlElement>();
                    // Emisor and Receptor are attached only now, after both reads succeeded;
                    // Retenciones and Addenda are set to null so neither element is serialized.
                    cfdiComprobante.Emisor = cfdiComprobanteEmisor;
                    cfdiComprobante.Receptor = cfdiComprobanteReceptor;
                    cfdiComprobante.Impuestos.Retenciones = null;
                    cfdiComprobante.Addenda = null;

                    try
                    {
                        // LeeNCredCFD looks for a CFDI already stored for this document;
                        // ExisteFolio, Xml and NombreCFD from this read decide the branch below
                        // and feed the reprint path.
                        miNCredCFD.LeeNCredCFD(sucursal, llaveDoc1, llaveDoc2, llaveDoc3, llaveDoc4, conn);
                        if (miNCredCFD.Error != "")
                        {
                            mywrite.WriteStr(sesionid + ".Error al leer Folio existe." + miNCredCFD.Error,
                                rutaArchivoDebitosExel);
                            Response.Write(avisoError.Replace("%Error%", miNCredCFD.Error));
                            conn.Close();
                            conn.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(sesionid + ".Error al leer la Venta." + ex.Message,
                            rutaArchivoDebitosExel);
                        Response.Write(avisoError.Replace("%Error%",
                            "sacncredcfd.LeeNCredCFD. Error al obtener Folio Electónico Existente"));
                        Response.Write(avisoError.Replace("%Error%", "sacncredcfd.LeeNCredCFD. " + ex.Message));
                        conn.Close();
                        conn.Dispose();
                        Response.End();
                    }

                    // Default base file name: issuer RFC, "_NCRED_", serie and folio, "_", then
                    // the zero-padded emission year, month and day. For serie "NC" and folio 15 it
                    // reads RFC_NCRED_NC15_ followed by eight date digits. The reprint branch
                    // replaces it with the stored name.
                    nombreArchivoCFDDocto = cfdiComprobanteEmisor.Rfc + "_NCRED_" + serieCFD + folioNCred + "_" + anoEmision + mesEmision + diaEmision;

                    try
                    {
                        // sxMLErrorFC names the lookup in progress so the catch can report which
                        // one failed. Each lookup reads one column from a table with a WHERE text
                        // built by concatenation, with values passed through EscapaSql first.
                        sxMLErrorFC = "UsoCFDI";
                        desTipoUsoCFDI = stempresa.LeeValorCampo("SACTipoUsoCFDI", "Nombre", "UsoCFDI = '" + EscapaSql(cfdiComprobanteReceptor.UsoCFDI) + "'", conn);
                        sxMLErrorFC = "CodigoSAT - Forma de Pago";
                        desFormaPago = stempresa.LeeValorCampo("SACMetodoPago", "Nombre", "CodigoSAT= '" + EscapaSql(cfdiComprobante.FormaPago) + "'", conn);
                        // The payment method description is a fixed text, not a lookup.
                        desMetodoPago = "Pago en una sola exhibición";
                        sxMLErrorFC = "CodigoSAT - Régimen Fiscal";
                        // The regime description is read from the same serie row by office and
                        // SerieNCredito, the column the serie step matched.
                        desRegimenFiscal = stempresa.LeeValorCampo("SACOficinaSerie", "RegimenFiscal", "Oficina = '" + EscapaSql(oficina) + "' And SerieNCredito = '" + EscapaSql(serieCFD) + "'", conn);
                    }
                    catch (Exception ex)
                    {
                        mywrite.WriteStr(sesionid + ".Error al leer datos extras." + sxMLErrorFC + "." + ex.Message, rutaArchivoDebitosExel);
                        Response.Write(avisoError.Replace("%Error%", "Error al leer datos extras." + sxMLErrorFC + "." + ex.Message));
                        conn.Close();
                        conn.Dispose();
                        Response.End();
                    }

                    // A document that already has a stored CFDI is not signed or stamped again:
                    // the stored XML is written back to the output folder, its UUID and seal are
                    // read from it, and the PDF is rebuilt from the current database data.
                    if (miNCredCFD.ExisteFolio)
                    {
                        try
                        {
                            mywrite.WriteStr(sesionid + ".Folio existente." + serieCFD + folioNCred,
                                rutaArchivoDebitosExel);
                            LFolioElectronico.Text = serieCFD + folioNCred;
                            xmlCFD = miNCredCFD.Xml;
                            // NombreCFD may carry a .pdf suffix; removing it gives the base name
                            // shared by the .xml and .pdf files, so "X_NCRED_NC15.pdf" becomes
                            // "X_NCRED_NC15".
                            nombreArchivoCFDDocto = miNCredCFD.NombreCFD.Replace(".pdf", "");

                            // The XML is written to disk first because Xml.LeeXml reads from a
                            // file path; StreamWriter replaces any file already there under that
                            // name.
                            var sw = new StreamWriter(CFDFolderSalida + nombreArchivoCFDDocto + ".xml");
                            sw.WriteLine(xmlCFD);
                            sw.Close();
                            xml.LeeXml(CFDFolderSalida + nombreArchivoCFDDocto + ".xml");
                            uuidCFD = xml.UUID;
                            LUUID.Text = uuidCFD;
                            selloCFD = xml.Sello;

                            mywrite.WriteStr(sesionid + ".ConstruirPdf", rutaArchivoDebitosExel);

                            // The argument list is positional and matches the call in the stamping
                            // branch, so a change to one normally needs the same change in the
                            // other. The two empty strings fill fixed slots in that order.
                            miPDF.ConstruirPdf(CFDDirectiorio, CFDFolderSalida, nombreArchivoCFDDocto,
                                cfdiComprobanteEmisor.Rfc, cfdiComprobanteReceptor.Rfc,
                                cfdiComprobante.Total, XsltFile, uuidCFD,
                                tipdoc, TolandeTro, nombreVendedor,
                                referencia, comentario, telefonoOficina, telefonoFiscal,
                                emailref, emailFiscal, emailOfiga, viscal,
                                cliente, serieCFD, textFacTitulo, telefonoCliente,
                                emailCliente, "", "", miCliente.Celular,
                                auxvta1, fechaVenta, llaveDoc1, llaveDoc4, sucursal,
                                vracuse, vranocol, simplemente, vrconstanciarl, domicilioFiscal,
                                vccalle, vcnoco, vcsimple, vcsiestades, vcconstanciasr,
                                vccp, Numctapago,
                                desTipoUsoCFDI, desFormaPago, desMetodoPago, desRegimenFiscal,
                                dirExpedicion, selloCFD);

                            mywrite.WriteStr(sesionid + ".Fin ConstruirPdf", rutaArchivoDebitosExel);

                            // PDF problems arrive in miPDF.Error, not as exceptions; a non-empty
                            // value is written to the response and ends it.
                            if ((miPDF.Error != ""))
                            {
                                Response.Write(avisoError.Replace("%Error%", miPDF.Error));
                                conn.Close();
                                conn.Dispose();
                                Response.End();
                            }
                            else
                            {
                                mywrite.WriteStr(sesionid + ".Archivo Generado:" + serieCFD + folioNCred,
                                    rutaArchivoDebitosExel);
                                mywrite.WriteStr(sesionid + ".--------------------------", rutaArchivoDebitosExel);
                                LRespuesta.Text =
                                    "Se se ha generado el Archivo de la Nota de Crédito Electrónica de forma correcta";
                            }
                        }
                        catch (Exception ex)
                        {
                            Response.Write(avisoError.Replace("%Error%", "Error al crear pdf de Folio existente"));
                            Response.Write(avisoError.Replace("%Error%", ex.Message));
                            conn.Close();
                            conn.Dispose();
                            Response.End();
                        }

                        try
                        {
                            // The header is updated on the reprint path too; a failure here is
                            // only logged and does not stop the email step.
                            miNCredC.ActualizaNCredC(sucursal, llaveDoc1, llaveDoc2, llaveDoc3, llaveDoc4, conn);
                        }
                        catch (Exception ex)
                        {
                            mywrite.WriteStr(
                                sesionid + ".Error al actualizar SACNCredD." + ex.Message, rutaArchivoDebitosExel);
                        }

                        // Email, when enabled, sends the files under CFDFolderSalida with the base
                        // name, using the office mail account and the system mail server and port.
                        // A successful send is recorded through InsertaSACClienteE, and a
                        // recording failure is only logged. Results are appended as table rows to
                        // LEnvioResult rather than written to the response.
                        if (enviarEmail)
                        {
                            mywrite.WriteStr(
                                sesionid + ".Inicio Envia Nota de Crédito." + serieCFD + folioNCred,
                                rutaArchivoDebitosExel);
                            try
                            {
                                var objCorreoArchivos = new EnviaFactura();
                                var esEnvioCorrectoEmail =
                                    objCorreoArchivos.EnviarFactura(CFDFolderSalida, emailServidor,
                                        puertoemail.ToString(),
                                        emailConsultas, emailPass, emailFE, emailCopiaFE2, emailCopiaFE, textoRegimen,
                                        nombreArchivoCFDDocto,
                                        serieCFD, folioNCred.ToString(), emailCliente, uuidCFD,
                                        bejecutaproceso,
                                        auxvta1,
                                        Globales.BaseDeDatos, envio);

                                if (esEnvioCorrectoEmail)
                                {
                                    LEnvioResult.Text = LEnvioResult.Text +
                                                        "<tr><td align=\"center\" colspan=\"4\">La nota de crédito se envío de forma exitosa a su correo electrónico.</td></tr>";
                                    miClienteE.InsertaSACClienteE(cliente, emailCliente, emailCopiaFE, emailCopiaFE2,
                                        "",
                                        llaveDoc1, llaveDoc4, serieCFD, folioNCred.ToString(),
                                        sucursal,
                                        conn);
                                    if (miClienteE.Error != "")
                                    {
                                        mywrite.WriteStr(sesionid + ".Error al registrar envio de correo." +
                                                         miClienteE.Error, rutaArchivoDebitosExel);
                                    }
                                }
                                else
                                {
                                    // A refused send leaves no ClienteE record; the mailer's Error
                                    // text is logged and shown in the result rows.
                                    mywrite.WriteStr(sesionid + ".Error. No se ha enviado la nota de crédito." +
                                                     serieCFD + folioNCred + "." + objCorreoArchivos.Error,
                                        rutaArchivoDebitosExel);
                                    LEnvioResult.Text = LEnvioResult.Text +
                                                        "<tr><td align=\"center\" colspan=\"4\">Error al enviar la nota de crédito:\"" +
                                                        objCorreoArchivos.Error + "\"</td></tr>";
                                }
                            }
                            catch (Exception ex)
                            {
                                LEnvioResult.Text = LEnvioResult.Text +
                                                    "<tr><td align=\"center\" colspan=\"4\">Error al enviar la nota de crédito.\"" +
                                                    serieCFD + folioNCred + "." + ex.Message + "\"</td></tr>";
                            }

                            mywrite.WriteStr(
                                sesionid + ".Fin Envia Nota de Crédito." + serieCFD + folioNCred,
                                rutaArchivoDebitosExel);
                        }
                        else
                        {
                            // With delivery off, the result rows still name the serie and folio,
                            // stating that the note was not sent.
                            LEnvioResult.Text = LEnvioResult.Text +
                                                "<tr><td align=\"center\" colspan=\"4\">Nota de crédito electrónica no enviada:\"" +
                                                serieCFD + folioNCred + "\"</td></tr>";
                        }
                    }
                    else
                    {
                        // New-document path: write a request copy, sign, stamp, read the stamp
                        // back, store it, update the header, build the PDF, then optionally email.
                        // Each stage depends on the one before, so their order must be kept.
                        try
                        {
                            try
                            {
                                mywrite.WriteStr(
                                    sesionid + ".Timbrar folio." + serieCFD + folioNCred,
                                    rutaArchivoDebitosExel);

                                try
                                {
                                    // A copy of the unsigned Comprobante is serialized with
                                    // XmlSerializer to NCredCRequest plus serie and folio in the
                                    // output folder; a failure here is only logged and does not
                                    // stop signing.
                                    var mySerializer = new XmlSerializer(typeof(Comprobante), "http://www.sat.gob.mx/cfd/3");
                                    var myWriter = new StreamWriter(CFDFolderSalida + @"\NCredCRequest" + serieCFD + folioNCred + ".xml");
                                    mySerializer.Serialize(myWriter, cfdiComprobante);
                                    myWriter.Close();
                                }
                                catch (Exception ex)
                                {
                                    mywrite.WriteStr(sesionid + "." + ex.Message, rutaArchivoDebitosExel);
                                }

                                cfdiComprobante.Serialize();

                                // FirmarComprobante seals the Comprobante with the certificate
                                // loaded earlier and the license data chosen by decode; the signed
                                // XML is then saved under the base name.
                                comprobanteFirmado = eFact.FirmarComprobante(dramerelValidationPortal, certificado,
                                    cfdiComprobante);
                                xmlCFD = comprobanteFirmado.Serialize(false);
                                comprobanteFirmado.GuardarArchivo(CFDFolderSalida + nombreArchivoCFDDocto + ".xml",
                                    false);

                                //datos prueba timbrar
                                eFact.TestMode = modoPrueba;

                                // TestMode, set from the serie's ModoPrueba just above, is a
                                // type-level setting, so it stays in effect for later requests in
                                // the same process until set again. TimbrarComprobante returns the
                                // stamped Comprobante, which is saved over the signed file,
                                // leaving only the stamped XML under the base name.
                                Comprobante comprobanteRecibido = eFact.TimbrarComprobante(dramerelValidationPortal,
                                    comprobanteFirmado, null);
                                xmlCFD = comprobanteRecibido.Serialize(false);

                                comprobanteRecibido.GuardarArchivo(CFDFolderSalida + nombreArchivoCFDDocto + ".xml",
                                    false);
                                // The stamped file is parsed back to get the seal, certificate
                                // numbers, stamp date, UUID, SAT seal and original string for
                                // storage. DateTime.Parse reads FechaEmision with the server
                                // culture; its zero-padded parts replace the emission date stored
                                // with the record, while the base file name keeps the earlier
                                // date.
                                xml.LeeXml(CFDFolderSalida + nombreArchivoCFDDocto + ".xml");
                                vrfechadocto = DateTime.Parse(xml.FechaEmision);
                                selloCFD = xml.Sello;
                                nocertificado = xml.noCertificado;
                                fechaTimbrado = xml.FechaTimbrado;
                                uuidCFD = xml.UUID;
                                noCertificadoSAT = xml.noCertificadoSAT;
                                selloSAT = xml.selloSAT;
                                CadenaOriginal = xml.CadenaOriginal;
                                anoEmision = vrfechadocto.Year.ToString();
                                mesEmision = vrfechadocto.Month.ToString();
                                if (mesEmision.Length == 1)
                                {
                                    mesEmision = "0" + mesEmision;
                                }
                                diaEmision = vrfechadocto.Day.ToString();
                                if (diaEmision.Length == 1)
                                {
                                    diaEmision = "0" + diaEmision;
                                }
                            }
                            catch (Exception ex)
                            {
                                Response.Write(avisoError.Replace("%Error%",
                                    "Error al Firmar el Comprobante." + ex.Message));
                                mywrite.WriteStr(sesionid + "." + ex.Message, rutaArchivoDebitosExel);
                                conn.Close();
                                conn.Dispose();
                                Response.End();
                            }

                            LFolioElectronico.Text = serieCFD + folioNCred;
                            LUUID.Text = uuidCFD;
                            mywrite.WriteStr(sesionid + ".Folio Generado:" + serieCFD + folioNCred,
                                rutaArchivoDebitosExel);
                            mywrite.WriteStr(sesionid + ".Timbre Fiscal:" + uuidCFD, rutaArchivoDebitosExel);
                            try
                            {
                                // InsertaCFDI stores the seal, the full stamped XML, the original
                                // string, certificate numbers, date, total, tax total, UUID, stamp
                                // data, receptor RFC, emission date parts and base file name,
                                // keyed by sucursal and the four keys. An Error here stops the run
                                // before the header update.
                                miNCredCFD.InsertaCFDI(sucursal, llaveDoc1, llaveDoc2, llaveDoc3, llaveDoc4,
                                    serieCFD, folioNCred.ToString(),
                                    selloCFD, xmlCFD,
                                    CadenaOriginal, nocertificado, "",
                                    cfdiComprobante.Fecha, cfdiComprobante.Total,
                                    cfdiComprobante.Impuestos.TotalImpuestosTrasladados, uuidCFD,
                                    fechaTimbrado, noCertificadoSAT, selloSAT, rfcreceptor,
                                    anoEmision, mesEmision, diaEmision,
                                    nombreArchivoCFDDocto, conn);
                                if (miNCredCFD.Error != "")
                                {
                                    mywrite.WriteStr(
                                        sesionid +
                                        ".Error al insertar información en SACNCreditoCFD." +
                                        miNCredCFD.Error, rutaArchivoDebitosExel);
                                    Response.Write(avisoError.Replace("%Error%",
                                        "sacncredcfd.InsertaCFDI. " + miNCredCFD.Error));
                                    conn.Close();
                                    conn.Dispose();
                                    return;
                                }

                                // The header update runs only after the CFDI was stored; a
                                // non-empty Error stops the run before the PDF is built.
                                miNCredC.ActualizaNCredC(sucursal, llaveDoc1, llaveDoc2, llaveDoc3, llaveDoc4, conn);

                                if (miNCredC.Error != "")
                                {
                                    mywrite.WriteStr(
                                        sesionid + ".Error al actualizar la Nota de Crédito NCredC." +
                                        miNCredC.Error, rutaArchivoDebitosExel);
                                    LRespuesta.Text =
                                        "Se se ha generado la Nota de Crédito Electrónica de forma correcta";
                                    Response.Write(avisoError.Replace("%Error%",
                                        "sacncredc.ActualizaNCredC. " + miNCredC.Error));
                                    conn.Close();
                                    conn.Dispose();
                                    Response.End();
                                }
                                else
                                {
                                    try
                                    {
                                        // Same positional PDF call as in the reprint branch, now
                                        // using the UUID and seal just read from the stamped file.
                                        miPDF.ConstruirPdf(CFDDirectiorio, CFDFolderSalida, nombreArchivoCFDDocto,
                                            cfdiComprobanteEmisor.Rfc, cfdiComprobanteReceptor.Rfc,
                                            cfdiComprobante.Total, XsltFile, uuidCFD,
                                            tipdoc, TolandeTro, nombreVendedor,
                                            referencia, comentario, telefonoOficina, telefonoFiscal,
                                            emailref, emailFiscal, emailOfiga, viscal,
                                            cliente, serieCFD, textFacTitulo, telefonoCliente,
                                            emailCliente, "", "", miCliente.Celular,
                                            auxvta1, fechaVenta, llaveDoc1, llaveDoc4, sucursal,
                                            vracuse, vranocol, simplemente, vrconstanciarl, domicilioFiscal,
                                            vccalle, vcnoco, vcsimple, vcsiestades, vcconstanciasr,
                                            vccp, Numctapago,
                                            desTipoUsoCFDI, desFormaPago, desMetodoPago, desRegimenFiscal,
                                            dirExpedicion, selloCFD);

                                        // The success text is set only when ConstruirPdf reports
                                        // no error; on error the response is ended after logging.
                                        if (miPDF.Error == "")
                                        {
                                            LRespuesta.Text =
                                                "Se ha generado la Nota de Crédito Electrónica de forma correcta";
                                        }
                                        else
                                        {
                                            LRespuesta.Text =
                                                "Se se ha generado la Nota de Crédito Electrónica de forma correcta";
                                            mywrite.WriteStr(
                                                sesionid + ".Error. printpdf.ConstruirPdf." + miPDF.Error,
                                                rutaArchivoDebitosExel);
                                            Response.Write(avisoError.Replace("%Error%",
                                                "printpdf.ConstruirPdf. " + miPDF.Error));
                                            conn.Close();
                                            conn.Dispose();
                                            Response.End();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        Response.Write(
                                            avisoError.Replace("%Error%",
                                                "Error al crear el pdf del Comprobante." + ex.Message));
                                        mywrite.WriteStr(
                                            sesionid + ".Error al crear el pdf del Comprobante." + ex.Message,
                                            rutaArchivoDebitosExel);
                                        conn.Close();
                                        conn.Dispose();
                                        Response.End();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Any exception in the store, update or PDF stage lands here;
                                // whichever of the two Error values is non-empty is logged before
                                // the exception message is written to the response.
                                if (miNCredCFD.Error != "")
                                {
                                    mywrite.WriteStr(
                                        sesionid +
                                        ".Error al insertar información en SACNCreditoCFD." + miNCredCFD.Error,
                                        rutaArchivoDebitosExel);
                                }

                                if (miNCredC.Error != "")
                                {
                                    mywrite.WriteStr(sesionid + ".Error al actualizarla Nota de Crédito." + miNCredC.Error,
                                        rutaArchivoDebitosExel);
                                }

                                LRespuesta.Text =
                                    "Se se ha generado un error al Actualizar / Isertar Nota de Crédito.";
                                Response.Write(avisoError.Replace("%Error%", ex.Message));
                                conn.Close();
                                conn.Dispose();
                                Response.End();
                            }

                            // Same delivery step as in the reprint branch, run after a new CFDI
                            // has been stored and its PDF built.
                            if (enviarEmail)
                            {
                                mywrite.WriteStr(
                                    sesionid + ".Inicio Envia Nota de Créditp." + serieCFD + folioNCred,
                                    rutaArchivoDebitosExel);
                                try
                                {
                                    var objCorreoArchivos = new EnviaFactura();
                                    var esEnvioCorrectoEmail =
                                        objCorreoArchivos.EnviarFactura(CFDFolderSalida, emailServidor,
                                            puertoemail.ToString(),
                                            emailConsultas, emailPass, emailFE, emailCopiaFE2, emailCopiaFE, textoRegimen,
                                            nombreArchivoCFDDocto,
                                            serieCFD, folioNCred.ToString(), emailCliente, uuidCFD,
                                            bejecutaproceso,
                                            auxvta1, Globales.BaseDeDatos, envio);

                                    if (esEnvioCorrectoEmail)
                                    {
                                        LEnvioResult.Text = LEnvioResult.Text +
                                                            "<tr><td align=\"center\" colspan=\"4\">La nota de crédito se envió de forma exitosa a su correo electrónico.</td></tr>";
                                        miClienteE.InsertaSACClienteE(cliente, emailCliente, emailCopiaFE, emailCopiaFE2,
                                            "",
                                            llaveDoc1, llaveDoc4,
                                            serieCFD, folioNCred.ToString(), sucursal,
                                            conn);
                                        if (miClienteE.Error != "")
                                        {
                                            mywrite.WriteStr(
                                                sesionid + ".Error al registrar envio de correo." + miClienteE.Error,
                                                rutaArchivoDebitosExel);
                                        }
                                    }
                                    else
                                    {
                                        mywrite.WriteStr(sesionid + ".Error. No se ha enviado la nota de crédito." +
                                                         serieCFD + folioNCred + "." +
                                                         objCorreoArchivos.Error,
                                            rutaArchivoDebitosExel);
                                        LEnvioResult.Text = LEnvioResult.Text +
                                                            "<tr><td align=\"center\" colspan=\"4\">Error al enviar la nota de crédito:\"" +
                                                            objCorreoArchivos.Error + "\"</td></tr>";
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LEnvioResult.Text = LEnvioResult.Text +
                                                        "<tr><td align=\"center\" colspan=\"4\">Error al enviar la nota de crédito.\"" +
                                                        serieCFD + folioNCred + "." + ex.Message +
                                                        "\"</td></tr>";
                                }

                                mywrite.WriteStr(
                                    sesionid + ".Fin Envia Nota de Crédito." + serieCFD + folioNCred,
                                    rutaArchivoDebitosExel);
                            }
                            else
                            {
                                LEnvioResult.Text = LEnvioResult.Text +
                                                    "<tr><td align=\"center\" colspan=\"4\">Nota de crédito electrónica no enviada:\"" +
                                                    serieCFD + folioNCred + "\"</td></tr>";
                            }
                        }
                        catch (Exception ex)
                        {
                            Response.Write(avisoError.Replace("%Error%", "Error al crear Folio Electrónico"));
                            Response.Write(avisoError.Replace("%Error%", ex.Message));
                            conn.Close();
                            conn.Dispose();
                            Response.End();
                        }
                    }

                    // The closing FIN marker pairs with the INI line written at the start of the
                    // run.
                    mywrite.WriteStr(sesionid + ".Proceso finalizado. SesionId:" + sesionid + " Folio Documento:" + docto,
                        rutaArchivoDebitosExel);
                    mywrite.WriteStr(sesionid + ".-----------------------------------------------------------FIN",
                        rutaArchivoDebitosExel);
                }
                else
                {
                    // No Folio in the query string: the folio label shows 0 and an error notice is
                    // written.
                    LFolioElectronico.Text = "0";
                    Response.Write(avisoError.Replace("%Error%", "Datos del Documento vacios"));
                }
            }
            catch (Exception)
            {
                // Catches anything not handled inside, including failures before any connection
                // exists, and writes only a generic notice; nothing is logged here.
                Response.Write(avisoError.Replace("%Error%", "Error genera cfdi"));
            }
        }

        /// <summary>
        /// Doubles each single quote so a value can sit inside a quoted SQL literal; null is
        /// returned as null. Example: a'b becomes a''b.
        /// </summary>
        private static string EscapaSql(string valor)
        {
            return valor == null ? valor : valor.Replace("'", "''");
        }

        /// <summary>
        /// Removes every character matched by \d, which in .NET covers Unicode decimal digits as
        /// well as 0-9. Example: "A1B23" becomes "AB". A null argument makes Regex.Replace throw
        /// ArgumentNullException.
        /// </summary>
        public static string RemoveDigits(string Val)
        {
            return System.Text.RegularExpressions.Regex.Replace(Val, @"\d", "");
        }
    }
}
