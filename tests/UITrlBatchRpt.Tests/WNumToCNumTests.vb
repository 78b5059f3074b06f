''' <summary>
''' Checks FrmTrlBatch01.WNumToCNum: 0 gives an empty string, 30 has no trailing zero, and the inner
''' zero in 105 is written ○.
''' </summary>
Public Class WNumToCNumTests
    <Theory>
    <InlineData(0, "")>
    <InlineData(7, "七")>
    <InlineData(30, "三十")>
    <InlineData(45, "四十五")>
    <InlineData(105, "一百○五")>
    <InlineData(999, "九百九十九")>
    Public Sub WritesChineseNumerals(ByVal intNum As Integer, ByVal strExpected As String)
        Assert.Equal(strExpected, FrmTrlBatch01.WNumToCNum(intNum))
    End Sub
End Class
