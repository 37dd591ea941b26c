Imports System.Net.Sockets
Imports zatcaSDK

''' <summary>A taxpayer folder with a key and CSR made from the project's own template and CSRBAT lines.</summary>
Public Class TaxpayerFolder
    Public Const VAT As String = "399999999900003"
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "zatca-" & Guid.NewGuid().ToString("N"))

    ''' <summary>A path of the project's (with backslashes) as openssl, which has no MONO_IOMAP, sees it.</summary>
    Public Shared Function fn(ByVal projectPath As String) As String
        Return projectPath.Replace("\", "/")
    End Function

    ''' <summary>Fills the CSR template and runs the openssl lines of My.Settings.CSRBAT.</summary>
    Public Sub MakeCsr(ByVal template As String, ByVal serial As String)
        Dim keys = Path.Combine(Folder, "ZATCA", VAT)
        Directory.CreateDirectory(keys)
        Dim conf = Path.Combine(Folder, "csr.cnf")
        File.WriteAllText(conf, String.Format(template, "EGS1-886431145", "SA", "Riyadh Branch", "Maximum Speed Tech Supply LTD", serial, VAT, "1100", "RRRD2929", "Supply activities"))
        Dim script = String.Format(Global.zatcaSDK.My.MySettings.Default.CSRBAT, Folder, conf, keys & "/PrivateKey.pem", keys & "/PublicKey.pem", keys & "/taxpayer.csr")
        For Each line In script.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("openssl"))
            Using p = Process.Start(New ProcessStartInfo("/bin/sh", "-c """ & line & """") With {.UseShellExecute = False, .RedirectStandardError = True})
                Dim err = p.StandardError.ReadToEnd()
                p.WaitForExit()
                Assert.True(p.ExitCode = 0, line & ": " & err)
            End Using
        Next
    End Sub
End Class

''' <summary>
''' The taxpayer folder set up through ComClassBILL, the gateway stand-in on a free port of
''' 127.0.0.1, and the licence state set by this call. Compliance and production credentials come
''' from the stand-in as the wizard gets them.
''' </summary>
Public Class Onboarded
    Inherits TaxpayerFolder
    Implements IDisposable

    Public ReadOnly Bill As ComClassBILL
    Private ReadOnly gateway As Process

    Public Sub New()
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        gateway = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Gateway.exe") & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        gateway.StandardOutput.ReadLine()
        Global.zatcaSDK.My.MySettings.Default.GatewayURL = "http://127.0.0.1:" & port & "/e-invoicing"

        MakeCsr(Global.zatcaSDK.My.MySettings.Default.CSRTemp, "1-Shop|2-POS|3-0001")
        Bill = New ComClassBILL()
        Bill.setCertFolderPathe(VAT) = Folder
        Bill.setPlatformType2(cPlatformType.Core)
        Bill.setScert(sdkScert)

        Dim sdk As New ZATCASDK()
        Dim compliance = sdk.ConnectZatcaApiGetCSID4Complaint(File.ReadAllText(fn(ftaxpayer)), "", "123456", fCModel, fCCert)
        Dim production = sdk.Getproductioncsids(compliance.binarySecurityToken, compliance.secret, "{""compliance_request_id"": """ & compliance.requestID & """}")
        WriteToBinaryFile(fPModel, production, False)
        SaveCetificateASCer(fPCert, production)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        gateway.Kill()
    End Sub
End Class

<CollectionDefinition("zatca")>
Public Class ZatcaCollection
    Implements ICollectionFixture(Of Onboarded)
End Class
