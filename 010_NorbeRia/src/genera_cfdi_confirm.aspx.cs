/*
 * Turns one point-of-sale sale into a CFDI 4.0 electronic invoice, or rebuilds the PDF of one
 * already issued, and shows the outcome on the page. Page_LoadComplete reads the sale keys from
 * the query string and opens two SQL connections. It then loads the session, parameters, sale
 * header and lines, office, series, certificate and customer, in that order, filling one
 * Comprobante. Each failure writes the error template and calls Response.End. On success the sale
 * is signed and stamped through the SDK, stored, turned into a PDF and optionally emailed.
 * RemoveDigits and EscapaSql are string helpers for the series name and the SQL filters.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml;
using System.Data.SqlClient;
using Dramerel.eFact.SDK.Comun;
using Dramerel.eFact.SDK4.CFDI;
using NorbeRia.dbSAC;
using System.IO;
using System.Text.RegularExpressions;

namespace NorbeRia
{
    public partial class genera_cfdi_confirm : System.Web.UI.Page
    {
        /// <summary>
        /// Return URL for the error templates, set once the query-string parameters parse: the
        /// configured Location_Solicita or Location_Detalle page plus the URL-encoded SId and
        /// Clave. It stays empty when parsing fails.
        /// </summary>
        public string location ="";

        /// <summary>
        /// Runs before Page_LoadComplete in the page lifecycle, so the label shows this progress
        /// text unless the later steps replace it.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            LRespuesta.Text = "Generando factura electrónica...";
        }

        /// <summary>
        /// All the invoice work happens here, after the Load events of the page and its controls.
        /// Many failure paths call Response.End, which stops the request by raising
        /// ThreadAbortException. Enclosing catch blocks see that exception, which is why several of
        /// them test MyErrProc before writing a second error.
        /// </summary>
        protected void Page_LoadComplete(object sender, EventArgs e)
        {
            // HTML error templates with placeholders filled in as data becomes known: %Empresa%,
            // %StyleHR%, %Location%, %Boleto%, %Correo% and finally %Error%. If an error happens
            // before a value is read, the page shows that placeholder unreplaced. The Regenera
            // variant is used when a PDF is rebuilt for an existing folio.
            string AvisoError = Globales.AvisoErrorConfirm.ToString();
            string AvisoErrorRegenera = Globales.AvisoErrorConfirmRegenera.ToString();

            try
            {
                StrWrite log = new StrWrite();
                Globales mypag = new Globales();


                dbSAC.Conexion sac_conexion = new dbSAC.Conexion();
                string sid = Request.QueryString["SId"];
                string opciones = Request.QueryString["Folio"];
                string clave = Request.QueryString["Clave"];
                string tipo_r = Request.QueryString["Tipo"];

                AvisoError = AvisoError.Replace("%Empresa%", Globales.NombreEmpresa);
                AvisoError = AvisoError.Replace("%StyleHR%", Globales.StyleHR);
                AvisoErrorRegenera = AvisoErrorRegenera.Replace("%Empresa%", Globales.NombreEmpresa);
                AvisoErrorRegenera = AvisoErrorRegenera.Replace("%StyleHR%", Globales.StyleHR);

                // The log file path is the DirectorioDefault setting followed by Globales.R. The
                // DirTemporal folder is used again at the end to delete the temporary XSL.
                string MyPathLogRegresa = Globales.R;
                string DirTemporal = System.Configuration.ConfigurationManager.AppSettings["DirectorioDefault"];
                MyPathLogRegresa = DirTemporal + MyPathLogRegresa;

                log.WriteStr(sid + ".-----------------------------------------------------------INI", MyPathLogRegresa);
                log.WriteStr(sid + ".Proceso Inicializado genera_cfdi.aspx. SesionId:" + sid + " Folio Documento:" + opciones, MyPathLogRegresa);

                string MyVersion = Globales.Version.ToString();
                log.WriteStr(sid + ".Version: " + MyVersion + ", CFDI: 4.0", MyPathLogRegresa);
                LVersion.Text = MyVersion;

                string MyOficina = "";
                string MySerieInput = "";
                string MyRfcReceptor = "";
                string MyAno = "";
                string MyMes = "";
                string MyDia = "";
                string MyTDocumento = "";
                string MyTLetra = "";
                string MyVendedorVenta = "";
                string MyReferencia = "";
                string MyComentario = "";
                string MyReceptor = "";
                string MyFecha = "";
                string MyEmisorTel = "";
                string MyEmisorTel1 = "";
                string MyEmisorEmail = "";
                string MyEmisorEmail1 = "";
                string MyContacto = "";
                string MyContacto1 = "";
                string MyReceptorTel = "";
                string MyReceptorEmail = "";
                string MyEmisorSerieF = "";
                string MyMailServer = "";
                string MyCorreoOrigenFacturacion = "";
                string MyNombreEmpresa = "";
                string MyAsunto = "";
                string MyCorreoCopiaFacturacion = "";
                string MyMailPasswordSMTP = "";
                string MyTextoAsuntoCorreo = "";
                string MyLugarExpedicion = "";
                string MyNombreArchivoCFD = "";
                string MySerieCFD = "";
                string MyOficinaV = "";
                string MySerieV = "";
                string MyTransaccionV = "";
                string MyCajaV = "";
                string MyVendedorV = "";
                string MyIdOperacion = "";
                string MyCFDDirectorio = "";
                string MyCFDCertificado = "";
                string MyCFDLlavePrivada = "";
                string MyCFDCertificadoPass = "";
                string MyPathLog_Folio = "";
                string MyNombreXsl = "";
                string MyUUID = "";
                string MySello = "";
                string MyNoCertificado = "";
                string MyFechaTimbre = "";
                string MyNoCertificadoSAT = "";
                string MySelloSAT = "";
                string MyCadenaOriginal = "";
                string AnoG = "";
                string MesG = "";
                string Myemisordir1 = "";
                string Myemisordir2 = "";
                string Myemisordir3 = "";
                string Myemisordir4 = "";
                string MyEntregaDirEmisorCta = "";
                string MyNumCtaPago = "";
                string Myreceptordir1 = "";
                string Myreceptordir2 = "";
                string Myreceptordir3 = "";
                string Myreceptordir4 = "";
                string Myreceptordir5 = "";
                string MyReceptorCP = "";
                string MyTipoUsodeCFDI = "";
                string MyTipoFormaPago = "";
                string MyTipoMetododePago = "";
                string MyRegimenFiscal = "";
                int MyDiferenciaHoras = 0;

                decimal MyTotalsub = 0;
                decimal MyTotalDesc = 0;
                decimal MyTotalImp = 0;

                int Respuesta = 0;
                int MyFolioCFDI = 0;
                int CantExtras = 0;
                int MyMailServerPort = 0;
                int MyFolioSiguienteCFDI = 0;

                bool MyDirectorioFacElectronicaAgeMes = false;
                // Emailing is controlled only by the EnviarFactura app setting, and only the value
                // "1" turns it on. A missing or any other value skips sending in both the
                // regenerate path and the new-invoice path.
                bool MyEnviarFactura = (System.Configuration.ConfigurationManager.AppSettings["EnviarFactura"] == "1");
                bool MyParamTicket = false;
                bool MyLlaveMaestra = false;
                bool MyModoPrueba = false;
                DateTime MyDateTime;
                string MyXmlCFD = "";
                bool MyExisteIvaCero = false;
                bool MyErrProc = false;
                bool MyMailEnableSsl = false;

                // Folio is required. Without it the else branch shows "Datos del Documento vacios"
                // and nothing else runs.
                if (opciones != null)
                {
                    try
                    {
                        // Folio is "Oficina,SerieInput,Respuesta,RFC,SerieF". For example
                        // "01,01-2-345-1-7,0,A_AMP_B010101CD2,A" gives office "01", receptor RFC
                        // "A&B010101CD2" and emitter series "A". A short list raises
                        // IndexOutOfRangeException, and a non-numeric third part raises
                        // FormatException. Both are caught below.
                        string[] MyParametros = opciones.Split(',');
                        MyOficina = MyParametros[0];
                        MySerieInput = MyParametros[1];
                        Respuesta = Convert.ToInt32(MyParametros[2]);
                        // The RFC travels with "&" and "Ñ" encoded as _AMP_ and _N_ so the
                        // comma-separated query value survives. These two replacements restore the
                        // real characters.
                        MyRfcReceptor = MyParametros[3].Replace("_AMP_", "&");
                        MyRfcReceptor = MyRfcReceptor.Replace("_N_", "Ñ");
                        MyEmisorSerieF = MyParametros[4];


                        // SerieInput must have at least five dash-separated parts: office, series,
                        // transaction, till and seller of the sale. Together these five values are
                        // the key used by every sale table read and written below.
                        string[] MyIdo = MySerieInput.Split('-');
                        MyOficinaV = MyIdo[0].ToString();
                        MySerieV = MyIdo[1].ToString();
                        MyTransaccionV = MyIdo[2].ToString();
                        MyCajaV = MyIdo[3].ToString();
                        MyVendedorV = MyIdo[4].ToString();

                        log.WriteStr(sid + ".Tipo_R:" + tipo_r, MyPathLogRegresa);
                        // A Tipo of exactly "S" selects the Location_Solicita page. Any other
                        // value, including a missing one, selects Location_Detalle.
                        if (tipo_r == "S")
                        { location = System.Configuration.ConfigurationManager.AppSettings["Location_Solicita"]; }
                        else
                        { location = System.Configuration.ConfigurationManager.AppSettings["Location_Detalle"]; }
                        log.WriteStr(sid + ".location:" + location, MyPathLogRegresa);

                        // SId and Clave are URL-encoded so that characters such as & or spaces
                        // can't break the query string of the return link.
                        location = location + "?SId=" + HttpUtility.UrlEncode(sid) + "&Clave=" + HttpUtility.UrlEncode(clave);
                        AvisoError = AvisoError.Replace("%Location%", location);
                        AvisoErrorRegenera = AvisoErrorRegenera.Replace("%Location%", location);
                    }
                    catch (Exception exop)
                    {
                        log.WriteStr(sid + ".No se tienen los parametros necesarios para el proceso.." + exop.Message, MyPathLogRegresa);
                        log.WriteStr(sid + "Parámetros: " + opciones, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "No se tienen los parametros necesarios para el proceso.." + exop.Message));
                        Response.End();
                    }

                    /////////////////////CONEXIÓN/////////////////////////////
                    sac_conexion.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);

                    SqlConnection cnx_venta = new SqlConnection(sac_conexion.MiConeccionS2);
                    SqlConnection cnx_seguir = new SqlConnection(sac_conexion.MiConeccionS2);
                    // The anonymous method captures the variables, not the objects. It therefore
                    // disposes whatever cnx_venta and cnx_seguir refer to when the page unloads,
                    // including the connections assigned again inside the else branch.
                    Unload += delegate { cnx_venta.Dispose(); cnx_seguir.Dispose(); };

                    // A non-empty Error string from LeeBaseDeDatos is the only failure signal
                    // checked here. No exception is expected from that call.
                    if (sac_conexion.Error != "")
                    {
                        log.WriteStr(sid + ".No se ha podido establecer el ODBC de la Base.", MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                        Response.End();
                    }
                    else
                    {
                        log.WriteStr(sid + "." + sac_conexion.BaseValor + " Base:" + Globales.BaseDeDatos, MyPathLogRegresa);

                        cnx_venta = new SqlConnection(sac_conexion.MiConeccionS2);
                        cnx_seguir = new SqlConnection(sac_conexion.MiConeccionS2);

                        // Two open connections are kept because the sale header and line readers
                        // receive both: cnx_venta as the main connection and cnx_seguir as a
                        // second one. Every other step uses only cnx_venta.
                        try
                        {
                            cnx_venta.ConnectionString = sac_conexion.MiConeccionS2;
                            cnx_venta.Open();

                            cnx_seguir.ConnectionString = sac_conexion.MiConeccionS2;
                            cnx_seguir.Open();
                        }
                        catch (Exception ex)
                        {
                            log.WriteStr(sid + ".No se ha podido establecer la conexión con el servidor." + ex.Message, MyPathLogRegresa);
                            Response.Write(AvisoError.Replace("%Error%", "No se ha podido establecer la conexión con el servidor." + ex.Message));

                            cnx_venta.Close();
                            cnx_venta.Dispose();

                            cnx_seguir.Close();
                            cnx_seguir.Dispose();

                            Response.End();
                        }
                    }



                    //////////////Clases//////////////////
                    Licencia MyLicencia = new Licencia();
                    CertificadoSelloDigital MyC = new CertificadoSelloDigital();

                    Comprobante MycfdiC = new Comprobante();
                    ComprobanteAddenda MycfdiCA = new ComprobanteAddenda();
                    ComprobanteEmisor MycfdiCE = new ComprobanteEmisor();
                    ComprobanteReceptor MycfdiCR = new ComprobanteReceptor();

                    Comprobante MyComprobante = null;

                    SACSesion MySacSesion = new SACSesion();
                    SACOficina MySacOficina = new SACOficina();
                    SACOficinaSerie MySacOficinaSerie = new SACOficinaSerie();

                    SACVtaC MySacVtaC = new SACVtaC();
                    SACVtaD MySacVtaD = new SACVtaD();
                    SACVtaCFD MySacVtaCFD = new SACVtaCFD();

                    SACParam MySacParam = new SACParam();
                    SACCliente MySacCliente = new SACCliente();
                    SACClienteE MySacClienteE = new SACClienteE();
                    SACLogOpH MySacLogOperacionH = new SACLogOpH();

                    Xml MyXml = new Xml();
                    PrintPdf MyPDF = new PrintPdf();

                    ExtraType[] MyAddenda = new ExtraType[99];
                    EspaciosBlanco MyEspBlanco = new EspaciosBlanco();



                    try
                    {
                        // A false result, meaning no session row for SId, stops the page. So does
                        // an exception thrown while reading it.
                        if (!MySacSesion.LeeSesion(sid, cnx_venta))
                        {
                            Response.Write(AvisoError.Replace("%Error%", "No existe la sesion"));

                            cnx_venta.Close();
                            cnx_venta.Dispose();

                            Response.End();
                        }
                    }
                    catch (Exception exsesion)
                    {
                        Response.Write(AvisoError.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                        Response.Write(AvisoError.Replace("%Error%", "sacsesion.LeeSesion. " + exsesion.Message.ToString()));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }

                    //*****************************
                    //Obtiene la Versión del SAC.
                    //*****************************
                    try
                    {
                        // A failure while reading the database version is only logged. The invoice
                        // process continues without it.
                        mypag.LeeVersionBD(cnx_venta);
                        log.WriteStr(sid + ".Version: " + MyVersion + " DBVersionFecha:" + Globales.VersionBD, MyPathLogRegresa);
                    }
                    catch (Exception exv)
                    {
                        log.WriteStr(sid + ".Error. LeeVersionBD. " + exv.Message, MyPathLogRegresa);
                    }


                    // Parameters read here decide later branches. ParamTicket switches folio
                    // assignment, series name, file name and email subject to ticket mode.
                    // LlaveMaestra switches the license data, and DirectorioFacElectronicaAgeMes
                    // adds year and month folders.
                    MySacParam.LeeParametros(cnx_venta);
                    if (MySacParam.Error == "")
                    {
                        MyDirectorioFacElectronicaAgeMes = MySacParam.DirectorioFacElectronicaAgeMes;
                        MyMailServer = MySacParam.MailServer;
                        MyMailServerPort = MySacParam.MailServerPort;
                        MyParamTicket = MySacParam.ParamTicket;
                        MyLlaveMaestra = MySacParam.LlaveMaestra;
                    }
                    else
                    {
                        log.WriteStr(sid + ".Error al Leer los parámetros." + MySacParam.Error, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", MySacParam.Error));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }


                    //*************************
                    //Lee Venta
                    //*************************
                    try
                    {
                        // Loads the sale header for the five-part key. Its Error property, not an
                        // exception, reports a missing or unreadable sale, and the else branch
                        // below handles that.
                        MySacVtaC.LeeVtaC(MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, cnx_venta, cnx_seguir);

                        log.WriteStr(sid + ".Ticket:" + MySacVtaC.AuxVta1, MyPathLogRegresa);

                        if (MySacVtaC.Error == "")
                        {
                            // "I" is the CFDI income voucher type. The voucher date starts as the
                            // sale's FechaFactura and may be shifted later by the series hour
                            // offset.
                            MycfdiC.TipoDeComprobante = "I";
                            mypag.LeeFechaEmision(cnx_venta);

                            DateTime FechaF;
                            FechaF = MySacVtaC.FechaFactura;

                            FechaF = FechaF.Subtract(new TimeSpan(0, 0, 0));
                            MycfdiC.Fecha = FechaF;

                            // Month and day are zero-padded. For example, a date in month 3 on day
                            // 7 gives MyMes "03" and MyDia "07". These strings form the file-name
                            // suffix and the output subfolder. Because they are taken before the
                            // hour shift, the file name follows the unshifted date.
                            AnoG = MycfdiC.Fecha.Year.ToString();
                            MesG = MycfdiC.Fecha.Month.ToString().PadLeft(2, '0');

                            MyAno = MycfdiC.Fecha.Year.ToString();
                            MyMes = MycfdiC.Fecha.Month.ToString();
                            if (MyMes.Length == 1) MyMes = "0" + MyMes;
                            MyDia = MycfdiC.Fecha.Day.ToString();
                            if (MyDia.Length == 1) MyDia = "0" + MyDia;

                            MycfdiC.CondicionesDePago = MySacVtaC.CondicionesDePago;
                            MycfdiC.MetodoPago = MySacVtaC.MetododePago;

                            if (MySacVtaC.NumCtaPago != "")
                                MyNumCtaPago = MySacVtaC.NumCtaPago;

                            MycfdiC.SubTotal = MySacVtaC.SubTotal;
                            MycfdiC.Total = MySacVtaC.Total;
                            // The tax total is copied only when the sale marks it as present. The
                            // Specified flag is copied in both cases, so the serializer leaves the
                            // attribute out when the sale has no transferred taxes.
                            if (MySacVtaC.TotalImpuestosTrasladadosSpecified)
                            {
                                MycfdiC.Impuestos.TotalImpuestosTrasladados = MySacVtaC.TotalImpuestosTrasladados;

                            }
                            MycfdiC.Impuestos.TotalImpuestosTrasladadosSpecified = MySacVtaC.TotalImpuestosTrasladadosSpecified;
                            MycfdiC.Impuestos.TotalImpuestosRetenidosSpecified = false;

                            MycfdiC.Descuento = MySacVtaC.Descuento;
                            MycfdiC.DescuentoSpecified = MySacVtaC.DescuentoSpecified;

                            MycfdiC.Moneda = MySacVtaC.Moneda;

                            MycfdiC.TipoCambio = MySacVtaC.TipoCambio;
                            // The exchange rate is emitted only when it is above 1. For example, a
                            // rate of 1 leaves it out of the XML, while 17.25 includes it.
                            MycfdiC.TipoCambioSpecified = (MycfdiC.TipoCambio > 1);
                            // NumFac is the invoice number already stored on the sale. Zero means
                            // none is assigned yet, which triggers the folio assignment further
                            // down.
                            MyFolioCFDI = MySacVtaC.NumFac;
                            MycfdiC.FormaPago = MySacVtaC.FormaPago;

                            MyTDocumento = "FACTURA";
                            MyTLetra = MySacVtaC.TolandeTro;
                            MyVendedorVenta = MySacVtaC.Vendedor;
                            MyReferencia = MySacVtaC.Referencia;
                            MyComentario = MySacVtaC.Comentario;

                            MyIdOperacion = MySacVtaC.AuxVta1;
                            MyReceptor = MySacVtaC.Cliente;
                            MyFecha = MySacVtaC.FechaVtaC;

                            // Once the sale is known, its ticket number AuxVta1 fills the %Boleto%
                            // placeholder in both error templates.
                            AvisoError = AvisoError.Replace("%Boleto%", MyIdOperacion);
                            AvisoErrorRegenera = AvisoErrorRegenera.Replace("%Boleto%", MyIdOperacion);

                            //**********************
                            //Lee Conceptos
                            //**********************
                            try
                            {
                                // LeeConceptos builds the line items and, as side effects, fills
                                // the per-rate subtotals, bases, IEPS percentages, totals and the
                                // ExisteIvaCero flag of MySacVtaD. LeeImpuestos below reads those
                                // values.
                                MycfdiC.Conceptos = MySacVtaD.LeeConceptos(MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, Globales.TipoIva, cnx_venta, cnx_seguir);

                                MyExisteIvaCero = MySacVtaD.ExisteIvaCero;
                            }
                            catch (Exception exventad)
                            {
                                log.WriteStr(sid + ".Error al leer los conceptos de la Factura - SACVtaD." + exventad.Message, MyPathLogRegresa);

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                            }


                            try
                            {
                                // The tax breakdown is built when any of three conditions holds:
                                // the sale has transferred taxes, some line is at zero IVA, or an
                                // IVA-exempt base exists. The single | evaluates all three
                                // operands, but only the result matters.
                                if (MycfdiC.Impuestos.TotalImpuestosTrasladadosSpecified | MyExisteIvaCero | MySacVtaD.BaseIvaExento > 0)
                                {
                                    MycfdiC.Impuestos.Traslados = MySacVtaD.LeeImpuestos(MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV,
                                                                                         MySacVtaD.PorcIEPS01, MySacVtaD.PorcIEPS02, MySacVtaD.PorcIEPS03, MySacVtaD.PorcIEPS04, MySacVtaD.PorcIEPS05,
                                                                                         MySacVtaD.SubTotalIva16, MySacVtaD.SubTotalIEPS01, MySacVtaD.SubTotalIEPS02,
                                                                                         MySacVtaD.SubTotalIEPS03, MySacVtaD.SubTotalIEPS04, MySacVtaD.SubTotalIEPS05,
                                                                                         MyExisteIvaCero, MySacVtaD.SubTotalIvaCero, MySacVtaD.SubTotalIva8,
                                                                                            MySacVtaD.BaseIva16, MySacVtaD.BaseIEPS01, MySacVtaD.BaseIEPS02, MySacVtaD.BaseIEPS03, MySacVtaD.BaseIEPS04,
                                                                                            MySacVtaD.BaseIEPS05, MySacVtaD.BaseIva8, MySacVtaD.BaseIvaCero, MySacVtaD.BaseIvaExento, cnx_venta);
                                }
                            }
                            catch (Exception exventai)
                            {
                                log.WriteStr(sid + ".Error al leer los impuestos de la Factura - SACVtaD." + exventai.Message, MyPathLogRegresa);

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                            }

                            // Totals summed from the lines. Below they are compared with the
                            // header totals and, when non-zero, take precedence.
                            MyTotalsub = MySacVtaD.TotalSubtotal;
                            MyTotalDesc = MySacVtaD.TotalDescuento;
                            MyTotalImp = MySacVtaD.TotalImpuestoTrasladado;
                            // Errors from LeeConceptos and LeeImpuestos are reported through
                            // ErrorC and ErrorI rather than exceptions. Either one stops the page.
                            if (MySacVtaD.ErrorC != "" || MySacVtaD.ErrorI != "")
                            {
                                log.WriteStr(sid + "." + MySacVtaD.ErrorC, MyPathLogRegresa);
                                log.WriteStr(sid + "." + MySacVtaD.ErrorI, MyPathLogRegresa);

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                            }
                        }
                        else
                        {
                            log.WriteStr(sid + "." + MySacVtaC.Error, MyPathLogRegresa);
                            Response.Write(AvisoError.Replace("%Error%", "Error al leer la información de la venta." + MySacVtaC.Error));

                            cnx_venta.Close();
                            cnx_venta.Dispose();

                            Response.End();
                        }
                    }
                    catch (Exception exventac)
                    {
                        Response.Write(AvisoError.Replace("%Error%", "Error al leer los datos generales de la Factura - SACVtaC." + exventac.Message));
                        log.WriteStr(sid + ".Error al leer los datos generales de la Factura - SACVtaC." + exventac.Message, MyPathLogRegresa);

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }


                    // When the line totals disagree with the header, the voucher takes the line
                    // totals rounded to two decimals, away from zero. No reconciliation happens
                    // when the line subtotal is zero.
                    if (MyTotalsub > 0)
                    {
                        if (MycfdiC.SubTotal != MyTotalsub || MycfdiC.Impuestos.TotalImpuestosTrasladados != MyTotalImp || MycfdiC.Total != MyTotalsub - MyTotalDesc + MyTotalImp || MycfdiC.Descuento != MyTotalDesc)
                        {
                            MycfdiC.SubTotal = Math.Round(MyTotalsub, 2, MidpointRounding.AwayFromZero);
                            MycfdiC.Descuento = Math.Round(MyTotalDesc, 2, MidpointRounding.AwayFromZero);
                            MycfdiC.DescuentoSpecified = (MyTotalDesc > 0);
                            MycfdiC.Impuestos.TotalImpuestosTrasladados = Math.Round(MyTotalImp, 2, MidpointRounding.AwayFromZero);
                            MycfdiC.Impuestos.TotalImpuestosTrasladadosSpecified = (MyTotalImp > 0);
                            MycfdiC.Total = MyTotalsub - MyTotalDesc + MyTotalImp;
                            // The total is rebuilt from the already-rounded parts so that SubTotal
                            // − Descuento + Impuestos equals Total exactly. For example, 100.004 −
                            // 10.005 + 14.404 rounds to 100.00 − 10.01 + 14.40 = 104.39. The
                            // unrounded sum would give 104.40.
                            MycfdiC.Total = Math.Round(MycfdiC.SubTotal - MycfdiC.Descuento + MycfdiC.Impuestos.TotalImpuestosTrasladados, 2);
                        }

                    }


                    // With only zero-rate IVA, the transferred total is forced to be emitted as 0
                    // instead of being left out.
                    if (MyExisteIvaCero && MycfdiC.Impuestos.TotalImpuestosTrasladados == 0)
                    {
                        MycfdiC.Impuestos.TotalImpuestosTrasladados = 0;
                        MycfdiC.Impuestos.TotalImpuestosTrasladadosSpecified = true;
                    }


                    MyAddenda[CantExtras] = new ExtraType();
                    MyAddenda[CantExtras].atributo = "TipoDocumento";
                    MyAddenda[CantExtras].valor = MyTDocumento;
                    CantExtras++;
                    //--
                    MyAddenda[CantExtras] = new ExtraType();
                    MyAddenda[CantExtras].atributo = "TolandeTro";
                    MyAddenda[CantExtras].valor = MyTLetra;
                    CantExtras++;

                    MyAddenda[CantExtras] = new ExtraType();
                    MyAddenda[CantExtras].atributo = "Vendedor";
                    MyAddenda[CantExtras].valor = MyVendedorVenta;
                    CantExtras++;

                    MyAddenda[CantExtras] = new ExtraType();
                    MyAddenda[CantExtras].atributo = "Referencia";
                    MyAddenda[CantExtras].valor = MyReferencia;
                    CantExtras++;

                    MyAddenda[CantExtras] = new ExtraType();
                    MyAddenda[CantExtras].atributo = "Comentario";
                    MyAddenda[CantExtras].valor = MyComentario;
                    CantExtras++;


                    //**********************
                    //Oficina
                    //**********************
                    try
                    {
                        // Office data provides the SMTP sender account, password, display name,
                        // copy address, body text, place of issue and SSL flag. All of these are
                        // used only when emailing the invoice.
                        MySacOficina.LeeOficina(MyOficina, cnx_venta);
                        if (MySacOficina.Error == "")
                        {
                            MyCorreoOrigenFacturacion = MySacOficina.CorreoFactElect;
                            MyMailPasswordSMTP = MySacOficina.PasswordCorreoFactElect;
                            MyNombreEmpresa = MySacOficina.NombreFactElect;
                            MyCorreoCopiaFacturacion = MySacOficina.CorreoCopiaFactElect;
                            MyTextoAsuntoCorreo = MySacOficina.TextoFactElect;
                            MyLugarExpedicion = MySacOficina.LugarExpedicion;
                            MyMailEnableSsl = MySacOficina.MailEnableSsl;
                        }
                        else
                        {
                            log.WriteStr(sid + ".Error al leer los datos de la Oficina." + MySacOficina.Error, MyPathLogRegresa);
                            Response.Write(AvisoError.Replace("%Error%", "Error al leer los datos de la Oficina." + MySacOficina.Error));

                            cnx_venta.Close();
                            cnx_venta.Dispose();

                            Response.End();
                        }
                    }
                    catch (Exception exvtao)
                    {
                        log.WriteStr(sid + ".Error al leer los datos de la Oficina." + exvtao.Message, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "sacoficina.LeeOficina. Error al leer los datos de la Oficina."));
                        Response.Write(AvisoError.Replace("%Error%", "sacoficina.LeeOficina. " + exvtao.Message));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();

                    }

                    //*********************
                    //SiguienteFolio
                    //*********************
                    try
                    {
                        // A folio is assigned only when the sale has none yet.
                        // SiguienteFolioParamTicket and SiguienteFolio take the same key. A
                        // returned zero is treated as failure, with the series object's Error as
                        // the message.
                        if (MyFolioCFDI == 0)
                        {
                            log.WriteStr(sid + ".Siguiente Folio." + MyOficina + "-" + MyEmisorSerieF + "-" + MyOficinaV + "-" + MySerieV + "-" + MyTransaccionV + "-" + MyCajaV + "-" + MyVendedorV, MyPathLogRegresa);

                            if (MyParamTicket)
                            {
                                MyFolioCFDI = MySacOficinaSerie.SiguienteFolioParamTicket(MyOficina, MyEmisorSerieF, MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, cnx_venta);
                            }
                            else { MyFolioCFDI = MySacOficinaSerie.SiguienteFolio(MyOficina, MyEmisorSerieF, MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, cnx_venta); }



                            if (MyFolioCFDI == 0)
                            {
                                log.WriteStr(sid + ".Error al asignar siguiente folio.", MyPathLogRegresa);
                                Response.Write(AvisoError.Replace("%Error%", "Error al asignar siguiente folio." + MySacOficinaSerie.Error));

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                                log.WriteStr("5", MyPathLogRegresa);
                            }
                        }

                        // The email subject depends on the mode. Ticket mode appends the ticket
                        // number; otherwise it appends series and folio, for example "… Factura:
                        // A125".
                        if (MyParamTicket)
                        {
                            MyAsunto = MySacOficina.AsuntoFactElect + " Ticket: " + MyIdOperacion;

                        }
                        else
                        {
                            MyAsunto = MySacOficina.AsuntoFactElect + " Factura: " + MyEmisorSerieF + MyFolioCFDI.ToString();
                        }


                    }

                    catch (Exception exofolio)
                    {
                        log.WriteStr(sid + ".Error al asignar siguiente folio." + exofolio.Message, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. Error al asignar siguiente folio."));
                        Response.Write(AvisoError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. " + exofolio.Message));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }


                    try
                    {
                        // Reads the series' next CFDI folio counter. Besides LeeSeries, it is
                        // compared with the license's FolioFinal to detect exhausted folios before
                        // stamping.
                        MyFolioSiguienteCFDI = MySacOficinaSerie.SiguienteFolioCFDI(MyOficina, MyEmisorSerieF, cnx_venta);
                        if (MySacOficinaSerie.Error != "")
                        {
                            log.WriteStr(sid + ".Error al leer siguiente folio cfdi.", MyPathLogRegresa);
                            Response.Write(AvisoError.Replace("%Error%", "Error al leer siguiente folio cfdi." + MySacOficinaSerie.Error));

                            cnx_venta.Close();
                            cnx_venta.Dispose();

                            Response.End();
                            log.WriteStr("5", MyPathLogRegresa);
                        }

                    }
                    catch (Exception exofolio)
                    {
                        log.WriteStr(sid + ".Error al leer siguiente folio cfdi." + exofolio.Message, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. Error al asignar siguiente folio."));
                        Response.Write(AvisoError.Replace("%Error%", "sacoficinaserie.SiguienteFolio. " + exofolio.Message));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }


                    try
                    {
                        // Looks for an existing CFDI record for this sale. ExisteFolio decides
                        // below whether only the PDF is rebuilt or a new voucher is signed and
                        // stamped.
                        MySacVtaCFD.LeeVtaCFD(MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, cnx_venta);
                        if (MySacVtaCFD.Error != "")
                        {
                            log.WriteStr(sid + ".Error al leer Folio existe." + MySacVtaCFD.Error, MyPathLogRegresa);
                            Response.Write(AvisoError.Replace("%Error%", MySacVtaCFD.Error));

                            cnx_venta.Close();
                            cnx_venta.Dispose();

                            Response.End();
                        }

                        // The stored series may carry the office prefix, as written in ticket
                        // mode. Removing the office code recovers the emitter series. For example,
                        // office "01" and SerieCFD "01A" give "A". Replace removes every
                        // occurrence of the office code, not only a leading one.
                        if (MySacVtaCFD.ExisteFolio)
                        { MyEmisorSerieF = MySacVtaCFD.SerieCFD.Replace(MyOficina, ""); }
                    }
                    catch (Exception exsacvtacfd)
                    {
                        log.WriteStr(sid + ".Error al leer la Venta." + exsacvtacfd.Message, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "sacvtacfd.LeeVtaCFD. Error al obtener Folio Electónico Existente"));
                        Response.Write(AvisoError.Replace("%Error%", "sacvtacfd.LeeVtaCFD. " + exsacvtacfd.Message));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }


                    /////////////////////////////////////////////
                    /////////////////////////////////////////////
                    try
                    {
                        log.WriteStr(sid + ".Oficina:" + MyOficina + ",Serie:" + MyEmisorSerieF + ",Factura:" + MyFolioCFDI.ToString() + ",FolioCFDI:" + MyFolioSiguienteCFDI.ToString(), MyPathLogRegresa);
                        // Loads emitter identity, addresses, certificate file names, output
                        // folder, XSL name, PAC credentials, folio range, test mode and hour
                        // offset for the office and series. The next CFDI folio is passed in.
                        MySacOficinaSerie.LeeSeries(MyOficina, MyEmisorSerieF, MyFolioSiguienteCFDI, cnx_venta, cnx_seguir);
                        if (MySacOficinaSerie.Error == "")
                        {
                            MycfdiCE.Rfc = MySacOficinaSerie.RFC;
                            MycfdiCE.Nombre = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Emisor);

                            Myemisordir1 = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Calle);
                            // "&#160;" is the HTML numeric entity for a non-breaking space. It is
                            // kept as literal text in the address string passed to the PDF
                            // builder.
                            if (MySacOficinaSerie.NumExterior != "") Myemisordir1 += "&#160;# " + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.NumExterior);
                            if (MySacOficinaSerie.NumInterior != "") Myemisordir1 += ", " + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.NumInterior);

                            if (MySacOficinaSerie.Colonia != "") Myemisordir2 = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Colonia);

                            Myemisordir3 = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Ciudad);
                            Myemisordir3 += "," + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Estado);

                            Myemisordir4 = "C.P. " + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.CP);

                            MyEmisorTel = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Telefono);
                            MyEmisorEmail = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Email);
                            MyContacto = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Web);


                            // Builds a second emitter address over several lines, separated by
                            // CRLF. Street and numbers come first, then colony and postal code,
                            // then municipality, city, state and country separated by commas.
                            MyEntregaDirEmisorCta = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Calle1);
                            if (MySacOficinaSerie.NumExterior1 != "") MyEntregaDirEmisorCta += " " + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.NumExterior1);
                            if (MySacOficinaSerie.NumInterior1 != "") MyEntregaDirEmisorCta += " " + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.NumInterior1);
                            if (MySacOficinaSerie.Colonia1 != "") MyEntregaDirEmisorCta += "\r\n" + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Colonia1);
                            MyEntregaDirEmisorCta += " " + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.CP1);
                            MyEntregaDirEmisorCta += "\r\n" + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Municipio1);
                            MyEntregaDirEmisorCta += "," + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Ciudad1);
                            MyEntregaDirEmisorCta += "," + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Estado1);
                            MyEntregaDirEmisorCta += "," + MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Pais1);

                            MyEmisorTel1 = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Telefono1);
                            MyEmisorEmail1 = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Email1);
                            MyContacto1 = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.Web1);

                            MycfdiC.LugarExpedicion = MyEspBlanco.QuitaEspaciosBlanco(MySacOficinaSerie.LugarExpedicion);

                            MycfdiCE.RegimenFiscal = MySacOficinaSerie.RegimenFiscal;

                            MyCFDDirectorio = MySacOficinaSerie.CFDDirectorio;
                            MyCFDCertificado = MySacOficinaSerie.CFDCertificado;
                            MyCFDLlavePrivada = MySacOficinaSerie.CFDLlavePrivada;
                            MyCFDCertificadoPass = MySacOficinaSerie.CFDCertificadoPass;

                            // With year/month folders enabled, output goes to
                            // CFDFolderSalida\\year\\MM\\. For example, a March voucher goes under
                            // ...\\03\\. CreateDirectory does nothing when the folder already
                            // exists. CFDFolderSalida must end with a path separator for this
                            // concatenation to form a valid path.
                            if (MyDirectorioFacElectronicaAgeMes)
                            {
                                MyPathLog_Folio = MySacOficinaSerie.CFDFolderSalida + AnoG + "\\" + MesG + "\\";
                                System.IO.Directory.CreateDirectory(MyPathLog_Folio);
                            }
                            else
                            { MyPathLog_Folio = MySacOficinaSerie.CFDFolderSalida; }

                            MyNombreXsl = MySacOficinaSerie.NombreXsl;

                            //Empresa
                            if (MyLlaveMaestra)
                            {
                                MyLicencia.RFC = "<RFC_LLAVE_MAESTRA>";
                                MyLicencia.Serie = MyEmisorSerieF;
                                MyLicencia.FolioInicial = (long)MySacOficinaSerie.FolioInicial;
                                MyLicencia.FolioFinal = (long)MySacOficinaSerie.FolioFinal;
                                MyLicencia.ClaveLicenciaSDK = "<CLAVE_LICENCIA_SDK>";
                                MyLicencia.PACUsuario = MySacOficinaSerie.PACUsuario;
                                MyLicencia.PACContraseña = MySacOficinaSerie.PACContraseña;
                            }
                            else
                            {
                                MyLicencia.RFC = MySacOficinaSerie.RFC;
                                MyLicencia.Serie = MyEmisorSerieF;
                                MyLicencia.FolioInicial = (long)MySacOficinaSerie.FolioInicial;
                                MyLicencia.FolioFinal = (long)MySacOficinaSerie.FolioFinal;
                                MyLicencia.ClaveLicenciaSDK = MySacOficinaSerie.CFDLicencia;
                                MyLicencia.PACUsuario = MySacOficinaSerie.PACUsuario;
                                MyLicencia.PACContraseña = MySacOficinaSerie.PACContraseña;
                            }

                            MyModoPrueba = MySacOficinaSerie.ModoPrueba;
                            LAvisoF.Text = MySacOficinaSerie.Aviso;
                            MyDiferenciaHoras = MySacOficinaSerie.DiferenciaHoras;
                            // A non-zero DiferenciaHoras shifts the voucher time. For example, −1
                            // turns 10:00 into 09:00. The shift can change the calendar date of
                            // the voucher but not the file name built from MyAno, MyMes and MyDia.
                            if (Math.Abs(MyDiferenciaHoras) > 0)
                            {
                                MycfdiC.Fecha = MycfdiC.Fecha.AddHours(MyDiferenciaHoras);
                            }

                            log.WriteStr(sid + ".Modo Pruebas:" + MyModoPrueba.ToString(), MyPathLogRegresa);
                        }
                        else
                        {
                            log.WriteStr(sid + ".Error al leer la Serie." + MySacOficinaSerie.Error, MyPathLogRegresa);
                            Response.Write(AvisoError.Replace("%Error%", MySacOficinaSerie.Error));

                            cnx_venta.Close();
                            cnx_venta.Dispose();

                            Response.End();
                        }
                    }
                    catch (Exception exofs1)
                    {
                        log.WriteStr(sid + ".Error al leer la Serie." + exofs1.Message, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "sacoficinaserie.LeeSeries. Error al leer la Serie"));
                        Response.Write(AvisoError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + MySacOficinaSerie.Error));
                        Response.Write(AvisoError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + exofs1.Message));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }

                    try
                    {
                        // A missing certificate folder is only logged here. It matters in the
                        // condition below, which skips loading the certificate when the folder is
                        // missing.
                        bool ExisteDir = System.IO.Directory.Exists(MyCFDDirectorio);
                        if (!(ExisteDir))
                        { log.WriteStr(sid + ".No existen la Ruta:" + MyCFDDirectorio, MyPathLogRegresa); }

                        // When the license is invalid, its fields are logged. The PAC password and
                        // SDK key are written as asterisks, not as their values.
                        if (MyLicencia.EsValida())
                        { log.WriteStr(sid + ".Licencia Válida", MyPathLogRegresa); }
                        else
                        {
                            log.WriteStr(sid + ".Licencia Inválida", MyPathLogRegresa);

                            log.WriteStr(sid + ". " + MyLicencia.RFC, MyPathLogRegresa);
                            log.WriteStr(sid + ". " + MyLicencia.Serie, MyPathLogRegresa);
                            log.WriteStr(sid + ". " + MyLicencia.FolioInicial.ToString(), MyPathLogRegresa);
                            log.WriteStr(sid + ". " + MyLicencia.FolioFinal.ToString(), MyPathLogRegresa);
                            log.WriteStr(sid + ". " + "********", MyPathLogRegresa);
                            log.WriteStr(sid + ". " + MyLicencia.PACUsuario, MyPathLogRegresa);
                            log.WriteStr(sid + ". " + "********", MyPathLogRegresa);

                        }

                        // Certificate and key paths are the folder concatenated with the file
                        // names, so CFDDirectorio must end with a separator. A load failure, such
                        // as a wrong password or missing file, stops the page.
                        if ((MyCFDDirectorio != "") & (ExisteDir) && (MyLicencia.EsValida()))
                        {
                            try
                            {
                                MyC = CertificadoSelloDigital.CargarDesdeArchivo(MyCFDDirectorio + MyCFDCertificado, MyCFDDirectorio + MyCFDLlavePrivada, MyCFDCertificadoPass);
                            }
                            catch (Exception exsacenc)
                            {
                                log.WriteStr(sid + ".Fact. Certificado:", MyPathLogRegresa);
                                log.WriteStr(sid + ".CFDCertificado:" + MyCFDDirectorio + MyCFDCertificado, MyPathLogRegresa);
                                log.WriteStr(sid + ".CFDLlavePrivada:" + MyCFDDirectorio + MyCFDLlavePrivada, MyPathLogRegresa);
                                log.WriteStr(sid + ".CFDCertificadoPass:" + "********", MyPathLogRegresa);
                                log.WriteStr(sid + ".Error al Leer el Certificado." + exsacenc.Message, MyPathLogRegresa);

                                Response.Write(AvisoError.Replace("%Error%", "Error al Leer el Certificado"));
                                Response.Write(AvisoError.Replace("%Error%", "Error de certificado emisor." + MySacCliente.Error));

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                            }
                        }
                        else
                        {
                            log.WriteStr(sid + ".No existen los datos del Certificado para generar El Sello Digital", MyPathLogRegresa);

                            log.WriteStr(sid + "." + MyCFDDirectorio + MyCFDCertificado, MyPathLogRegresa);
                            log.WriteStr(MycfdiCE.Rfc, MyPathLogRegresa);
                            log.WriteStr(MyCFDDirectorio, MyPathLogRegresa);
                            log.WriteStr(MyCFDCertificado, MyPathLogRegresa);
                            log.WriteStr(MyCFDLlavePrivada, MyPathLogRegresa);
                            log.WriteStr("********", MyPathLogRegresa);
                            log.WriteStr(MyPathLog_Folio, MyPathLogRegresa);

                            log.WriteStr(MyLicencia.Serie, MyPathLogRegresa);
                            log.WriteStr(MyLicencia.FolioInicial.ToString(), MyPathLogRegresa);
                            log.WriteStr(MyLicencia.FolioFinal.ToString(), MyPathLogRegresa);
                            log.WriteStr("********", MyPathLogRegresa);
                            log.WriteStr(MyLicencia.PACUsuario, MyPathLogRegresa);
                            log.WriteStr("********", MyPathLogRegresa);

                            cnx_venta.Close();
                            cnx_venta.Dispose();
                        }

                    }
                    catch (Exception exc)
                    {
                        log.WriteStr(sid + ".Error al leer la Licencia." + exc.Message, MyPathLogRegresa);

                        Response.Write(AvisoError.Replace("%Error%", "Error al leer el Certificado."));
                        Response.Write(AvisoError.Replace("%Error%", exc.Message));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }

                    //////////////////---Receptor---/////////////////////
                    try
                    {
                        // The customer is looked up by the sale's customer code and the RFC from
                        // the query string. The receptor RFC in the voucher comes from the query
                        // string, not from the customer record.
                        MySacCliente.LeeCliente(MyReceptor, MyRfcReceptor, cnx_venta);
                        if (MySacCliente.Error == "")
                        {
                            MycfdiCR.Nombre = MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.Nombre);
                            MycfdiCR.Rfc = MyEspBlanco.QuitaEspaciosBlanco(MyRfcReceptor);
                            MycfdiCR.UsoCFDI = MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.UsoCFDI);

                            //Complemento cfdi 4.0
                            MycfdiCR.DomicilioFiscalReceptor = MySacCliente.CP;
                            MycfdiCR.RegimenFiscalReceptor = MySacCliente.RegimenFiscal;
                            //----------------------

                            Myreceptordir1 = MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.Calle);
                            if (MySacCliente.NumExterior != "") Myreceptordir1 += "&#160;#" + MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.NumExterior);
                            if (MySacCliente.NumInterior != "") Myreceptordir1 += ", " + MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.NumInterior);

                            if (MySacCliente.Colonia != "") Myreceptordir2 = MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.Colonia);

                            if (MySacCliente.Ciudad != "") Myreceptordir3 = MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.Ciudad);
                            if (MySacCliente.Delegacion != "") Myreceptordir3 += "," + MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.Delegacion);

                            Myreceptordir4 = MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.Estado);
                            Myreceptordir5 = MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.Pais);

                            MyReceptorCP = MyEspBlanco.QuitaEspaciosBlanco(MySacCliente.CP);

                            MyReceptorTel = MySacCliente.Telefono;
                            MyReceptorEmail = MySacCliente.Email;

                            // The customer's email fills %Correo% in both templates. It is also
                            // the address the invoice is sent to.
                            AvisoError = AvisoError.Replace("%Correo%", MyReceptorEmail);
                            AvisoErrorRegenera = AvisoErrorRegenera.Replace("%Correo%", MyReceptorEmail);

                            log.WriteStr(sid + ".cfdiReceptor.Rfc:" + MycfdiCR.Rfc, MyPathLogRegresa);
                            log.WriteStr(sid + ".Cliente:" + MyReceptor + ". Email:" + MyReceptorEmail + ". Boleto: " + MyIdOperacion + ". Total: " + MySacVtaC.Total.ToString() +  ". Fecha:" + MyFecha, MyPathLogRegresa);
                        }
                        else
                        {
                            log.WriteStr(sid + ".Error al leer Cliente." + MySacCliente.Error, MyPathLogRegresa);
                            Response.Write(AvisoError.Replace("%Error%", MySacCliente.Error));

                            cnx_venta.Close();
                            cnx_venta.Dispose();

                            Response.End();
                        }
                    }
                    catch (Exception exsacc)
                    {
                        log.WriteStr(sid + ".Error al leer al Cliente." + exsacc.Message, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "saccliente.LeeCliente. Error al obtener los datos del Cliente"));
                        Response.Write(AvisoError.Replace("%Error%", "saccliente.LeeCliente. " + exsacc.Message));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }

                    MyTDocumento = "FACTURA";
                    MycfdiC.Version = "4.0";
                    MycfdiC.Exportacion = "01";
                    // The voucher series has its digits removed. In ticket mode, office "01" and
                    // series "A" give "01A" and then "A". Outside ticket mode, series "FA2" gives
                    // "FA".
                    if (MyParamTicket)
                    { MycfdiC.Serie = RemoveDigits(MyOficina + MyEmisorSerieF); }
                    else
                    { MycfdiC.Serie = RemoveDigits(MyEmisorSerieF); }
                    // The folio is either the number already on the sale or the one just assigned
                    // by SiguienteFolio.
                    MycfdiC.Folio = MyFolioCFDI.ToString();
                    MycfdiCA.Any = new List<XmlElement>();
                    MycfdiC.Emisor = MycfdiCE;
                    MycfdiC.Receptor = MycfdiCR;
                    MycfdiC.Impuestos.Retenciones = null;
                    MycfdiC.Addenda = null;

                    // The base file name is shared by the .xml and the PDF. For example, series
                    // "A" and folio 125 give RFC_FAC_A125_yyyyMMdd. In ticket mode the ticket
                    // number replaces series and folio.
                    if (MyParamTicket)
                    { MyNombreArchivoCFD = MycfdiCE.Rfc + "_FAC_" + MyIdOperacion + "_" + MyAno + MyMes + MyDia; }
                    else
                    { MyNombreArchivoCFD = MycfdiCE.Rfc + "_FAC_" + MyEmisorSerieF + MyFolioCFDI.ToString() + "_" + MyAno + MyMes + MyDia; }

                    try
                    {
                        // The descriptions shown on the PDF come from lookups with filters built
                        // as SQL text. EscapaSql doubles single quotes, so a value such as O'Neil
                        // becomes O''Neil inside the literal.
                        MyTipoUsodeCFDI = mypag.LeeValorCampo("SACTipoUsoCFDI", "Nombre", "UsoCFDI = '" + EscapaSql(MycfdiCR.UsoCFDI) + "'", cnx_venta);
                        MyTipoFormaPago = MySacVtaC.FormaPago1;
                        // The payment method label is a fixed text. It does not depend on
                        // MetodoPago in the voucher.
                        MyTipoMetododePago = "Pago en una sola exhibición";
                        MyRegimenFiscal = mypag.LeeValorCampo("SACOficinaSerie", "RegimenFiscal", "Oficina = '" + EscapaSql(MyOficina) + "' And Serie = '" + EscapaSql(MyEmisorSerieF) + "'", cnx_venta);
                        log.WriteStr(sid + ".FormaPago_L:" + MyTipoFormaPago, MyPathLogRegresa);
                    }
                    catch (Exception exextras)
                    {
                        log.WriteStr(sid + ".Error.UsoCFDI_L, FormaPago_L, MetodoPago_L, RegimenFiscal_L." + exextras.Message, MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "Error, datos extras. " + exextras.Message));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }

                    // There are three outcomes. An existing CFDI record rebuilds only the PDF. A
                    // next folio past the license's FolioFinal stops the page. Otherwise a new
                    // voucher is signed, stamped and stored.
                    if (MySacVtaCFD.ExisteFolio)
                    {
                        try
                        {
                            log.WriteStr(sid + ".Folio existente." + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                            LFolioElectronico.Text = MyEmisorSerieF + MyFolioCFDI.ToString();
                            // In the regenerate path, the file name comes from the stored PDF name
                            // without ".pdf", overriding the name built above.
                            MyNombreArchivoCFD = MySacVtaCFD.NombreCFD.Replace(".pdf", "");

                            // If the stamped XML file is missing from the output folder, it is
                            // written again from the copy stored in the database, so LeeXml below
                            // has a file to read.
                            if (!System.IO.File.Exists(MyPathLog_Folio + MyNombreArchivoCFD + ".xml"))
                            {
                                MyXmlCFD = MySacVtaCFD.Xml;
                                StreamWriter sw2 = new StreamWriter(MyPathLog_Folio + MyNombreArchivoCFD + ".xml");
                                sw2.WriteLine(MyXmlCFD);
                                sw2.Close();
                            }

                            // UUID and seal for the rebuilt PDF are read back from the XML file.
                            // The voucher object is not signed or stamped again.
                            MyXml.LeeXml(MyPathLog_Folio + MyNombreArchivoCFD + ".xml");
                            MyUUID = MyXml.UUID;
                            LUUID.Text = MyUUID;
                            MySello = MyXml.Sello;

                            // In this path the receptor RFC is passed with Ñ written as the HTML
                            // entity &ntilde;. Receptor and emitter details come from the values
                            // loaded above.
                            MyPDF.ConstruirPdf(MyCFDDirectorio, MyPathLog_Folio, MyNombreArchivoCFD,
                                                  MycfdiCE.Rfc, MycfdiCR.Rfc.Replace("Ñ", "&ntilde;"),
                                                  MycfdiC.Total, MyNombreXsl, MyUUID,
                                                  MyTDocumento, MyTLetra, MyVendedorVenta, MyReferencia, MyComentario,
                                                  MyEmisorTel, MyEmisorTel1, MyEmisorEmail, MyEmisorEmail1, MyContacto, MyContacto1,
                                                  MyReceptor, MyEmisorSerieF, MySerieInput, MyReceptorTel, MyReceptorEmail, "", "", MySacCliente.Celular,
                                                  MyIdOperacion, MyFecha, MySerieV, MyVendedorV, MyOficinaV,
                                                  Myemisordir1, Myemisordir2, Myemisordir3, Myemisordir4, MyEntregaDirEmisorCta,
                                                  Myreceptordir1, Myreceptordir2, Myreceptordir3, Myreceptordir4, Myreceptordir5, MyReceptorCP,
                                                  MyNumCtaPago, MyTipoUsodeCFDI, MyTipoFormaPago, MyTipoMetododePago, MyRegimenFiscal,
                                                  MyLugarExpedicion, MySello);

                            if (MyPDF.Error != "")
                            {
                                log.WriteStr(sid + ".Error.ConstruirPdf." + MyPDF.Error, MyPathLogRegresa);
                                MyErrProc = true;
                                Response.Write(AvisoErrorRegenera.Replace("%Error%", MyPDF.Error));

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                                log.WriteStr(sid + ".Archivo no regenerado:" + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                                log.WriteStr(sid + ".--------------------------", MyPathLogRegresa);
                                LRespuesta.Text = "No se ha regenerado el archivo pdf con éxito, intente más tarde";
                            }
                            else
                            {
                                log.WriteStr(sid + ".Archivo Generado:" + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                                log.WriteStr(sid + ".--------------------------", MyPathLogRegresa);
                                LRespuesta.Text = "Se ha regenerado el archivo pdf de la Factura Electrónica de forma correcta";
                            }
                        }

                        catch (Exception exfolex)
                        {
                            // MyErrProc is set before the Response.End above. So when its
                            // ThreadAbortException lands here, no second error message is written.
                            if (!MyErrProc)
                            {
                                log.WriteStr(sid + ".Error al crear pdf de Folio existente." + Environment.NewLine + exfolex.Message, MyPathLogRegresa);
                                Response.Write(AvisoErrorRegenera.Replace("%Error%", "Error al crear pdf de Folio existente." + Environment.NewLine + exfolex.Message));
                            }
                        }

                        try
                        {
                            // Marks the sale as invoiced. A failure here is only logged, and the
                            // PDF and email steps still run.
                            MySacVtaC.ActualizaVtaCFacturado(MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, cnx_venta);
                        }
                        catch (Exception exactvtac)
                        {
                            log.WriteStr(sid + ".Error al actualizar SACVtaCFD." + exactvtac.Message, MyPathLogRegresa);
                        }


                        //Envía la factura.
                        if (MyEnviarFactura)
                        {
                            log.WriteStr(sid + ".Inicio Envia Factura." + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                            try
                            {
                                EnviaFactura EnvFact = new EnviaFactura();

                                // Arguments are positional, as the inline labels show. Email
                                // results are rendered as HTML table rows in LEnvioResult rather
                                // than as error pages.
                                bool RespEF = EnvFact.EnviarFactura(MyPathLog_Folio                       //FolderF
                                                                    , MyMailServer                       //MailServer SMTP
                                                                    , MyMailServerPort.ToString()        //Puerto SMTP
                                                                    , MyCorreoOrigenFacturacion          //Cuenta Origen
                                                                    , MyMailPasswordSMTP                 //Password de la cuenta de origen
                                                                    , MyNombreEmpresa
                                                                    , MyAsunto                           //Asunto
                                                                    , MyCorreoCopiaFacturacion
                                                                    , MyTextoAsuntoCorreo
                                                                    , MyNombreArchivoCFD 				//NombreCFD
                                                                    , MyEmisorSerieF 					//Serie
                                                                    , MyFolioCFDI.ToString() 			 //Folio
                                                                    , MyReceptorEmail 					//CorreoReceptor
                                                                    , MyUUID							//UUID.
                                                                    , MyParamTicket                      //ParamTicket.
                                                                    , MyIdOperacion //Ticket.
                                                                    , Globales.BaseDeDatos
                                                                    , MyMailEnableSsl);

                                LEnvioResult.Text = "";
                                if (RespEF)
                                {
                                    LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">La factura se envío de forma exitosa a su correo electrónico.</td></tr>";
                                    // Each successful send is recorded against the customer and
                                    // folio. A recording error is only logged.
                                    MySacClienteE.InsertaSACClienteE(MyReceptor, MyReceptorEmail, MyCorreoCopiaFacturacion, MyAsunto, "", MySerieV, MyVendedorV, MyEmisorSerieF, MyFolioCFDI.ToString(), MyOficinaV, cnx_venta);
                                    if (MySacClienteE.Error != "")
                                    {
                                        log.WriteStr(sid + ".Error al registrar envio de correo." + MySacClienteE.Error, MyPathLogRegresa);
                                    }
                                }
                                else
                                {
                                    log.WriteStr(sid + ".Error. No se ha enviado la factura." + MyEmisorSerieF + MyFolioCFDI.ToString() + "." + EnvFact.Error, MyPathLogRegresa);
                                    log.WriteStr(sid + ".Inf:" + EnvFact.Error2, MyPathLogRegresa);
                                    LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura:\"" + EnvFact.Error + "\"</td></tr>";
                                }
                            }
                            catch (Exception exenv)
                            { LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura.\"" + MyEmisorSerieF + MyFolioCFDI.ToString() + "." + exenv.Message + "\"</td></tr>"; }
                            log.WriteStr(sid + ".Fin Envia Factura." + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                        }
                        else
                        { LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Factura electrónica no enviada:\"" + MyEmisorSerieF + MyFolioCFDI.ToString() + "\"</td></tr>"; }
                    }
                    else if (MyFolioSiguienteCFDI > MyLicencia.FolioFinal)
                    {
                        log.WriteStr(sid + ".Error. Los Folios de la Serie '" + MyEmisorSerieF + "' se han terminado.", MyPathLogRegresa);
                        Response.Write(AvisoError.Replace("%Error%", "Error. Los Folios de la Serie '" + MyEmisorSerieF + "' se han terminado."));

                        cnx_venta.Close();
                        cnx_venta.Dispose();

                        Response.End();
                    }
                    else
                    {
                        try
                        {
                            try
                            {
                                log.WriteStr(sid + ".Request." + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                                MycfdiC.Serialize();
                                log.WriteStr(sid + ".Firmar folio." + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);

                                // FirmarComprobante seals the voucher with the certificate and
                                // license. The signed XML is saved first and then overwritten by
                                // the stamped version, using the same file name.
                                MyComprobante = Dramerel.eFact.SDK4.eFact.FirmarComprobante(MyLicencia, MyC, MycfdiC);
                                MyXmlCFD = MyComprobante.Serialize(false);
                                MyComprobante.GuardarArchivo(MyPathLog_Folio + MyNombreArchivoCFD + ".xml", false);

                                // TestMode is set on the SDK's static eFact type after signing and
                                // before stamping, so TimbrarComprobante follows this series'
                                // ModoPrueba flag.
                                Dramerel.eFact.SDK4.eFact.TestMode = MyModoPrueba;

                                log.WriteStr(sid + ".Timbrar folio." + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                                log.WriteStr(sid + ".cfdiEmisor.Rfc:" + MycfdiCE.Rfc, MyPathLogRegresa);
                                log.WriteStr(sid + ".cfdiReceptor.Rfc:" + MycfdiCR.Rfc, MyPathLogRegresa);
                                log.WriteStr(sid + ".cfdiComprobante.Fech:" + MycfdiC.Fecha.ToString(), MyPathLogRegresa);
                                log.WriteStr(sid + ".cfdiComprobante.Total:" + MycfdiC.Total.ToString(), MyPathLogRegresa);

                                Comprobante MyComprobanteTimbrado = Dramerel.eFact.SDK4.eFact.TimbrarComprobante(MyLicencia, MyComprobante, null);
                                MyXmlCFD = MyComprobanteTimbrado.Serialize(false);
                                MyComprobanteTimbrado.GuardarArchivo(MyPathLog_Folio + MyNombreArchivoCFD + ".xml", false);

                                // Seals, certificate numbers, stamp date, UUID and original string
                                // are read back from the saved stamped file. These values feed the
                                // database insert and the PDF.
                                MyXml.LeeXml(MyPathLog_Folio + MyNombreArchivoCFD + ".xml");
                                MyDateTime = DateTime.Parse(MyXml.FechaEmision);
                                MySello = MyXml.Sello;
                                MyNoCertificado = MyXml.noCertificado;
                                MyFechaTimbre = MyXml.FechaTimbrado;
                                MyUUID = MyXml.UUID;
                                MyNoCertificadoSAT = MyXml.noCertificadoSAT;
                                MySelloSAT = MyXml.selloSAT;
                                MySello = MyXml.Sello;
                                MyCadenaOriginal = MyXml.CadenaOriginal;

                                // The date parts are recomputed from the XML's issue date, which
                                // includes any hour shift. They are stored with the CFDI record,
                                // but the file name was already built earlier.
                                MyAno = MyDateTime.Year.ToString();
                                MyMes = MyDateTime.Month.ToString();
                                if (MyMes.Length == 1) MyMes = "0" + MyMes;
                                MyDia = MyDateTime.Day.ToString();
                                if (MyDia.Length == 1) MyDia = "0" + MyDia;
                            }
                            catch (Exception exsacvtacfd)
                            {
                                // Any failure while signing or stamping sets MyErrProc, so the
                                // outer catch stays silent after Response.End. LeeErrorSAT turns
                                // the SDK message into stored text when it finds one. Otherwise
                                // the raw message is shown.
                                MyErrProc = true;
                                SACErrorSAT MyErrorSAT = new SACErrorSAT();
                                if (MyErrorSAT.LeeErrorSAT(exsacvtacfd.Message, cnx_venta) != "")
                                { Response.Write(AvisoError.Replace("%Error%", "Error al Firmar el Comprobante." + MyErrorSAT.LeeErrorSAT(exsacvtacfd.Message, cnx_venta))); }
                                else
                                { Response.Write(AvisoError.Replace("%Error%", "Error al Firmar el Comprobante." + exsacvtacfd.Message)); }
                                log.WriteStr(sid + "." + exsacvtacfd.Message, MyPathLogRegresa);

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                            }


                            LFolioElectronico.Text = MyEmisorSerieF + MyFolioCFDI.ToString();
                            LUUID.Text = MyUUID;

                            log.WriteStr(sid + ".Folio Generado:" + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                            log.WriteStr(sid + ".Timbre Fiscal:" + MyUUID, MyPathLogRegresa);
                            //Actualiza tablas (SACVtaCFD, SACVtaC)
                            try
                            {
                                // The series stored with the CFDI carries the office prefix in
                                // ticket mode. For example, "01" + "A" gives "01A". The regenerate
                                // path at the top strips this prefix again.
                                if (MyParamTicket)
                                {
                                    MySerieCFD = MyOficina + MyEmisorSerieF;
                                }
                                else
                                {
                                    MySerieCFD = MyEmisorSerieF;
                                }

                                // The stamped voucher is stored here. This happens only after
                                // stamping succeeded, because a failure above ends the request
                                // first. An insert error is logged, but the process continues.
                                MySacVtaCFD.InsertaCFDI(MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, MySerieCFD, MyFolioCFDI.ToString(), MySello, MyXmlCFD, MyCadenaOriginal, MyNoCertificado, "", MycfdiC.Fecha, MycfdiC.Total, MycfdiC.Impuestos.TotalImpuestosTrasladados, MyUUID, MyFechaTimbre, MyNoCertificadoSAT, MySelloSAT, MycfdiC.Emisor.Rfc, MyAno, MyMes, MyDia, MyNombreArchivoCFD, MycfdiC.Receptor.Rfc, cnx_venta);

                                if (MySacVtaCFD.Error != "")
                                { log.WriteStr(sid + ".Error al insertar información en SACConsolidaVtaCFD." + MySacVtaCFD.Error, MyPathLogRegresa); }

                                //Actualiza la Factura del Folio que se uso.
                                MySacVtaC.ActualizaVtaC(MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, MyRfcReceptor, cnx_venta);

                                //Actualiza el siguiente número de folio fiscal.
                                MySacOficinaSerie.ActualizaFolioCFD(MyOficina, MyEmisorSerieF, cnx_venta);

                                // Only the sale update's Error is checked here. It stops the page
                                // before the PDF is built, even though the voucher is already
                                // stamped and stored.
                                if (MySacVtaC.Error != "")
                                {
                                    log.WriteStr(sid + ".Error al actualizar la VtaC." + MySacVtaC.Error, MyPathLogRegresa);
                                    LRespuesta.Text = "Se se ha generado la Factura Electrónica de forma correcta";
                                    MyErrProc = true;
                                    Response.Write(AvisoError.Replace("%Error%", "sacvtac.ActualizaVtaC. " + MySacVtaC.Error));

                                    cnx_venta.Close();
                                    cnx_venta.Dispose();

                                    Response.End();

                                }
                                else
                                {
                                    //Crea el PDF
                                    try
                                    {
                                        // Builds the PDF from the output folder, the XSL name and
                                        // the collected address, contact and description strings.
                                        // The receptor RFC is passed unchanged here.
                                        MyPDF.ConstruirPdf(MyCFDDirectorio, MyPathLog_Folio, MyNombreArchivoCFD,
                                        MycfdiCE.Rfc, MycfdiCR.Rfc,
                                        MycfdiC.Total, MyNombreXsl, MyUUID,
                                        MyTDocumento, MyTLetra, MyVendedorVenta, MyReferencia, MyComentario,
                                        MyEmisorTel, MyEmisorTel1, MyEmisorEmail, MyEmisorEmail1, MyContacto, MyContacto1,
                                        MyReceptor, MyEmisorSerieF, MySerieInput, MyReceptorTel, MyReceptorEmail, "", "", MySacCliente.Celular,
                                        MyIdOperacion, MyFecha, MySerieV, MyVendedorV, MyOficinaV,
                                        Myemisordir1, Myemisordir2, Myemisordir3, Myemisordir4, MyEntregaDirEmisorCta,
                                        Myreceptordir1, Myreceptordir2, Myreceptordir3, Myreceptordir4, Myreceptordir5, MyReceptorCP,
                                        MyNumCtaPago, MyTipoUsodeCFDI, MyTipoFormaPago, MyTipoMetododePago, MyRegimenFiscal,
                                        MyLugarExpedicion, MySello);
                                        if (MyPDF.Error == "")
                                        { LRespuesta.Text = "Se ha generado la Factura Electrónica de forma correcta"; }
                                        else
                                        {
                                            LRespuesta.Text = "Se se ha generado la Factura Electrónica de forma correcta";
                                            log.WriteStr(sid + ".Error. printpdf.ConstruirPdf." + MyPDF.Error, MyPathLogRegresa);
                                            MyErrProc = true;
                                            Response.Write(AvisoError.Replace("%Error%", "printpdf.ConstruirPdf. " + MyPDF.Error));

                                            cnx_venta.Close();
                                            cnx_venta.Dispose();

                                            Response.End();
                                        }
                                    }
                                    catch (Exception exprint)
                                    {
                                        // Skips a second message when the ThreadAbortException
                                        // comes from the Response.End in the PDF error branch
                                        // above.
                                        if (!MyErrProc)
                                        {
                                            Response.Write(AvisoError.Replace("%Error%", "Error al crear el pdf del Comprobante." + exprint.Message));
                                            log.WriteStr(sid + ".Error al crear el pdf del Comprobante." + exprint.Message, MyPathLogRegresa);

                                            cnx_venta.Close();
                                            cnx_venta.Dispose();

                                            Response.End();
                                        }
                                    }
                                }
                            }
                            catch (Exception exprocactualiz)
                            {
                                // Whichever object reported an error is logged, and then the
                                // exception message is shown.
                                if (MySacVtaCFD.Error != "")
                                { log.WriteStr(sid + ".Error al insertar información en SAVFactCFD." + MySacVtaCFD.Error, MyPathLogRegresa); }
                                if (MySacVtaC.Error != "")
                                { log.WriteStr(sid + ".Error al actualizarla Factura." + MySacVtaC.Error, MyPathLogRegresa); }

                                LRespuesta.Text = "Se se ha generado un error al Actualizar / Isertar Factura.";
                                Response.Write(AvisoError.Replace("%Error%", exprocactualiz.Message));

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                            }

                            //Actualiza la relación Cliente - Factura.
                            try
                            {
                                // Links the customer to the new invoice, identified as the stored
                                // series plus the folio, for example "01A125". Failures are only
                                // logged.
                                MySacCliente.ActualizaCliente(MyReceptor, MySerieCFD + MyFolioCFDI.ToString(), MycfdiC.Fecha, MyNombreArchivoCFD, cnx_venta);

                                if (MySacCliente.Error != "")
                                { log.WriteStr(sid + ".Error al actualizar al cliente." + MySacCliente.Error, MyPathLogRegresa); }
                            }
                            catch (Exception exacctclet)
                            { log.WriteStr(sid + ".Error al actualizar al cliente." + exacctclet.Message, MyPathLogRegresa); }

                            //Actualiza la tabla de evidencia de Logs.    
                            try
                            {
                                // Records the issued series and folio in the operation log for the
                                // sale. Failures are only logged.
                                MySacLogOperacionH.ActualizaLogOpH(MyOficinaV, MySerieV, MyTransaccionV, MyCajaV, MyVendedorV, MySerieCFD, MyFolioCFDI.ToString(), cnx_venta);
                                if (MySacLogOperacionH.Error != "")
                                {
                                    log.WriteStr(sid + ".Error al actualizar la tabla SACLogOperacionH." + MySacLogOperacionH.Error, MyPathLogRegresa);
                                }
                            }
                            catch (Exception exLogOperacionH)
                            { log.WriteStr(sid + ".Error al actualizar la tabla SACLogOperacionH." + exLogOperacionH.Message, MyPathLogRegresa); }

                            //Envía la factura por correo.
                            //*************************
                            if (MyEnviarFactura)
                            {
                                log.WriteStr(sid + ".Inicio Envia Factura." + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                                try
                                {
                                    EnviaFactura EnvFact = new EnviaFactura();

                                    // The same email call as in the regenerate path, now with the
                                    // newly stamped UUID and file name.
                                    bool RespEF = EnvFact.EnviarFactura(MyPathLog_Folio                     //FolderF
                                                                        , MyMailServer                       //MailServer SMTP
                                                                        , MyMailServerPort.ToString()        //Puerto SMTP
                                                                        , MyCorreoOrigenFacturacion          //Cuenta Origen
                                                                        , MyMailPasswordSMTP                 //Password de la cuenta de origen
                                                                        , MyNombreEmpresa
                                                                        , MyAsunto                           //Asunto
                                                                        , MyCorreoCopiaFacturacion
                                                                        , MyTextoAsuntoCorreo
                                                                        , MyNombreArchivoCFD                //NombreCFD
                                                                        , MyEmisorSerieF                    //Serie
                                                                        , MyFolioCFDI.ToString()             //Folio
                                                                        , MyReceptorEmail                   //CorreoReceptor
                                                                        , MyUUID
                                                                        , MyParamTicket                      //ParamTicket.
                                                                        , MyIdOperacion //Ticket.
                                                                        , Globales.BaseDeDatos
                                                                        , MyMailEnableSsl);
                                    if (RespEF)
                                    {
                                        LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">La factura se envió de forma exitosa a su correo electrónico.</td></tr>";
                                        MySacClienteE.InsertaSACClienteE(MyReceptor, MyReceptorEmail, MyCorreoCopiaFacturacion, MyAsunto, "", MySerieV, MyVendedorV, MyEmisorSerieF, MyFolioCFDI.ToString(), MyOficinaV, cnx_venta);
                                        if (MySacClienteE.Error != "")
                                        {
                                            log.WriteStr(sid + ".Error al registrar envio de correo." + MySacClienteE.Error, MyPathLogRegresa);
                                        }
                                    }
                                    else
                                    {
                                        log.WriteStr(sid + ".Error. No se ha enviado la factura." + MyEmisorSerieF + MyFolioCFDI.ToString() + "." + EnvFact.Error, MyPathLogRegresa);
                                        log.WriteStr(sid + ".Inf:" + EnvFact.Error2, MyPathLogRegresa);
                                        LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura:\"" + EnvFact.Error + "\"</td></tr>";
                                    }
                                }
                                catch (Exception exengviar)
                                { LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura.\"" + MyEmisorSerieF + MyFolioCFDI.ToString() + "." + exengviar.Message + "\"</td></tr>"; }
                                log.WriteStr(sid + ".Fin Envia Factura." + MyEmisorSerieF + MyFolioCFDI.ToString(), MyPathLogRegresa);
                            }
                            else
                            { LEnvioResult.Text = LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Factura electrónica no enviada:\"" + MyEmisorSerieF + MyFolioCFDI.ToString() + "\"</td></tr>"; }
                        }
                        catch (Exception exFinal)
                        {
                            // Without MyErrProc set, an unexpected failure in the whole
                            // new-voucher block shows a generic message followed by the exception
                            // text.
                            if (!MyErrProc)
                            {
                                Response.Write(AvisoError.Replace("%Error%", "Error al crear Folio Electrónico"));
                                Response.Write(AvisoError.Replace("%Error%", exFinal.Message));

                                cnx_venta.Close();
                                cnx_venta.Dispose();

                                Response.End();
                            }
                        }

                    }

                    //Borra el archivo XSL Temporal.
                    try
                    {
                        // The temporary XSL is named from the emitter series and the raw
                        // SerieInput. For example, "A" + "01-2-345-1-7" gives DirTemporal +
                        // "A01-2-345-1-7Temp" + NombreXsl. The delete is skipped if the name
                        // contains characters that are invalid in a file name.
                        string MyNombreTemporal = MyEmisorSerieF + MySerieInput;
                        if (MyNombreTemporal.IndexOfAny(Path.GetInvalidFileNameChars()) < 0)
                        {
                            File.Delete(DirTemporal + MyNombreTemporal + "Temp" + MyNombreXsl);
                        }
                    }
                    catch (Exception exdelxlt)
                    {
                        log.WriteStr(sid + ".Error al borrar archivo temporarl xsl." + exdelxlt.Message, MyPathLogRegresa);
                    }


                    log.WriteStr(sid + ".Proceso finalizado. SesionId:" + sid + " Folio Documento:" + opciones, MyPathLogRegresa);
                    log.WriteStr(sid + ".-----------------------------------------------------------FIN", MyPathLogRegresa);
                }
                else
                {
                    // Folio is absent, so no folio is shown and only the empty-data error is
                    // written.
                    LFolioElectronico.Text = "0";
                    log.WriteStr(sid + "Datos del Documento vacios", MyPathLogRegresa);
                    Response.Write(AvisoError.Replace("%Error%", "Datos del Documento vacios"));
                }



            }
            catch (Exception exmain)
            { }
        }

        /// <summary>
        /// Removes every character that \d matches in .NET, which includes Unicode decimal digits
        /// and not only 0-9. For example, "01A" gives "A" and "A1B2" gives "AB".
        /// </summary>
        public static string RemoveDigits(string Val)
        {
            return Regex.Replace(Val, @"\d", "");
        }

        private static string EscapaSql(string Val)
        {
            // Doubles each single quote so the value stays inside a quoted SQL literal. For
            // example, "a'b" becomes "a''b". Null is returned as null.
            return Val == null ? null : Val.Replace("'", "''");
        }

    }
}
