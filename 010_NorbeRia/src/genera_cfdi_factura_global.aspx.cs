/*
 * Generates an electronic global invoice (CFDI 4.0) for one stored sales invoice, or rebuilds the
 * PDF of one already issued, when called with SId and Folio query values. Page_Load runs as one
 * long sequential pipeline. It validates the session, reads parameters, the invoice header,
 * concepts and taxes, then the office, series, certificate and customer. It then either
 * regenerates the PDF, stops because folios are exhausted, or signs, stamps, stores and mails a
 * new document. State passes between steps in local variables and two shared SQL connections. Most
 * failed required steps write an error, close the connection and end the response, and each step
 * is logged to a file built per request.
 */
namespace NorbeRia
{
    using System;
    using System.Configuration;
    using System.Data.SqlClient;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Text.RegularExpressions;
    using System.Threading;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.HtmlControls;
    using System.Web.UI.WebControls;
    using System.Web.UI.WebControls.WebParts;
    using System.Xml;
    using System.Xml.Serialization;
    using NorbeRia.dbSAC;
    using Dramerel.eFact.ConfigParser;
    using Dramerel.eFact.SDK4.CFDI;

    /// <summary>
    /// ASP.NET page whose work is done entirely in Page_Load. The protected controls are bound to
    /// the page markup and show the version, the electronic folio, the UUID and the result
    /// messages.
    /// </summary>
    public class genera_cfdi_factura_global : Page
    {
        protected Button Button1;
        protected Label Label1;
        protected Label Label3;
        /// <summary>
        /// Shows the notice text read from the series record (sACSerie.Aviso) once the series has
        /// been loaded.
        /// </summary>
        protected Label LAvisoF;
        /// <summary>
        /// Accumulates HTML table rows that describe the mail result. Every assignment in the code
        /// appends to the existing text rather than replacing it.
        /// </summary>
        protected Label LEnvioResult;
        /// <summary>
        /// Holds oficina+serie+number for a newly stamped document, but only serie+number when an
        /// existing document is rebuilt. It is set to "0" when no Folio was supplied.
        /// </summary>
        protected Label LFolioElectronico;
        /// <summary>
        /// Final outcome message for the user, set after the PDF step or when updating the database
        /// records fails.
        /// </summary>
        protected Label LRespuesta;
        protected Label LUUID;
        protected Label LVersion;
        protected HtmlForm form1;

        /// <summary>
        /// Each later step relies on values that earlier steps left in locals, such as serie,
        /// folioCfdi, licencia and cfdFolderSalida, so the steps cannot be reordered freely. Where
        /// a step fails it usually writes the %Error% template to the response, closes the
        /// connection and calls Response.End, which stops the request at that point.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {

            // Every call on clswrite appends one line to the per-request log file at
            // rutaArchivoLog.
            StrWrite clswrite = new StrWrite();
            NorbeRia.Globales Global = new NorbeRia.Globales();
            NorbeRia.dbSAC.Conexion cn = new NorbeRia.dbSAC.Conexion();
            // SId identifies the session validated by LeeSesion and prefixes every log line. Folio
            // is expected as "oficina,serie,factura".
            string sId = Request.QueryString["SId"];
            string folioDocumento = Request.QueryString["Folio"];
            // The error template has two placeholders. %Empresa% is filled once here with the
            // company name, and %Error% is filled separately for each message written to the
            // response.
            string avisoError = Globales.AvisoError.ToString();
            avisoError = avisoError.Replace("%Empresa%", Globales.NombreEmpresa);
            // The null fallback ",," splits into three empty parts, so a missing Folio still
            // produces a log path. For example, "01,A,123" gives oficinaLog "01", serieLog "A" and
            // facturaLog "123".
            string[] partesFolio = (folioDocumento ?? ",,").Split(new char[] { ',' });
            string oficinaLog = partesFolio[0];
            string serieLog = partesFolio[1];
            string facturaLog = partesFolio[2];
            // The %SId% placeholder in RGlobal is replaced by the session id and folio parts
            // joined together, with invalid file-name characters removed. For example, "s1" with
            // "01","A","123" gives "s101A123".
            string rutaArchivoLog = Globales.RGlobal.Replace("%SId%", NombreArchivo(sId + oficinaLog + serieLog + facturaLog));
            string dirDefa = ConfigurationManager.AppSettings["DirectorioDefault"];
            // DirectorioDefault is joined to the path by plain string concatenation, so it must
            // end with a path separator. The same prefix is used again when the temporary XSL is
            // deleted at the end.
            rutaArchivoLog = dirDefa + rutaArchivoLog;
            clswrite.WriteStr(sId + ".-----------------------------------------------------------INI", rutaArchivoLog);
            clswrite.WriteStr(sId + ".Proceso Inicializado genera_cfdi_factura_global.aspx. SesionId:" + sId + " Folio Documento:" + folioDocumento, rutaArchivoLog);
            string version = Globales.Version.ToString();
            this.LVersion.Text = version;
            string rfcReceptor = "";
            string Email = "";
            string tipoDocumento = "";
            string cliente = "";
            string tolandeTro = "";
            string observaciones = "";
            string Celular = "";
            string nombreArchivoCfd = "";
            string clienteCalle = "";
            string anioEmision = "";
            string mesEmision = "";
            string diaEmision = "";
            string telefonoEmisor1 = "";
            string clienteCP = "";
            string emailEmisor1 = "";
            string webEmisor1 = "";
            string servidorCorreo = "";
            string telefonoCliente = "";
            string folioPdf = "";
            string numCtaPago = "";
            string cadenaOriginal = "";
            string vendedor = "";
            string fechaVenta = "";
            string referencia = "";
            string clienteColonia = "";
            string clienteCiudad = "";
            string clienteEstado = "";
            string clientePais = "";
            string fechaTimbrado = "";
            string uuid = "";
            string webEmisor = "";
            string telefonoEmisor = "";
            string emailEmisor = "";
            string mensajeCorreo = "";
            string correoFactElect = "";
            string noCertificado = "";
            string nombreFactElect = "";
            string asuntoFactElect = "";
            string passwordCorreoFactElect = "";
            string correoCopiaFactElect = "";
            string cfdLlavePrivada = "";
            string cfdCertificadoPass = "";
            string Firma = "";
            int puertoCorreo = 0;
            int numeroFactura = 0;
            int diferenciaHoras = 0;
            bool directorioFacElectronicaAgeMes = false;
            bool llaveMaestra = false;
            bool paramTicket = false;
            bool modoPrueba = false;
            // Mailing is enabled only when the EnviarFactura app setting is exactly "1". Any other
            // value, including a missing setting, disables it.
            bool sendFactura = ConfigurationManager.AppSettings["EnviarFactura"] == "1"; 
            string oficina = "";
            string serie = "";
            string factura = "";
            string emisorPais = "";
            string expedidoEn = "";
            string cfdDirectorio = "";
            string cfdCertificado = "";
            string emisorCalle = "";
            string lugarExpedicion = "";
            string cfdFolderSalida = "";
            string nombreXsl = "";
            string emisorColonia = "";
            string noCertificadoSat = "";
            string selloSat = "";
            string xmlCfdi = "";
            string anioCarpeta = "";
            string mesCarpeta = "";
            string conceptosAgrupados = "";
            string emisorCiudad = "";
            int indiceExtra = 0;
            int folioCfdi = 0;
            string Capturo = "";
            // Passed as the last argument to EnviarFactura and never changed in this method, so it
            // is always false here.
            bool brecover = false;
            // Becomes true when the concept reader reports a zero-rate VAT line. It then decides
            // how taxes are read and whether a zero transferred-tax total is still written.
            bool ivacero;

            ivacero = false;
            // Without a Folio query value the whole pipeline is skipped and only the "empty
            // document data" error is written.
            if (folioDocumento != null)
            {
                try
                {
                    // A parse failure in the folio is caught and ends the request. For
                    // "01,A,0123", factura stays "0123" for the database lookups, while
                    // numeroFactura becomes 123, so the CFDI Folio and the file names use "123".
                    string[] valoresDoc = folioDocumento.Split(new char[] { ',' });
                    oficina = valoresDoc[0];
                    serie = valoresDoc[1];
                    factura = valoresDoc[2];
                    numeroFactura = int.Parse(factura);
                }
                catch (Exception ex)
                {
                    clswrite.WriteStr(sId + ".No se tienen los parametros necesarios para el proceso.." + ex.Message, rutaArchivoLog);
                    Response.End();
                }
                // Resolves the connection string into cn.MiConeccionS2. A non-empty cn.Error means
                // no database was resolved and the request ends.
                cn.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                if (cn.Error != "")
                {
                    clswrite.WriteStr(sId + ".No se ha podido establecer el ODBC de la Base.", rutaArchivoLog);
                    Response.Write(avisoError.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                    Response.End();
                }
                else
                {
                    clswrite.WriteStr(sId + "." + cn.BaseValor + " Base:" + Globales.BaseDeDatos, rutaArchivoLog);
                    // Two connections are opened on the same database. connection is used for
                    // single reads and updates, and conexionDetalle is passed as well to readers
                    // that also fetch detail rows, presumably so both can be open at once.
                    SqlConnection connection = new SqlConnection(cn.MiConeccionS2);
                    SqlConnection conexionDetalle = new SqlConnection(cn.MiConeccionS2);
                    // Disposes both connections when the page unloads, covering paths that finish
                    // without closing them explicitly.
                    Unload += delegate { connection.Dispose(); conexionDetalle.Dispose(); };
                    try
                    {
                        connection.ConnectionString = cn.MiConeccionS2;
                        connection.Open();
                        conexionDetalle.ConnectionString = cn.MiConeccionS2;
                        conexionDetalle.Open();
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + ".No se ha podido establecer la conexión con el servidor." + ex.Message, rutaArchivoLog);
                        connection.Close();
                        connection.Dispose();
                        conexionDetalle.Close();
                        conexionDetalle.Dispose();
                        Response.End();
                    }
                    // SDK objects for license data, the signing certificate and the CFDI tree.
                    // Emisor, Receptor and the tax objects are filled separately and attached to
                    // cfdiComprobante just before signing. certificadoSelloDigital is replaced by
                    // the loaded certificate further down.
                    Dramerel.eFact.SDK.Comun.Licencia licencia = new Dramerel.eFact.SDK.Comun.Licencia();
                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoSelloDigital = new Dramerel.eFact.SDK.Comun.CertificadoSelloDigital();
                    Dramerel.eFact.SDK4.eFact eFact = new Dramerel.eFact.SDK4.eFact();
                    Dramerel.eFact.SDK4.CFDI.Comprobante cfdiComprobante = new Dramerel.eFact.SDK4.CFDI.Comprobante();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteAddenda cfdiComprobanteAddenda = new Dramerel.eFact.SDK4.CFDI.ComprobanteAddenda();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteConcepto cfdiConcepto = new Dramerel.eFact.SDK4.CFDI.ComprobanteConcepto();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteEmisor cfdiComprobanteEmisor = new Dramerel.eFact.SDK4.CFDI.ComprobanteEmisor();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteComplemento cfdiComprobanteComplemento = new Dramerel.eFact.SDK4.CFDI.ComprobanteComplemento();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteImpuestos cfdiImpuestos = new Dramerel.eFact.SDK4.CFDI.ComprobanteImpuestos();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteImpuestosTraslado cfdiImpuestosTraslado = new Dramerel.eFact.SDK4.CFDI.ComprobanteImpuestosTraslado();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteReceptor cfdiComprobanteReceptor = new Dramerel.eFact.SDK4.CFDI.ComprobanteReceptor();
                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTransformado = null;
                    Dramerel.eFact.SDK4.CFDI.Comprobante cfdiComprobanteTimbrado = null;
                    NorbeRia.dbSAC.SACSesion sACSession = new NorbeRia.dbSAC.SACSesion();
                    NorbeRia.dbSAC.SACOficina sACOficina = new NorbeRia.dbSAC.SACOficina();
                    NorbeRia.dbSAC.SACOficinaSerie sACSerie = new NorbeRia.dbSAC.SACOficinaSerie();
                    NorbeRia.dbSAC.SACOficinaSerieF sACSerieF = new NorbeRia.dbSAC.SACOficinaSerieF();
                    NorbeRia.dbSAC.SACFactC sACFactC = new NorbeRia.dbSAC.SACFactC();
                    NorbeRia.dbSAC.SACFactD sACFactD = new NorbeRia.dbSAC.SACFactD();
                    NorbeRia.dbSAC.SACFactCFD sACFactCFD = new NorbeRia.dbSAC.SACFactCFD();
                    NorbeRia.dbSAC.SACParam sACParam = new NorbeRia.dbSAC.SACParam();
                    NorbeRia.dbSAC.SACCliente sACCliente = new NorbeRia.dbSAC.SACCliente();
                    NorbeRia.dbSAC.SACClienteE sACClienteE = new NorbeRia.dbSAC.SACClienteE();
                    Xml Xml = new Xml();
                    PrintPdf printPdf = new PrintPdf();
                    EspecialesPdf especialesPdf = new EspecialesPdf();
                    AddendaBuzonFiscalType addendaBuzonFiscalType = new AddendaBuzonFiscalType();
                    // Holds up to 99 extra attribute/value pairs. Only the first five slots are
                    // filled below, with indiceExtra counting them.
                    ExtraType[] extraParams = new ExtraType[0x63];
                    EspaciosBlanco espaciosBlanco = new EspaciosBlanco();
                    try
                    {
                        // The session must exist. The capturing user read next (Capturo) is later
                        // written to the invoice header by ActualizaFactC.
                        if (!sACSession.LeeSesion(sId, connection))
                        {
                            Response.Write(avisoError.Replace("%Error%", "No existe la sesion"));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                        sACSession.LeeCapturo(sId, connection);
                        Capturo = sACSession.Capturo;
                    }
                    catch (Exception ex)
                    {
                        Response.Write(avisoError.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                        Response.Write(avisoError.Replace("%Error%", "sacsesion.LeeSesion. " + ex.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }

                    // A failure to read the database version is only logged and does not stop the
                    // process.
                    try
                    {
                        Global.LeeVersionBD(connection);
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Version: " + version + " DBVersionFecha:" + Globales.VersionBD, rutaArchivoLog);
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error. LeeVersionBD. " + ex.Message, rutaArchivoLog);
                    }
                    // The general parameters are required. An error text from LeeParametros ends
                    // the request.
                    sACParam.LeeParametros(connection);
                    if (sACParam.Error == "")
                    {
                        string sDirectorioBase = sACParam.RutaArchivos + @"\";
                        // These flags steer later steps: year/month output folders, the default
                        // mail server and port (which the office can override), the choice between
                        // a fixed or per-series license, and the ticket rules for the receptor and
                        // the grouped concepts.
                        directorioFacElectronicaAgeMes = sACParam.DirectorioFacElectronicaAgeMes;
                        servidorCorreo = sACParam.MailServer;
                        puertoCorreo = sACParam.MailServerPort;
                        llaveMaestra = sACParam.LlaveMaestra;
                        paramTicket = sACParam.ParamTicket;
                    }
                    else
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al Leer los parámetros." + sACParam.Error, rutaArchivoLog);
                        Response.Write(avisoError.Replace("%Error%", sACParam.Error));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // Loads the invoice header. Both connections are passed so the reader can
                        // use the second one for related rows.
                        sACFactC.LeeFactC(oficina, serie, factura, connection, conexionDetalle);
                        if (sACFactC.Error == "")
                        {
                            // The voucher type defaults to "I" and becomes "E" only when the
                            // header Tipo is exactly "Egreso".
                            cfdiComprobante.TipoDeComprobante = "I";
                            if (sACFactC.Tipo == "Egreso")
                            {
                                clswrite.WriteStr("Factura diaria SACFactC. Egreso", rutaArchivoLog);
                                cfdiComprobante.TipoDeComprobante = "E";
                            }
                            else
                            {
                                clswrite.WriteStr("Factura diaria SAVFactC1. Ingreso", rutaArchivoLog);
                            }
                            Global.LeeFechaEmision(connection);
                            cfdiComprobante.Fecha = sACFactC.Fecha;
                            // Folder parts are zero-padded to two digits, and the same is done by
                            // hand for the file-name date parts. For example, a date of 5 March
                            // gives mesCarpeta "03", mesEmision "03" and diaEmision "05".
                            anioCarpeta = cfdiComprobante.Fecha.Year.ToString();
                            mesCarpeta = cfdiComprobante.Fecha.Month.ToString().PadLeft(2, '0');
                            anioEmision = sACFactC.Fecha.Year.ToString();
                            mesEmision = sACFactC.Fecha.Month.ToString();
                            if (mesEmision.Length == 1)
                            {
                                mesEmision = "0" + mesEmision;
                            }
                            diaEmision = sACFactC.Fecha.Day.ToString();
                            if (diaEmision.Length == 1)
                            {
                                diaEmision = "0" + diaEmision;
                            }
                            if (sACFactC.CondicionesDePago != "")
                            {
                                string paymentTerms = sACFactC.CondicionesDePago;
                            }
                            // Payment method, account, currency, exchange rate and payment form
                            // are copied straight from the header without validation here.
                            cfdiComprobante.MetodoPago = sACFactC.MetododePago;
                            numCtaPago = sACFactC.NumCtaPago;
                            // Withheld taxes are never declared for this document, and Retenciones
                            // is cleared again before signing.
                            cfdiComprobante.Impuestos.TotalImpuestosRetenidosSpecified = false;
                            cfdiComprobante.Moneda = sACFactC.Moneda;
                            cfdiComprobante.TipoCambio = sACFactC.TipoCambio;
                            cfdiComprobante.FormaPago = sACFactC.FormaPago;
                            // The RFC is taken as stored here. It is trimmed with
                            // QuitaEspaciosBlanco only when it is assigned to the receptor, and it
                            // is also the key for LeeCliente and InsertaCFDI.
                            rfcReceptor = sACFactC.RFC;
                            tipoDocumento = "FACTURA";
                            tolandeTro = sACFactC.TolandeTro;
                            vendedor = sACFactC.Vendedor;
                            referencia = sACFactC.Referencia;
                            observaciones = sACFactC.Comentario;
                            cliente = sACFactC.Cliente;
                            // The global-information block is only built for income vouchers.
                            // Months and periodicity are left-padded to two characters, so "1"
                            // becomes "01".
                            if (cfdiComprobante.TipoDeComprobante == "I")
                            {
                                cfdiComprobante.InformacionGlobal = new Dramerel.eFact.SDK4.CFDI.Comprobante.ComprobanteInformacionGlobal();
                                cfdiComprobante.InformacionGlobal.Año = Convert.ToInt16(sACFactC.Anio);
                                cfdiComprobante.InformacionGlobal.Meses = sACFactC.Meses.PadLeft(2, '0');
                                cfdiComprobante.InformacionGlobal.Periodicidad = sACFactC.Periodicidad.PadLeft(2, '0');
                            }
                            try
                            {
                                // Concepts are read using the configured VAT type, and
                                // ExisteIvaCero must be read after this call because LeeConceptos
                                // sets it.
                                cfdiComprobante.Conceptos = sACFactD.LeeConceptos(oficina, serie, factura, Globales.TipoIva, connection, conexionDetalle);
                                ivacero = sACFactD.ExisteIvaCero;

                                // The culture is set to es-MX only while the grouped concepts are
                                // built, so their culture-sensitive formatting follows Mexican
                                // conventions. The thread is then left in en-US for the rest of
                                // the request.
                                Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("es-MX");
                                // Only Tipo "Ingreso" uses the normal grouping query. Every other
                                // type, including "Egreso", uses the returns variant.
                                if (sACFactC.Tipo == "Ingreso")
                                {
                                    conceptosAgrupados = sACFactD.LeeConceptosAgrupado(oficina, serie, factura, sACFactC.Sucursal, paramTicket, connection);
                                }

                                else
                                {

                                    conceptosAgrupados = sACFactD.LeeConceptosAgrupadoDev(oficina, serie, factura, sACFactC.Sucursal, paramTicket, connection);
                                }
                                // The grouped concepts string is kept as text and later injected
                                // into the Conceptos2 node of the temporary XML used for the PDF.
                                Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US");

                                // The subtotal and discount come from totals that the concept
                                // reader accumulated. The discount attribute is emitted only when
                                // it is greater than zero.
                                cfdiComprobante.SubTotal = sACFactD.TotalSubtotal;
                                cfdiComprobante.Descuento = sACFactD.TotalDescuento;
                                cfdiComprobante.DescuentoSpecified = sACFactD.TotalDescuento > 0M;

                            }
                            catch (Exception ex)
                            {
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer los conceptos de la Factura - SACFactD." + ex.Message, rutaArchivoLog);
                                Response.Write(avisoError.Replace("%Error%", "Error al leer los conceptos de la Factura. " + ex.Message));
                                Response.End();
                            }
                            try
                            {
                                // Transferred taxes are read with the zero-rate flag, and their
                                // accumulated total is declared only when it is positive.
                                cfdiComprobante.Impuestos.Traslados = sACFactD.LeeImpuestos(oficina, serie, factura, ivacero, connection);
                                cfdiComprobante.Impuestos.TotalImpuestosTrasladados = sACFactD.TotalImpuestoTrasladado;
                                cfdiComprobante.Impuestos.TotalImpuestosTrasladadosSpecified = sACFactD.TotalImpuestoTrasladado > 0M;
                                // The total is rebuilt from the parts as SubTotal - Descuento +
                                // transferred taxes. For example, 100 - 10 + 14.40 = 104.40.
                                cfdiComprobante.Total = cfdiComprobante.SubTotal - sACFactD.TotalDescuento + cfdiComprobante.Impuestos.TotalImpuestosTrasladados;
                            }
                            catch (Exception ex)
                            {
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer los impuestos de la Factura - SACVtaD." + ex.Message, rutaArchivoLog);
                                Response.Write(avisoError.Replace("%Error%", "Error al leer los impuestos de la Factura. " + ex.Message));
                                Response.End();
                            }
                            // Reader errors are reported through text fields rather than
                            // exceptions. A grouped-concepts error (ErrorCG) is only logged, while
                            // a concept or tax error ends the request.
                            if ((sACFactD.ErrorC != "") || (sACFactD.ErrorI != "") || (sACFactD.ErrorCG != ""))
                            {
                                if (sACFactD.ErrorC != "")
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer los conceptos. " + sACFactD.ErrorC, rutaArchivoLog);
                                }
                                if (sACFactD.ErrorI != "")
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer los impuestos. " + sACFactD.ErrorI, rutaArchivoLog);
                                }
                                if (sACFactD.ErrorCG != "")
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer los conceptos agrupados. " + sACFactD.ErrorCG, rutaArchivoLog);
                                }
                                if ((sACFactD.ErrorC != "") || (sACFactD.ErrorI != ""))
                                {
                                    Response.Write(avisoError.Replace("%Error%", "Error al leer la Factura. " + sACFactD.ErrorC + sACFactD.ErrorI));
                                    Response.End();
                                }
                            }
                        }
                        else
                        {
                            // A header read error is written only to the log before the request
                            // ends, so the response gets no error text in this case.
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer la Factura." + sACFactC.Error, rutaArchivoLog);
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer los datos generales de la Factura - SACFactC." + ex.Message, rutaArchivoLog);
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    // With zero-rate lines and a zero tax total, the total is still marked as
                    // specified, so the XML carries an explicit 0 instead of omitting it.
                    if (ivacero && (cfdiComprobante.Impuestos.TotalImpuestosTrasladados == 0M))
                    {
                        cfdiComprobante.Impuestos.TotalImpuestosTrasladados = 0M;
                        cfdiComprobante.Impuestos.TotalImpuestosTrasladadosSpecified = true;
                    }
                    // Five extra attributes are recorded in a fixed order: TipoDocumento,
                    // TolandeTro, Vendedor, Referencia and Comentario.
                    extraParams[indiceExtra] = new ExtraType();
                    extraParams[indiceExtra].atributo = "TipoDocumento";
                    extraParams[indiceExtra].valor = tipoDocumento;
                    indiceExtra++;
                    extraParams[indiceExtra] = new ExtraType();
                    extraParams[indiceExtra].atributo = "TolandeTro";
                    extraParams[indiceExtra].valor = tolandeTro;
                    indiceExtra++;
                    extraParams[indiceExtra] = new ExtraType();
                    extraParams[indiceExtra].atributo = "Vendedor";
                    extraParams[indiceExtra].valor = vendedor;
                    indiceExtra++;
                    extraParams[indiceExtra] = new ExtraType();
                    extraParams[indiceExtra].atributo = "Referencia";
                    extraParams[indiceExtra].valor = referencia;
                    indiceExtra++;
                    extraParams[indiceExtra] = new ExtraType();
                    extraParams[indiceExtra].atributo = "Comentario";
                    extraParams[indiceExtra].valor = observaciones;
                    indiceExtra++;
                    try
                    {
                        // Reads the office's mail account, subject, copy address, message text and
                        // place of issue used for the PDF and the email.
                        sACOficina.LeeOficina(oficina, connection);
                        if (sACOficina.Error == "")
                        {
                            correoFactElect = sACOficina.CorreoFactElect;
                            passwordCorreoFactElect = sACOficina.PasswordCorreoFactElect;
                            nombreFactElect = sACOficina.NombreFactElect;
                            asuntoFactElect = sACOficina.AsuntoFactElect;
                            correoCopiaFactElect = sACOficina.CorreoCopiaFactElect;
                            mensajeCorreo = sACOficina.TextoFactElect;
                            lugarExpedicion = sACOficina.LugarExpedicion;
                            // The office overrides the parameter-level mail server only when its
                            // value is non-empty, and the port only when it is non-zero.
                            if (sACOficina.MailServer != "")
                            {
                                servidorCorreo = sACOficina.MailServer;
                            }
                            if (sACOficina.MailServerPort != 0)
                            {
                                puertoCorreo = sACOficina.MailServerPort;
                            }
                        }
                        else
                        {
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer los datos de la Oficina." + sACOficina.Error, rutaArchivoLog);
                            Response.Write(avisoError.Replace("%Error%", "Error al asignar siguiente folio." + sACOficina.Error));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer los datos de la Oficina." + ex.Message, rutaArchivoLog);
                        Response.Write(avisoError.Replace("%Error%", "sacoficina.LeeOficina. Error al asignar siguiente folio."));
                        Response.Write(avisoError.Replace("%Error%", "sacoficina.LeeOficina. " + ex.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    try
                    {
                        // Gets the next CFDI folio of the series. It is used to load the series
                        // and is compared with the license's FolioFinal to detect exhausted
                        // folios.
                        folioCfdi = sACSerie.SiguienteFolioCFDI(oficina, serie, connection);
                        if ((sACSerie.Error != ""))
                        {
                            clswrite.WriteStr(sId + ".Error al leer siguiente folio cfdi.", rutaArchivoLog);
                            Response.Write(avisoError.Replace("%Error%", "Error al leer siguiente folio cfdi." + sACSerie.Error));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                            clswrite.WriteStr("5", rutaArchivoLog);
                        }
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + ".Error al leer siguiente folio cfdi." + ex.Message, rutaArchivoLog);
                        Response.Write(avisoError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. Error al asignar siguiente folio."));
                        Response.Write(avisoError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. " + ex.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    try
                    {
                        // Loads the issuer identity and addresses, certificate paths, output
                        // folder, XSL, license data, test mode and hour offset for this series and
                        // folio.
                        sACSerie.LeeSeries(oficina, serie, folioCfdi, connection, conexionDetalle);
                        if (sACSerie.Error == "")
                        {
                            cfdiComprobanteEmisor.Rfc = sACSerie.RFC;
                            // Every text field from the series goes through QuitaEspaciosBlanco
                            // before use, including the issuer name written into the CFDI.
                            cfdiComprobanteEmisor.Nombre = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Emisor);
                            emisorCalle = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Calle);
                            if (sACSerie.NumExterior != "")
                            {
                                // Address parts are joined with the HTML non-breaking-space entity
                                // for the PDF. For example, Calle "Reforma", NumExterior "10" and
                                // NumInterior "B" give "Reforma&#160;# 10, B".
                                emisorCalle = emisorCalle + "&#160;# " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.NumExterior);
                            }
                            if (sACSerie.NumInterior != "")
                            {
                                emisorCalle = emisorCalle + ", " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.NumInterior);
                            }
                            if (sACSerie.Colonia != "")
                            {
                                emisorColonia = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Colonia);
                            }
                            // The postal code is always appended, even when Colonia is empty. For
                            // example, empty Colonia and CP "06600" give "&#160;C.P. 06600".
                            emisorColonia = emisorColonia + "&#160;C.P. " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.CP);
                            // The city line is Municipio, then Ciudad only when present, then
                            // Estado, separated by commas. For example: "Municipio,Ciudad,Estado"
                            // or "Municipio,Estado".
                            emisorCiudad = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Municipio);
                            if (sACSerie.Ciudad != "")
                            {
                                emisorCiudad = emisorCiudad + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Ciudad);
                            }
                            emisorCiudad = emisorCiudad + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Estado);
                            emisorPais = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Pais);
                            telefonoEmisor = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Telefono);
                            emailEmisor = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Email);
                            webEmisor = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Web);
                            // expedidoEn is built as multi-line text for the PDF. The verbatim
                            // strings insert line breaks before the colonia, the municipality,
                            // Email and Tel.
                            expedidoEn = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Calle1);
                            if (sACSerie.NumExterior1 != "")
                            {
                                expedidoEn = expedidoEn + " " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.NumExterior1);
                            }
                            if (sACSerie.NumInterior1 != "")
                            {
                                expedidoEn = expedidoEn + " " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.NumInterior1);
                            }
                            if (sACSerie.Colonia1 != "")
                            {
                                expedidoEn = expedidoEn + @"
" + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Colonia1);
                            }
                            expedidoEn = expedidoEn + " " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.CP1);
                            expedidoEn = expedidoEn + @"
" + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Municipio1);
                            expedidoEn = expedidoEn + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Ciudad1);
                            expedidoEn = expedidoEn + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Estado1);
                            expedidoEn = expedidoEn + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Pais1);
                            telefonoEmisor1 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Telefono1);
                            emailEmisor1 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Email1);
                            webEmisor1 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Web1);
                            expedidoEn = expedidoEn + @"
Email:" + emailEmisor1;
                            expedidoEn = expedidoEn + @"
Tel:" + telefonoEmisor1;
                            // The CFDI place of issue comes from the series field
                            // LugarExpedicionG. The office's lugarExpedicion read earlier is used
                            // only for the PDF.
                            cfdiComprobante.LugarExpedicion = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.LugarExpedicionG);
                            cfdiComprobanteEmisor.RegimenFiscal = sACSerie.RegimenFiscal;
                            // The certificate and key file names are later joined directly to
                            // CFDDirectorio, so that value must end with a path separator.
                            cfdDirectorio = sACSerie.CFDDirectorio;
                            cfdCertificado = sACSerie.CFDCertificado;
                            cfdLlavePrivada = sACSerie.CFDLlavePrivada;
                            cfdCertificadoPass = sACSerie.CFDCertificadoPass;
                            // With year/month folders on, output goes to CFDFolderSalida + year +
                            // "\" + two-digit month + "\", and the folder is created if it is
                            // missing.
                            if (directorioFacElectronicaAgeMes)
                            {
                                cfdFolderSalida = sACSerie.CFDFolderSalida + anioCarpeta + @"\" + mesCarpeta + @"\";
                                Directory.CreateDirectory(cfdFolderSalida);
                            }
                            else
                            {
                                cfdFolderSalida = sACSerie.CFDFolderSalida;
                            }
                            // Global invoices use a separate stylesheet. Every ".xsl" in the
                            // series name is replaced by "Global.xsl", so "Factura.xsl" becomes
                            // "FacturaGlobal.xsl".
                            nombreXsl = sACSerie.NombreXsl.Replace(".xsl", "Global.xsl");
                            // With llaveMaestra set, the license uses a fixed RFC and SDK key
                            // written in code. Otherwise both come from the series. The folio
                            // range and PAC credentials come from the series in both cases.
                            if (llaveMaestra)
                            {
                                licencia.RFC = "AAA010101AAA";
                                licencia.Serie = serie;
                                licencia.FolioInicial = sACSerie.FolioInicial;
                                licencia.FolioFinal = sACSerie.FolioFinal;
                                licencia.ClaveLicenciaSDK = "LICENSE-KEY-PLACEHOLDER";
                                licencia.PACUsuario = sACSerie.PACUsuario;
                                licencia.PACContraseña = sACSerie.PACContraseña;
                            }
                            else
                            {
                                licencia.RFC = sACSerie.RFC;
                                licencia.Serie = serie;
                                licencia.FolioInicial = sACSerie.FolioInicial;
                                licencia.FolioFinal = sACSerie.FolioFinal;
                                licencia.ClaveLicenciaSDK = sACSerie.CFDLicencia;
                                licencia.PACUsuario = sACSerie.PACUsuario;
                                licencia.PACContraseña = sACSerie.PACContraseña;
                            }

                            // Test mode is applied to the SDK just before stamping.
                            modoPrueba = sACSerie.ModoPrueba;
                            this.LAvisoF.Text = sACSerie.Aviso;
                            diferenciaHoras = sACSerie.DiferenciaHoras;
                            // A non-zero hour offset shifts only the CFDI Fecha. For example, -1
                            // moves 10:00 to 09:00. The file-name date parts were taken earlier
                            // from the unshifted header date.
                            if (Math.Abs(diferenciaHoras) > 0)
                            {
                                clswrite.WriteStr("DiferenciaHoras:" + diferenciaHoras.ToString(), rutaArchivoLog);
                                cfdiComprobante.Fecha = cfdiComprobante.Fecha.AddHours((double)diferenciaHoras);
                                clswrite.WriteStr("cfdiComprobante.Fecha:" + cfdiComprobante.Fecha.ToString(), rutaArchivoLog);
                            }
                            clswrite.WriteStr("Modo Pruebas:" + modoPrueba.ToString(), rutaArchivoLog);
                        }
                        else
                        {
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer la Serie." + sACSerie.Error, rutaArchivoLog);
                            Response.Write(avisoError.Replace("%Error%", sACSerie.Error));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer la Serie." + ex.Message, rutaArchivoLog);
                        Response.Write(avisoError.Replace("%Error%", "sacoficinaserie.LeeSeries. Error al leer la Serie"));
                        Response.Write(avisoError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + sACSerie.Error));
                        Response.Write(avisoError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + ex.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    try
                    {
                        // The certificate is loaded only when the directory is set and exists.
                        // Otherwise the problem is logged and the connection is closed without
                        // ending the request.
                        bool existeDirectorioCfd = Directory.Exists(cfdDirectorio);
                        if (!existeDirectorioCfd)
                        {
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Errror no existen la Ruta:" + cfdDirectorio, rutaArchivoLog);
                        }
                        if ((cfdDirectorio != "") && existeDirectorioCfd)
                        {
                            try
                            {
                                // The certificate and private key paths are formed by
                                // concatenating the directory with each file name, and the stored
                                // password opens the key.
                                certificadoSelloDigital = Dramerel.eFact.SDK.Comun.CertificadoSelloDigital.CargarDesdeArchivo((cfdDirectorio + cfdCertificado), (cfdDirectorio + cfdLlavePrivada), cfdCertificadoPass);
                            }
                            catch (Exception ex)
                            {
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Fact. Certificado:", rutaArchivoLog);
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + "." + cfdDirectorio + cfdCertificado, rutaArchivoLog);
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + "." + cfdDirectorio + cfdLlavePrivada, rutaArchivoLog);
                                // Asterisks are logged in place of the certificate password.
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".********", rutaArchivoLog);
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al Leer el Certificado." + ex.Message, rutaArchivoLog);
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                        }
                        else
                        {
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".No existen los datos del Certificado para generar El Sello Digital", rutaArchivoLog);
                            connection.Close();
                            connection.Dispose();
                        }
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer la Licencia." + ex.Message, rutaArchivoLog);
                        Response.Write(avisoError.Replace("%Error%", "Error al leer el Certificado."));
                        Response.Write(avisoError.Replace("%Error%", ex.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    try
                    {
                        // Both branches read the same customer. In ticket mode the receptor's
                        // fiscal address is the series place of issue and the contact phone comes
                        // from the series. Otherwise the customer's own postal code and phone are
                        // used.
                        if (paramTicket)
                        {
                            sACCliente.LeeCliente(cliente, rfcReceptor, connection);
                            if (sACCliente.Error == "")
                            {
                                cfdiComprobanteReceptor.Nombre = sACCliente.Nombre;
                                cfdiComprobanteReceptor.Rfc = espaciosBlanco.QuitaEspaciosBlanco(rfcReceptor);
                                cfdiComprobanteReceptor.UsoCFDI = sACCliente.UsoCFDI;
                                cfdiComprobanteReceptor.DomicilioFiscalReceptor = cfdiComprobante.LugarExpedicion;
                                cfdiComprobanteReceptor.RegimenFiscalReceptor = sACCliente.RegimenFiscal;
                                // For egress vouchers in ticket mode, a receptor named exactly
                                // "PUBLICO EN GENERAL" is renamed "VENTAS DE CONTADO".
                                if (cfdiComprobante.TipoDeComprobante == "E" && cfdiComprobanteReceptor.Nombre == "PUBLICO EN GENERAL")
                                {
                                    cfdiComprobanteReceptor.Nombre = "VENTAS DE CONTADO";
                                }

                                Email = sACCliente.Email;
                                Celular = sACCliente.Celular;
                                clienteCalle = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Calle);
                                if (sACCliente.NumExterior != "")
                                {
                                    clienteCalle = clienteCalle + "&#160;#" + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.NumExterior);
                                }
                                if (sACCliente.NumInterior != "")
                                {
                                    clienteCalle = clienteCalle + ", " + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.NumInterior);
                                }
                                if (sACCliente.Colonia != "")
                                {
                                    clienteColonia = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Colonia);
                                }
                                if (sACCliente.Ciudad != "")
                                {
                                    clienteCiudad = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Ciudad);
                                }
                                if (sACCliente.Delegacion != "")
                                {
                                    clienteCiudad = clienteCiudad + "," + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Delegacion);
                                }
                                clienteEstado = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Estado);
                                clientePais = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Pais);
                                clienteCP = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.CP);
                                telefonoCliente = sACSerie.Telefono;
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Cliente:" + cliente + ". Email:" + Email + ". Total: " + sACFactC.Total.ToString() + ". Fecha:" + sACFactC.Fecha.ToString(), rutaArchivoLog);
                            }
                            else
                            {
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer Cliente." + sACCliente.Error, rutaArchivoLog);
                                Response.Write(avisoError.Replace("%Error%", sACCliente.Error));
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                        }
                        else
                        {
                            sACCliente.LeeCliente(cliente, rfcReceptor, connection);
                            if (sACCliente.Error == "")
                            {
                                cfdiComprobanteReceptor.Nombre = sACCliente.Nombre;
                                cfdiComprobanteReceptor.Rfc = espaciosBlanco.QuitaEspaciosBlanco(rfcReceptor);
                                cfdiComprobanteReceptor.UsoCFDI = sACCliente.UsoCFDI;
                                // Outside ticket mode, the receptor's fiscal address is the
                                // customer's postal code as stored, without trimming.
                                cfdiComprobanteReceptor.DomicilioFiscalReceptor = sACCliente.CP;
                                cfdiComprobanteReceptor.RegimenFiscalReceptor = sACCliente.RegimenFiscal;
                                clienteCalle = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Calle);
                                if (sACCliente.NumExterior != "")
                                {
                                    clienteCalle = clienteCalle + "&#160;#" + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.NumExterior);
                                }
                                if (sACCliente.NumInterior != "")
                                {
                                    clienteCalle = clienteCalle + ", " + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.NumInterior);
                                }
                                if (sACCliente.Colonia != "")
                                {
                                    clienteColonia = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Colonia);
                                }
                                if (sACCliente.Ciudad != "")
                                {
                                    clienteCiudad = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Ciudad);
                                }
                                if (sACCliente.Delegacion != "")
                                {
                                    clienteCiudad = clienteCiudad + "," + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Delegacion);
                                }
                                clienteEstado = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Estado);
                                clientePais = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Pais);
                                clienteCP = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.CP);
                                telefonoCliente = sACCliente.Telefono;
                                Celular = sACCliente.Celular;
                                Email = sACCliente.Email;
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Cliente:" + cliente + ". Email:" + Email + ". Total: " + sACFactC.Total.ToString() + ". Fecha:" + sACFactC.Fecha.ToString(), rutaArchivoLog);
                            }
                            else
                            {
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer Cliente." + sACCliente.Error, rutaArchivoLog);
                                Response.Write(avisoError.Replace("%Error%", sACCliente.Error));
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer al Cliente." + ex.Message, rutaArchivoLog);
                        Response.Write(avisoError.Replace("%Error%", "saccliente.LeeCliente. Error al obtener los datos del Cliente"));
                        Response.Write(avisoError.Replace("%Error%", "saccliente.LeeCliente. " + ex.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    tipoDocumento = "FACTURA";
                    // Fixed CFDI header values. Folio is the numeric invoice number without
                    // leading zeros, and the series is the one from the query string.
                    cfdiComprobante.Version = "4.0";
                    cfdiComprobante.Serie = serie;
                    cfdiComprobante.Folio = numeroFactura.ToString();
                    cfdiComprobante.Exportacion = "01";
                    cfdiComprobanteAddenda.Any = new System.Collections.Generic.List<XmlElement>();
                    cfdiComprobante.Emisor = cfdiComprobanteEmisor;
                    cfdiComprobante.Receptor = cfdiComprobanteReceptor;
                    // Retentions and addenda are cleared so neither is serialized in the signed
                    // document.
                    cfdiComprobante.Impuestos.Retenciones = null;
                    cfdiComprobante.Addenda = null;
                    try
                    {
                        // Checks whether an electronic record already exists for this invoice. If
                        // it does, the year/month folder is recomputed from the stored invoice
                        // date so the earlier files are found.
                        sACFactCFD.LeeFactCFD(oficina, serie, factura, connection);
                        if (sACFactCFD.Error != "")
                        {
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer Folio existe." + sACFactCFD.Error, rutaArchivoLog);
                            Response.Write(avisoError.Replace("%Error%", sACFactCFD.Error));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                        else if (sACFactCFD.ExisteFolio)
                        {
                            if (directorioFacElectronicaAgeMes)
                            {
                                anioCarpeta = sACFactCFD.FechaFactura.Year.ToString();
                                mesCarpeta = sACFactCFD.FechaFactura.Month.ToString().PadLeft(2, '0');
                                cfdFolderSalida = sACSerie.CFDFolderSalida + anioCarpeta + @"\" + mesCarpeta + @"\";
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al leer la Factura." + ex.Message, rutaArchivoLog);
                        Response.Write(avisoError.Replace("%Error%", "sacfactcfd.LeeFactCFD. Error al obtener Folio Electónico Existente"));
                        Response.Write(avisoError.Replace("%Error%", "sacfactcfd.LeeFactCFD. " + ex.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    // File base name: issuer RFC + "_FAC_" + oficina + serie + number + "_" +
                    // yyyyMMdd. For example, RFC "R", "01","A",123 gives "R_FAC_01A123_yyyyMMdd".
                    nombreArchivoCfd = cfdiComprobanteEmisor.Rfc + "_FAC_" + oficina + serie + numeroFactura.ToString() + "_" + anioEmision + mesEmision + diaEmision;
                    clswrite.WriteStr(sId + ".NombreArchivo:" + cfdFolderSalida + nombreArchivoCfd + "_t.xml", rutaArchivoLog);
                    // Checked before stamping. If stamping fails for a reason other than a
                    // repeated document, an existing "_t.xml" file is used as the source of stamp
                    // data.
                    bool existeXmlTimbrado = File.Exists(cfdFolderSalida + nombreArchivoCfd + "_t.xml");
                    // Three outcomes follow: an existing record only rebuilds the PDF, a folio
                    // beyond the license range stops, and anything else signs and stamps a new
                    // document.
                    if (sACFactCFD.ExisteFolio)
                    {
                        try
                        {
                            clswrite.WriteStr(sId + ".Folio existente." + serie + numeroFactura.ToString(), rutaArchivoLog);
                            // For an existing record, the file name comes from the stored
                            // NombreCFD with ".pdf" removed. It replaces the name built above.
                            nombreArchivoCfd = sACFactCFD.NombreCFD.Replace(".pdf", "");
                            this.LFolioElectronico.Text = serie + numeroFactura.ToString();
                            xmlCfdi = File.ReadAllText(cfdFolderSalida + nombreArchivoCfd + ".xml");
                            nombreArchivoCfd = sACFactCFD.NombreCFD.Replace(".pdf", "");
                            // The stored XML is copied to "Temp.xml" so the grouped concepts can
                            // replace the Conceptos2 node without altering the stamped original.
                            StreamWriter escritorXmlTemp = new StreamWriter(cfdFolderSalida + nombreArchivoCfd + "Temp.xml");
                            escritorXmlTemp.WriteLine(xmlCfdi);
                            escritorXmlTemp.Close();
                            Xml.ReemplazaNodos("Conceptos2", cfdFolderSalida + nombreArchivoCfd + "Temp.xml", conceptosAgrupados);
                            // The UUID and seal are read from the original XML, while the PDF is
                            // rendered from the Temp copy.
                            Xml.LeeXml(cfdFolderSalida + nombreArchivoCfd + ".xml");
                            uuid = Xml.UUID;
                            this.LUUID.Text = uuid;
                            Firma = Xml.Sello;
                            clswrite.WriteStr(sId + ".ConstruirPdf", rutaArchivoLog);
                            // Many PDF fields are passed as empty strings, and folioPdf and
                            // fechaVenta were never assigned, so they stay empty.
                            printPdf.ConstruirPdf(cfdDirectorio, cfdFolderSalida, (nombreArchivoCfd + "Temp"), cfdiComprobanteEmisor.Rfc, cfdiComprobanteReceptor.Rfc, cfdiComprobante.Total, nombreXsl, uuid, tipoDocumento, tolandeTro, vendedor, referencia, observaciones, telefonoEmisor, telefonoEmisor1, emailEmisor, emailEmisor1, webEmisor, webEmisor1, cliente, serie, folioPdf, telefonoCliente, Email, "", "", Celular, (oficina + serie + numeroFactura.ToString()), fechaVenta, "", "", "", emisorCalle, emisorColonia, emisorCiudad, emisorPais, expedidoEn, clienteCalle, clienteColonia, clienteCiudad, clienteEstado, clientePais, clienteCP, numCtaPago, "", "", "", "", lugarExpedicion, Firma);
                            clswrite.WriteStr(sId + ".Fin ConstruirPdf", rutaArchivoLog);
                            // ConstruirPdf reports failure through printPdf.Error rather than an
                            // exception. A non-empty value ends the request.
                            if (printPdf.Error != "")
                            {
                                Response.Write(avisoError.Replace("%Error%", printPdf.Error));
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                            else
                            {
                                clswrite.WriteStr(sId + ".Archivo Generado:" + serie + numeroFactura.ToString(), rutaArchivoLog);
                                clswrite.WriteStr(sId + ".--------------------------", rutaArchivoLog);
                                this.LRespuesta.Text = "Se se ha generado el Archivo de la Factura Electrónica de forma correcta";
                            }
                        }
                        catch (Exception ex)
                        {
                            clswrite.WriteStr("Error al crear pdf de Folio existente." + ex.Message, rutaArchivoLog);
                            Response.Write(avisoError.Replace("%Error%", "Error al crear pdf de Folio existente"));
                            Response.Write(avisoError.Replace("%Error%", ex.Message));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                        // When rebuilding an existing document, mailing is on but only start and
                        // end lines are logged, and no mail is sent in this branch.
                        if (sendFactura)
                        {
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Inicio Envia Factura." + serie + numeroFactura.ToString(), rutaArchivoLog);
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Fin Envia Factura." + serie + numeroFactura.ToString(), rutaArchivoLog);
                        }
                        else
                        {
                            this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Factura electrónica no enviada:\"" + oficina + serie + numeroFactura.ToString() + "\"</td></tr>";
                        }
                    }
                    else if (folioCfdi > licencia.FolioFinal)
                    {
                        clswrite.WriteStr(sId + ".Error. Los Folios de la Serie '" + serie + "' se han terminado.", rutaArchivoLog);
                        clswrite.WriteStr(sId + "FolioCFDI:" + folioCfdi.ToString(), rutaArchivoLog);
                        clswrite.WriteStr(sId + "cfdiLicencia.FolioFinal:" + licencia.FolioFinal.ToString(), rutaArchivoLog);
                        Response.Write(avisoError.Replace("%Error%", "Error. Los Folios de la Serie '" + serie + "' se han terminado."));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    else
                    {
                        try
                        {
                            try
                            {
                                try
                                {
                                    // A copy of the unsigned voucher is written as
                                    // "FactCRequest<name>.xml" for reference. Any failure here is
                                    // logged and does not stop signing.
                                    XmlSerializer serializador = new XmlSerializer(typeof(Dramerel.eFact.SDK4.CFDI.Comprobante), "http://www.sat.gob.mx/cfd/3");
                                    TextWriter escritorRequest = new StreamWriter((cfdFolderSalida + @"\FactCRequest" + nombreArchivoCfd + ".xml"));
                                    serializador.Serialize(escritorRequest, cfdiComprobante);
                                    escritorRequest.Close();
                                }
                                catch (Exception ex)
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + "." + ex.Message, rutaArchivoLog);
                                }
                                // Sets a very large timeout for calls to the PAC before signing
                                // and stamping.
                                Dramerel.eFact.SDK4.eFact.PACTimeout = 0x5f5e0ff;
                                cfdiComprobante.Serialize();
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Firmado", rutaArchivoLog);
                                // Signs the voucher with the license and certificate and saves the
                                // signed XML. The saved file is overwritten with the stamped
                                // version once stamping succeeds.
                                comprobanteTransformado = Dramerel.eFact.SDK4.eFact.FirmarComprobante(licencia, certificadoSelloDigital, cfdiComprobante);
                                xmlCfdi = comprobanteTransformado.Serialize(false);
                                comprobanteTransformado.GuardarArchivo((cfdFolderSalida + nombreArchivoCfd + ".xml"), false);
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Timbrar.", rutaArchivoLog);
                                Dramerel.eFact.SDK4.eFact.TestMode = modoPrueba;
                                // Stamping uses the signed voucher. Its result is saved both as
                                // the final ".xml" and as "Temp.xml" for the PDF.
                                cfdiComprobanteTimbrado = Dramerel.eFact.SDK4.eFact.TimbrarComprobante(licencia, comprobanteTransformado, null);
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Fin Timbrar folio.", rutaArchivoLog);
                                xmlCfdi = cfdiComprobanteTimbrado.Serialize(false);
                                cfdiComprobanteTimbrado.GuardarArchivo((cfdFolderSalida + nombreArchivoCfd + ".xml"), false);
                                cfdiComprobanteTimbrado.GuardarArchivo((cfdFolderSalida + nombreArchivoCfd + "Temp.xml"), false);
                                // Only the Temp copy receives the grouped concepts. Stamp data is
                                // read from the untouched final XML.
                                Xml.ReemplazaNodos("Conceptos2", cfdFolderSalida + nombreArchivoCfd + "Temp.xml", conceptosAgrupados);
                                Xml.LeeXml(cfdFolderSalida + nombreArchivoCfd + ".xml");
                                // Emission date parts are taken again from the stamped XML and
                                // zero-padded. The file name was built earlier, so these values
                                // feed only InsertaCFDI.
                                DateTime fechaEmision = DateTime.Parse(Xml.FechaEmision);
                                Firma = Xml.Sello;
                                noCertificado = Xml.noCertificado;
                                fechaTimbrado = Xml.FechaTimbrado;
                                uuid = Xml.UUID;
                                noCertificadoSat = Xml.noCertificadoSAT;
                                selloSat = Xml.selloSAT;
                                Firma = Xml.Sello;
                                cadenaOriginal = Xml.CadenaOriginal;
                                anioEmision = fechaEmision.Year.ToString();
                                mesEmision = fechaEmision.Month.ToString();
                                if (mesEmision.Length == 1)
                                {
                                    mesEmision = "0" + mesEmision;
                                }                            
                                diaEmision = fechaEmision.Day.ToString();
                                if (diaEmision.Length == 1)
                                {
                                    diaEmision = "0" + diaEmision;
                                }
                            }
                            catch (Exception ex)
                            {
                                clswrite.WriteStr("Error al Llamar al Servicio. Mensaje de Error:" + ex.Message, rutaArchivoLog);
                                // A message containing "Codigo=003" is handled as a document
                                // already stamped. Both connections are reopened and the stamp is
                                // recovered with CFDIRecoveryComprobante, then the same save, node
                                // replacement and read steps run as after normal stamping.
                                if (ex.Message.Contains("Codigo=003"))
                                {
                                    connection.Close();
                                    conexionDetalle.Close();
                                    connection.Open();
                                    conexionDetalle.Open();
                                    clswrite.WriteStr("Documento repetido ya timbrado.", rutaArchivoLog);
                                    cfdiComprobanteTimbrado = Dramerel.eFact.SDK4.eFact.CFDIRecoveryComprobante(licencia, comprobanteTransformado, null);
                                    cfdiComprobanteTimbrado.GuardarArchivo((cfdFolderSalida + nombreArchivoCfd + ".xml"), false);
                                    xmlCfdi = cfdiComprobanteTimbrado.Serialize(false);
                                    cfdiComprobanteTimbrado.GuardarArchivo((cfdFolderSalida + nombreArchivoCfd + ".xml"), false);
                                    cfdiComprobanteTimbrado.GuardarArchivo((cfdFolderSalida + nombreArchivoCfd + "Temp.xml"), false);
                                    Xml.ReemplazaNodos("Conceptos2", cfdFolderSalida + nombreArchivoCfd + "Temp.xml", conceptosAgrupados);
                                    Xml.LeeXml(cfdFolderSalida + nombreArchivoCfd + ".xml");
                                    DateTime fechaEmisionRecuperada = DateTime.Parse(Xml.FechaEmision);
                                    Firma = Xml.Sello;
                                    noCertificado = Xml.noCertificado;
                                    fechaTimbrado = Xml.FechaTimbrado;
                                    uuid = Xml.UUID;
                                    noCertificadoSat = Xml.noCertificadoSAT;
                                    selloSat = Xml.selloSAT;
                                    cadenaOriginal = Xml.CadenaOriginal;
                                    anioEmision = fechaEmisionRecuperada.Year.ToString();
                                    mesEmision = fechaEmisionRecuperada.Month.ToString();
                                    if (mesEmision.Length == 1)
                                    {
                                        mesEmision = "0" + mesEmision;
                                    }
                                    diaEmision = fechaEmisionRecuperada.Day.ToString();
                                    if (diaEmision.Length == 1)
                                    {
                                        diaEmision = "0" + diaEmision;
                                    }
                                }
                                else if (existeXmlTimbrado)
                                {
                                    Xml.LeeXml((cfdFolderSalida + nombreArchivoCfd + "_t.xml"));
                                    DateTime fechaEmisionTimbrada = DateTime.Parse(Xml.FechaEmision);
                                    Firma = Xml.Sello;
                                    noCertificado = Xml.noCertificado;
                                    fechaTimbrado = Xml.FechaTimbrado;
                                    uuid = Xml.UUID;
                                    noCertificadoSat = Xml.noCertificadoSAT;
                                    selloSat = Xml.selloSAT;
                                    cadenaOriginal = Xml.CadenaOriginal;
                                    anioEmision = fechaEmisionTimbrada.Year.ToString();
                                    mesEmision = fechaEmisionTimbrada.Month.ToString();
                                    if (mesEmision.Length == 1)
                                    {
                                        mesEmision = "0" + mesEmision;
                                    }
                                    diaEmision = fechaEmisionTimbrada.Day.ToString();
                                    if (diaEmision.Length == 1)
                                    {
                                        diaEmision = "0" + diaEmision;
                                    }
                                }
                                else
                                {
                                    Response.Write(avisoError.Replace("%Error%", ("Error al Firmar el Comprobante." + ex.Message)));
                                    clswrite.WriteStr((sId + "." + oficina + serie + numeroFactura.ToString() + "." + ex.Message), rutaArchivoLog);
                                    connection.Close();
                                    connection.Dispose();
                                    Response.End();
                                }
                            }
                            this.LFolioElectronico.Text = oficina + serie + numeroFactura.ToString();
                            this.LUUID.Text = uuid;
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Folio Generado.", rutaArchivoLog);
                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Timbre Fiscal:" + uuid, rutaArchivoLog);
                            try
                            {
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".InsertaCFDI.", rutaArchivoLog);
                                // The electronic record is inserted first, and its errors are only
                                // logged. Then the invoice header is updated with the UUID, date,
                                // file name, issuer RFC and capturing user, and the series CFDI
                                // folio counter is advanced.
                                sACFactCFD.InsertaCFDI(oficina, serie, factura, Firma, "", cadenaOriginal, noCertificado, "", cfdiComprobante.Fecha, cfdiComprobante.Total, cfdiComprobante.Impuestos.TotalImpuestosTrasladados, uuid, fechaTimbrado, noCertificadoSat, selloSat, rfcReceptor, anioEmision, mesEmision, diaEmision, (nombreArchivoCfd), connection);
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Fin InsertaCFDI", rutaArchivoLog);
                                if (sACFactCFD.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al insertar información en SACFactCFD." + sACFactCFD.Error, rutaArchivoLog);
                                }
                                sACFactC.ActualizaFactC(oficina, serie, factura, uuid, cfdiComprobante.Fecha.ToString(), nombreArchivoCfd, cfdiComprobante.Emisor.Rfc, Capturo, connection);
                                sACSerie.ActualizaFolioCFD(oficina, serie, connection);
                                // A header update error ends the request before the PDF is built,
                                // even though the document is already stamped and recorded.
                                if (sACFactC.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al actualizar la FactC." + sACFactC.Error, rutaArchivoLog);
                                    this.LRespuesta.Text = "Se se ha generado la Factura Electrónica de forma correcta";
                                    Response.Write(avisoError.Replace("%Error%", "sacfactc.ActualizaFactC. " + sACFactC.Error));
                                    connection.Close();
                                    connection.Dispose();
                                    Response.End();
                                }
                                else
                                {
                                    try
                                    {
                                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".ConstruirPdf.", rutaArchivoLog);
                                        // The PDF is rendered from the Temp XML with the grouped
                                        // concepts, using the same argument layout as the rebuild
                                        // branch.
                                        printPdf.ConstruirPdf(cfdDirectorio, cfdFolderSalida, (nombreArchivoCfd + "Temp"), cfdiComprobanteEmisor.Rfc, cfdiComprobanteReceptor.Rfc, cfdiComprobante.Total, nombreXsl, uuid, tipoDocumento, tolandeTro, vendedor, referencia, observaciones, telefonoEmisor, telefonoEmisor1, emailEmisor, emailEmisor1, webEmisor, webEmisor1, cliente, serie, folioPdf, telefonoCliente, Email, "", "", Celular, (oficina + serie + numeroFactura.ToString()), fechaVenta, "", "", "", emisorCalle, emisorColonia, emisorCiudad, emisorPais, expedidoEn, clienteCalle, clienteColonia, clienteCiudad, clienteEstado, clientePais, clienteCP, numCtaPago, "", "", "", "", lugarExpedicion, Firma);
                                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Fin ConstruirPdf.", rutaArchivoLog);
                                        if (printPdf.Error == "")
                                        {
                                            this.LRespuesta.Text = "Se ha generado la Factura Electrónica de forma correcta";

                                        }
                                        else
                                        {
                                            this.LRespuesta.Text = "Se se ha generado la Factura Electrónica de forma correcta";
                                            clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error. printpdf.ConstruirPdf." + printPdf.Error, rutaArchivoLog);
                                            Response.Write(avisoError.Replace("%Error%", "printpdf.ConstruirPdf. " + printPdf.Error));
                                            connection.Close();
                                            connection.Dispose();
                                            Response.End();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        Response.Write(avisoError.Replace("%Error%", "Error al crear el pdf del Comprobante." + ex.Message));
                                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al crear el pdf del Comprobante." + ex.Message, rutaArchivoLog);
                                        connection.Close();
                                        connection.Dispose();
                                        Response.End();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Any exception while inserting or updating the records reports
                                // whichever of the two objects set an error text, then ends the
                                // request.
                                if (sACFactCFD.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al insertar información en SAVFactCFD." + sACFactCFD.Error, rutaArchivoLog);
                                }
                                if (sACFactC.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al actualizarla Factura." + sACFactC.Error, rutaArchivoLog);
                                }
                                this.LRespuesta.Text = "Se se ha generado un error al Actualizar / Isertar Factura.";
                                Response.Write(avisoError.Replace("%Error%", ex.Message));
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                            try
                            {
                                // Stores the last invoice, its date and file name on the customer.
                                // Failures are only logged.
                                sACCliente.ActualizaCliente(cliente, (serie + numeroFactura.ToString()), cfdiComprobante.Fecha, nombreArchivoCfd, connection);
                                if (sACCliente.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al actualizar al cliente." + sACCliente.Error, rutaArchivoLog);
                                }
                            }
                            catch (Exception ex)
                            {
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al actualizar al cliente." + ex.Message, rutaArchivoLog);
                            }
                            if (sendFactura)
                            {
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Inicio Envia Factura.", rutaArchivoLog);
                                try
                                {
                                    EnviaFactura envioFactura = new EnviaFactura();
                                    // Mails the files from the output folder to the customer's
                                    // address, with the office account, copy address, subject and
                                    // text. A false result leaves the reason in
                                    // envioFactura.Error.
                                    if (envioFactura.EnviarFactura(cfdFolderSalida, servidorCorreo, puertoCorreo.ToString(), correoFactElect, passwordCorreoFactElect, nombreFactElect, asuntoFactElect, correoCopiaFactElect, mensajeCorreo, nombreArchivoCfd, serie, numeroFactura.ToString(), Email, uuid, false, "", NorbeRia.Globales.BaseDeDatos, brecover))
                                    {
                                        this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">La factura se envío de forma exitosa a su correo electrónico.</td></tr>";
                                        // A successful send is recorded in the customer mail log.
                                        // A failure to record it is only logged.
                                        sACClienteE.InsertaSACClienteE(cliente, Email, correoCopiaFactElect, asuntoFactElect, "", "", "", serie, numeroFactura.ToString(), "", connection);
                                        if (sACClienteE.Error != "")
                                        {
                                            clswrite.WriteStr(sId + ".Error al registrar envio de correo." + sACClienteE.Error, rutaArchivoLog);
                                        }
                                    }
                                    else
                                    {
                                        clswrite.WriteStr(sId + ".Error. No se ha enviado la factura." + serie + numeroFactura.ToString() + "." + envioFactura.Error, rutaArchivoLog);
                                        this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura:\"" + envioFactura.Error + "\"</td></tr>";
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A mail exception is shown to the user in the result table
                                    // and does not end the request.
                                    this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura.\"" + oficina + serie + numeroFactura.ToString() + "." + ex.Message + "\"</td></tr>";
                                }
                                clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Fin Envia Factura.", rutaArchivoLog);
                            }
                            else
                            {
                                this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Factura electrónica no enviada:\"" + oficina + serie + numeroFactura.ToString() + "\"</td></tr>";
                            }
                        }
                        catch (Exception ex)
                        {
                            Response.Write(avisoError.Replace("%Error%", "Error al crear Folio Electrónico"));
                            Response.Write(avisoError.Replace("%Error%", ex.Message));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                    }
                    try
                    {
                        // Removes the temporary XSL copy from the default directory. A failure is
                        // only logged.
                        File.Delete((dirDefa + serie + folioPdf + "Temp" + nombreXsl));
                    }
                    catch (Exception ex)
                    {
                        clswrite.WriteStr(sId + "." + oficina + serie + numeroFactura.ToString() + ".Error al borrar archivo temporarl xsl." + ex.Message, rutaArchivoLog);
                    }
                    clswrite.WriteStr(sId + ".Proceso finalizado. SesionId:" + sId + " Folio Documento:" + folioDocumento, rutaArchivoLog);
                    clswrite.WriteStr(sId + ".-----------------------------------------------------------FIN", rutaArchivoLog);
                }
            }
            else
            {
                // No Folio means nothing is processed: the folio label is set to "0" and an error
                // is written.
                this.LFolioElectronico.Text = "0";
                Response.Write(avisoError.Replace("%Error%", "Datos del Documento vacios"));
            }
        }

        /// <summary>
        /// Removes every decimal digit from the value, so "A1B2" gives "AB".
        /// </summary>
        public static string RemoveDigits(string Val)
        {
            return Regex.Replace(Val, @"\d", "");
        }

        /// <summary>
        /// Removes each character the platform forbids in file names. Used to make the log file
        /// name from the session and folio, so on Windows "s1:01A?5" gives "s101A5".
        /// </summary>
        private static string NombreArchivo(string valor)
        {
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                valor = valor.Replace(c.ToString(), "");
            }
            return valor;
        }

    }
}
