''' <summary>
''' Result shapes for invoice submissions. InvoiceResultModel and ClearedInvoiceResultModel each
''' carry a hash, a status, and single warning and error objects, and the cleared one also holds the
''' returned invoice text. ClearedValidationResults groups message lists by severity.
''' </summary>
Public Class InvoiceResultModel

    Public Property invoiceHash As String
    Public Property status As String
    Public Property warnings As WarningModel
    Public Property erros As ErrorModel

End Class
Public Class ClearedValidationResults
    Public Property status As String
    ''' <summary>
    ''' Info messages use the WarningModel type, which has the same fields as any MessageModel.
    ''' </summary>
    Public Property infoMessages As List(Of WarningModel)
    Public Property warningMessages As List(Of WarningModel)
    Public Property errorMessages As List(Of ErrorModel)


End Class


Public Class ClearedInvoiceResultModel
    Public Property invoiceHash As String
    Public Property clearedInvoice As String
    Public Property status As String
    Public Property warnings As WarningModel
    Public Property erros As ErrorModel
End Class
