Imports System.Text
''' <summary>
''' Module-wide state and helpers that build, sign, inspect, QR-patch and report UBL 2.1 invoice
''' XML, plus CSR parsing and a reversible string encryption used when writing credentials to disk.
''' fLoadCertKey must run before SignedPropertiesOutput, because it fills Cert and CertSign.
''' SignedPropertiesOutput also needs InvoiceXML, itemNodeSTR, SigningTime and PrivateKey set, and
''' it calls fGetDigSign, which refreshes itemNode before that node is hashed again for the
''' reference digest. The fGetInvoiceModel overloads, fAddQR2XML and fFixQR2XML all reach the QR
''' through the third cac:AdditionalDocumentReference, located with GetNsMgr prefixes. addXmlforSend
''' queues a row in tblXML and hands it to SendXML on a new thread, which stores the reporting
''' outcome in tblInvoices through dbConn and in the row's status column.
''' </summary>
Module mdlSDK
    Public vAutoXMLSending As Boolean
    ''' <summary>
    ''' Send queue shared by addXmlforSend and SendXML. It starts with no columns, so InvoiceNo,
    ''' xmlSign, path and status must be added before the first addXmlforSend, or the row indexers
    ''' throw.
    ''' </summary>
    Public tblXML As New DataTable
    ''' <summary>
    ''' Passphrase that Encrypt and Decrypt feed to Rfc2898DeriveBytes. Changing it makes every
    ''' value already written by WriteToBinaryFile or SaveCetificateASCer undecryptable.
    ''' </summary>
    Private key As String = "قلب البيانات الرنجةoندلعypت" & "000000btnprinبلعnperiodوييق"
    Public PrivateKey As String
    ''' <summary>
    ''' Certificate bytes that fLoadCertKey opens with a password, and that fGenCertHash and
    ''' fCertSign hash or encode as raw bytes.
    ''' </summary>
    Public vCert As Byte()
    ''' <summary>
    ''' Base64 of the loaded certificate's DER bytes. fLoadCertKey sets it, and
    ''' SignedPropertiesOutput copies it into the X509Certificate element.
    ''' </summary>
    Private CertSign As String
    Public CertKeyPassword As String
    ''' <summary>
    ''' XML text whose first child node's inner XML fGetDigSign hashes and signs. fGetDigSign also
    ''' stores that node in itemNode, which SignedPropertiesOutput hashes a second time for the
    ''' reference DigestValue.
    ''' </summary>
    Public itemNodeSTR As String
    Private itemNode As Xml.XmlNode
    ''' <summary>
    ''' Document that SignedPropertiesOutput edits in place. Its element names must match the
    ''' unprefixed paths used there, because those paths are evaluated without a namespace manager.
    ''' </summary>
    Public InvoiceXML As Xml.XmlDocument
    Public SigningTime As String
#Region "Variables"
    ''' <summary>
    ''' Set only by fLoadCertKey. SignedPropertiesOutput reads the issuer, serial number and hash
    ''' from it, so calling that method first raises a NullReferenceException.
    ''' </summary>
    Private Cert As Security.Cryptography.X509Certificates.X509Certificate2
    Private xmlPathOK As String
    Private xmlPath As String
    Public InvoiceModel As InvoiceModel
    ''' <summary>
    ''' DecodeCSR assigns properties on this object without creating it, so an instance must be
    ''' assigned before DecodeCSR runs.
    ''' </summary>
    Public vCSR As clsCSR

    ''' <summary>
    ''' Used by SendXML on its worker thread, so it must be open before addXmlforSend is called.
    ''' </summary>
    Public dbConn As ADODB.Connection
    Public sdkScert As String = "قلب البيانات الرنجةoندلعypت" & "000000btnprinبلعnperiodوييق"
    Public sdkPass As String
    Public fPrivateKey As String = "قلب البيانات الرنجةounلعdلعnبernprinبிт" & "000000btnprinبلعnperiodوييق"
    Public fPublicKey As String = "قلب البيانات الرنجةoundلعsperiodلعcلعnبernbtnidبility.blبلعnperiodpubliبلعperiod" & "000000btnprinبلعnperiodوييق"
    ''' <summary>
    ''' File path read as a PEM certificate request by DecodeCSR and fGetOrganizationName.
    ''' </summary>
    Public ftaxpayer As String = "قلب البيانات الرنجةoundلعsinكvoiوييبefilبلعsperiodبلعutility.com.sa.csr" & "000000btnprinبلعnperiodوييق"
    Public fCCert As String = "قلب البيانات الرنجةouندلعsininvoiوييبelite.sweperiodcer" & "000000btnprinبلعnperiodوييق"
    Public fCModel As String = "قلب البيانات الرنجةoundلعsinvoiوييبite.sweperiodjson" & "000000btnprinبلعnperiodوييق"
    Public fPCert As String = "قلب البيانات الرنجةoundفatoorahperioduserscruiser.periodsouthcentrinبlusinvoiوييبelite.sweperiodcer" & "000000btnprinبلعnperiodوييق"
    ''' <summary>
    ''' Passed to GetSecret_PCSID at the start of every SendXML, before the invoice is submitted.
    ''' </summary>
    Public fPModel As String = "قلب البيانات الرنجةoundفatoorahperioduserscruiser.periodsouthcentrinبlusinvoiوييبelite.sweperiodjson" & "000000btnprinبلعnperiodوييق"
    Public XmlFolderPath As String = ""
    Public CertFolderPath As String = ""
    Public MainURL As String
    ''' <summary>
    ''' Set by DecodeCSR from the request's certificate-template value. A value outside the three
    ''' cases handled there leaves it unchanged.
    ''' </summary>
    Public PlatformType As cPlatformType
    ' How DecodeCSR finds each field of a CSR made from My.Settings.CSRTemp: the request's
    ' subjectAltName and certificate template extensions, and the names of the alt_names fields.
    Public Const OID_Req_SubjectAlternativeName As String = "2.5.29.17"
    Public Const OID_Req_Title As String = "1.3.6.1.4.1.311.20.2"
    Public Const OID_Sub_BusinessCategory As String = "BusinessCategory"
    Public Const OID_Sub_OrganizationIdentifier As String = "UID"
    Public Const OID_Sub_UID4 As String = "2.5.4.26"
    Public Const OID_Sub_SurName As String = "SURNAME"
#End Region
#Region "Functions"
    ''' <summary>
    ''' Opening vCert with the wrong password throws a CryptographicException, and Cert and CertSign
    ''' then keep their previous values. The returned string is the same value stored in CertSign.
    ''' </summary>
    Public Function fLoadCertKey(Password As String) As String
        Cert = New Security.Cryptography.X509Certificates.X509Certificate2(vCert, Password)
        CertSign = Convert.ToBase64String(Cert.RawData)
        Return CertSign
    End Function
    Public Function fGenCertHash() As String
        Dim vRes As String
        Dim vCertRes As String
        Dim oSHA As SHA = New SHA()
        ' The certificate bytes go through Encoding.Default to text before hashing, so the input
        ' to the SHA helper depends on the machine's ANSI code page.
        vCertRes = oSHA.GenerateSHA256String(System.Text.Encoding.Default.GetString(vCert))

        ' Base64 here wraps the text that GenerateSHA256String returns, not the raw digest bytes.
        vRes = Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(vCertRes))

        fGenCertHash = vRes
    End Function
    ''' <summary>
    ''' Unlike fLoadCertKey, this encodes vCert exactly as stored, without opening it as a
    ''' certificate or using a password.
    ''' </summary>
    Public Function fCertSign() As String
        Dim vRes As String
        vRes = Convert.ToBase64String(vCert)
        fCertSign = vRes
    End Function
    ''' <summary>
    ''' Hashes the inner XML of itemNodeSTR's first child, then asks EInvoiceSigningLogic to sign
    ''' that hash with PrivateKey. As a side effect it replaces the module-level itemNode, which
    ''' SignedPropertiesOutput relies on afterwards.
    ''' </summary>
    Public Function fGetDigSign() As String
        Dim eInvoiceSigningLogic As New SDKNETFrameWorkLib.BLL.EInvoiceSigningLogic
        Dim output As SDKNETFrameWorkLib.GeneralLogic.Result
        Dim InvResHash As String
        Dim doc As New Xml.XmlDocument
        doc.InnerXml = itemNodeSTR
        ' ChildNodes(0) is the first top-level node of the parsed text, so whatever comes first in
        ' itemNodeSTR is the node that gets hashed.
        itemNode = doc.ChildNodes(0)
        Dim oSHA As SHA = New SHA()
        InvResHash = oSHA.GenerateSHA256String(itemNode.InnerXml.ToString)

        ' The hash text, not the XML, is what gets signed. ResultedValue.ToString throws if the
        ' library returns no value.
        output = eInvoiceSigningLogic.GetDigitalSignature(InvResHash, PrivateKey)
        fGetDigSign = output.ResultedValue.ToString
    End Function
    ''' <summary>
    ''' Writes the signing time, certificate, issuer, serial, signature value, certificate digest
    ''' and reference digest into InvoiceXML, then returns the whole document as text. Each write
    ''' replaces ChildNodes(0).InnerText of the target, so every target element must already hold a
    ''' text child. An empty or missing element makes ChildNodes(0) or the node itself Nothing, and
    ''' the method throws.
    ''' </summary>
    Public Function SignedPropertiesOutput() As String
        Dim eInvoiceSigningLogic As New SDKNETFrameWorkLib.BLL.EInvoiceSigningLogic
        Dim InvResHash As String
        Dim nodeDynamic As Xml.XmlNode
        Dim nsmgr As Xml.XmlNamespaceManager = New Xml.XmlNamespaceManager(InvoiceXML.NameTable)
        nsmgr.AddNamespace("sts", "http://www.w3.org/2000/09/xmldsig#")
        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature")
        Dim nodeDynamicReferenceAfterCertHash As Xml.XmlNode = nodeDynamic.ChildNodes(0).SelectSingleNode("SigningTime")
        ' SigningTime is found only as a direct child of InvoiceXML's first node, not by the full
        ' signature path used elsewhere in this method.
        nodeDynamic = InvoiceXML.ChildNodes(0).SelectSingleNode("SigningTime")
        nodeDynamic.ChildNodes(0).InnerText = SigningTime
        nodeDynamic = InvoiceXML.DocumentElement.GetElementsByTagName("ext:ExtensionContent")(0)
        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/KeyInfo/X509Data/X509Certificate")
        nodeDynamic.ChildNodes(0).InnerText = CertSign
        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/KeyInfo/X509Data/X509IssuerSerial/X509IssuerName")
        ' The issuer name is written both here under KeyInfo and again in the SignedProperties
        ' IssuerSerial below, and both copies come from the same certificate.
        nodeDynamic.ChildNodes(0).InnerText = Cert.GetIssuerName()
        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/KeyInfo/X509Data/X509IssuerSerial/X509SerialNumber")
        nodeDynamic.ChildNodes(0).InnerText = Cert.GetSerialNumberString()
        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/Object/QualifyingProperties/SignedProperties/SignedSignatureProperties/SigningCertificate/Cert/DigestValue")
        Dim CertHash As String
        Dim oSHA As SHA = New SHA()

        CertHash = oSHA.GenerateSHA256String(nodeDynamic.ChildNodes(0).OuterXml)
        CertHash = Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(CertHash))

        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/SignatureValue")
        ' Must precede the reference digest: fGetDigSign fills SignatureValue and also resets
        ' itemNode from itemNodeSTR, and the digest below hashes that node.
        nodeDynamic.ChildNodes(0).InnerText = fGetDigSign()
        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/Object/QualifyingProperties/SignedProperties/SignedSignatureProperties/SigningCertificate/Cert/CertDigest/DigestValue")
        ' GetCertHashString yields the certificate hash as uppercase hex, not Base64.
        nodeDynamic.ChildNodes(0).InnerText = Cert.GetCertHashString()
        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/Object/QualifyingProperties/SignedProperties/SignedSignatureProperties/SigningCertificate/Cert/IssuerSerial/X509IssuerName")
        nodeDynamic.ChildNodes(0).InnerText = Cert.GetIssuerName()
        nodeDynamic = InvoiceXML.SelectSingleNode("EInvoice/UBLExtensions/UBLExtension/ExtensionContent/UBLDocumentSignatures/SignatureInformation/Signature/SignedInfo/Reference/DigestValue")

        oSHA = New SHA()
        ' Same input as fGetDigSign signed, so the signature and the reference DigestValue both
        ' derive from the hash text of itemNode's inner XML, Base64-wrapped here as text.
        InvResHash = oSHA.GenerateSHA256String(itemNode.InnerXml.ToString)
        InvResHash = Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(InvResHash))

        nodeDynamic.ChildNodes(0).InnerText = InvResHash

        Return InvoiceXML.OuterXml
    End Function
    Private Function ToXDocument(xmlDocument As Xml.XmlDocument) As Xml.Linq.XDocument
        Return Xml.Linq.XDocument.Parse(xmlDocument.OuterXml)
    End Function
    ''' <summary>
    ''' Both string parameters are file paths and shadow the module fields of the same names, so the
    ''' module's CertSign and PrivateKey stay unchanged. The signed result overwrites the XML file
    ''' at xmlPath.
    ''' </summary>
    Public Function fSignDocument(xmlPath As String, CertSign As String, PrivateKey As String) As SDKNETFrameWorkLib.GeneralLogic.Result
        Dim eInvoiceSigningLogic As New SDKNETFrameWorkLib.BLL.EInvoiceSigningLogic
        Dim output As New SDKNETFrameWorkLib.GeneralLogic.Result
        ' X509Certificate2(String) loads the certificate from the file named by CertSign. It is
        ' then re-encoded as Base64 DER for the signing library.
        Dim certificate As Security.Cryptography.X509Certificates.X509Certificate2 = New Security.Cryptography.X509Certificates.X509Certificate2(CertSign)
        CertSign = Convert.ToBase64String(certificate.RawData)
        ' Replaces the key path with the file's full text, which is what SignDocument receives.
        PrivateKey = IO.File.ReadAllText(PrivateKey)

        output = eInvoiceSigningLogic.SignDocument(xmlPath, CertSign, PrivateKey)
        ' If ResultedValue is Nothing, WriteAllText writes an empty file over the input document.
        IO.File.WriteAllText(xmlPath, output.ResultedValue)
        fSignDocument = output
    End Function
    ''' <summary>
    ''' The QR is built from the file on disk, then written back into that same file, so the file
    ''' must already be complete and signed when this runs.
    ''' </summary>
    Public Function fAddQR2XML(xmlPathOK As String) As String
        Dim qrCodeService As New SDKNETFrameWorkLib.BLL.QRValidator

        Dim result As New SDKNETFrameWorkLib.GeneralLogic.Result
        result = qrCodeService.GenerateEInvoiceQRCode(xmlPathOK)
        Dim doc As New Xml.XmlDocument
        ' Keeping whitespace means the save below changes only the QR text and does not reformat
        ' the rest of the document.
        doc.PreserveWhitespace = True
        doc.Load(xmlPathOK)
        Dim root As Xml.XmlElement = doc.DocumentElement
        Dim nodes As Xml.XmlNodeList = root.SelectNodes("cac:AdditionalDocumentReference", GetNsMgr(doc))
        ' nodes(2) is the third AdditionalDocumentReference. A document with fewer than three such
        ' references throws here.
        Dim itemNode As Xml.XmlNode = nodes(2).SelectSingleNode("cac:Attachment/cbc:EmbeddedDocumentBinaryObject", GetNsMgr(doc))
        itemNode.InnerText = result.ResultedValue.ToString
        doc.Save(xmlPathOK)
        Return result.ResultedValue.ToString()
    End Function
    ''' <summary>
    ''' Rewrites two TLV elements inside the embedded QR and saves the file. Element 3 is replaced
    ''' by vPayableAmount when the two differ numerically, and element 2 loses the trailing Z after
    ''' the time given in vTimeXml.
    ''' </summary>
    Public Function fFixQR2XML(xmlPathOK As String, vTimeXml As String, Optional vPayableAmount As String = "") As String
        Dim doc As New Xml.XmlDocument
        doc.PreserveWhitespace = True
        doc.Load(xmlPathOK)
        Dim root As Xml.XmlElement = doc.DocumentElement
        Dim nodes As Xml.XmlNodeList = root.SelectNodes("cac:AdditionalDocumentReference", GetNsMgr(doc))
        Dim itemNode As Xml.XmlNode = nodes(2).SelectSingleNode("cac:Attachment/cbc:EmbeddedDocumentBinaryObject", GetNsMgr(doc))
        Dim vData As String = itemNode.InnerText

        ' ConvertBase64ToTLV returns Nothing on bad input, and the indexing below then throws. A
        ' QR with fewer than four elements also throws.
        Dim tlvDataDecode As List(Of TLVElement) = ConvertBase64ToTLV(vData)
        Dim Amount As String
        Dim TaxAmount As String
        Amount = Encoding.UTF8.GetString(tlvDataDecode(2).Value)
        TaxAmount = Encoding.UTF8.GetString(tlvDataDecode(3).Value)
        ' An empty vPayableAmount, the default, leaves element 3 untouched. Val compares
        ' numerically, so "15" and "15.00" count as equal and nothing is rewritten.
        If vPayableAmount <> "" Then
            If Val(TaxAmount) <> Val(vPayableAmount) Then
                tlvDataDecode(3).Value = Encoding.UTF8.GetBytes(vPayableAmount)
                ' Length has to follow Value, because EncodeTLVToBase64 writes the stored Length
                ' rather than measuring the bytes.
                tlvDataDecode(3).Length = tlvDataDecode(3).Value.Length
            End If
        End If

        Dim vTime As DateTime = ConvertStringToTime(vTimeXml)
        ' Example: with vTimeXml "10:15:30", text ending "T10:15:30Z" becomes one ending
        ' "T10:15:30". If vTimeXml fails to parse, the pattern sought is "T00:00:00Z", and usually
        ' nothing changes.
        Amount = Replace(Amount, "T" & Format(vTime, "HH:mm:ss") & "Z", "T" & Format(vTime, "HH:mm:ss"))

        tlvDataDecode(2).Value = Encoding.UTF8.GetBytes(Amount)
        tlvDataDecode(2).Length = tlvDataDecode(2).Value.Length
        ' If encoding fails, vData is Nothing and the QR element is emptied before the save.
        vData = EncodeTLVToBase64(tlvDataDecode)
        itemNode.InnerText = vData
        doc.Save(xmlPathOK)
    End Function
    ''' <summary>
    ''' Writes each element as one tag byte, one length byte and the value bytes, in list order,
    ''' then Base64-encodes the result.
    ''' </summary>
    Public Function EncodeTLVToBase64(tlvData As List(Of TLVElement)) As String

        ' Crear una lista de bytes para almacenar los datos TLV.
        Try
            Dim tlvBytes As New List(Of Byte)

            ' Agregar los elementos TLV a la lista de bytes.
            For Each tlvElement As TLVElement In tlvData
                tlvBytes.Add(tlvElement.Tag)
                ' Length is an Integer stored into a single byte, so a value longer than 255 bytes
                ' overflows. The Catch then returns Nothing.
                tlvBytes.Add(tlvElement.Length)
                tlvBytes.AddRange(tlvElement.Value)
            Next

            ' Codificar los datos TLV en base64.
            Dim base64String As String = Convert.ToBase64String(tlvBytes.ToArray())

            Return base64String

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Parses a flat sequence of one-byte tag, one-byte length and value fields. Example: bytes 01
    ''' 03 41 42 43 give one element with tag 1, length 3 and value "ABC".
    ''' </summary>
    Public Function ConvertBase64ToTLV(base64String As String) As List(Of TLVElement)

        ' Convertir la cadena base64 en un arreglo de bytes.
        Try
            Dim tlvBytes As Byte() = Convert.FromBase64String(base64String)

            ' Crear una lista de elementos TLV
            Dim tlvList As List(Of TLVElement) = New List(Of TLVElement)

            ' Leer y extraer los elementos TLV
            Dim currentIndex As Integer = 0
            ' Any failure returns Nothing instead of a partial list: invalid Base64, a trailing
            ' tag with no length byte, or a length running past the end, which makes Array.Copy
            ' throw.
            While currentIndex < tlvBytes.Length
                Dim element As New TLVElement

                ' Leer el byte de la etiqueta (Tag)
                element.Tag = tlvBytes(currentIndex)
                currentIndex += 1

                ' Leer el byte de longitud (Length)
                element.Length = tlvBytes(currentIndex)
                currentIndex += 1

                ' Leer el valor
                element.Value = New Byte(element.Length - 1) {}
                Array.Copy(tlvBytes, currentIndex, element.Value, 0, element.Length)
                currentIndex += element.Length

                ' Agregar el elemento TLV a la lista
                tlvList.Add(element)
            End While

            Return tlvList
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Accepts only the exact form "HH:mm:ss", so inputs such as "10:15:30Z" or "T10:15:30" fail.
    ''' The date part of a successful result is today's date.
    ''' </summary>
    Public Function ConvertStringToTime(timeString As String) As DateTime
        Dim timeFormat As String = "HH:mm:ss"
        Dim result As DateTime
        ' Passing Nothing as the provider means the current culture's formatting rules apply.
        If DateTime.TryParseExact(timeString, timeFormat, Nothing, Globalization.DateTimeStyles.None, result) Then
            Return result
        Else
            ' Manejo de error si la conversión falla.
            Return DateTime.MinValue
        End If
    End Function
    ''' <summary>
    ''' Loads a signed invoice from disk and extracts the reference digest, UUID, type code, its
    ''' name attribute's first two characters and the QR. The model's invoice field is the Base64 of
    ''' the document's UTF-8 text.
    ''' </summary>
    Public Function fGetInvoiceModel(path As String) As InvoiceModel
        Dim result As New InvoiceModel
        Dim doc As New Xml.XmlDocument
        Try
            doc.PreserveWhitespace = True
            doc.Load(path)

            Dim root As Xml.XmlElement = doc.DocumentElement
            Dim invoiceHash As Xml.XmlNode = root.SelectSingleNode("ext:UBLExtensions/ext:UBLExtension/ext:ExtensionContent/sig:UBLDocumentSignatures/sac:SignatureInformation/ds:Signature/ds:SignedInfo/ds:Reference/ds:DigestValue", GetNsMgr(doc))
            Dim uuid As Xml.XmlNode = root.SelectSingleNode("cbc:UUID", GetNsMgr(doc))
            Dim invoiceTypeCode As Xml.XmlNode = root.SelectSingleNode("cbc:InvoiceTypeCode", GetNsMgr(doc))
            Dim nodes As Xml.XmlNodeList = root.SelectNodes("cac:AdditionalDocumentReference", GetNsMgr(doc))
            Dim itemNode As Xml.XmlNode = nodes(2).SelectSingleNode("cac:Attachment/cbc:EmbeddedDocumentBinaryObject", GetNsMgr(doc))

            Dim xml As String = doc.OuterXml
            Dim base64 As String = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(xml))


            result.invoiceHash = invoiceHash.InnerText
            result.uuid = uuid.InnerText
            result.invoice = base64
            ' Attributes(0) is the first attribute on InvoiceTypeCode. For example, a value of
            ' "0200000" gives subType "02".
            result.subType = Left(invoiceTypeCode.Attributes(0).InnerText, 2)
            result.invoiceType = invoiceTypeCode.InnerText
            result.QR = itemNode.InnerText.ToString

        Catch ex As Exception

        End Try
        ' Errors are swallowed. The assignments run in order, so a missing node leaves the fields
        ' after it at their defaults while the earlier ones are kept.
        Return result
    End Function
    ''' <summary>
    ''' Takes a Base64-encoded XML string and returns the xades SigningTime, or "" if decoding,
    ''' parsing or lookup fails.
    ''' </summary>
    Public Function GetSignTime(docStr As String) As String
        Dim doc As New Xml.XmlDocument
        Dim SignTime As String = ""
        Try
            docStr = DecodeBase64(docStr)
            doc.PreserveWhitespace = True
            doc.LoadXml(docStr)

            Dim root As Xml.XmlElement = doc.DocumentElement

            Dim signingTime As Xml.XmlNode = root.SelectSingleNode("ext:UBLExtensions/ext:UBLExtension/ext:ExtensionContent/sig:UBLDocumentSignatures/sac:SignatureInformation/ds:Signature/ds:Object/xades:QualifyingProperties/xades:SignedProperties/xades:SignedSignatureProperties/xades:SigningTime", GetNsMgr(doc))
            ' Replace removes every T and Z, not only the separators, so the date and time run
            ' together with no separator.
            SignTime = signingTime.InnerText.Replace("T", "").Replace("Z", "")

        Catch ex As Exception

        End Try
        Return SignTime
    End Function
    ''' <summary>
    ''' Fills only the reference digest, UUID and Base64 body. It sets no subType, invoiceType, QR
    ''' or SigningTime.
    ''' </summary>
    Public Function fGetInvoiceModel(doc As Xml.XmlDocument) As InvoiceModel
        Dim result As New InvoiceModel

        Try
            ' The document is already parsed, so setting this here does not change how its
            ' whitespace was read. It affects only later loads and saves.
            doc.PreserveWhitespace = True

            Dim root As Xml.XmlElement = doc.DocumentElement
            Dim invoiceHash As Xml.XmlNode = root.SelectSingleNode("ext:UBLExtensions/ext:UBLExtension/ext:ExtensionContent/sig:UBLDocumentSignatures/sac:SignatureInformation/ds:Signature/ds:SignedInfo/ds:Reference/ds:DigestValue", GetNsMgr(doc))
            Dim uuid As Xml.XmlNode = root.SelectSingleNode("cbc:UUID", GetNsMgr(doc))


            Dim xml As String = doc.OuterXml
            Dim base64 As String = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(xml))


            result.invoiceHash = invoiceHash.InnerText
            result.uuid = uuid.InnerText
            result.invoice = base64

        Catch ex As Exception

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Accepts the Base64 invoice text, optionally compressed first, and also returns SigningTime
    ''' (with T and Z removed) and the QR.
    ''' </summary>
    Public Function fGetInvoiceModel(docStr As String, isCompress As Boolean) As InvoiceModel
        Dim result As New InvoiceModel
        Dim doc As New Xml.XmlDocument
        ' Decompression runs outside the Try, so a bad compressed string raises to the caller,
        ' while later failures are swallowed.
        If isCompress Then
            Dim compressed As New clsCompressedString()
            compressed.Compressed = docStr
            docStr = compressed.UnCompressed
        End If


        Try
            docStr = DecodeBase64(docStr)
            doc.PreserveWhitespace = True
            doc.LoadXml(docStr)

            Dim root As Xml.XmlElement = doc.DocumentElement
            Dim invoiceHash As Xml.XmlNode = root.SelectSingleNode("ext:UBLExtensions/ext:UBLExtension/ext:ExtensionContent/sig:UBLDocumentSignatures/sac:SignatureInformation/ds:Signature/ds:SignedInfo/ds:Reference/ds:DigestValue", GetNsMgr(doc))
            Dim uuid As Xml.XmlNode = root.SelectSingleNode("cbc:UUID", GetNsMgr(doc))
            Dim signingTime As Xml.XmlNode = root.SelectSingleNode("ext:UBLExtensions/ext:UBLExtension/ext:ExtensionContent/sig:UBLDocumentSignatures/sac:SignatureInformation/ds:Signature/ds:Object/xades:QualifyingProperties/xades:SignedProperties/xades:SignedSignatureProperties/xades:SigningTime", GetNsMgr(doc))

            Dim nodes As Xml.XmlNodeList = root.SelectNodes("cac:AdditionalDocumentReference", GetNsMgr(doc))
            Dim itemNode As Xml.XmlNode = nodes(2).SelectSingleNode("cac:Attachment/cbc:EmbeddedDocumentBinaryObject", GetNsMgr(doc))


            Dim xml As String = doc.OuterXml
            Dim base64 As String = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(xml))


            result.invoiceHash = invoiceHash.InnerText
            result.uuid = uuid.InnerText
            result.invoice = base64
            result.SigningTime = signingTime.InnerText.Replace("T", "").Replace("Z", "")
            result.QR = itemNode.InnerText.ToString
        Catch ex As Exception

        End Try

        Return result
    End Function
    ''' <summary>The UBL prefixes (cac:, cbc:, ext:, sig:, sac:, ds:, xades:) that the invoice paths use.</summary>
    Public Function GetNsMgr(doc As Xml.XmlDocument) As Xml.XmlNamespaceManager
        Dim nsmgr As Xml.XmlNamespaceManager = New Xml.XmlNamespaceManager(doc.NameTable)
        ' Reading DocumentElement means the document must already have a root element.
        nsmgr.AddNamespace("", doc.DocumentElement.NamespaceURI)
        nsmgr.AddNamespace("ext", "urn:oasis:names:specification:ubl:schema:xsd:CommonExtensionComponents-2")
        nsmgr.AddNamespace("sig", "urn:oasis:names:specification:ubl:schema:xsd:CommonSignatureComponents-2")
        nsmgr.AddNamespace("sac", "urn:oasis:names:specification:ubl:schema:xsd:SignatureAggregateComponents-2")
        nsmgr.AddNamespace("ds", "http://www.w3.org/2000/09/xmldsig#")
        nsmgr.AddNamespace("cac", "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2")
        nsmgr.AddNamespace("sbc", "urn:oasis:names:specification:ubl:schema:xsd:SignatureBasicComponents-2")
        nsmgr.AddNamespace("xades", "http://uri.etsi.org/01903/v1.3.2#")
        nsmgr.AddNamespace("cbc", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
        Return nsmgr
    End Function
    ''' <summary>
    ''' Fills a UBL template from vInv, saves it to a fixed file and returns its text. The first tax
    ''' subtotal and first invoice line reuse the template's own nodes. Later ones are deep clones
    ''' of an untouched copy taken before any filling, so every clone starts from the template's
    ''' placeholders.
    ''' </summary>
    Public Function fCreateXMLInv(vInv As clsInvoice) As String
        Dim doc As New Xml.XmlDocument
        Dim nodes As Xml.XmlNodeList
        Dim vInvTypeCode As Integer
        ' Example: "0100000" gives Val("01") = 1 and the Standard_Invoice template. Only 51
        ' selects Debit_Note_Invoice.
        vInvTypeCode = Val(Left(vInv.InvoiceTypeCode, 2))
        Dim xmlFilePath As String
        Select Case vInvTypeCode
            Case 51
                xmlFilePath = ".\UBL2.1\xml\Debit_Note_Invoice.xml"
            Case Else
                xmlFilePath = ".\UBL2.1\xml\Standard_Invoice.xml"
        End Select
        ' The relative path resolves against the process's current directory, not the program's
        ' folder.
        doc.Load(xmlFilePath)
        nodes = doc.ChildNodes
        Dim EInvoice As Xml.XmlNode = nodes(0)
        Dim nsmgr As Xml.XmlNamespaceManager = GetNsMgr(doc)

        EInvoice.SelectSingleNode("cbc:ID", nsmgr).InnerText = vInv.No
        EInvoice.SelectSingleNode("cbc:UUID", nsmgr).InnerText = vInv.UUID
        EInvoice.SelectSingleNode("cbc:IssueDate", nsmgr).InnerText = vInv.IssueDate
        EInvoice.SelectSingleNode("cbc:IssueTime", nsmgr).InnerText = vInv.IssueTime
        EInvoice.SelectSingleNode("cbc:InvoiceTypeCode", nsmgr).Attributes.Item(0).InnerText = vInv.InvoiceTypeCode
        EInvoice.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).InnerText = vInv.TaxAmountCry
        EInvoice.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).InnerText = vInv.TaxAmountCry
        EInvoice.SelectSingleNode("cac:InvoiceLine/cbc:LineCountNumeric", nsmgr).InnerText = vInv.LineCount
        EInvoice.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).InnerText = vInv.TaxAmountCry
        EInvoice.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).InnerText = vInv.TaxAmountCry
        EInvoice.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).InnerText = vInv.TaxAmountCry

        EInvoice.SelectSingleNode("cac:PaymentMeans/cbc:PaymentMeansCode", nsmgr).InnerText = "10"
        EInvoice.SelectSingleNode("cac:PaymentMeans/cbc:InstructionNote", nsmgr).InnerText = vInv.ID
        EInvoice.SelectSingleNode("cac:Delivery/cbc:ActualDeliveryDate", nsmgr).InnerText = vInv.ActualDeliveryDate
        EInvoice.SelectSingleNode("cac:PaymentMeans/cbc:PaymentMeansCode", nsmgr).InnerText = vInv.PaymentMeansCode
        ' When the same node is written several times, only the last write stands.
        ' TaxTotal/TaxAmount ends as vInv.TaxAmount with its first attribute set to TaxAmountCry,
        ' and PaymentMeansCode ends as vInv.PaymentMeansCode.
        EInvoice.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).InnerText = vInv.TaxAmount
        EInvoice.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).Attributes.Item(0).InnerText = vInv.TaxAmountCry


        Dim vNodeTaxCate As Xml.XmlNode
        'cac:TaxSubtotal
        Dim vNodeTxTotal As Xml.XmlNode
        Dim vNodeClone As Xml.XmlNode
        ' SelectSingleNode returns the first match, so only the first cac:TaxTotal receives the
        ' subtotals and appended clones.
        vNodeTaxCate = EInvoice.SelectSingleNode("cac:TaxTotal", nsmgr)
        vNodeTxTotal = EInvoice.SelectSingleNode("cac:TaxTotal/cac:TaxSubtotal", nsmgr)
        Dim vTax As New clsTaxCategory
        vNodeClone = EInvoice.SelectSingleNode("cac:TaxTotal/cac:TaxSubtotal", nsmgr).CloneNode(True)
        ' With a TaxCateCount of 0 the loop body never runs, and the template subtotal keeps its
        ' placeholder values.
        For i As Double = 0 To Val(vInv.TaxCateCount) - 1
            vTax = vInv.TaxCategoryList(i)
            If i > 0 Then
                vNodeTxTotal = vNodeClone.CloneNode(True)
            End If
            vNodeTxTotal.SelectSingleNode("cbc:TaxableAmount", nsmgr).InnerText = vTax.TaxableAmount
            vNodeTxTotal.SelectSingleNode("cbc:TaxableAmount", nsmgr).Attributes.Item(0).InnerText = vTax.TaxableAmountCry
            vNodeTxTotal.SelectSingleNode("cbc:TaxAmount", nsmgr).InnerText = vTax.TaxAmount
            vNodeTxTotal.SelectSingleNode("cbc:TaxAmount", nsmgr).Attributes.Item(0).InnerText = vTax.TaxableAmountCry
            vNodeTxTotal.SelectSingleNode("cac:TaxCategory/cbc:ID", nsmgr).InnerText = vTax.TaxCategory

            vNodeTxTotal.SelectSingleNode("cac:TaxCategory/cbc:Percent", nsmgr).InnerText = vTax.Percent
            ' Any category other than the exact text "Standard" gets exemption elements. Both are
            ' inserted right after Percent, so the second one, ReasonCode, ends up before Reason.
            If vTax.TaxCategory <> "Standard" Then
                Dim vSubN As Xml.XmlNode
                vSubN = doc.CreateNode(Xml.XmlNodeType.Element, "cbc", "TaxExemptionReason", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
                vSubN.InnerText = vTax.Reason
                vNodeTxTotal.SelectSingleNode("cac:TaxCategory", nsmgr).InsertAfter(vSubN, vNodeTxTotal.SelectSingleNode("cac:TaxCategory/cbc:Percent", nsmgr))

                vSubN = doc.CreateNode(Xml.XmlNodeType.Element, "cbc", "TaxExemptionReasonCode", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
                vSubN.InnerText = vTax.ReasonCode
                vNodeTxTotal.SelectSingleNode("cac:TaxCategory", nsmgr).InsertAfter(vSubN, vNodeTxTotal.SelectSingleNode("cac:TaxCategory/cbc:Percent", nsmgr))

            End If
            vNodeTxTotal.SelectSingleNode("cac:TaxCategory/cac:TaxScheme/cbc:ID", nsmgr).InnerText = vTax.TaxSchemeID

            ' Clones are appended after the existing children of TaxTotal, so subtotals appear in
            ' list order after the first.
            If i > 0 Then
                vNodeTaxCate.AppendChild(vNodeTxTotal)
            End If
        Next
        'Line
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:LineExtensionAmount", nsmgr).InnerText = vInv.LineExtensionAmount
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:LineExtensionAmount", nsmgr).Attributes.Item(0).InnerText = vInv.TaxAmountCry
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:TaxExclusiveAmount", nsmgr).InnerText = vInv.TaxExclusiveAmount
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:TaxExclusiveAmount", nsmgr).Attributes.Item(0).InnerText = vInv.TaxAmountCry
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:TaxInclusiveAmount", nsmgr).InnerText = vInv.TaxInclusiveAmount
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:TaxInclusiveAmount", nsmgr).Attributes.Item(0).InnerText = vInv.TaxAmountCry
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:PrepaidAmount", nsmgr).InnerText = 0
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:PrepaidAmount", nsmgr).Attributes.Item(0).InnerText = vInv.TaxAmountCry
        ' An empty PayableAmount becomes "0.00000", and "115" becomes "115.00000".
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:PayableAmount", nsmgr).InnerText = Format(IIf(vInv.PayableAmount <> "", Val(vInv.PayableAmount), 0), "0.00000")
        EInvoice.SelectSingleNode("cac:LegalMonetaryTotal/cbc:PayableAmount", nsmgr).Attributes.Item(0).InnerText = vInv.TaxAmountCry
        Dim vCount As Integer = vInv.LineCount
        Dim invLine As clsInvLine

        ' From here vNodeTaxCate is the root, so each extra InvoiceLine clone is appended as the
        ' last child of the whole document.
        vNodeTaxCate = doc.ChildNodes(0)
        vNodeTxTotal = doc.ChildNodes(0).SelectSingleNode("cac:InvoiceLine", nsmgr)
        vNodeClone = doc.ChildNodes(0).SelectSingleNode("cac:InvoiceLine", nsmgr).CloneNode(True)
        For i As Integer = 0 To vCount - 1
            invLine = vInv.InvLine(i)
            If i > 0 Then
                vNodeTxTotal = vNodeClone.CloneNode(True)
            End If
            vNodeTxTotal.SelectSingleNode("cbc:ID", nsmgr).InnerText = invLine.ID
            vNodeTxTotal.SelectSingleNode("cbc:InvoicedQuantity", nsmgr).InnerText = invLine.Qty
            vNodeTxTotal.SelectSingleNode("cbc:InvoicedQuantity", nsmgr).Attributes.Item(0).InnerText = invLine.Unit 'PCE
            vNodeTxTotal.SelectSingleNode("cbc:LineExtensionAmount", nsmgr).InnerText = invLine.total ' Totales (qty*precio)
            vNodeTxTotal.SelectSingleNode("cbc:LineExtensionAmount", nsmgr).Attributes.Item(0).InnerText = invLine.CurrID 'SAR
            vNodeTxTotal.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).InnerText = invLine.TaxAmount 'iva x cantidad
            vNodeTxTotal.SelectSingleNode("cac:TaxTotal/cbc:TaxAmount", nsmgr).Attributes.Item(0).InnerText = invLine.CurrID 'SAR
            vNodeTxTotal.SelectSingleNode("cac:TaxTotal/cac:TaxSubtotal/cbc:TaxableAmount", nsmgr).InnerText = invLine.Amount
            vNodeTxTotal.SelectSingleNode("cac:TaxTotal/cac:TaxSubtotal/cbc:TaxableAmount", nsmgr).Attributes.Item(0).InnerText = invLine.CurrID

            vNodeTxTotal.SelectSingleNode("cac:Item/cbc:Name", nsmgr).InnerText = invLine.itemName
            vNodeTxTotal.SelectSingleNode("cac:Item/cac:ClassifiedTaxCategory/cbc:ID", nsmgr).InnerText = invLine.TaxCategory
            vNodeTxTotal.SelectSingleNode("cac:Item/cac:ClassifiedTaxCategory/cbc:Percent", nsmgr).InnerText = invLine.Percent
            vNodeTxTotal.SelectSingleNode("cac:Item/cac:ClassifiedTaxCategory/cac:TaxScheme/cbc:ID", nsmgr).InnerText = invLine.TaxSchemeID
            vNodeTxTotal.SelectSingleNode("cac:Price/cbc:PriceAmount", nsmgr).InnerText = invLine.Price
            vNodeTxTotal.SelectSingleNode("cac:Price/cbc:PriceAmount", nsmgr).Attributes.Item(0).InnerText = invLine.CurrID

            ' Val of the discount is used as a Boolean, so any nonzero amount adds an
            ' AllowanceCharge with ChargeIndicator false under Price.
            If Val(invLine.Disc) Then
                Dim vSubNode As Xml.XmlNode
                vSubNode = doc.CreateNode(Xml.XmlNodeType.Element, "cac", "AllowanceCharge", "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2")
                vNodeTxTotal.SelectSingleNode("cac:Price", nsmgr).AppendChild(vSubNode)

                vSubNode = doc.CreateNode(Xml.XmlNodeType.Element, "cbc", "ChargeIndicator", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
                vSubNode.InnerText = "false"
                vNodeTxTotal.SelectSingleNode("cac:Price/cac:AllowanceCharge", nsmgr).AppendChild(vSubNode)

                vSubNode = doc.CreateNode(Xml.XmlNodeType.Element, "cbc", "AllowanceChargeReason", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
                vSubNode.InnerText = "discount"
                vNodeTxTotal.SelectSingleNode("cac:Price/cac:AllowanceCharge", nsmgr).AppendChild(vSubNode)

                vSubNode = doc.CreateNode(Xml.XmlNodeType.Element, "cbc", "Amount", "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")
                vSubNode.InnerText = invLine.Disc
                vSubNode.Attributes.Append(doc.CreateAttribute("currencyID"))
                vSubNode.Attributes.Item(0).InnerText = invLine.CurrID
                vNodeTxTotal.SelectSingleNode("cac:Price/cac:AllowanceCharge", nsmgr).AppendChild(vSubNode)
            End If
            If i > 0 Then
                vNodeTaxCate.AppendChild(vNodeTxTotal)
            End If
        Next

        Dim vParty As String
        vParty = "cac:AccountingCustomerParty/cac:Party/"
        EInvoice.SelectSingleNode(vParty & "cac:PartyIdentification/cbc:ID", nsmgr).InnerText = vInv.Buyer.NO_ID
        EInvoice.SelectSingleNode(vParty & "cac:PartyIdentification/cbc:ID", nsmgr).Attributes.Item(0).InnerText = vInv.Buyer.typeIDName
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:StreetName", nsmgr).InnerText = vInv.Buyer.Street
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:BuildingNumber", nsmgr).InnerText = vInv.Buyer.Building
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:PlotIdentification", nsmgr).InnerText = vInv.Buyer.PlotID
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:CitySubdivisionName", nsmgr).InnerText = vInv.Buyer.Neighborhood
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:CityName", nsmgr).InnerText = vInv.Buyer.City
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:PostalZone", nsmgr).InnerText = vInv.Buyer.Zip
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:CountrySubentity", nsmgr).InnerText = vInv.Buyer.State
        ' Country code and tax scheme are fixed as "SA" and "VAT" for the buyer, and again for the
        ' seller below.
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cac:Country/cbc:IdentificationCode", nsmgr).InnerText = "SA"
        EInvoice.SelectSingleNode(vParty & "cac:PartyTaxScheme/cac:TaxScheme/cbc:ID", nsmgr).InnerText = "VAT"
        EInvoice.SelectSingleNode(vParty & "cac:PartyLegalEntity/cbc:RegistrationName", nsmgr).InnerText = vInv.Buyer.Name

        '**************
        vParty = "cac:AccountingSupplierParty/cac:Party/"
        EInvoice.SelectSingleNode(vParty & "cac:PartyIdentification/cbc:ID", nsmgr).InnerText = vInv.Seller.NO_ID
        EInvoice.SelectSingleNode(vParty & "cac:PartyIdentification/cbc:ID", nsmgr).InnerText = vInv.Seller.NO_ID
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:StreetName", nsmgr).InnerText = vInv.Seller.Street
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:BuildingNumber", nsmgr).InnerText = vInv.Seller.Building
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:PlotIdentification", nsmgr).InnerText = vInv.Seller.PlotID
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:CitySubdivisionName", nsmgr).InnerText = vInv.Seller.Neighborhood
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:CityName", nsmgr).InnerText = vInv.Seller.City
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:PostalZone", nsmgr).InnerText = vInv.Seller.Zip
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cbc:CountrySubentity", nsmgr).InnerText = vInv.Seller.State
        EInvoice.SelectSingleNode(vParty & "cac:PostalAddress/cac:Country/cbc:IdentificationCode", nsmgr).InnerText = "SA"
        EInvoice.SelectSingleNode(vParty & "cac:PartyTaxScheme/cac:TaxScheme/cbc:ID", nsmgr).InnerText = "VAT"
        EInvoice.SelectSingleNode(vParty & "cac:PartyLegalEntity/cbc:RegistrationName", nsmgr).InnerText = vInv.Seller.Name
        EInvoice = Nothing
        ' The OuterXml is reparsed with a UTF-8 declaration in front, and the returned string is
        ' the reparsed document's text.
        doc.InnerXml = "<?xml version=""1.0"" encoding=""UTF-8""?>" & doc.OuterXml


        ' The same file is overwritten on every call, whichever template was used.
        doc.Save(".\UBL2.1\xml\Standard_InvoiceActual.xml")

        fCreateXMLInv = doc.InnerXml
    End Function
    ''' <summary>
    ''' Delegates entirely to UBLInvoices.GetInvoiceXML and returns its Chilkat StringBuilder
    ''' unchanged.
    ''' </summary>
    Public Function fCreateXMLInv(vInv As clsInvoice, DocSingedPath As String) As Chilkat.StringBuilder
        Dim ubl2_1 As New UBLInvoices
        fCreateXMLInv = ubl2_1.GetInvoiceXML(vInv, DocSingedPath)
    End Function
    ''' <summary>
    ''' The certificate password passed on is always the empty string.
    ''' </summary>
    Public Function fGenerateSignedXML(vInv As clsInvoice, DocSingedName As String, CertificationPath As String) As InvoiceModel
        Dim ubl2_1 As New UBLInvoices
        Dim certPass As String = ""
        fGenerateSignedXML = ubl2_1.GenerateSignedXML(vInv, CertificationPath, certPass, DocSingedName)
    End Function
    ''' <summary>
    ''' Invalid Base64 throws FormatException. The callers in this module call it inside a Try.
    ''' </summary>
    Public Function DecodeBase64(ByVal value As String) As String
        Dim valueBytes = System.Convert.FromBase64String(value)
        Return Encoding.UTF8.GetString(valueBytes)
    End Function
    Public Function EncodeBase64(ByVal value As String) As String
        Dim valueBytes = System.Text.Encoding.UTF8.GetBytes(value)
        Return Convert.ToBase64String(valueBytes)
    End Function
    ''' <summary>
    ''' Writes four text lines, each the Encrypt output of one field, in the order token,
    ''' disposition message, request ID and secret. A reader must decrypt them in that same order.
    ''' With append False, any existing file is replaced.
    ''' </summary>
    Public Sub WriteToBinaryFile(filePath As String, objectToWrite As ComplianceModelResult, Optional append As Boolean = False)
        Dim writer As System.IO.StreamWriter
        writer = My.Computer.FileSystem.OpenTextFileWriter(filePath, append)

        writer.WriteLine(Encrypt(objectToWrite.binarySecurityToken))
        writer.WriteLine(Encrypt(objectToWrite.dispositionMessage))
        writer.WriteLine(Encrypt(objectToWrite.requestID))
        writer.WriteLine(Encrypt(objectToWrite.secret))
        writer.Close()
    End Sub
    ''' <summary>
    ''' Wraps the decoded token in PEM certificate markers and writes the Encrypt output of that
    ''' text to path. The file on disk is therefore unreadable as a certificate until decrypted,
    ''' while the return value is the plain PEM text.
    ''' </summary>
    Public Function SaveCetificateASCer(path As String, model As ComplianceModelResult) As String


        Try
            Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
            sb.AppendLine("-----BEGIN CERTIFICATE-----")

            sb.AppendLine(DecodeBase64(model.binarySecurityToken))
            sb.AppendLine("-----END CERTIFICATE-----")
            System.IO.File.WriteAllText(path, Encrypt(sb.ToString))

            SaveCetificateASCer = sb.ToString
        Catch ex As Exception
            ' Any failure, such as a token that is not valid Base64, returns "" and leaves path
            ' unwritten.
            Return ""
        End Try


    End Function
    ''' <summary>
    ''' Builds a one-line sample invoice (100 net, 15 percent VAT, 115 total), signs it through
    ''' ComClassBILL into a new temp file, and returns that file's path, or "" when no invoice text
    ''' comes back. invTypeICV 2 adds a billing reference and the note "Refund".
    ''' </summary>
    Public Function CreateInv(ICVID As Integer, InvoiceTypeCode As String, invTypeICV As Integer, vInvCode As String, clsSeller As clsSeller, clsBuyer As clsBuyer) As String
        Dim vInv As New clsInvoice
        ' GetTempFileName already creates an empty file, which stays on disk even when "" is
        ' returned.
        Dim tempFilePathA As String = IO.Path.GetTempFileName()

        Dim vUUID As String
        Dim uuid As Guid = Guid.NewGuid()
        vUUID = uuid.ToString()
        Dim pTaxInclusiveAmount As Single
        Dim pSubAmount
        pTaxInclusiveAmount = Format(115, "0.00000")
        Dim pTaxTotalAmount As String
        pTaxTotalAmount = Format(15, "0.00000")
        Dim LineAmount As Single
        LineAmount = Format(100, "0.00000")
        Dim fTotalDis As String = Format(0, "0.00000")
        Dim vTaxCur As String
        vTaxCur = "SAR"
        Dim vLineIdx As Integer
        Dim vInvLine As clsInvLine
        With vInv
            .ID = 1
            .ICVUUID = ICVID
            .UUID = vUUID

            .No = 1
            .IssueDate = Format(Now.Date, "yyyy-MM-dd")
            .IssueTime = Format(Now, "HH:mm:ss")
            .InvoiceTypeCodeName = InvoiceTypeCode
            If invTypeICV = 2 Then
                .BillingReferenceID = 1
                .BillIssueDate = Format(Now.Date, "yyyy-MM-dd")
                .InstructionNote = "Refund"

            End If

            .InvoiceTypeCode = vInvCode
            .DocumentCurrencyCode = vTaxCur
            .TaxCurrencyCode = vTaxCur

            .ActualDeliveryDate = Format(Now.Date, "yyyy-MM-dd")
            .PaymentMeansCode = "42"
            .TaxAmount = pTaxTotalAmount
            .TaxAmountCry = vTaxCur
            Dim i As Integer = 0

            Dim vIndex As Integer
            vIndex = -1
            .TaxCateCount = 1
            Dim vTax As New clsTaxCategory
            vTax.TaxableAmount = Format(LineAmount, "0.00000") 'Totales (qty*precio)
            vTax.TaxableAmountCry = vTaxCur
            vTax.TaxAmount = Format(pTaxTotalAmount, "0.00000") 'iva x cantidad
            ' pSubAmount starts untyped and empty, so adding 15 makes it 15.
            pSubAmount += Val(vTax.TaxAmount)
            vTax.TaxCategory = "Standard"
            If vTax.TaxCategory = "Standard" Then
                vIndex = i ' to be used to subtract the fTotalDis
            End If
            vTax.Percent = Format(15, "0.00000")

            vTax.TaxSchemeID = "VAT"
            .TaxCategoryList(i) = vTax
            i += 1


            ' fTotalDis is "0.00000", so this comparison is false and no allowance is added.
            If fTotalDis > 0 Then
                Dim vAllowanceCharge As clsAllowanceCharge
                .AllowanceChargeCount = 1
                vAllowanceCharge = New clsAllowanceCharge
                vAllowanceCharge.ChargeIndicator = "false"
                vAllowanceCharge.AllowanceChargeReason = "discount"
                vAllowanceCharge.AllowanceTotalAmount = fTotalDis
                vAllowanceCharge.TaxCategory = "standard"
                vAllowanceCharge.Percent = 0
                vAllowanceCharge.TaxSchemeID = "VAT"
                .AllowanceChargeList(0) = vAllowanceCharge
            End If

            .ChargeTotalAmount = "0.00000"

            'Summation
            .AllowanceTotalAmount = Format(Val(fTotalDis), "0.00000") 'Summation of all allowance amounts
            .LineExtensionAmount = Format(Val(LineAmount), "0.00000") 'Summation of all line total amounts (qty*price)

            .TaxExclusiveAmount = Format(Val(.LineExtensionAmount) + Val(.ChargeTotalAmount) - Val(.AllowanceTotalAmount), "0.00000")
            .TaxInclusiveAmount = Format(pTaxInclusiveAmount, "0.00000")
            .PrepaidAmount = 0 'Paid after invoice issuance


            .PayableAmount = Format(Val(.TaxInclusiveAmount) - Val(.PrepaidAmount), "0.00000")
            If vIndex <> -1 Then
                .TaxCategoryList(vIndex).TaxableAmount = .TaxCategoryList(vIndex).TaxableAmount

                'subtract a fixed amount
                .TaxCategoryList(vIndex).TaxAmount = Format((Val(.TaxCategoryList(vIndex).TaxAmount)) + (Val(pTaxTotalAmount) - pSubAmount), "0.00000")
            End If

            'Invoice lines

            .LineCount = vLineIdx + 1
            .LineCount = 1

            'Add a line item
            i = 0
            vInvLine = New clsInvLine
            vInvLine.ID = i + 1

            vInvLine.itemName = "Service"
            vInvLine.Qty = Format(1, "0.00000")
            vInvLine.Unit = "PCE"
            If invTypeICV = 2 Then
                vInvLine.total = Format((100), "0.00000")
            Else
                vInvLine.total = Format((100), "0.00000")
            End If
            vInvLine.CurrID = vTaxCur
            vInvLine.TaxAmount = Format(15, "0.00000")
            vInvLine.Disc = Format(0, "0.00000")
            If invTypeICV = 2 Then
                vInvLine.Amount = Format(115, "0.00000")
            Else
                vInvLine.Amount = Format(115, "0.00000")
            End If

            vInvLine.TaxCategory = "Standard"

            vInvLine.Percent = 15

            vInvLine.TaxSchemeID = "VAT"
            vInvLine.Price = Format((100), "0.00000")
            If Val(vInvLine.Disc) <> 0 Then
                vInvLine.ChargeIndicator = "false"

            End If

            .InvLine(i) = vInvLine

            i += 1


            .Buyer = clsBuyer

            .Seller = clsSeller

            .ICVUUID = ICVID
            .PIH = "NWZlY2ViNjZmZmM4NmYzOGQ5NTI3ODZjNmQ2OTZjNzljMmRiYzIzOWRkNGU5MWI0NjcyOWQ3M2EyN2ZiNTdlOQ=="

        End With

        Dim bill As New ComClassBILL
        Dim result As InvoiceModel = New InvoiceModel
        ' Passing True and an empty second argument selects how ComClassBILL writes the result to
        ' tempFilePathA.
        result = bill.GenerateSignedXML(vInv, "", tempFilePathA, True)
        If result.invoice <> "" Then
            Return tempFilePathA
        Else
            Return ""
        End If


    End Function
    ''' <summary>
    ''' The csr argument only guards against "". What gets parsed is always the PEM file at
    ''' ftaxpayer. Only IOException is caught, so a missing subject field, extension or dictionary
    ''' key raises to the caller.
    ''' </summary>
    Public Sub DecodeCSR(csr As String)
        If csr = "" Then
            Exit Sub
        End If
        Try
            Dim file As New IO.StreamReader(ftaxpayer)
            Dim reader As New Org.BouncyCastle.OpenSsl.PemReader(file)
            Dim obj As Object = reader.ReadObject()
            Dim request As Org.BouncyCastle.Pkcs.Pkcs10CertificationRequest = obj
            Dim subject As Org.BouncyCastle.Asn1.X509.X509Name = request.GetCertificationRequestInfo.Subject
            ' GetValueList(...)(0) throws when the subject has no value for that attribute.
            vCSR.C = CStr(subject.GetValueList(Org.BouncyCastle.Asn1.X509.X509Name.C)(0))
            vCSR.CN = CStr(subject.GetValueList(Org.BouncyCastle.Asn1.X509.X509Name.CN)(0))
            vCSR.O = CStr(subject.GetValueList(Org.BouncyCastle.Asn1.X509.X509Name.O)(0))
            vCSR.OU = CStr(subject.GetValueList(Org.BouncyCastle.Asn1.X509.X509Name.OU)(0))

            ' 1.2.840.113549.1.9.14 is the PKCS#9 extensionRequest attribute. First throws if the
            ' request has none.
            Dim extensionRequest = request.GetCertificationRequestInfo().Attributes.OfType(Of Org.BouncyCastle.Asn1.DerSequence)().First(Function(o) (o.OfType(Of Org.BouncyCastle.Asn1.DerObjectIdentifier)()).Any(Function(oo) oo.Id = "1.2.840.113549.1.9.14"))
            Dim extensions = extensionRequest.OfType(Of Org.BouncyCastle.Asn1.DerSet)().First()
            ' Searches the first sequence of the extension set for the subjectAltName OID and
            ' takes the octet string beside it, which holds the DER-encoded GeneralNames.
            Dim subjectAlternateName As Org.BouncyCastle.Asn1.DerOctetString = GetAsn1ObjectRecursive(Of Org.BouncyCastle.Asn1.DerOctetString)(extensions.OfType(Of Org.BouncyCastle.Asn1.DerSequence)().First(), OID_Req_SubjectAlternativeName)
            Dim generalNames As Org.BouncyCastle.Asn1.X509.GeneralNames = Org.BouncyCastle.Asn1.X509.GeneralNames.GetInstance(Org.BouncyCastle.Asn1.Asn1Object.FromByteArray(subjectAlternateName.GetOctets))
            Dim directoryName = generalNames.GetNames()

            Dim titleSeq As Org.BouncyCastle.Asn1.DerOctetString = GetAsn1ObjectRecursive(Of Org.BouncyCastle.Asn1.DerOctetString)(extensions.OfType(Of Org.BouncyCastle.Asn1.DerSequence)().First(), OID_Req_Title)
            Dim title As Org.BouncyCastle.Asn1.Asn1Object = Org.BouncyCastle.Asn1.Asn1Object.FromByteArray(titleSeq.GetOctets())
            Dim titleStr As String = title.ToString()
            ' Only "1000", "2000" and "3000" set PlatformType.
            Select Case titleStr
                Case "1000"
                    PlatformType = cPlatformType.Core
                Case "2000"
                    PlatformType = cPlatformType.dev
                Case "3000"
                    PlatformType = cPlatformType.Test
            End Select

            ' Splits the first alt name on commas, then on equals signs. For example, "UID=A,T=B"
            ' gives the keys UID and T. A value containing a comma or equals sign, or a repeated
            ' key, makes this throw.
            Dim dic = directoryName(0).Name.ToString().Split(","c).Select(Function(kvp) kvp.Split("="c)).ToDictionary(Function(kvp) kvp(0), Function(kvp) kvp(1))
            vCSR.BusinessCategory = dic(OID_Sub_BusinessCategory).ToString()
            vCSR.OrganizationIdentifier = dic(OID_Sub_OrganizationIdentifier).ToString()
            vCSR.T = dic("T").ToString()
            vCSR.Address = dic(OID_Sub_UID4).ToString()
            vCSR.SerialNumber = dic(OID_Sub_SurName).ToString()

            file.Close()
        Catch ex As IO.IOException
            Console.WriteLine(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Depth-first search. If the sequence itself contains the OID, it returns the first element of
    ''' type T in that same sequence. Otherwise it tries each nested sequence in order and returns
    ''' Nothing when none matches.
    ''' </summary>
    Public Function GetAsn1ObjectRecursive(Of T As Org.BouncyCastle.Asn1.Asn1Object)(sequence As Org.BouncyCastle.Asn1.DerSequence, id As String) As T
        If sequence.OfType(Of Org.BouncyCastle.Asn1.DerObjectIdentifier).Any(Function(o As Org.BouncyCastle.Asn1.DerObjectIdentifier) o.Id = id) Then
            Return sequence.OfType(Of T).First()
        End If
        For Each subsequence In sequence.OfType(Of Org.BouncyCastle.Asn1.DerSequence)()
            Dim result As T = GetAsn1ObjectRecursive(Of T)(subsequence, id)
            If Not IsNothing(result) Then
                Return result
            End If
        Next
        Return Nothing
    End Function
    Public Class InfoModel
        Public Property message As String

    End Class
    Public Class ReportingResultsModel
        Public Property reportingStatus As String
        Public Property validationResults As validationResultsModel
    End Class

    Public Class validationResultsModel
        Public Property status As String
        Public Property warningMessages As List(Of MessageModel)
        Public Property errorMessages As List(Of MessageModel)
    End Class
    Public Class MessageModel
        Public Property type As String
        Public Property category As String
        Public Property code As String
        Public Property message As String

        Public Property status As String
    End Class
    ''' <summary>
    ''' Length is an Integer here, but EncodeTLVToBase64 writes it as a single byte.
    ''' </summary>
    Public Class TLVElement
        Public Property Tag As Byte
        Public Property Length As Integer
        Public Property Value As Byte()
    End Class

#Region "Encrypt/Decrypt"
    ''' <summary>
    ''' Encodes the text as UTF-16, encrypts it with Rijndael using a key and IV derived from the
    ''' module key, and returns Base64.
    ''' </summary>
    Public Function Encrypt(text As String) As String

        Dim algorithm As New Security.Cryptography.RijndaelManaged
        Dim plainBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(text)
        Dim deriveBytes As New System.Security.Cryptography.Rfc2898DeriveBytes(key, New Byte() {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8})
        ' The 32-byte key and then the 16-byte IV are drawn from one derivation stream. Decrypt
        ' must draw them in the same order and sizes to get the same values.
        algorithm.Key = deriveBytes.GetBytes(32)
        algorithm.IV = deriveBytes.GetBytes(16)
        Dim ms As New System.IO.MemoryStream
        Dim cs As New Security.Cryptography.CryptoStream(ms, algorithm.CreateEncryptor, Security.Cryptography.CryptoStreamMode.Write)
        cs.Write(plainBytes, 0, plainBytes.Length)
        cs.Close()
        Return System.Convert.ToBase64String(ms.ToArray)
    End Function
    ''' <summary>
    ''' Reverses Encrypt: Base64 to bytes, then decryption with the same derived key and IV, then
    ''' UTF-16 decoding.
    ''' </summary>
    Public Function Decrypt(cipherText As String) As String
        ' No error escapes. Failing statements are skipped, so bad input yields an empty string,
        ' part of a string, or Nothing instead of an exception.
        On Error Resume Next
        Dim algorithm As New Security.Cryptography.RijndaelManaged
        Dim cipherBytes As Byte() = System.Convert.FromBase64String(cipherText)
        Dim deriveBytes As New System.Security.Cryptography.Rfc2898DeriveBytes(key, New Byte() {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8})
        algorithm.Key = deriveBytes.GetBytes(32)
        algorithm.IV = deriveBytes.GetBytes(16)
        Dim ms As New System.IO.MemoryStream(cipherBytes)
        Dim cs As New Security.Cryptography.CryptoStream(ms, algorithm.CreateDecryptor, Security.Cryptography.CryptoStreamMode.Read)
        ' The ciphertext length is an upper bound for the plaintext, and len trims the result to
        ' the bytes actually read.
        Dim plainBytes(cipherBytes.Length - 1) As Byte
        Dim len As Integer = cs.Read(plainBytes, 0, plainBytes.Length)
        ms.Close()
        cs.Close()
        Return System.Text.Encoding.Unicode.GetString(plainBytes, 0, len)
    End Function
#End Region
    Public Function TextToByteArray(text As String) As Byte()
        Return Encoding.UTF8.GetBytes(text)
    End Function
#Region "Send XML"
    ''' <summary>
    ''' Adds the row on the caller's thread, then starts one new thread per call to send it, so the
    ''' method returns before the send finishes. xmlSign is expected to start with the file name
    ''' followed by ";".
    ''' </summary>
    Sub addXmlforSend(ID As String, ByRef xmlSign As String, sPathXML As String)

        Dim row As DataRow
        row = tblXML.NewRow
        row("InvoiceNo") = ID
        row("xmlSign") = xmlSign
        row("path") = sPathXML
        row.EndEdit()
        tblXML.Rows.Add(row)
        ' The lambda captures this row, and the worker writes its status column when done.
        Dim Trd As New Threading.Thread(Sub() SendXML(row))

        Trd.Start()
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value stays inside its SQL literal. For example, a'b becomes
    ''' a''b.
    ''' </summary>
    Private Function SqlQuote(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Submits the file named in a queued row and records the outcome. A recognised subType updates
    ''' tblInvoices with Updated 'Y' on success or 'e' otherwise. The row's status receives
    ''' reportingStatus, or "Invalid Invoice" after any error.
    ''' </summary>
    Private Sub SendXML(row As DataRow)

        Dim invoiceNo As String
        Dim i As Integer
        Dim vreportingResultsModel As New Global.zatcaSDK.ReportingResultsModel
        Dim sPath As String
        Dim sInv As String
        Dim validationResultsJson As String
        Dim xmlSign As String
        Dim vComClassBILL As New ComClassBILL
        On Error GoTo ErrHDL
        invoiceNo = row("InvoiceNo").ToString
        xmlSign = row("xmlSign").ToString
        sPath = row("path").ToString
        ' Example: xmlSign "inv1.xml;rest" with path "out\" gives "out\inv1.xml". Without a ";",
        ' or with nothing before it, the sub exits and leaves status unset.
        i = InStr(xmlSign, ";", vbBinaryCompare)
        If i > 0 Then
            sInv = Left(xmlSign, i - 1)
        Else
            Exit Sub
        End If
        If sInv = "" Then
            Exit Sub
        End If
        xmlSign = sPath & sInv

        ' Credentials are loaded from fPModel before every submission.
        vComClassBILL.GetSecret_PCSID(fPModel, "")

        vreportingResultsModel = vComClassBILL.SendInv(xmlSign, "")

        If vreportingResultsModel IsNot Nothing Then
            validationResultsJson = vComClassBILL.SerializeObject(vreportingResultsModel.validationResults)
            ' Any subType other than these four values skips the database update, and only the row
            ' status is set.
            Select Case vreportingResultsModel.subType
                Case "simplified", "02"
                    ' For simplified invoices, a status other than "reporting" is judged by
                    ' clearanceStatus, and otherwise by reportingStatus.
                    If vreportingResultsModel.status <> "reporting" Then
                        If UCase(vreportingResultsModel.clearanceStatus) = "CLEARED" Or UCase(vreportingResultsModel.clearanceStatus) = "REPORTED" Then 'VALID INV
                            ' When an invoice hash comes back, it is stored in signDoc and the
                            ' earlier send fields are cleared together with the status update.
                            If vreportingResultsModel.invoiceHash = "" Then
                                dbConn.Execute("update tblInvoices set ValRes='" & vComClassBILL.EncodeBase64c(validationResultsJson) & "',StatusCode='" & SqlQuote(vreportingResultsModel.clearanceStatus) & "',StatusTime='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',updated='Y',XmlStat='" & SqlQuote(vreportingResultsModel.invoiceType) & "' Where ID='" & SqlQuote(invoiceNo) & "'")
                            Else
                                dbConn.Execute("update tblInvoices set signDoc='" & SqlQuote(vreportingResultsModel.invoiceHash) & "', base64Sent='',InvSent='',ZatResponseSt='',SignRes='',SignResSTime='',ValRes='" & vComClassBILL.EncodeBase64c(validationResultsJson) & "',StatusCode='" & SqlQuote(vreportingResultsModel.clearanceStatus) & "',StatusTime='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',updated='Y',XmlStat='" & SqlQuote(vreportingResultsModel.invoiceType) & "' Where ID='" & SqlQuote(invoiceNo) & "'")
                            End If

                        Else
                            ' The failure text is "Valid invoice" followed by the status with CRLF
                            ' removed and then ":", Base64-encoded into ValRes.
                            dbConn.Execute("update tblInvoices set ValRes='" & vComClassBILL.EncodeBase64c("Valid invoice" & Replace(vreportingResultsModel.status, vbCrLf, "") & ":") & "',Updated='e',XmlStat='" & SqlQuote(vreportingResultsModel.invoiceType) & "' Where ID='" & SqlQuote(invoiceNo) & "'")
                        End If
                    Else
                        If UCase(vreportingResultsModel.reportingStatus) = "REPORTED" Or UCase(vreportingResultsModel.reportingStatus) = "REPORTED" Then 'VALID INV
                            dbConn.Execute("update tblInvoices set ValRes='" & vComClassBILL.EncodeBase64c(validationResultsJson) & "',StatusCode='" & SqlQuote(vreportingResultsModel.reportingStatus) & "',StatusTime='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',updated='Y',XmlStat='" & SqlQuote(vreportingResultsModel.invoiceType) & "' Where ID='" & SqlQuote(invoiceNo) & "'")
                        Else
                            dbConn.Execute("update tblInvoices set ValRes='" & vComClassBILL.EncodeBase64c("Valid invoice" & Replace(vreportingResultsModel.status, vbCrLf, "") & ":") & "',Updated='e',XmlStat='" & SqlQuote(vreportingResultsModel.invoiceType) & "' Where ID='" & SqlQuote(invoiceNo) & "'")
                        End If
                    End If
                ' Standard invoices count as accepted if either reportingStatus is REPORTED or
                ' clearanceStatus is CLEARED.
                Case "standard", "01"
                    If UCase(vreportingResultsModel.reportingStatus) = "REPORTED" Or UCase(vreportingResultsModel.clearanceStatus) = "CLEARED" Then 'VALID INV
                        dbConn.Execute("update tblInvoices set ValRes='" & vComClassBILL.EncodeBase64c(validationResultsJson) & "',StatusCode='" & SqlQuote(vreportingResultsModel.reportingStatus) & "',StatusTime='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',updated='Y',XmlStat='" & SqlQuote(vreportingResultsModel.invoiceType) & "' Where ID='" & SqlQuote(invoiceNo) & "'")
                    Else
                        dbConn.Execute("update tblInvoices set ValRes='" & vComClassBILL.EncodeBase64c("Valid invoice" & Replace(vreportingResultsModel.status, vbCrLf, "") & ":") & "',Updated='e',XmlStat='" & SqlQuote(vreportingResultsModel.invoiceType) & "' Where ID='" & SqlQuote(invoiceNo) & "'")
                    End If
            End Select
        Else
            ' Nothing was sent (SendInv refused): the queue says so.
            vreportingResultsModel = New Global.zatcaSDK.ReportingResultsModel
            vreportingResultsModel.reportingStatus = "NOT_REPORTED"
        End If

        ' Under On Error GoTo, any error here, including a Nothing reportingStatus, jumps to
        ' ErrHDL, which writes "Invalid Invoice" instead.
        row("status") = vreportingResultsModel.reportingStatus.ToString
        row.EndEdit()
        Exit Sub
' Reached from any error after On Error GoTo. Database updates already executed stay in place.
ErrHDL:
        vreportingResultsModel.reportingStatus = "Invalid Invoice"
        row("status") = vreportingResultsModel.reportingStatus.ToString
        row.EndEdit()
    End Sub
#End Region
#Region "Get Certificates info"
    ''' <summary>
    ''' Returns the first O value from the subject of the PEM request at ftaxpayer. An IOException
    ''' shows a message box and returns "". Other errors, such as a file with no request or no O
    ''' field, raise to the caller.
    ''' </summary>
    Public Function fGetOrganizationName() As String
        Try
            Dim file As New IO.StreamReader(ftaxpayer)
            Dim reader As New Org.BouncyCastle.OpenSsl.PemReader(file)
            Dim obj As Object = reader.ReadObject()
            Dim request As Org.BouncyCastle.Pkcs.Pkcs10CertificationRequest = obj
            Dim subject As Org.BouncyCastle.Asn1.X509.X509Name = request.GetCertificationRequestInfo.Subject
            ' GetValueList(...)(0) throws if the subject has no organization value.
            fGetOrganizationName = subject.GetValueList(Org.BouncyCastle.Asn1.X509.X509Name.O)(0)
            file.Close()

        Catch ex As IO.IOException
            MsgBox("Tax Payer certificate file error " & ex.Message)
            fGetOrganizationName = ""
        End Try
    End Function

#End Region
#End Region
End Module
