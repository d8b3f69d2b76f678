Imports ReturnForm52B
Imports iTextSharp.text.pdf

''' <summary>
''' Acknowledgement report: the "Print Reports" tab fetches the receipt's records from the
''' e-return service and saves the PDF on the Desktop.
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' Fills the Print Reports fields with the receipt, the FC0001 user that Reset registers and
    ''' the given password. It then presses btnRptAck and returns the texts of the message boxes
    ''' that the press opened.
    ''' </summary>
    Private Shared Function AskForReport(ByVal Receipt As String, ByVal UserPassword As String) As List(Of String)
        Using form As New MenuPage()
            form.txtRptReceiptNo.Text = Receipt
            form.txtRptNFCID.Text = "FC0001"
            form.txtRptNFCpwd.Text = UserPassword
            Return AnsweringDialogs(Sub() Press(form.btnRptAck))
        End Using
    End Function

    <Fact>
    Public Sub ReceiptOfAnUploadGivesPdfListingItsSheets()
        Reset()
        Dim receipt As String = UploadTests.ReceiptOfNewReturn(UploadTests.ValidatedXmlFolder())
        Dim pdf As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "AckReceipt_" & receipt & ".pdf")
        ' Any old file is deleted first, so the PDF read below is the one this press saved.
        If File.Exists(pdf) Then File.Delete(pdf)

        Assert.Equal({"Report Has been saved on your Desktop.!!"}, AskForReport(receipt, "Fc@123"))
        Dim reader As New PdfReader(pdf)
        ' Page content is read as ASCII bytes; text drawn on the page appears there as PDF string
        ' literals in parentheses, hence the brackets in the expected texts.
        Dim page As String = Text.Encoding.ASCII.GetString(reader.GetPageContent(1))
        reader.Close()
        Assert.Contains("(Receipt Number : " & receipt & ")", page)
        Assert.Contains("(Form52BMain)", page)
        Assert.Contains("(Form52BAnnexure4)", page)
    End Sub

    <Fact>
    Public Sub ReceiptNumberAndPasswordAreChecked()
        Reset()
        Dim receipt As String = UploadTests.ReceiptOfNewReturn(UploadTests.ValidatedXmlFolder())
        ' A receipt one digit short, or one holding a letter, gives "Invalid Receipt No.". A
        ' well-formed receipt with a wrong password, or one the service was never given, gives
        ' "Records Not Found...!!!".
        Assert.Equal({"Invalid Receipt No."}, AskForReport(receipt.Substring(1), "Fc@123"))
        Assert.Equal({"Invalid Receipt No."}, AskForReport("2026121500000A", "Fc@123"))
        Assert.Equal({"Records Not Found...!!!"}, AskForReport(receipt, "wrong"))
        Assert.Equal({"Records Not Found...!!!"}, AskForReport("20090101000099", "Fc@123"))
    End Sub

End Class
