<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.detalle_certificado" %>
<%@ Register Src="WCHeaderCertificado.ascx" TagName="WCHeaderCertificado" TagPrefix="uc1" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Certificado</title>
    <link id="Link1" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
    <script type="text/javascript">var regresa = '<%= location %>';</script>
    <form id="form1" runat="server">
        <uc1:WCHeaderCertificado ID="WCHeaderCertificado" runat="server" />
        <asp:Label ID="LblError" runat="server" ForeColor="Red" /><br />
        <table>
            <tr><td><asp:Label ID="Label1" runat="server" Text="Emisor:" /></td><td><asp:Label ID="LblRFC" runat="server" /></td></tr>
            <tr><td colspan="2"><asp:Label ID="Label4" runat="server" Text="Certificado de sello digital" /></td></tr>
            <tr><td><asp:Label ID="LblCer" runat="server" Text="Certificado (.cer)" /></td><td><asp:FileUpload ID="FileUpload1" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LblKey" runat="server" Text="Llave privada (.key)" /></td><td><asp:FileUpload ID="FileUpload2" runat="server" /></td></tr>
            <tr><td>Contraseña</td><td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></td></tr>
        </table>
        <asp:Button ID="SubmitButton" runat="server" Text="Subir archivos" OnClick="UploadFile" />
        <asp:Button ID="backButton" runat="server" Text="Regresar" OnClick="backButton_Click" OnClientClick="window.location.href = regresa; return false;" /><br />
        <asp:Label ID="lblMessage" runat="server" /><br />
        <asp:Label ID="RESOLUCION_PANTALLA" runat="server" /> <asp:Label ID="SISTEMA_PANEL" runat="server" /> <asp:Label ID="CERTIFICADO_HTTPS" runat="server" />
    </form>
</body>
</html>
