<%@ Page Language="C#" AutoEventWireup="false" Inherits="UI.VelbeZa.Web.FrmRptTrl02" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Trl02</title>
</head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
