''' <summary>
''' Holds every value needed to describe one debit note as plain public fields, with no behaviour of
''' its own. Amounts, dates, counts and percentages are all kept as strings, so callers must format
''' them before assigning and parse them before doing arithmetic. Supplier and customer use parallel
''' field sets, and three extra tax groups (suffixes E, Z and O) sit beside the main tax fields with
''' their category letter, zero percent and VAT scheme preset. The item list and the QR data are
''' created along with the object, so they start empty rather than Nothing.
''' </summary>
Public Class DebitInvoiceDTo
    ''' <summary>
    ''' Preset tag string that each new instance carries unless a caller overwrites it.
    ''' </summary>
    Public Tag As String = "S-DN-B2B"
    Public ID As String = ""
    Public UUID As String = ""
    Public IssueDate As String = ""
    Public IssueTime As String = ""
    Public InvoiceTypeCodeName As String = ""
    Public InvoiceTypeCodeValue As String = ""
    Public DocumentCurrencyCode As String = ""
    Public TaxCurrencyCode As String = ""
    ''' <summary>
    ''' Starts at "1", matching a single line item; nothing here updates it as Items grows, so a
    ''' caller adding more lines must set it too.
    ''' </summary>
    Public LineCountNumeric As String = "1"
    Public ICVUUID As String = ""
    Public PIH As String = ""
    Public QR As String = ""
    Public AccountingSupplierIdentificationType As String = ""
    Public AccountingSupplierIdentificationID As String = ""
    Public AccountingSupplierStreet As String = ""
    Public AccountingSupplierBuildingNumber As String = ""

    Public AccountingSupplierPlotIdentification As String = ""
    Public AccountingSupplierCitySubdivisionName As String = ""
    Public AccountingSupplierCityName As String = ""
    Public AccountingSupplierPostalZone As String = ""
    Public AccountingSupplierCountrySubentity As String = ""
    Public AccountingSupplierCountryIdentificationCode As String = ""
    Public AccountingSupplierVATNo As String = ""
    Public AccountingSupplierRegistrationName As String = ""

    Public InstructionNote As String = ""
    Public ChargeIndicator As String = ""
    Public Amount As String = ""
    Public BillingReferenceID As String = ""
    Public BillingReferenceIssueDate As String = ""

    Public CustomerIdentificationType As String = ""
    Public CustomerIdentificationID As String = ""
    Public CustomerStreet As String = ""
    Public CustomerBuildingNumber As String = ""
    Public CustomerPlotIdentification As String = ""
    Public CustomerCitySubdivisionName As String = ""
    Public CustomerCityName As String = ""
    Public CustomerPostalZone As String = ""
    Public CustomerCountrySubentity As String = ""
    Public CustomerCountryIdentificationCode As String = ""
    Public CustomerVATNo As String = ""
    Public CustomerRegistrationName As String = ""

    Public ActualDeliveryDate As String = ""
    Public LatestDeliveryDate As String = ""
    Public PaymentMeansCode As String = ""
    Public TaxAmount As String = ""
    ''' <summary>
    ''' TaxableAmount, AllowanceTotalAmount and PayableAmount default to "0" while the other totals
    ''' start empty, so these three still read as numbers when left unset.
    ''' </summary>
    Public TaxableAmount As String = "0"
    Public TaxCategory As String = ""
    Public TaxCategoryPercent As String = ""
    Public TaxScheme As String = ""

    Public LineExtensionAmount As String = ""
    Public TaxInclusiveAmount As String = ""
    Public AllowanceTotalAmount As String = "0"
    Public TaxExclusiveAmount As String = ""
    Public PayableAmount As String = "0"


    ''' <summary>
    ''' Only the amount, category letter, percent and scheme are preset for this group; its taxable
    ''' base starts empty.
    ''' </summary>
    Public TaxAmountE As String = "0"
    Public TaxableAmountE As String = ""
    Public TaxCategoryE As String = "E"
    Public TaxCategoryPercentE As String = "0"
    Public TaxSchemeE As String = "VAT"

    Public TaxExemptionReasonCode As String = ""
    Public TaxExemptionReason As String = ""

    Public TaxAmountZ As String = "0"
    Public TaxableAmountZ As String = ""
    Public TaxCategoryZ As String = "Z"
    Public TaxCategoryPercentZ As String = "0"
    Public TaxSchemeZ As String = "VAT"

    Public TaxExemptionReasonCodeZ As String = ""
    Public TaxExemptionReasonZ As String = ""
    Public TaxAmountO As String = "0"
    Public TaxableAmountO As String = ""
    Public TaxCategoryO As String = "O"
    Public TaxCategoryPercentO As String = "0"
    Public TaxSchemeO As String = "VAT"

    Public TaxExemptionReasonCodeO As String = ""
    Public TaxExemptionReasonO As String = ""

    ''' <summary>
    ''' Created on construction, so callers can Add lines at once without a Nothing check.
    ''' </summary>
    Public Items As New List(Of InvoiceItems)
    Public QRValues As New QRObject
End Class
