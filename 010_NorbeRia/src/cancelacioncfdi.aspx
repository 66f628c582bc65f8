<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.genera_cfdi_cancelacion" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Cancelación</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="LDocumento" runat="server" /><br />
        <asp:Label ID="LRespuesta" runat="server" /><br />
        <asp:Button ID="Button1" runat="server" Text="Aceptar" OnClientClick="window.close(); return false;" /><br />
        <asp:Label ID="LVersion" runat="server" />
    </form>
</body>
</html>
