namespace NorbeRia
{
    public partial class detalle_certificado
    {
        protected global::System.Web.UI.HtmlControls.HtmlLink Link1;

        protected global::NorbeRia.WCHeaderCertificado WCHeaderCertificado;

        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.Label LblError;

        protected global::System.Web.UI.WebControls.Label Label1;

        protected global::System.Web.UI.WebControls.Label LblRFC;

        protected global::System.Web.UI.WebControls.Label Label4;

        protected global::System.Web.UI.WebControls.FileUpload FileUpload1;

        protected global::System.Web.UI.WebControls.Label LblCer;

        protected global::System.Web.UI.WebControls.FileUpload FileUpload2;

        protected global::System.Web.UI.WebControls.Label LblKey;

        protected global::System.Web.UI.WebControls.TextBox txtPassword;

        protected global::System.Web.UI.WebControls.Button SubmitButton;

        protected global::System.Web.UI.WebControls.Label lblMessage;

        protected global::System.Web.UI.WebControls.Button backButton;

        protected global::System.Web.UI.WebControls.Label RESOLUCION_PANTALLA;

        protected global::System.Web.UI.WebControls.Label SISTEMA_PANEL;

        protected global::System.Web.UI.WebControls.Label CERTIFICADO_HTTPS;
    }
}
