Namespace MyWebTools

    Public Class WebMsgBox
        Public Shared Sub Show(ByVal strMsg As String)
            ' JavaScriptStringEncode escapes quotes and line breaks so the message stays one
            ' string literal inside alert.
            HttpContext.Current.Response.Write("<script>alert('" & HttpUtility.JavaScriptStringEncode(strMsg) & "');</script>")
        End Sub
    End Class

End Namespace
