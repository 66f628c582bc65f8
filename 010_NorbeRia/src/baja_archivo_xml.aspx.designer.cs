namespace NorbeRia
{
    public partial class baja_archivo_xml
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.ImageButton imgButton;
    }
}
