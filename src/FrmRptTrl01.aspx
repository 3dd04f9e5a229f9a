<%@ Page Language="C#" AutoEventWireup="false" Inherits="UI.VelbeZa.Web.FrmRptTrl01" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Trl01</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:GridView ID="GridView1" runat="server" />
    </form>
</body>
</html>
