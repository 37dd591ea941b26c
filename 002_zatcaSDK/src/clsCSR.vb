' Collects the subject and attribute values for a certificate signing request and exposes them to
' COM clients as read/write string properties. Each property wraps its own backing field, which
' starts as an empty string, so an unset value reads as "". No property validates, trims or
' formats its input. Building the actual request from these values is left to whatever code reads
' the properties.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class clsCSR
    ''' <summary>
    ''' Declared Private explicitly. The later fields use Dim, which gives the same private access
    ''' for a field inside a class.
    ''' </summary>
    Private vCN As String = ""
    Public Property CN() As String
        Get
            Return vCN
        End Get
        Set(ByVal Value As String)
            vCN = Value
        End Set
    End Property

    ''' <summary>
    ''' Dim at class level makes this field private, just like vCN above.
    ''' </summary>
    Dim vOU As String = ""
    Public Property OU() As String
        Get
            Return vOU
        End Get
        Set(ByVal Value As String)
            vOU = Value
        End Set
    End Property

    Dim vO As String = ""
    Public Property O() As String
        Get
            Return vO
        End Get
        Set(ByVal Value As String)
            vO = Value
        End Set
    End Property

    Dim vC As String = ""
    Public Property C() As String
        Get
            Return vC
        End Get
        Set(ByVal Value As String)
            vC = Value
        End Set
    End Property

    Dim vT As String = ""
    Public Property T() As String
        Get
            Return vT
        End Get
        Set(ByVal Value As String)
            vT = Value
        End Set
    End Property

    ''' <summary>
    ''' SerialNumber is stored as free text, so any format the caller supplies is kept unchanged.
    ''' </summary>
    Dim vSerialNumber As String = ""
    Public Property SerialNumber() As String
        Get
            Return vSerialNumber
        End Get
        Set(ByVal Value As String)
            vSerialNumber = Value
        End Set
    End Property

    Dim vOrganizationIdentifier As String = ""
    Public Property OrganizationIdentifier() As String
        Get
            Return vOrganizationIdentifier
        End Get
        Set(ByVal Value As String)
            vOrganizationIdentifier = Value
        End Set
    End Property

    Dim vBusinessCategory As String = ""
    Public Property BusinessCategory() As String
        Get
            Return vBusinessCategory
        End Get
        Set(ByVal Value As String)
            vBusinessCategory = Value
        End Set
    End Property

    ''' <summary>
    ''' Address is the last field. Like the others, it returns "" until set, and it passes Nothing
    ''' through if Nothing is assigned.
    ''' </summary>
    Dim vAddress As String = ""
    Public Property Address() As String
        Get
            Return vAddress
        End Get
        Set(ByVal Value As String)
            vAddress = Value
        End Set
    End Property

End Class
