<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.genera_cfdi_facturas_global" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Facturas globales</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="LRespuesta" runat="server" /><br />
        <asp:Label ID="Label1" runat="server" Text="Facturas:" /> <asp:Label ID="LFacturas" runat="server" /><br />
        <table><asp:Label ID="LEnvioResult" runat="server" /></table>
        <asp:Label ID="Label2" runat="server" /> <asp:Label ID="LAvisoF" runat="server" /><br />
        <asp:Button ID="Button1" runat="server" Text="Aceptar" OnClientClick="window.close(); return false;" /><br />
        <asp:Label ID="LVersion" runat="server" />
    </form>
</body>
</html>
