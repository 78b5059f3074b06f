' Exposes the server computer, the current web user, the ASP log, and the current HTTP request and
' response through the My namespace, compiled only when _MyType is not "Empty". Computer, User and
' Log each come from their own ThreadSafeObjectProvider field. Request and Response are read from
' HttpContext.Current on every call, so they keep no state between requests. HideModuleName lets
' callers write My.Request rather than naming the module.
#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' 用來定義 My 命名空間中之屬性的模組。
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWebExtension
        ''' <summary>
        ''' Each provider is created once with the module, and the matching property asks it for its
        ''' instance through GetInstance rather than building a new object.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.ServerComputer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.WebUser)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.AspLog)
        ''' <summary>
        ''' 傳回有關主機電腦的資訊。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.ServerComputer
            Get
                ' Every call returns whatever the provider hands back, so callers should not cache
                ' the object across threads themselves.
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' 傳回有關目前 Web 使用者的資訊。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.WebUser
            Get
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' 傳回要求物件。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode", _
            MessageId:="System.Web.HttpContext.get_Request")> _
        <Global.System.ComponentModel.Design.HelpKeyword("My.Request")> _
        Friend ReadOnly Property Request() As Global.System.Web.HttpRequest
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Reads the context once into a local, so the null check and the returned request
                ' refer to the same context.
                Dim CurrentContext As Global.System.Web.HttpContext = Global.System.Web.HttpContext.Current
                If CurrentContext IsNot Nothing Then
                    Return CurrentContext.Request
                End If
                ' Outside a request, such as on a background thread, there is no current context,
                ' so callers must handle Nothing.
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' 傳回回應物件。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode", _
            MessageId:="System.Web.HttpContext.get_Response")> _
        <Global.System.ComponentModel.Design.HelpKeyword("My.Response")> _
        Friend ReadOnly Property Response() As Global.System.Web.HttpResponse
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Uses the same single-read pattern as Request, for the same reason.
                Dim CurrentContext As Global.System.Web.HttpContext = Global.System.Web.HttpContext.Current
                If CurrentContext IsNot Nothing Then
                    Return CurrentContext.Response
                End If
                ' Nothing here means no request is in progress, not that the response is empty.
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' 傳回 asp 記錄物件。
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.AspLog
            Get
                ' Like Computer and User, the log instance is taken from its provider on each
                ' access.
                Return s_Log.GetInstance()
            End Get
        End Property
    End Module
End Namespace

#End If
