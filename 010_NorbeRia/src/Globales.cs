/*
 * Holds settings shared by the whole process as static fields, such as log file names, the
 * connection string, the database name and HTML page templates, next to per-instance state filled
 * by a few SQL helpers. Each instance method runs its query on a SqlConnection that the caller has
 * already opened. Results go into fields (FechaEmision with its day, month and year strings,
 * FechaActual and HoraActual, and the static VersionBD) or are returned directly. Only
 * LeeVersionBD catches exceptions, reporting them through Error; the other helpers let exceptions
 * reach the caller. The templates carry %Name% markers that stay as literal text unless a caller
 * replaces them.
 */
using System;
using System.Web;
using System.Data.SqlClient;

namespace NorbeRia
{
    public class Globales
    {
        // manejo de errores y bitacorización
        public string Error = "";
        /// <summary>
        /// Filled by LeeFechaActual from the reader's ToString, so the text format follows the
        /// current thread culture rather than a fixed pattern.
        /// </summary>
        public string FechaActual = "";
        public string HoraActual = "";

        public bool CreaCBB;
        /// <summary>
        /// Set by LeeFechaEmision from GETDATE(), so it reflects the database server's clock and
        /// not the web server's.
        /// </summary>
        public DateTime FechaEmision;

        public static string Version = "28 de Febrero 2023";
        /// <summary>
        /// Relative file name; PrintPdf, Xml and genera_sublistado copy it and prepend the
        /// DirectorioDefault app setting to get the real log path.
        /// </summary>
        public static string R = "CFDILog40.txt";
        public static string RCanc = "CFDILogCanc40.txt";
        /// <summary>
        /// The %SId% marker stays part of the file name unless a caller substitutes it.
        /// </summary>
        public static string RGlobal = "CFDILogGlobal%SId%40.txt";
        public static string RGlobalCanc = "CFDILogGlobalCanc.txt";
        public static string RNCredito = "CFDILogNCredito40.txt";
        public static string RCorreo = "CFDILogCorreo40.txt";
        public static string RCertificado = "CFDILogCertificado40.txt";
        public static string RBajaArchivo = "CFDILogBajaArchivo40.txt";
        /// <summary>
        /// Static default that LeeVersionBD overwrites when the SAC query returns a row; because it
        /// is static, the new value is seen by every instance and request in the process.
        /// </summary>
        public static string VersionBD = "08-02-2023";


        /// <summary>
        /// Static connection string shared by all instances, read from the MiConeccionS entry of
        /// Web.config's connectionStrings.
        /// </summary>
        public static string MiConeccionS = System.Configuration.ConfigurationManager.ConnectionStrings["MiConeccionS"]?.ConnectionString;

        public static string BaseDeDatos = "DBSAC7";

        /// <summary>
        /// These hold zero-padded two-digit text for day and month. For example, 5 March gives
        /// MesEmision "03" and DiaEmision "05". AnioEmision is the plain year.
        /// </summary>
        public string DiaEmision;
        public string MesEmision;
        public string AnioEmision;

        // Lee la version de la base de datos
        public void LeeVersionBD(SqlConnection Coneccion)
        {
            // Error is cleared first, so a successful call removes a message left by an earlier
            // failure. Any exception, such as a missing table or a closed connection, leaves
            // VersionBD unchanged and is reported as "Error." followed by the message.
            try
            {
                Error = "";
                SqlDataReader Dr = null;
                // There is no WHERE or ORDER BY, so if SAC has several rows, only the first one
                // the server returns is used.
                SqlCommand Cmd = new SqlCommand("Select DBVersionFecha From SAC ", Coneccion);
                Dr = Cmd.ExecuteReader();
                if (Dr.HasRows)
                {
                    Dr.Read();
                    VersionBD = Dr["DBVersionFecha"].ToString();
                }
                Dr.Close();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }
        }

        // Lee la fecha del servidor y la separa en anio, mes y dia
        public void LeeFechaEmision(SqlConnection Coneccion)
        {
            // Nothing is caught here, and the Read result is not checked; GETDATE() always yields
            // exactly one row.
            SqlDataReader Dr = null;
            SqlCommand Cmd = new SqlCommand("Select GetDate() As Fecha", Coneccion);
            Dr = Cmd.ExecuteReader();
            Dr.Read();
            // The direct cast works because GETDATE() returns a SQL datetime, which SqlClient
            // hands back as a DateTime.
            FechaEmision = (DateTime)Dr["Fecha"];
            Dr.Close();

            AnioEmision = FechaEmision.Year.ToString();
            MesEmision = FechaEmision.Month.ToString();
            // Padding rule: month 7 becomes "7" and then "07"; month 12 is already two characters
            // and stays "12". The same check is applied to the day below.
            if (MesEmision.Length == 1)
            {
                MesEmision = "0" + MesEmision;
            }
            DiaEmision = FechaEmision.Day.ToString();
            if (DiaEmision.Length == 1)
            {
                DiaEmision = "0" + DiaEmision;
            }
        }

        public void LeeFechaActual(SqlConnection Coneccion)
        {
            SqlDataReader Dr = null;
            // Both columns are produced by CONVERT(date, getdate()).
            SqlCommand Cmd = new SqlCommand("Select CONVERT(date, getdate()) As Fecha,CONVERT(date, getdate()) As Hora", Coneccion);
            Dr = Cmd.ExecuteReader();
            Dr.Read();
            FechaActual = Dr["Fecha"].ToString();
            HoraActual = Dr["Hora"].ToString();
            Dr.Close();
        }

        // Lee el valor de un campo de una tabla con el filtro indicado
        public string LeeValorCampo(string Tabla, string Campo, string Filtro, SqlConnection Coneccion)
        {
            // Builds "Select <Campo> As Campo From <Tabla> Where <Filtro>" and returns the first
            // row's value as text. For example, ("SAC", "DBVersionFecha", "") runs "Select
            // DBVersionFecha As Campo From SAC Where 1=1". The result is "" when no row matches.
            string Valor = "";
            string Where = "";
            SqlDataReader Dr = null;

            // An empty filter becomes 1=1, so the statement always has a valid WHERE clause.
            if (Filtro != "")
            {
                Where = Filtro;
            }
            else
            {
                Where = "1=1";
            }

            // Tabla, Campo and Filtro are placed into the SQL text as they are, so each must
            // already be valid SQL for this statement.
            SqlCommand Cmd = new SqlCommand("Select " + Campo + " As Campo From " + Tabla + " Where " + Where, Coneccion);
            Dr = Cmd.ExecuteReader();
            if (Dr.HasRows)
            {
                Dr.Read();
                // A NULL column value gives "" through DBNull's ToString, so the caller cannot
                // tell a NULL from no matching row.
                Valor = Dr["Campo"].ToString();
            }
            Dr.Close();
            return Valor;
        }


        /// <summary>
        /// This HTML fragment loads an external seal script and is meant to be embedded in a page.
        /// </summary>
        public static string Certificado_https = "<span id=\"siteseal\"><script async type=\"text/javascript\" src=\"https://seal.godaddy.com/getSeal?sealID=SEAL_ID\"></script></span>";
        public static string NombreEmpresa = "Empresa Ejemplo";
        
        // Global para leer en base de datos el Boleto o Leyenda para la venta desde la opcion del menu
        public static string BoletoL = "Boleto";

        public static int TipoIva = 1;

        // Ruta para imagenes del reporte
        public static string ImgPath = "SAC7Web";
        // Estilo Hr
        public static string StyleHR = "border-top:1px solid #FF0000";

        // Ruta para guadar los archivos cfd
        public static string FolderimgdbCFDI = "SAC7Web/imgdbCFDI/";

        //Datos para mensaje de correo electrónico
        public static string MensajeCorreo = "<table cellpadding=\"3\" cellspacing=\"3\" style=\"background-color:#3A3A3A; font-family:Arial, Helvetica, sans-serif;font-size:14px;font-style:normal;color:#ffffff; border:#000000\"> <tr>  <td width=\"298\"></td>  <td width=\"95\" align=\"right\"><#FECHA></td> </tr> <tr>  <td align=\"rigth\" colspan=\"2\" style=\"border-bottom:#ffffff;border-bottom-style:solid;border-bottom-width:thin;\">  Se anexa documento electrónico  <br/>  Factura: <#FACTURA>  <br/>  Timbre Fiscal (UUID): <#UUID></td> </tr> <tr>  <td align=\"justify\" colspan=\"2\"><#MENSAJE></td> </tr></table>";


        //Aviso de Error al Timbrar
        public static string AvisoError = "" +
            "<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">" +
            "<html xmlns=\"http://www.w3.org/1999/xhtml\" >" +
            "<head>" +
            "    <title>Error al timbrar documento</title>" +
            "</head>" +
            "<body style=\"background-color:#FFFFFF; font-family:Arial;font-size:small;\">" +
            "    <div align=\"center\" >" +
            "    %Empresa%" +
            "    <hr style=\"border-width:thin; width:95%\" />" +
            "    <table style=\"width: 296px; height: 56px\">" +
            "     <tr>" +
            "      <td align=\"left\" valign=\"middle\" style=\"width: 331px; height: 91px;\"><b>%Error%</b></td>" +
            "     </tr>" +
            "     <tr>" +
            "      <td align=\"center\"><input name=\"button\" type=\"button\" onclick=\"javaScript:window.close();" +
                "window.opener.location.reload();\" value=\"Regresar\" /> </td>" +

            "     </tr>" +
            "    </table>  " +
            "    <hr style=\"border-width:thin; width:95%\" />  " +
            "    </div>" +
            "</body>" +
            "</html>";

        /// <summary>
        /// Unlike AvisoError, this template has no %Empresa% marker, and its button only closes the
        /// window without reloading the opener.
        /// </summary>
        public static string AvisoErrorGlobal = "<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">" +
            "<html xmlns=\"http://www.w3.org/1999/xhtml\" >" +
            "<head>" +
            "    <title>Error al timbrar documento</title>" +
            "</head>" +
            "<body style=\"background-color:#FFFFFF; font-family:Arial;font-size:small;\">" +
            "    <div align=\"center\" >" +
            "    <hr style=\"border-width:thin; width:95%\" />" +
            "    <table style=\"width: 296px; height: 56px\">" +
            "     <tr>" +
            "      <td valign=\"middle\" style=\"width: 331px; height: 91px;\"><b>%Error%</b>" +
            "\t\t<br/>" +
            "\t\t<br/>" +
            "\t\t<input name=\"button\" type=\"button\" onclick=\"javaScript:window.close();\" value=\"Aceptar\" /> </td>" +
            "     </tr>" +
            "    </table>  " +
            "    <hr style=\"border-width:thin; width:95%\" />  " +
            "    </div>" +
            "</body>" +
            "</html>";
        // mensaje para agregar confirmar aceptar y regresar a htm correspondiente con parámetro de boleto o factura
        public static string AvisoErrorConfirm = "<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">" + System.Environment.NewLine +
            "<html xmlns=\"http://www.w3.org/1999/xhtml\" >" + System.Environment.NewLine +
            "<head>" + System.Environment.NewLine +
            "   <title>Error al timbrar documento</title>" + System.Environment.NewLine +
            "   <script language=\"javascript\" type=\"text/javascript\">" + System.Environment.NewLine +
            "       function Aceptar() {" + System.Environment.NewLine +
            "       // Aceptar" + System.Environment.NewLine +
            "       var location = '%Location%';" + System.Environment.NewLine +
            System.Environment.NewLine +
            "       window.location.href = location;" + System.Environment.NewLine +
            "       return;" + System.Environment.NewLine +
            "       }" + System.Environment.NewLine +
            "   </script>" + System.Environment.NewLine +
            "</head>" + System.Environment.NewLine +
            "<body style=\"background-color:#FFFFFF; font-family:Arial;font-size:small;\">" + System.Environment.NewLine +
            "    <div align=\"center\" >" + System.Environment.NewLine +
            "    <b>%Empresa%</b>" + System.Environment.NewLine +
            "    <hr style=\"border-width:thin; width:95%; %StyleHR% \" />" + System.Environment.NewLine +
            "    <table style=\"width: 70%; height: 56px\">" + System.Environment.NewLine +
            "     <tr>" + System.Environment.NewLine +
            "      <td align=\"left\" valign=\"middle\" style=\"height: 91px;\">" + System.Environment.NewLine +          
            "      Usuario/Correo: <b>%Correo%</b><br/>Ticket: <b>%Boleto%</b>" + System.Environment.NewLine +
            "      <br/><br/><b>Error al timbrar documento:</b></td>" + System.Environment.NewLine +
            "     </tr>" + System.Environment.NewLine +
            "     <tr>" + System.Environment.NewLine +
            "      <td align=\"left\" valign=\"middle\" style=\"height: 91px;\"><b>%Error%</b></td>" + System.Environment.NewLine +
            "     </tr>" + System.Environment.NewLine +
            "     <tr>" + System.Environment.NewLine +
            "      <td align=\"center\"><input name=\"button\" type=\"button\" onclick=\"javaScript:Aceptar();\" value=\"Regresar\" class=\"button\" /> </td>" + System.Environment.NewLine +
            "     </tr>" + System.Environment.NewLine +
            "    </table>  " + System.Environment.NewLine +
            "    <hr style=\"border-width:thin; width:95%\" />  " + System.Environment.NewLine +
            "    </div>" + System.Environment.NewLine +
            "</body>" + System.Environment.NewLine +
            "</html>";

        /// <summary>
        /// Uses the same markers as AvisoErrorConfirm (%Location%, %Empresa%, %StyleHR%, %Correo%,
        /// %Boleto% and %Error%). Its text tells the user that stamping itself succeeded and only a
        /// later step failed.
        /// </summary>
        public static string AvisoErrorConfirmRegenera = "<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">" + System.Environment.NewLine +
            "<html xmlns=\"http://www.w3.org/1999/xhtml\" >" + System.Environment.NewLine +
            "<head>" + System.Environment.NewLine +
            "   <title>Error al regenerar el documento</title>" + System.Environment.NewLine +
            "   <script language=\"javascript\" type=\"text/javascript\">" + System.Environment.NewLine +
            "       function Aceptar() {" + System.Environment.NewLine +
            "       // Aceptar" + System.Environment.NewLine +
            "       var location = '%Location%';" + System.Environment.NewLine +
            System.Environment.NewLine +
            "       window.location.href = location;" + System.Environment.NewLine +
            "       return;" + System.Environment.NewLine +
            "       }" + System.Environment.NewLine +
            "   </script>" + System.Environment.NewLine +
            "</head>" + System.Environment.NewLine +
            "<body style=\"background-color:#FFFFFF; font-family:Arial;font-size:small;\">" + System.Environment.NewLine +
            "    <div align=\"center\" >" + System.Environment.NewLine +
            "    <b>%Empresa%</b>" + System.Environment.NewLine +
            "    <hr style=\"border-width:thin; width:95%;%StyleHR%\" />" + System.Environment.NewLine +
            "    <table style=\"width: 70%; height: 56px\">" + System.Environment.NewLine +
            "     <tr>" + System.Environment.NewLine +
            "      <td align=\"left\" valign=\"middle\" style=\"height: 91px;\">" + System.Environment.NewLine +
            "      Usuario/Correo: <b>%Correo%</b><br/>Ticket: <b>%Boleto%</b>" + System.Environment.NewLine +
            "      <br/><br/><font style=\"font-size:16px\"><b>La factura se ha timbrado de forma correcta, revisar el error...</b></font>" + System.Environment.NewLine +
            "      <br/><br/><b>%Error%</b></td>" + System.Environment.NewLine +
            "     </tr>" + System.Environment.NewLine +
            "     <tr>" + System.Environment.NewLine +
            "      <td align=\"center\"><input name=\"button\" type=\"button\" onclick=\"javaScript:Aceptar();\" value=\"Regresar\" class=\"button\" /> </td>" + System.Environment.NewLine +
            "     </tr>" + System.Environment.NewLine +
            "    </table>  " + System.Environment.NewLine +
            "    <hr style=\"border-width:thin; width:95%\" />  " + System.Environment.NewLine +
            "    </div>" + System.Environment.NewLine +
            "</body>" + System.Environment.NewLine +
            "</html>";
    }
}
