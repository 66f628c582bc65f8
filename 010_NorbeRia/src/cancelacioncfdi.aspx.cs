/*
 * Cancels one stored electronic invoice (CFDI) with the SAT through the eFact SDK and records the
 * outcome in the sales tables. Page_Load reads SId and Folio from the query string and splits
 * Folio into the document keys. It then checks the session and reads the parameters, the series
 * credentials and the sale's CFD record. Next it loads the signing certificate, sends the
 * cancellation request and runs a status query. Each stage logs to one file, with lines prefixed
 * by SId. On failure a stage fills the company error template and ends the response.
 */
using System;
using System.Data.SqlClient;
using System.Configuration;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
// Librerias de eFact
using Dramerel.eFact.SDK.Comun;

namespace NorbeRia
{
    public partial class genera_cfdi_cancelacion : System.Web.UI.Page
    {
        /// <summary>
        /// Each block relies on values set by the blocks before it: keys from Folio, flags from
        /// parameters, credentials from the series, and paths from the CFD record. The order of the
        /// blocks cannot change freely.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            StrWrite Sw = new StrWrite();
            Globales GlobalesObj = new Globales();
            dbSAC.Conexion ConexionObj = new dbSAC.Conexion();

            // SId names the session row that must exist, as checked further down, and it prefixes
            // the log lines. Folio carries all the document keys in one dash-separated string.
            string SId = Request.QueryString["SId"];
            string Folio = Request.QueryString["Folio"];

            // The template keeps a %Error% placeholder. Each failure path fills it with its own
            // message before writing it to the response.
            string PatronError = Globales.AvisoError.ToString().Replace("%Empresa%", Globales.NombreEmpresa);
            string rutalog = Globales.RCanc;
            // The log path is the DirectorioDefault app setting followed directly by
            // Globales.RCanc, with no separator added between them.
            rutalog = System.Configuration.ConfigurationManager.AppSettings.Get("DirectorioDefault") + rutalog;

            Sw.WriteStr(SId + ".-----------------------------------------------------------INI", rutalog);
            Sw.WriteStr(SId + ".Proceso de Cancelación Inicializado. SesionId:" + SId + " Folio Documento:" + Folio, rutalog);

            string Ver = Globales.Version.ToString();
            LVersion.Text = Ver;

            string DirRutaCertificados = "";
            string Certificado = "";
            string LlavePrivada = "";
            string PasswordCer = "";

            string FolderSalida = "";

            string Documento = "";

            string Ano = "";
            string Mes = "";

            // This value is stored as the SAT status when the status query fails or leaves it
            // unchanged.
            string EstatusSatBD = "No recibido";

            // Passed unchanged to the cancellation request and to the database updates that record
            // it.
            string TipoNota = "02";

            // These three flags come from the parameter table. Ticket changes the serie used for
            // lookups, LlaveM the license values, and DirectorioAnoMes the output folder.
            bool Ticket = false;
            bool LlaveM = false;
            bool DirectorioAnoMes = false;

            // Without Folio everything is skipped and only the empty-data error is written.
            if (Folio != null)
            {

                /// Validar Datos

                string Sucursal = "";
                string Empresa = "";
                string Ejercicio = "";
                string Periodo = "";
                string SerieBD = "";
                string TipoDoc = "";

                string SSerie = "";
                string iFolio = "";

                try
                {
                    // Folio needs at least eight dash-separated parts: sucursal, empresa,
                    // ejercicio, periodo, SerieBD, TipoDoc, serie and folio. For example,
                    // "S1-E1-EJ-P1-SB-TD-F-123" shows "F123" in LDocumento. Fewer parts throw
                    // IndexOutOfRangeException, which is caught below, and extra parts are
                    // ignored. A key that itself contains a dash cannot be passed.
                    string[] arrFolio = Folio.Split('-');
                    Sucursal = arrFolio[0].ToString();
                    Empresa = arrFolio[1].ToString();
                    Ejercicio = arrFolio[2].ToString();
                    Periodo = arrFolio[3].ToString();
                    SerieBD = arrFolio[4].ToString();
                    TipoDoc = arrFolio[5].ToString();
                    SSerie = arrFolio[6].ToString();
                    iFolio = arrFolio[7].ToString();

                    LDocumento.Text = SSerie + iFolio;

                }
                catch (Exception Ex)
                {
                    Sw.WriteStr(SId + ".No se tienen los parametros necesarios para el proceso.." + Ex.Message, rutalog);
                    // Response.End stops the request here, so no later step runs with missing
                    // keys.
                    Response.End();
                }

                /// ***************************************************************************************************************
                /// Inicializar Objetos
                /// ***************************************************************************************************************
                /// Abrir BD
                ConexionObj.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                SqlConnection MyConnection = new SqlConnection(ConexionObj.MiConeccionS2);
                SqlConnection MyConnectionEscritura = new SqlConnection(ConexionObj.MiConeccionS2);

                // LeeBaseDeDatos reports problems through Error rather than by throwing, so an
                // empty string means the connection string can be used.
                if (ConexionObj.Error != "")
                {
                    Sw.WriteStr(SId + ".No se ha podido establecer el ODBC de la Base.", rutalog);
                    Response.Write(PatronError.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                    Response.End();
                }
                else
                {
                    // Logs ConexionObj.BaseValor and the database name, so each session shows
                    // which database served it.
                    Sw.WriteStr(SId + "." + ConexionObj.BaseValor + " Base:" + Globales.BaseDeDatos, rutalog);

                    MyConnection = new SqlConnection(ConexionObj.MiConeccionS2);
                    MyConnectionEscritura = new SqlConnection(ConexionObj.MiConeccionS2);
                    try
                    {
                        // MyConnection serves all reads and updates below. MyConnectionEscritura
                        // is handed only to LeeSeries and is closed right after it.
                        MyConnection.ConnectionString = ConexionObj.MiConeccionS2;
                        MyConnection.Open();
                        MyConnectionEscritura.ConnectionString = ConexionObj.MiConeccionS2;
                        MyConnectionEscritura.Open();
                    }
                    catch (Exception Ex)
                    {
                        Sw.WriteStr(SId + ".No se ha podido establecer la conexión con el servidor." + Ex.Message, rutalog);
                        MyConnection.Close();
                        MyConnection.Dispose();
                        MyConnectionEscritura.Close();
                        MyConnectionEscritura.Dispose();
                        Response.End();
                    }
                }


                // Cer and LaRespuesta are replaced later by the results of the certificate load
                // and the cancellation call.
                Licencia License = new Licencia();
                CertificadoSelloDigital Cer = new CertificadoSelloDigital();
                Dramerel.eFact.SDK4.eFact FacturacionClass = new Dramerel.eFact.SDK4.eFact();
                Dramerel.eFact.SDK.eFact FacturacionClassSDK = new Dramerel.eFact.SDK.eFact();
                Dramerel.eFact.SDK4.CFDI.Comprobante comprobante = new Dramerel.eFact.SDK4.CFDI.Comprobante();
                Dramerel.eFact.SDK4.CFDI.ComprobanteEmisor Emisor = new Dramerel.eFact.SDK4.CFDI.ComprobanteEmisor();
                Dramerel.eFact.SDK4.CancelcionServiceResponse LaRespuesta = new Dramerel.eFact.SDK4.CancelcionServiceResponse();

                // Each dbSAC reader below exposes an Error string that the code checks after the
                // call.
                dbSAC.SACSesion sacsesion = new dbSAC.SACSesion();
                dbSAC.SACOficina sacoficina = new dbSAC.SACOficina();
                dbSAC.SACOficinaSerie sacoficinaserie = new dbSAC.SACOficinaSerie();
                dbSAC.SACVtaC sacvtac = new dbSAC.SACVtaC();
                dbSAC.SACVtaCFD sacvtacfd = new dbSAC.SACVtaCFD();
                dbSAC.SACParam sacparam = new dbSAC.SACParam();
                dbSAC.SACSucursal sacsucursal = new dbSAC.SACSucursal();

                Xml LeeDatXml = new Xml();

                /// ***************************************************************************************************************
                /// valida sesion
                try
                {
                    // The session row must exist. Otherwise the request ends before any SAT call
                    // is made.
                    if (!sacsesion.LeeSesion(SId, MyConnection))
                    {
                        Response.Write(PatronError.Replace("%Error%", "No existe la sesion"));
                        MyConnection.Close();
                        MyConnection.Dispose();
                        Response.End();
                    }
                }

                catch (Exception Ex)
                {
                    Response.Write(PatronError.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                    Response.Write(PatronError.Replace("%Error%", "sacsesion.LeeSesion. " + Ex.Message));
                    MyConnection.Close();
                    MyConnection.Dispose();
                    Response.End();
                }

                // Cargar Version BD
                try
                {
                    // A failure to read the database version is only logged and does not stop the
                    // cancellation.
                    GlobalesObj.LeeVersionBD(MyConnection);
                    Sw.WriteStr(SId + ".Version: " + Ver + " DBVersionFecha:" + Globales.VersionBD, rutalog);
                }
                catch (Exception Ex)
                {
                    Sw.WriteStr(SId + ".Error. " + Ex.Message, rutalog);
                }

                /// leer param
                sacparam.LeeParametros(MyConnection);
                // LeeParametros signals failure through Error. The three flags are copied only
                // when Error is empty, and otherwise the request ends.
                if (sacparam.Error == "")
                {
                    Ticket = sacparam.ParamTicket;
                    LlaveM = sacparam.LlaveMaestra;
                    DirectorioAnoMes = sacparam.DirectorioFacElectronicaAgeMes;
                }
                else
                {
                    Sw.WriteStr(SId + ".Error al Leer los parámetros." + sacparam.Error, rutalog);
                    Response.Write(PatronError.Replace("%Error%", sacparam.Error));
                    MyConnection.Close();
                    MyConnection.Dispose();
                    Response.End();
                }


                try
                {
                    // In ticket mode the serie from Folio is replaced by the branch's SerieCFD.
                    // Later record lookups put the branch code in front of it, e.g. sucursal "01"
                    // and SerieCFD "T" give "01T".
                    if (Ticket)
                    {
                        sacsucursal.LeeSucursal(Sucursal, Empresa, MyConnection);
                        if (sacsucursal.Error == "")
                        {
                            SSerie = sacsucursal.SerieCFD;
                        }
                        else
                        {
                            Sw.WriteStr(SId + ".Error al Leer Sucursal." + sacsucursal.Error, rutalog);
                            Response.Write(PatronError.Replace("%Error%", sacsucursal.Error));
                            MyConnection.Close();
                            MyConnection.Dispose();
                            Response.End();
                        }
                    }
                }

                catch (Exception Ex)
                {
                    Sw.WriteStr(SId + ".Error al leer la Serie Param Ticket." + Ex.Message, rutalog);
                    Response.Write(PatronError.Replace("%Error%", "sacsucursal.LeeSucursal. Error al leer la Serie Param Ticket"));
                    Response.Write(PatronError.Replace("%Error%", "sacsucursal.LeeSucursal. " + sacoficinaserie.Error));
                    Response.Write(PatronError.Replace("%Error%", "sacsucursal.LeeSucursal. " + Ex.Message));
                    MyConnection.Close();
                    MyConnection.Dispose();
                    Response.End();
                }


                /// leer serie
                try
                {
                    // iFolio must parse as an Int32; a non-numeric folio throws FormatException,
                    // which lands in the catch below. The series row supplies the emitter RFC, the
                    // certificate folder and file names, the key password, the output folder, the
                    // folio range and the PAC credentials.
                    sacoficinaserie.LeeSeries(Sucursal, SSerie, Convert.ToInt32(iFolio), MyConnection, MyConnectionEscritura);
                    if (sacoficinaserie.Error == "")
                    {
                        Emisor.Rfc = sacoficinaserie.RFC;
                        DirRutaCertificados = sacoficinaserie.CFDDirectorio;
                        Certificado = sacoficinaserie.CFDCertificado;
                        LlavePrivada = sacoficinaserie.CFDLlavePrivada;
                        PasswordCer = sacoficinaserie.CFDCertificadoPass;
                        FolderSalida = sacoficinaserie.CFDFolderSalida;

                        // With LlaveM the license takes fixed RFC and SDK key values instead of
                        // the series' RFC and CFDLicencia. Serie, folio range and PAC user and
                        // password come from the series row in both branches.
                        if (LlaveM)
                        {
                            License.RFC = "XAXX010101000";
                            
                            License.Serie = SSerie;
                            License.FolioInicial = (long)sacoficinaserie.FolioInicial;
                            License.FolioFinal = (long)sacoficinaserie.FolioFinal;
                            License.ClaveLicenciaSDK = "YOUR-SDK-LICENSE-KEY";

                            License.PACUsuario = sacoficinaserie.PACUsuario;
                            License.PACContraseña = sacoficinaserie.PACContraseña;
                        }
                        else
                        {
                            License.RFC = sacoficinaserie.RFC;
                            
                            License.Serie = SSerie;
                            License.FolioInicial = (long)sacoficinaserie.FolioInicial;
                            License.FolioFinal = (long)sacoficinaserie.FolioFinal;
                            License.ClaveLicenciaSDK = sacoficinaserie.CFDLicencia;

                            License.PACUsuario = sacoficinaserie.PACUsuario;
                            License.PACContraseña = sacoficinaserie.PACContraseña;
                        }
                    }
                    else
                    {
                        Sw.WriteStr(SId + ".Error al leer la Serie." + sacoficinaserie.Error, rutalog);
                        Response.Write(PatronError.Replace("%Error%", sacoficinaserie.Error));
                        MyConnection.Close();
                        MyConnection.Dispose();
                        Response.End();
                    }
                }
                catch (Exception Ex)
                {
                    Sw.WriteStr(SId + ".Error al leer la Serie." + Ex.Message, rutalog);
                    Response.Write(PatronError.Replace("%Error%", "sacoficinaserie.LeeSeries. Error al leer la Serie"));
                    Response.Write(PatronError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + sacoficinaserie.Error));
                    Response.Write(PatronError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + Ex.Message));
                    MyConnection.Close();
                    MyConnection.Dispose();
                    Response.End();
                }
                finally
                {
                    // Only LeeSeries needs the write connection, so finally closes it whether the
                    // read succeeded or failed.
                    MyConnectionEscritura.Close();
                    MyConnectionEscritura.Dispose();
                }

                try
                {
                    if (Ticket)
                    {
                        // In ticket mode the CFD record is keyed by sucursal plus serie, and
                        // otherwise by the plain serie. Every update further down repeats the same
                        // choice.
                        sacvtacfd.LeeVtaCFDC(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, Sucursal + SSerie, iFolio, MyConnection);
                    }
                    else
                    {
                        sacvtacfd.LeeVtaCFDC(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, SSerie, iFolio, MyConnection);
                    }


                    if (sacvtacfd.Error == "")
                    {
                        // The stored name points to the PDF. Swapping the extension gives the XML
                        // beside it, e.g. "F123.pdf" becomes "F123.xml".
                        Documento = sacvtacfd.NombreCFD.Replace(".pdf", ".xml");
                        Ano = sacvtacfd.Fecha.Year.ToString();
                        // The month is padded to two digits, so month 3 gives "03". With
                        // DirectorioAnoMes the XML is then looked for under FolderSalida + year +
                        // "\03\", which needs FolderSalida to end with a backslash already.
                        Mes = sacvtacfd.Fecha.Month.ToString().PadLeft(2, '0');

                        if (DirectorioAnoMes)
                        {
                            FolderSalida = FolderSalida + Ano + @"\" + Mes + @"\";
                        }
                    }
                    else
                    {
                        Sw.WriteStr(SId + ".Error al leer Folio existe." + sacvtacfd.Error, rutalog);
                        Response.Write(PatronError.Replace("%Error%", sacvtacfd.Error));
                        MyConnection.Close();
                        MyConnection.Dispose();
                        Response.End();
                    }

                    // Reads the stored CFDI so that its Version can be checked when the
                    // comprobante is prepared.
                    LeeDatXml.LeeXml(FolderSalida + Documento);

                }
                catch (Exception Ex)
                {
                    Response.Write(PatronError.Replace("%Error%", "sacvtacfd.LeeVtaCFD. Error al obtener Folio Electónico Existente"));
                    Response.Write(PatronError.Replace("%Error%", "sacvtacfd.LeeVtaCFD. " + Ex.Message));
                    MyConnection.Close();
                    MyConnection.Dispose();
                    Response.End();
                }

               

                /// ***************************************************************************************************************
                /// inicializa sellos
                try
                {

                    // The certificate and key paths are built by plain concatenation, so
                    // CFDDirectorio has to end with a separator. An empty or missing directory is
                    // logged and ends the request in the else branch.
                    bool Existe_DIR = Directory.Exists(DirRutaCertificados);
                    if (Existe_DIR == false)
                    {
                        Sw.WriteStr(SId + ".No existen la Ruta:" + DirRutaCertificados, rutalog);
                    }
                    if (DirRutaCertificados != "" & Existe_DIR)
                    {
                        try
                        {

                            // Loads the certificate and its private key, opened with the series
                            // password. The resulting object signs the cancellation request.
                            Cer = CertificadoSelloDigital.CargarDesdeArchivo(DirRutaCertificados + Certificado, DirRutaCertificados + LlavePrivada, PasswordCer);

                        }
                        catch (Exception Ex)
                        {
                            Sw.WriteStr(SId + ".Fact. Certificado:", rutalog);
                            Sw.WriteStr(SId + "." + DirRutaCertificados + Certificado, rutalog);
                            Sw.WriteStr(SId + "." + DirRutaCertificados + LlavePrivada, rutalog);
                            Sw.WriteStr(SId + ".Error al Leer el Certificado." + Ex.Message, rutalog);
                            MyConnection.Close();
                            MyConnection.Dispose();
                            Response.End();
                        }
                    }
                    else
                    {
                        Sw.WriteStr(SId + ".No existen los datos del Certificado para generar El Sello Digital", rutalog);
                        MyConnection.Close();
                        MyConnection.Dispose();
                        Response.End();
                    }
                }
                catch (Exception Ex)
                {
                    Response.Write(PatronError.Replace("%Error%", "Error al leer el Certificado."));
                    Response.Write(PatronError.Replace("%Error%", Ex.Message));
                    MyConnection.Close();
                    MyConnection.Dispose();
                    Response.End();
                }



                /// ***************************************************************************************************************
                /// Comprobante a cancelar
                if (Ticket)
                {
                    // In ticket mode the comprobante serie carries the branch code in front,
                    // matching the key used for the record lookups.
                    comprobante.Serie = Sucursal + SSerie;
                }
                else
                {
                    comprobante.Serie = SSerie;
                }
                // Version and folio are filled in only when the stored XML reports version 3.3.
                if (LeeDatXml.Version == "3.3")
                {
                    comprobante.Version = "3.3";
                    comprobante.Folio = iFolio;
                }

                // ExisteFolio is set by LeeVtaCFDC. Without a stored CFD record nothing is sent to
                // the SAT, and the method returns after the error message.
                if (sacvtacfd.ExisteFolio)
                {
                    Sw.WriteStr(SId + ".Parámetros:" + Empresa + "," + Ejercicio + "," + Periodo + "," + SerieBD + "," + TipoDoc + "," + Sucursal + "," + SSerie + "," + iFolio, rutalog);
                    try
                    {
                        Sw.WriteStr(SId + ".Cancela Comprobante." + SSerie + iFolio, rutalog);
                        // The request is built from the CFDI file on disk, at FolderSalida
                        // combined with Documento.
                        Dramerel.eFact.SDK4.CFDI.Comprobante ComprobanteXml = Dramerel.eFact.SDK4.CFDI.Comprobante.CargarArchivo(Path.Combine(FolderSalida, Documento));
                        // SolicitudCancelacion sends the request signed with Cer and using the
                        // License credentials. The reply carries an error code and, when the SAT
                        // answered, its acknowledgement XML.
                        LaRespuesta = Dramerel.eFact.SDK4.eFact.SolicitudCancelacion(License, Cer, ComprobanteXml, "", TipoNota, null);

                        Sw.WriteStr(SId + ".cfdiResultadoSolicitudCancelacion.CodigoError:" + LaRespuesta.CodigoError, rutalog);
                        Sw.WriteStr(SId + ".cfdiResultadoSolicitudCancelacion.XmlAcuseSAT:" + LaRespuesta.XmlAcuseSAT, rutalog);

                        // The single | evaluates both sides. This path runs when there is no error
                        // code, or when an acknowledgement came back even though there is an error
                        // code.
                        if (LaRespuesta.CodigoError == "" | LaRespuesta.XmlAcuseSAT != "")
                        {
                            // Crear acuse
                            try
                            {
                                Sw.WriteStr(SId + ".Guarda Acuse.", rutalog);
                                // The acknowledgement is saved next to the CFDI with "Canc" before
                                // the extension, e.g. "F123.xml" becomes "F123Canc.xml". It is
                                // then read back to log its EstatusUUID. A failure here is only
                                // logged, so the updates below still run.
                                File.WriteAllText(FolderSalida + Documento.Replace(".xml", "Canc.xml"), LaRespuesta.XmlAcuseSAT, Encoding.UTF8);

                                LeeDatXml.LeeXmlCanc(FolderSalida + Documento.Replace(".xml", "Canc.xml"));
                                Sw.WriteStr(SId + ".Respuesta:" + LeeDatXml.EstatusUUID, rutalog);

                                Sw.WriteStr(SId + ".Acuse guardado.", rutalog);
                            }
                            catch (Exception Ex)
                            {
                                Sw.WriteStr(SId + ".Error en Acuse: " + Ex.Message, rutalog);
                                Sw.WriteStr(SId + ".Xml Acuse: " + LaRespuesta.XmlAcuseSAT, rutalog);
                                Sw.WriteStr(SId + ".CodeError:" + LaRespuesta.CodigoError, rutalog);
                            }

                            /// actualiza solicitud sat
                            sacvtacfd.ActualizaVtaCFDSolCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, Ticket ? Sucursal + SSerie : SSerie, iFolio, TipoNota, MyConnection);

                            // COnsulta QR SAT estatus
                            Sw.WriteStr(SId + ".Consulta Estatus SAT.", rutalog);                       
                            // The cancellation request is recorded in the CFD record before this
                            // status query, whatever the later outcome. The license is then
                            // refilled from LeeSerieValida's RFCEmisor, serie, range and key, so
                            // ConsultaQRSAT runs with those values. A failure keeps EstatusSatBD
                            // at its default and logs the license values.
                            try
                            {
                                sacoficinaserie.LeeSerieValida(Sucursal, SSerie, Convert.ToInt32(iFolio), MyConnection);

                                License.RFC = sacoficinaserie.RFCEmisor;
                                License.Serie = sacoficinaserie.SerieValida;
                                License.FolioInicial = (long)sacoficinaserie.FolioIniValida;
                                License.FolioFinal = (long)sacoficinaserie.FolioFinValida;
                                License.ClaveLicenciaSDK = sacoficinaserie.LlaveValida;
                                Dramerel.eFact.SDK4.ConsultaServiceResponse ResComRecibido = Dramerel.eFact.SDK4.eFact.ConsultaQRSAT(License, ComprobanteXml, null);

                                // Estado replaces the default only when something is left after
                                // every letter "s" is removed from it.
                                if (Regex.Replace(ResComRecibido.Estado, "s", "") != "")
                                {
                                    EstatusSatBD = ResComRecibido.Estado;
                                }
                                Sw.WriteStr("Estatus SAT:" + EstatusSatBD, rutalog);
                            }
                            catch (Exception Ex)
                            {
                                Sw.WriteStr("Error Consulta Estatus SAT." + Ex.Message, rutalog);
                                Sw.WriteStr("Sql sacoficinaserie:" + sacoficinaserie.Sql, rutalog);
                                Sw.WriteStr("Error sacoficinaserie:" + sacoficinaserie.Error, rutalog);
                                Sw.WriteStr(License.RFC, rutalog);
                                Sw.WriteStr(License.Serie, rutalog);
                                Sw.WriteStr(License.FolioInicial.ToString(), rutalog);
                                Sw.WriteStr(License.FolioFinal.ToString(), rutalog);
                            }

                            Sw.WriteStr("Fin Consulta Estatus SAT.", rutalog);

                            // Two conditions must both hold before the sale is marked cancelled.
                            // The acknowledgement must contain EstatusUUID 201, and the status
                            // query must have returned exactly "Cancelado".
                            if (LaRespuesta.XmlAcuseSAT.IndexOf("<EstatusUUID>201</EstatusUUID>") != -1 
                                && EstatusSatBD == "Cancelado")
                            {
                                Sw.WriteStr(SId + ".Folio Cancelado:" + SSerie + iFolio, rutalog);
                                Sw.WriteStr(SId + ".--------------------------", rutalog);

                                // VtaC is updated first and VtaCFD second. An Error from either
                                // update is only logged, so the label still reports success.
                                if (Ticket)
                                {
                                    sacvtac.ActualizaVtaCCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, Sucursal + SSerie, iFolio, MyConnection);
                                    Sw.WriteStr(SId + "sacvtac.FolioUpdate:" + sacvtac.FolioUpdate, rutalog);
                                }
                                if (!Ticket)
                                {
                                    sacvtac.ActualizaVtaCCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, SSerie, iFolio, MyConnection);
                                    Sw.WriteStr(SId + "sacvtac.FolioUpdate:" + sacvtac.FolioUpdate, rutalog);
                                }

                                if (sacvtac.Error != "")
                                {
                                    Sw.WriteStr(SId + ".Error. sacvtac.ActualizaVtaCCancelacion." + SSerie + iFolio + "." + sacvtac.Error, rutalog);
                                }

                                if (Ticket)
                                {
                                    sacvtacfd.ActualizaVtaCFDCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, Sucursal + SSerie, iFolio, TipoNota, EstatusSatBD, MyConnection);
                                    Sw.WriteStr(SId + "sacvtac.FolioUpdate:" + sacvtacfd.FolioUpdate, rutalog);
                                }
                                if (!Ticket)
                                {
                                    sacvtacfd.ActualizaVtaCFDCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, SSerie, iFolio, TipoNota, EstatusSatBD, MyConnection);
                                    Sw.WriteStr(SId + "sacvtac.FolioUpdate:" + sacvtacfd.FolioUpdate, rutalog);
                                }

                                if (sacvtacfd.Error != "")
                                {
                                    Sw.WriteStr(SId + ".Error. sacvtacfd.ActualizaVtaCFDCancelacion." + SSerie + iFolio + "." + sacvtacfd.Error, rutalog);
                                }

                                LRespuesta.Text = "Se ha cancelado la factura electrónica de forma correcta";
                                MyConnection.Close();
                                MyConnection.Dispose();

                            }

                            else
                            {
                                Sw.WriteStr(SId + ".Error al cancelar el comprobante." + LeeDatXml.EstatusUUID, rutalog);
                                // EstatusUUID 202 together with a "Cancelado" status is logged as
                                // an already cancelled document and gets the same two updates. Any
                                // other combination stores only the SAT status.
                                if (LaRespuesta.XmlAcuseSAT.IndexOf("<EstatusUUID>202</EstatusUUID>") != -1 && EstatusSatBD == "Cancelado")
                                {
                                    try
                                    {
                                        // The connection is closed and reopened before these
                                        // updates. Any exception inside is logged in full and does
                                        // not reach the outer catch.
                                        MyConnection.Close();
                                        MyConnection.Open();


                                        Sw.WriteStr(SId + ".Documento ya cancelado.", rutalog);
                                        if (Ticket)
                                        {
                                            sacvtac.ActualizaVtaCCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, Sucursal + SSerie, iFolio, MyConnection);
                                        }
                                        if (!Ticket)
                                        {
                                            sacvtac.ActualizaVtaCCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, SSerie, iFolio, MyConnection);
                                        }
                                        if (sacvtac.Error != "")
                                        {
                                            Sw.WriteStr(SId + ".Error. sacvtac.ActualizaVtaCCancelacion." + SSerie + iFolio + "." + sacvtac.Error, rutalog);
                                        }

                                        if (Ticket)
                                        {
                                            sacvtacfd.ActualizaVtaCFDCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, Sucursal + SSerie, iFolio, TipoNota, EstatusSatBD, MyConnection);
                                        }
                                        if (!Ticket)
                                        {
                                            sacvtacfd.ActualizaVtaCFDCancelacion(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, SSerie, iFolio, TipoNota, EstatusSatBD, MyConnection);
                                        }
                                        if (sacvtacfd.Error != "")
                                        {
                                            Sw.WriteStr(SId + ".Error. sacvtacfd.ActualizaVtaCFDCancelacion." + SSerie + iFolio + "." + sacvtacfd.Error, rutalog);
                                        }
                                    }
                                    catch (Exception Ex)
                                    {
                                        Sw.WriteStr(SId + ".Error:" + Ex.ToString() , rutalog);     
                                    }
                                }
                                else
                                {
                                    // actualiza estatus
                                    // ***************************************************************************************************************
                                    if (Ticket)
                                    {
                                        // VtaC is not touched on this path; only the SAT status is
                                        // written to the CFD record.
                                        sacvtacfd.ActualizaVtaCFDEstatusSAT(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, Sucursal + SSerie, iFolio, EstatusSatBD, MyConnection);
                                    }
                                    if (!Ticket)
                                    {
                                        sacvtacfd.ActualizaVtaCFDEstatusSAT(Empresa, Ejercicio, Periodo, SerieBD, TipoDoc, SSerie, iFolio, EstatusSatBD, MyConnection);
                                    }
                                    Sw.WriteStr(SId + ".No se ha cancelado el coprobante, aun es vigente.", rutalog);
                                    // The status is appended again just below, so it appears twice
                                    // in the label.
                                    LRespuesta.Text = "CancelaCFDi. Solicitud de cancelación con error. Consultar en SAT estatus" + Environment.NewLine + "Resultado:" + EstatusSatBD;

                                    LRespuesta.Text = LRespuesta.Text + ". Estatus SAT:" + EstatusSatBD; 
                                }

                                // This runs after both the 202 branch and the status-only branch,
                                // so the label always ends with the sent-request notice.
                                LRespuesta.Text = LRespuesta.Text + "CancelaCFDi. Solicitud de cancelación enviada. Consultar en SAT estatus";

                                MyConnection.Close();
                                MyConnection.Dispose();
                            }
                        }
                        else
                        {
                            // An error code with no acknowledgement leaves the database unchanged,
                            // and only the code is shown.
                            Sw.WriteStr(SId + ".No se ha cancelado el coprobante, aun es vigente. Error:" + LaRespuesta.CodigoError, rutalog);
                            LRespuesta.Text = "CancelaCFDi. El SAT ha contestado con Error: " + LaRespuesta.CodigoError + ". Documento Vigente.";
                            MyConnection.Close();
                            MyConnection.Dispose();
                        }
                    }
                    catch (Exception Ex)
                    {
                        // Any exception from loading the CFDI or sending the request ends here, as
                        // does any update failure not caught further in. Both messages go to the
                        // response and the license RFC goes to the log.
                        Sw.WriteStr(SId + ".Error Cancela Comprobante." + SSerie + iFolio + "." + Ex.Message, rutalog);
                        Response.Write(PatronError.Replace("%Error%", "Error al cancelar el Folio Electónico"));
                        Response.Write(PatronError.Replace("%Error%", Ex.Message));
                        Sw.WriteStr("cfdiLicencia.RFC:" + License.RFC, rutalog);
                        MyConnection.Close();
                        MyConnection.Dispose();
                        Response.End();
                    }

                }
                else
                {
                    Response.Write(PatronError.Replace("%Error%", "No existe el Folio del Documento a cancelar"));
                    MyConnection.Close();
                    MyConnection.Dispose();
                    // Unlike the other failure paths, this one leaves with return instead of
                    // Response.End, after closing the connection.
                    return;
                }
            }
            else
            {
                // LDocumento shows "0" when Folio is absent from the query string.
                LDocumento.Text = "0";
                Response.Write(PatronError.Replace("%Error%", "Datos del Documento vacios"));
            }
        }
    }
}
