' Holds one invoice line as string properties for COM clients. It covers item name, unit,
' quantity, price, amounts, tax category, reason code and reason, discount, charge indicator, a
' document ID, UUID, issue date and time, and prepaid amounts with their tax details. The class
' only stores values and computes nothing, so amounts, totals and tax must be worked out by the
' caller and set consistently. Every field except vTaxSchemeID starts as an empty string, and
' setters keep whatever they receive without validation.
Imports System.Runtime.InteropServices

''' <summary>
''' With AutoDual the COM interface follows the declared property order, which here starts with the
''' Prepaid block rather than matching the field order; inserting or moving a property shifts the
''' layout seen by early-bound clients.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class clsInvLine

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters. Otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        MyBase.New()
    End Sub

    Private vID As String = ""
    Private vitemName As String = ""
    Private vUnit As String = ""
    Private vQty As String = ""
    Private vPercent As String = ""
    Private vReasonCode As String = ""
    Private vReason As String = ""
    ''' <summary>
    ''' This is the only field without an initializer, so TaxSchemeID returns Nothing rather than ""
    ''' until a value is assigned.
    ''' </summary>
    Private vTaxSchemeID As String
    Private vPrice As String = ""
    Private vAmount As String = ""
    Private vTaxAmount As String = ""
    Private vtotal As String = ""
    Private vCurrID As String = ""
    Private vTaxCategory As String = ""
    Private vDisc As String = ""
    Private vChargeIndicator As String = ""
    Private vDocID As String = ""
    Private vDocUUID As String = ""
    Private vDocIssueDate As String = ""
    Private vDocIssueTime As String = ""
    Private vPrepaidTaxableAmount As String = "" 'BT-113 Prepaid Amount
    Private vPrepaidTaxAmount As String = "" 'BT-117 Prepaid Tax Amount
    Private vPrepaidTaxCategory As String = "" 'BT-118 Prepaid Tax Category S,Z,O,E
    Private vPrepaidPercent As String = "" 'BT-119 Tax Percentage
    Private vPrepaidCry As String = "" 'BT-120 Tax Exemption Reason Code
    Private vPrepaidTaxScheme As String = "" 'BT-118 Prepaid Tax Scheme VAT 

    ''' <summary>
    ''' The prepaid properties pass values straight through: a PrepaidTaxAmount of 20.00 is stored
    ''' as given even with PrepaidTaxableAmount 100.00 and PrepaidPercent 15, since nothing
    ''' cross-checks them.
    ''' </summary>
    Public Property PrepaidCry() As String ' 'BT-120 Tax Exemption Reason Code
        Get
            Return Me.vPrepaidCry
        End Get
        Set(ByVal value As String)
            Me.vPrepaidCry = value
        End Set
    End Property
    Public Property PrepaidTaxScheme() As String ' 'BT-118 Prepaid Tax Scheme VAT 
        Get
            Return Me.vPrepaidTaxScheme
        End Get
        Set(ByVal value As String)
            Me.vPrepaidTaxScheme = value
        End Set
    End Property
    Public Property PrepaidPercent() As String ' 'BT-119 Tax Percentage
        Get
            Return Me.vPrepaidPercent
        End Get
        Set(ByVal value As String)
            Me.vPrepaidPercent = value
        End Set
    End Property
    Public Property PrepaidTaxCategory() As String  'BT-118 Prepaid Tax Category S,Z,O,E
        Get
            Return Me.vPrepaidTaxCategory
        End Get
        Set(ByVal value As String)
            Me.vPrepaidTaxCategory = value
        End Set
    End Property
    Public Property PrepaidTaxAmount() As String 'BT-117 Prepaid Tax Amount
        Get
            Return Me.vPrepaidTaxAmount
        End Get
        Set(ByVal value As String)
            Me.vPrepaidTaxAmount = value
        End Set
    End Property
    Public Property PrepaidTaxableAmount() As String 'BT-113 Prepaid Amount
        Get
            Return Me.vPrepaidTaxableAmount
        End Get
        Set(ByVal value As String)
            Me.vPrepaidTaxableAmount = value
        End Set
    End Property
    Public Property DocIssueTime() As String
        Get
            Return Me.vDocIssueTime
        End Get
        Set(ByVal value As String)
            Me.vDocIssueTime = value
        End Set
    End Property
    ''' <summary>
    ''' Issue date and time are separate strings with no parsing, so any format, or any mismatch
    ''' between them, reaches readers unchanged.
    ''' </summary>
    Public Property DocIssueDate() As String
        Get
            Return Me.vDocIssueDate
        End Get
        Set(ByVal value As String)
            Me.vDocIssueDate = value
        End Set
    End Property
    Public Property DocUUID() As String
        Get
            Return Me.vDocUUID
        End Get
        Set(ByVal value As String)
            Me.vDocUUID = value
        End Set
    End Property
    Public Property DocID() As String
        Get
            Return Me.vDocID
        End Get
        Set(ByVal value As String)
            Me.vDocID = value
        End Set
    End Property
    ''' <summary>
    ''' ChargeIndicator is a string, not a Boolean, so text such as true or false is kept exactly as
    ''' the caller spells it.
    ''' </summary>
    Public Property ChargeIndicator() As String
        Get
            Return Me.vChargeIndicator
        End Get
        Set(ByVal value As String)
            Me.vChargeIndicator = value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return Me.vID
        End Get
        Set(ByVal value As String)
            Me.vID = value
        End Set
    End Property

    Public Property itemName() As String
        Get
            Return Me.vitemName
        End Get
        Set(ByVal value As String)
            Me.vitemName = value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return Me.vUnit
        End Get
        Set(ByVal value As String)
            Me.vUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Qty, Price and Amount are independent strings: setting Qty to 2 and Price to 10.00 leaves
    ''' Amount empty until the caller sets it to 20.00 itself.
    ''' </summary>
    Public Property Qty() As String
        Get
            Return Me.vQty
        End Get
        Set(ByVal value As String)
            Me.vQty = value
        End Set
    End Property

    Public Property Price() As String
        Get
            Return Me.vPrice
        End Get
        Set(ByVal value As String)
            Me.vPrice = value
        End Set
    End Property
    Public Property Amount() As String
        Get
            Return Me.vAmount
        End Get
        Set(ByVal value As String)
            Me.vAmount = value
        End Set
    End Property
    Public Property TaxAmount() As String
        Get
            Return Me.vTaxAmount
        End Get
        Set(ByVal value As String)
            Me.vTaxAmount = value
        End Set
    End Property
    ''' <summary>
    ''' total is likewise never derived; with Amount 20.00 and TaxAmount 3.00 the caller must assign
    ''' 23.00 here if that is the intended sum.
    ''' </summary>
    Public Property total() As String
        Get
            Return Me.vtotal
        End Get
        Set(ByVal value As String)
            Me.vtotal = value
        End Set
    End Property

    ''' <summary>
    ''' Percent is text, so 15 and 15.00 are kept as different values; nothing normalises the
    ''' representation.
    ''' </summary>
    Public Property Percent() As String
        Get
            Return Me.vPercent
        End Get
        Set(ByVal value As String)
            Me.vPercent = value
        End Set
    End Property

    Public Property TaxSchemeID() As String
        Get
            Return Me.vTaxSchemeID
        End Get
        Set(ByVal value As String)
            Me.vTaxSchemeID = value
        End Set
    End Property

    ''' <summary>
    ''' CurrID is held as given; no check here confirms it names a real currency.
    ''' </summary>
    Public Property CurrID() As String
        Get
            Return Me.vCurrID
        End Get
        Set(ByVal value As String)
            Me.vCurrID = value
        End Set
    End Property

    Public Property TaxCategory() As String
        Get
            Return Me.vTaxCategory
        End Get
        Set(ByVal value As String)
            Me.vTaxCategory = value
        End Set
    End Property
    Public Property ReasonCode() As String
        Get
            Return Me.vReasonCode
        End Get
        Set(ByVal value As String)
            Me.vReasonCode = value
        End Set
    End Property
    Public Property Reason() As String
        Get
            Return Me.vReason
        End Get
        Set(ByVal value As String)
            Me.vReason = value
        End Set
    End Property
    ''' <summary>
    ''' Disc is stored on its own and does not reduce Amount or total; any discount arithmetic
    ''' happens outside this class.
    ''' </summary>
    Public Property Disc() As String
        Get
            Return Me.vDisc
        End Get
        Set(ByVal value As String)
            Me.vDisc = value
        End Set
    End Property
End Class
