<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.genera_cfdi_confirm" %>
<%@ Register Src="WCHeaderTimbrado.ascx" TagName="WCHeaderTimbrado" TagPrefix="uc1" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Factura electrónica</title>
</head>
<body>
    <script type="text/javascript">var regresa = '<%= location %>';</script>
    <form id="form1" runat="server">
        <uc1:WCHeaderTimbrado ID="WCHeader1" runat="server" />
        <asp:Label ID="LRespuesta" runat="server" /><br />
        <table>
            <tr><td><asp:Label ID="Label3" runat="server" Text="Folio electrónico:" /></td><td><asp:Label ID="LFolioElectronico" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label1" runat="server" Text="UUID:" /></td><td><asp:Label ID="LUUID" runat="server" /></td></tr>
        </table>
        <asp:Label ID="LAvisoF" runat="server" />
        <table><asp:Label ID="LEnvioResult" runat="server" /></table>
        <asp:Button ID="Button1" runat="server" Text="Aceptar" OnClientClick="window.location.href = regresa; return false;" /><br />
        <asp:Label ID="LVersion" runat="server" />
    </form>
</body>
</html>
