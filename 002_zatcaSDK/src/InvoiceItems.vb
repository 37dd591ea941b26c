''' <summary>
''' Describes one line of a debit note as string fields: quantity and unit, line amounts, price and
''' name, a classified tax category with its percent and scheme, an optional exemption reason, and a
''' discount. DebitInvoiceDTo collects these in its Items list.
''' </summary>
Public Class InvoiceItems
    Public InvoiceLineID As String = ""
    Public InvoicedQuantity As String = ""
    'BR-KSA-DEC-01
    Public unitCode As String = ""

    Public InvoiceLineExtensionAmount As String = ""
    Public InvoiceLineTaxAmount As String = ""
    Public InvoiceLineRoundingAmount As String = ""
    Public InvoiceLineName As String = ""
    Public InvoiceLinePriceAmount As String = ""
    Public InvoiceLineClassifiedTaxCategoryID As String = ""
    Public InvoiceLineClassifiedTaxCategoryPercent As String = ""
    Public InvoiceLineClassifiedTaxCategoryTaxScheme As String = ""

    'BR-KSA-CL-04
    Public InvoiceLineCurrencyCode As String = ""


    Public TaxExemptionReasonCode As String = ""
    Public TaxExemptionReason As String = ""
    Public Discount As String = ""
End Class
