Imports MyWebTools
Imports MySessionTools
Imports DB.TrlBatchRpt.DAT
Imports ExcelHelper


''' <summary>
''' On each load, reads a year, number and report flag from the query string, fetches a DataTable
''' for that year and number from ReportFun, and hands it with the flag to ShowExcelObj.ShowExcel.
''' </summary>
Public Class FrmTrlBatch02
    Inherits System.Web.UI.Page

    Dim intCsmYear As Integer
    Dim intCsmNo As Integer
    Dim strRptFlag As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing or non-numeric parameter makes Val return 0; CInt rounds fractions and throws
        ' OverflowException outside the Integer range.
        intCsmNo = CInt(Val(Request.QueryString("csmNo") & ""))
        intCsmYear = CInt(Val(Request.QueryString("csmYear") & ""))
        strRptFlag = Request.QueryString("rptflag")
        If Not String.IsNullOrEmpty(strRptFlag) Then
            ' Keeps only the last path component, so a flag of "a/b/x" becomes "x"; a null or
            ' empty flag skips this and is passed on unchanged.
            strRptFlag = System.IO.Path.GetFileName(strRptFlag)
        End If
        Dim dt As DataTable = ReportFun.GetActPayeeSubjectListDT(intCsmYear, intCsmNo)
        ShowExcelObj.ShowExcel(dt, strRptFlag, Nothing, True, Nothing, True, Nothing, 1, 0, "1", Nothing, Nothing)


    End Sub

End Class
