Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

' Against the site that run.sh starts at SITE_URL, on the seed of DB.TrlBatchRpt.DAT/TrlBatchRpt.sql.
Public Class SiteTests
    ''' <summary>
    ''' Menu of batch 115/1 with its shown number; the GET test reads it, and the postback test both
    ''' loads and posts to it.
    ''' </summary>
    Const strMenu As String = "FrmPrintMenu.aspx?csmBatchNo=115-001&csmYear=115&csmNo=1"

    Private Function NewClient() As WebClient
        ' Relative URLs resolve against SITE_URL, and UTF-8 decoding keeps the Chinese labels
        ' comparable.
        Return New WebClient With {.Encoding = Encoding.UTF8, .BaseAddress = Environment.GetEnvironmentVariable("SITE_URL")}
    End Function

    <Fact>
    Public Sub MenuListsTheBatchReports()
        Using wc = NewClient()
            Dim html = wc.DownloadString(strMenu)
            Assert.Contains("<span id=""LBCsmBatchNo"">115-001</span>", html)
            Assert.Contains("value=""Bat01.xls"" /><label for=""RBRptList_0"">受款人清冊</label>", html)
            Assert.Contains("value=""Bat02.xls"" /><label for=""RBRptList_1"">科目金額表</label>", html)
            ' When reports exist, the message label is not rendered at all.
            Assert.DoesNotContain("LBMsg", html)
            ' An & sent as %26 must come back HTML-encoded in the label.
            Assert.Contains("<span id=""LBCsmBatchNo"">R&amp;D-1</span>", wc.DownloadString("FrmPrintMenu.aspx?csmBatchNo=R%26D-1&csmYear=115&csmNo=1"))
            ' Without csmBatchNo the page still loads, and batch 115/2 renders Bat02.xls already
            ' checked.
            Assert.Contains("value=""Bat02.xls"" checked=""checked"" />", wc.DownloadString("FrmPrintMenu.aspx?csmYear=115&csmNo=2"))
            ' Batch 115/3 has no reports, so the no-data message shows.
            Assert.Contains("<span id=""LBMsg"">(查無資料。)</span>", wc.DownloadString("FrmPrintMenu.aspx?csmYear=115&csmNo=3"))
        End Using
    End Sub

    <Theory>
    <InlineData("Bat01.xls", "FrmTrlBatch01.aspx")>
    <InlineData("Bat02.xls", "FrmTrlBatch02.aspx")>
    Public Sub PrintPointsTheFrameAtTheReport(ByVal strRpt As String, ByVal strPage As String)
        Using wc = NewClient()
            Dim form As New Specialized.NameValueCollection From {{"RBRptList", strRpt}, {"BtnPrint", "列印"}}
            ' Copies hidden fields whose names start with __, such as __VIEWSTATE, so the POST is
            ' taken as a postback of this page; the pattern needs name, id and value in that
            ' order.
            For Each m As Match In Regex.Matches(wc.DownloadString(strMenu), "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
                form(m.Groups(1).Value) = m.Groups(2).Value
            Next
            ' UploadValues returns raw bytes, decoded here as UTF-8.
            Dim html = Encoding.UTF8.GetString(wc.UploadValues(strMenu, form))
            Assert.Contains("src=""../UI.TrlBatchRpt.Web/" & strPage & "?csmYear=115&csmNo=1&rptflag=" & strRpt & """", html)
        End Using
    End Sub

    <Fact>
    Public Sub Batch01SendsThePayeesAndTheirTotal()
        Using wc = NewClient()
            Dim xls = wc.DownloadString("FrmTrlBatch01.aspx?csmYear=115&csmNo=1&rptflag=Bat01.xls")
            Assert.Equal("application/vnd.ms-excel; charset=utf-8", wc.ResponseHeaders("Content-Type"))
            Assert.Equal("attachment; filename=Bat01.xls", wc.ResponseHeaders("Content-Disposition"))
            ' The 年度月份 cell reads 115年1月 from year and month, and the last row's first cell holds
            ' bravoria：7,300, the sum 3200 + 1600 + 2500 with a thousands separator.
            Assert.Contains("<tr><td>E001</td><td>115</td><td>1</td><td>115年1月</td><td>3200</td></tr>" &
                            "<tr><td>E002</td><td>115</td><td>2</td><td>115年2月</td><td>1600</td></tr>" &
                            "<tr><td>E003</td><td>115</td><td>3</td><td>115年3月</td><td>2500</td></tr>" &
                            "<tr><td>bravoria：7,300</td><td></td><td></td><td></td><td></td></tr></table>", xls)
        End Using
    End Sub

    <Fact>
    Public Sub Batch02SendsTheAmountsBySubject()
        Using wc = NewClient()
            Dim xls = wc.DownloadString("FrmTrlBatch02.aspx?csmYear=115&csmNo=2&rptflag=Bat02.xls")
            Assert.Equal("attachment; filename=Bat02.xls", wc.ResponseHeaders("Content-Disposition"))
            Assert.Contains("<tr><th>科目</th><th>金額</th></tr><tr><td>出席費</td><td>2000</td></tr><tr><td>審查費</td><td>5000</td></tr></table>", xls)
            ' A path in rptflag is dropped: the attachment is still named just Bat02.xls.
            wc.DownloadString("FrmTrlBatch02.aspx?csmYear=115&csmNo=2&rptflag=reports/Bat02.xls")
            Assert.Equal("attachment; filename=Bat02.xls", wc.ResponseHeaders("Content-Disposition"))
        End Using
    End Sub
End Class
