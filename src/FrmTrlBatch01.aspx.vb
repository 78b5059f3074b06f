Imports ExcelHelper.ShowExcelObj
Imports DB.TrlBatchRpt.DAT

Partial Public Class FrmTrlBatch01
    Inherits System.Web.UI.Page

    Dim intCsmYear As Integer
    Dim intCsmNo As Integer
    Dim strRptFlag As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        intCsmNo = Val(Request.QueryString("csmNo") & "")
        intCsmYear = Val(Request.QueryString("csmYear") & "")
        strRptFlag = Request.QueryString("rptflag")
        If Not String.IsNullOrEmpty(strRptFlag) Then
            ' Only the file-name part is kept, so a value like sub\Bat01.xls becomes Bat01.xls.
            strRptFlag = System.IO.Path.GetFileName(strRptFlag)
        End If

        Dim dt As DataTable = DB.TrlBatchRpt.DAT.ReportFun.GetActPayeeEmpListDT(intCsmYear, intCsmNo)

        Dim drNew As DataRow
        Dim strTotalWage As String = ""

        For Each r As DataRow In dt.Rows
            ' Only rows with a positive year and a nonzero month get the combined text; for
            ' example, 112 and 3 give 112年3月.
            If Val(r("年度") & "") > 0 AndAlso Val(r("月份") & "") <> 0 Then
                r("年度月份") = MyExtensionsTools.ExtenNum.ToMyInteger(r("年度").ToString) & "年" & MyExtensionsTools.ExtenNum.ToMyInteger(r("月份").ToString) & "月"
            End If
            ' The running total is kept as text and reparsed on each pass, so amounts 1500 then
            ' 2500 give 1500, then 4000.
            strTotalWage = Val(strTotalWage) + Val(r("金額") & "")
        Next

        drNew = dt.NewRow
        ' The appended summary row fills only 員工代碼 with the total, which is formatted with group
        ' separators, so 4000 shows as 4,000.
        drNew("員工代碼") = "bravoria：" & Format(Val(strTotalWage), "#,#0")
        dt.Rows.Add(drNew)


        ShowExcel(dt, strRptFlag, Nothing, True, Nothing, True, Nothing, 1, 0, "1", Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' The function spells 0 to 999 in Chinese digits by splitting the number into hundreds, tens
    ''' and ones; a number over 999 gives a hundreds index past the digit array.
    ''' </summary>
    Shared Function WNumToCNum(ByVal parNum As Integer) As String
        Dim rNum As String
        Dim strDigits As String() = {"○", "一", "二", "三", "四", "五", "六", "七", "八", "九"}
        Dim intHundred, intBelowHundred, intTen, intOne As Integer

        rNum = ""
        intHundred = parNum \ 100
        intBelowHundred = parNum - (100 * intHundred)
        intTen = intBelowHundred \ 10
        intOne = intBelowHundred - (10 * intTen)

        If intHundred > 0 Then
            rNum = strDigits(intHundred) & "百"
        End If

        ' A zero tens digit writes ○ only between a hundred and a nonzero ones digit, so 105 gives
        ' 一百○五, 5 gives 五, 100 gives 一百 and 0 gives an empty string.
        If intTen = 0 Then
            If intHundred <> 0 AndAlso intOne <> 0 Then
                rNum = rNum & strDigits(intTen) & strDigits(intOne)
            ElseIf intHundred = 0 AndAlso intOne <> 0 Then
                rNum += strDigits(intOne)
            End If
        Else
            ' A nonzero tens digit is always written before 十, so 15 gives 一十五 and 120 gives 一百二十.
            If intOne <> 0 Then
                rNum = rNum & strDigits(intTen) & "十" & strDigits(intOne)
            Else
                rNum = rNum & strDigits(intTen) & "十"
            End If
        End If

        WNumToCNum = rNum
    End Function

End Class
