/*
 * Serves a web form that emails an issued electronic invoice to a customer. On the first load, the
 * page reads a session id and one or two dash-separated document keys from the query string. It
 * checks the session, looks up the invoice, customer, branch and office in the database, and
 * prefills the recipient, copy and subject fields. When the send button posts back, the click
 * handler repeats the same lookups from the query string and finds the folder that holds the
 * invoice files. It then builds an HTML message with the PDF and XML attached, sends it over SMTP
 * with the office's account, records the send against the customer and redirects to a result page.
 * Most failures are written to a log file tagged with the session id, or shown through an error
 * template, and then the response is ended.
 */
using System;
using System.Data.SqlClient;
using Dramerel.eFact.SDK;
using System.Net;
using System.Net.Mail;
using System.IO;
using System.Configuration;
using System.Globalization;

using NorbeRia.dbSAC;

namespace NorbeRia
{
    /// <summary>
    /// Code-behind for the confirm-and-send page. It keeps nothing of its own between requests
    /// apart from what the form controls carry back, so both handlers rebuild the invoice context
    /// from the query string and the database.
    /// </summary>
    public class enviacorreoconfirm : System.Web.UI.Page
    {
        /// <summary>
        /// Controls declared to match the markup by ID. The labels show the document data, and the
        /// input boxes hold the editable sender, recipient, copy, subject and message values that
        /// Send_Click reads back.
        /// </summary>
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.WebControls.Label LbEmpresa;
        protected System.Web.UI.WebControls.Label LbBoletoL;
        protected System.Web.UI.WebControls.Label LbBoleto;
        protected System.Web.UI.WebControls.Label LbBoletoL2;
        protected System.Web.UI.WebControls.Label LbFechaBoleto;
        protected System.Web.UI.WebControls.Label LbFactura;
        protected System.Web.UI.WebControls.Label LbLinkPdf;
        protected System.Web.UI.WebControls.Label LbLinkXml;
        protected System.Web.UI.WebControls.Label LbFechaFactura;
        protected System.Web.UI.HtmlControls.HtmlInputText inNombreEnvia;
        protected System.Web.UI.WebControls.RequiredFieldValidator RequiredFieldValidator1;
        /// <summary>
        /// The sender name and address boxes are validated in the markup, but Send_Click sends from
        /// the office account, not from these boxes.
        /// </summary>
        protected System.Web.UI.HtmlControls.HtmlInputText inEnviaCorreo;
        protected System.Web.UI.WebControls.RequiredFieldValidator RequiredFieldValidator2;
        protected System.Web.UI.HtmlControls.HtmlInputText inNombrePara;
        protected System.Web.UI.WebControls.RequiredFieldValidator RequiredFieldValidator3;
        /// <summary>
        /// Recipient address. It is prefilled with the customer email on first load, and Send_Click
        /// uses whatever the user leaves here as the only To address.
        /// </summary>
        protected System.Web.UI.HtmlControls.HtmlInputText inParaCorreo;
        /// <summary>
        /// Copy addresses separated by semicolons. Send_Click adds each non-empty entry as a blind
        /// copy and stores the raw text with the send record.
        /// </summary>
        protected System.Web.UI.HtmlControls.HtmlInputText inParaCorreoCC;
        /// <summary>
        /// Prefilled with the office subject prefix and the invoice number; it is sent exactly as
        /// the user leaves it.
        /// </summary>
        protected System.Web.UI.HtmlControls.HtmlInputText inAsunto;
        /// <summary>
        /// Free text appended after the templated body and also stored in the send record.
        /// </summary>
        protected System.Web.UI.HtmlControls.HtmlTextArea inMensaje;
        protected System.Web.UI.WebControls.Button Send;

        /// <summary>
        /// Set to an empty string on every load of the page.
        /// </summary>
        public string PdfLink { get; set; }

        /// <summary>
        /// Runs on every request. The invoice lookups and form prefill happen only on the first
        /// GET, because a postback must keep the values the user edited; the icon labels are reset
        /// on every request, postbacks included, before Send_Click runs.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            // Every log entry below goes through this writer to the file at path, prefixed with
            // the session id, so lines from concurrent requests in the same file can be told
            // apart.
            StrWrite str = new StrWrite();
            Globales mvarGlobales = new Globales();
            Conexion conn = new Conexion();

            // Error template. Each failure replaces the %Error% placeholder with its own text and
            // writes the result to the response.
            string AlertaErr = Globales.AvisoError.ToString();
            // Carpeta Temporal archivo log
            string path = Globales.RCorreo;
            // The log location is the DirectorioDefault setting followed by Globales.RCorreo,
            // joined as plain strings with no separator added between them.
            path = ConfigurationManager.AppSettings["DirectorioDefault"] + path;

            // SId names the session checked against the database. VtaC and FactC carry the
            // document key in one of two dash-separated formats, and Tipo decides whether the
            // office copy address is prefilled.
            string SessionId = Request.QueryString["SId"];

            string SacVtaC = Request.QueryString["VtaC"];
            string SacFactC = Request.QueryString["FactC"];
            string xTipo    = Request.QueryString["Tipo"];

            // ---
            str.WriteStr(SessionId + ".-----------------------------------------------------------INI", path);
            // Null keys concatenate as empty text, so this line shows whichever key was given, or
            // both run together.
            str.WriteStr(SessionId + ".Proceso Confirm Envia Correo. SesionId:" + SessionId + " Folio Documento:" + SacVtaC + SacFactC, path);
            // ---
            String version = Globales.Version.ToString();
            
            string xSucursal = "";
            string xDocumento = "";
            string xDocumentoC = "";
            string xTransaccion = "";
            string xCuenta = "";
            string xSucX = "";
            string xDocumentoX = "";
            string xDocumentoCX = "";
            string xSerieCFD = "";
            string xFacturaCFD = "";
            string xCliente = "";
            string xAno = "";
            string xMes = "";
            string XClienteEmail = "";
            string XClienteNombre = "";
            string XClienteFacturar = "";
            string XClienteDirNum = "";
            string XClienteDirNumExt = "";
            string XClienteDirCol = "";

            string XClienteCP = "";
            string xFactCFDTF = "";
            string Oficina = "";
            string EMailFactElect = "";
            string EMailPass = "";
            string EMailNombreFactElect = "";
            string EMailAsuntoFactElect = "";
            string EMailCopiaFactElect = "";

            string EMailServer = "";
            int EMailPuerto = 0;
            string EMailTextoFactElect = "";
            string FactSerie = "";
            int iFiscal = 0;

            // At least one document key is required. With neither, only an error block is written
            // and the handler returns without touching the database.
            if (SacVtaC != null || SacFactC != null)
            {
                // Lookups run only on the first request. On a postback the controls already hold
                // their values, and filling them again would overwrite what the user typed.
                if (IsPostBack == false)
                {
                    SqlConnection MiConeccion;
                    SqlConnection MiConeccion2;
                    try
                    {
                        if (SacVtaC != null)
                        {
                            // VtaC needs at least five dash-separated parts. For example,
                            // "S-D-C-T-K" gives xSucursal S, xDocumento D, xDocumentoC C,
                            // xTransaccion T and xCuenta K. Fewer parts throw an index exception,
                            // which the catch logs before ending the response; extra parts are
                            // ignored.
                            string[] xValores = SacVtaC.Split('-');
                            xSucursal = xValores[0].ToString();
                            xDocumento = xValores[1].ToString();
                            xDocumentoC = xValores[2].ToString();
                            xTransaccion = xValores[3].ToString();
                            xCuenta = xValores[4].ToString();
                        }
                        if (SacFactC != null)
                        {
                            // FactC needs at least three parts. For example, "F-A-123" gives
                            // FactSerie F, xSucX A and xDocumentoX 123; later these become the
                            // office key, the shown series and the shown number.
                            string[] xValoresF = SacFactC.Split('-');
                            FactSerie = xValoresF[0].ToString();
                            xSucX = xValoresF[1].ToString();
                            xDocumentoX = xValoresF[2].ToString();
                        }
                    }
                    catch (Exception error) 
                    {
                        str.WriteStr(SessionId + ".No se tienen los parametros necesarios para el proceso..." + error.Message, path);
                        // Ends the response here, so no lookup runs with unparsed keys.
                        Response.End();
                    }

                    // LeeBaseDeDatos fills conn.MiConeccionS2 and conn.Error from the global
                    // connection name and database; both connections below use that same string.
                    conn.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                    MiConeccion = new SqlConnection(conn.MiConeccionS2);
                    MiConeccion2 = new SqlConnection(conn.MiConeccionS2);
                    // A non-empty Error means no usable connection string, so the response ends
                    // before any Open is tried.
                    if (conn.Error != "")
                    {
                        str.WriteStr(SessionId + ".No se ha podido establecer el ODBC de la Base.", path);
                        Response.Write(AlertaErr.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                        Response.End();
                    }
                    else
                    {
                        str.WriteStr(SessionId + "." + conn.BaseValor + " Base:" + Globales.BaseDeDatos, path);
                        MiConeccion = new SqlConnection(conn.MiConeccionS2);
                        MiConeccion2 = new SqlConnection(conn.MiConeccionS2);
                        // The Unload handler disposes both connections when the page finishes,
                        // which covers the paths that end normally without closing them. It
                        // disposes whatever objects the two variables refer to at that time.
                        Unload += delegate { MiConeccion.Dispose(); MiConeccion2.Dispose(); };
                        // Two connections are opened because LeeVtaC and LeeFactC each take a
                        // second connection alongside the first.
                        try
                        {
                            MiConeccion.ConnectionString = conn.MiConeccionS2;
                            MiConeccion.Open();
                            MiConeccion2.ConnectionString = conn.MiConeccionS2;
                            MiConeccion2.Open();
                        }
                        catch (Exception error)
                        {
                            str.WriteStr(SessionId + ".No se ha podido establecer la conexión con el servidor." + error.Message, path);
                            MiConeccion.Close();
                            MiConeccion.Dispose();
                            MiConeccion2.Close();
                            MiConeccion2.Dispose();
                            Response.End();
                        }
                    }

                    // One reader object per table. Each is filled by its Lee method and exposes
                    // its values and an Error string as properties.
                    SACSesion sacsesion = new SACSesion();
                    SACOficina sacoficina = new SACOficina();
                    SACVtaC sacvtac = new SACVtaC();
                    SACVtaCFD sacvtacfd = new SACVtaCFD();
                    SACParam sacparam = new SACParam();
                    SACCliente saccliente = new SACCliente();
                    SACSucursal sacsucursal = new SACSucursal();
                    SACFactC sacfactc = new SACFactC();
                    SACFactCFD sacfactcfd = new SACFactCFD();

                    try
                    {
                        // LeeSesion returns false for an unknown session id. That stops the page
                        // before any document data is shown.
                        if (sacsesion.LeeSesion(SessionId, MiConeccion) == false)
                        {
                            Response.Write(AlertaErr.Replace("%Error%", "No existe la sesion"));
                            MiConeccion.Close();
                            MiConeccion.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception error)
                    {
                        Response.Write(AlertaErr.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                        Response.Write(AlertaErr.Replace("%Error%", "sacsesion.LeeSesion. " + error.Message));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }

                    // ---
                    sacparam.LeeParametros(MiConeccion);
                    if (sacparam.Error == "")
                    {
                        String xRutaArchivos = sacparam.RutaArchivos + "\\";
                        String xMailServer = sacparam.MailServer;
                        int xMailServerPort = sacparam.MailServerPort;
                        bool xFacturacionElectronicaPorMes = sacparam.DirectorioFacElectronicaAgeMes;
                    }
                    else
                    {
                        str.WriteStr(SessionId + "." + sacparam.Error, path);
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }
                    // ---

                    try
                    {
                        // For a VtaC key, the invoice series, number and customer come from the
                        // sale record. The year and month come from FechaFactura, with the month
                        // padded to two digits; for example, month 3 becomes "03".
                        if (SacVtaC != null)
                        {
                            str.WriteStr(SessionId + ".ParamVtaC:" + SacVtaC, path);
                            sacvtac.LeeVtaC(xSucursal, xDocumento, xDocumentoC, xTransaccion, xCuenta, MiConeccion, MiConeccion2);
                            if (sacvtac.Error == "")
                            {
                                xSerieCFD = sacvtac.SerieCFD;
                                xFacturaCFD = sacvtac.FacturaCFD;
                                xCliente = sacvtac.Cliente;

                                xAno = sacvtac.FechaFactura.Year.ToString();
                                xMes = sacvtac.FechaFactura.Month.ToString().PadLeft(2, '0');
                                LbBoleto.Text = sacvtac.AuxVta1;
                                LbFechaBoleto.Text = sacvtac.FechaVtaC;
                                // Series and number are joined without a separator; for example,
                                // series A and number 123 show as A123.
                                LbFactura.Text = xSerieCFD + xFacturaCFD;
                                LbFechaFactura.Text = sacvtac.FechaCFD;
                            }
                            else
                            {
                                str.WriteStr(SessionId + "." + sacvtac.Error, path);
                                MiConeccion.Close();
                                MiConeccion.Dispose();
                                Response.End();
                            }
                        }
                    }
                    catch (Exception error)
                    {
                        str.WriteStr(SessionId + ".Error al leer los datos generales de la Factura - SACVtaC." + error.Message, path);
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }
                    
                    try
                    {
                        // For a FactC key, the shown series is xSucX and the number is
                        // xDocumentoX, taken from the key itself. The customer and dates come from
                        // LeeFactC. If both keys are given, this block runs second and its values
                        // replace the VtaC ones.
                        if (SacFactC != null)
                        {
                            str.WriteStr(SessionId + ".ParamFactC:" + FactSerie, path);
                            sacfactc.LeeFactC(FactSerie, xSucX, xDocumentoX, MiConeccion, MiConeccion2);
                            if (sacfactc.Error == "")
                            {
                                xSerieCFD = xSucX;
                                xFacturaCFD = xDocumentoX;
                                xCliente = sacfactc.Cliente;

                                // On first load the FactC date parts come from Fecha. They are not
                                // used further in this handler.
                                xAno = sacfactc.Fecha.Year.ToString();
                                xMes = sacfactc.Fecha.Month.ToString().PadLeft(2, '0');
                                LbBoleto.Text = sacfactc.AuxVta1;
                                LbFechaBoleto.Text = sacfactc.FechaVtaC;
                                LbFactura.Text = xSerieCFD + xFacturaCFD;
                                LbFechaFactura.Text = sacfactc.FechaStr;
                            }
                            else
                            {
                                str.WriteStr(SessionId + "." + sacfactc.Error, path);
                                MiConeccion.Close();
                                MiConeccion.Dispose();
                                Response.End();
                            }
                        }
                    }
                    catch (Exception error)
                    {
                        str.WriteStr(SessionId + ".Error al leer los datos generales de la Factura - SACFactC." + error.Message, path);
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }

                    // The resolved series, number and customer are logged before the remaining
                    // lookups, so a failure further on can be traced to the document.
                    str.WriteStr(SessionId + ".SerieCFD:" + xSerieCFD, path);
                    str.WriteStr(SessionId + ".FacturaCFD:" + xFacturaCFD, path);
                    str.WriteStr(SessionId + ".Cliente:" + xCliente, path);

                    try
                    {
                        // Reads the stored electronic document for the sale using the VtaC parts,
                        // which stay empty strings when only FactC was given. Any exception shows
                        // both a fixed message and the exception text, then ends the response.
                        sacvtacfd.LeeVtaCFD(xSucursal, xDocumento, xDocumentoC, xTransaccion, xCuenta, MiConeccion);
                        string xfact = sacvtacfd.NombreCFD;
                    }
                    catch (Exception error)
                    {
                        Response.Write(AlertaErr.Replace("%Error%", "sacvtacfd.LeeVtaCFD. Error al obtener Folio Electónico Existente"));
                        Response.Write(AlertaErr.Replace("%Error%", "sacvtacfd.LeeVtaCFD. " + error.Message));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }

                    try
                    { 
                        // For a FactC key, the office is first taken from FactSerie, the first key
                        // segment. The branch lookup below may replace it.
                        if (SacFactC != null)
                        {
                            sacfactcfd.LeeFactCFD(FactSerie, xSucX, xDocumentoX, MiConeccion);
                            string xfact = sacfactcfd.NombreCFD;
                            Oficina = FactSerie;
                        }
                    }
                    catch (Exception error)
                    {
                        Response.Write(AlertaErr.Replace("%Error%", "sacfactcfd.LeeFactCFD. Error al obtener Folio Electónico Existente"));
                        Response.Write(AlertaErr.Replace("%Error%", "sacfactcfd.LeeFactCFD. " + error.Message));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // The customer's name and email become the default recipient in the form.
                        saccliente.LeeClienteEmail(xCliente, MiConeccion);
                        XClienteNombre = saccliente.Nombre;
                        XClienteEmail = saccliente.Email;
                        if (SacFactC != null)
                        {
                            Oficina = FactSerie;
                        }
                    }
                    catch (Exception error)
                    {
                        Response.Write(AlertaErr.Replace("%Error%", "saccliente.LeeCliente. Error al obtener los datos del Cliente"));
                        Response.Write(AlertaErr.Replace("%Error%", "saccliente.LeeCliente. " + error.Message));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // Only a VtaC key fills xSucursal. With just FactC, the branch is first
                        // found from Oficina (FactSerie). Either way, LeeSucursalOficina then
                        // gives the office whose mail settings are used.
                        if (xSucursal == "")
                        {
                            sacsucursal.LeeSucursalSucursal(Oficina, MiConeccion);
                            xSucursal = sacsucursal.Sucursal;
                        }

                        sacsucursal.LeeSucursalOficina(xSucursal, MiConeccion);
                        if (sacsucursal.Error == "")
                        {
                            Oficina = sacsucursal.Oficina;
                        }
                        else
                        {
                            str.WriteStr(SessionId + ".Error al leer los datos de la Sucursal Oficina." + sacsucursal.Error, path);
                            Response.Write(AlertaErr.Replace("%Error%", "Error al leer los datos de la Sucursal Oficina." + sacsucursal.Error));
                            MiConeccion.Close();
                            MiConeccion.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception error)
                    {
                        str.WriteStr(SessionId + ".Error al leer los datos de la Sucursal Oficina." + error.Message, path);
                        Response.Write(AlertaErr.Replace("%Error%", "sacsucursal.LeeSucursalOficina. " + error.Message));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }

                    try
                    {
                        // The office supplies the sender account, display name, subject prefix,
                        // copy address and body text. Its mail server and port are taken only when
                        // set, meaning a non-empty server and a non-zero port.
                        sacoficina.LeeOficina(Oficina, MiConeccion);
                        if (sacoficina.Error == "")
                        {
                            EMailFactElect = sacoficina.CorreoFactElect;
                            EMailPass = sacoficina.PasswordCorreoFactElect;
                            EMailNombreFactElect = sacoficina.NombreFactElect;
                            EMailAsuntoFactElect = sacoficina.AsuntoFactElect;
                            EMailCopiaFactElect = sacoficina.CorreoCopiaFactElect;
                            EMailTextoFactElect = sacoficina.TextoFactElect;

                            if (sacoficina.MailServer != "")
                            {
                                EMailServer = sacoficina.MailServer;
                            }
                            if (sacoficina.MailServerPort != 0)
                            {
                                EMailPuerto = sacoficina.MailServerPort;
                            }
                        }
                        else
                        {
                            str.WriteStr(SessionId + ".Error al leer los datos de la Oficina." + sacoficina.Error, path);
                            Response.Write(AlertaErr.Replace("%Error%", "Error al leer los datos de la Oficina." + sacoficina.Error));
                            MiConeccion.Close();
                            MiConeccion.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception error)
                    {
                        str.WriteStr(SessionId + ".Error al leer los datos de la Oficina." + error.Message, path);
                        Response.Write(AlertaErr.Replace("%Error%", "sacoficina.LeeOficina. " + error.Message));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }

                    // Company name and the label text come from globals, and the same text is
                    // shown in both label positions.
                    LbEmpresa.Text = Globales.NombreEmpresa;
                    LbBoletoL.Text = Globales.BoletoL;
                    LbBoletoL2.Text = Globales.BoletoL;
                    // The subject is the office prefix plus the invoice; for example, prefix P
                    // with A123 gives "P - Factura: A123".
                    inAsunto.Value = EMailAsuntoFactElect + " - Factura: " + xSerieCFD + xFacturaCFD;
                    // Tipo "1" prefills the copy field with the office copy address; any other
                    // value, or none, leaves it empty for the user.
                    if (xTipo == "1")
                    {
                        inParaCorreoCC.Value = EMailCopiaFactElect;
                    }
                    
                    // Customer name and address from LeeClienteEmail go into the editable
                    // recipient boxes.
                    inNombrePara.Value = XClienteNombre;
                    inParaCorreo.Value = XClienteEmail;

                }

                // These run on every request, postback included. Label renders Text without
                // encoding, so the image tags appear as icons.
                PdfLink = "";
                LbLinkPdf.Text = "<img src=\"/SAC7Web/img/ICOAdobe.gif\" alt=\"Comprobante CFD - Pdf\" border=\"0\">";
                LbLinkXml.Text = "<img src=\"/SAC7Web/img/ICOXml.gif\" alt=\"Comprobante CFD - Xml\" border=\"0\">";
                
                str.WriteStr(SessionId + ".-----------------------------------------------------------FIN", path);
            }
            else
            {
                // The error block is written, but return only leaves Page_Load; the rest of the
                // page still renders afterwards.
                Response.Write(AlertaErr.Replace("%Error%", "Datos del Documento vacios"));
                return;
            }
            // ---
        }

        /// <summary>
        /// Handles the send button. The earlier lookups are not kept between requests, so it
        /// repeats them from the query string in the same order, then resolves FactSerie and the
        /// output folder, builds and sends the message, records the send and redirects. Any fatal
        /// step ends the response through the error template.
        /// </summary>
        protected void Send_Click(object sender, EventArgs e)
        {
            StrWrite str = new StrWrite();
            Globales mvarGlobales = new Globales();
            Conexion conn = new Conexion();

            // %Empresa% is filled once here, so every error this handler shows carries the company
            // name; %Error% is still filled per message.
            string AlertaErr = Globales.AvisoError.ToString().Replace("%Empresa%", Globales.NombreEmpresa);
            // Carpeta Temporal archivo log
            string path = Globales.RCorreo;
            String pathDefault = ConfigurationManager.AppSettings["DirectorioDefault"];
            // Default folder for the invoice files. It is replaced by the series' CFDFolderSalida
            // when LeeSeries succeeds.
            String pathProceso = ConfigurationManager.AppSettings["DirectorioArchivos"];  // Paths es con \ al final
            
            
            // Same log file as Page_Load: DirectorioDefault followed by Globales.RCorreo.
            path = pathDefault + path;

            // Recipient and copies are read from the posted form, so any edits the user made to
            // the prefilled values are what gets used.
            string XClienteEmail        = inParaCorreo.Value;
            // Split never returns an empty array. An empty field gives one empty entry, which is
            // skipped when the copies are added.
            string[] XClienteEmailCopia = inParaCorreoCC.Value.Split(';');
            // ---
            
            MailMessage       message;
            SmtpClient        smtp;
            // ---

            string SessionId = Request.QueryString["SId"];
            // The query string still carries the keys on postback, because the form posts back to
            // the same URL.
            string SacVtaC = Request.QueryString["VtaC"];
            string SacFactC = Request.QueryString["FactC"];

            // ---
            str.WriteStr(SessionId + ".-----------------------------------------------------------INI", path);
            str.WriteStr(SessionId + ".Proceso Inicializado Envia Correo. SesionId:" + SessionId + " Folio Documento:" + SacVtaC + SacFactC, path);
            // ---

            string xSucursal        = "";
            string xDocumento       = "";
            string xDocumentoC      = "";
            string xTransaccion     = "";
            string xCuenta          = "";
            string xSucX            = "";
            string xDocumentoX      = "";
            string xDocumentoCX     = "";
            string xSerieCFD        = "";
            string xFacturaCFD      = "";
            string xCliente         = "";
            string xAno             = "";
            string xMes             = "";
            string XClienteNombre   = "";
            string XClienteFacturar = "";
            string XClienteDirNum   = "";
            string XClienteDirNumExt = "";
            string XClienteDirCol   = "";
            string xNombreFactElect = "";
            string xUUID            = "";
            string xFactCFDTF       = "";
            string Oficina = "";
            string EMailFactElect   = "";
            string EMailPass        = "";
            string EMailNombreFactElect     = "";
            string EMailAsuntoFactElect     = "";
            string EMailCopiaFactElect      = "";
            string EMailTextoFactElect      = "";
            // ---
            string EMailServer      = "";
            int EMailPuerto         = 0;
            String xMailError       = "";
            // Set from the parameters. When true, the files are looked for in year and month
            // subfolders under the output folder.
            bool xFacturacionElectronicaPorMes = false;

            // Filled from the office's mail flags.
            bool ActivarTLS12 = false;
            bool ActivarSsl = false;

            string FactSerie = "";
            // ---
            if (SacVtaC != null || SacFactC != null)
            {
                // Same key parsing and connection setup as Page_Load. Both connections share one
                // string, are opened together and are disposed on Unload.
                SqlConnection MiConeccion;
                SqlConnection MiConeccion2;

                try
                {
                    // VtaC needs five dash parts and FactC needs three; short keys throw inside
                    // this try and end the response after logging.
                    if (SacVtaC != null)
                    {
                        string[] xValores = SacVtaC.Split('-');
                        xSucursal = xValores[0].ToString();
                        xDocumento = xValores[1].ToString();
                        xDocumentoC = xValores[2].ToString();
                        xTransaccion = xValores[3].ToString();
                        xCuenta = xValores[4].ToString();
                    }
                    if (SacFactC != null)
                    {
                        string[] xValoresF = SacFactC.Split('-');
                        FactSerie = xValoresF[0].ToString();
                        xSucX = xValoresF[1].ToString();
                        xDocumentoX = xValoresF[2].ToString();
                    }
                }
                catch (Exception error)
                {
                    str.WriteStr(SessionId + ".No se tienen los parametros necesarios para el proceso.." + error.Message, path);
                    Response.End();
                }

                conn.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                MiConeccion = new SqlConnection(conn.MiConeccionS2);
                MiConeccion2 = new SqlConnection(conn.MiConeccionS2);
                if (conn.Error != "")
                {
                    str.WriteStr(SessionId + ".No se ha podido establecer el ODBC de la Base.", path);
                    Response.Write(AlertaErr.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                    Response.End();
                }
                else
                {
                    str.WriteStr(SessionId + "." + conn.BaseValor + " Base:" + Globales.BaseDeDatos, path);
                    MiConeccion = new SqlConnection(conn.MiConeccionS2);
                    MiConeccion2 = new SqlConnection(conn.MiConeccionS2);
                    Unload += delegate { MiConeccion.Dispose(); MiConeccion2.Dispose(); };
                    try
                    {
                        MiConeccion.ConnectionString = conn.MiConeccionS2;
                        MiConeccion.Open();
                        MiConeccion2.ConnectionString = conn.MiConeccionS2;
                        MiConeccion2.Open();
                    }
                    catch (Exception error)
                    {
                        str.WriteStr(SessionId + ".No se ha podido establecer la conexión con el servidor." + error.Message, path);
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        MiConeccion2.Close();
                        MiConeccion2.Dispose();
                        Response.End();
                    }
                }

                // ---
                SACSesion sacsesion = new SACSesion();
                SACOficina sacoficina = new SACOficina();
                SACVtaC sacvtac = new SACVtaC();
                SACVtaCFD sacvtacfd = new SACVtaCFD();
                SACParam sacparam = new SACParam();
                SACCliente saccliente = new SACCliente();
                SACClienteE sacclientee = new SACClienteE();

                SACOficinaSerie sacofiserie = new SACOficinaSerie();

                SACSucursal sacsucursal = new SACSucursal();
                SACFactC sacfactc = new SACFactC();
                SACFactCFD sacfactcfd = new SACFactCFD();
                // ---
                             
                // ---

                try
                {
                    // ---
                    if (sacsesion.LeeSesion(SessionId, MiConeccion) == false)
                    {
                        Response.Write(AlertaErr.Replace("%Error%", "No existe la sesion"));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }
                }
                catch (Exception error)
                {
                    Response.Write(AlertaErr.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                    Response.Write(AlertaErr.Replace("%Error%", "sacsesion.LeeSesion. " + error.Message));
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                // ---
                try
                {
                    // The global mail server, port and month-folder flag come from the parameters;
                    // the office values read later take precedence when they are set.
                    sacparam.LeeParametros(MiConeccion);
                    if (sacparam.Error == "")
                    {
                        EMailServer = sacparam.MailServer;
                        EMailPuerto = sacparam.MailServerPort;
                        xFacturacionElectronicaPorMes = sacparam.DirectorioFacElectronicaAgeMes;
                    }
                    else
                    {
                        str.WriteStr(SessionId + "." + sacparam.Error, path);
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }
                }
                catch (Exception error)
                {
                    str.WriteStr(SessionId + ".Error al leer los Parámetros." + error.Message, path);
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }
                // ---

                try
                {
                    // Same VtaC lookup as on first load, needed again for the invoice number,
                    // customer and date folder.
                    if (SacVtaC != null)
                    {
                        sacvtac.LeeVtaC(xSucursal, xDocumento, xDocumentoC, xTransaccion, xCuenta, MiConeccion, MiConeccion2);
                        if (sacvtac.Error == "")
                        {
                            xSerieCFD = sacvtac.SerieCFD;
                            xFacturaCFD = sacvtac.FacturaCFD;
                            xCliente = sacvtac.Cliente;

                            xAno = sacvtac.FechaFactura.Year.ToString();
                            xMes = sacvtac.FechaFactura.Month.ToString().PadLeft(2, '0');

                            // Only the invoice label is refreshed here; the other labels keep the
                            // text they had from first load.
                            LbFactura.Text  = xSerieCFD + xFacturaCFD;
                        }
                        else
                        {
                            str.WriteStr(SessionId + "." + sacvtac.Error, path);
                            Response.Write(AlertaErr.Replace("%Error%", "sacvtac.LeeVtaC." + sacvtac.Error));
                            MiConeccion.Close();
                            MiConeccion.Dispose();
                            Response.End();
                        }
                    }
                }
                catch (Exception error)
                {
                    str.WriteStr(SessionId + ".Error al leer los datos generales de la Factura - SACVtaC." + error.Message, path);
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                try
                {
                    if (SacFactC != null)
                    {
                        sacfactc.LeeFactC(FactSerie, xSucX, xDocumentoX, MiConeccion, MiConeccion2);
                        if (sacfactc.Error == "")
                        {
                            xSerieCFD = xSucX;
                            xFacturaCFD = xDocumentoX;
                            xCliente = sacfactc.Cliente;

                            // The FactC path takes the year and month from FechaCFDI. For example,
                            // month 11 gives "11" and month 4 gives "04"; these pick the monthly
                            // subfolder below.
                            xAno = sacfactc.FechaCFDI.Year.ToString();
                            xMes = sacfactc.FechaCFDI.Month.ToString().PadLeft(2, '0');
                            LbBoleto.Text = sacfactc.AuxVta1;
                            LbFechaBoleto.Text = sacfactc.FechaVtaC;
                            LbFactura.Text = xSerieCFD + xFacturaCFD;
                            LbFechaFactura.Text = sacfactc.FechaStr;
                        }
                        else
                        {
                            str.WriteStr(SessionId + "." + sacfactc.Error, path);
                            MiConeccion.Close();
                            MiConeccion.Dispose();
                            Response.End();
                        }
                    }
                }
                catch (Exception error)
                {
                    str.WriteStr(SessionId + ".Error al leer los datos generales de la Factura - SACFactC." + error.Message, path);
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                // ---
                try
                {
                    // NombreCFD is the file name of the stored invoice, and UUID is placed in the
                    // message body. The FactC reading below replaces both when that key is
                    // present.
                    if (SacVtaC != null)
                    {
                        sacvtacfd.LeeVtaCFD(xSucursal, xDocumento, xDocumentoC, xTransaccion, xCuenta, MiConeccion);
                        xNombreFactElect = sacvtacfd.NombreCFD;
                        xUUID = sacvtacfd.UUID;
                    }
                }
                catch (Exception error)
                {
                    Response.Write(AlertaErr.Replace("%Error%", "sacvtacfd.LeeVtaCFD. Error al obtener Folio Electónico Existente"));
                    Response.Write(AlertaErr.Replace("%Error%", "sacvtacfd.LeeVtaCFD. " + error.Message));
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                try
                {
                    if (SacFactC != null)
                    { 
                        sacfactcfd.LeeFactCFD(FactSerie, xSucX, xDocumentoX, MiConeccion);
                        xNombreFactElect = sacfactcfd.NombreCFD;
                        xUUID = sacfactcfd.UUID;
                        Oficina = FactSerie;
                    }
                }
                catch (Exception error)
                {
                    Response.Write(AlertaErr.Replace("%Error%", "sacfactcfd.LeeFactCFD. Error al obtener Folio Electónico Existente"));
                    Response.Write(AlertaErr.Replace("%Error%", "sacfactcfd.LeeFactCFD. " + error.Message));
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                try
                {
                    // Only the name is taken from the customer; the recipient address comes from
                    // the form field.
                    saccliente.LeeClienteEmail(xCliente, MiConeccion);
                    XClienteNombre = saccliente.Nombre;

                    if (SacFactC != null)
                    {
                        Oficina = FactSerie;
                    }

                }
                catch (Exception error)
                {
                    Response.Write(AlertaErr.Replace("%Error%", "saccliente.LeeCliente. Error al obtener los datos del Cliente"));
                    Response.Write(AlertaErr.Replace("%Error%", "saccliente.LeeCliente. " + error.Message));
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                // ---

                try
                {
                    // Same branch-then-office resolution as on first load. A FactC-only key finds
                    // the branch from FactSerie, then the office from the branch.
                    if (xSucursal == "")
                    {
                        sacsucursal.LeeSucursalSucursal(Oficina, MiConeccion);
                        xSucursal = sacsucursal.Sucursal;
                    }

                    sacsucursal.LeeSucursalOficina(xSucursal, MiConeccion);
                    if (sacsucursal.Error == "")
                    {
                        Oficina = sacsucursal.Oficina;
                    }
                    else
                    {
                        str.WriteStr(SessionId + ".Error al leer los datos de la Sucursal Oficina." + sacsucursal.Error, path);
                        Response.Write(AlertaErr.Replace("%Error%", "Error al leer los datos de la Sucursal Oficina." + sacsucursal.Error));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }
                }
                catch (Exception error)
                {
                    str.WriteStr(SessionId + ".Error al leer los datos de la Sucursal Oficina." + error.Message, path);
                    Response.Write(AlertaErr.Replace("%Error%", "sacsucursal.LeeSucursalOficina. " + error.Message));
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                try
                {
                    // The office provides the sender account and password, display name, subject
                    // prefix, copy address, body text and its own series.
                    sacoficina.LeeOficina(Oficina, MiConeccion);
                    if (sacoficina.Error == "")
                    {
                        EMailFactElect = sacoficina.CorreoFactElect;
                        EMailPass = sacoficina.PasswordCorreoFactElect;
                        EMailNombreFactElect = sacoficina.NombreFactElect;
                        EMailAsuntoFactElect = sacoficina.AsuntoFactElect;
                        EMailCopiaFactElect = sacoficina.CorreoCopiaFactElect;
                        EMailTextoFactElect = sacoficina.TextoFactElect;
                        // FactSerie starts as the office series. For a FactC key it becomes
                        // xSerieCFD, which at this point holds xSucX from the key.
                        FactSerie = sacoficina.Serie;

                        if (SacFactC != null)
                        {
                            FactSerie = xSerieCFD;
                        }

                        // Office mail server and port override the parameter values only when set;
                        // for example, an office port of 0 keeps the parameter port.
                        if (sacoficina.MailServer != "")
                        {
                            EMailServer = sacoficina.MailServer;
                        }
                        if (sacoficina.MailServerPort != 0)
                        {
                            EMailPuerto = sacoficina.MailServerPort;
                        }
                        // SSL comes from the office flag, and the TLS 1.2 flag is read into
                        // ActivarTLS12.
                        ActivarSsl = sacoficina.MailEnableSsl;
                        ActivarTLS12 = sacoficina.MailEnableTls12;
                    }
                    else
                    {
                        str.WriteStr(SessionId + ".Error al leer los datos de la Oficina." + sacoficina.Error, path);
                        Response.Write(AlertaErr.Replace("%Error%", "Error al leer los datos de la Oficina." + sacoficina.Error));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }
                }
                catch (Exception error)
                {
                    str.WriteStr(SessionId + ".Error al leer los datos de la Oficina." + error.Message, path);
                    Response.Write(AlertaErr.Replace("%Error%", "sacoficina.LeeOficina. Error al asignar siguiente folio."));
                    Response.Write(AlertaErr.Replace("%Error%", "sacoficina.LeeOficina. " + error.Message));
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                // When neither the office nor the FactC key supplied a series, a VtaC sale takes
                // it from the branch record. With no VtaC key, FactSerie stays empty.
                if (FactSerie == "")
                {
                    try
                    {
                        if (SacVtaC != null)
                        {
                            sacsucursal.LeeSucursal(Oficina, xSucursal, MiConeccion);
                            if (sacsucursal.Error == "")
                            {
                                FactSerie = sacsucursal.SerieCFD;
                            }
                            else
                            {
                                str.WriteStr(SessionId + ".Error al leer los datos de la Sucursal." + sacsucursal.Error, path);
                                // On failure, the SQL text used by the branch lookup is logged
                                // too.
                                str.WriteStr(SessionId + ".Sql." + sacsucursal.Sql, path);
                                Response.Write(AlertaErr.Replace("%Error%", "Error al leer los datos de la Sucursal." + sacsucursal.Error));
                                MiConeccion.Close();
                                MiConeccion.Dispose();
                                Response.End();
                            }
                        }
                    }
                    catch (Exception error)
                    {
                        str.WriteStr(SessionId + ".Error al leer los datos de la Sucursal." + error.Message, path);
                        Response.Write(AlertaErr.Replace("%Error%", "sacsucursal.LeeSucursal. " + error.Message));
                        MiConeccion.Close();
                        MiConeccion.Dispose();
                        Response.End();
                    }
                }

                // ---
                try
                {
                    // The office-and-series record names the output folder. With month folders on,
                    // a folder X\ with year Y and month 07 gives X\Y\07\. A reported LeeSeries
                    // error is only logged, and pathProceso keeps the DirectorioArchivos setting.
                    sacofiserie.LeeSeries(Oficina, FactSerie, 0, MiConeccion, MiConeccion2);
                    if (sacofiserie.Error == "")
                    {
                        pathProceso = @sacofiserie.CFDFolderSalida;
                        if (xFacturacionElectronicaPorMes == true)
                        {
                            pathProceso = pathProceso + xAno + @"\" + xMes + @"\";
                        }
                     }
                    else
                    {
                        str.WriteStr(SessionId + ".Error al leer los datos de la Serie." + sacofiserie.Error, path);
                    }
                }
                catch (Exception error)
                {
                    str.WriteStr(SessionId + ".Error al leer los datos de la Serie." + error.Message, path);
                    Response.Write(AlertaErr.Replace("%Error%", "sacoficinaserie.LeeSeries. " + error.Message));
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }
                // ---
                try
                {
                    // Any exception while building the message lands in the outer catch; an
                    // invalid To or Bcc address makes Add throw.
                    message = new MailMessage();
                    message.To.Add(XClienteEmail);

                    if (XClienteEmailCopia.Length != 0)
                    {
                        // Each non-empty copy goes to Bcc, so recipients don't see each other; for
                        // example, "a@x;;b@y" adds two addresses.
                        for (int b = 0; b <= XClienteEmailCopia.Length - 1; b++)
                        {
                            if (XClienteEmailCopia[b] != "")
                            {
                                message.Bcc.Add(XClienteEmailCopia[b]);
                            }
                        }
                    }
                    message.Subject = inAsunto.Value;
                    // The sender is the office account with its display name; the same address is
                    // the SMTP login below.
                    message.From = new System.Net.Mail.MailAddress(EMailFactElect, EMailNombreFactElect);
                    message.IsBodyHtml = true;

                    // MENSAJE

                    string xMensajeCorreo = Globales.MensajeCorreo.ToString();
                    xMensajeCorreo = xMensajeCorreo.Replace("<#MENSAJE>", EMailTextoFactElect);
                    // A Spanish culture makes MMMM the Spanish month name. The change stays on the
                    // current thread after this call.
                    System.Threading.Thread.CurrentThread.CurrentCulture = new CultureInfo("es-ES");
                    // The format d-MMMM-yyyy gives the day without padding, the full month name
                    // and a four-digit year; for example, day 5 begins the text with "5-".
                    xMensajeCorreo = xMensajeCorreo.Replace("<#FECHA>", String.Format("{0:d-MMMM-yyyy}", DateTime.Today));
                    // Here series and number are joined with a dash, unlike the A123 form in the
                    // label.
                    xMensajeCorreo = xMensajeCorreo.Replace("<#FACTURA>", xSerieCFD + "-" + xFacturaCFD);
                    xMensajeCorreo = xMensajeCorreo.Replace("<#UUID>", xUUID);

                    // The user's own text from the form follows the template after two line
                    // breaks.
                    message.Body = xMensajeCorreo + "<br/><br/>" + inMensaje.Value;

                    // File paths are pathProceso plus NombreCFD with no separator added. The XML
                    // is expected beside the PDF under the same name; for example, F1.pdf pairs
                    // with F1.xml.
                    if (File.Exists(pathProceso + xNombreFactElect))
                    {
                        message.Attachments.Add(new System.Net.Mail.Attachment(pathProceso + xNombreFactElect));
                    }

                    if (File.Exists(pathProceso + xNombreFactElect.Replace(".pdf", ".xml")))
                    {
                        message.Attachments.Add(new System.Net.Mail.Attachment(pathProceso + xNombreFactElect.Replace(".pdf", ".xml")));
                    }

                    // Mail is sent only when the main file exists. Otherwise the missing path is
                    // logged and the handler still goes on to the redirect.
                    if (File.Exists(pathProceso + xNombreFactElect))
                    {
                        smtp = new SmtpClient();
                        smtp.Host = EMailServer;
                        // Host and port come from the parameters or the office override resolved
                        // above.
                        smtp.Port = Convert.ToInt32(EMailPuerto);
                        smtp.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network;
                        // The credentials set below replace the default ones (Mono refuses true here).
                        smtp.UseDefaultCredentials = false;
                        
                        if (EMailServer.Contains("gmail"))
                        {
                            smtp.EnableSsl = true;
                        }

                        // SSL follows the office's MailEnableSsl flag.
                        smtp.EnableSsl = ActivarSsl;

                        // Logs in with the office account and password. The Timeout below is in
                        // milliseconds, so 1000000 allows about 1000 seconds.
                        smtp.Credentials = new NetworkCredential(EMailFactElect, EMailPass);
                        // Tiempo de espera X Segundos
                        smtp.Timeout = 1000000;

                        // Accepts the server certificate only when there are no SSL policy errors.
                        // The callback is set on ServicePointManager, which is process-wide, so it
                        // also applies to other TLS connections the application makes.
                        System.Net.ServicePointManager.ServerCertificateValidationCallback =
                            delegate(object s,
                                System.Security.Cryptography.X509Certificates.X509Certificate certificate,
                                System.Security.Cryptography.X509Certificates.X509Chain chain,
                                System.Net.Security.SslPolicyErrors sslPolicyErrors)
                            {
                                return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
                            };

                        str.WriteStr(SessionId + ".Send.", path);
                        try
                        {
                            // If sending fails, the handler logs the server, port, sender,
                            // recipient and SSL settings with the password masked, shows the error
                            // and ends the response, so the send is not recorded.
                            smtp.Send(message);
                        }
                        catch (Exception ex)
                        {
                            xMailError = ex.Message;
                            str.WriteStr(SessionId + ".Error." + ex.Message, path);
                            str.WriteStr(SessionId + ".Error." + ex.InnerException, path);
                            str.WriteStr(SessionId + ".MailServer:" + EMailServer, path);
                            str.WriteStr(SessionId + ".Port:" + EMailPuerto.ToString(), path);
                            str.WriteStr(SessionId + ".CorreoFactElect:" + EMailFactElect, path);
                            // The password is logged only as asterisks, and as empty text when
                            // there is none.
                            str.WriteStr(SessionId + ".PasswordCorreoFactElect:" + (String.IsNullOrEmpty(EMailPass) ? "" : "********"), path);
                            str.WriteStr(SessionId + ".", path);
                            str.WriteStr(SessionId + ".To: " + XClienteEmail, path);
                            str.WriteStr(SessionId + ".Base: " + Globales.BaseDeDatos, path);
                            str.WriteStr(SessionId + ".smtp.EnableSsl: " + smtp.EnableSsl, path);
                            str.WriteStr(SessionId + ".smtp.UseDefaultCredentials: " + smtp.UseDefaultCredentials, path);

                            Response.Write(AlertaErr.Replace("%Error%", "Error al enviar la Factura Electrónica. <br/> Revisar datos de envio.<p>" + xMailError + "</p>"));
                            MiConeccion.Close();
                            MiConeccion.Dispose();
                            Response.End();
                        }
                        // --- REGISTRA EL ENVIO ---
                        str.WriteStr(SessionId + ".Registra envio cliente.", path);
                        // Recorded only after Send returned: the customer, the recipients, subject
                        // and text as the user left them, plus the document keys and invoice
                        // number.
                        sacclientee.InsertaSACClienteE(xCliente, inParaCorreo.Value, inParaCorreoCC.Value, inAsunto.Value, inMensaje.Value, xDocumento, xCuenta, xSerieCFD, xFacturaCFD, xSucursal, MiConeccion);
                        // --- REGISTRA EL ENVIO ---
                    }
                    else
                    {
                        str.WriteStr(SessionId + ".Archivos no encontrados." + pathProceso + xNombreFactElect, path);
                    }

                    // A failed insert is only logged; the mail has already gone out and the
                    // redirect still happens.
                    if (sacclientee.Error != "")
                    {
                        str.WriteStr(SessionId + ".Error al registrar envio de correo." + sacclientee.Error, path);
                    }

                    str.WriteStr(SessionId + ".Correo. Proceso Finalizado.", path);
                    str.WriteStr(SessionId + ".---------------------------", path);

                }
                catch (Exception ex)
                {
                    xMailError = ex.Message;
                    // Exceptions whose message mentions an address, in Spanish or English, are
                    // shown with a fixed message asking the user to check the address; others show
                    // their own text.
                    if (ex.Message.Contains("dirección") || ex.Message.Contains("address"))
                    {
                        xMailError = "La dirección electrónica no es correcta. Verificar...";
                    }
                    str.WriteStr(SessionId + ".Error." + ex.Message, path);
                    str.WriteStr(SessionId + ".Error." + ex.InnerException, path);
                    Response.Write(AlertaErr.Replace("%Error%", "Error al enviar la Factura Electrónica. <br/> Revisar datos de envio.<p>" + xMailError + "</p>"));
                    MiConeccion.Close();
                    MiConeccion.Dispose();
                    Response.End();
                }

                // Reached after a send, a missing file or a logged insert error alike; only the
                // error paths above end the response before this.
                str.WriteStr(SessionId + ".-----------------------------------------------------------FIN", path);
                // The result page gets the session id and the raw key text. VtaC and FactC are
                // concatenated, and a missing key adds nothing.
                Response.Redirect("~/EnviaCorreoResult.aspx?SId=" + SessionId + "&Folio=" + SacVtaC + SacFactC);
            }
        }
    }
}
