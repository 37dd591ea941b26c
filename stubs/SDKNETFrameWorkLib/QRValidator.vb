' Stand-in for the tax authority's signing SDK (not served by any registry): the QR of a signed
' invoice.
Imports SDKNETFrameWorkLib.GeneralLogic

Namespace BLL
    Public Class QRValidator
        ''' <summary>The base64 TLV QR of the signed invoice at xmlPath.</summary>
        Public Function GenerateEInvoiceQRCode(ByVal xmlPath As String) As Result
            Dim result As New Result
            Try
                result.ResultedValue = QR(Load(xmlPath))
            Catch ex As Exception
                result.ErrorMessage = "The QR could not be made: " & ex.Message
            End Try
            Return result
        End Function
    End Class
End Namespace
