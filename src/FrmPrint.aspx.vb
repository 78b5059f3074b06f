Imports MyDBTools.DBOLETool
Imports MyDBTools.DBSQLTool
Imports MyWebTools

Public Class FrmPrint
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim cnO As OleDb.OleDbConnection
        Dim cnNW As SqlClient.SqlConnection
        Dim dt As DataTable
        ' Data Source names a folder, and the dBase IV property makes each .DBF file in it a
        ' table, which is why the query's FROM names a file.
        Dim strOLEDB As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=D:\客戶應用程式\DBS\;Extended Properties=dBase IV"

        cnO = New OleDb.OleDbConnection(strOLEDB)
        Dim sql As String = " Select   * From DC07其.DBF"

        dt = MyDBTools.DBOLETool.GetDBTable(sql, cnO)

        cnNW = MyDBTools.DBSQLTool.NewCn(Nothing)
        ' Using closes and disposes the SQL connection after the bulk copy, even if the copy
        ' throws.
        Using cnNW
            cnNW.Open()
            MyDBTools.DBSqlBulkCopy.InsertData(dt, "ZMyTempTable", cnNW)
        End Using
        WebMsgBox.Show("OK")
    End Sub

End Class
