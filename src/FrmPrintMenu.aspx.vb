Imports DB.TrlBatchRpt.DAT
Imports MySessionTools

Public Class FrmPrintMenu
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The print click sets this to the report page URL plus query; it stays Nothing unless a
    ''' selected report has a known file name.
    ''' </summary>
    Public strFrameSrc As String

    Dim strCsmBatchNo As String
    Dim intCsmYear As Integer
    Dim intCsmNo As Integer


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CsmBatchNo
        'csmYear--測試年度
        'csmNo----測試號次
        strCsmBatchNo = Request.QueryString("csmBatchNo") & ""
        ' These fields are reread on every request, postbacks too, so the click handler sees them;
        ' Val turns a missing or non-numeric value into 0.
        intCsmNo = Val(Request.QueryString("csmNo") & "")
        intCsmYear = Val(Request.QueryString("csmYear") & "")
        ' A year of 0 means none was given, so the session default is used.
        If intCsmYear = 0 Then intCsmYear = SessionManager.Default_Year

        If Not IsPostBack Then
            LBCsmBatchNo.Text = Server.HtmlEncode(strCsmBatchNo)
            ' The list is bound only on first load; on postback the list and its selection come
            ' back from view state.
            BindReportNameList()
        End If
    End Sub

    Private Sub BindReportNameList()
        Dim dt As DataTable = ReportMenu.GetReportMenu(intCsmYear, intCsmNo)
        With RBRptList
            .DataSource = dt
            .DataTextField = "rptTitleName"
            .DataValueField = "rptFileName"
            .DataBind()

            ' 選項目數、ID
            If .Items.Count = 0 Then
                LBMsg.Visible = True
                LBMsg.Text += "(查無資料。)"
            Else
                LBMsg.Visible = False
                '選項目數、ID
                If .Items.Count = 1 Then
                    ' A single report is preselected so printing needs no choice.
                    .Items(0).Selected = True
                End If
            End If
        End With
    End Sub

    Protected Sub BtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnPrint.Click
        ' Year 112 and number 3 give csmYear=112&csmNo=3; rptflag is added for the chosen report.
        Dim strQ As String = "csmYear=" & intCsmYear & "&csmNo=" & intCsmNo
        Dim strRptFlag As String

        For i As Integer = 0 To RBRptList.Items.Count - 1
            If RBRptList.Items(i).Selected Then
                strRptFlag = RBRptList.Items(i).Value
                ' Only Bat01.xls and Bat02.xls map to a page; other values leave strFrameSrc
                ' unchanged.
                Select Case strRptFlag
                    Case "Bat01.xls"
                        strQ += "&rptflag=" & RBRptList.Items(i).Value
                        strFrameSrc = "../UI.TrlBatchRpt.Web/FrmTrlBatch01.aspx?" & strQ

                    Case "Bat02.xls"

                        strQ += "&rptflag=" & RBRptList.Items(i).Value
                        strFrameSrc = "../UI.TrlBatchRpt.Web/FrmTrlBatch02.aspx?" & strQ

                End Select
            End If
        Next
    End Sub


End Class
