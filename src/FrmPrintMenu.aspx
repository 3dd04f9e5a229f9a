<%@ Page Language="C#" AutoEventWireup="false" Inherits="UI.VelbeZa.Web.FrmPrintMenu" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>傳票列印</title>
</head>
<body>
    <form id="form1" runat="server">
        <div>傳票號碼：<asp:Label ID="LBAacmWordNum" runat="server" /></div>
        <asp:RadioButtonList ID="RBRptList" runat="server" />
        <asp:Label ID="LBMsg" runat="server" Text="無報表可列印" Visible="false" />
        <div>
            <asp:Button ID="BtnPrint" runat="server" Text="列印" />
            <asp:CheckBox ID="CBExcel" runat="server" Text="Excel" />
        </div>
        <iframe id="RptFrame" src="<%=strFrameSrc%>" width="100%" height="600"></iframe>
    </form>
</body>
</html>
