<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.genera_cfdi_nota_credito" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Nota de crédito</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="LRespuesta" runat="server" /><br />
        <table>
            <tr><td><asp:Label ID="Label3" runat="server" Text="Folio electrónico:" /></td><td><asp:Label ID="LFolioElectronico" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label1" runat="server" Text="UUID:" /></td><td><asp:Label ID="LUUID" runat="server" /></td></tr>
        </table>
        <asp:Label ID="LAvisoF" runat="server" />
        <table><asp:Label ID="LEnvioResult" runat="server" /></table>
        <asp:Button ID="Button1" runat="server" Text="Aceptar" OnClientClick="window.close(); return false;" /><br />
        <asp:Label ID="LVersion" runat="server" />
    </form>
</body>
</html>
