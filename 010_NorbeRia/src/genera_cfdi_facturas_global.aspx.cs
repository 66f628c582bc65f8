/*
 * Web page code-behind whose only logic is a static helper that strips digits from text; loading
 * the page does nothing.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.OleDb;
using ThoughtWorks.QRCode.Codec;
using ThoughtWorks.QRCode.Codec.Data;
using ThoughtWorks.QRCode.Codec.Util;
using System.Text.RegularExpressions;
using System.Security.Cryptography;
using System.Net.Mail;
using System.Net.Mime;
using System.Xml.Xsl;
using System.Xml.XPath;
using System.Xml.Serialization;
using System.Windows;
using CuteWebUI;
using System.Data.SqlClient;
using QRCoder;

namespace NorbeRia
{  
    public partial class genera_cfdi_facturas_global : System.Web.UI.Page
    {
        /// <summary>
        /// Runs on every request but does nothing.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
           
        }


        public static string RemoveDigits(string Val)
        {
            // For example, "F12A3" becomes "FA". \d also matches non-ASCII Unicode digits, and a
            // null Val throws ArgumentNullException.
            return Regex.Replace(Val, @"\d", "");
        }
    }
}
