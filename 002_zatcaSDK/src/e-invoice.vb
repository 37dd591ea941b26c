' Declares the data types a calling program uses to pass invoice data, results and messages
' around, several of them exposed to COM with AutoDual class interfaces. Two string-backed typed
' enumerations supply fixed codes: a language code and a "0"/"1" clearance flag. Their ToString
' returns that code. The rest are property holders for invoice and result fields, plus wrappers
' that store results and messages in a collection or list and give access by count and index. None
' of the holders checks or changes values; what a caller sets is what it reads back.
Imports System.Runtime.InteropServices


' Constants Codes for Languages ar or en
' Create a custom type-safe enumeration.
Public Class AcceptJLanguage
    ''' <summary>
    ''' Holds the code that ToString returns; only the private constructor sets it.
    ''' </summary>
    Private Key As String

    ''' <summary>
    ''' Private, so the only instances are the shared fields below, and callers can compare values
    ''' by reference with Is.
    ''' </summary>
    Private Sub New(ByVal keyValue As String)
        Key = keyValue
    End Sub

    ''' <summary>
    ''' Returns the bare code, so English.ToString() gives "en" and Arabic.ToString() gives "ar".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Key
    End Function

    ' Define the items in the enumeration.

    Public Shared ReadOnly English As New AcceptJLanguage("en")
    ''' <summary>
    ''' Shared ReadOnly fields are created once for the type, so every use of Arabic refers to the
    ''' same object.
    ''' </summary>
    Public Shared ReadOnly Arabic As New AcceptJLanguage("ar")


End Class

' Constants  0 is disabled, 1 is enabled for production server
' Create a custom type-safe enumeration.
Public Class Clearance_Status
    ''' <summary>
    ''' Holds the "0" or "1" code given to the private constructor.
    ''' </summary>
    Private Key As String

    ''' <summary>
    ''' Private, so the only instances are Disabled and Enabled.
    ''' </summary>
    Private Sub New(ByVal keyValue As String)
        Key = keyValue
    End Sub

    ''' <summary>
    ''' Disabled.ToString() gives "0" and Enabled.ToString() gives "1".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Key
    End Function

    ' Define the items in the enumeration.

    Public Shared ReadOnly Disabled As New Clearance_Status("0")
    Public Shared ReadOnly Enabled As New Clearance_Status("1")


End Class

' Class Custom Types
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class dbResults
    ''' <summary>
    ''' Starts as an empty string, while the other fields start as Nothing, so a fresh object reads
    ''' "" for InvoiceNo but Nothing for the rest.
    ''' </summary>
    Private vInvoiceNo As String = ""
    Private vInvType As String
    Private vInvDate As String
    Private vInvState As String
    Private vErorrs As String
    Private vWarning As String

    Public Property Warning() As String
        Get
            Return vWarning
        End Get
        Set(ByVal value As String)
            vWarning = value
        End Set
    End Property

    Public Property Erorrs() As String
        Get
            Return vErorrs
        End Get
        Set(ByVal value As String)
            vErorrs = value
        End Set
    End Property

    Public Property InvState() As String
        Get
            Return vInvState
        End Get
        Set(ByVal value As String)
            vInvState = value
        End Set
    End Property

    Public Property InvDate() As String
        Get
            Return vInvDate
        End Get
        Set(ByVal value As String)
            vInvDate = value
        End Set
    End Property

    Public Property InvType() As String
        Get
            Return vInvType
        End Get
        Set(ByVal value As String)
            vInvType = value
        End Set
    End Property

    Public Property InvoiceNo() As String
        Get
            Return vInvoiceNo
        End Get
        Set(ByVal value As String)
            vInvoiceNo = value
        End Set
    End Property
End Class

<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class dbResultsCollection
    ''' <summary>
    ''' A Microsoft.VisualBasic.Collection, so positions are one-based and items can also be looked
    ''' up by string key.
    ''' </summary>
    Private m_dbResults As Collection

    ''' <summary>
    ''' Calls Class_Initialize so the inner collection exists before any Add, Count or Item call.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Private Sub Class_Initialize()
        m_dbResults = New Collection
    End Sub

    ''' <summary>
    ''' An empty key adds the item without a key. Collection keys are compared without regard to
    ''' case, and adding a key that is already present throws an ArgumentException.
    ''' </summary>
    Public Sub Add(ByVal cust As dbResults, Optional ByVal key As String = "")
        If key = "" Then
            m_dbResults.Add(cust)
        Else
            m_dbResults.Add(cust, key)
        End If
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            ' Assigning to the property name sets its return value.
            Count = m_dbResults.Count
        End Get
    End Property

    ''' <summary>
    ''' Index can be a one-based Integer position or a String key. A position out of range or an
    ''' unknown key raises an error from Collection.
    ''' </summary>
    Public Sub Remove(ByVal index As Object)
        m_dbResults.Remove(index)
    End Sub

    Public Function Item(ByVal index As Object) As dbResults
        ' The cast succeeds for items stored through Add, because Add accepts only dbResults.
        Item = CType(m_dbResults.Item(index), dbResults)
    End Function

    Public Sub Clear()
        ' Replaces the collection instead of emptying it, so Count returns 0 afterwards and every
        ' old key can be used again.
        m_dbResults = New Collection
    End Sub
End Class

<ClassInterface(ClassInterfaceType.AutoDual)>
<ComVisible(True)>
Public Class InvoiceModel
    ''' <summary>
    ''' Every field starts as Nothing until the caller sets it.
    ''' </summary>
    Private _invoiceHash As String
    Private _uuid As String
    Private _invoice As String
    Private _ErrorMessage As String
    Private _SigningTime As String
    Private _QR As String
    Private _invoiceType As String
    Private _subType As String

    Public Property invoiceHash() As String
        Get
            Return _invoiceHash
        End Get
        Set(ByVal value As String)
            _invoiceHash = value
        End Set
    End Property

    Public Property uuid() As String
        Get
            Return _uuid
        End Get
        Set(ByVal value As String)
            _uuid = value
        End Set
    End Property

    Public Property invoice() As String
        Get
            Return _invoice
        End Get
        Set(ByVal value As String)
            _invoice = value
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    Public Property SigningTime() As String
        Get
            Return _SigningTime
        End Get
        Set(ByVal value As String)
            _SigningTime = value
        End Set
    End Property

    Public Property QR() As String
        Get
            Return _QR
        End Get
        Set(ByVal value As String)
            _QR = value
        End Set
    End Property

    Public Property invoiceType() As String
        Get
            Return _invoiceType
        End Get
        Set(ByVal value As String)
            _invoiceType = value
        End Set
    End Property

    Public Property subType() As String
        Get
            Return _subType
        End Get
        Set(ByVal value As String)
            _subType = value
        End Set
    End Property
End Class

''' <summary>
''' Holds only the hash, uuid and invoice fields that InvoiceModel also has.
''' </summary>
Public Class InvoiceModelRq
    Private _invoiceHash As String
    Private _uuid As String
    Private _invoice As String

    Public Property invoiceHash() As String
        Get
            Return _invoiceHash
        End Get
        Set(ByVal value As String)
            _invoiceHash = value
        End Set
    End Property

    Public Property uuid() As String
        Get
            Return _uuid
        End Get
        Set(ByVal value As String)
            _uuid = value
        End Set
    End Property

    Public Property invoice() As String
        Get
            Return _invoice
        End Get
        Set(ByVal value As String)
            _invoice = value
        End Set
    End Property
End Class

Public Class InfoModel
    Private _message As String

    Public Property message() As String
        Get
            Return _message
        End Get
        Set(ByVal value As String)
            _message = value
        End Set
    End Property
End Class

<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class msgErrCustomer
    ''' <summary>
    ''' Created with the object, so AddItem works at once without a separate setup call.
    ''' </summary>
    Private Msg As New List(Of String)

    Public Sub AddItem(ByVal item As String)
        Msg.Add(item)
    End Sub

    Public Function Count() As Integer
        Return Msg.Count
    End Function

    ''' <summary>
    ''' Default property, so an instance can be indexed directly, as in msgs(0). Indexes are
    ''' zero-based, and an index of Count or above throws ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As String
        Get
            Return Msg(index)
        End Get
    End Property
End Class

<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class validationResultsModel
    Private _status As String
    ''' <summary>
    ''' The three lists start as Nothing. A caller must assign them before using the Count functions
    ''' or the indexed properties.
    ''' </summary>
    Private _infoMessages As List(Of MessageModel)
    Private _WarningMessages As List(Of WarningModel)
    Private _errorMessages As List(Of MessageModel)

    Public Property status() As String
        Get
            Return _status
        End Get
        Set(ByVal value As String)
            _status = value
        End Set
    End Property

    Public Property infoMessages() As List(Of MessageModel)
        Get
            Return _infoMessages
        End Get
        Set(ByVal value As List(Of MessageModel))
            _infoMessages = value
        End Set
    End Property

    Public Property WarningMessages() As List(Of WarningModel)
        Get
            Return _WarningMessages
        End Get
        Set(ByVal value As List(Of WarningModel))
            _WarningMessages = value
        End Set
    End Property

    Public Property errorMessages() As List(Of MessageModel)
        Get
            Return _errorMessages
        End Get
        Set(ByVal value As List(Of MessageModel))
            _errorMessages = value
        End Set
    End Property

    ''' <summary>
    ''' Reads through the infoMessages property, so it counts whatever list was last assigned to it.
    ''' </summary>
    Public Function CountinfoMessages() As Integer
        Return infoMessages.Count
    End Function

    Public Function CountWarningMessages() As Integer
        Return WarningMessages.Count
    End Function

    Public Function CounterrorMessages() As Integer
        Return errorMessages.Count
    End Function

    ''' <summary>
    ''' Default property, so results(i) returns info message i with a zero-based index. Warnings and
    ''' errors have to be reached through the named properties below.
    ''' </summary>
    Default Public ReadOnly Property infoMessages2(ByVal index As Integer) As MessageModel
        Get
            Return infoMessages(index)
        End Get
    End Property

    ''' <summary>
    ''' Not a default property, so it has to be called by name, as in WarningMessages2(0).
    ''' </summary>
    Public ReadOnly Property WarningMessages2(ByVal index As Integer) As WarningModel
        Get
            Return WarningMessages(index)
        End Get
    End Property

    ''' <summary>
    ''' Zero-based, like the other indexed properties, and reads from the list held in
    ''' errorMessages.
    ''' </summary>
    Public ReadOnly Property errorMessages2(ByVal index As Integer) As MessageModel
        Get
            Return errorMessages(index)
        End Get
    End Property
End Class
