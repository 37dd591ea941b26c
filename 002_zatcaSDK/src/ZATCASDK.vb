' Wraps a set of JSON-over-HTTPS e-invoicing endpoints under MainURL in a COM-visible class. The
' onboarding calls obtain compliance and production credentials, and the invoice calls post JSON
' documents for reporting, clearance or compliance checks. Each invoice call reads stored
' credentials with ReadFromBinaryFile, turns the token and secret into a Basic Authorization
' header through GetBasicAuthHeader, and posts the caller's JSON unchanged. The reply is
' deserialized into ReportingResultsModel whether the server answers with success or an HTTP
' error. ConnectZatcaApiGetCSID4Complaint writes a credential file and certificate at caller-given
' paths, and the invoice calls read fPModel or fCModel, so those files have to exist before any
' invoice call runs.
Imports System.Net
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json

''' <summary>
''' The three GUID constants below give the COM class, interface and events identities, so changing
''' any of them breaks COM clients registered against the old values.
''' </summary>
<ComClass(ZATCASDK.ClassId, ZATCASDK.InterfaceId, ZATCASDK.EventsId)>
Public Class ZATCASDK

    Public Const ClassId As String = "1f3b38aa-2203-40cb-8e0e-ba1c2487d86e"
    Public Const InterfaceId As String = "ba502890-a468-4687-a778-44048f74ae96"
    Public Const EventsId As String = "2f8a6c32-32bb-45a0-93f0-1828dcfdbc5d"

    ''' <summary>
    ''' Runs for every new instance, so each ZATCASDK object repeats the unlock and resets the
    ''' process-wide protocol setting.
    ''' </summary>
    Public Sub New()
        ' ensure that a valid Chilkat license-key is unlocked
        ' before any other object in the Chilkat library is implicitly created
        ' by this instance.
        Dim glob As Chilkat.Global = New Chilkat.Global()
        Dim success As Boolean
        ' If the unlock fails, the exception carries Chilkat's own error text and the object is
        ' never constructed.
        success = glob.UnlockBundle("Anything for 30-day trial")
        If (success <> True) Then
            Throw New Exception(glob.LastErrorText)
        End If
        ' SecurityProtocol is shared by every HttpWebRequest in the process, so this assignment
        ' replaces whatever protocols other code had enabled and leaves only TLS 1.2 for all later
        ' requests.
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

    End Sub


    ' ------------------------------------------------------------
    ' -- Reporting 
    ' -- Simplified invoices (B2C invoices)
    ' ------------------------------------------------------------
    Public Function CallReportingInvoices(ByVal vClearance_Status As Clearance_Status, ByVal vAcceptJLanguage As AcceptJLanguage,
                                             ByVal data As String) As ReportingResultsModel
        ' When the two values differ, a message box is shown and Exit Function returns Nothing
        ' without sending anything, so callers have to handle a Nothing result.
        If sdkPass <> sdkScert Then
            MsgBox("SDK Licence isvalid , Reach Us at info@vendor.example", MsgBoxStyle.YesNo + MsgBoxStyle.RetryCancel)
            Exit Function
        End If
        Dim _ReportingResultsModel As New ReportingResultsModel
        Dim url As String = MainURL + "/invoices/reporting/single"
        Dim httpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)

        Dim ModelResult As New ComplianceModelResult
        ' The read happens before any Try, so a missing or unreadable credential file raises
        ' straight out of this method; the stored token acts as the Basic user name and the secret
        ' as the password.
        ModelResult = ReadFromBinaryFile(fPModel)

        Dim username As String = ModelResult.binarySecurityToken
        Dim secret As String = ModelResult.secret


        Try
            httpWebRequest.Method = "POST"
            httpWebRequest.Accept = "application/json"
            ' Both header values are the enum member names produced by ToString, so renaming an
            ' enum member changes what the server receives.
            httpWebRequest.Headers("Accept-Language") = vAcceptJLanguage.ToString
            httpWebRequest.Headers("Clearance-Status") = vClearance_Status.ToString
            httpWebRequest.Headers("Authorization") = GetBasicAuthHeader(username, secret)
            httpWebRequest.Headers("Accept-Version") = "V2"

            httpWebRequest.ContentType = "application/json"


            'Send the POST request
            Using streamWriter As New StreamWriter(httpWebRequest.GetRequestStream())
                ' Disposing the writer closes the request stream, which has to happen before
                ' GetResponse is called; the caller's JSON is sent as-is.
                streamWriter.Write(data)
            End Using

            'Get the response
            Try
                ' GetResponse throws a WebException for 4xx and 5xx statuses, so the Else branch
                ' below only sees other non-error codes.
                Using resp As HttpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)

                    ' Both 200 and 202 return the server's JSON directly, so the status field in
                    ' the result is whatever the body contained.
                    If resp.StatusCode = HttpStatusCode.OK Or resp.StatusCode = HttpStatusCode.Accepted Then
                        ' Read the response stream

                        Using sr As New StreamReader(resp.GetResponseStream())
                            Dim json As String = sr.ReadToEnd()
                            Return JsonConvert.DeserializeObject(Of ReportingResultsModel)(json)
                        End Using

                    Else
                        _ReportingResultsModel.status = "400" + resp.StatusCode
                    End If
                End Using
            Catch ex As WebException
                ' A protocol error carries the server's response, while failures such as a refused
                ' connection or a timeout leave ex.Response as Nothing; in that case the exception
                ' message is stored in status.
                Using errorResponse As WebResponse = ex.Response
                    Dim response As HttpWebResponse = CType(errorResponse, HttpWebResponse)
                    If response Is Nothing Then
                        _ReportingResultsModel.status = "400" & ex.Message
                        Return _ReportingResultsModel
                    End If
                    ' The error body is parsed into the same model as a success, so server
                    ' validation messages reach the caller in the same shape.
                    Using errorStream As Stream = errorResponse.GetResponseStream()
                        Using reader = New StreamReader(errorStream)
                            Dim json As String = reader.ReadToEnd()
                            Return JsonConvert.DeserializeObject(Of ReportingResultsModel)(json)
                        End Using
                    End Using
                End Using

            End Try
        Catch ex As WebException
            ' Only WebException is caught here, which covers failures while opening the request
            ' stream; other exception types propagate to the caller.
            _ReportingResultsModel.status = "400" & ex.Message
        End Try
        ' Reached only after a non-error status other than 200 or 202, or after a caught failure
        ' that did not return earlier.
        Return _ReportingResultsModel
    End Function

    ' ------------------------------------------------------------
    ' -- Clearance 
    ' -- Standard invoices (B2B invoices)
    ' ------------------------------------------------------------
    Public Function CallClearnaceInvoices(ByVal vClearance_Status As Clearance_Status, ByVal vAcceptJLanguage As AcceptJLanguage,
                                             ByVal data As String) As ReportingResultsModel

        ' Unlike the reporting and compliance calls, no licence comparison runs before this
        ' request.
        Dim url As String = MainURL + "/invoices/clearance/single"

        Dim _ReportingResultsModel As New ReportingResultsModel

        Dim ModelResult As New ComplianceModelResult
        ' Clearance uses the same production credential file, fPModel, as reporting.
        ModelResult = ReadFromBinaryFile(fPModel)
        Dim username As String = ModelResult.binarySecurityToken
        Dim password As String = ModelResult.secret

        Try
            Dim httpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
            httpWebRequest.Method = "POST"
            httpWebRequest.Accept = "application/json"
            httpWebRequest.Headers("Accept-Language") = vAcceptJLanguage.ToString
            httpWebRequest.Headers("Clearance-Status") = vClearance_Status.ToString
            httpWebRequest.Headers("Accept-Version") = "V2"
            httpWebRequest.Headers("Authorization") = GetBasicAuthHeader(username, password)
            httpWebRequest.ContentType = "application/json"
            Using streamWriter As New StreamWriter(httpWebRequest.GetRequestStream())
                streamWriter.Write(data)
            End Using
            Try
                Using resp As HttpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
                    If resp.StatusCode = HttpStatusCode.OK Or resp.StatusCode = HttpStatusCode.Accepted Then
                        Using sr As New StreamReader(resp.GetResponseStream())
                            Dim json As String = sr.ReadToEnd()
                            Return JsonConvert.DeserializeObject(Of ReportingResultsModel)(json)
                        End Using
                    Else
                        ' Here the status is the bare text "400", with no status code or message
                        ' appended.
                        _ReportingResultsModel.status = "400"

                    End If

                End Using
            Catch ex As WebException
                Using errorResponse As WebResponse = ex.Response
                    Dim response As HttpWebResponse = CType(errorResponse, HttpWebResponse)
                    If response Is Nothing Then

                        _ReportingResultsModel.status = "400" & ex.Message
                        Return _ReportingResultsModel
                    End If
                    Using errorStream As Stream = errorResponse.GetResponseStream()
                        Using reader = New StreamReader(errorStream)
                            Dim json As String = reader.ReadToEnd()
                            _ReportingResultsModel = JsonConvert.DeserializeObject(Of ReportingResultsModel)(json)
                            ' For a 422 reply, the deserialized status is replaced with "422", so
                            ' callers can tell that response apart from other errors whatever the
                            ' body put in status.
                            If response.StatusCode = "422" Then
                                _ReportingResultsModel.status = "422"
                            End If
                            Return _ReportingResultsModel
                        End Using
                    End Using
                End Using
            End Try
        Catch ex As WebException
            _ReportingResultsModel.status = "400" & ex.Message
        End Try
        Return _ReportingResultsModel
    End Function

    ' ------------------------------------------------------------
    ' -- Compliance 
    ' -- Compliance invoice API
    ' ------------------------------------------------------------
    Public Function CallComplianceInvoices(ByVal vAcceptJLanguage As AcceptJLanguage, ByVal data As String) As ReportingResultsModel
        If sdkPass <> sdkScert Then
            MsgBox("SDK Licence isvalid , Reach Us at info@vendor.example", MsgBoxStyle.YesNo + MsgBoxStyle.RetryCancel)
            Exit Function
        End If
        Dim _ReportingResultsModel As New ReportingResultsModel
        Dim url As String = MainURL & "/compliance/invoices"
        Dim ModelResult As New ComplianceModelResult

        ' Compliance checks authenticate with the compliance credential file, fCModel, not the
        ' production one.
        ModelResult = ReadFromBinaryFile(fCModel)
        Dim username As String = ModelResult.binarySecurityToken
        Dim secret As String = ModelResult.secret
        Try
            Dim httpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
            httpWebRequest.Method = "POST"
            httpWebRequest.Accept = "application/json"
            httpWebRequest.Headers("Accept-Language") = vAcceptJLanguage.ToString

            httpWebRequest.Headers("Accept-Version") = "V2"
            httpWebRequest.Headers.Add("Authorization", GetBasicAuthHeader(username, secret))
            httpWebRequest.ContentType = "application/json"
            Using streamWriter As New StreamWriter(httpWebRequest.GetRequestStream())
                streamWriter.Write(data)
            End Using
            Try
                Using resp As HttpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
                    If resp.StatusCode = HttpStatusCode.OK Or resp.StatusCode = HttpStatusCode.Accepted Then
                        Using sr As New StreamReader(resp.GetResponseStream())
                            Dim json As String = sr.ReadToEnd()
                            Return JsonConvert.DeserializeObject(Of ReportingResultsModel)(json)
                        End Using
                    Else
                        ' On this path the error goes into the nested validationResults, not the
                        ' top-level status used by the reporting and clearance calls.
                        _ReportingResultsModel.validationResults.status = "400"
                    End If
                End Using
            Catch ex As WebException
                Using errorResponse As WebResponse = ex.Response
                    Dim response As HttpWebResponse = CType(errorResponse, HttpWebResponse)
                    If response Is Nothing Then
                        ' A fresh validationResultsModel is assigned before its status is written,
                        ' and the exception message is appended after "400".
                        _ReportingResultsModel.validationResults = New validationResultsModel()
                        _ReportingResultsModel.validationResults.status = "400" & ex.Message
                        Return _ReportingResultsModel
                    End If
                    Using errorStream As Stream = errorResponse.GetResponseStream()
                        Using reader = New StreamReader(errorStream)
                            Dim json As String = reader.ReadToEnd()
                            Return JsonConvert.DeserializeObject(Of ReportingResultsModel)(json)
                        End Using
                    End Using
                End Using
            End Try
        Catch ex As WebException
            ' Same nested shape as the error path above, so callers of this method read failures
            ' from validationResults.status.
            _ReportingResultsModel.validationResults = New validationResultsModel()
            _ReportingResultsModel.validationResults.status = "400" & ex.Message
        End Try
        Return _ReportingResultsModel
    End Function

    ' ------------------------------------------------------------
    ' -- Get ComplianceCSDID 
    ' -- The onBoarding API 
    ' ------------------------------------------------------------
    Public Function ConnectZatcaApiGetCSID4Complaint(csr As String, ByRef username As String, ByRef secret As String, modelpath As String, Certpath As String) As ComplianceModelResult
        ' Posts a certificate signing request, stores the returned credentials and certificate at
        ' the given paths, and returns the parsed reply; errors are reported through
        ' dispositionMessage.
        Dim _ResultObj As New ComplianceModelResult

        Dim url As String = MainURL & "/compliance"
        Try
            'Write csr exported from open ssl to another file encoding base64and append it to json object with key csr
            'Csr is text file has the content of csr generated from openssl libarary - output (content) of the csr.txt file
            'Convert the csr content into a base64 string
            Dim csrBytes As Byte() = Encoding.UTF8.GetBytes(csr)
            ' The CSR text is UTF-8 encoded and then Base64 encoded; for example, an input of
            ' "abc" becomes "YWJj".
            Dim csrString As String = Convert.ToBase64String(csrBytes)

            Dim _CSRRequest As New CSRRequest()
            _CSRRequest.csr = csrString
            'convert the JSON object containing the csr to string to be send
            csr = JsonConvert.SerializeObject(_CSRRequest)

            Try
                Dim httpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
                httpWebRequest.Method = "POST"
                httpWebRequest.Accept = "application/json"
                ' The secret argument travels as the OTP header, and no Authorization header is
                ' sent on this call.
                httpWebRequest.Headers("OTP") = secret
                httpWebRequest.Headers("Accept-Version") = "V2"

                httpWebRequest.ContentType = "application/json"
                Dim resp As HttpWebResponse

                'Send the POST request
                Using streamWriter As New StreamWriter(httpWebRequest.GetRequestStream())
                    streamWriter.Write(csr)
                End Using

                'Get the response
                resp = CType(httpWebRequest.GetResponse(), HttpWebResponse)

                Using sr As New StreamReader(resp.GetResponseStream())
                    Dim json As String = sr.ReadToEnd()
                    _ResultObj = JsonConvert.DeserializeObject(Of ComplianceModelResult)(json)
                    'New function to store the model in Bin file - ComplianceCSIDModel.BIn
                    WriteToBinaryFile(modelpath, _ResultObj, False)

                    'New function to Save the Certificate in File - CertSDK.cer
                    SaveCetificateASCer(Certpath, _ResultObj)


                    ' Both files are written before returning, so if either write throws, the
                    ' inner Catch replaces dispositionMessage on the already parsed model with the
                    ' exception text and returns that model.
                    Return _ResultObj
                End Using
            Catch ex As Exception
                _ResultObj.dispositionMessage = "The following Exception was raised : " & ex.Message
            End Try
            ' Reached after the inner Catch has recorded an exception message.
            Return _ResultObj
        Catch ex As Exception

        End Try
        ' Reached only if encoding or serializing the request throws, because the outer Catch is
        ' empty; the result is then an empty model.
        Return _ResultObj
    End Function

    ' ------------------------------------------------------------
    ' -- Get Production CSDID 
    ' -- The onBoarding API 
    ' ------------------------------------------------------------
    Public Function Getproductioncsids(userName As String, pass As String, data As String) As ComplianceModelResult
        ' Issues production credentials using Basic auth built from the caller's user name and
        ' password, and posts the caller's JSON body unchanged.
        Dim _ComplianceModelResult As New ComplianceModelResult
        Dim url As String = MainURL + "/production/csids"
        Try

            'basic auth
            Dim httpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
            httpWebRequest.Method = "POST"
            httpWebRequest.Accept = "application/json"
            httpWebRequest.Headers("Accept-Version") = "V2"

            httpWebRequest.Headers("Authorization") = GetBasicAuthHeader(userName, pass)
            httpWebRequest.ContentType = "application/json"

            'Send the POST request
            Using streamWriter As New StreamWriter(httpWebRequest.GetRequestStream())
                streamWriter.Write(data)
            End Using

            Try
                'Get the response
                Using resp As HttpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
                    ' Only 200 counts as success here, unlike the invoice calls, which also accept
                    ' 202.
                    If resp.StatusCode = HttpStatusCode.OK Then
                        Using sr As New StreamReader(resp.GetResponseStream())
                            Dim json As String = sr.ReadToEnd()
                            Return JsonConvert.DeserializeObject(Of ComplianceModelResult)(json)
                        End Using
                    Else
                        ' ComplianceModelResult has no status field in use here, so error text
                        ' goes into dispositionMessage instead.
                        _ComplianceModelResult.dispositionMessage = "400"

                    End If
                End Using
            Catch ex As WebException
                Using errorResponse As WebResponse = ex.Response
                    Dim response As HttpWebResponse = CType(errorResponse, HttpWebResponse)
                    If response Is Nothing Then
                        _ComplianceModelResult.dispositionMessage = "400" & ex.Message
                        Return _ComplianceModelResult
                    End If
                    Using errorStream As Stream = errorResponse.GetResponseStream()
                        Using reader = New StreamReader(errorStream)
                            Dim json As String = reader.ReadToEnd()
                            ' The server's error JSON is parsed into the same result type, so
                            ' validation details reach the caller in the success shape.
                            Return JsonConvert.DeserializeObject(Of ComplianceModelResult)(json)
                        End Using
                    End Using
                End Using
            End Try

        Catch ex As Exception
            ' This Catch takes any exception type, including failures while building or sending
            ' the request, and records its message.
            _ComplianceModelResult.dispositionMessage = "The following Exception was raised : " & ex.Message
        End Try
        Return _ComplianceModelResult

    End Function

    ' ------------------------------------------------------------
    ' -- Get Re-Production CSDID 
    ' -- Creating A Renewal CSID
    ' ------------------------------------------------------------
    Public Function GetReNewProductioncsids(ByVal vAcceptJLanguage As AcceptJLanguage, userName As String, pass As String, data As String, OTP As String) As ComplianceModelResult
        Dim _ComplianceModelResult As New ComplianceModelResult
        Dim url As String = MainURL + "/production/csids"
        Try
            Dim ModelResult As New ComplianceModelResult
            ModelResult = ReadFromBinaryFile(fPModel)
            Dim httpWebRequest As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
            ' Renewal sends PATCH to the same path that Getproductioncsids posts to, so the method
            ' alone decides between issuing and renewing.
            httpWebRequest.Method = "PATCH"
            httpWebRequest.Accept = "application/json"


            httpWebRequest.Headers("Accept-Language") = vAcceptJLanguage.ToString
            ' Renewal takes the one-time password header besides Basic auth with the production
            ' credentials that the caller passes.
            httpWebRequest.Headers("OTP") = OTP
            httpWebRequest.Headers("Accept-Version") = "V2"
            httpWebRequest.Headers("Authorization") = GetBasicAuthHeader(userName, pass)

            httpWebRequest.ContentType = "application/json"

            'Send the PATCH request
            Using streamWriter As New StreamWriter(httpWebRequest.GetRequestStream())
                streamWriter.Write(data)
            End Using

            Try
                'Get the response
                Using resp As HttpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
                    If resp.StatusCode = HttpStatusCode.OK Then
                        Using sr As New StreamReader(resp.GetResponseStream())
                            Dim json As String = sr.ReadToEnd()
                            Return JsonConvert.DeserializeObject(Of ComplianceModelResult)(json)
                        End Using
                    Else
                        _ComplianceModelResult.dispositionMessage = "400"

                    End If
                End Using
            Catch ex As WebException
                Using errorResponse As WebResponse = ex.Response
                    Dim response As HttpWebResponse = CType(errorResponse, HttpWebResponse)
                    Console.WriteLine("HTTP response: {0}", response.StatusCode)
                    Using errorStream As Stream = errorResponse.GetResponseStream()
                        Using reader = New StreamReader(errorStream)
                            Dim json As String = reader.ReadToEnd()
                            ' The error body is parsed into ComplianceModelResult, the same way a
                            ' success reply is.
                            Return JsonConvert.DeserializeObject(Of ComplianceModelResult)(json)
                        End Using
                    End Using
                End Using
            End Try

        Catch ex As Exception
            ' Any exception, including one raised while reading fPModel or opening the request,
            ' ends up as text in dispositionMessage.
            _ComplianceModelResult.dispositionMessage = "The following Exception was raised : " & ex.Message
        End Try
        Return _ComplianceModelResult

    End Function

    ''' <summary>
    ''' Despite the name, this opens a text file and reads four lines, each passed through Decrypt
    ''' in a fixed order: token, disposition message, request ID, secret. Whatever writes the file
    ''' has to use the same line order. Because the function is Shared, it works without an
    ''' instance.
    ''' </summary>
    Public Shared Function ReadFromBinaryFile(filePath As String) As ComplianceModelResult
        Dim _ComplianceModelResult As New ComplianceModelResult
        Dim reader As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(filePath)

        _ComplianceModelResult.binarySecurityToken = Decrypt(reader.ReadLine())
        _ComplianceModelResult.dispositionMessage = Decrypt(reader.ReadLine())
        _ComplianceModelResult.requestID = Decrypt(reader.ReadLine())
        _ComplianceModelResult.secret = Decrypt(reader.ReadLine())
        reader.Close()
        Return _ComplianceModelResult
    End Function

    ''' <summary>
    ''' Builds the standard Basic scheme value. For example, "ab" and "cd" join to "ab:cd", which
    ''' Base64 encodes to "YWI6Y2Q=", giving "Basic YWI6Y2Q=".
    ''' </summary>
    Private Shared Function GetBasicAuthHeader(userId As String, password As String) As String
        Dim encoded As String
        Dim credentials As String = userId + ":" + password
        Dim toEncodeAsBytes() As Byte
        ' ASCII encoding turns any non-ASCII character into "?", and a colon inside userId would
        ' move the point where the server splits user from password.
        toEncodeAsBytes = System.Text.Encoding.ASCII.GetBytes(credentials)

        encoded = Convert.ToBase64String(toEncodeAsBytes)
        Return "Basic " & encoded
    End Function

End Class
