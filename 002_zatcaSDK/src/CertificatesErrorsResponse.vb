' Holds the list of ErrorModel messages returned with a certificate response.
Imports System.Collections.Generic

Public Class CertificatesErrorsResponse
    Public Property erros As List(Of ErrorModel)

End Class
