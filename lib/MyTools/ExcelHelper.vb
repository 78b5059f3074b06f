Namespace ExcelHelper

    ''' <summary>
    ''' Turns a DataTable into an HTML table with a header row of column names, then replaces the
    ''' page's response with it as a UTF-8 attachment that Excel opens.
    ''' </summary>
    Public Class ShowExcelObj
        ' Sends dt to the browser as an Excel file (an HTML table) named strFileName.
        Public Shared Sub ShowExcel(ByVal dt As DataTable, ByVal strFileName As String, ByVal objArg3 As Object, ByVal blnArg4 As Boolean,
                                    ByVal objArg5 As Object, ByVal blnArg6 As Boolean, ByVal objArg7 As Object, ByVal intArg8 As Integer,
                                    ByVal intArg9 As Integer, ByVal strArg10 As String, ByVal objArg11 As Object, ByVal objArg12 As Object)
            Dim sb As New Text.StringBuilder("<html><head><meta charset=""utf-8""></head><body><table border=""1""><tr>")
            For Each c As DataColumn In dt.Columns
                sb.Append("<th>" & HttpUtility.HtmlEncode(c.ColumnName) & "</th>")
            Next
            For Each r As DataRow In dt.Rows
                ' Closing the previous row before opening each new one leaves every row, header
                ' included, balanced once the final </tr> is added.
                sb.Append("</tr><tr>")
                For Each v As Object In r.ItemArray
                    ' DBNull prints as an empty cell.
                    sb.Append("<td>" & HttpUtility.HtmlEncode(v.ToString) & "</td>")
                Next
            Next
            sb.Append("</tr></table></body></html>")
            With HttpContext.Current.Response
                ' Drops page markup already buffered.
                .Clear()
                .ContentType = "application/vnd.ms-excel"
                .Charset = "utf-8"
                .AddHeader("Content-Disposition", "attachment; filename=" & HttpUtility.UrlPathEncode(strFileName))
                .Write(sb.ToString)
                ' Ends the request, so code after the call in the caller does not run.
                .End()
            End With
        End Sub
    End Class

End Namespace
