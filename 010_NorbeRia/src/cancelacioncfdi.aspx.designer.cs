namespace NorbeRia
{
    public partial class genera_cfdi_cancelacion
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.Label LRespuesta;

        protected global::System.Web.UI.WebControls.Label LDocumento;

        protected global::System.Web.UI.WebControls.Button Button1;

        protected global::System.Web.UI.WebControls.Label LVersion;
    }
}
