<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.valida_estatus_cfdi_xml_33" %>
<%@ Register Src="WCHeader.ascx" TagName="WCHeader" TagPrefix="uc1" %>
<%@ Register Assembly="CuteWebUI.AjaxUploader" Namespace="CuteWebUI" TagPrefix="CuteWebUI" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Validar estatus</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc1:WCHeader ID="WCHeader1" runat="server" />
        <asp:Label ID="Label1" runat="server" Text="Validar estatus de CFDI" /><br />
        <asp:Label ID="Label4" runat="server" Text="Archivos XML:" />
        <CuteWebUI:UploadAttachments ID="UploadAttachments1" runat="server" />
        <asp:Button ID="SubmitButton" runat="server" Text="Validar" OnClick="SubmitButton_Click" /><br />
        <asp:ListBox ID="ListBoxEvents" runat="server" /><br />
        <asp:Label ID="Label2" runat="server" Text="Archivo:" />
        <asp:FileUpload ID="FileUploadControl" runat="server" />
        <asp:Button ID="UploadButton" runat="server" Text="Subir" /><br />
        <asp:Label ID="StatusLabel" runat="server" />
    </form>
</body>
</html>
