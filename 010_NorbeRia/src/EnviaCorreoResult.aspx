<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.enviacorreoresult" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Factura enviada</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="LbEmpresa" runat="server" /><br />
        La factura se ha enviado por correo electrónico. Documento: <asp:Label ID="LbFolio" runat="server" /><br />
        <input type="button" value="Cerrar" onclick="window.close();" />
    </form>
</body>
</html>
