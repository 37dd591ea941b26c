''' <summary>
''' Request bodies: an invoice paired with its hash, and a single-string signing request.
''' </summary>
Public Class InvoiceRequest

    Public Property invoiceHash As String

    Public Property invoice As String


End Class


Public Class CSRRequest
    Public Property csr As String


End Class
