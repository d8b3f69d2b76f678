' Stand-in for the tax department's e-return web service (UploadXMLFile_Form52.asmx), which
' can't be had here: SOAP 1.1 over HttpListener on a loopback port, answering the program's
' proxy FileUpload.UploadXMLFile_Form52. It keeps its data in a folder:
'   dealers.txt       the registered dealers, a line each: TIN, a tab, e-Return password
'   users.txt         the NSDL/FC users, a line each: user id, a tab, password
'   certificates.txt  the registered certificates, a line each: TIN, thumbprint, serial number,
'                     name, issuer, valid from, valid to, public key algorithm (tab-separated)
'   returns\<receipt number>\  a return received: return.txt (TIN, a tab, assessment year) and
'                     the XML of each sheet received on it, named after the sheet; the NSDL/FC
'                     users fetch its acknowledgement (FC_GetAckReceipt)
' Start: mono EReturnService.exe [--port 8052] [--data ereturn-data] [--tool-version TOOL5.0]
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

Public Class EReturnService

    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const ServiceNs As String = "http://tempuri.org/"
    Private Const Unregistered As String = "Dealer TIN is not registered for e-Return filing."
    Private Const WrongPassword As String = "Invalid e-Return Password. Please try again."

    Private ReadOnly Listener As New HttpListener()
    Private ReadOnly DataFolder As String
    Private ReadOnly CurrentToolVersion As String

    Public Sub New(ByVal DataFolder As String, Optional ByVal CurrentToolVersion As String = "TOOL5.0")
        Me.DataFolder = DataFolder
        Me.CurrentToolVersion = CurrentToolVersion
        Directory.CreateDirectory(Path.Combine(DataFolder, "returns"))
    End Sub

    Public Shared Sub Main(ByVal Args As String())
        Dim port As String = "8052", data As String = "ereturn-data", version As String = "TOOL5.0"
        For i As Integer = 0 To Args.Length - 2 Step 2
            Select Case Args(i)
                Case "--port" : port = Args(i + 1)
                Case "--data" : data = Args(i + 1)
                Case "--tool-version" : version = Args(i + 1)
            End Select
        Next
        Dim service As New EReturnService(data, version)
        service.Start("http://127.0.0.1:" & port & "/")
        Console.WriteLine("e-return stand-in at http://127.0.0.1:" & port & "/ereturnwebservice/UploadXMLFile_Form52.asmx, data in " & Path.GetFullPath(data))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Listens on the prefix, such as http://127.0.0.1:8052/, and answers one call at a time.</summary>
    Public Sub Start(ByVal Prefix As String)
        Listener.Prefixes.Add(Prefix)
        Listener.Start()
        Dim worker As New Thread(Sub()
                                     While Listener.IsListening
                                         Try
                                             Answer(Listener.GetContext())
                                         Catch ex As HttpListenerException
                                         Catch ex As ObjectDisposedException
                                         End Try
                                     End While
                                 End Sub) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Sub Answer(ByVal Context As HttpListenerContext)
        Dim status As Integer = 200
        Dim body As String
        If Context.Request.HttpMethod <> "POST" Then
            body = "<html><body>e-Return service (stand-in)</body></html>"
            Context.Response.ContentType = "text/html"
        Else
            Context.Response.ContentType = "text/xml; charset=utf-8"
            Dim method As String = "Unknown"
            Try
                Dim request As New XmlDocument()
                request.Load(Context.Request.InputStream)
                Dim callElement As XmlElement = CType(request.GetElementsByTagName("Body", SoapNs)(0), XmlElement).ChildNodes.OfType(Of XmlElement)().First()
                method = callElement.LocalName
                Dim args As New Dictionary(Of String, XmlElement)
                For Each arg As XmlElement In callElement.ChildNodes.OfType(Of XmlElement)()
                    args(arg.LocalName) = arg
                Next
                body = Envelope("<" & method & "Response xmlns=""" & ServiceNs & """><" & method & "Result>" & ResultXml(Invoke(method, args)) & "</" & method & "Result></" & method & "Response>")
            Catch ex As Exception
                status = 500
                body = Envelope("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & Global.System.Security.SecurityElement.Escape(method & ": " & ex.Message) & "</faultstring></soap:Fault>")
            End Try
        End If
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
        Context.Response.StatusCode = status
        Context.Response.ContentLength64 = bytes.Length
        Context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        Context.Response.Close()
    End Sub

    Private Shared Function Envelope(ByVal Content As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SoapNs & """ xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body>" & Content & "</soap:Body></soap:Envelope>"
    End Function

    Private Shared Function ResultXml(ByVal Result As Object) As String
        If TypeOf Result Is Boolean Then Return If(CBool(Result), "true", "false")
        If TypeOf Result Is DataSet Then
            Dim text As New StringWriter()
            CType(Result, DataSet).WriteXmlSchema(text)
            CType(Result, DataSet).WriteXml(text, XmlWriteMode.DiffGram)
            ' The rows are in no namespace, not in the service's, which the Result element sets.
            Return text.ToString().Replace("<?xml version=""1.0"" encoding=""utf-16""?>", "").Replace("<diffgr:diffgram ", "<diffgr:diffgram xmlns="""" ")
        End If
        Return Global.System.Security.SecurityElement.Escape(CStr(Result))
    End Function

    Private Function Invoke(ByVal Method As String, ByVal Args As Dictionary(Of String, XmlElement)) As Object
        Dim arg = Function(name As String) If(Args.ContainsKey(name), Args(name).InnerText, "")
        Select Case Method
            Case "IsUpdatedTool"
                Return arg("ToolVersion") = CurrentToolVersion
            Case "IsRegistered"
                Return Table("dealers.txt").ContainsKey(arg("TinNo"))
            Case "IsExistingReturnForm52"
                For Each receipt As String In Directory.GetDirectories(Path.Combine(DataFolder, "returns"))
                    Dim received As String() = ReturnOf(Path.GetFileName(receipt))
                    If received IsNot Nothing AndAlso received.SequenceEqual({arg("TinNo"), arg("AssessmentYear")}) Then Return Path.GetFileName(receipt) & "~True"
                Next
                Return "~False"
            Case "New_UploadEReturnFile_Form52"
                Dim sheet As XmlElement = SheetOf(Args("XMLDoc"))
                Dim tin As String = FieldOf(sheet, 0)
                Dim refused As String = Refusal(tin, arg("HashValue"), arg("Salt"), False, arg("IsDigitallySigned"), arg("ThumbPrint"), arg("SerialNo"))
                If refused IsNot Nothing Then Return refused
                Dim receipt As String = NewReceipt()
                Dim folder As String = Path.Combine(DataFolder, "returns", receipt)
                Directory.CreateDirectory(folder)
                File.WriteAllText(Path.Combine(folder, "return.txt"), tin & vbTab & FieldOf(sheet, 1))
                Keep(folder, arg("ColumnName"), sheet)
                Return receipt
            Case "New_UploadRemXmlFile_Form52"
                Dim returned As String() = ReturnOf(arg("ReceiptNo"))
                If returned Is Nothing Then Return "Invalid Receipt Number. No return was received on it."
                Dim sheet As XmlElement = SheetOf(Args("XMLDoc"))
                If FieldOf(sheet, 0) <> returned(0) Then Return "Dealer TIN of the sheet differs from that of the return."
                Dim refused As String = Refusal(returned(0), arg("HashValue"), arg("Salt"), UCase(arg("IsValid")) = "TRUE", arg("IsDigitallySigned"), arg("ThumbPrint"), arg("SerialNo"))
                If refused IsNot Nothing Then Return refused
                Keep(Path.Combine(DataFolder, "returns", arg("ReceiptNo")), arg("ColumnName"), sheet)
                ' The main form sent again on an existing receipt is answered with that receipt,
                ' which btnUpload goes on to use for the annexures.
                If arg("ColumnName") = "Form52BMain" Then Return arg("ReceiptNo")
                Return "SUCCESS"
            Case "RegDigitalSign"
                Dim tin As String = arg("TinNo")
                If Not Table("dealers.txt").ContainsKey(tin) Then Return Unregistered
                If Hash(Table("dealers.txt")(tin) & tin, arg("Salt")) <> arg("HashValue") Then Return WrongPassword
                If IsCertificateRegistered(tin, arg("ThumbPrint"), arg("SerialNo")) Then Return "This Digital Signature is already registered for your TIN."
                File.AppendAllText(Path.Combine(DataFolder, "certificates.txt"), String.Join(vbTab, {tin, arg("ThumbPrint"), arg("SerialNo"), arg("CN"), arg("IssuerName"), arg("ValidFrom"), arg("ValidTo"), arg("PublicKey")}) & vbLf)
                Return "Digital Signature registered successfully for TIN " & tin & "."
            Case "FC_GetAckReceipt"
                Dim receipt As New DataSet()
                Dim users As Dictionary(Of String, String) = Table("users.txt")
                Dim returned As String() = ReturnOf(arg("ReceiptNo"))
                If returned Is Nothing OrElse Not users.ContainsKey(arg("UserID")) OrElse Hash(users(arg("UserID")) & arg("UserID"), arg("Salt")) <> arg("HashValue") Then Return receipt
                Dim data As DataTable = receipt.Tables.Add("Data")
                For Each column As String In {"ReceiptNo", "TIN", "AssessmentYear", "Sheet", "Received"}
                    data.Columns.Add(column)
                Next
                For Each sheet As String In Directory.GetFiles(Path.Combine(DataFolder, "returns", arg("ReceiptNo")), "*.xml")
                    data.Rows.Add(arg("ReceiptNo"), returned(0), returned(1), Path.GetFileNameWithoutExtension(sheet), File.GetLastWriteTime(sheet).ToString("dd/MM/yyyy HH:mm:ss"))
                Next
                Return receipt
        End Select
        Throw New ArgumentException("Unknown method.")
    End Function

    ''' <summary>
    ''' Why an upload for the dealer is refused, or Nothing: the dealer must be registered; unless
    ''' the client has already been validated on this return, the hash must be that of the dealer's
    ''' password and TIN, or that of an NSDL/FC user's id and password; a signed upload's
    ''' certificate must be registered for the TIN.
    ''' </summary>
    Private Function Refusal(ByVal Tin As String, ByVal HashValue As String, ByVal Salt As String, ByVal Validated As Boolean, ByVal Signed As String, ByVal ThumbPrint As String, ByVal SerialNo As String) As String
        Dim dealers As Dictionary(Of String, String) = Table("dealers.txt")
        If Not dealers.ContainsKey(Tin) Then Return Unregistered
        If Not Validated AndAlso Hash(dealers(Tin) & Tin, Salt) <> HashValue AndAlso Not Table("users.txt").Any(Function(user) Hash(user.Key & user.Value, Salt) = HashValue) Then Return WrongPassword
        If UCase(Signed) = "TRUE" AndAlso Not IsCertificateRegistered(Tin, ThumbPrint, SerialNo) Then Return "Digital Signature is not registered for your TIN. Please register it first."
        Return Nothing
    End Function

    Private Function IsCertificateRegistered(ByVal Tin As String, ByVal ThumbPrint As String, ByVal SerialNo As String) As Boolean
        Dim file As String = Path.Combine(DataFolder, "certificates.txt")
        If Not IO.File.Exists(file) Then Return False
        Return IO.File.ReadAllLines(file).Select(Function(line) line.Split(CChar(vbTab))).Any(Function(cert) cert.Length > 2 AndAlso cert(0) = Tin AndAlso cert(1) = ThumbPrint AndAlso cert(2) = SerialNo)
    End Function

    ''' <summary>A file of the data folder as key and value, one tab-separated line each.</summary>
    Private Function Table(ByVal Name As String) As Dictionary(Of String, String)
        Dim rows As New Dictionary(Of String, String)
        Dim file As String = Path.Combine(DataFolder, Name)
        If IO.File.Exists(file) Then
            For Each line As String In IO.File.ReadAllLines(file)
                Dim cells As String() = line.Split(CChar(vbTab))
                If cells.Length > 1 Then rows(cells(0).Trim()) = cells(1).Trim()
            Next
        End If
        Return rows
    End Function

    ''' <summary>TIN and assessment year of the return received on that receipt, or Nothing.</summary>
    Private Function ReturnOf(ByVal Receipt As String) As String()
        Dim file As String = Path.Combine(DataFolder, "returns", Path.GetFileName(Receipt), "return.txt")
        If Receipt = "" OrElse Not IO.File.Exists(file) Then Return Nothing
        Return IO.File.ReadAllText(file).Split(CChar(vbTab))
    End Function

    Private Function NewReceipt() As String
        Dim number As Integer = Directory.GetDirectories(Path.Combine(DataFolder, "returns")).Length
        Dim receipt As String
        Do
            number += 1
            receipt = Now.ToString("yyyyMMdd") & number.ToString("000000")
        Loop While Directory.Exists(Path.Combine(DataFolder, "returns", receipt))
        Return receipt
    End Function

    ''' <summary>The sheet's root element, such as Annexure_1, sent as the XMLDoc argument.</summary>
    Private Shared Function SheetOf(ByVal Argument As XmlElement) As XmlElement
        Return Argument.ChildNodes.OfType(Of XmlElement)().First()
    End Function

    ''' <summary>The value of the sheet's first record's field at that index (0 the TIN, 1 the year).</summary>
    Private Shared Function FieldOf(ByVal Sheet As XmlElement, ByVal Index As Integer) As String
        Return CType(Sheet.GetElementsByTagName("Record")(0), XmlElement).ChildNodes.OfType(Of XmlElement)()(Index).InnerText.Trim()
    End Function

    Private Shared Sub Keep(ByVal Folder As String, ByVal SheetName As String, ByVal Sheet As XmlElement)
        File.WriteAllText(Path.Combine(Folder, Path.GetFileName(SheetName) & ".xml"), Sheet.OuterXml)
    End Sub

    ''' <summary>The key as the program builds it: UCase(MD5(LCase(MD5(Secret)) &amp; Salt)), MD5 as hex.</summary>
    Private Shared Function Hash(ByVal Secret As String, ByVal Salt As String) As String
        Return UCase(Md5Hex(LCase(Md5Hex(Secret)) & Salt))
    End Function

    Private Shared Function Md5Hex(ByVal Text As String) As String
        Using md5 As MD5 = MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(Text))).Replace("-", "")
        End Using
    End Function

End Class
