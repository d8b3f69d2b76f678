Imports ReturnForm52B

''' <summary>
''' Uploading the XML files to the e-return service: a new return from the "Upload ZIP File /
''' File e-Return" tab, and pending files on an existing receipt from the next tab.
''' </summary>
Public Class UploadTests

    ''' <summary>A workbook with Main_Form and Annexure_4 validated on the first tab; returns its XML folder.</summary>
    Friend Shared Function ValidatedXmlFolder() As String
        ' The single Annexure_4 row carries Amount 2500, which
        ' NewReturnGetsReceiptAndPendingFilesUploadOnIt later finds in the file the service
        ' stores.
        Dim workbook As String = Save(MainForm(), Sheet("Annexure_4", {"tin", "assessment_year", "Code", "Description", "Amount", "MIVEZA", "NICSO"}, {Tin, Year, "C1", "Purchase of oil", "2500"}))
        Using form As New MenuPage()
            form.OpenFileDialog1.FileName = workbook
            ' The main form is validated first, then Annexure 4. Each click writes its XML into
            ' the XML folder beside the workbook, and that folder outlives the disposed form.
            Click(form.LinkMainForm)
            Click(form.lnkAnnexure4)
            Assert.Equal("Success", form.LinkAnnx4.Text)
        End Using
        Return Path.Combine(Path.GetDirectoryName(workbook), "XML")
    End Function

    ''' <summary>Uploads the folder as a new return, as the dealer; returns the form to read.</summary>
    Friend Shared Function UploadNewReturn(ByVal XmlFolder As String, ByVal DealerPassword As String, Optional ByVal Answer As DialogResult = DialogResult.OK) As MenuPage
        ' The form is not disposed here; callers read its labels and dispose it with Using.
        Dim form As New MenuPage()
        form.txtPwd.Text = DealerPassword
        form.txtPan.Text = "ABCDE1234F"
        ' SelectedPath is preset so that AnsweringDialogs accepts the folder dialog btnBrowse
        ' opens, and txtXml takes that folder.
        form.OpenFolder.SelectedPath = XmlFolder
        AnsweringDialogs(Sub() Press(form.btnBrowse))
        Assert.Equal(XmlFolder, form.txtXml.Text)
        ' Answer goes to every message box the upload opens, so callers can reply Yes or No to the
        ' upload's questions.
        AnsweringDialogs(Sub() Press(form.btnUpload), Answer)
        Return form
    End Function

    ''' <summary>The receipt number of a new return uploaded from the folder by the dealer.</summary>
    Friend Shared Function ReceiptOfNewReturn(ByVal XmlFolder As String) As String
        Using form As MenuPage = UploadNewReturn(XmlFolder, Password)
            Return form.lblRcpt.Text
        End Using
    End Function

    <Fact>
    Public Sub NewReturnGetsReceiptAndPendingFilesUploadOnIt()
        Dim data As String = Reset()
        Dim xml As String = ValidatedXmlFolder()
        Dim receipt As String
        Using form As MenuPage = UploadNewReturn(xml, Password)
            receipt = form.lblRcpt.Text
            Assert.Matches("^\d{14}$", receipt)
            ' Line endings are made CRLF whatever the form used: "\n" becomes "\r\n", while "\r\n"
            ' first becomes "\r\r\n" and then collapses back to "\r\n".
            Assert.Equal(">> Main Form : Success" & vbCrLf & ">> Form LIIB Annexure 4 : SUCCESS" & vbCrLf, form.lblRcptMsg.Text.Replace(vbLf, vbCrLf).Replace(vbCr & vbCr, vbCr))
        End Using
        Assert.True(File.Exists(Path.Combine(data, "returns", receipt, "Form52BAnnexure4.xml")))

        ' Removing the stored annexure from the service's copy of the return leaves a file to
        ' upload on the existing receipt.
        File.Delete(Path.Combine(data, "returns", receipt, "Form52BAnnexure4.xml"))
        Using form As New MenuPage()
            form.Show()
            ' The existing-receipt tab is driven on a shown form with SetUserType("D"). Button4
            ' then uploads the folder on the receipt in txtURcpt.
            form.SetUserType("D")
            form.txtURcpt.Text = receipt
            form.txtUPwd.Text = Password
            form.txtXMLFold.Text = xml
            Press(form.Button4)
            Assert.Equal(">> Form LIIB Annexure 4 : SUCCESS" & vbCrLf, form.txtmsg1.Text)
        End Using
        Assert.Contains("<Amount>2500</Amount>", File.ReadAllText(Path.Combine(data, "returns", receipt, "Form52BAnnexure4.xml")))
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Reset()
        Using form As MenuPage = UploadNewReturn(ValidatedXmlFolder(), "wrong")
            Assert.Equal("", form.lblRcpt.Text)
            Assert.StartsWith("Invalid e-Return Password.", form.lblRcptMsg.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PendingUploadWithWrongPasswordOrReceiptIsRefused()
        Reset()
        Dim xml As String = ValidatedXmlFolder()
        ' A real receipt is taken first, so the wrong password is tried on a receipt the service
        ' knows. A receipt the service was not given is then tried with the right password.
        Dim receipt As String = ReceiptOfNewReturn(xml)
        Using form As New MenuPage()
            form.Show()
            form.SetUserType("D")
            form.txtXMLFold.Text = xml
            form.txtURcpt.Text = receipt
            form.txtUPwd.Text = "wrong"
            Press(form.Button4)
            Assert.Equal(">> Form LIIB Annexure 4 : Invalid e-Return Password. Please try again." & vbCrLf, form.txtmsg1.Text)
            form.txtURcpt.Text = "20090101000099"
            form.txtUPwd.Text = Password
            Press(form.Button4)
            Assert.StartsWith(">> Form LIIB Annexure 4 : Invalid Receipt Number.", form.txtmsg1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UnregisteredDealerIsSentToRegister()
        Dim data As String = Reset()
        ' Emptying dealers.txt removes the only dealer that Reset registered.
        File.WriteAllText(Path.Combine(data, "dealers.txt"), "")
        Using form As MenuPage = UploadNewReturn(ValidatedXmlFolder(), Password)
            Assert.StartsWith("You are a New User.", form.lblRcptMsg.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReturnWithReceiptUploadsOnThatReceiptWhenTheDealerSaysYes()
        Reset()
        Dim xml As String = ValidatedXmlFolder()
        Dim receipt As String = ReceiptOfNewReturn(xml)
        ' The same folder is uploaded twice more: answering Yes reuses the earlier receipt, and
        ' answering No gets a new 14-digit one.
        Using form As MenuPage = UploadNewReturn(xml, Password, DialogResult.Yes)
            Assert.Equal(receipt, form.lblRcpt.Text)
            Assert.StartsWith(">> Form-52B Main Form : " & receipt, form.lblRcptMsg.Text)
            Assert.Contains(">> Form LIIB Annexure 4 : SUCCESS", form.lblRcptMsg.Text)
        End Using
        Using form As MenuPage = UploadNewReturn(xml, Password, DialogResult.No)
            Assert.NotEqual(receipt, form.lblRcpt.Text)
            Assert.Matches("^\d{14}$", form.lblRcpt.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OldToolVersionAbortsWhenTheDealerSaysNo()
        ' Reset runs the service with tool version TOOL6.0 rather than MenuPage.ToolVersion, and
        ' answering No to the upload's question aborts it.
        Reset("TOOL6.0")
        Using form As MenuPage = UploadNewReturn(ValidatedXmlFolder(), Password, DialogResult.No)
            Assert.Equal("File Upload has been Aborted.", form.lblRcptMsg.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyFieldsAreAskedFor()
        Using form As New MenuPage()
            ' Each field is filled only after its message appears, so the checks run in the order
            ' password, PAN, folder. Button4 also asks for the folder first.
            Assert.Equal({"Please Enter e-Return Password"}, AnsweringDialogs(Sub() Press(form.btnUpload)))
            form.txtPwd.Text = Password
            Assert.Equal({"Please Enter PAN Number"}, AnsweringDialogs(Sub() Press(form.btnUpload)))
            form.txtPan.Text = "ABCDE1234F"
            Assert.Equal({"Please Select XML Folder"}, AnsweringDialogs(Sub() Press(form.btnUpload)))
            Assert.Equal({"Please Select XML Folder"}, AnsweringDialogs(Sub() Press(form.Button4)))
        End Using
    End Sub

End Class
