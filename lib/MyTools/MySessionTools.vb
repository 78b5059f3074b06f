Namespace MySessionTools

    Public Class SessionManager
        ' 民國年度
        Public Shared ReadOnly Property Default_Year As Integer
            Get
                ' Gregorian year minus 1911, so 2000 gives 89; Today is the server's local date.
                Return Today.Year - 1911
            End Get
        End Property
    End Class

End Namespace
