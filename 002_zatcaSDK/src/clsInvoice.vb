' Collects every value of one invoice as properties: header strings, totals, seller and buyer, and
' three arrays for invoice lines, allowance/charge entries and tax categories. Nothing is
' calculated or validated here, and each total and count is stored as given, so keeping them
' consistent with the arrays is up to the caller. Each array exists only once its count property
' has been set, which reallocates it empty. A caller therefore sets LineCount,
' AllowanceChargeCount and TaxCateCount first, then fills the slots through InvLine, the default
' AllowanceChargeList indexer and TaxCategoryList.
Imports System.Xml.Schema
Imports System.Xml.Serialization


''' <summary>
''' With AutoDual, COM clients bind to a generated interface whose layout follows the public
''' members, so adding, removing or reordering public members changes what early-bound COM callers
''' see.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
Public Class clsInvoice

    ''' <summary>
    ''' String fields start as the empty string, so getters for unset values return "" rather than
    ''' Nothing.
    ''' </summary>
    Private vID                 As  String  = ""
    Private vUUID               As  String  = ""
    Private vIssueDate          As  String  = ""
    Private vIssueTime          As  String  = ""
    Private vInvoiceTypeCode    As  String  = ""
    Private vInvoiceTypeCodeName As String  = ""
    Private vDocumentCurrencyCode As String  = ""
    Private vTaxCurrencyCode    As  String  = ""
    Private vLineCount          As  String  = ""

    Private vInstructionNote    As  String = ""
    Private vTaxCateCount       As  String = ""
    Private vBillingReferenceID As  String = ""
    Private vNo                 As  String = ""
    Private vPIH As String = ""
    Private vICVUUID As String = ""
    Private vQR As String = ""
    Private vLatestDeliveryDate As String = ""
    Private vChargeIndicator As String = ""
    Private vTaxCategory As String = ""
    Private vTaxCategoryPercent As String = ""
    Private vTaxScheme As String = ""
    ''' <summary>
    ''' Integer, unlike the String counts for lines and tax categories; it starts at 0 while the
    ''' allowance array stays Nothing until the setter runs.
    ''' </summary>
    Private VAllowanceChargeCount As Integer = 0
    Private vChargeTotalAmount As String = ""
    Private vPrepaidAmount As String = ""
    Private vPayableRoundingAmount As String = ""
    Private vBillIssueDate     As String = ""
    Private vActualDeliveryDate As String = ""
    Private vPaymentMeansCode    As  String = ""

    Private vTaxAmount As String = ""
    Private vTaxAmountCry As String = ""
    ''' <summary>
    ''' Public as well as reachable through InvLine, so callers can read or replace the whole array
    ''' directly; it is Nothing until LineCount is set.
    ''' </summary>
    Public _InvLine() As clsInvLine
    Private _AllowanceChargeList() As clsAllowanceCharge
    Private _TaxCategoryList() As clsTaxCategory
    Private vSeller As clsSeller
    Private vBuyer As clsBuyer
    ''' <summary>
    ''' These five totals have no initializer, so they return Nothing until set, unlike the other
    ''' string fields.
    ''' </summary>
    Private vLineExtensionAmount As String
    Private vTaxExclusiveAmount As String
    Private vTaxInclusiveAmount As String
    Private vAllowanceTotalAmount As String
    Private vPayableAmount As String

    ''' <summary>
    ''' Stored as given; it is not summed from the allowance/charge entries.
    ''' </summary>
    Public Property ChargeTotalAmount() As String
        Get
            Return vChargeTotalAmount
        End Get
        Set(value As String)
            vChargeTotalAmount = value
        End Set
    End Property

    Public Property TaxScheme() As String
        Get
            Return vTaxScheme
        End Get
        Set(value As String)
            vTaxScheme = value
        End Set
    End Property

    Public Property TaxCategoryPercent() As String
        Get
            Return vTaxCategoryPercent
        End Get
        Set(value As String)
            vTaxCategoryPercent = value
        End Set
    End Property

    Public Property TaxCategory() As String
        Get
            Return vTaxCategory
        End Get
        Set(value As String)
            vTaxCategory = value
        End Set
    End Property

    Public Property ChargeIndicator() As String
        Get
            Return vChargeIndicator
        End Get
        Set(value As String)
            vChargeIndicator = value
        End Set
    End Property

    Public Property InstructionNote() As String 
        Get
            Return vInstructionNote
        End Get
        Set(value As String)
            vInstructionNote = value
        End Set
    End Property

    Public Property LatestDeliveryDate() As String
        Get
            Return vLatestDeliveryDate
        End Get
        Set(value As String)
            vLatestDeliveryDate = value
        End Set
    End Property
    Public Property PIH() As String
        Get
            Return vPIH
        End Get
        Set(value As String)
            vPIH = value
        End Set
    End Property
    Public Property ICVUUID() As String
        Get
            Return vICVUUID
        End Get
        Set(value As String)
            vICVUUID = value
        End Set
    End Property
    Public Property QR() As String
        Get
            Return vQR
        End Get
        Set(value As String)
            vQR = value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return vID
        End Get
        Set(value As String)
            vID = value
        End Set
    End Property
    Public Property UUID() As String
        Get
            Return vUUID
        End Get
        Set(value As String)
            vUUID = value
        End Set
    End Property
    Public Property No() As String
        Get
            Return vNo
        End Get
        Set(value As String)
            vNo = value
        End Set
    End Property

    Public Property BillingReferenceID() As String
        Get
            Return vBillingReferenceID
        End Get
        Set(value As String)
            vBillingReferenceID = value
        End Set
    End Property

    Public Property BillIssueDate() As String
        Get
            Return vBillIssueDate
        End Get
        Set(value As String)
            vBillIssueDate = value
        End Set
    End Property


    Public Property IssueDate() As String
        Get
            Return vIssueDate
        End Get
        Set(value As String)
            vIssueDate = value
        End Set
    End Property

    Public Property IssueTime() As String
        Get
            Return vIssueTime
        End Get
        Set(value As String)
            vIssueTime = value
        End Set
    End Property

    Public Property InvoiceTypeCodeName() As String
        Get
            Return vInvoiceTypeCodeName
        End Get
        Set(value As String )
            vInvoiceTypeCodeName = value
        End Set
    End Property

    Public Property InvoiceTypeCode() As String
        Get
            Return vInvoiceTypeCode
        End Get
        Set(value As String)
            vInvoiceTypeCode = value
        End Set
    End Property

    Public Property DocumentCurrencyCode() As String
        Get
            Return vDocumentCurrencyCode
        End Get
        Set(value As String)
            vDocumentCurrencyCode = value
        End Set
    End Property

    Public Property TaxCurrencyCode() As String
        Get
            Return vTaxCurrencyCode
        End Get
        Set(value As String)
            vTaxCurrencyCode = value
        End Set
    End Property

    Public Property LineCount() As String
        Get
            Return vLineCount
        End Get
        Set(value As String)
            ' The string is converted implicitly for the subtraction, so "3" gives ReDim
            ' _InvLine(2), three slots 0 to 2, and "0" gives an empty array; text that is not a
            ' number throws before vLineCount changes. ReDim without Preserve drops any lines
            ' already stored, so the count must be set before lines are filled, never after.
            ReDim _InvLine(value - 1)
            vLineCount = value
        End Set
    End Property

    Public Property AllowanceChargeCount() As Integer
        Get
            Return VAllowanceChargeCount
        End Get
        Set(value As Integer)
            ' Same pattern with an Integer: 2 gives slots 0 and 1, 0 gives an empty array, and any
            ' entries already assigned are discarded.
            ReDim _AllowanceChargeList(value - 1)
            VAllowanceChargeCount = value
        End Set
    End Property

    Public Property TaxCateCount() As String
        Get
            Return vTaxCateCount
        End Get
        Set(value As String)
            ' String conversion as in LineCount; resetting the count clears every stored tax
            ' category.
            ReDim _TaxCategoryList(value - 1)
            vTaxCateCount = value
        End Set
    End Property

    ''' <summary>
    ''' No access modifier, but a class property defaults to Public, so it is exposed like the
    ''' others.
    ''' </summary>
    Property ActualDeliveryDate() As String
        Get
            Return vActualDeliveryDate
        End Get
        Set(value As String)
            vActualDeliveryDate = value
        End Set
    End Property
    Public Property PaymentMeansCode() As String
        Get
            Return vPaymentMeansCode
        End Get
        Set(value As String)
            vPaymentMeansCode = value
        End Set
    End Property

    ''' <summary>
    ''' Held separately from TaxAmountCry; neither is derived from the tax category list.
    ''' </summary>
    Public Property TaxAmount() As String
        Get
            Return vTaxAmount
        End Get
        Set(value As String)
            vTaxAmount = value
        End Set
    End Property

    Public Property TaxAmountCry() As String
        Get
            Return vTaxAmountCry
        End Get
        Set(value As String)
            vTaxAmountCry = value
        End Set
    End Property

   

    ''' <summary>
    ''' Default makes invoice(i) equivalent to invoice.AllowanceChargeList(i). Before
    ''' AllowanceChargeCount is set the array is Nothing and any access throws; after it, an index
    ''' outside 0 to count-1 throws and an unassigned slot returns Nothing.
    ''' </summary>
    Default Public Property AllowanceChargeList(ByVal index As Integer) As clsAllowanceCharge
        Get
            Return _AllowanceChargeList(index)
        End Get
        Set(value As clsAllowanceCharge)
            _AllowanceChargeList(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Not the default member, so it must be named; the same bounds and Nothing rules as the
    ''' allowance list apply, based on TaxCateCount.
    ''' </summary>
    Public Property TaxCategoryList(ByVal index As Integer) As clsTaxCategory
        Get
            Return _TaxCategoryList(index)
        End Get
        Set(value As clsTaxCategory)
            _TaxCategoryList(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing converts to 0 for an Integer, so InvLine with no argument reads or writes the first
    ''' line.
    ''' </summary>
    Public Property InvLine(Optional ByVal index As Integer = Nothing) As clsInvLine
        Get
            Return _InvLine(index)
        End Get
        Set(value As clsInvLine)
            _InvLine(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Stores what is passed in without building or checking anything, so Seller is Nothing until
    ''' assigned; Buyer behaves the same way.
    ''' </summary>
    Public Property Seller() As clsSeller
        Get
            Return vSeller
        End Get
        Set(value As clsSeller)
            vSeller = value
        End Set
    End Property

    Public Property Buyer() As clsBuyer
        Get
            Return vBuyer
        End Get
        Set(value As clsBuyer)
            vBuyer = value
        End Set
    End Property

    ''' <summary>
    ''' The amount properties from here on are plain storage; none is calculated from the lines,
    ''' allowances or tax categories.
    ''' </summary>
    Public Property LineExtensionAmount() As String
        Get
            Return vLineExtensionAmount
        End Get
        Set(value As String)
            vLineExtensionAmount = value
        End Set
    End Property
    Public Property TaxExclusiveAmount() As String
        Get
            Return vTaxExclusiveAmount
        End Get
        Set(value As String)
            vTaxExclusiveAmount = value
        End Set
    End Property
    Public Property TaxInclusiveAmount() As String
        Get
            Return vTaxInclusiveAmount
        End Get
        Set(value As String)
            vTaxInclusiveAmount = value
        End Set
    End Property
    Public Property AllowanceTotalAmount() As String
        Get
            Return vAllowanceTotalAmount
        End Get
        Set(value As String)
            vAllowanceTotalAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Not derived from TaxInclusiveAmount, PrepaidAmount or PayableRoundingAmount; the caller
    ''' supplies all four and must keep them consistent.
    ''' </summary>
    Public Property PayableAmount() As String
        Get
            Return vPayableAmount
        End Get
        Set(value As String)
            vPayableAmount = value
        End Set
    End Property

    Public Property PrepaidAmount() As String
        Get
            Return vPrepaidAmount
        End Get
        Set(value As String)
            vPrepaidAmount = value
        End Set
    End Property

    Public Property PayableRoundingAmount() As String
        Get
            Return vPayableRoundingAmount
        End Get
        Set(value As String)
            vPayableRoundingAmount = value
        End Set
    End Property
End Class
