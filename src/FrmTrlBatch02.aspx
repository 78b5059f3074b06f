<%@ Page AutoEventWireup="false" CodeBehind="FrmTrlBatch02.aspx.vb" Inherits="UI.TrlBatchRpt.Web.FrmTrlBatch02" ContentType="text/html; charset=utf-8" %>
<!DOCTYPE html>
<html>
<body><form id="form1" runat="server"></form></body>
</html>
