/*
 * Lets a user upload the certificate (.cer) and key (.key) of an issuer, identified by the RFC in
 * the query string, and records the password and the certificate's validity dates. Page_Load
 * checks the database connection, the session and the issuer, and shows the issuer name or an
 * error, disabling the submit button when a check fails. UploadFile repeats the same checks on
 * postback. It then saves both files into the issuer's CFD directory, named after the RFC. Next it
 * reads NotBefore and NotAfter from the saved certificate and passes them, with the password and
 * the capturing user, to ActualizaOficinaSerieCer. Both handlers open two SqlConnections that are
 * disposed when the page unloads. Errors go to the log file and to LblError.
 */
using System;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Drawing;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.IO;

using System.Xml.XPath;

using System.Data.Odbc;

using System.Security.Cryptography;

using System.Threading;


using System.Security.Cryptography.X509Certificates;

namespace NorbeRia
{
	public partial class detalle_certificado : System.Web.UI.Page 
    {
        private string avisoerror = Globales.AvisoError.ToString();

        /// <summary>
        /// Set in Page_Load to the intranet start URL, with the session id appended.
        /// </summary>
        public string location = "";

        /// <summary>
        /// Base folder for the page's assets; the stylesheet link below is built from it.
        /// </summary>
        public string ImgPath = "";

        protected void Page_Load(object sender, EventArgs e)
        {
            string pSId = Request.QueryString["SId"];
            string iRFC = Request.QueryString["RFC"];

            // The RFC comes from the query string, so it is HTML-encoded before it is shown in the
            // label.
            LblRFC.Text = HttpUtility.HtmlEncode(iRFC);

            StrWrite ASWr = new StrWrite();

            Globales Var = new Globales();
            dbSAC.Conexion ASConn = new dbSAC.Conexion();

            string AppPath = ConfigurationManager.AppSettings["DirectorioDefault"];
            string FilePath2 = Globales.RCertificado;
            FilePath2 = AppPath + FilePath2;

            ASWr.WriteStr(pSId + ".-----------------------------------------------------------INI", FilePath2);
            ASWr.WriteStr(pSId + ".Proceso Inicializado detalle_certificado.aspx. SesionId:" + pSId + " RFC:" + iRFC, FilePath2);

            string sVersion = Globales.Version.ToString();

            ImgPath = Globales.ImgPath.ToString();

            // The stylesheet is found two directory levels up, under the configured asset folder.
            Link1.Href = @"../../" + ImgPath + "/js/stylesaci.css";

            ASWr.WriteStr(pSId + ".Version: " + sVersion, FilePath2);

            // These labels get fixed values: a constant resolution, the version and the HTTPS
            // certificate setting.
            RESOLUCION_PANTALLA.Text = "1280x800";
            SISTEMA_PANEL.Text = sVersion;
            CERTIFICADO_HTTPS.Text = Globales.Certificado_https;

            location = "../sacintranet.exe/inicio?SId=" + pSId;

            // An empty RFC skips all lookups and shows the empty-parameters error.
            if (iRFC != "")
            {
                ASConn.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);

                // Both connections are created before the error check, so the session and series
                // calls below always get an instance; on success they are replaced with new ones.
                SqlConnection iSQLConnection = new SqlConnection(ASConn.MiConeccionS2);
                SqlConnection iSQLConnection2 = new SqlConnection(ASConn.MiConeccionS2);

                if (ASConn.Error != "")
                {
                    ASWr.WriteStr(pSId + ".No se ha podido establecer el ODBC de la Base.", FilePath2);
                    LblError.Text = "No se ha podido establecer el ODBC de la Base.";
                    SubmitButton.Enabled = false;
                }
                else
                {
                    ASWr.WriteStr(pSId + "." + ASConn.BaseValor + " Base:" + Globales.BaseDeDatos, FilePath2);
                    iSQLConnection = new SqlConnection(ASConn.MiConeccionS2);

                    iSQLConnection2 = new SqlConnection(ASConn.MiConeccionS2);
                    // Disposal is tied to the page's Unload event, so the connections are released
                    // even if Open fails or a later step throws.
                    Unload += delegate { iSQLConnection.Dispose(); iSQLConnection2.Dispose(); };

                    try
                    {
                        iSQLConnection.ConnectionString = ASConn.MiConeccionS2;
                        iSQLConnection.Open();


                        iSQLConnection2.ConnectionString = ASConn.MiConeccionS2;
                        iSQLConnection2.Open();

                    }
                    catch (Exception err)
                    {
                        ASWr.WriteStr(pSId + ".No se ha podido establecer la conexión con el servidor." + err.Message, FilePath2);
                        LblError.Text = "No se ha podido establecer la conexión con el servidor." + err.Message;
                        SubmitButton.Enabled = false;
                    }

                }

                dbSAC.SACSesion ASSesion = new dbSAC.SACSesion();
                dbSAC.SACOficinaSerie ASSerie = new dbSAC.SACOficinaSerie();

                try
                {
                    // LeeSesion returning false means the session id is not found. An exception is
                    // handled the same way, with the message appended.
                    if (!ASSesion.LeeSesion(pSId, iSQLConnection))
                    {
                        ASWr.WriteStr(pSId + ".No existe la sesion.", FilePath2);
                        LblError.Text = "No existe la sesion.";
                        SubmitButton.Enabled = false;
                    }
                }
                catch (Exception err)
                {
                    ASWr.WriteStr(pSId + ".sacsesion.LeeSesion. Error al validar la Sesion." + err.Message, FilePath2);
                    LblError.Text = "No existe la sesion." + err.Message;
                    SubmitButton.Enabled = false;
                }

                try
                {
                    //Certificado
                    ASSerie.LeeOficinaSerieRFC(iRFC, iSQLConnection);
                    // If the issuer is not found, the label turns red and the submit button is
                    // disabled. The issuer name is still appended on the next line, whatever
                    // Emisor holds.
                    if (ASSerie.Error != "")
                    {
                        SubmitButton.Enabled = false;
                        ASWr.WriteStr(pSId + ".No existe el RFC/Emisor.", FilePath2);
                        LblRFC.ForeColor = System.Drawing.Color.Red;
                        LblRFC.Text = LblRFC.Text + " - No existe el emisor seleccionado";
                    }
                    LblRFC.Text = LblRFC.Text + " - " + ASSerie.Emisor;


                }
                catch (Exception err)
                {
                    ASWr.WriteStr(pSId + ".sacoficinaserie.LeeOficinaSerieRFC. Error al leer la serie." + err.Message, FilePath2);
                    LblError.Text = "Error al leer la serie." + err.Message;
                    SubmitButton.Enabled = false;

                }

            }
            else
            {
                ASWr.WriteStr(pSId + ".Error: Parámetros vacios", FilePath2);
                LblError.Text = "Error: Parámetros vacios";
                SubmitButton.Enabled = false;
            }

        }

        /// <summary>
        /// Runs on postback of the submit button, after Page_Load has run again. It cannot rely on
        /// Page_Load's local results, so it rebuilds the connection, session and issuer checks
        /// itself.
        /// </summary>
        protected void UploadFile(object sender, EventArgs e)
        {
            // Clears any error shown by Page_Load on this postback, so only this handler's outcome
            // is displayed.
            LblError.Text = "";

            string pSId = Request.QueryString["SId"];
            string iRFC = Request.QueryString["RFC"];

            // Resets the label, because Page_Load has already appended the issuer name on this
            // request and the name would otherwise appear twice.
            LblRFC.Text = HttpUtility.HtmlEncode(iRFC);

            StrWrite ASWr = new StrWrite();

            Globales Var = new Globales();
            dbSAC.Conexion ASConn = new dbSAC.Conexion();

            string AppPath = ConfigurationManager.AppSettings["DirectorioDefault"];
            string FilePath2 = Globales.RCertificado;
            FilePath2 = AppPath + FilePath2;

            ASWr.WriteStr(pSId + ".-----------------------------------------------------------INI", FilePath2);
            ASWr.WriteStr(pSId + ".Proceso Inicializado subir archivos detalle_certificado.aspx. SesionId:" + pSId + " RFC:" + iRFC, FilePath2);

            string sVersion = Globales.Version.ToString();

            ASWr.WriteStr(pSId + ".Version: " + sVersion, FilePath2);

            string iCFDDirectorio = "";

            string iCertValidoDesde = "";
            string iCertValidoHasta = "";

            if (iRFC != "")
            {
                ASConn.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);

                SqlConnection iSQLConnection = new SqlConnection(ASConn.MiConeccionS2);
                SqlConnection iSQLConnection2 = new SqlConnection(ASConn.MiConeccionS2);

                if (ASConn.Error != "")
                {
                    ASWr.WriteStr(pSId + ".No se ha podido establecer el ODBC de la Base.", FilePath2);
                    LblError.Text = "No se ha podido establecer el ODBC de la Base.";
                    SubmitButton.Enabled = false;
                }
                else
                {
                    ASWr.WriteStr(pSId + "." + ASConn.BaseValor + " Base:" + Globales.BaseDeDatos, FilePath2);
                    iSQLConnection = new SqlConnection(ASConn.MiConeccionS2);

                    iSQLConnection2 = new SqlConnection(ASConn.MiConeccionS2);
                    Unload += delegate { iSQLConnection.Dispose(); iSQLConnection2.Dispose(); };

                    try
                    {
                        iSQLConnection.ConnectionString = ASConn.MiConeccionS2;
                        iSQLConnection.Open();


                        iSQLConnection2.ConnectionString = ASConn.MiConeccionS2;
                        iSQLConnection2.Open();

                    }
                    catch (Exception err)
                    {
                        ASWr.WriteStr(pSId + ".No se ha podido establecer la conexión con el servidor." + err.Message, FilePath2);
                        LblError.Text = "No se ha podido establecer la conexión con el servidor." + err.Message;
                        SubmitButton.Enabled = false;
                    }

                }

                dbSAC.SACSesion ASSesion = new dbSAC.SACSesion();
                dbSAC.SACOficinaSerie ASSerie = new dbSAC.SACOficinaSerie();

                try
                {
                    if (!ASSesion.LeeSesion(pSId, iSQLConnection))
                    {
                        ASWr.WriteStr(pSId + ".No existe la sesion.", FilePath2);
                        LblError.Text = "No existe la sesion.";
                        SubmitButton.Enabled = false;
                    }
                    // Loads the capturing user of the session; its Capturo value is stored with
                    // the certificate data below.
                    ASSesion.LeeCapturo(pSId, iSQLConnection);

                }
                catch (Exception err)
                {
                    ASWr.WriteStr(pSId + ".sacsesion.LeeSesion. Error al validar la Sesion." + err.Message, FilePath2);
                    LblError.Text = "No existe la sesion." + err.Message;
                    SubmitButton.Enabled = false;
                }

                try
                {
                    //Certificado
                    ASSerie.LeeOficinaSerieRFC(iRFC, iSQLConnection);
                    if (ASSerie.Error != "")
                    {
                        SubmitButton.Enabled = false;
                        ASWr.WriteStr(pSId + ".No existe el RFC/Emisor.", FilePath2);
                        LblRFC.ForeColor = System.Drawing.Color.Red;
                        LblRFC.Text = LblRFC.Text + " - No existe el emisor seleccionado";
                    }
                    LblRFC.Text = LblRFC.Text + " - " + ASSerie.Emisor;

                    // The files are saved straight into this directory with the RFC as name, so
                    // the stored directory is expected to end with a separator.
                    iCFDDirectorio = ASSerie.CFDDirectorio;
                }
                catch (Exception err)
                {
                    ASWr.WriteStr(pSId + ".sacoficinaserie.LeeOficinaSerieRFC. Error al leer la serie." + err.Message, FilePath2);
                    LblError.Text = "Error al leer la serie." + err.Message;
                    SubmitButton.Enabled = false;

                }

                // The RFC becomes a file name below, so any character not allowed in file names is
                // rejected before anything is saved. This check is made before the session error.
                if (iRFC != null && iRFC.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
                {
                    ASWr.WriteStr(pSId + ".Error: RFC no válido", FilePath2);
                    LblError.Text = "Error: RFC no válido";
                }
                else if (ASSesion.Error != "")
                {
                    LblError.Text = "No existe la sesion.";
                }
                else if (FileUpload1.HasFile && FileUpload2.HasFile && txtPassword.Text != "")
                {
                    if (FileUpload1.HasFile)
                    {
                        // The certificate is saved as the directory followed by RFC + ".cer",
                        // replacing any earlier file of that name; the key below is saved the same
                        // way with ".key".
                        FileUpload1.SaveAs(iCFDDirectorio + iRFC + ".cer");
                        LblCer.ForeColor = System.Drawing.Color.Green;
                        LblCer.Text = LblCer.Text + " - OK";
                    }
                    if (FileUpload2.HasFile)
                    {
                        FileUpload2.SaveAs(iCFDDirectorio + iRFC + ".key");
                        LblKey.ForeColor = System.Drawing.Color.Green;
                        LblKey.Text = LblKey.Text + " - OK";
                    }

                    try
                    {
                        // Under es-MX, DateTime.ToString gives day/month/year followed by the
                        // time. Splitting on '/' and swapping the first two parts gives
                        // month/day/year, and the first four characters of the third part drop the
                        // time. For example, day 5 and month 3 become "03/05/" plus the year.
                        Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("es-MX");

                        X509Certificate2 oX509Ce = new X509Certificate2(iCFDDirectorio + iRFC + ".cer");
                        DateTime vigenDesde = oX509Ce.NotBefore;
                        DateTime vigenHasta = oX509Ce.NotAfter;

                        if (vigenDesde.ToString() != "")
                        {
                            string[] sVigenDesde = vigenDesde.ToString().Split('/');
                            iCertValidoDesde = sVigenDesde[1] + "/" + sVigenDesde[0] + "/" + sVigenDesde[2].Substring(0, 4);
                        }

                        if (vigenHasta.ToString() != "")
                        {
                            string[] sVigenHasta = vigenHasta.ToString().Split('/');
                            iCertValidoHasta = sVigenHasta[1] + "/" + sVigenHasta[0] + "/" + sVigenHasta[2].Substring(0, 4);
                        }
                        Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US");
                    }
                    catch (Exception err)
                    {
                        // If the certificate cannot be read, both dates stay empty strings and the
                        // database update below still runs.
                        ASWr.WriteStr(pSId + ".Error al leer las fechas del certificado." + err.Message, FilePath2);
                        LblError.Text = "Error al leer las fechas del certificado." + err.Message;
                    }

                    // Stores the password, the capturing user and both validity dates, as strings,
                    // in the issuer's series record.
                    ASSerie.ActualizaOficinaSerieCer(iRFC,
                        txtPassword.Text,
                        ASSesion.Capturo,
                        iCertValidoDesde,
                        iCertValidoHasta,
                        iSQLConnection);

                    if (ASSerie.Error != "")
                    {
                        ASWr.WriteStr(pSId + ".Error:" + ASSerie.Error, FilePath2);
                        // The SQL text is logged with the error so that a failed update can be
                        // checked.
                        ASWr.WriteStr(pSId + ".Sql:" + ASSerie.Sql, FilePath2);
                        LblError.Text = "Error al guardar el certificado." + ASSerie.Error;
                    }
                    else
                    {
                        lblMessage.Text = "Proceso terminado";
                    }
                }
                else
                {
                    // Shown when either file or the password is missing; no file is saved in that
                    // case.
                    LblError.Text = "Debe capturar toda la información para subir los archivos";
                }

            }
            else
            {
                ASWr.WriteStr(pSId + ".Error: Parámetros vacios", FilePath2);
                LblError.Text = "Error: Parámetros vacios";
                SubmitButton.Enabled = false;
            }

        }


        /// <summary>
        /// The back button has no server-side action.
        /// </summary>
        protected void backButton_Click(object sender, EventArgs e)
        {
        }


    }
}
