<%@ Page Language="C#" AutoEventWireup="true" Inherits="NorbeRia.genera_sublistado" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Sublistado</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:GridView ID="GridView1" runat="server" />
    </form>
</body>
</html>
