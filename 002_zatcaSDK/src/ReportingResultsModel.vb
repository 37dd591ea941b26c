' Result record for one reporting or clearance call, exposed to COM clients through an
' automatically generated dual class interface. Each property is a plain get/set over its own
' private backing field, with no validation, conversion or cross-field checks. The properties
' share no state, so they can be set and read in any order. Every string field starts as an empty
' string, so reading a property that was never assigned returns "" instead of Nothing. A caller
' can still store Nothing through a setter, and it is then returned unchanged.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class ReportingResultsModel
    ''' <summary>
    ''' Starts as "" so that a new instance reports an empty status, not Nothing.
    ''' </summary>
    Private vStatus As String = ""
    Public Property status() As String
        Get
            Return vStatus
        End Get
        Set(ByVal Value As String)
            vStatus = Value
        End Set
    End Property

    Private vReportingStatus As String = ""
    Public Property reportingStatus() As String
        Get
            Return vReportingStatus
        End Get
        Set(ByVal Value As String)
            vReportingStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, unlike the string fields, so validationResults stays Nothing until a
    ''' caller assigns it. Readers must check for Nothing before using its members.
    ''' </summary>
    Private vValidationResults As validationResultsModel
    Public Property validationResults() As validationResultsModel
        Get
            Return vValidationResults
        End Get
        Set(ByVal Value As validationResultsModel)
            vValidationResults = Value
        End Set
    End Property

    Private vClearanceStatus As String = ""
    Public Property clearanceStatus() As String
        Get
            Return vClearanceStatus
        End Get
        Set(ByVal Value As String)
            vClearanceStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the invoice text exactly as assigned; the property neither decodes nor checks it.
    ''' </summary>
    Private vclearedInvoice As String = ""
    Public Property clearedInvoice() As String
        Get
            Return vclearedInvoice
        End Get
        Set(ByVal Value As String)
            vclearedInvoice = Value
        End Set
    End Property

    Private vQrSellertStatus As String = ""
    Public Property qrSellertStatus() As String
        Get
            Return vQrSellertStatus
        End Get
        Set(ByVal Value As String)
            vQrSellertStatus = Value
        End Set
    End Property

    Private vQrBuyertStatus As String = ""
    Public Property qrBuyertStatus() As String
        Get
            Return vQrBuyertStatus
        End Get
        Set(ByVal Value As String)
            vQrBuyertStatus = Value
        End Set
    End Property

    Private vsubType As String = ""
    Public Property subType() As String
        Get
            Return vsubType
        End Get
        Set(ByVal Value As String)
            vsubType = Value
        End Set
    End Property


    Private vinvoiceHash As String = ""
    Public Property invoiceHash() As String
        Get
            Return vinvoiceHash
        End Get
        Set(ByVal Value As String)
            vinvoiceHash = Value
        End Set
    End Property


    ''' <summary>
    ''' Kept as a String, so no date parsing or format check happens when it is set.
    ''' </summary>
    Private vSignTime As String = ""
    Public Property SignTime() As String
        Get
            Return vSignTime
        End Get
        Set(ByVal Value As String)
            vSignTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim; nothing here limits which invoice type values are accepted.
    ''' </summary>
    Private vinvoiceType As String = ""
    Public Property invoiceType() As String
        Get
            Return vinvoiceType
        End Get
        Set(ByVal Value As String)
            vinvoiceType = Value
        End Set
    End Property
End Class
