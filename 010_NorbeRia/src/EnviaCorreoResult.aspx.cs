using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace NorbeRia
{
    /// <summary>Where EnviaCorreoConfirm sends the user once the invoice has been e-mailed.</summary>
    public class enviacorreoresult : Page
    {
        protected Label LbEmpresa;
        protected Label LbFolio;

        protected void Page_Load(object sender, EventArgs e)
        {
            LbEmpresa.Text = Globales.NombreEmpresa;
            LbFolio.Text = Server.HtmlEncode(Request.QueryString["Folio"] ?? "");
        }
    }
}
