Imports System.IO
Imports Org.BouncyCastle.Asn1
Imports Org.BouncyCastle.Asn1.Pkcs
Imports Org.BouncyCastle.OpenSsl
Imports Org.BouncyCastle.Pkcs
Imports SDKNETFrameWorkLib

''' <summary>
''' Exposes the class to COM under the three GUIDs below. Most public members are thin wrappers:
''' they forward to f-prefixed functions and read or write shared variables such as PrivateKey,
''' vCert, the certificate file paths, PlatformType and MainURL, so the setters here decide what
''' those calls later see.
''' </summary>
<ComClass(ComClassBILL.ClassId, ComClassBILL.InterfaceId, ComClassBILL.EventsId)>
Public Class ComClassBILL

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "5676ad52-ed8c-4ddc-8ab3-9678484d8520"
    Public Const InterfaceId As String = "92388174-62bf-4066-b154-44736ee4ab40"
    Public Const EventsId As String = "b5e67e24-e2f1-4e90-8ca9-9dfa58c6a3a1"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        ' Columns are added only while tblXML has none, so a second instance that finds the table
        ' already shaped does not try to add the same column names again, which DataTable refuses
        ' with an exception.
        MyBase.New()
        If Not tblXML.Columns.Count > 0 Then
            ' These seven string columns become the queue rows that GetTblXmlSending hands to COM
            ' callers. The Recordset fields take the same names, in the same order.
            tblXML.Columns.Add("vClearanceStatus", GetType(String))
            tblXML.Columns.Add("vSubmissionStatus", GetType(String))
            tblXML.Columns.Add("vErrorSending", GetType(String))
            tblXML.Columns.Add("path", GetType(String))
            tblXML.Columns.Add("status", GetType(String))
            tblXML.Columns.Add("InvoiceNo", GetType(String))
            tblXML.Columns.Add("xmlSign", GetType(String))

        End If
    End Sub

#Region ":: Privat Key   SET"
    ''' <summary>
    ''' Stores the key text as given, with no parsing. The getter returns whatever was last
    ''' assigned.
    ''' </summary>
    Property SetprivateKey() As String
        Get
            SetprivateKey = PrivateKey
        End Get
        Set(ByVal Value As String)
            PrivateKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes the password to fLoadCertKey and returns its string result unchanged.
    ''' </summary>
    Function LoadCertKey(ByVal Password As String) As String
        LoadCertKey = fLoadCertKey(Password)
    End Function
#End Region

#Region ":: XMLnodeSTR    SET"
    Property SetXmlNode() As String
        Get
            SetXmlNode = itemNodeSTR
        End Get
        Set(ByVal Value As String)
            itemNodeSTR = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Each set builds a fresh XmlDocument and parses the string through InnerXml, so malformed XML
    ''' throws XmlException. The getter serializes the current document back with OuterXml.
    ''' </summary>
    Property SetInvoiceXML() As String
        Get
            SetInvoiceXML = InvoiceXML.OuterXml
        End Get
        Set(ByVal Value As String)
            InvoiceXML = New Xml.XmlDocument()
            InvoiceXML.InnerXml = Value
        End Set
    End Property

#Region ":: Cert   SET"
    Property SetCert() As String
        Get
            ' Encoding.Default is the system ANSI code page on .NET Framework. Text survives the
            ' round trip to vCert and back only if its characters exist in that code page.
            SetCert = System.Text.Encoding.Default.GetString(vCert)
        End Get
        Set(ByVal Value As String)
            vCert = System.Text.Encoding.Default.GetBytes(Value)
        End Set
    End Property


#End Region

#Region ":: SigningTime   SET"
    ''' <summary>
    ''' The signing time is kept as a plain string and is never validated here.
    ''' </summary>
    Property SetSigningTime() As String
        Get
            SetSigningTime = SigningTime
        End Get
        Set(ByVal Value As String)
            SigningTime = Value
        End Set
    End Property
#End Region

#Region ":: dbConn   SET"
    ''' <summary>
    ''' Holds the caller's ADODB.Connection object reference. Opening and closing the connection
    ''' stay with the caller.
    ''' </summary>
    Property setDBConn() As ADODB.Connection
        Get
            setDBConn = dbConn
        End Get
        Set(ByVal Value As ADODB.Connection)
            dbConn = Value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' The setter needs the VAT number as the property index and derives seven file paths from it.
    ''' For example, value "D:\certs\" with index "300000000000003" gives fPrivateKey
    ''' "D:\certs\ZATCA\300000000000003\PrivateKey.pem". The getter ignores the index and returns
    ''' only the folder.
    ''' </summary>
    Property setCertFolderPathe(vVATNo As String) As String
        Get
            setCertFolderPathe = CertFolderPath
        End Get
        Set(value As String)
            Dim vPath As String
            ' TrimEnd removes every trailing backslash, so "D:\certs\\" and "D:\certs" both yield
            ' "D:\certs" and the joined paths never contain a doubled separator.
            vPath = value.TrimEnd("\")
            fPrivateKey = vPath & "\ZATCA\" & vVATNo & "\PrivateKey.pem"
            fPublicKey = vPath & "\ZATCA\" & vVATNo & "\PublicKey.pem"
            ftaxpayer = vPath & "\ZATCA\" & vVATNo & "\taxpayer.csr"
            fCCert = vPath & "\ZATCA\" & vVATNo & "\CCert.pem"
            fCModel = vPath & "\ZATCA\" & vVATNo & "\Ccsid.bin"
            fPCert = vPath & "\ZATCA\" & vVATNo & "\PCert.pem"
            fPModel = vPath & "\ZATCA\" & vVATNo & "\Pcsid.bin"
            CertFolderPath = vPath
            ' This must run after the paths above are assigned, because SetPlatformType reads the
            ' CSR file at ftaxpayer to choose PlatformType and MainURL.
            Call SetPlatformType()
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the same path as fPModel from CertFolderPath, so setCertFolderPathe must have run
    ''' first. Returns the secret field of the ComplianceModelResult read from Pcsid.bin.
    ''' </summary>
    Function GetSecret_PCSID(vVATNo As String) As String
        Dim Path As String
        Dim vResult As New ComplianceModelResult
        Path = CertFolderPath & "\ZATCA\" & vVATNo & "\Pcsid.bin"

        vResult = ZATCASDK.ReadFromBinaryFile(Path)
        GetSecret_PCSID = vResult.secret
    End Function

    ''' <summary>
    ''' The two arguments are joined with no separator, so vCertFolderPath must end with a backslash
    ''' or vPModel must start with one.
    ''' </summary>
    Function GetSecret_PCSID(vCertFolderPath As String, vPModel As String) As String
        Dim Path As String
        Dim vResult As New ComplianceModelResult
        Path = vCertFolderPath & vPModel

        vResult = ZATCASDK.ReadFromBinaryFile(Path)
        GetSecret_PCSID = vResult.secret
    End Function

    ''' <summary>
    ''' Sets the platform directly instead of reading it from the CSR. Uses the same three suffix
    ''' mappings as SetPlatformType; an enum value outside those three leaves MainURL as it was.
    ''' </summary>
    Sub setPlatformType2(vPlatformType As cPlatformType)
        PlatformType = vPlatformType

        Select Case PlatformType
            Case cPlatformType.Core
                MainURL = My.Settings.GatewayURL & "/core"
            Case cPlatformType.dev
                MainURL = My.Settings.GatewayURL & "/simulation"
            Case cPlatformType.Test
                MainURL = My.Settings.GatewayURL & "/developer-portal"
        End Select


    End Sub

#Region ":: Add QR to XML   Get"
    Function AddQR2XML(ByVal pathXML As String) As String
        AddQR2XML = fAddQR2XML(pathXML)
    End Function
#End Region

#Region ":: Generate Certificate Hash   Get"
    Function GenCertHash() As String
        GenCertHash = fGenCertHash()
    End Function
#End Region

    Function GetinvXML() As String
        GetinvXML = SignedPropertiesOutput()
    End Function

#Region ":: SignDocument ( XMLPath , certificate , privateKey ) Get"
    ''' <summary>
    ''' The function has no As clause, so it returns Object holding whatever fSignDocument produced.
    ''' </summary>
    Function SignDocument(ByVal xmlPath As String, ByVal CertSign As String, ByVal PrivateKey As String)
        SignDocument = fSignDocument(xmlPath, CertSign, PrivateKey)
    End Function
#End Region

#Region ":: GetInvoiceModel ( path | XmlDoc | StringDoc )  Get"
    Function GetInvoiceModel(ByVal path As String) As InvoiceModel
        GetInvoiceModel = fGetInvoiceModel(path)
    End Function
    Function GetInvoiceModel(ByVal Doc As Xml.XmlDocument) As InvoiceModel
        GetInvoiceModel = fGetInvoiceModel(Doc)
    End Function
    Function GetInvoiceModel(ByVal DocStr As String, ByVal isCompress As Boolean) As InvoiceModel
        GetInvoiceModel = fGetInvoiceModel(DocStr, isCompress)
    End Function
#End Region

    Function CreateXMLInv(ByVal vInv As clsInvoice) As String
        CreateXMLInv = fCreateXMLInv(vInv)

    End Function

    ''' <summary>
    ''' Unlike the one-argument overload, this one converts the result of fCreateXMLInv to a string
    ''' with ToString.
    ''' </summary>
    Function CreateXMLInv(ByVal vInv As clsInvoice, ByVal DocSignPath As String) As String
        CreateXMLInv = fCreateXMLInv(vInv, DocSignPath).ToString()

    End Function

#Region ":: Generate Signed XML   Get"
    ''' <summary>
    ''' it will create signed XML and generate (blue | Green) QR base on the type of invoice
    ''' once GreenQR is created the XML will save on the list to sending it latter.
    ''' </summary>
    ''' <param name="vInv">Invocice Model class</param>
    ''' <param name="CerPass">secrete file path and name</param>
    ''' <param name="DocSingedName">signed file path and name</param>
    ''' <param name="forCompliance">
    ''' if you want to generate signed file without any other operation add true to this parameters 
    ''' </param>
    ''' <returns>
    '''        [InvoiceModel] where 
    '''        invoce is signes invoce (String)
    '''        invoiceHash is hash of the invoice (String) 
    '''        uuid is uuid (String) 
    ''' </returns>
    Function GenerateSignedXML(ByVal vInv As clsInvoice, ByVal CerPass As String, ByVal DocSingedName As String, Optional ByVal forCompliance As Boolean = False) As InvoiceModel

        Dim invoiceModel As New InvoiceModel
        Dim certPath As String
        ' Compliance signing uses the CCert.pem path; every other call uses PCert.pem. Both paths
        ' come from setCertFolderPathe.
        If forCompliance Then certPath = fCCert Else certPath = fPCert

        invoiceModel = fGenerateSignedXML(vInv, DocSingedName, certPath)

        ' A signed invoice joins the sending queue only when the invoice text is non-empty,
        ' forCompliance is False, AutoXMLSending is on, and the type code name starts with "01".
        ' So "0100000" is queued and "0200000" is not. And (not AndAlso) evaluates every operand.
        If Not invoiceModel.invoice = "" And Not forCompliance And vAutoXMLSending And Left(vInv.InvoiceTypeCodeName, 2) = "01" Then
            Dim vFname As String
            vFname = System.IO.Path.GetFileName(DocSingedName)

            ' Splits the signed path into file name and directory. For "C:\out\INV1.xml" the queue
            ' gets "INV1.xml;" and "C:\out\".
            addXmlforSend(vInv.No, vFname & ";", DocSingedName.Replace(vFname, ""))

        End If

        Return invoiceModel
    End Function
    ''' <summary>
    ''' vCSR is assigned before the modal frmCer opens, and ShowDialog blocks until the form closes.
    ''' </summary>
    Function GenCSR(ByVal cCSR As clsCSR) As String
        vCSR = cCSR
        Dim frm As New frmCer
        frm.ShowDialog()

    End Function
#End Region

    ''' <summary>
    ''' Loads the file through a late-bound MSXML2.DOMDocument and then releases the object. Nothing
    ''' is returned to the caller.
    ''' </summary>
    Sub DisplatXML(ByVal fPath As String)
        Dim doc As Object
        doc = CreateObject("MSXML2.DOMDocument")
        doc.load(fPath)
        doc.async = True
        doc = Nothing
    End Sub

#Region ":: IssuSerial   GET"
    ''' <summary>
    ''' Reads the binary-serialized object from a fixed file path and shows a message box once
    ''' deserialization finishes.
    ''' </summary>
    Sub genCSR2()
        Dim credentials As Object
        Using stream As System.IO.Stream = System.IO.File.Open("c:\pp\wd\TestZatca.dat", IO.FileMode.Open)
            Dim bformatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' The file holds a ComplianceModelResult, the one serializable class here; no other type is made from it.
            bformatter.Binder = New ComplianceModelResultBinder()

            ' The formatter asks the Binder for every type named in the stream before creating it.
            ' Any type the binder rejects ends deserialization with an exception.
            credentials = bformatter.Deserialize(stream)
        End Using

        MsgBox("using class DONE.")

    End Sub

    Private Class ComplianceModelResultBinder
        Inherits Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' assemblyName is ignored. Only the full type name of ComplianceModelResult is
            ' accepted; any other name throws SerializationException.
            If typeName <> GetType(ComplianceModelResult).FullName Then Throw New Runtime.Serialization.SerializationException("A " & typeName & " is not read from this file.")
            Return GetType(ComplianceModelResult)
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Decodes the Base64 text and overwrites the file at path. Invalid Base64 or a write failure
    ''' is swallowed, so the caller gets no error and the file is left unwritten.
    ''' </summary>
    Shared Sub SaveInvoice(Inv As String, path As String)
        Try
            Dim bytes As Byte() = Convert.FromBase64String(Inv)
            System.IO.File.WriteAllBytes(path, bytes)
        Catch ex As Exception

        End Try
    End Sub

#Region ":: SendInv   Get"

    Function SendInv(ByVal PathXmlInv As String, ByVal vLanguage As String) As ReportingResultsModel
        Dim instance As New ZATCASDK
        Dim model As New InvoiceModel
        ' When sdkPass (set through setScert) differs from sdkScert, a message box is shown and
        ' the function exits, returning Nothing.
        If sdkPass <> sdkScert Then
            MsgBox("للأسف رخصتك تمتلك أكثر من جهاز", 9)
            Exit Function
        End If
        Dim vLang As AcceptJLanguage
        ' The language check ignores case, so "AR" and "ar" both select Arabic. Any other value,
        ' including an empty string, selects English.
        If LCase(vLanguage) = "ar" Then
            vLang = AcceptJLanguage.Arabic
        Else
            vLang = AcceptJLanguage.English
        End If

        Dim request As New InvoiceModelRq

        ' Only invoice, invoiceHash and uuid from the parsed model go into the JSON request.
        ' subType and invoiceType are kept for branching and for the result.
        model = fGetInvoiceModel(PathXmlInv)

        request.invoice = model.invoice
        request.invoiceHash = model.invoiceHash
        request.uuid = model.uuid
        Dim jsonInput As String = Newtonsoft.Json.JsonConvert.SerializeObject(request)
        Dim rr As ReportingResultsModel


        ' For subType "Simple", the clearance call comes first. A CLEARED answer writes the
        ' cleared invoice back over the source file. If the status is ACCEPTED instead, a
        ' reporting call follows. Any other answer is returned as is.
        If model.subType = "Simple" Then
            rr = instance.CallClearnaceInvoices(Clearance_Status.Disabled, vLang, jsonInput)

            If UCase(rr.clearanceStatus) = "CLEARED" Then
                SaveInvoice(rr.clearedInvoice, PathXmlInv)
                ' The sign time is read from the cleared invoice text that was just saved, so it
                ' matches the returned document.
                rr.SignTime = GetSignTime(rr.clearedInvoice)
            ElseIf rr.status = "ACCEPTED" Then
                ' rr is replaced by the reporting result. The warning below is added to that new
                ' result, and its status is then forced to ACCEPTED whatever the reporting call
                ' returned.
                rr = instance.CallReportingInvoices(Clearance_Status.Disabled, vLang, jsonInput)

                Dim warning As New WarningModel

                warning.code = "ACCEPTED"
                warning.message = "Warning: في حال كان النوع بسيط لا يجب أن يتم رفعها خلال 24 ساعة، ولابد من تغيير النوع، بتجاوز 24 ساعة تصبح ضريبية، ليتم رفعها من خلال يوم رفع فواتير والقيود المدينة والدائنة بحد أقصى 5000 فاتوره، و لا يمكن تصحيح الفواتير الضريبية التي تم رفعها لزاتكا بعد الآن"
                rr.validationResults.WarningMessages.Add(warning)
                rr.status = "ACCEPTED"

            End If
        Else
            ' Every subType other than "Simple" goes straight to reporting, with
            ' Clearance_Status.Enabled.
            rr = instance.CallReportingInvoices(Clearance_Status.Enabled, vLang, jsonInput)

            If UCase(rr.clearanceStatus) = "REPORTED" Then
                ' SignTime is the local clock with no zone suffix, and T is copied literally. For
                ' example, 14:05 gives a time part of "T14:05:00".
                rr.SignTime = Format(Now(), "yyyy-MM-ddTHH:mm:ss")
            End If
        End If

        ' Both paths stamp the original subtype and type from the file onto the result the caller
        ' receives.
        rr.subType = model.subType
        rr.invoiceType = model.invoiceType

        Return rr
    End Function

#End Region

    ''' <summary>
    ''' flag selects Pcsid.bin (True) or Ccsid.bin (False) to read. The request is then sent to
    ''' reporting with Clearance_Status.Disabled, and its error messages are returned through
    ''' dbResult.
    ''' </summary>
    Function Reporting(ByVal dataObj As InvoiceModel, ByVal flag As Boolean, ByVal PathSigned As String, ByRef dbResult As dbResultsCollection, ByRef compXML As String) As Boolean
        Dim result As Object
        Dim compRslt As New ComplianceModelResult
        Dim instance As New ZATCASDK

        If flag Then
            compRslt = ZATCASDK.ReadFromBinaryFile(fPModel)
        Else
            compRslt = ZATCASDK.ReadFromBinaryFile(fCModel)
        End If

        dbResult = New dbResultsCollection
        Dim request As New InvoiceModelRq
        request.invoice = dataObj.invoice
        request.invoiceHash = dataObj.invoiceHash
        request.uuid = dataObj.uuid
        ' result is declared as Object, so the member accesses below are resolved late at run
        ' time.
        result = instance.CallReportingInvoices(Clearance_Status.Disabled, AcceptJLanguage.English, Newtonsoft.Json.JsonConvert.SerializeObject(request))

        ' Each error message becomes one dbResults row: message to Erorrs, category to InvDate,
        ' code to InvoiceNo, status to InvState, type to InvType, and the overall validation
        ' status to Warning. With no errors, dbResult is returned as a new, empty collection.
        If result.validationResults.errorMessages.Count > 0 Then
            For i = 0 To result.validationResults.errorMessages.Count - 1
                Dim dbResults As New dbResults
                dbResults.Erorrs = result.validationResults.errorMessages(i).message
                dbResults.InvDate = result.validationResults.errorMessages(i).category
                dbResults.InvoiceNo = result.validationResults.errorMessages(i).code
                dbResults.InvState = result.validationResults.errorMessages(i).status
                dbResults.InvType = result.validationResults.errorMessages(i).type
                dbResults.Warning = result.validationResults.status
                dbResult.Add(dbResults)

            Next
        End If

        ' Returns True whenever the call completes without an exception, whether or not errors
        ' were reported.
        Reporting = True
    End Function

    ''' <summary>
    ''' Uses Json.NET's default settings with no custom converters.
    ''' </summary>
    Function SerializeObject(ByVal dataObj As Object) As String
        SerializeObject = Newtonsoft.Json.JsonConvert.SerializeObject(dataObj)

    End Function
    ''' <summary>
    ''' value is passed ByRef because a parse failure clears the caller's string. In that case the
    ''' result is a fresh model with status REJECTED. A JSON literal null deserializes to Nothing
    ''' instead.
    ''' </summary>
    Function DeserializeValidationResultsModel(ByRef value As String) As validationResultsModel

        Dim rst As New validationResultsModel
        Try
            rst = Newtonsoft.Json.JsonConvert.DeserializeObject(Of validationResultsModel)(value)

        Catch ex As Exception
            value = ""
            rst.status = "REJECTED"
        End Try
        Return rst
    End Function


    ''' <summary>
    ''' Always reads Ccsid.bin, whatever flag is set to. It then sends the same three-field request
    ''' to the compliance endpoint and maps errors exactly as Reporting does.
    ''' </summary>
    Function CallComplianceInvoices(ByVal dataObj As InvoiceModel, ByVal flag As Boolean, ByVal PathSigned As String, ByRef dbResult As dbResultsCollection, ByRef compXML As String) As Boolean
        Dim result As Object
        Dim compRslt As New ComplianceModelResult
        Dim instance As New ZATCASDK

        compRslt = ZATCASDK.ReadFromBinaryFile(fCModel)
        Dim request As New InvoiceModelRq

        request.invoice = dataObj.invoice
        request.invoiceHash = dataObj.invoiceHash
        request.uuid = dataObj.uuid

        Dim jsonInput As String = Newtonsoft.Json.JsonConvert.SerializeObject(request)
        dbResult = New dbResultsCollection
        result = instance.CallComplianceInvoices(AcceptJLanguage.English, jsonInput)

        If result.validationResults.errorMessages.Count > 0 Then
            For i = 0 To result.validationResults.errorMessages.Count - 1
                Dim dbResults As New dbResults
                dbResults.Erorrs = result.validationResults.errorMessages(i).message
                dbResults.InvDate = result.validationResults.errorMessages(i).category
                dbResults.InvoiceNo = result.validationResults.errorMessages(i).code
                dbResults.InvState = result.validationResults.errorMessages(i).status
                dbResults.InvType = result.validationResults.errorMessages(i).type
                dbResults.Warning = result.validationResults.status
                dbResult.Add(dbResults)
            Next
        End If

        CallComplianceInvoices = True
    End Function

    ''' <summary>
    ''' Returns, as Object, whatever TransformXML produces for the given XML string.
    ''' </summary>
    Function GetHashInvoice(xml As String)
        Dim signingLogic As New SDKNETFrameWorkLib.BLL.EInvoiceSigningLogic()
        Return signingLogic.TransformXML(xml)
    End Function

    Function DecodeBase64c(ByVal v As String) As String
        Return DecodeBase64(v)
    End Function
    Function EncodeBase64c(ByVal v As String) As String
        Return EncodeBase64(v)
    End Function

    ''' <summary>
    ''' Reads the CSR saved as taxpayer.csr and finds the attribute holding OID
    ''' 1.2.840.113549.1.9.14, the PKCS#9 extension request. Inside it, the value under
    ''' OID_Req_Title decides the platform. Only IOException is caught, so a missing file leaves
    ''' PlatformType unchanged, while a malformed CSR throws out to the caller.
    ''' </summary>
    Sub SetPlatformType()

        Try
            Dim tr As TextReader = New StreamReader(ftaxpayer)
            Dim pr As New PemReader(tr)
            Dim key As Object = pr.ReadObject()
            ' DirectCast throws InvalidCastException when the first PEM object is not a
            ' certification request, for example a key.
            Dim csr As Pkcs10CertificationRequest = DirectCast(key, Pkcs10CertificationRequest)

            ' First throws InvalidOperationException when no attribute sequence carries the
            ' extension-request OID.
            Dim seq As DerSequence = csr.GetCertificationRequestInfo().Attributes.OfType(Of DerSequence)().First(Function(o) o.OfType(Of DerObjectIdentifier)().Any(Function(oo) oo.Id = "1.2.840.113549.1.9.14"))
            Dim [set] As DerSet = seq.OfType(Of DerSet)().First()
            Dim titleSeq As DerOctetString = GetAsn1ObjectRecursive(Of DerOctetString)([set].OfType(Of DerSequence)().First(), OID_Req_Title)
            Dim title = Asn1Object.FromByteArray(titleSeq.GetOctets())
            ' For BouncyCastle string types, ToString gives the string content itself, which is
            ' compared against the three template names below.
            Dim titleStr As String = title.ToString()

            ' A title matching none of the three cases leaves both PlatformType and MainURL at
            ' their previous values.
            Select Case titleStr
                Case "ZATCA-Code-Signing"
                    PlatformType = cPlatformType.Core
                    MainURL = My.Settings.GatewayURL & "/core"
                Case "TSTZATCA-Code-Signing"
                    PlatformType = cPlatformType.dev
                    MainURL = My.Settings.GatewayURL & "/simulation"
                Case "PREZATCA-Code-Signing"
                    PlatformType = cPlatformType.Test
                    MainURL = My.Settings.GatewayURL & "/developer-portal"
            End Select

            tr.Close()
        Catch ex As IOException
        End Try
    End Sub

    Public Function ValidateEInvoice(ByVal PathXmlInv As String, ByVal Pih As String) As SDKNETFrameWorkLib.GeneralLogic.Result
        Dim certificateBase64 As String
        Dim validator As New SDKNETFrameWorkLib.BLL.EInvoiceValidator
        Dim password As String
        ' The certificate is built from CCert.pem after Decrypt and TextToByteArray, together with
        ' the password variable.
        Dim certificate = New System.Security.Cryptography.X509Certificates.X509Certificate2(TextToByteArray(Decrypt(System.IO.File.ReadAllText(fCCert))), password)
        Dim PrivatKey As String
        PrivatKey = System.IO.File.ReadAllText(fPrivateKey)
        ' RawData is the DER encoding, so the validator receives the certificate as Base64 DER
        ' along with the file path and Pih.
        certificateBase64 = Convert.ToBase64String(certificate.RawData)
        ValidateEInvoice = validator.ValidateEInvoice(PathXmlInv, certificateBase64, Pih)
    End Function

    ''' <summary>
    ''' Checks run only when the trimmed tax ID is non-blank; a buyer without a tax ID gets an empty
    ''' message list. Every failing check adds its own message, so one buyer can collect several.
    ''' </summary>
    Function ValidateCustomer(ByVal vBuyer As clsBuyer) As msgErrCustomer
        Dim msg As New msgErrCustomer
        With vBuyer
            If Trim(.IDTax) <> "" Then
                ' The first/last-digit and length checks use the untrimmed value.
                ' "300000000000003" passes both, "31233" fails only the length check, and a
                ' leading space fails the digit check.
                If Left(.IDTax, 1) <> "3" Or Right(.IDTax, 1) <> "3" Then msg.AddItem("رقم الضريبة غير صحيح")
                If Len(.IDTax) < 15 Then msg.AddItem("رقم الضريبة أقل من 15 خانة")
                If Trim(.Building) = "" Then msg.AddItem("لم يتم إيضاح اسم الشارع")
                If Trim(.City) = "" Then msg.AddItem("لم يتم إيضاح اسم المدينة")
                If Trim(.Country) = "" Then msg.AddItem("لم يتم إيضاح اسم الدولة")
                If Trim(.Name) = "" Then msg.AddItem("لم يتم إيضاح اسم العميل")
                If Trim(.Neighborhood) = "" Then msg.AddItem("لم يتم إيضاح اسم الحي")
                If Trim(.NO_ID) = "" Then msg.AddItem("لم إيضاح يتم رقمها من الدولة")
                If Trim(.typeID) = "" Then msg.AddItem("لم يتم إيضاح نوع التعريف")
                If Trim(.PlotID) = "" Then msg.AddItem("لم يتم إيضاح رمز رقم المبنى")
                If Trim(.State) = "" Then msg.AddItem("لم إيضاح المحافظة يتم")
                If Trim(.Street) = "" Then msg.AddItem("لم ايضاح اسم الشارع يتم")
                If Trim(.Zip) = "" Then msg.AddItem("لم يتم ايضاح الرمز البريدي")

            End If
        End With
        Return msg
    End Function

    ''' <summary>
    ''' The value is compared with sdkScert in SendInv, so it must match before SendInv will send
    ''' anything.
    ''' </summary>
    Sub setScert(ByVal Pass As String)
        sdkPass = Pass
    End Sub

#Region ":: GetTblXmlSending()"
    ''' <summary>
    ''' Returns a new Recordset holding a copy of the queue as it stands at call time. Rows added to
    ''' tblXML later do not appear in it.
    ''' </summary>
    Function GetTblXmlSending() As ADODB.Recordset
        GetTblXmlSending = ConvertDataTableToRecordset(tblXML)
    End Function

    Private Function ConvertDataTableToRecordset(
    ByVal dt As DataTable) As ADODB.Recordset

        ' ADO's Recordset, made through its ProgId.
        Dim rs As ADODB.Recordset = DirectCast(CreateObject("ADODB.Recordset"), ADODB.Recordset)

        ' Create the ADO Recordset columns from the DataTable columns.
        For Each col As DataColumn In dt.Columns
            ' Every field is appended as adVarChar, whatever the column type. The size comes from
            ' DataColumn.MaxLength, which stays -1 unless a length was set on the column.
            rs.Fields.Append(col.ColumnName, ADODB.DataTypeEnum.adVarChar,
                col.MaxLength, ADODB.FieldAttributeEnum.adFldIsNullable)
        Next
        ' Fields have to be appended before Open. Opening with no source gives an in-memory
        ' Recordset with no connection.
        rs.Open()
        ' Create the ADO Recordset rows from the DataTable rows.
        For Each row As DataRow In dt.Rows
            ' Each DataRow becomes one new record, with its values copied field by field under the
            ' matching column names.
            rs.AddNew()
            For Each col As DataColumn In dt.Columns
                rs.Fields(col.ColumnName).Value = row(col)
            Next
        Next
        Return rs
    End Function
#End Region


    ''' <summary>
    ''' Read by GenerateSignedXML to decide whether a signed "01" invoice is added to the sending
    ''' queue.
    ''' </summary>
    Public Property AutoXMLSending() As Boolean
        Get
            Return vAutoXMLSending
        End Get
        Set(ByVal Value As Boolean)
            vAutoXMLSending = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns fGetOrganizationName's result unchanged.
    ''' </summary>
    Function GetOrganizationName() As String
        GetOrganizationName = fGetOrganizationName()
    End Function

End Class
