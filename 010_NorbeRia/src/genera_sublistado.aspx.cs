/*
 * Page that only writes a block of log lines: a start marker, the SId and Param query values, the
 * value of Globales.Version and an end marker. Each line is prefixed with SId. Missing query
 * values are null and appear as empty text in the log.
 */
using System;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.Net.Mail;

namespace NorbeRia
{
    public partial class genera_sublistado : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            StrWrite Str = new StrWrite();
            
            Globales GlobalesObj = new Globales();
            dbSAC.Conexion ConexionObj = new dbSAC.Conexion();
            string SId, Param;
            SId = Request.QueryString["SId"];
            Param = Request.QueryString["Param"];
            
            // inicializa ruta log
            string r = Globales.R;

            //  variables de control    
            string RutaArchivoLog = ConfigurationManager.AppSettings["DirectorioDefault"];
            // The log path is the DirectorioDefault app setting followed by the main log file
            // name.
            r = RutaArchivoLog + r;
            
            Str.WriteStr(SId + ".-----------------------------------------------------------INI", r);   
            Str.WriteStr(SId + ".Proceso Inicializado genera_sublistado.aspx. SesionId:" + SId + "" + " Param:" + Param, r);


            string Version = Globales.Version.ToString();

            Str.WriteStr(SId + ".Version: " + Version, r);
            Str.WriteStr(SId + ".Proceso finalizado genera_sublistado.aspx. SesionId:" + SId + "" + " Param:" + Param, r);
            Str.WriteStr(SId + ".-----------------------------------------------------------FIN", r);
            
            
        }
    }
}
