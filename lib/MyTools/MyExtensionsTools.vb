Imports System.Runtime.CompilerServices

Namespace MyExtensionsTools

    Public Module ExtenNum
        <Extension()>
        Public Function ToMyInteger(ByVal str As String) As Integer
            ' Val reads only the leading number, so "12abc" gives 12; CInt rounds halves to even.
            Return CInt(Val(str))
        End Function
    End Module

End Namespace
