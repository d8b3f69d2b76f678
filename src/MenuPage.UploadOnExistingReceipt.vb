Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Xml.Schema
Imports System.Web
Imports CAPICOM
Imports System.Xml.XPath


Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uploads the annexure XML files found in the chosen folder against the receipt number in
    ''' txtURcpt. The steps run in a fixed order: an optional certificate lookup, the tool version
    ''' prompt, setting the validation flag, and then one UploadXMLFiles call for each recognised
    ''' file. Each result line is appended to txtmsg1.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click


        ' Holds the subject simple name of the certificate currently being examined in the store
        ' loop.
        Dim CurrName As String = String.Empty

        Dim XMLFold As String = String.Empty
        ' There is one document variable for each accepted file name. Each is created only when a
        ' file with that exact name is found, so documents with no matching file stay Nothing.
        Dim XMLDOC_Form52BAnnexure1 As XmlDocument
        Dim XMLDOC_Form52BAnnexure2 As XmlDocument
        Dim XMLDOC_Form52BAnnexure3 As XmlDocument
        Dim XMLDOC_Form52BAnnexure4 As XmlDocument
        Dim XMLDOC_Form52BAnnexure5 As XmlDocument
        Dim XMLDOC_Form52BAnnexure6 As XmlDocument
        Dim XMLDOC_Form52BAnnexure7 As XmlDocument
        Dim XMLDOC_Form52BAnnexure8 As XmlDocument
        Dim XMLDOC_Form52BAnnexure9 As XmlDocument
        Dim XMLDOC_Form52BAnnexure10 As XmlDocument
        Dim XMLDOC_Form52BAnnexure11 As XmlDocument
        Dim XMLDOC_Form52BAnnexure12 As XmlDocument
        Dim XMLDOC_Form52BAnnexure13 As XmlDocument
        Dim XMLDOC_Form52BAnnexure14 As XmlDocument
        Dim XMLDOC_Form52BAnnexure15 As XmlDocument
        Dim XMLDOC_Form52BAnnexure16 As XmlDocument
        Dim XMLDOC_Form52BAnnexure17 As XmlDocument
        Dim XMLDOC_Form52BAnnexureA As XmlDocument
        Dim XMLDOC_Form52BAnnexureB As XmlDocument
        Dim XMLDOC_Form52BAnnexureC As XmlDocument
        Dim XMLDOC_Form52BBranchDetail As XmlDocument


        Dim objMyCertificate As CAPICOM.Certificate
        Dim objMyStore As CAPICOM.Store
        Dim objIterator As CAPICOM.Certificate
        Dim PANNoList As Object
        Dim arrlstPanList As Object

        ' IsDigitallySigned and the certificate values below are passed unchanged into every
        ' UploadXMLFiles call of this click.
        Dim IsDigitallySigned As Boolean
        Dim ValidFromDate As Date
        Dim ValidToDate As Date
        ' ThumbPrint, SerialNo and CN start empty. They stay empty if no certificate in the store
        ' matches the combo selection, and the uploads still go ahead with those empty values.
        Dim ThumbPrint As Object = String.Empty
        Dim SerialNo As Object = String.Empty
        Dim IssuerName As Object = String.Empty
        Dim AlgoName As Object = String.Empty
        Dim CN As String = String.Empty
        Dim IsValid As Boolean = False

        ' The label is reset on every click, so a "True" left by an earlier run cannot carry into
        ' this one before the group box checks below.
        lblIsValid.Text = "False"

        ' Trim is applied first, so a folder box holding only spaces counts as empty and nothing
        ' is uploaded.
        If Len(Trim(txtXMLFold.Text)) = 0 Then
            MsgBox("Please Select XML Folder", MsgBoxStyle.OkOnly)
        Else
            ' CheckBox2 switches on signing mode. Only in this mode is a certificate required and
            ' looked up.
            If CheckBox2.Checked = True Then
                IsDigitallySigned = True
                ' Index 0 is the placeholder entry, so only a real selection goes on to the store
                ' search.
                If CmbPendingDigiSign.SelectedIndex <> 0 Then
                    PANNoList = New List(Of ListItem)
                    objMyCertificate = New Certificate()
                    objMyStore = New Store()
                    arrlstPanList = New List(Of ListItem)
                    PANNoList.Add(New ListItem(0, "Select"))
                    ' Opens the current user's personal "My" store in read-only mode. Nothing is
                    ' written back to it.
                    objMyStore.Open(CAPICOM_STORE_LOCATION.CAPICOM_CURRENT_USER_STORE, "My", CAPICOM_STORE_OPEN_MODE.CAPICOM_STORE_OPEN_READ_ONLY)
                    For Each objIterator In objMyStore.Certificates
                        objMyCertificate = objIterator
                        CurrName = objIterator.GetInfo(CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME)
                        ' A certificate matches only when both tests pass. Its subject simple name
                        ' must equal the combo text, and its serial number joined to its
                        ' thumbprint with a comma must equal the combo value. Both sides are
                        ' trimmed for the name test.
                        If Trim(CmbPendingDigiSign.SelectedItem.text) = Trim(CurrName) And Trim(CmbPendingDigiSign.SelectedItem.value) = objIterator.SerialNumber & "," & objIterator.Thumbprint.ToString() Then
                            ' The loop does not exit on a match. If several certificates match,
                            ' the values of the last one in the store order are the ones used.
                            ValidFromDate = objIterator.ValidFromDate.ToString()
                            ValidToDate = objIterator.ValidToDate.ToString()
                            ThumbPrint = objIterator.Thumbprint.ToString()
                            SerialNo = objIterator.SerialNumber
                            IssuerName = objIterator.GetInfo(CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_ISSUER_DNS_NAME)
                            AlgoName = objIterator.PublicKey().Algorithm.FriendlyName()
                            CN = objIterator.GetInfo(CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME)
                        End If
                    Next
                    ' The store is closed after the full scan and before any file is read.
                    objMyStore.Close()
                Else
                    ' Without a chosen certificate the handler exits before the version check, so
                    ' no file is uploaded.
                    MsgBox("Please Select Digital Certificate", MsgBoxStyle.OkOnly)
                    Exit Sub
                End If

            Else
                IsDigitallySigned = False
            End If

            txtmsg1.Text = ""
            ' The version check runs before the folder is read. Choosing NO stops the handler and
            ' leaves the abort text in txtmsg1. Choosing YES continues with the current
            ' ToolVersion.
            If Not FileUploadRef.IsUpdatedTool("LOADFORM52BXMLFILE", ToolVersion) Then
                If (MsgBox("New Version of Tool is available.This version of Tool may not be supported for Existing Returns." + vbCrLf + "Click YES to continue with this version and NO to abort.", MsgBoxStyle.YesNo)) = MsgBoxResult.No Then
                    txtmsg1.Text = "File Upload has been Aborted."
                    Exit Sub
                End If
            End If

            ' GetFiles with only a pattern searches the top folder alone, so XML files in
            ' subfolders are not uploaded.
            Dim di As New IO.DirectoryInfo(Trim(txtXMLFold.Text))
            ' GetFiles does not promise any sort order, so the files are uploaded in whatever
            ' order the file system returns them.
            Dim aryFi As IO.FileInfo() = di.GetFiles("*.xml")
            Dim p As String = String.Empty
            p = txtURcpt.Text

            ' A visible CSC group box marks the run as validated and sets lblIsValid to "True".
            ' UploadXMLFiles reads this label both to decide on hashing and to forward it.
            ' Otherwise lblmsg is cleared and the label stays "False".
            If GroupBoxCSC.Visible = True Then
                IsValid = True
                lblIsValid.Text = "True"
            Else
                lblmsg.Text = String.Empty
                IsValid = False
                lblIsValid.Text = "False"
            End If
            ' This is checked after the CSC box, so a visible FC box sets the label to "True" even
            ' when the CSC box is hidden.
            If GroupBoxFC.Visible = True Then
                IsValid = True
                lblIsValid.Text = "True"
            End If

            ' Each file name is upper-cased and compared with the fixed names below, so
            ' "form52bannexure1.xml" also matches. Names outside the list are skipped silently. A
            ' folder with none of these names leaves txtmsg1 empty.
            For Each fi As IO.FileInfo In aryFi

                ' Every block follows the same pattern. The whole file is loaded into a new
                ' document and sent with the trimmed receipt and password. The fixed table name
                ' goes first, then the column name and the sheet label, and the returned line is
                ' appended to txtmsg1.
                If UCase(fi.Name) = "FORM52BANNEXURE1.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure1 = New XmlDocument()
                    XMLDOC_Form52BAnnexure1.Load(fi.FullName)
                    ' txtmsg1 builds up one line per uploaded file in the order the files were
                    ' visited. Any success inside UploadXMLFiles changes lblIsValid for the files
                    ' that follow.
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure1, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure1", "Form LIIB Annexure 1", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE2.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure2 = New XmlDocument()
                    XMLDOC_Form52BAnnexure2.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure2, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure2", "Form LIIB Annexure 2", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE3.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure3 = New XmlDocument()
                    XMLDOC_Form52BAnnexure3.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure3, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure3", "Form LIIB Annexure 3", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE4.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure4 = New XmlDocument()
                    XMLDOC_Form52BAnnexure4.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure4, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure4", "Form LIIB Annexure 4", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE5.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure5 = New XmlDocument()
                    XMLDOC_Form52BAnnexure5.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure5, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure5", "Form LIIB Annexure 5", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE6.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure6 = New XmlDocument()
                    XMLDOC_Form52BAnnexure6.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure6, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure6", "Form LIIB Annexure 6", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE7.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure7 = New XmlDocument()
                    XMLDOC_Form52BAnnexure7.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure7, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure7", "Form LIIB Annexure 7", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE8.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure8 = New XmlDocument()
                    XMLDOC_Form52BAnnexure8.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure8, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure8", "Form LIIB Annexure 8", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If


                If UCase(fi.Name) = "FORM52BANNEXURE9.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure9 = New XmlDocument()
                    XMLDOC_Form52BAnnexure9.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure9, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure9", "Form LIIB Annexure 9", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                ' The comparison is for full equality, so "FORM52BANNEXURE10.XML" cannot be caught
                ' by the Annexure 1 test even though it shares that prefix.
                If UCase(fi.Name) = "FORM52BANNEXURE10.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure10 = New XmlDocument()
                    XMLDOC_Form52BAnnexure10.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure10, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure10", "Form LIIB Annexure 10", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE11.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure11 = New XmlDocument()
                    XMLDOC_Form52BAnnexure11.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure11, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure11", "Form LIIB Annexure 11", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE12.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure12 = New XmlDocument()
                    XMLDOC_Form52BAnnexure12.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure12, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure12", "Form LIIB Annexure 12", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE13.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure13 = New XmlDocument()
                    XMLDOC_Form52BAnnexure13.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure13, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure13", "Form LIIB Annexure 13", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE14.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure14 = New XmlDocument()
                    XMLDOC_Form52BAnnexure14.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure14, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure14", "Form LIIB Annexure 14", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE15.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure15 = New XmlDocument()
                    XMLDOC_Form52BAnnexure15.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure15, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure15", "Form LIIB Annexure 15", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE16.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure16 = New XmlDocument()
                    XMLDOC_Form52BAnnexure16.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure16, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure16", "Form LIIB Annexure 16", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXURE17.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexure17 = New XmlDocument()
                    XMLDOC_Form52BAnnexure17.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexure17, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexure17", "Form LIIB Annexure 17", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                ' The lettered annexures A, B and C go through the same call. Their column names
                ' end in the letter.
                If UCase(fi.Name) = "FORM52BANNEXUREA.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexureA = New XmlDocument()
                    XMLDOC_Form52BAnnexureA.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexureA, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexureA", "Form LIIB Annexure A", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXUREB.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexureB = New XmlDocument()
                    XMLDOC_Form52BAnnexureB.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexureB, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexureB", "Form LIIB Annexure B", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                If UCase(fi.Name) = "FORM52BANNEXUREC.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BAnnexureC = New XmlDocument()
                    XMLDOC_Form52BAnnexureC.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BAnnexureC, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BAnnexureC", "Form LIIB Annexure C", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

                ' The branch detail file uses the same table name and is given its own column name
                ' and label.
                If UCase(fi.Name) = "FORM52BBRANCHDETAIL.XML" Then
                    Dim XMLFilename As String = String.Empty
                    XMLDOC_Form52BBranchDetail = New XmlDocument()
                    XMLDOC_Form52BBranchDetail.Load(fi.FullName)
                    txtmsg1.Text = txtmsg1.Text & UploadXMLFiles(XMLDOC_Form52BBranchDetail, Trim(txtURcpt.Text), Trim(txtUPwd.Text), "LOADFORM52BXMLFILE", "Form52BBranchDetail", "Form LIIB Branch Detail", ToolVersion, IsDigitallySigned, ThumbPrint, CN, SerialNo)
                End If

            Next
            ' The label is set back to "False" once all files are done, so a later upload does not
            ' start with the success state of this run.
            lblIsValid.Text = "False"
        End If
    End Sub


    ''' <summary>
    ''' Builds a salted hash when the run is not marked as validated, sends the document with it
    ''' through FileUploadRef.New_UploadRemXmlFile_Form52, and returns one text line for txtmsg1. As
    ''' a side effect, a success reply sets lblIsValid to "True", which changes the hashing decision
    ''' for later calls in the same loop.
    ''' </summary>
    Public Function UploadXMLFiles(ByVal XMLDOC As XmlDocument, ByVal RcptNo As String, ByVal DealerPWD As String, ByVal TableName As String, ByVal ColumnName As String, ByVal SheetName As String, ByVal ToolVersion As String, ByVal IsDigitallySigned As Boolean, ByVal ThumbPrint As String, ByVal CN As String, ByVal SerialNo As String) As String

        Dim Result_msg As String
        Dim XMLFilename As String = String.Empty
        Dim pan As String = String.Empty
        Dim Hashvalue As String = ""
        Dim salt As String
        Try
            ' GetElementsByTagName on the root finds Record elements at any depth below it, not
            ' only direct children.
            Dim rootNode As XmlElement = XMLDOC.DocumentElement()

            Dim rcd As XmlNodeList = rootNode.GetElementsByTagName("Record")
            ' A new salt is made for each call from RandomNumber with the bounds 100000 and
            ' 999999. The same salt is both mixed into the hash and sent alongside it.
            salt = RandomNumber(100000, 999999)
            ' Because of the Or, the hash is built when either the label says "False" or IsValid
            ' is False. It is skipped only when both show the run as validated.
            If (lblIsValid.Text = "False" Or IsValid = False) Then
                ' The PAN is the trimmed text of the first child node of the first Record. If
                ' there is no Record, rcd(0) gives Nothing, the member access throws, and the
                ' Catch returns the message.
                pan = rcd(0).ChildNodes(0).InnerText.Trim()
                ' The hash is built in two stages. For example, with password "abc", PAN "123" and
                ' salt "456789", GetMD5Hash("abc123") is lower-cased, "456789" is appended, the
                ' result is hashed again and then upper-cased. A null or empty password is treated
                ' as "".
                Hashvalue = UCase(GetMD5Hash(LCase(GetMD5Hash(IIf(String.IsNullOrEmpty(DealerPWD) = True, "", DealerPWD) & pan)) & salt))
                ' When the FC box is visible, the user id and password from the FC boxes replace
                ' the password-plus-PAN input. The same two-stage salted scheme is used, and the
                ' PAN is not included.
                If GroupBoxFC.Visible = True Then
                    Hashvalue = UCase(GetMD5Hash(LCase(GetMD5Hash(txtFCUP_UserId.Text & txtFCUP_Pwd.Text)) & salt))
                End If
            End If
            ' An empty hash is sent as "-". The label text goes to the server as the string "True"
            ' or "False".
            Result_msg = FileUploadRef.New_UploadRemXmlFile_Form52(XMLDOC, Trim(RcptNo), TableName, ColumnName, ToolVersion, IIf(String.IsNullOrEmpty(Hashvalue) = True, "-", Hashvalue), salt, lblIsValid.Text, IsDigitallySigned, ThumbPrint, CN, SerialNo)
            ' A typical line is ">> Form LIIB Annexure 2 : SUCCESS" followed by CRLF, so each
            ' file's result appears on its own line.
            UploadXMLFiles = ">> " + SheetName + " : " + Result_msg + vbCrLf

            ' The reply is upper-cased before the comparison, so "Success" or "success" also
            ' counts.
            If UCase(Result_msg) = "SUCCESS" Then
                lblIsValid.Text = "True"
            End If

        Catch ex As Exception
            ' The error path returns only the exception message, with no ">> " prefix, sheet name
            ' or line break. It therefore runs straight into the next result in txtmsg1.
            UploadXMLFiles = ex.Message.ToString
        End Try
    End Function


    ''' <summary>
    ''' Fills txtXMLFold, the folder Button4 reads. Browsing starts at the Desktop, and cancelling
    ''' leaves the box unchanged.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
            txtXMLFold.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for txtXml through the OpenFolder dialog. Cancelling keeps the earlier path.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        OpenFolder.RootFolder = Environment.SpecialFolder.Desktop
        If (OpenFolder.ShowDialog() = DialogResult.OK) Then
            txtXml.Text = OpenFolder.SelectedPath
        End If
    End Sub

End Class
