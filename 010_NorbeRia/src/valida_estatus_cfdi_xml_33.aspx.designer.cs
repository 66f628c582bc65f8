namespace NorbeRia
{
    public partial class valida_estatus_cfdi_xml_33
    {
        protected global::NorbeRia.WCHeader WCHeader1;

        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.Label Label1;

        protected global::System.Web.UI.WebControls.Label Label4;

        protected global::CuteWebUI.UploadAttachments UploadAttachments1;

        protected global::System.Web.UI.WebControls.Button SubmitButton;

        protected global::System.Web.UI.WebControls.ListBox ListBoxEvents;

        protected global::System.Web.UI.WebControls.Label Label2;

        protected global::System.Web.UI.WebControls.FileUpload FileUploadControl;

        protected global::System.Web.UI.WebControls.Button UploadButton;

        protected global::System.Web.UI.WebControls.Label StatusLabel;
    }
}
