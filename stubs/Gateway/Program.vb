' Stand-in for the tax authority's e-invoicing gateway (no machine here reaches it): an HTTP
' server on 127.0.0.1 that issues compliance and production certificates from its own CA and
' checks the invoices it is sent. Start: mono Gateway.exe <port>
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module Program
    Sub Main(ByVal args As String())
        Dim port = If(args.Length > 0, args(0), "8090")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Gateway stand-in listening on http://127.0.0.1:" & port & "/")
        Dim gateway As New Gateway
        While True
            Dim context = listener.GetContext()
            Try
                gateway.Handle(context)
            Catch ex As Exception
                Console.WriteLine(ex)
                Try
                    Answer(context, 500, New JObject From {{"message", ex.Message}})
                Catch
                End Try
            End Try
        End While
    End Sub

    Public Sub Answer(ByVal context As HttpListenerContext, ByVal status As Integer, ByVal body As JObject)
        Dim bytes = Encoding.UTF8.GetBytes(body.ToString())
        context.Response.StatusCode = status
        context.Response.ContentType = "application/json"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Module
