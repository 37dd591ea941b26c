' Holds a seller's identification and address as thirteen string properties that COM callers,
' including late-bound ones using CreateObject, can set and read. Nothing is validated, trimmed or
' converted: each setter keeps the value as given and each getter hands it back. Fields start as
' empty strings, so an untouched property returns "" instead of Nothing.
Imports System.Runtime.InteropServices

''' <summary>
''' Because AutoDual derives the COM interface from the declared public members, changing their set
''' or order alters the interface that early-bound callers were built against.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class clsSeller

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters. Otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Assigning Nothing through a setter replaces the empty default, and the matching getter then
    ''' returns Nothing.
    ''' </summary>
    Private vIDTax As String = ""
    Private vtypeID As String = ""
    Private vNO_ID As String = ""
    Private vtypeIDName As String = ""
    Private vName As String = ""
    Private vPlotID As String = ""
    Private vZip As String = ""
    Private vBuilding As String = ""
    Private vNeighborhood As String = ""
    Private vState As String = ""
    Private vStreet As String = ""
    Private vCity As String = ""
    Private vCountry As String = ""

    ''' <summary>
    ''' Names, types and order match clsBuyer property for property, which lets one routine fill
    ''' either object with the same statements.
    ''' </summary>
    Public Property IDTax() As String
        Get
            Return Me.vIDTax
        End Get
        Set(ByVal value As String)
            Me.vIDTax = value
        End Set
    End Property

    Public Property typeID() As String
        Get
            Return Me.vtypeID
        End Get
        Set(ByVal value As String)
            Me.vtypeID = value
        End Set
    End Property
    Public Property NO_ID() As String
        Get
            Return Me.vNO_ID
        End Get
        Set(ByVal value As String)
            Me.vNO_ID = value
        End Set
    End Property
    Public Property typeIDName() As String
        Get
            Return Me.vtypeIDName
        End Get
        Set(ByVal value As String)
            Me.vtypeIDName = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.vName
        End Get
        Set(ByVal value As String)
            Me.vName = value
        End Set
    End Property

    Public Property PlotID() As String
        Get
            Return Me.vPlotID
        End Get
        Set(ByVal value As String)
            Me.vPlotID = value
        End Set
    End Property
	
	''' <summary>
	''' Stored as text, so a postal code like 01234 is returned exactly as supplied, leading zero
	''' included.
	''' </summary>
	Public Property Zip() As String
        Get
            Return Me.vZip
        End Get
        Set(ByVal value As String)
            Me.vZip = value
        End Set
    End Property
    Public Property Building() As String
        Get
            Return Me.vBuilding
        End Get
        Set(ByVal value As String)
            Me.vBuilding = value
        End Set
    End Property

    Public Property Neighborhood() As String
        Get
            Return Me.vNeighborhood
        End Get
        Set(ByVal value As String)
            Me.vNeighborhood = value
        End Set
    End Property

    Public Property State() As String
        Get
            Return Me.vState
        End Get
        Set(ByVal value As String)
            Me.vState = value
        End Set
    End Property
	
    Public Property Street() As String
        Get
            Return Me.vStreet
        End Get
        Set(ByVal value As String)
            Me.vStreet = value
        End Set
    End Property

    Public Property City() As String
        Get
            Return Me.vCity
        End Get
        Set(ByVal value As String)
            Me.vCity = value
        End Set
    End Property
    ''' <summary>
    ''' Country is a free string; no code here restricts it to a list of codes.
    ''' </summary>
    Public Property Country() As String
        Get
            Return Me.vCountry
        End Get
        Set(ByVal value As String)
            Me.vCountry = value
        End Set
    End Property
End Class
