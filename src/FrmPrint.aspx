<%@ Page AutoEventWireup="false" CodeBehind="FrmPrint.aspx.vb" Inherits="UI.TrlBatchRpt.Web.FrmPrint" ContentType="text/html; charset=utf-8" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server">
        <asp:GridView ID="GridView1" runat="server" />
        <asp:Label ID="LBCsmBatchNo" runat="server" />
        <asp:RadioButtonList ID="RBRptList" runat="server" />
        <asp:Label ID="LBMsg" runat="server" />
        <asp:Button ID="BtnPrint" runat="server" Text="列印" />
        <asp:CheckBox ID="CBExcel" runat="server" Text="Excel" />
    </form>
</body>
</html>
