''' <summary>
''' Runs the two parameterized queries behind the batch reports, each on a new connection from
''' DBSQLTool.NewCn and keyed by csmYear and csmNo; the Chinese column aliases are what ShowExcel
''' later writes as header cells.
''' </summary>
Public Class ReportFun
    ' 批次的受款人，一人一列；年度月份由頁面填入
    Public Shared Function GetActPayeeEmpListDT(ByVal intCsmYear As Integer, ByVal intCsmNo As Integer) As DataTable
        ' Rows are not grouped: every TrlActPayee record of the batch is one row, in empCode
        ' order.
        Return DBSQLTool.GetDBTable("SELECT empCode AS 員工代碼, payYear AS 年度, payMonth AS 月份, '' AS 年度月份, amount AS 金額 FROM TrlActPayee " &
                                    "WHERE csmYear = @csmYear AND csmNo = @csmNo ORDER BY empCode",
                                    DBSQLTool.NewCn(Nothing), New SqlParameter("@csmYear", intCsmYear), New SqlParameter("@csmNo", intCsmNo))
    End Function

    ' 批次依科目合計的金額
    Public Shared Function GetActPayeeSubjectListDT(ByVal intCsmYear As Integer, ByVal intCsmNo As Integer) As DataTable
        ' With the seeded batch 115/2 this yields 出席費 2000 and 審查費 5000; a batch with no records
        ' yields no rows.
        Return DBSQLTool.GetDBTable("SELECT subjectName AS 科目, SUM(amount) AS 金額 FROM TrlActPayee " &
                                    "WHERE csmYear = @csmYear AND csmNo = @csmNo GROUP BY subjectName ORDER BY subjectName",
                                    DBSQLTool.NewCn(Nothing), New SqlParameter("@csmYear", intCsmYear), New SqlParameter("@csmNo", intCsmNo))
    End Function
End Class
