<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.baja_archivo_xml" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Descarga XML</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ImageButton ID="imgButton" runat="server" ImageUrl="~/img/ICOXml.gif" AlternateText="Descargar XML" OnClick="imgButton_Click" />
    </form>
</body>
</html>
