Imports ICSharpCode.SharpZipLib.Zip
Imports Ionic.Zip
Imports System.IO
Imports System.Xml
Imports System.Web.Mail
Imports System.Security.Cryptography
Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Fills the certificate lists of the upload and registration tabs from the certificate store,
    ''' and keeps the tabs of the user type given as the program's first argument (D, C or F).
    ''' </summary>
    Private Sub MenuPage_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Each of the three combos gets its own item array from a separate read of the store.
        ' Index 0 selects the "Select" placeholder, which every handler treats as no choice.
        For Each CertificateList As ComboBox In {CMBNew_DigiSign, CmbPendingDigiSign, ComboBox4}
            CertificateList.DisplayMember = "Text"
            CertificateList.Items.AddRange(GetCertificateItems().ToArray())
            CertificateList.SelectedIndex = 0
        Next
        ' Without an argument no tab is removed. With one, SetUserType trims the window to that
        ' user type.
        If My.Application.CommandLineArgs.Count > 0 Then
            SetUserType(My.Application.CommandLineArgs(0))
        End If
    End Sub

    ''' <summary>
    ''' Under Mono the upload tab's group box is drawn over the controls that stand in front of it
    ''' (the PAN field, the messages, the receipt number); stacking the tab's controls again in
    ''' their own order, when the tab shows and when the receipt labels grow, mends that.
    ''' </summary>
    Private Sub StackUploadTab(ByVal sender As Object, ByVal e As EventArgs) Handles TabPage2.VisibleChanged, lblmsg.SizeChanged, lblRcpt.SizeChanged
        ' Walks the controls from last to first and brings each to the front, so the first control
        ' ends on top and the order is as before. ToList takes a copy, so the loop does not run
        ' over a collection that BringToFront is reordering.
        For Each Stacked As Control In TabPage2.Controls.Cast(Of Control)().Reverse().ToList()
            Stacked.BringToFront()
        Next
    End Sub

    ''' <summary>
    ''' "F" drops TabPage2, renames TabPage3 for plain uploads and hides the dealer and CSC boxes.
    ''' "C" drops TabPage2 and TabPage7 and hides the dealer and FC boxes. "D" drops TabPage6 and
    ''' TabPage7 and hides the CSC and FC boxes. The comparison is case-sensitive, so "f" or any
    ''' other value changes no tab.
    ''' </summary>
    Friend Sub SetUserType(ByVal UserType As String)
        If UserType = "F" Then
            Me.TabControl1.TabPages.Remove(Me.TabPage2)
            Me.TabPage3.Text = "Upload Files"
            Me.Label24.Text = "              Upload Files"
            Me.Label24.TextAlign = Drawing.ContentAlignment.MiddleCenter
            Me.GroupBoxDealer.Visible = False
            Me.GroupBoxCSC.Visible = False
            Me.GroupBoxCSCRPT.Visible = False
            Me.Label18.Text = "Please enter Temporary Receipt Number :"
        ElseIf UserType = "C" Then
            Me.TabControl1.TabPages.Remove(Me.TabPage2)
            Me.TabControl1.TabPages.Remove(Me.TabPage7)
            Me.GroupBoxDealer.Visible = False
            Me.GroupBoxFC.Visible = False
            Me.GroupBoxFCRPT.Visible = False
        ElseIf UserType = "D" Then
            Me.TabControl1.TabPages.Remove(Me.TabPage6)
            Me.TabControl1.TabPages.Remove(Me.TabPage7)
            Me.GroupBoxCSC.Visible = False
            Me.GroupBoxFC.Visible = False
        End If
        ' Under Mono the page selected in place of a removed one is not shown by itself.
        Me.TabControl1.SelectedTab.Show()
    End Sub
    ''' <summary>
    ''' Checks the inputs, looks up the certificate if signing is on and checks the tool version. It
    ''' then uploads the main form first to get a receipt number, and after that uploads every known
    ''' annexure file against that receipt. Each outcome is appended to lblRcptMsg.
    ''' </summary>
    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        ' Trim makes blank input count as empty. Only the first missing field, in the order
        ' password, PAN, folder, is reported.
        If Len(Trim(txtPwd.Text)) = 0 Then
            MsgBox("Please Enter e-Return Password")
        ElseIf Len(Trim(txtPan.Text)) = 0 Then
            MsgBox("Please Enter PAN Number")
        ElseIf Len(Trim(txtXml.Text)) = 0 Then
            MsgBox("Please Select XML Folder")
        Else
            Dim DigiSign As Boolean
            Dim SerialNumber As String
            Dim thumbprint As String
            Dim AlgoName As String
            Dim validFrom As DateTime
            Dim validto As DateTime
            Dim CurrName As String = String.Empty
            Dim SimpleName As String = String.Empty
            Dim IssueName As String

            ' When signing is off, thumbprint and SerialNumber stay Nothing and SimpleName stays
            ' empty, and they go to the service that way with DigiSign False.
            If Me.CheckBox1.Checked = True Then
                DigiSign = True
                If CMBNew_DigiSign.SelectedIndex <> 0 Then
                    Dim SelCerts As Object = New List(Of ListItem)
                    Dim certPrv As New CAPICOM.Certificate
                    Dim store As New CAPICOM.Store()
                    Dim SignCerts As Object = New List(Of ListItem)
                    SelCerts.Add(New ListItem(0, "Select"))
                    store.Open(CAPICOM.CAPICOM_STORE_LOCATION.CAPICOM_CURRENT_USER_STORE, "My", CAPICOM.CAPICOM_STORE_OPEN_MODE.CAPICOM_STORE_OPEN_READ_ONLY)
                    Dim oCert As CAPICOM.Certificate
                    For Each oCert In store.Certificates
                        certPrv = oCert
                        CurrName = oCert.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME)
                        ' The same two-part match as the registration tab uses. When no
                        ' certificate matches, the signing details stay unset while DigiSign is
                        ' still True.
                        If Trim(Me.CMBNew_DigiSign.SelectedItem.text) = Trim(CurrName) And Trim(Me.CMBNew_DigiSign.SelectedItem.value) = (oCert.SerialNumber + "," + oCert.Thumbprint.ToString) Then
                            validFrom = CDate(oCert.ValidFromDate.ToString())
                            validto = CDate(oCert.ValidToDate.ToString())
                            thumbprint = oCert.Thumbprint.ToString
                            SerialNumber = oCert.SerialNumber
                            IssueName = oCert.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_ISSUER_DNS_NAME)
                            AlgoName = oCert.PublicKey.Algorithm.FriendlyName
                            SimpleName = oCert.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME)

                        End If
                    Next
                    store.Close()
                Else
                    MsgBox("Please Select Digital Certificate")
                    Exit Sub
                End If
            Else
                DigiSign = False
            End If

            ' If the service says the tool is out of date, answering No aborts before any file is
            ' read. Yes carries on with this version.
            If FileUploadRef.IsUpdatedTool("LOADFORM52BXMLFILE", ToolVersion) = False Then
                If MsgBox("New Version of Tool is available.This version of Tool may not be supported for Existing Returns." & vbCrLf & "Click YES to continue with this version and NO to abort.", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Me.lblRcptMsg.Text = "File Upload has been Aborted."
                    Exit Sub
                End If
            End If

            ' Cleared once here, because every later step appends to this label.
            Me.lblRcptMsg.Text = ""
            Dim ReturnResult As String = String.Empty
            Dim Hashvalue As String
            Dim salt As String


            ' The integer salt becomes six-digit text. This one salt and the hash built from it
            ' serve the main-form upload of this click.
            salt = RandomNumber(100000, 999999)
            Dim xmlFolder As New DirectoryInfo(Trim(txtXml.Text))

            Dim Files() As IO.FileInfo

            ' Only .xml files directly inside the folder are taken. Subfolders are not searched.
            Files = xmlFolder.GetFiles("*.xml")

            Dim file As IO.FileInfo
            Dim xmlDoc As XmlDocument

            'Upload Main File Form 52B
            Me.lblmsg.Text = String.Empty
            ' First pass: only the main form is handled, because the annexure pass below uploads
            ' against the receipt number it puts in lblRcpt. File names are compared upper-cased,
            ' so their case does not matter.
            For Each file In Files
                xmlDoc = New XmlDocument()
                If UCase(file.Name) = "FORM52BMAINFORM.XML" Then
                    xmlDoc.Load(file.FullName)
                    Dim root As XmlElement = xmlDoc.DocumentElement
                    Dim nodeRecs As XmlNodeList = root.GetElementsByTagName("Record")
                    Dim PAN As String
                    ' The PAN is the trimmed text of the first child of the first Record element,
                    ' and the second child is passed as the assessment year. The file therefore
                    ' needs at least one Record with two children.
                    PAN = nodeRecs(0).ChildNodes(0).InnerText.Trim
                    ' The hash uses the PAN from the XML, while the typed PAN travels separately
                    ' as PanNo. Password "pw", PAN "P1" and salt "123456" hash "pw" plus "P1",
                    ' lower-case that hex, append "123456" and hash again.
                    Hashvalue = UCase(GetMD5Hash(LCase(GetMD5Hash(Me.txtPwd.Text + PAN)) + salt))

                    ' An unregistered PAN stops the whole click before anything is uploaded.
                    If FileUploadRef.IsRegistered(PAN) = False Then
                        Me.lblRcptMsg.Text = "You are a New User.Please visit http://etax.example and register in e-Return Filing." + vbNewLine
                        Exit Sub
                    End If

                    Dim ExistingReturn As String
                    ExistingReturn = FileUploadRef.IsExistingReturnForm52(nodeRecs(0).ChildNodes(0).InnerText.Trim, nodeRecs(0).ChildNodes(1).InnerText.Trim, "Form52")

                    ' A reply "R9~True" gives words(0) = "R9", the existing receipt, and words(1)
                    ' = "True". A reply with no "~" has no second part, and GetValue(1) throws.
                    Dim words As Array = ExistingReturn.Split("~")
                    If Trim(words.GetValue(1)) = "False" Then
                        ReturnResult = FileUploadRef.New_UploadEReturnFile_Form52(xmlDoc, salt, Hashvalue, ToolVersion, Trim(Me.txtPan.Text), "LOADFORM52BXMLFILE", "Form52BMain", DigiSign, thumbprint, SimpleName, SerialNumber)
                    ElseIf Trim(words.GetValue(1)) = "True" Then
                        ' Yes uploads onto the receipt found and shows it at once in lblRcpt. No
                        ' asks for a new receipt.
                        If MsgBox("Receipt Number " + Trim(words.GetValue(0)) + " already exist for this period." + vbNewLine + vbNewLine + "Click YES to Upload return on Existing Receipt Number " + vbNewLine + "Click No to Upload Return on New Receipt Number", MsgBoxStyle.YesNo, "Previous Receipt Found.") = MsgBoxResult.Yes Then
                            Me.lblRcpt.Text = Trim(words.GetValue(0))
                            ReturnResult = FileUploadRef.New_UploadRemXmlFile_Form52(xmlDoc, Trim(Me.lblRcpt.Text), "LOADFORM52BXMLFILE", "Form52BMain", ToolVersion, Hashvalue, salt, IsValid, DigiSign, thumbprint, SimpleName, SerialNumber)
                        Else
                            ReturnResult = FileUploadRef.New_UploadEReturnFile_Form52(xmlDoc, salt, Hashvalue, ToolVersion, Trim(Me.txtPan.Text), "LOADFORM52BXMLFILE", "Form52BMain", DigiSign, thumbprint, SimpleName, SerialNumber)
                        End If
                        ' Only the existing-receipt branch adds this line. The success or failure
                        ' line below is added for every branch.
                        Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + ">> Form-52B Main Form : " + ReturnResult + vbNewLine
                    Else
                        ReturnResult = FileUploadRef.New_UploadEReturnFile_Form52(xmlDoc, salt, Hashvalue, ToolVersion, Trim(Me.txtPan.Text), "LOADFORM52BXMLFILE", "Form52BMain", DigiSign, thumbprint, SimpleName, SerialNumber)
                    End If

                    ' Fewer than 15 characters is taken as the receipt number. A 14-digit receipt,
                    ' the length the report tab demands, passes. A reply of 15 or more characters
                    ' is shown as an error and ends the click before any annexure is sent.
                    If ReturnResult.Length < 15 Then
                        Me.lblmsg.Visible = True
                        Me.lblmsg.Text = "Please note down your Receipt Number for any Future References "
                        Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + ">> Main Form : Success" + vbNewLine
                        Me.lblRcpt.Text = Trim(ReturnResult)
                        ' IsValid stays True for the rest of the form's life. Only the label is
                        ' reset at the end.
                        IsValid = True
                        Me.lblIsValid.Text = "True"
                    Else
                        ' On failure the annexures are skipped, and lblIsValid keeps whatever it
                        ' held before.
                        Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + Trim(ReturnResult) + vbNewLine
                        Exit Sub
                    End If

                End If
            Next

            ' Second pass: each file is checked against every known name, and other .xml files are
            ' ignored. Uploads run in the order GetFiles returned the files, not in annexure
            ' order. Each one uses lblRcpt as the receipt number, so a folder without a main form
            ' sends whatever text lblRcpt already held.
            For Each file In Files
                If UCase(file.Name) = "FORM52BANNEXURE1.XML" Then
                    Dim MsgStr2 As String
                    MsgStr2 = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    ' UploadXMLFiles gets the trimmed password rather than a hash, the fixed table
                    ' name, the part's column name and a readable name for the part. Its returned
                    ' text is appended as this part's outcome.
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure1", "Form LIIB Annexure 1", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)

                End If

                If UCase(file.Name) = "FORM52BANNEXURE2.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure2", "Form LIIB Annexure 2", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE3.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure3", "Form LIIB Annexure 3", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE4.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure4", "Form LIIB Annexure 4", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE5.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure5", "Form LIIB Annexure 5", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE6.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure6", "Form LIIB Annexure 6", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE7.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure7", "Form LIIB Annexure 7", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE8.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure8", "Form LIIB Annexure 8", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE9.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure9", "Form LIIB Annexure 9", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                ' Names are compared in full, so "FORM52BANNEXURE1.XML" never matches the file for
                ' annexure 10 or any later one.
                If UCase(file.Name) = "FORM52BANNEXURE10.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure10", "Form LIIB Annexure 10", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE11.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure11", "Form LIIB Annexure 11", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE12.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure12", "Form LIIB Annexure 12", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE13.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure13", "Form LIIB Annexure 13", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE14.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure14", "Form LIIB Annexure 14", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE15.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure15", "Form LIIB Annexure 15", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If

                If UCase(file.Name) = "FORM52BANNEXURE16.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure16", "Form LIIB Annexure 16", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If


                If UCase(file.Name) = "FORM52BANNEXURE17.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure17", "Form LIIB Annexure 17", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If
                ' The lettered annexures A, B and C follow the same pattern, each with its own
                ' column name.
                If UCase(file.Name) = "FORM52BANNEXUREA.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexureA", "Form LIIB Annexure A", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If
                If UCase(file.Name) = "FORM52BANNEXUREB.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexureB", "Form LIIB Annexure B", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If
                If UCase(file.Name) = "FORM52BANNEXUREC.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexureC", "Form LIIB Annexure C", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If
                ' The branch details are one more part sent on the same receipt.
                If UCase(file.Name) = "FORM52BBRANCHDETAIL.XML" Then
                    Dim MsgStr As String
                    MsgStr = String.Empty
                    Dim doc As New XmlDocument()
                    doc.Load(file.FullName)
                    Me.lblRcptMsg.Text = Me.lblRcptMsg.Text + UploadXMLFiles(doc, Trim(Me.lblRcpt.Text), Trim(Me.txtPwd.Text), "LOADFORM52BXMLFILE", "Form52BBranchDetail", "Form LIIB Branch Detail", ToolVersion, DigiSign, thumbprint, SimpleName, SerialNumber)
                End If
            Next

            ' Reached only when the main form did not end the click early. The label goes back to
            ' "False", while the IsValid field keeps its value.
            Me.lblIsValid.Text = "False"
        End If
    End Sub
End Class
