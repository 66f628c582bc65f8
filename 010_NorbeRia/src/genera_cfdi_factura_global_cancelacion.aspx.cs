/*
 * Cancels an electronic invoice (CFDI) that was already stamped and records the result. Page_Load
 * reads a session id and a comma-separated office, series and invoice key from the query string.
 * It checks the session, then reads the system parameters and the series configuration: issuer
 * RFC, certificate files, output folder and PAC license. It then finds the stored invoice XML on
 * disk and loads the signing certificate. Next it asks the eFact SDK to cancel the invoice and
 * saves the acknowledgement beside the invoice. When the acknowledgement reports status 201 or
 * 202, it marks the invoice cancelled in both invoice tables. Progress and errors go to a text
 * log, with each line prefixed by the session id, and most fatal errors write a message through
 * the shared error template and end the response.
 */
namespace NorbeRia
{
    using Dramerel.eFact.SDK.Comun;
    using Dramerel.eFact.SDK4;
    using Dramerel.eFact.SDK4.CFDI;
    using System;
    using System.Configuration;
    using System.Data.SqlClient;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.HtmlControls;
    using System.Web.UI.WebControls;

    /// <summary>
    /// Code-behind page whose whole workflow runs in Page_Load. It reports its outcome through
    /// LRespuesta or through text written straight to the response.
    /// </summary>
    public class genera_cfdi_factura_global_cancelacion : Page
    {
        protected HtmlForm form1;
        /// <summary>
        /// Shows the cancellation outcome: success, request sent but still pending, or an error
        /// code returned by the SAT.
        /// </summary>
        protected Label LRespuesta;
        /// <summary>
        /// Set to "0" only when the request has no Folio parameter.
        /// </summary>
        protected Label LDocumento;
        protected Button Button1;
        protected Label LVersion;

        protected void Page_Load(object sender, EventArgs e)
        {
            // The log writer and the log path are used on every path. Each entry starts with the
            // session id, so one shared log file can be separated by request.
            StrWrite write = new StrWrite();
            Globales globales = new Globales();
            NorbeRia.dbSAC.Conexion conexion = new NorbeRia.dbSAC.Conexion();
            // SId identifies the user session checked by LeeSesion. Folio must look like
            // "office,series,number", for example "01,A,1234".
            string session = base.Request.QueryString["SId"];
            string folio = base.Request.QueryString["Folio"];
            // Error template with a %Error% placeholder. Each failure message is put in its place
            // before it is written to the response.
            string patronError = Globales.AvisoError.ToString();
            string rutaLog = Globales.RGlobalCanc;
            // The log path is the DirectorioDefault app setting with the cancellation log name
            // appended, so the setting must end with a path separator.
            rutaLog = ConfigurationManager.AppSettings["DirectorioDefault"] + rutaLog;
            write.WriteStr(session + ".-----------------------------------------------------------INI", rutaLog);
            write.WriteStr(session + ".Proceso de Cancelación Inicializado. SesionId:" + session + " Folio Documento:" + folio, rutaLog);
            // Sets the version label before any validation, so it shows even when the request
            // fails.
            this.LVersion.Text = Globales.Version.ToString();
            string serie = "";
            string dirRutaCertificados = "";
            string certificado = "";
            string llavePrivada = "";
            string passwordCer = "";
            string claveOficina = "";
            string serieFactura = "";
            string factura = "";
            string documento = "";
            string ano = "";
            string folioCancelado = "";
            string folderSalida = "";
            string mes = "";
            // Both flags stay false unless SACParam reads the parameters without error.
            // llaveMaestra chooses where the license comes from. directorioFacElectronicaAgeMes
            // adds year\month subfolders to the output path.
            bool llaveMaestra = false;
            bool directorioFacElectronicaAgeMes = false;
            // With no Folio there is nothing to cancel. Control skips to the end of the method,
            // which sets LDocumento and writes "Datos del Documento vacios".
            if (folio != null)
            {
                try
                {
                    // A key with fewer than three comma parts throws IndexOutOfRangeException.
                    // That is logged, and Response.End stops the request. For example "01,A" fails
                    // at arrFolio[2].
                    string[] arrFolio = folio.Split(new char[] { ',' });
                    claveOficina = arrFolio[0];
                    serieFactura = arrFolio[1];
                    factura = arrFolio[2];
                }
                catch (Exception ex)
                {
                    write.WriteStr(session + ".No se tienen los parametros necesarios para el proceso.." + ex.Message, rutaLog);
                    this.Response.End();
                }
                // LeeBaseDeDatos fills MiConeccionS2 and Error. The two SqlConnection objects
                // built from it are rebuilt in the success branch below.
                conexion.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                SqlConnection myConnection = new SqlConnection(conexion.MiConeccionS2);
                // A second connection to the same database is kept for the writes done inside
                // LeeSeries. It is closed in that block's finally, so later updates use
                // myConnection.
                SqlConnection myConnectionEscritura = new SqlConnection(conexion.MiConeccionS2);
                // An empty Error means the connection settings were read. Any other value ends the
                // response before any query runs.
                if (conexion.Error != "")
                {
                    write.WriteStr(session + ".No se ha podido establecer el ODBC de la Base.", rutaLog);
                    this.Response.Write(patronError.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                    this.Response.End();
                }
                else
                {
                    write.WriteStr(session + "." + conexion.BaseValor + " Base:" + Globales.BaseDeDatos, rutaLog);
                    myConnection = new SqlConnection(conexion.MiConeccionS2);
                    myConnectionEscritura = new SqlConnection(conexion.MiConeccionS2);
                    // Both connections are opened together. If either one fails, both are disposed
                    // and the request ends with a connection error.
                    try
                    {
                        myConnection.ConnectionString = conexion.MiConeccionS2;
                        myConnection.Open();
                        myConnectionEscritura.ConnectionString = conexion.MiConeccionS2;
                        myConnectionEscritura.Open();
                    }
                    catch (Exception ex)
                    {
                        write.WriteStr(session + ".No se ha podido establecer la conexión con el servidor." + ex.Message, rutaLog);
                        myConnection.Close();
                        myConnection.Dispose();
                        myConnectionEscritura.Close();
                        myConnectionEscritura.Dispose();
                        this.Response.Write(patronError.Replace("%Error%", "No se ha podido establecer la conexión con el servidor."));
                        this.Response.End();
                    }
                }
                Licencia licencia = new Licencia();
                CertificadoSelloDigital certificadoSelloDigital = new CertificadoSelloDigital();
                new eFact();
                new Dramerel.eFact.SDK.eFact();
                Comprobante comprobante = new Comprobante();
                Dramerel.eFact.SDK.CFDI.Comprobante comprobanteV32 = new Dramerel.eFact.SDK.CFDI.Comprobante();
                ComprobanteEmisor emisor = new ComprobanteEmisor();
                Dramerel.eFact.SDK.CFDI.ComprobanteEmisor emisorV32 = new Dramerel.eFact.SDK.CFDI.ComprobanteEmisor();
                // Holds the SDK's reply to the cancellation request. It is replaced by the result
                // of SolicitudCancelacion.
                CancelcionServiceResponse respuesta = new CancelcionServiceResponse();
                NorbeRia.dbSAC.SACSesion sacsesion = new NorbeRia.dbSAC.SACSesion();
                NorbeRia.dbSAC.SACOficina oficina = new NorbeRia.dbSAC.SACOficina();
                NorbeRia.dbSAC.SACOficinaSerie sacoficinaserie = new NorbeRia.dbSAC.SACOficinaSerie();
                NorbeRia.dbSAC.SACFactC sacfactc = new NorbeRia.dbSAC.SACFactC();
                NorbeRia.dbSAC.SACFactCFD sacfactcfd = new NorbeRia.dbSAC.SACFactCFD();
                NorbeRia.dbSAC.SACParam sparam = new NorbeRia.dbSAC.SACParam();
                bool paramTicket = false;
                Xml xml = new Xml();
                try
                {
                    // A session id that LeeSesion does not find stops the request before any
                    // invoice data is read.
                    if (!sacsesion.LeeSesion(session, myConnection))
                    {
                        this.Response.Write(patronError.Replace("%Error%", "No existe la sesion"));
                        myConnectionEscritura.Dispose();
                        myConnection.Close();
                        myConnection.Dispose();
                        this.Response.End();
                    }
                }
                catch (Exception ex)
                {
                    this.Response.Write(patronError.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                    this.Response.Write(patronError.Replace("%Error%", "sacsesion.LeeSesion. " + HttpUtility.HtmlEncode(ex.Message)));
                    myConnectionEscritura.Dispose();
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                try
                {
                    // A failure to read the database version is only logged. It does not stop the
                    // cancellation.
                    globales.LeeVersionBD(myConnection);
                    write.WriteStr(session + ".Version: " + Globales.Version.ToString() + " DBVersionFecha:" + Globales.VersionBD, rutaLog);
                }
                catch (Exception ex)
                {
                    write.WriteStr(session + ".Error. " + ex.Message, rutaLog);
                }
                // The parameters must be read before the series block, because llaveMaestra
                // decides how the license is filled in.
                sparam.LeeParametros(myConnection);
                if (sparam.Error == "")
                {
                    paramTicket = sparam.ParamTicket;
                    llaveMaestra = sparam.LlaveMaestra;
                    directorioFacElectronicaAgeMes = sparam.DirectorioFacElectronicaAgeMes;
                }
                else
                {
                    write.WriteStr(session + ".Error al Leer los parámetros." + sparam.Error, rutaLog);
                    this.Response.Write(patronError.Replace("%Error%", sparam.Error));
                    myConnectionEscritura.Dispose();
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                try
                {
                    // factura must be a whole number. A value such as "12A" makes int.Parse throw,
                    // which the catch below reports as a series read error. LeeSeries receives
                    // both connections.
                    sacoficinaserie.LeeSeries(claveOficina, serieFactura, int.Parse(factura), myConnection, myConnectionEscritura);
                    if (sacoficinaserie.Error == "")
                    {
                        emisor.Rfc = sacoficinaserie.RFC;
                        emisorV32.rfc = sacoficinaserie.RFC;
                        // The certificate and key file names are later joined directly onto this
                        // directory, so the configured directory has to end with a separator.
                        dirRutaCertificados = sacoficinaserie.CFDDirectorio;
                        certificado = sacoficinaserie.CFDCertificado;
                        llavePrivada = sacoficinaserie.CFDLlavePrivada;
                        passwordCer = sacoficinaserie.CFDCertificadoPass;
                        folderSalida = sacoficinaserie.CFDFolderSalida;
                        // When llaveMaestra is set, the license uses a fixed RFC and SDK key
                        // instead of the series' own values. The folio range and the PAC user and
                        // password always come from the series. licencia.Serie gets the local
                        // serie, which is still empty at this point.
                        if (llaveMaestra)
                        {
                            licencia.RFC = "AAA010101AAA";
                            licencia.Serie = serie;
                            licencia.FolioInicial = sacoficinaserie.FolioInicial;
                            licencia.FolioFinal = sacoficinaserie.FolioFinal;
                            licencia.ClaveLicenciaSDK = "<SDK_LICENSE_KEY>";
                            licencia.PACUsuario = sacoficinaserie.PACUsuario;
                            licencia.PACContraseña = sacoficinaserie.PACContraseña;
                        }
                        else
                        {
                            licencia.RFC = sacoficinaserie.RFC;
                            licencia.Serie = serie;
                            licencia.FolioInicial = sacoficinaserie.FolioInicial;
                            licencia.FolioFinal = sacoficinaserie.FolioFinal;
                            licencia.ClaveLicenciaSDK = sacoficinaserie.CFDLicencia;
                            licencia.PACUsuario = sacoficinaserie.PACUsuario;
                            licencia.PACContraseña = sacoficinaserie.PACContraseña;
                        }
                    }
                    else
                    {
                        write.WriteStr(session + ".Error al leer la Serie." + sacoficinaserie.Error, rutaLog);
                        this.Response.Write(patronError.Replace("%Error%", sacoficinaserie.Error));
                        myConnection.Close();
                        myConnection.Dispose();
                        this.Response.End();
                    }
                }
                catch (Exception ex)
                {
                    write.WriteStr(session + ".Error al leer la Serie." + ex.Message, rutaLog);
                    this.Response.Write(patronError.Replace("%Error%", "sacoficinaserie.LeeSeries. Error al leer la Serie"));
                    this.Response.Write(patronError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + sacoficinaserie.Error));
                    this.Response.Write(patronError.Replace("%Error%", "sacoficinaserie.LeeSeries. " + HttpUtility.HtmlEncode(ex.Message)));
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                finally
                {
                    myConnectionEscritura.Close();
                    myConnectionEscritura.Dispose();
                }
                try
                {
                    // LeeFactCFD finds the stored invoice record. It supplies the file name, the
                    // invoice date and, later, ExisteFolio, which decides whether cancellation is
                    // attempted.
                    sacfactcfd.LeeFactCFD(claveOficina, serieFactura, factura, myConnection);
                    if (sacfactcfd.Error == "")
                    {
                        // The record stores the PDF name. The XML sent for cancellation has the
                        // same base name with an .xml extension, so "F1234.pdf" becomes
                        // "F1234.xml".
                        documento = sacfactcfd.NombreCFD.Replace(".pdf", ".xml");
                        ano = sacfactcfd.FechaFactura.Year.ToString();
                        // The month is padded to two digits. With per-month folders on, a March
                        // invoice is looked up in folderSalida + year + "\03\".
                        mes = sacfactcfd.FechaFactura.Month.ToString().PadLeft(2, '0');
                        if (directorioFacElectronicaAgeMes)
                        {
                            folderSalida = folderSalida + ano + @"\" + mes + @"\";
                        }
                    }
                    else
                    {
                        write.WriteStr(session + ".Error al leer Folio existe." + sacfactcfd.Error, rutaLog);
                        this.Response.Write(patronError.Replace("%Error%", sacfactcfd.Error));
                        myConnection.Close();
                        myConnection.Dispose();
                        this.Response.End();
                    }
                    // Reads the stored XML so that its Version can choose the 3.3 or 3.2
                    // comprobante object below. A missing file throws and ends the request in the
                    // catch.
                    xml.LeeXml(folderSalida + documento);
                }
                catch (Exception ex)
                {
                    this.Response.Write(patronError.Replace("%Error%", "sacfactcfd.LeeFactCFD. Error al obtener Folio Electónico Existente"));
                    this.Response.Write(patronError.Replace("%Error%", "sacfactcfd.LeeFactCFD. " + HttpUtility.HtmlEncode(ex.Message)));
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                try
                {
                    // A missing certificate directory is logged here. The condition below then
                    // sends the request to the "no certificate data" error.
                    bool existeDir = System.IO.Directory.Exists(dirRutaCertificados);
                    if (!existeDir)
                    {
                        write.WriteStr(session + ".No existen la Ruta:" + dirRutaCertificados, rutaLog);
                    }
                    // Both tests must pass before the certificate and private key are loaded. An
                    // empty directory name or a missing directory throws
                    // InvalidOperationException, which the outer catch reports.
                    if (dirRutaCertificados != "" & existeDir)
                    {
                        try
                        {
                            certificadoSelloDigital = CertificadoSelloDigital.CargarDesdeArchivo(dirRutaCertificados + certificado, dirRutaCertificados + llavePrivada, passwordCer);
                        }
                        catch (Exception ex)
                        {
                            write.WriteStr(session + ".Fact. Certificado:", rutaLog);
                            write.WriteStr(session + "." + dirRutaCertificados + certificado, rutaLog);
                            write.WriteStr(session + "." + dirRutaCertificados + llavePrivada, rutaLog);
                            write.WriteStr(session + ".Error al Leer el Certificado." + ex.Message, rutaLog);
                            myConnection.Close();
                            myConnection.Dispose();
                            // The exception is rethrown after logging the full file paths, so the
                            // outer catch writes the user-facing message and ends the response.
                            throw;
                        }
                    }
                    else
                    {
                        write.WriteStr(session + ".No existen los datos del Certificado para generar El Sello Digital", rutaLog);
                        myConnection.Close();
                        myConnection.Dispose();
                        throw new InvalidOperationException("No existen los datos del Certificado para generar El Sello Digital");
                    }
                }
                catch (Exception ex)
                {
                    this.Response.Write(patronError.Replace("%Error%", "Error al leer el Certificado."));
                    this.Response.Write(patronError.Replace("%Error%", HttpUtility.HtmlEncode(ex.Message)));
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                // Anything other than "3.3", including an empty Version, is handled as a version
                // 3.2 document.
                if (xml.Version == "3.3")
                {
                    comprobante.Serie = serieFactura;
                    comprobante.Version = "3.3";
                    comprobante.Folio = factura;
                }
                else
                {
                    comprobanteV32.serie = serieFactura;
                    comprobanteV32.version = "3.2";
                    comprobanteV32.folio = factura;
                }
                // Cancellation is attempted only when LeeFactCFD reported an existing folio.
                // Otherwise a "No existe el Folio" message is written and the method goes on to
                // close the connection.
                if (sacfactcfd.ExisteFolio)
                {
                    try
                    {
                        write.WriteStr(session + ".Cancela Comprobante." + claveOficina + "," + serieFactura + "," + factura, rutaLog);
                        // The comprobante is loaded again from disk with Path.Combine. That
                        // resolves to the same file as the concatenated path used by LeeXml.
                        Comprobante cancelacion = Comprobante.CargarArchivo(System.IO.Path.Combine(folderSalida, documento));
                        System.Net.WebProxy proxy = null;
                        // The request uses the license, the loaded certificate and the stored
                        // comprobante, with no proxy. The reply carries an error code and the SAT
                        // acknowledgement XML.
                        respuesta = eFact.SolicitudCancelacion(licencia, certificadoSelloDigital, cancelacion, "", "02", proxy);
                        write.WriteStr(session + ".cfdiResultadoSolicitudCancelacion.CodigoError:" + respuesta.CodigoError, rutaLog);
                        write.WriteStr(session + ".cfdiResultadoSolicitudCancelacion.XmlAcuseSAT:" + respuesta.XmlAcuseSAT, rutaLog);
                        // The non-short-circuit | accepts the reply when either there is no error
                        // code or an acknowledgement came back. Only an error code with an empty
                        // acknowledgement goes to the "still valid" branch.
                        if (respuesta.CodigoError == "" | respuesta.XmlAcuseSAT != "")
                        {
                            try
                            {
                                write.WriteStr(session + ".Guarda Acuse.", rutaLog);
                                // The acknowledgement is saved beside the invoice with "Canc"
                                // added before the extension, so "F1234.xml" is saved as
                                // "F1234Canc.xml". It is then read back to log its EstatusUUID.
                                System.IO.File.WriteAllText(folderSalida + documento.Replace(".xml", "Canc.xml"), respuesta.XmlAcuseSAT, System.Text.Encoding.UTF8);
                                xml.LeeXmlCanc(folderSalida + documento.Replace(".xml", "Canc.xml"));
                                write.WriteStr(session + ".Respuesta:" + xml.EstatusUUID, rutaLog);
                                write.WriteStr(session + ".Acuse guardado.", rutaLog);
                            }
                            catch (Exception ex)
                            {
                                write.WriteStr(session + ".Error en Acuse: " + ex.Message, rutaLog);
                                write.WriteStr(session + ".Xml Acuse: " + respuesta.XmlAcuseSAT, rutaLog);
                                write.WriteStr(session + ".CodeError:" + respuesta.CodigoError, rutaLog);
                            }
                            write.WriteStr(session + ".Consulta Estatus SAT.", rutaLog);
                            // The status is found by a plain text search of the acknowledgement.
                            // Only an element written exactly as <EstatusUUID>201</EstatusUUID>
                            // counts as a successful cancellation.
                            if (respuesta.XmlAcuseSAT.IndexOf("<EstatusUUID>201</EstatusUUID>") != -1)
                            {
                                write.WriteStr(session + ".Folio Cancelado:" + serie + folioCancelado, rutaLog);
                                write.WriteStr(session + ".--------------------------", rutaLog);
                                // Both invoice tables are updated. An error in either update is
                                // logged but does not stop the other update or change the success
                                // message.
                                sacfactc.ActualizaFactCCancelacion(claveOficina, serieFactura, factura, myConnection);
                                if (sacfactc.Error != "")
                                {
                                    write.WriteStr(session + ".Error. sacfactc.ActualizaFactCCancelacion." + claveOficina + "," + serieFactura + "," + factura + "." + sacfactc.Error, rutaLog);
                                }
                                sacfactcfd.ActualizaFactCFDCancelacion(claveOficina, serieFactura, factura, myConnection);
                                if (sacfactcfd.Error != "")
                                {
                                    write.WriteStr(session + ".Error. sacfactcfd.ActualizaFactCFDCancelacion." + claveOficina + "," + serieFactura + "," + factura + "." + sacfactcfd.Error, rutaLog);
                                }
                                this.LRespuesta.Text = "Se ha cancelado la factura electrónica de forma correcta";
                            }
                            else
                            {
                                write.WriteStr(session + ".Error al cancelar el comprobante." + xml.EstatusUUID, rutaLog);
                                // A 202 status is logged as already cancelled and gets the same
                                // table updates as 201. The connection is closed and reopened
                                // first, so the updates run on a freshly opened connection.
                                if (respuesta.XmlAcuseSAT.IndexOf("<EstatusUUID>202</EstatusUUID>") != -1)
                                {
                                    myConnection.Close();
                                    myConnection.Open();
                                    write.WriteStr(session + ".Documento ya cancelado.", rutaLog);
                                    sacfactc.ActualizaFactCCancelacion(claveOficina, serieFactura, factura, myConnection);
                                    if (sacfactc.Error != "")
                                    {
                                        write.WriteStr(session + ".Error. sacfactc.ActualizaFactCCancelacion." + claveOficina + "," + serieFactura + "," + factura + "." + sacfactc.Error, rutaLog);
                                    }
                                    sacfactcfd.ActualizaFactCFDCancelacion(claveOficina, serieFactura, factura, myConnection);
                                    if (sacfactcfd.Error != "")
                                    {
                                        write.WriteStr(session + ".Error. sacfactcfd.ActualizaFactCFDCancelacion." + claveOficina + "," + serieFactura + "," + factura + "." + sacfactcfd.Error, rutaLog);
                                    }
                                    this.LRespuesta.Text = "Se ha cancelado la factura electrónica de forma correcta";
                                }
                                else
                                {
                                    write.WriteStr(session + ".No se ha cancelado el coprobante, aun es vigente.", rutaLog);
                                    this.LRespuesta.Text = "CancelaCFDi. Solicitud de cancelación enviada. Consultar en SAT estatus";
                                }
                                // In both non-201 outcomes the pending-status message is still
                                // written through the error template and the response is ended.
                                // For a 202 this happens after the success label has been set.
                                this.Response.Write(patronError.Replace("%Error%", "CancelaCFDi. Solicitud de cancelación enviada. Consultar en SAT estatus"));
                                myConnection.Close();
                                myConnection.Dispose();
                                this.Response.End();
                            }
                        }
                        else
                        {
                            write.WriteStr(session + ".No se ha cancelado el coprobante, aun es vigente. Error:" + respuesta.CodigoError, rutaLog);
                            this.LRespuesta.Text = "CancelaCFDi. El SAT ha contestado con Error: " + respuesta.CodigoError + ". Documento Vigente.";
                        }
                    }
                    catch (System.Threading.ThreadAbortException)
                    {
                        throw;
                    }
                    catch (Exception ex)
                    {
                        write.WriteStr(session + ".Error Cancela Comprobante." + claveOficina + "," + serieFactura + "," + factura, rutaLog);
                        this.Response.Write(patronError.Replace("%Error%", "Error al cancelar el Folio Electónico"));
                        this.Response.Write(patronError.Replace("%Error%", HttpUtility.HtmlEncode(ex.Message)));
                        myConnection.Close();
                        myConnection.Dispose();
                        this.Response.End();
                    }
                }
                else
                {
                    this.Response.Write(patronError.Replace("%Error%", "No existe el Folio del Documento a cancelar"));
                }
                // Reached when the folio did not exist or the cancellation finished without ending
                // the response. The connection is closed, and the log separator marks the end of
                // this session's entries.
                myConnection.Close();
                myConnection.Dispose();
                write.WriteStr(session + ".--------------------------", rutaLog);
                // Returning here keeps a request that had a Folio from also getting the "Datos del
                // Documento vacios" message below.
                return;
            }
            this.LDocumento.Text = "0";
            this.Response.Write(patronError.Replace("%Error%", "Datos del Documento vacios"));
        }
    }
}
