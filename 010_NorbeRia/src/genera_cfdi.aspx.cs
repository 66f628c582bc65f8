/*
 * Turns one sale, named in the query string, into a stamped CFDI 4.0 electronic invoice, or
 * rebuilds the PDF of an invoice that was already stamped for it. Page_Load reads the session,
 * global parameters, the sale header and lines, the office, the series, the certificate, the
 * licence and the customer in turn, and copies their values into many local variables and into a
 * Comprobante object. Both SqlConnections are opened once and shared by every data class. If the
 * sale already has an electronic folio, the stored XML is reused. Otherwise the voucher is signed,
 * stamped, saved to disk and recorded back in the database, and a PDF and an optional email
 * follow. Each failing step writes an error into a shared HTML template, closes the main
 * connection and calls Response.End, so later steps assume every earlier step succeeded.
 */
using Dramerel.eFact.SDK.Comun;
using Dramerel.eFact.SDK4;
using System;
using System.Configuration;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using Dramerel.eFact.SDK4.CFDI;
using NorbeRia.dbSAC;
using System.Xml;
using QRCoder;
using System.Web.UI.HtmlControls;
using System.Xml.Serialization;
using Dramerel.eFact.ConfigParser;




namespace NorbeRia
{
    /// <summary>
    /// Web Forms page whose only work happens in Page_Load; the protected fields are bound to
    /// controls in the markup and are filled with the outcome of the run.
    /// </summary>
    public class _Default : System.Web.UI.Page
    {
        /// <summary>
        /// Server form that holds the labels below.
        /// </summary>
        protected HtmlForm form1;
        /// <summary>
        /// Final status message shown to the user after the PDF is built, or after a step fails
        /// once the voucher already exists.
        /// </summary>
        protected System.Web.UI.WebControls.Label LRespuesta;
        protected System.Web.UI.WebControls.Label Label3;
        /// <summary>
        /// Displays series plus invoice number, for example series "A" and folio 125 give "A125";
        /// it is set to "0" when the query string carries no document.
        /// </summary>
        protected System.Web.UI.WebControls.Label LFolioElectronico;
        protected System.Web.UI.WebControls.Label Label1;
        /// <summary>
        /// Shows the UUID of the fiscal stamp, read back from the saved XML in both the
        /// existing-folio path and the new-folio path.
        /// </summary>
        protected System.Web.UI.WebControls.Label LUUID;
        /// <summary>
        /// Notice text taken from the series record while it is being read.
        /// </summary>
        protected System.Web.UI.WebControls.Label LAvisoF;
        /// <summary>
        /// Gathers HTML table rows, one per email attempt, so the markup can show whether the
        /// invoice was sent, failed or was not sent.
        /// </summary>
        protected System.Web.UI.WebControls.Label LEnvioResult;
        protected System.Web.UI.WebControls.Button Button1;
        /// <summary>
        /// Application version string, which is also written to the log at start-up.
        /// </summary>
        protected System.Web.UI.WebControls.Label LVersion;

        /// <summary>
        /// Runs the whole invoicing flow for one request. It expects "SId" (session id) and
        /// "Folio", a comma-separated list: office, a dash-separated five-part sale key, an
        /// integer, the customer RFC and the series number. A broad outer try/catch turns any
        /// unexpected exception into the error template.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            // Template for every error reply; "%Empresa%" is filled in once below, and "%Error%"
            // is replaced by each failure message just before it is written to the response.
            string MensajeError = Globales.AvisoError.ToString();
            try
            {
                StrWrite LogError = new StrWrite();
                Globales VeBases = new Globales();
                Conexion Conec = new Conexion();

                string SesionId = Request.QueryString["SId"];
                string OfCveFiscal = Request.QueryString["Folio"];
                MensajeError = MensajeError.Replace("%Empresa%", Globales.NombreEmpresa);
                // Log folder is the configured "DirectorioDefault" with Globales.R appended, so
                // every LogError.WriteStr call in this method writes into that combined path.
                string Directorio = Globales.R;
                Directorio = ConfigurationManager.AppSettings["DirectorioDefault"] + Directorio;
                // Every log line is prefixed with the session id, so lines from requests running
                // at the same time can be told apart; the INI and FIN markers bracket one run.
                LogError.WriteStr(SesionId + ".-----------------------------------------------------------INI", Directorio);
                LogError.WriteStr(SesionId + ".Proceso Inicializado genera_cfdi.aspx. SesionId:" + SesionId + " Folio Documento:" + OfCveFiscal, Directorio);
                string varVersion = Globales.Version.ToString();
                LogError.WriteStr(SesionId + ".Version: " + varVersion + ", CFDI: 4.0", Directorio);
                LVersion.Text = varVersion;
                string Of = "";
                string Serie = "";
                string Cliente = "";
                string varAnio = "";
                string varMes = "";
                string varDia = "";
                string TFActura = "";
                string varTotL = "";
                string varElabora = "";
                string varRefVenta = "";
                string varTipoCFD = "";
                string varClienteP = "";
                string varFecha = "";
                string varFacturaTel1 = "";
                string varFacturaTel2 = "";
                string varFacturaCorreo1 = "";
                string varFacturaCorreo2 = "";
                string varFacturaWeb1 = "";
                string varFacturaWeb2 = "";
                string varClienteTel1 = "";
                string varClienteTel2 = "";
                string varClienteCorreo = "";
                string varNumero = "";
                string varMailServer = "";
                string varCorreoFactElect = "";
                string varNombreFactElect = "";
                string varAsuntoFactElect = "";
                string varCorreoCopiaFactElect = "";
                string varPasswordCorreoFactElect = "";
                string varMensajeFactElect = "";
                string varLugarExpe = "";
                string varPathXmlNew = "";
                string varNumeroCFDI = "";
                string ClaveVta1 = "";
                string ClaveVta2 = "";
                string ClaveVta3 = "";
                string ClaveVta4 = "";
                string ClaveVta5 = "";
                string varTipoVenta = "";
                string varRutaBase = "";
                string varPathCer = "";
                string varPathKey = "";
                string varContraseniaCer = "";
                string varPathOut = "";
                string varNombreXsl = "";
                string varTimbreFiscalUUID = "";
                string varSelloDigitalAgJu = "";
                string varNoCertificado = "";
                string varFechaTimbrado = "";
                string varNoCertificadoSdj = "";
                string varCadOriSdjTotal = "";
                string varCadOriSdj = "";
                string varAnioP = "";
                string varMesP = "";
                string varFacturaCalle = "";
                string varFacturaColonia = "";
                string varFacturaCiudad = "";
                string varFacturaCiudad2 = "";
                string varFacturaCalle1 = "";
                string varNumCtaPago = "";
                string varClienteCalle = "";
                string varClienteColonia = "";
                string varClienteCalle2 = "";
                string varClienteCiudad = "";
                string varClientePais = "";
                string varClienteCP = "";
                string CFDIUsoFactura = "";
                string CFDIFormaPago = "";
                string CFDIMetodoPago = "";
                string CFDIRegimenFiscal = "";
                int varDiferenciaHoras = 0;
                decimal varTotSubtotal = 0;
                decimal varTotDescuento = 0;
                decimal varTotImpuestoTrasladado = 0;
                int varFolioActual = 0;
                int varExtraNum = 0;
                int varPortSmtp = 0;
                int varFolioActualCFDI = 0;
                bool parFolioNumRpt = false;
                // Email delivery happens only when the "EnviarFactura" app setting is exactly "1";
                // any other value, or a missing one, turns sending off in both the existing and
                // the new folio paths.
                bool EnvioFactura = (ConfigurationManager.AppSettings["EnviarFactura"] == "1");
                bool parTicket = false;
                bool parLlaveMaestra = false;
                bool modoPrueba = false;
                DateTime fecha;
                string varCadenaCFDI = "";
                bool ExisteIvaCero = false;
                bool EnvioError = false;
                string ErrorConcepto = "";
                string ErrorImpuesto = "";
                bool varMailEnableSsl = false;
                // Without the "Folio" parameter nothing is processed and the else branch at the
                // end replies "Datos del Documento vacios".
                if (OfCveFiscal != null)
                {
                    SqlConnection dbSQL;
                    SqlConnection dbSQLDet;
                    try
                    {
                        // Example: "OF1,K1-K2-K3-K4-K5,7,ABC_AMP_D,A" gives office "OF1", sale
                        // keys K1..K5, customer "ABC&D" and series number "A". Fewer than five
                        // comma fields or five dash parts raises IndexOutOfRangeException, which
                        // the catch below turns into the missing-parameters error.
                        System.String[] FolioCFDfinal = OfCveFiscal.Split(',');
                        Of = FolioCFDfinal[0];
                        Serie = FolioCFDfinal[1];
                        // The converted value is thrown away; the call only makes a non-numeric
                        // third field raise a FormatException into the catch below.
                        Convert.ToInt32(FolioCFDfinal[2]);
                        // Undoes the escapes the caller uses for characters that cannot travel
                        // safely in the URL: "_AMP_" becomes "&" and "_N_" becomes "Ñ". The order
                        // matters only if both appear.
                        Cliente = FolioCFDfinal[3].Replace("_AMP_", "&");
                        Cliente = Cliente.Replace("_N_", "Ñ");
                        varNumero = FolioCFDfinal[4];
                        string[] array = Serie.Split('-');
                        ClaveVta1 = array[0].ToString();
                        ClaveVta2 = array[1].ToString();
                        ClaveVta3 = array[2].ToString();
                        ClaveVta4 = array[3].ToString();
                        ClaveVta5 = array[4].ToString();
                    }
                    catch (Exception Err)
                    {
                        LogError.WriteStr(SesionId + ".No se tienen los parametros necesarios para el proceso.." + Err.Message, Directorio);
                        LogError.WriteStr(SesionId + "Parámetros: " + OfCveFiscal, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "No se tienen los parametros necesarios para el proceso.." + Err.Message));
                        Response.End();
                    }
                    #region ConexionDB
                    // LeeBaseDeDatos fills Conec.MiConeccionS2 and Conec.Error from the global
                    // connection settings; both SqlConnections below are built from that string
                    // before the error is checked.
                    Conec.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                    dbSQL = new SqlConnection(Conec.MiConeccionS2);
                    dbSQLDet = new SqlConnection(Conec.MiConeccionS2);
                    // A non-empty Conec.Error means no usable connection string was produced, so
                    // the request ends before any query runs.
                    if (Conec.Error != "")
                    {
                        LogError.WriteStr(SesionId + ".No se ha podido establecer el ODBC de la Base.", Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                        Response.End();
                    }
                    else
                    {
                        LogError.WriteStr(SesionId + "." + Conec.BaseValor + " Base:" + Globales.BaseDeDatos, Directorio);
                        // Fresh connection objects are made in the success branch, and the Unload
                        // handler disposes these two when the page unloads, even when a later step
                        // has already closed dbSQL.
                        dbSQL = new SqlConnection(Conec.MiConeccionS2);
                        dbSQLDet = new SqlConnection(Conec.MiConeccionS2);
                        Unload += delegate { dbSQL.Dispose(); dbSQLDet.Dispose(); };
                        try
                        {
                            // dbSQL serves simple reads and writes. dbSQLDet is a second open
                            // connection that the sale and line readers receive together with
                            // dbSQL, so they can run a nested query while a reader on the first
                            // one is still open.
                            dbSQL.ConnectionString = Conec.MiConeccionS2;
                            dbSQL.Open();
                            dbSQLDet.ConnectionString = Conec.MiConeccionS2;
                            dbSQLDet.Open();
                        }
                        catch (Exception errConx)
                        {
                            LogError.WriteStr(SesionId + ".No se ha podido establecer la conexión con el servidor." + errConx.Message, Directorio);
                            Response.Write(MensajeError.Replace("%Error%", "No se ha podido establecer la conexión con el servidor." + errConx.Message));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            dbSQLDet.Close();
                            dbSQLDet.Dispose();
                            Response.End();
                        }
                    }
                    #endregion
                    #region Instanciar Clases
                    // Every SDK and data-access object is created up front because later regions
                    // share them. For example, sacoficinaserie is filled by SiguienteFolio,
                    // SiguienteFolioCFDI and LeeSeries in turn, and its Error property is checked
                    // after each call.
                    Licencia licencia = new Licencia();
                    CertificadoSelloDigital certificado = new CertificadoSelloDigital();
                    eFact factura = new eFact();
                    Comprobante comprobante = new Comprobante();
                    ComprobanteAddenda comprobanteAddenda = new ComprobanteAddenda();
                    ComprobanteConcepto comprobanteConcepto = new ComprobanteConcepto();
                    ComprobanteEmisor comprobanteEmisor = new ComprobanteEmisor();
                    ComprobanteComplemento comprobanteComplemento = new ComprobanteComplemento();
                    ComprobanteImpuestos comprobanteImpuestos = new ComprobanteImpuestos();
                    ComprobanteImpuestosTraslado comprobanteTraslado = new ComprobanteImpuestosTraslado();
                    ComprobanteReceptor comprobanteReceptor = new ComprobanteReceptor();
                    Comprobante CFDI = null;
                    SACSesion sacsesion = new SACSesion();
                    SACOficina sacoficina = new SACOficina();
                    SACOficinaSerie sacoficinaserie = new SACOficinaSerie();
                    SACOficinaSerieF sacoficinaserief = new SACOficinaSerieF();
                    SACVtaC sacvtac = new SACVtaC();
                    SACVtaD sacvtad = new SACVtaD();
                    SACVtaCFD sacvtacfd = new SACVtaCFD();
                    SACParam sacparam = new SACParam();
                    SACCliente saccliente = new SACCliente();
                    SACClienteE sacclientee = new SACClienteE();
                    SACLogOpH sacloph = new SACLogOpH();
                    Xml xml = new Xml();
                    PrintPdf printpdf = new PrintPdf();
                    EspecialesPdf pdfEspeciales = new EspecialesPdf();
                    AddendaBuzonFiscalType addenda = new AddendaBuzonFiscalType();
                    // Fixed 99-slot array of extra attribute/value pairs; varExtraNum is the next
                    // free index.
                    ExtraType[] arrExtra = new ExtraType[99];
                    EspaciosBlanco clQEB = new EspaciosBlanco();
                    #endregion

                    #region Lee Sesion
                    try
                    {
                        // LeeSesion returns false when the session id from the query string has no
                        // matching session, and the request stops before any sale data is read.
                        if (!sacsesion.LeeSesion(SesionId, dbSQL))
                        {
                            Response.Write(MensajeError.Replace("%Error%", "No existe la sesion"));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ErrorSesion)
                    {
                        Response.Write(MensajeError.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                        Response.Write(MensajeError.Replace("%Error%", "sacsesion.LeeSesion. " + ErrorSesion.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    try
                    {
                        // Reading the database version only feeds the log; a failure is logged and
                        // processing goes on.
                        VeBases.LeeVersionBD(dbSQL);
                        LogError.WriteStr(SesionId + ".Version: " + varVersion + " DBVersionFecha:" + Globales.VersionBD, Directorio);
                    }
                    catch (Exception ErrVer)
                    {
                        LogError.WriteStr(SesionId + ".Error. LeeVersionBD. " + ErrVer.Message, Directorio);
                    }
                    #endregion
                    #region Parametros
                    // Global parameters decide later branches. parFolioNumRpt adds year/month
                    // output subfolders, parTicket switches folio, series and file naming to
                    // ticket mode, and parLlaveMaestra picks the licence source. The mail server
                    // settings are used for sending.
                    sacparam.LeeParametros(dbSQL);
                    if (sacparam.Error == "")
                    {
                        parFolioNumRpt = sacparam.DirectorioFacElectronicaAgeMes;
                        varMailServer = sacparam.MailServer;
                        varPortSmtp = sacparam.MailServerPort;
                        parTicket = sacparam.ParamTicket;
                        parLlaveMaestra = sacparam.LlaveMaestra;                        
                    }
                    else
                    {
                        LogError.WriteStr(SesionId + ".Error al Leer los parámetros." + sacparam.Error, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", sacparam.Error));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    #endregion                                   
                    #region Leer Datos de la Venta                    
                    try
                    {
                        LogError.WriteStr(SesionId + ".Lee VtaC." + sacoficina.Error, Directorio);
                        // Loads the sale header selected by the five key parts; on success its
                        // Error is empty and its properties feed the voucher header below.
                        sacvtac.LeeVtaC(ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, dbSQL, dbSQLDet);
                        LogError.WriteStr(SesionId + ".Ticket:" + sacvtac.AuxVta1, Directorio);
                        if (sacvtac.Error == "")
                        {
                            /*----------------------INICIO Datos de la factura----------------------*/
                            CFDI = comprobante;
                            // CFDI points to the same object as comprobante, so every assignment
                            // below builds the voucher that is later serialized, signed and
                            // stamped. The type code is fixed to "I".
                            CFDI.TipoDeComprobante = "I";
                            VeBases.LeeFechaEmision(dbSQL);
                            CFDI.Fecha = sacvtac.FechaFactura.Subtract(new TimeSpan(0, 0, 0));
                            // Zero-padded year, month and day of the sale's invoice date. For
                            // example, month 3 and day 7 give "03" and "07". They form the
                            // yyyyMMdd suffix of the file name, and the new-folio path overwrites
                            // them with the stamped emission date before the database insert.
                            varAnioP = CFDI.Fecha.Year.ToString();
                            varMesP = CFDI.Fecha.Month.ToString().PadLeft(2, '0');
                            varAnio = CFDI.Fecha.Year.ToString();
                            varMes = CFDI.Fecha.Month.ToString();
                            if (varMes.Length == 1)
                            {
                                varMes = "0" + varMes;
                            }
                            varDia = CFDI.Fecha.Day.ToString();
                            if (varDia.Length == 1)
                            {
                                varDia = "0" + varDia;
                            }
                            CFDI.CondicionesDePago = sacvtac.CondicionesDePago;
                            CFDI.MetodoPago = sacvtac.MetododePago;
                            // The payment account number is kept only when present; otherwise it
                            // stays empty for the PDF.
                            if (sacvtac.NumCtaPago != "")
                            {
                                varNumCtaPago = sacvtac.NumCtaPago;
                            }
                            CFDI.SubTotal = sacvtac.SubTotal;
                            CFDI.Total = sacvtac.Total;
                            // The tax total is copied only when the sale says it is specified, but
                            // the Specified flag is always copied, so a false flag leaves the
                            // total out of the serialized XML.
                            if (sacvtac.TotalImpuestosTrasladadosSpecified)
                            {
                                CFDI.Impuestos.TotalImpuestosTrasladados = sacvtac.TotalImpuestosTrasladados;
                            }
                            CFDI.Impuestos.TotalImpuestosTrasladadosSpecified = sacvtac.TotalImpuestosTrasladadosSpecified;
                            CFDI.Impuestos.TotalImpuestosRetenidosSpecified = false;
                            CFDI.Descuento = sacvtac.Descuento;
                            CFDI.DescuentoSpecified = sacvtac.DescuentoSpecified;
                            CFDI.Moneda = sacvtac.Moneda;
                            CFDI.TipoCambio = sacvtac.TipoCambio;
                            // Exchange rate is emitted only above 1. A rate of 1 (or less) is left
                            // out of the XML, while 17.5 would be written.
                            CFDI.TipoCambioSpecified = (CFDI.TipoCambio > 1);
                            // NumFac is the invoice number already stored on the sale; 0 means
                            // none was assigned yet and triggers folio allocation further down.
                            varFolioActual = sacvtac.NumFac;
                            CFDI.FormaPago = sacvtac.FormaPago;
                            TFActura = "FACTURA";
                            varTotL = sacvtac.TolandeTro;
                            varElabora = sacvtac.Vendedor;
                            varRefVenta = sacvtac.Referencia;
                            varTipoCFD = sacvtac.Comentario;
                            varTipoVenta = sacvtac.AuxVta1;
                            varClienteP = sacvtac.Cliente;
                            varFecha = sacvtac.FechaVtaC;
                            /*----------------------FIN Datos de la factura----------------------*/
                            /*----------------------INICIO Datos de detalle----------------------*/
                            try
                            {
                                // LeeConceptos builds the line items and leaves on sacvtad the
                                // per-rate bases and subtotals (VAT 16, 8 and 0, exempt, IEPS
                                // 01..05), the zero-VAT flag, and running totals used for the
                                // header check below.
                                CFDI.Conceptos = sacvtad.LeeConceptos(ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, Globales.TipoIva, dbSQL, dbSQLDet);
                                ExisteIvaCero = sacvtad.ExisteIvaCero;
                                ErrorConcepto = sacvtad.ErrorC;
                            }
                            catch (Exception Err)
                            {
                                LogError.WriteStr(SesionId + ".Error al leer los conceptos de la Factura - SACVtaD." + Err.Message, Directorio);
                                dbSQL.Close();
                                dbSQL.Dispose();
                                Response.End();
                            }
                            /*----------------------FIN Datos de detalle----------------------*/
                            /*----------------------INICIO Datos de impuestos----------------------*/
                            try
                            {
                                LogError.WriteStr(SesionId + ".TotalImpuestosTrasladadosSpecified 1", Directorio);
                                // Tax transfers are built when the header marks taxes as
                                // specified, when a zero-rate VAT line exists, or when there is an
                                // exempt base. Otherwise Traslados stays as the object left it and
                                // ErrorImpuesto stays empty.
                                if (CFDI.Impuestos.TotalImpuestosTrasladadosSpecified | ExisteIvaCero || sacvtad.BaseIvaExento > 0)
                                {
                                    // LeeImpuestos gets back the rates and bases gathered while
                                    // the lines were read, so it must run after LeeConceptos on
                                    // the same sacvtad instance.
                                    CFDI.Impuestos.Traslados = sacvtad.LeeImpuestos(ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5,
                                          sacvtad.PorcIEPS01, sacvtad.PorcIEPS02, sacvtad.PorcIEPS03, sacvtad.PorcIEPS04, sacvtad.PorcIEPS05,
                                          sacvtad.SubTotalIva16, sacvtad.SubTotalIEPS01, sacvtad.SubTotalIEPS02, sacvtad.SubTotalIEPS03, sacvtad.SubTotalIEPS04, sacvtad.SubTotalIEPS05,
                                          ExisteIvaCero, sacvtad.SubTotalIvaCero, sacvtad.SubTotalIva8,
                                          sacvtad.BaseIva16, sacvtad.BaseIEPS01, sacvtad.BaseIEPS02, sacvtad.BaseIEPS03, sacvtad.BaseIEPS04, sacvtad.BaseIEPS05, sacvtad.BaseIva8, sacvtad.BaseIvaCero, sacvtad.BaseIvaExento,
                                          dbSQL);
                                    LogError.WriteStr(SesionId + ".TotalImpuestosTrasladadosSpecified 2", Directorio);
                                    ErrorImpuesto = sacvtad.ErrorI;
                                }
                            }
                            catch (Exception Err)
                            {
                                LogError.WriteStr(SesionId + ".Error al leer los impuestos de la Factura - SACVtaD." + Err.Message, Directorio);
                                dbSQL.Close();
                                dbSQL.Dispose();
                                Response.End();
                            }
                            varTotSubtotal = sacvtad.TotalSubtotal;
                            varTotDescuento = sacvtad.TotalDescuento;
                            varTotImpuestoTrasladado = sacvtad.TotalImpuestoTrasladado;
                            // Errors from the line or tax readers are reported through ErrorC and
                            // ErrorI rather than exceptions; either one ends the request after
                            // logging, with no message written to the response.
                            if (ErrorConcepto != "" || ErrorImpuesto != "")
                            {
                                LogError.WriteStr(SesionId + "." + ErrorConcepto, Directorio);
                                LogError.WriteStr(SesionId + "." + ErrorImpuesto, Directorio);
                                dbSQL.Close();
                                dbSQL.Dispose();
                                Response.End();
                            }
                            /*----------------------FIN Datos de impuestos----------------------*/
                        }
                        else
                        {
                            LogError.WriteStr(SesionId + "." + sacvtac.Error, Directorio);
                            Response.Write(MensajeError.Replace("%Error%", "Error al leer la información de la venta." + sacvtac.Error));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception Err)
                    {
                        Response.Write(MensajeError.Replace("%Error%", "Error al leer los datos generales de la Factura - SACVtaC." + Err.Message));
                        LogError.WriteStr(SesionId + ".Error al leer los datos generales de la Factura - SACVtaC." + Err.Message, Directorio);
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    // When the lines produced a subtotal, header amounts that disagree with the
                    // line sums are replaced by the rounded line sums. This keeps SubTotal -
                    // Descuento + taxes equal to Total in the voucher.
                    if (varTotSubtotal > 0)
                    {
                        if (CFDI.SubTotal != varTotSubtotal || CFDI.Impuestos.TotalImpuestosTrasladados != varTotImpuestoTrasladado || CFDI.Total != varTotSubtotal - varTotDescuento + varTotImpuestoTrasladado || CFDI.Descuento != varTotDescuento)
                        {
                            // AwayFromZero rounding sends midpoints up in size. For example,
                            // 100.005 becomes 100.01 and 16.0008 becomes 16.00. Descuento and the
                            // tax total are marked specified only when above zero.
                            CFDI.SubTotal = Math.Round(varTotSubtotal, 2, MidpointRounding.AwayFromZero);
                            CFDI.Descuento = Math.Round(varTotDescuento, 2, MidpointRounding.AwayFromZero);
                            CFDI.DescuentoSpecified = varTotDescuento > 0;
                            CFDI.Impuestos.TotalImpuestosTrasladados = Math.Round(varTotImpuestoTrasladado, 2, MidpointRounding.AwayFromZero);
                            CFDI.Impuestos.TotalImpuestosTrasladadosSpecified = varTotImpuestoTrasladado > 0;
                            CFDI.Total = (varTotSubtotal - varTotDescuento + varTotImpuestoTrasladado);                            
                            // The final Total comes from the already-rounded parts, which replaces
                            // the unrounded value on the previous line. Example: 100.01 - 0 +
                            // 16.00 gives 116.01.
                            CFDI.Total = Math.Round((CFDI.SubTotal - CFDI.Descuento + CFDI.Impuestos.TotalImpuestosTrasladados), 2);
                            MontoLetra num2letra = new MontoLetra();
                        }
                    }
                    // With only zero-rate VAT the tax total is 0, yet it is forced to be specified
                    // so the XML still carries the zero amount.
                    if (ExisteIvaCero == true && CFDI.Impuestos.TotalImpuestosTrasladados == 0)
                    {
                        CFDI.Impuestos.TotalImpuestosTrasladados = 0;
                        CFDI.Impuestos.TotalImpuestosTrasladadosSpecified = true;
                    }
                    #endregion
                    #region Extras
                    // Five extras are filled in fixed order (document type, amount in words,
                    // seller, reference, comment); varExtraNum ends at 5.
                    arrExtra[varExtraNum] = new ExtraType();
                    arrExtra[varExtraNum].atributo = "TipoDocumento";
                    arrExtra[varExtraNum].valor = TFActura;
                    varExtraNum = varExtraNum + 1;
                    arrExtra[varExtraNum] = new ExtraType();
                    arrExtra[varExtraNum].atributo = "TolandeTro";
                    arrExtra[varExtraNum].valor = varTotL;
                    varExtraNum = varExtraNum + 1;
                    arrExtra[varExtraNum] = new ExtraType();
                    arrExtra[varExtraNum].atributo = "Vendedor";
                    arrExtra[varExtraNum].valor = varElabora;
                    varExtraNum = varExtraNum + 1;
                    arrExtra[varExtraNum] = new ExtraType();
                    arrExtra[varExtraNum].atributo = "Referencia";
                    arrExtra[varExtraNum].valor = varRefVenta;
                    varExtraNum = varExtraNum + 1;
                    arrExtra[varExtraNum] = new ExtraType();
                    arrExtra[varExtraNum].atributo = "Comentario";
                    arrExtra[varExtraNum].valor = varTipoCFD;
                    varExtraNum = varExtraNum + 1;
                    #endregion
                    #region Leer Datos de la Oficina (Accesos)
                    try
                    {
                        LogError.WriteStr(SesionId + ".Lee Oficina." + sacoficina.Error, Directorio);
                        // Office data supplies the sender mailbox, its password, display name,
                        // copy address, body text, issue place for the PDF and the SSL flag used
                        // when the invoice is emailed.
                        sacoficina.LeeOficina(Of, dbSQL);
                        if (sacoficina.Error == "")
                        {
                            varCorreoFactElect = sacoficina.CorreoFactElect;
                            varPasswordCorreoFactElect = sacoficina.PasswordCorreoFactElect;
                            varNombreFactElect = sacoficina.NombreFactElect;
                            varCorreoCopiaFactElect = sacoficina.CorreoCopiaFactElect;
                            varMensajeFactElect = sacoficina.TextoFactElect;
                            varLugarExpe = sacoficina.LugarExpedicion;
                            varMailEnableSsl = sacoficina.MailEnableSsl;
                        }
                        else
                        {
                            LogError.WriteStr(SesionId + ".Error al leer los datos de la Oficina." + sacoficina.Error, Directorio);
                            Response.Write(MensajeError.Replace("%Error%", "Error al leer los datos de la Oficina." + sacoficina.Error));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ErrOficina)
                    {
                        LogError.WriteStr(SesionId + ".Error al leer los datos de la Oficina." + ErrOficina.Message, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "sacoficina.LeeOficina. Error al leer los datos de la Oficina."));
                        Response.Write(MensajeError.Replace("%Error%", "sacoficina.LeeOficina. " + ErrOficina.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    #endregion
                    #region Siguiente Folio y Datos de Proveedor Timbrador
                    try
                    {
                        // A new invoice number is drawn only when the sale has none. Ticket mode
                        // uses a separate allocator, and a returned 0 means allocation failed and
                        // ends the request.
                        if (varFolioActual == 0)
                        {
                            LogError.WriteStr(SesionId + ".Siguiente Folio." + Of + "-" + varNumero + "-" + ClaveVta1 + "-" + ClaveVta2 + "-" + ClaveVta3 + "-" + ClaveVta4 + "-" + ClaveVta5, Directorio);
                            if (parTicket == true)
                            {
                                varFolioActual = sacoficinaserie.SiguienteFolioParamTicket(Of, varNumero, ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, dbSQL);
                            }
                            else
                            {
                                varFolioActual = sacoficinaserie.SiguienteFolio(Of, varNumero, ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, dbSQL);
                            }
                            if (varFolioActual == 0)
                            {
                                LogError.WriteStr(SesionId + ".Error al asignar siguiente folio.", Directorio);
                                Response.Write(MensajeError.Replace("%Error%", "Error al asignar siguiente folio." + sacoficinaserie.Error));
                                dbSQL.Close();
                                dbSQL.Dispose();
                                Response.End();
                                LogError.WriteStr("5", Directorio);
                            }
                        }
                        // Mail subject ends in the ticket id in ticket mode; otherwise it ends in
                        // series plus folio, for example "A" and 125 give " Factura: A125".
                        if (parTicket == true)
                        {
                            varAsuntoFactElect = sacoficina.AsuntoFactElect + " Ticket: " + varTipoVenta;
                        }
                        else
                        {
                            varAsuntoFactElect = sacoficina.AsuntoFactElect + " Factura: " + varNumero + varFolioActual.ToString();
                        }
                    }
                    catch (Exception ErrorFolioNuevo)
                    {
                        LogError.WriteStr(SesionId + ".Error al asignar siguiente folio." + ErrorFolioNuevo.Message, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. Error al asignar siguiente folio."));
                        Response.Write(MensajeError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. " + ErrorFolioNuevo.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    //CFDI 4.0
                    try
                    {
                        // SiguienteFolioCFDI reads the next electronic folio counter for the
                        // office and series. This number picks the series data in LeeSeries and is
                        // compared with the licence's last folio before stamping. Failure is shown
                        // through Error, not only through exceptions.
                        varFolioActualCFDI = sacoficinaserie.SiguienteFolioCFDI(Of, varNumero, dbSQL);
                        if (sacoficinaserie.Error != "")
                        {
                            LogError.WriteStr(SesionId + ".Error al leer siguiente folio cfdi.", Directorio);
                            Response.Write(MensajeError.Replace("%Error%", "Error al leer siguiente folio cfdi." + sacoficinaserie.Error));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                            LogError.WriteStr("5", Directorio);
                        }
                    }
                    catch (Exception ErrorFolioNuevo)
                    {
                        LogError.WriteStr(SesionId + ".Error al leer siguiente folio cfdi." + ErrorFolioNuevo.Message, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. Error al asignar siguiente folio."));
                        Response.Write(MensajeError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. " + ErrorFolioNuevo.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    #endregion
                    #region Revisar si existe Folio
                    try
                    {
                        // Looks up any electronic invoice already stored for this sale;
                        // ExisteFolio then selects the reuse path instead of stamping again.
                        sacvtacfd.LeeVtaCFD(ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, dbSQL);
                        if (sacvtacfd.Error != "")
                        {
                            LogError.WriteStr(SesionId + ".Error al leer Folio existe." + sacvtacfd.Error, Directorio);
                            Response.Write(MensajeError.Replace("%Error%", sacvtacfd.Error));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                        }
                        if (sacvtacfd.ExisteFolio)
                        {
                            // For an existing invoice the series number is taken from the stored
                            // series with the office code removed. Example: office "OF1" and
                            // stored series "OF1A" give "A". Replace removes every occurrence of
                            // the office code.
                            varNumero = sacvtacfd.SerieCFD.Replace(Of, "");

                        }

                    }
                    catch (Exception ErrorFolioNuevo)
                    {
                        LogError.WriteStr(SesionId + ".Error al leer la Venta." + ErrorFolioNuevo.Message, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "sacvtacfd.LeeVtaCFD. Error al obtener Folio Electónico Existente"));
                        Response.Write(MensajeError.Replace("%Error%", "sacvtacfd.LeeVtaCFD. " + ErrorFolioNuevo.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    #endregion
                    #region Leer datos del Serie
                    try
                    {
                        LogError.WriteStr(SesionId + ".Oficina:" + Of + ",Serie:" + varNumero + ",Factura:" + varFolioActual.ToString() + ",FolioCFDI:" + varFolioActualCFDI.ToString(), Directorio);
                        // LeeSeries loads emitter identity, both addresses, certificate paths,
                        // licence folio range, PAC credentials, test mode and the hour offset for
                        // the office, series and CFDI folio.
                        sacoficinaserie.LeeSeries(Of, varNumero, varFolioActualCFDI, dbSQL, dbSQLDet);
                        if (sacoficinaserie.Error == "")
                        {
                            comprobanteEmisor.Rfc = sacoficinaserie.RFC;
                            // Every text that goes into the voucher or the PDF passes through
                            // QuitaEspaciosBlanco before use.
                            comprobanteEmisor.Nombre = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Emisor);
                            varFacturaCalle = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Calle);
                            if (sacoficinaserie.NumExterior != "")
                            {
                                // "&#160;" is the HTML non-breaking-space entity, so the number
                                // stays on the same line as the street in the PDF. Example: street
                                // "Main", exterior "10", interior "B" give "Main&#160;# 10, B".
                                varFacturaCalle = varFacturaCalle + "&#160;# " + clQEB.QuitaEspaciosBlanco(sacoficinaserie.NumExterior);
                            }
                            if (sacoficinaserie.NumInterior != "")
                            {
                                varFacturaCalle = varFacturaCalle + ", " + clQEB.QuitaEspaciosBlanco(sacoficinaserie.NumInterior);
                            }
                            if (sacoficinaserie.Colonia != "")
                            {
                                varFacturaColonia = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Colonia);
                            }
                            varFacturaCiudad = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Ciudad);
                            varFacturaCiudad = varFacturaCiudad + "," + clQEB.QuitaEspaciosBlanco(sacoficinaserie.Estado);
                            varFacturaCiudad2 = ("C.P. " + clQEB.QuitaEspaciosBlanco(sacoficinaserie.CP));
                            varFacturaTel1 = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Telefono);
                            varFacturaCorreo1 = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Email);
                            varFacturaWeb1 = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Web);
                            // Builds the second address as one multi-line text with CRLF breaks:
                            // street and numbers, then neighbourhood and postal code, then
                            // municipality, city, state and country separated by commas. Empty
                            // number and neighbourhood parts are skipped.
                            varFacturaCalle1 = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Calle1);
                            if (sacoficinaserie.NumExterior1 != "")
                            {
                                varFacturaCalle1 = varFacturaCalle1 + " " + clQEB.QuitaEspaciosBlanco(sacoficinaserie.NumExterior1);
                            }
                            if (sacoficinaserie.NumInterior1 != "")
                            {
                                varFacturaCalle1 = varFacturaCalle1 + " " + clQEB.QuitaEspaciosBlanco(sacoficinaserie.NumInterior1);
                            }
                            if (sacoficinaserie.Colonia1 != "")
                            {
                                varFacturaCalle1 = varFacturaCalle1 + "\r\n" + clQEB.QuitaEspaciosBlanco(sacoficinaserie.Colonia1);
                            }
                            varFacturaCalle1 = varFacturaCalle1 + " " + clQEB.QuitaEspaciosBlanco(sacoficinaserie.CP1);
                            varFacturaCalle1 = varFacturaCalle1 + "\r\n" + clQEB.QuitaEspaciosBlanco(sacoficinaserie.Municipio1);
                            varFacturaCalle1 = varFacturaCalle1 + "," + clQEB.QuitaEspaciosBlanco(sacoficinaserie.Ciudad1);
                            varFacturaCalle1 = varFacturaCalle1 + "," + clQEB.QuitaEspaciosBlanco(sacoficinaserie.Estado1);
                            varFacturaCalle1 = varFacturaCalle1 + "," + clQEB.QuitaEspaciosBlanco(sacoficinaserie.Pais1);
                            varFacturaTel2 = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Telefono1);
                            varFacturaCorreo2 = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Email1);
                            varFacturaWeb2 = clQEB.QuitaEspaciosBlanco(sacoficinaserie.Web1);
                            // The voucher's LugarExpedicion comes from the series record, while
                            // varLugarExpe from the office record is only passed to the PDF
                            // builder.
                            CFDI.LugarExpedicion = clQEB.QuitaEspaciosBlanco(sacoficinaserie.LugarExpedicion);
                            comprobanteEmisor.RegimenFiscal = sacoficinaserie.RegimenFiscal;
                            varRutaBase = sacoficinaserie.CFDDirectorio;
                            // Certificate and key paths are relative to CFDDirectorio and are
                            // joined to it by plain concatenation when loaded, so the stored
                            // values must fit together with no separator added.
                            varPathCer = sacoficinaserie.CFDCertificado;
                            varPathKey = sacoficinaserie.CFDLlavePrivada;
                            varContraseniaCer = sacoficinaserie.CFDCertificadoPass;
                            // With the monthly-folder parameter on, output goes to CFDFolderSalida
                            // plus the voucher's year and two-digit month, for example
                            // "...\<year>\03\". The folder is created if it is missing. Otherwise
                            // files go straight into CFDFolderSalida.
                            if (parFolioNumRpt)
                            {
                                varPathOut = sacoficinaserie.CFDFolderSalida + varAnioP + @"\" + varMesP + @"\";
                                System.IO.Directory.CreateDirectory(varPathOut);
                            }
                            else
                            {
                                varPathOut = sacoficinaserie.CFDFolderSalida;
                            }
                            varNombreXsl = sacoficinaserie.NombreXsl;
                            // Both branches fill the licence with the same series, folio range and
                            // PAC credentials. With the master-key parameter, the RFC and SDK key
                            // are the literals below; otherwise they are the series' own RFC and
                            // stored licence key.
                            if (parLlaveMaestra)
                            {
                                LogError.WriteStr(SesionId + ".LlaveMaestra", Directorio);
                                licencia.RFC = "AAA010101AAA";
                                licencia.Serie = varNumero;
                                licencia.FolioInicial = (long)sacoficinaserie.FolioInicial;
                                licencia.FolioFinal = (long)sacoficinaserie.FolioFinal;
                                licencia.ClaveLicenciaSDK = "<SDK_LICENSE_KEY>";
                                licencia.PACUsuario = sacoficinaserie.PACUsuario;
                                licencia.PACContraseña = sacoficinaserie.PACContraseña;
                            }
                            else
                            {
                                LogError.WriteStr(SesionId + ".cfdiLicencia", Directorio);
                                licencia.RFC = sacoficinaserie.RFC;
                                licencia.Serie = varNumero;
                                licencia.FolioInicial = (long)sacoficinaserie.FolioInicial;
                                licencia.FolioFinal = (long)sacoficinaserie.FolioFinal;
                                licencia.ClaveLicenciaSDK = sacoficinaserie.CFDLicencia;
                                licencia.PACUsuario = sacoficinaserie.PACUsuario;
                                licencia.PACContraseña = sacoficinaserie.PACContraseña;
                            }
                            modoPrueba = sacoficinaserie.ModoPrueba;
                            LAvisoF.Text = sacoficinaserie.Aviso;
                            varDiferenciaHoras = sacoficinaserie.DiferenciaHoras;
                            // A non-zero hour offset shifts the voucher date set from the sale.
                            // For example, -1 moves 10:30 to 9:30. The shift happens after the
                            // file name date parts were taken.
                            if (Math.Abs(varDiferenciaHoras) > 0)
                            {
                                CFDI.Fecha = CFDI.Fecha.AddHours(varDiferenciaHoras);
                            }
                            LogError.WriteStr(SesionId + ".Modo Pruebas:" + modoPrueba.ToString(), Directorio);
                        }
                        else
                        {
                            LogError.WriteStr(SesionId + ".Error al leer la Serie." + sacoficinaserie.Error, Directorio);
                            Response.Write(MensajeError.Replace("%Error%", sacoficinaserie.Error));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ErrorSeries)
                    {
                        LogError.WriteStr(SesionId + ".Error al leer la Serie." + ErrorSeries.Message, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "sacoficinaserie.LeeSeries. Error al leer la Serie"));
                        Response.Write(MensajeError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + sacoficinaserie.Error));
                        Response.Write(MensajeError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + ErrorSeries.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    #endregion
                    #region Leer Certificado y Licencia
                    try
                    {
                        LogError.WriteStr(SesionId + ".Lee licencia", Directorio);
                        // A missing base directory is only logged here; it also blocks certificate
                        // loading in the condition below.
                        bool valiDirectorio = System.IO.Directory.Exists(varRutaBase);
                        if (!valiDirectorio)
                        {
                            LogError.WriteStr(SesionId + ".No existen la Ruta:" + varRutaBase, Directorio);
                        }
                        if (licencia.EsValida())
                        {
                            LogError.WriteStr(SesionId + ".Licencia Válida", Directorio);
                        }
                        else
                        {
                            LogError.WriteStr(SesionId + ". " + licencia.RFC, Directorio);
                            LogError.WriteStr(SesionId + ". " + licencia.Serie, Directorio);
                            LogError.WriteStr(SesionId + ". " + licencia.FolioInicial.ToString(), Directorio);
                            LogError.WriteStr(SesionId + ". " + licencia.FolioFinal.ToString(), Directorio);
                            LogError.WriteStr(SesionId + ". " + licencia.PACUsuario, Directorio);
                            LogError.WriteStr(SesionId + ".Licencia Inválida.", Directorio);
                        }
                        // The certificate is loaded only when the base path is non-empty, exists
                        // and the licence is valid. If not, the paths and licence data are logged
                        // and dbSQL is closed, but the request is not ended here.
                        if ((varRutaBase != "") & (valiDirectorio == true) && (licencia.EsValida() == true))
                        {
                            try
                            {
                                // CargarDesdeArchivo reads the certificate and private key,
                                // opening the key with the stored password. An exception is logged
                                // and ends the request, and the certificate is later passed to
                                // FirmarComprobante.
                                certificado = CertificadoSelloDigital.CargarDesdeArchivo(varRutaBase + varPathCer, varRutaBase + varPathKey, varContraseniaCer);

                            }
                            catch (Exception ErrorCert)
                            {
                                LogError.WriteStr(SesionId + ".Fact. Certificado:", Directorio);
                                LogError.WriteStr(SesionId + ".CFDCertificado:" + varRutaBase + varPathCer, Directorio);
                                LogError.WriteStr(SesionId + ".CFDLlavePrivada:" + varRutaBase + varPathKey, Directorio);
                                LogError.WriteStr(SesionId + ".Error al Leer el Certificado." + ErrorCert.Message, Directorio);
                                dbSQL.Close();
                                dbSQL.Dispose();
                                Response.End();
                            }
                        }
                        else
                        {
                            LogError.WriteStr(SesionId + ".No existen los datos del Certificado para generar El Sello Digital", Directorio);
                            LogError.WriteStr(SesionId + "." + varRutaBase + varPathCer, Directorio);
                            LogError.WriteStr(comprobanteEmisor.Rfc, Directorio);
                            LogError.WriteStr(varRutaBase, Directorio);
                            LogError.WriteStr(varPathCer, Directorio);
                            LogError.WriteStr(varPathKey, Directorio);
                            LogError.WriteStr(varPathOut, Directorio);
                            LogError.WriteStr(licencia.Serie, Directorio);
                            LogError.WriteStr(licencia.FolioInicial.ToString(), Directorio);
                            LogError.WriteStr(licencia.FolioFinal.ToString(), Directorio);
                            LogError.WriteStr(licencia.PACUsuario, Directorio);
                            dbSQL.Close();
                            dbSQL.Dispose();
                        }
                    }
                    catch (Exception ErrLicen)
                    {
                        LogError.WriteStr(SesionId + ".Error al leer la Licencia." + ErrLicen.Message, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "Error al leer el Certificado."));
                        Response.Write(MensajeError.Replace("%Error%", ErrLicen.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    #endregion
                    #region Leer Datos del Cliente
                    try
                    {
                        LogError.WriteStr(SesionId + ".Lee Receptor." + sacoficina.Error, Directorio);
                        // Customer data is looked up by the sale's customer code and the RFC from
                        // the query string. The receptor RFC is the query-string value, while
                        // name, CFDI use, postal code and tax regime come from the database.
                        saccliente.LeeCliente(varClienteP, Cliente, dbSQL);
                        if (saccliente.Error == "")
                        {
                            comprobanteReceptor.Nombre = clQEB.QuitaEspaciosBlanco(saccliente.Nombre);
                            comprobanteReceptor.Rfc = clQEB.QuitaEspaciosBlanco(Cliente);
                            comprobanteReceptor.UsoCFDI = clQEB.QuitaEspaciosBlanco(saccliente.UsoCFDI);
                            // CFDI 4.0 receptor fields: the fiscal address is the customer's
                            // postal code, and the fiscal regime is copied unmodified.
                            comprobanteReceptor.DomicilioFiscalReceptor = saccliente.CP;
                            comprobanteReceptor.RegimenFiscalReceptor = saccliente.RegimenFiscal;
                            varClienteCalle = clQEB.QuitaEspaciosBlanco(saccliente.Calle);
                            if (saccliente.NumExterior != "")
                            {
                                // Same non-breaking-space join as the emitter street, for example
                                // "Oak&#160;#5, 2".
                                varClienteCalle = varClienteCalle + "&#160;#" + clQEB.QuitaEspaciosBlanco(saccliente.NumExterior);
                            }
                            if (saccliente.NumInterior != "")
                            {
                                varClienteCalle = varClienteCalle + ", " + clQEB.QuitaEspaciosBlanco(saccliente.NumInterior);
                            }
                            if (saccliente.Colonia != "")
                            {
                                varClienteColonia = clQEB.QuitaEspaciosBlanco(saccliente.Colonia);
                            }
                            // City and delegation join with a comma only when each is present.
                            // With no city and delegation "X", the text becomes ",X".
                            if (saccliente.Ciudad != "")
                            {
                                varClienteCalle2 = clQEB.QuitaEspaciosBlanco(saccliente.Ciudad);
                            }
                            if (saccliente.Delegacion != "")
                            {
                                varClienteCalle2 = varClienteCalle2 + "," + clQEB.QuitaEspaciosBlanco(saccliente.Delegacion);
                            }
                            varClienteCiudad = clQEB.QuitaEspaciosBlanco(saccliente.Estado);
                            varClientePais = clQEB.QuitaEspaciosBlanco(saccliente.Pais);
                            varClienteCP = clQEB.QuitaEspaciosBlanco(saccliente.CP);
                            varClienteTel1 = saccliente.Telefono;
                            varClienteTel2 = saccliente.Celular;
                            varClienteCorreo = saccliente.Email;
                            LogError.WriteStr(SesionId + ".cfdiReceptor.Rfc:" + comprobanteReceptor.Rfc, Directorio);
                            LogError.WriteStr(SesionId + ".Cliente:" + varClienteP + ". Email:" + varClienteCorreo + ". Boleto: " + varTipoVenta + ". Total: " + sacvtac.Total.ToString() + ". Fecha:" + varFecha, Directorio);
                        }
                        else
                        {
                            LogError.WriteStr(SesionId + ".Error al leer Cliente." + saccliente.Error, Directorio);
                            Response.Write(MensajeError.Replace("%Error%", saccliente.Error));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception ErrorClie)
                    {
                        LogError.WriteStr(SesionId + ".Error al leer al Cliente." + ErrorClie.Message, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "saccliente.LeeCliente. Error al obtener los datos del Cliente"));
                        Response.Write(MensajeError.Replace("%Error%", "saccliente.LeeCliente. " + ErrorClie.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    #endregion
                    #region SAVFact
                    TFActura = "FACTURA";
                    CFDI.Version = "4.0";
                    CFDI.Exportacion = "01";
                    // In ticket mode the series is the office code plus series number. In both
                    // cases RemoveDigits strips every digit, so "OF1" with "A2" becomes "OFA".
                    if (parTicket == true)
                    {
                        CFDI.Serie = RemoveDigits(Of + varNumero);
                    }
                    else
                    {
                        CFDI.Serie = RemoveDigits(varNumero);
                    }
                    CFDI.Folio = varFolioActual.ToString();
                    // An empty addenda list is prepared, but the voucher's Addenda is set to null
                    // below, so none is serialized.
                    comprobanteAddenda.Any = new List<System.Xml.XmlElement>();
                    CFDI.Emisor = comprobanteEmisor;
                    CFDI.Receptor = comprobanteReceptor;

                    CFDI.Impuestos.Retenciones = null;
                    CFDI.Addenda = null;
                    // Base file name (no extension) for the XML and PDF: RFC, "_FAC_", then the
                    // ticket id or series plus folio, then yyyyMMdd. Example: RFC "XYZ", series
                    // "A", folio 125 give "XYZ_FAC_A125_" followed by the date digits.
                    if (parTicket == true)
                    {
                        varPathXmlNew = comprobanteEmisor.Rfc + "_FAC_" + varTipoVenta + "_" + varAnio + varMes + varDia;
                    }
                    else
                    {
                        varPathXmlNew = comprobanteEmisor.Rfc + "_FAC_" + varNumero + varFolioActual.ToString() + "_" + varAnio + varMes + varDia;
                    }
                    #region Datos Extras CFDI 4.0
                    try
                    {
                        // Looks up descriptive texts for the PDF. Single quotes in the values are
                        // doubled so each stays inside its SQL string literal, and a null value
                        // becomes an empty string.
                        CFDIUsoFactura = VeBases.LeeValorCampo("SACTipoUsoCFDI", "Nombre", "UsoCFDI = '" + (comprobanteReceptor.UsoCFDI ?? "").Replace("'", "''") + "'", dbSQL);
                        CFDIFormaPago = sacvtac.FormaPago1;
                        // Payment method description for the PDF is this fixed text, whatever
                        // MetodoPago the sale carries.
                        CFDIMetodoPago = "Pago en una sola exhibición";
                        CFDIRegimenFiscal = VeBases.LeeValorCampo("SACOficinaSerie", "RegimenFiscal", "Oficina = '" + (Of ?? "").Replace("'", "''") + "' And Serie = '" + (varNumero ?? "").Replace("'", "''") + "'", dbSQL);
                    }
                    catch (Exception ErrorExtrasCFDI)
                    {
                        LogError.WriteStr(SesionId + ".Error.UsoCFDI_L, FormaPago_L, MetodoPago_L, RegimenFiscal_L." + ErrorExtrasCFDI.Message, Directorio);
                        Response.Write(MensajeError.Replace("%Error%", "Error, datos extras. " + ErrorExtrasCFDI.Message));
                        dbSQL.Close();
                        dbSQL.Dispose();
                        Response.End();
                    }
                    #endregion
                    #region Si existe Folio
                    // Reuse path: no new folio is consumed and nothing is signed or stamped again.
                    // The stored XML is written to disk if the file is missing, the UUID and seal
                    // are read from it, and the PDF is rebuilt.
                    if (sacvtacfd.ExisteFolio == true)
                    {
                        try
                        {
                            LogError.WriteStr(SesionId + ".Folio existente." + varNumero + varFolioActual.ToString(), Directorio);
                            LFolioElectronico.Text = varNumero + varFolioActual.ToString();
                            // The stored name carries a ".pdf" extension; removing it gives the
                            // shared base name for the ".xml" and PDF files.
                            varPathXmlNew = sacvtacfd.NombreCFD.Replace(".pdf", "");
                            if (!File.Exists(@varPathOut + varPathXmlNew + ".xml"))
                            {
                                varCadenaCFDI = sacvtacfd.Xml;
                                StreamWriter sw = new StreamWriter(@varPathOut + varPathXmlNew + ".xml");
                                sw.WriteLine(varCadenaCFDI);
                                sw.Close();
                            }
                            // Xml.LeeXml parses the file and exposes the stamp fields, so the UUID
                            // shown and the seal passed to the PDF come from the file, not from
                            // the database record.
                            xml.LeeXml(@varPathOut + varPathXmlNew + ".xml");
                            varTimbreFiscalUUID = xml.UUID;
                            LUUID.Text = varTimbreFiscalUUID;
                            varSelloDigitalAgJu = xml.Sello;

                            LogError.WriteStr(SesionId + ".ConstruirPdf", Directorio);
                            // In this path "Ñ" in the receptor RFC is replaced by the HTML entity
                            // "&ntilde;" before it reaches the PDF builder, while the new-folio
                            // path passes the RFC as it is.
                            printpdf.ConstruirPdf(varRutaBase, @varPathOut, varPathXmlNew, comprobanteEmisor.Rfc, comprobanteReceptor.Rfc.Replace("Ñ", "&ntilde;"), CFDI.Total, varNombreXsl,
                                varTimbreFiscalUUID, TFActura, varTotL, varElabora, varRefVenta, varTipoCFD, varFacturaTel1, varFacturaTel2, varFacturaCorreo1,
                                varFacturaCorreo2, varFacturaWeb1, varFacturaWeb2, varClienteP, varNumero, Serie, varClienteTel1, varClienteCorreo,
                                "", "", varClienteTel2, varTipoVenta, varFecha, ClaveVta2, ClaveVta5, ClaveVta1,
                                varFacturaCalle, varFacturaColonia, varFacturaCiudad, varFacturaCiudad2, varFacturaCalle1, varClienteCalle, varClienteColonia, varClienteCalle2, varClienteCiudad, varClientePais,
                                varClienteCP, varNumCtaPago, CFDIUsoFactura, CFDIFormaPago, CFDIMetodoPago, CFDIRegimenFiscal, varLugarExpe, varSelloDigitalAgJu
                            );

                            LogError.WriteStr(SesionId + ".Fin ConstruirPdf", Directorio);
                            // The PDF builder reports failure through its Error property; a
                            // non-empty value ends the request with that message.
                            if (printpdf.Error != "")
                            {
                                Response.Write(MensajeError.Replace("%Error%", printpdf.Error));
                                dbSQL.Close();
                                dbSQL.Dispose();
                                Response.End();
                            }
                            else
                            {
                                LogError.WriteStr(SesionId + ".Archivo Generado:" + varNumero + varFolioActual.ToString(), Directorio);
                                LogError.WriteStr(SesionId + ".--------------------------", Directorio);
                                LRespuesta.Text = "Se se ha generado el Archivo de la Factura Electrónica de forma correcta";
                            }
                        }
                        catch (Exception ErrorPDF)
                        {
                            Response.Write(MensajeError.Replace("%Error%", "Error al crear pdf de Folio existente"));
                            Response.Write(MensajeError.Replace("%Error%", ErrorPDF.Message));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                        }
                        try
                        {
                            // Marks the sale as invoiced; a failure is only logged, so the reply
                            // still reports the generated file.
                            sacvtac.ActualizaVtaCFacturado(ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, dbSQL);
                        }
                        catch (Exception Err)
                        {
                            LogError.WriteStr(SesionId + ".Error al actualizar SACVtaCFD." + Err.Message, Directorio);
                        }
                        if (EnvioFactura == true)
                        {
                            LogError.WriteStr(SesionId + ".Inicio Envia Factura." + varNumero + varFolioActual.ToString(), Directorio);
                            try
                            {
                                EnviaFactura datos = new EnviaFactura();
                                // EnviarFactura sends the files named by varPathXmlNew from the
                                // output folder to the customer email, with the office's sender
                                // settings. True means sent, and on false datos.Error and Error2
                                // describe the failure.
                                if (datos.EnviarFactura(@varPathOut, varMailServer, varPortSmtp.ToString(), varCorreoFactElect,
                                                        varPasswordCorreoFactElect, varNombreFactElect, varAsuntoFactElect,
                                                        varCorreoCopiaFactElect, varMensajeFactElect, varPathXmlNew,
                                                        varNumero, varFolioActual.ToString(), 
                                                        varClienteCorreo, varTimbreFiscalUUID, parTicket, varTipoVenta,
                                                        Globales.BaseDeDatos, varMailEnableSsl))
                                {
                                    LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">La factura se envío de forma exitosa a su correo electrónico.</td></tr>";
                                    // A successful send is recorded per customer with addresses,
                                    // subject and sale keys. A recording error is only logged.
                                    sacclientee.InsertaSACClienteE(varClienteP, varClienteCorreo, varCorreoCopiaFactElect, varAsuntoFactElect, "", ClaveVta2, ClaveVta5, varNumero, varFolioActual.ToString(), ClaveVta1, dbSQL);
                                    if (sacclientee.Error != "")
                                    {
                                        LogError.WriteStr(SesionId + ".Error al registrar envio de correo." + sacclientee.Error, Directorio);
                                    }
                                }
                                else
                                {
                                    LogError.WriteStr(SesionId + ".Error. No se ha enviado la factura." + varNumero + varFolioActual.ToString() + "." + datos.Error, Directorio);
                                    LogError.WriteStr(SesionId + ".Inf:" + datos.Error2, Directorio);
                                    LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura:\"" + datos.Error + "\"</td></tr>";
                                }
                            }
                            catch (Exception ErrMail)
                            {
                                LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura.\"" + varNumero + varFolioActual.ToString() + "." + ErrMail.Message + "\"</td></tr>";
                            }
                            LogError.WriteStr(SesionId + ".Fin Envia Factura." + varNumero + varFolioActual.ToString(), Directorio);
                        }
                        else
                        {
                            LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Factura electrónica no enviada:\"" + varNumero + varFolioActual.ToString() + "\"</td></tr>";
                        }
                    }
                    #endregion
                    #region Generar Folio
                    else
                    {
                        // The CFDI folio counter must not exceed the licence's last folio.
                        // Example: FolioFinal 500 and counter 501 end the request with the
                        // series-exhausted message.
                        if (varFolioActualCFDI > licencia.FolioFinal)
                        {
                            LogError.WriteStr(SesionId + ".Error. Los Folios de la Serie '" + varNumero + "' se han terminado.", Directorio);
                            Response.Write(MensajeError.Replace("%Error%", "Error. Los Folios de la Serie '" + varNumero + "' se han terminado."));
                            dbSQL.Close();
                            dbSQL.Dispose();
                            Response.End();
                        }
                        else
                        {
                            /*-----------------------INICIO Genera Factura---------------------*/
                            try
                            {
                                try
                                {
                                    LogError.WriteStr(SesionId + ".Request." + varNumero + varFolioActual.ToString(), Directorio);
                                    try
                                    {
                                        // Writes a copy of the unsigned voucher as "FactCRequest"
                                        // plus series number and sale key. The name is checked for
                                        // characters not allowed in file names, and any failure
                                        // here is only logged, so stamping continues.
                                        XmlSerializer x = new XmlSerializer(typeof(Comprobante), "http://www.sat.gob.mx/cfd/3");
                                        string nombreRequest = "FactCRequest" + varNumero + Serie + ".xml";
                                        if (nombreRequest.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
                                        {
                                            throw new ArgumentException("Nombre de archivo no válido: " + nombreRequest);
                                        }
                                        TextWriter writer = new StreamWriter(varPathOut + "\\" + nombreRequest);
                                        x.Serialize(writer, CFDI);
                                        writer.Close();
                                    }
                                    catch (Exception ex2)
                                    {
                                        LogError.WriteStr(SesionId + "." + ex2.Message, Directorio);
                                    }
                                    // Serializa el objeto a cadena (string).
                                    CFDI.Serialize();
                                    // Paso 3: Generar/Firmar el CFDi.
                                    LogError.WriteStr(SesionId + ".Firmar folio." + varNumero + varFolioActual.ToString(), Directorio);
                                    // Signing uses the licence and the certificate loaded earlier
                                    // and returns a new signed Comprobante. The unsigned CFDI
                                    // object is still used later for Fecha, Total, tax total and
                                    // RFCs.
                                    Comprobante cfdFirmado = eFact.FirmarComprobante(licencia, certificado, CFDI);
                                    // Obtiene cadena string del CFDi generado (datos + firmado).
                                    varCadenaCFDI = cfdFirmado.Serialize(false);
                                    // The signed XML is saved under the final name first and is
                                    // overwritten by the stamped version after TimbrarComprobante
                                    // succeeds.
                                    cfdFirmado.GuardarArchivo(@varPathOut + varPathXmlNew + ".xml", false);

                                    // Paso 4: Opcional, asignar instruciones de modo de prueba (modo testing)
                                    eFact.TestMode = modoPrueba;

                                    // Paso 5: Procesar/Timbrar el CFDi.
                                    // Esto significa que se hace la comunicación con PAC para obtener un TFD.
                                    LogError.WriteStr(SesionId + ".Timbrar folio." + varNumero + varFolioActual.ToString(), Directorio);
                                    LogError.WriteStr(SesionId + ".cfdiEmisor.Rfc:" + comprobanteEmisor.Rfc, Directorio);
                                    LogError.WriteStr(SesionId + ".cfdiReceptor.Rfc:" + comprobanteReceptor.Rfc, Directorio);
                                    LogError.WriteStr(SesionId + ".cfdiComprobante.Fech:" + CFDI.Fecha.ToString(), Directorio);
                                    LogError.WriteStr(SesionId + ".cfdiComprobante.Total:" + CFDI.Total.ToString(), Directorio);
                                    Comprobante cfdTimbrado = eFact.TimbrarComprobante(licencia, cfdFirmado, null);
                                    //Guardar el timbre fiscal digital a la variable timbre en tipo xml
                                    varCadenaCFDI = cfdTimbrado.Serialize(false);
                                    cfdTimbrado.GuardarArchivo(@varPathOut + varPathXmlNew + ".xml", false);
                                    // Reading back the saved stamped file supplies the UUID, both
                                    // certificate numbers, both seals, the stamp date and the
                                    // original chain that are stored in the database below.
                                    xml.LeeXml(@varPathOut + varPathXmlNew + ".xml");
                                    // The date parts are recomputed from the stamped emission
                                    // date, so the values stored with the invoice follow the XML
                                    // even though the file name used the earlier date.
                                    fecha = DateTime.Parse(xml.FechaEmision);
                                    varSelloDigitalAgJu = xml.Sello;
                                    varNoCertificado = xml.noCertificado;
                                    varFechaTimbrado = xml.FechaTimbrado;
                                    varTimbreFiscalUUID = xml.UUID;
                                    varNoCertificadoSdj = xml.noCertificadoSAT;
                                    varCadOriSdjTotal = xml.selloSAT;
                                    varSelloDigitalAgJu = xml.Sello;
                                    varCadOriSdj = xml.CadenaOriginal;
                                    varAnio = fecha.Year.ToString();
                                    varMes = fecha.Month.ToString();
                                    if (varMes.Length == 1)
                                    {
                                        varMes = "0" + varMes;
                                    }
                                    varDia = fecha.Day.ToString();
                                    if (varDia.Length == 1)
                                    {
                                        varDia = "0" + varDia;
                                    }

                                }
                                catch (Exception ErrCFDi)
                                {
                                    // Marks that the error was already written, so the outer
                                    // handler for this block does not write a second error when
                                    // Response.End propagates through it.
                                    EnvioError = true;
                                    Response.Write(MensajeError.Replace("%Error%", "Error al Firmar el Comprobante." + ErrCFDi.Message));
                                    LogError.WriteStr(SesionId + "." + ErrCFDi.Message, Directorio);
                                    dbSQL.Close();
                                    dbSQL.Dispose();
                                    Response.End();
                                }
                                LFolioElectronico.Text = varNumero + varFolioActual.ToString();
                                LUUID.Text = varTimbreFiscalUUID;
                                LogError.WriteStr(SesionId + ".Folio Generado:" + varNumero + varFolioActual.ToString(), Directorio);
                                LogError.WriteStr(SesionId + ".Timbre Fiscal:" + varTimbreFiscalUUID, Directorio);
                                try
                                {
                                    // Series text stored with the invoice: office code plus series
                                    // number in ticket mode, the series number alone otherwise.
                                    // Example: "OF1" and "A" give "OF1A", matching what the reuse
                                    // path strips back off.
                                    if (parTicket == true)
                                    {
                                        varNumeroCFDI = Of + varNumero;
                                    }
                                    else
                                    {
                                        varNumeroCFDI = varNumero;
                                    }
                                    // Stores the full stamped invoice (seal, XML text, chain,
                                    // certificate numbers, UUID, stamp date, totals, RFCs, date
                                    // parts and file name) against the sale. An error is logged
                                    // but does not stop the run.
                                    sacvtacfd.InsertaCFDI(ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, varNumeroCFDI, varFolioActual.ToString(), varSelloDigitalAgJu, varCadenaCFDI, varCadOriSdj, varNoCertificado, "", CFDI.Fecha, CFDI.Total, CFDI.Impuestos.TotalImpuestosTrasladados, varTimbreFiscalUUID, varFechaTimbrado, varNoCertificadoSdj, varCadOriSdjTotal, CFDI.Emisor.Rfc, varAnio, varMes, varDia, varPathXmlNew, CFDI.Receptor.Rfc, dbSQL);
                                    if (sacvtacfd.Error != "")
                                    {
                                        LogError.WriteStr(SesionId + ".Error al insertar información en SACConsolidaVtaCFD." + sacvtacfd.Error, Directorio);
                                    }
                                    // The sale is updated and the series' CFDI folio counter is
                                    // advanced; the counter update runs before the sale's error is
                                    // checked, so it happens either way.
                                    sacvtac.ActualizaVtaC(ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, Cliente, dbSQL);
                                    sacoficinaserie.ActualizaFolioCFD(Of, varNumero, dbSQL);
                                    if (sacvtac.Error != "")
                                    {
                                        LogError.WriteStr(SesionId + ".Error al actualizar la VtaC." + sacvtac.Error, Directorio);
                                        LRespuesta.Text = "Se se ha generado la Factura Electrónica de forma correcta";
                                        Response.Write(MensajeError.Replace("%Error%", "sacvtac.ActualizaVtaC. " + sacvtac.Error));
                                        dbSQL.Close();
                                        dbSQL.Dispose();
                                        Response.End();
                                    }
                                    else
                                    {
                                        try
                                        {
                                            // Same PDF build as the reuse path but with the stamp
                                            // data just read back; a builder error ends the
                                            // request after the success text is set.
                                            printpdf.ConstruirPdf(varRutaBase, @varPathOut, varPathXmlNew, comprobanteEmisor.Rfc, comprobanteReceptor.Rfc, CFDI.Total, varNombreXsl,
                                                varTimbreFiscalUUID, TFActura, varTotL, varElabora, varRefVenta, varTipoCFD, varFacturaTel1, varFacturaTel2, varFacturaCorreo1,
                                                varFacturaCorreo2, varFacturaWeb1, varFacturaWeb2, varClienteP, varNumero, Serie, varClienteTel1, varClienteCorreo,
                                                "", "", varClienteTel2, varTipoVenta, varFecha, ClaveVta2, ClaveVta5, ClaveVta1,
                                                varFacturaCalle, varFacturaColonia, varFacturaCiudad, varFacturaCiudad2, varFacturaCalle1, varClienteCalle, varClienteColonia, varClienteCalle2, varClienteCiudad, varClientePais,
                                                varClienteCP, varNumCtaPago, CFDIUsoFactura, CFDIFormaPago, CFDIMetodoPago, CFDIRegimenFiscal, varLugarExpe, varSelloDigitalAgJu);
                                            if (printpdf.Error == "")
                                            {
                                                LRespuesta.Text = "Se ha generado la Factura Electrónica de forma correcta";
                                            }
                                            else
                                            {
                                                LRespuesta.Text = "Se se ha generado la Factura Electrónica de forma correcta";
                                                LogError.WriteStr(SesionId + ".Error. printpdf.ConstruirPdf." + printpdf.Error, Directorio);
                                                Response.Write(MensajeError.Replace("%Error%", "printpdf.ConstruirPdf. " + printpdf.Error));
                                                dbSQL.Close();
                                                dbSQL.Dispose();
                                                Response.End();
                                            }
                                        }
                                        catch (Exception ErrorPDF)
                                        {
                                            Response.Write(MensajeError.Replace("%Error%", "Error al crear el pdf del Comprobante." + ErrorPDF.Message));
                                            LogError.WriteStr(SesionId + ".Error al crear el pdf del Comprobante." + ErrorPDF.Message, Directorio);
                                            dbSQL.Close();
                                            dbSQL.Dispose();
                                            Response.End();
                                        }
                                    }
                                }
                                catch (Exception ErrBD)
                                {
                                    // An exception while recording or building the PDF reports
                                    // whichever data class left an error, shows the exception
                                    // message and ends the request.
                                    if (sacvtacfd.Error != "")
                                    {
                                        LogError.WriteStr(SesionId + ".Error al insertar información en SAVFactCFD." + sacvtacfd.Error, Directorio);
                                    }
                                    if (sacvtac.Error != "")
                                    {
                                        LogError.WriteStr(SesionId + ".Error al actualizarla Factura." + sacvtac.Error, Directorio);
                                    }
                                    LRespuesta.Text = "Se se ha generado un error al Actualizar / Isertar Factura.";
                                    Response.Write(MensajeError.Replace("%Error%", ErrBD.Message));
                                    dbSQL.Close();
                                    dbSQL.Dispose();
                                    Response.End();
                                }
                                try
                                {
                                    // Customer record gets the full invoice id, series text plus
                                    // folio (for example "OF1A" and 125 give "OF1A125"), with the
                                    // voucher date and file name. Failures are only logged.
                                    saccliente.ActualizaCliente(varClienteP, varNumeroCFDI + varFolioActual.ToString(), CFDI.Fecha, varPathXmlNew, dbSQL);
                                    if (saccliente.Error != "")
                                    {
                                        LogError.WriteStr(SesionId + ".Error al actualizar al cliente." + saccliente.Error, Directorio);
                                    }
                                }
                                catch (Exception Err)
                                {
                                    LogError.WriteStr(SesionId + ".Error al actualizar al cliente." + Err.Message, Directorio);
                                }
                                try
                                {
                                    // Writes series text and folio into the operation log for the
                                    // sale; failures are only logged.
                                    sacloph.ActualizaLogOpH(ClaveVta1, ClaveVta2, ClaveVta3, ClaveVta4, ClaveVta5, varNumeroCFDI, varFolioActual.ToString(), dbSQL);
                                    if (sacloph.Error != "")
                                    {
                                        LogError.WriteStr(SesionId + ".Error al actualizar la tabla SACLogOperacionH." + sacloph.Error, Directorio);
                                    }
                                }
                                catch (Exception Err)
                                {
                                    LogError.WriteStr(SesionId + ".Error al actualizar la tabla SACLogOperacionH." + Err.Message, Directorio);
                                }
                                // Same email flow as the reuse path, run only after the invoice
                                // was stamped and recorded.
                                if (EnvioFactura == true)
                                {
                                    LogError.WriteStr(SesionId + ".Inicio Envia Factura." + varNumero + varFolioActual.ToString(), Directorio);
                                    try
                                    {
                                        EnviaFactura datos = new EnviaFactura();
                                        if (datos.EnviarFactura(@varPathOut, varMailServer, varPortSmtp.ToString(), varCorreoFactElect,
                                                        varPasswordCorreoFactElect, varNombreFactElect, varAsuntoFactElect,
                                                        varCorreoCopiaFactElect, varMensajeFactElect, varPathXmlNew,
                                                        varNumero, varFolioActual.ToString(), 
                                                        varClienteCorreo, varTimbreFiscalUUID, parTicket, varTipoVenta,
                                                        Globales.BaseDeDatos, varMailEnableSsl))
                                        {
                                            LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">La factura se envió de forma exitosa a su correo electrónico.</td></tr>";
                                            sacclientee.InsertaSACClienteE(varClienteP, varClienteCorreo, varCorreoCopiaFactElect, varAsuntoFactElect, "", ClaveVta2, ClaveVta5, varNumero, varFolioActual.ToString(), ClaveVta1, dbSQL);
                                            if (sacclientee.Error != "")
                                            {
                                                LogError.WriteStr(SesionId + ".Error al registrar envio de correo." + sacclientee.Error, Directorio);
                                            }
                                        }
                                        else
                                        {
                                            LogError.WriteStr(SesionId + ".Error. No se ha enviado la factura." + varNumero + varFolioActual.ToString() + "." + datos.Error, Directorio);
                                            LogError.WriteStr(SesionId + ".Inf:" + datos.Error2, Directorio);
                                            LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura:\"" + datos.Error + "\"</td></tr>";
                                        }
                                    }
                                    catch (Exception ErrMail)
                                    {
                                        LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura.\"" + varNumero + varFolioActual.ToString() + "." + ErrMail.Message + "\"</td></tr>";
                                    }
                                    LogError.WriteStr(SesionId + ".Fin Envia Factura." + varNumero + varFolioActual.ToString(), Directorio);
                                }
                                else
                                {
                                    LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Factura electrónica no enviada:\"" + varNumero + varFolioActual.ToString() + "\"</td></tr>";
                                }
                            }
                            catch (Exception ErrFacturaE)
                            {
                                // Reports a generic failure only when the signing handler has not
                                // already written its own error.
                                if (EnvioError == false)
                                {
                                    Response.Write(MensajeError.Replace("%Error%", "Error al crear Folio Electrónico"));
                                    Response.Write(MensajeError.Replace("%Error%", ErrFacturaE.Message));
                                    dbSQL.Close();
                                    dbSQL.Dispose();
                                    Response.End();
                                }
                            }
                            /*-----------------------FIN Genera Factura---------------------*/
                        }
                    }
                    // Closing log markers; reached only when no step ended the request.
                    LogError.WriteStr(SesionId + ".Proceso finalizado. SesionId:" + SesionId + " Folio Documento:" + OfCveFiscal, Directorio);
                    LogError.WriteStr(SesionId + ".-----------------------------------------------------------FIN", Directorio);
                    #endregion
                    #endregion
                }
                else
                {
                    // No document data in the query string: the folio label shows "0" and an error
                    // is written.
                    LFolioElectronico.Text = "0";
                    Response.Write(MensajeError.Replace("%Error%", "Datos del Documento vacios"));
                }
            }
            catch (Exception Err)
            {
                // Last resort for exceptions not handled by an inner step; the message goes into
                // the error template.
                Response.Write(MensajeError.Replace("%Error%", "Error genera cfdi." + Err.Message));
            }
        }
        /// <summary>
        /// Removes every decimal digit with the regex "\d", for example "OF1A2" becomes "OFA"; used
        /// to build the voucher's Serie.
        /// </summary>
        public static string RemoveDigits(string Val)
        {
            return System.Text.RegularExpressions.Regex.Replace(Val, @"\d", "");
        }
    }
}
