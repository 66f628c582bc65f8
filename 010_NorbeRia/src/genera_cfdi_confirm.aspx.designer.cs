namespace NorbeRia
{
    public partial class genera_cfdi_confirm
    {
        protected WCHeaderTimbrado WCHeader1;
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;
        protected global::System.Web.UI.WebControls.Label LRespuesta;
        protected global::System.Web.UI.WebControls.Label Label3;
        protected global::System.Web.UI.WebControls.Label LFolioElectronico;
        protected global::System.Web.UI.WebControls.Label Label1;
        protected global::System.Web.UI.WebControls.Label LUUID;
        protected global::System.Web.UI.WebControls.Label LAvisoF;
        protected global::System.Web.UI.WebControls.Label LEnvioResult;
        protected global::System.Web.UI.WebControls.Button Button1;
        protected global::System.Web.UI.WebControls.Label LVersion;
    }
}
