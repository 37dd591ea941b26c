''' <summary>
''' Carries the values used to build the invoice QR code: seller, VAT number, time, totals, XML hash
''' and signature data.
''' </summary>
Public Class QRObject
    Public SellerName As String = ""
    Public VATNO As String = ""
    Public dttime As String = ""
    Public TotalwithVAT As String = ""
    Public TotalVat As String = ""
    Public HashXML As String = ""
    Public ECDSASignature As String = ""
    ''' <summary>
    ''' Unlike the string fields, these byte arrays have no initializer and stay Nothing until
    ''' assigned.
    ''' </summary>
    Public ECDSAKey As Byte()
    Public ECDSASignatureKeyZATCA As Byte()
End Class
