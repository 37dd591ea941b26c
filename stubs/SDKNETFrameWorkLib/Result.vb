' Stand-in for the tax authority's signing SDK (not served by any registry): the result that each
' of its calls returns.
Namespace GeneralLogic
    Public Class Result
        Public Property ResultedValue As String = ""
        Public Property ErrorMessage As String = ""
    End Class
End Namespace
