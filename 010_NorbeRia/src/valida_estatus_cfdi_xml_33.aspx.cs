/*
 * Page code-behind whose Page_Load reads the SId query value into a local variable. Its
 * LeeArchivos and SubmitButton_Click handlers have empty bodies, so the page does no server-side
 * work beyond rendering its controls.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Schema;
using System.Xml.XPath;
using System.Xml.Xsl;

using Dramerel.eFact.SDK;
using System.Data.SqlClient;

using ThoughtWorks.QRCode.Codec;
using System.Drawing.Printing;


using CuteWebUI;

namespace NorbeRia
{
    public partial class valida_estatus_cfdi_xml_33 : System.Web.UI.Page
    {
        #region web part 
        protected void Page_Load(object sender, EventArgs e)
        {
            string SId;

            SId = Request.QueryString["SId"];
        }      



        protected void LeeArchivos(object args)
        {     
        }

        protected void SubmitButton_Click(object sender, EventArgs e)
        {   
        }
        #endregion 
    }
}
