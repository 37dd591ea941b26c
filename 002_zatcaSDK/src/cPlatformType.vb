Imports System.Runtime.InteropServices

''' <summary>
''' The e-invoicing platform the certificates and calls are for. Each value starts at 1, so an
''' unset PlatformType (0) matches none of them.
''' </summary>
<ComVisible(True)>
Public Enum cPlatformType
    Core = 1
    dev = 2
    Test = 3
End Enum
