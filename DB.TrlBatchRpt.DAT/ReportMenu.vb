''' <summary>
''' Reads, in rptSeq order, the reports set up for one batch in TrlRptMenu.
''' </summary>
Public Class ReportMenu
    ' 批次的報表：rptTitleName、rptFileName
    Public Shared Function GetReportMenu(ByVal intCsmYear As Integer, ByVal intCsmNo As Integer) As DataTable
        ' A batch with no rows gives an empty table, not Nothing.
        Return DBSQLTool.GetDBTable("SELECT rptTitleName, rptFileName FROM TrlRptMenu WHERE csmYear = @csmYear AND csmNo = @csmNo ORDER BY rptSeq",
                                    DBSQLTool.NewCn(Nothing), New SqlParameter("@csmYear", intCsmYear), New SqlParameter("@csmNo", intCsmNo))
    End Function
End Class
