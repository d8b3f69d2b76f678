Imports ReturnForm52B

''' <summary>
''' Certificates and user type: the window's Load fills the certificate lists from the store,
''' a certificate registers with the service, and a signed upload carries it.
''' </summary>
Public Class CertificateTests

    ''' <summary>A new self-signed certificate, made by openssl, in the CurrentUser "My" store, where CAPICOM reads.</summary>
    Private Shared Function StoredCertificate() As X509Certificate2
        ' A unique temporary base name: the key and certificate go to it with ".key" and ".cer",
        ' and the GUID's first eight hex digits make each subject name (CN=Dealer plus those
        ' digits) differ between calls.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' -nodes leaves the private key unencrypted so no passphrase is asked; DER output is a
        ' form X509Certificate2 loads straight from the file.
        Dim openssl As Process = Process.Start(New ProcessStartInfo("openssl", "req -x509 -newkey rsa:2048 -nodes -days 365 -outform DER -keyout " & file & ".key -out " & file & ".cer -subj /CN=Dealer" & Path.GetFileName(file).Substring(0, 8)) With {.UseShellExecute = False, .RedirectStandardError = True})
        ' The redirected error stream is read to its end before waiting, so a full pipe cannot
        ' keep openssl from exiting.
        openssl.StandardError.ReadToEnd()
        openssl.WaitForExit()
        Dim certificate As New X509Certificate2(file & ".cer")
        Using store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            store.Open(OpenFlags.ReadWrite)
            ' Only the public certificate from the .cer file is added; the key stays in the
            ' temporary file.
            store.Add(certificate)
        End Using
        Return certificate
    End Function

    Private Shared Function ItemOf(ByVal List As ComboBox, ByVal Certificate As X509Certificate2) As Integer
        For i As Integer = 0 To List.Items.Count - 1
            ' List items are matched by a Value of serial number, a comma and thumbprint; no match
            ' gives -1, which leaves the list with nothing selected.
            If CType(List.Items(i), ListItem).Value = Certificate.SerialNumber & "," & Certificate.Thumbprint Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Fills the upload fields with the chosen certificate and presses Upload, returning the window
    ''' still open so the caller can read its receipt labels and then dispose it.
    ''' </summary>
    Private Shared Function SignedUpload(ByVal XmlFolder As String, ByVal Certificate As X509Certificate2) As MenuPage
        Dim form As New MenuPage()
        form.Show()
        form.CheckBox1.Checked = True
        form.CMBNew_DigiSign.SelectedIndex = ItemOf(form.CMBNew_DigiSign, Certificate)
        form.txtPwd.Text = Password
        form.txtPan.Text = "ABCDE1234F"
        form.txtXml.Text = XmlFolder
        Press(form.btnUpload)
        Return form
    End Function

    <Fact>
    Public Sub RegisteredCertificateSignsUploadsAndAnUnregisteredOneIsRefused()
        Dim data As String = Reset()
        Dim registered As X509Certificate2 = StoredCertificate()
        ' This one is put in the store but never registered with the service, so its signed upload
        ' must be refused.
        Dim unregistered As X509Certificate2 = StoredCertificate()
        Using form As New MenuPage()
            form.Show()
            Dim list As ComboBox = Control(Of ComboBox)(form, "ComboBox4")
            ' Item 0 is the "Select" entry, so certificates start at index 1.
            Assert.Equal("Select", CType(list.Items(0), ListItem).Text)
            list.SelectedIndex = ItemOf(list, registered)
            Assert.Equal(registered.Thumbprint, form.Label49.Text)
            Assert.Equal(registered.GetNameInfo(X509NameType.SimpleName, False), form.Label39.Text)
            form.txt_tindr.Text = Tin
            form.txtDCPwd.Text = Password
            ' The single dialog shown is the service's reply to RegDigitalSign for a known TIN,
            ' the right password and a new certificate.
            Assert.Equal({"Digital Signature registered successfully for TIN " & Tin & "."}, AnsweringDialogs(Sub() Press(form.btn_registerdc)))
        End Using
        ' The service stores TIN, thumbprint and serial number tab-separated, so thumbprint, tab,
        ' serial number appears in certificates.txt.
        Assert.Contains(registered.Thumbprint & vbTab & registered.SerialNumber, File.ReadAllText(Path.Combine(data, "certificates.txt")))

        Dim xml As String = UploadTests.ValidatedXmlFolder()
        Using form As MenuPage = SignedUpload(xml, unregistered)
            ' A refused upload leaves no receipt number.
            Assert.Equal("", form.lblRcpt.Text)
            Assert.StartsWith("Digital Signature is not registered", form.lblRcptMsg.Text)
        End Using
        Using form As MenuPage = SignedUpload(xml, registered)
            ' A receipt is the date as yyyyMMdd plus a six-digit count, such as 8 digits and
            ' "000001", 14 digits in all.
            Assert.Matches("^\d{14}$", form.lblRcpt.Text)
            Assert.Contains(">> Form LIIB Annexure 4 : SUCCESS", form.lblRcptMsg.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RegistrationWithWrongPasswordIsRefused()
        Reset()
        Dim certificate As X509Certificate2 = StoredCertificate()
        Using form As New MenuPage()
            form.Show()
            Dim list As ComboBox = Control(Of ComboBox)(form, "ComboBox4")
            list.SelectedIndex = ItemOf(list, certificate)
            form.txt_tindr.Text = Tin
            form.txtDCPwd.Text = "wrong"
            ' The hash built from "wrong" differs from that of the dealer's stored password, so
            ' the service answers with its wrong-password message.
            Assert.Equal({"Invalid e-Return Password. Please try again."}, AnsweringDialogs(Sub() Press(form.btn_registerdc)))
        End Using
    End Sub

    <Theory>
    <InlineData("D", "Validate Excel and Create ZIP|Upload ZIP File / File e-Return|Upload Files on Existing Receipt Number|Registration for Digital Signatures", True, False, False)>
    <InlineData("C", "Validate Excel and Create ZIP|Upload Files on Existing Receipt Number|Print Reports|Registration for Digital Signatures", False, True, False)>
    <InlineData("F", "Temporary Receipt/Zero Return|Validate Excel and Create ZIP|Upload Files|Print Reports|Registration for Digital Signatures", False, False, True)>
    Public Sub UserTypeKeepsItsTabsAndGroups(ByVal UserType As String, ByVal Tabs As String, ByVal Dealer As Boolean, ByVal CSC As Boolean, ByVal FC As Boolean)
        Using form As New MenuPage()
            ' Attached before Show, so the user type is set while the window loads rather than
            ' after.
            AddHandler form.Load, Sub() form.SetUserType(UserType)
            form.Show()
            Assert.Equal(Tabs, String.Join("|", form.TabControl1.TabPages.Cast(Of TabPage)().Select(Function(page) page.Text)))
            Assert.True(form.TabControl1.SelectedTab.Visible)
            form.TabControl1.SelectedTab = form.TabPage3
            Assert.Equal({Dealer, CSC, FC}, {form.GroupBoxDealer.Visible, form.GroupBoxCSC.Visible, form.GroupBoxFC.Visible})
            ' The report groups are only checked for user types whose tabs still include TabPage6.
            If form.TabControl1.TabPages.Contains(form.TabPage6) Then
                form.TabControl1.SelectedTab = form.TabPage6
                Assert.Equal({CSC, FC}, {form.GroupBoxCSCRPT.Visible, form.GroupBoxFCRPT.Visible})
            End If
        End Using
    End Sub

End Class
