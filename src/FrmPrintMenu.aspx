<%@ Page AutoEventWireup="false" CodeBehind="FrmPrintMenu.aspx.vb" Inherits="UI.TrlBatchRpt.Web.FrmPrintMenu" ContentType="text/html; charset=utf-8" %>
<!DOCTYPE html>
<html>
<head><title>報表列印</title></head>
<body>
    <form id="form1" runat="server">
        批次：<asp:Label ID="LBCsmBatchNo" runat="server" />
        <asp:RadioButtonList ID="RBRptList" runat="server" />
        <asp:Label ID="LBMsg" runat="server" />
        <asp:Button ID="BtnPrint" runat="server" Text="列印" />
    </form>
    <iframe id="rptFrame" src="<%= strFrameSrc %>" width="100%" height="400"></iframe>
</body>
</html>
