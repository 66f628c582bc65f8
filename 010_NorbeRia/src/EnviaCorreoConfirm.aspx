<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.enviacorreoconfirm" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Enviar factura por correo</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="LbEmpresa" runat="server" />
        <table>
            <tr><td><asp:Label ID="LbBoletoL" runat="server" /></td><td><asp:Label ID="LbBoleto" runat="server" /></td></tr>
            <tr><td>Fecha <asp:Label ID="LbBoletoL2" runat="server" /></td><td><asp:Label ID="LbFechaBoleto" runat="server" /></td></tr>
            <tr><td>Factura</td><td><asp:Label ID="LbFactura" runat="server" /> <asp:Label ID="LbLinkPdf" runat="server" /> <asp:Label ID="LbLinkXml" runat="server" /></td></tr>
            <tr><td>Fecha factura</td><td><asp:Label ID="LbFechaFactura" runat="server" /></td></tr>
            <tr><td>Nombre de quien envía</td><td><input id="inNombreEnvia" type="text" runat="server" />
                <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="inNombreEnvia" ErrorMessage="*" /></td></tr>
            <tr><td>Correo de quien envía</td><td><input id="inEnviaCorreo" type="text" runat="server" />
                <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="inEnviaCorreo" ErrorMessage="*" /></td></tr>
            <tr><td>Para</td><td><input id="inNombrePara" type="text" runat="server" />
                <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="inNombrePara" ErrorMessage="*" /></td></tr>
            <tr><td>Correo</td><td><input id="inParaCorreo" type="text" runat="server" /></td></tr>
            <tr><td>Copia (separadas con ;)</td><td><input id="inParaCorreoCC" type="text" runat="server" /></td></tr>
            <tr><td>Asunto</td><td><input id="inAsunto" type="text" runat="server" /></td></tr>
            <tr><td>Mensaje</td><td><textarea id="inMensaje" runat="server" rows="5" cols="40"></textarea></td></tr>
        </table>
        <asp:Button ID="Send" runat="server" Text="Enviar" OnClick="Send_Click" />
    </form>
</body>
</html>
