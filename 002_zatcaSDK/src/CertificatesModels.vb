Imports System.Runtime.InteropServices

''' <summary>
''' Unlike clsCSR, these auto-properties have no initializer, so each reads as Nothing until it is
''' set.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class MessageModel
    <ComVisible(True)>
    Public Property type As String
    <ComVisible(True)>
    Public Property category As String
    <ComVisible(True)>
    Public Property code As String
    <ComVisible(True)>
    Public Property message As String
    <ComVisible(True)>
    Public Property status As String

End Class

''' <summary>
''' Serializable stores the hidden backing fields (_requestID and so on). Renaming a property
''' therefore breaks data that was serialized earlier.
''' </summary>
<Serializable>
Public Class ComplianceModelResult

    Public Property requestID As String
    Public Property dispositionMessage As String

    Public Property binarySecurityToken As String
    Public Property secret As String

End Class

<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class WarningModelCollection
    Private m_WarningModel As Collection

    ''' <summary>
    ''' index is untyped. An Integer selects by 1-based position and a String selects by key. A
    ''' missing key or an out-of-range position throws.
    ''' </summary>
    Public Function Item(ByVal index) As validationResultsModel
        Item = m_WarningModel.Item(index)
    End Function
End Class

''' <summary>
''' An error message from the platform; it has the shape of MessageModel.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class ErrorModel
    Inherits MessageModel
End Class

''' <summary>
''' A warning (or info) message from the platform; it has the shape of MessageModel.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)>
Public Class WarningModel
    Inherits MessageModel
End Class
