// Stands in for the commercial CuteWebUI.AjaxUploader control UploadAttachments: here a plain
// multiple-file input whose posted files are listed in Files.
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace CuteWebUI
{
    public class UploadAttachments : WebControl
    {
        public UploadAttachments() : base(HtmlTextWriterTag.Input) { }

        /// <summary>The files posted through this control.</summary>
        public IList<HttpPostedFile> Files
        {
            get { return Page.Request.Files.GetMultiple(UniqueID); }
        }

        protected override void OnPreRender(System.EventArgs e)
        {
            base.OnPreRender(e);
            if (Page.Form != null) Page.Form.Enctype = "multipart/form-data";
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "file");
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            writer.AddAttribute("multiple", "multiple");
            base.AddAttributesToRender(writer);
        }
    }
}
