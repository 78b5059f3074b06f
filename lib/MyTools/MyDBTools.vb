Imports System.Configuration
Imports System.Data.OleDb
Imports System.Data.SqlClient

Namespace MyDBTools

    Public Class DBOLETool
        Public Shared Function GetDBTable(ByVal sql As String, ByVal cn As OleDbConnection) As DataTable
            Dim dt As New DataTable
            Using da As New OleDbDataAdapter(sql, cn)
                ' A closed cn is opened for the fill and closed again.
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class

    Public Class DBSQLTool
        ' Nothing: the site's connection string "TrlBatchRpt" from Web.config
        Public Shared Function NewCn(ByVal strCn As String) As SqlConnection
            ' Only Nothing selects the configured string; anything else is used as the connection
            ' string itself.
            Return New SqlConnection(If(strCn, ConfigurationManager.ConnectionStrings("TrlBatchRpt").ConnectionString))
        End Function

        Public Shared Function GetDBTable(ByVal sql As String, ByVal cn As SqlConnection, ByVal ParamArray prms() As SqlParameter) As DataTable
            Dim dt As New DataTable
            Using da As New SqlDataAdapter(sql, cn)
                ' Names must match the @ placeholders; a parameter already added to another
                ' command is rejected.
                da.SelectCommand.Parameters.AddRange(prms)
                ' Same open-and-close as DBOLETool, so NewCn's unopened connection is enough.
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Class

    Public Class DBSqlBulkCopy
        Public Shared Sub InsertData(ByVal dt As DataTable, ByVal strTableName As String, ByVal cn As SqlConnection)
            ' WriteToServer needs cn already open, and without mappings dt's columns go to the
            ' table's by position.
            Using bc As New SqlBulkCopy(cn)
                bc.DestinationTableName = strTableName
                bc.WriteToServer(dt)
            End Using
        End Sub
    End Class

End Namespace
