''' <summary>
''' Checks the main form as built and as it reacts: the six tab captions in order, and that picking
''' a workbook fills TextBox1 and sets Validate.DIRName. It also checks how the temporary-receipt
''' radio buttons enable the period combos and digitising fields, and what the two connection views
''' report. ConnectionTexts shows a new form and pumps messages until neither view's first child
''' text ends in "..." or ten seconds pass, then returns both texts. The connection test calls Reset
''' first so the service is running, then points the upload setting at another loopback address and
''' expects both views to report no answer.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainFormHoldsItsSixTabs()
        Using form As New ReturnForm52B.MenuPage()
            Dim names As New List(Of String)
            For Each page As TabPage In form.TabControl1.TabPages
                names.Add(page.Text)
            Next
            Assert.Equal({"Temporary Receipt/Zero Return", "Validate Excel and Create ZIP", "Upload ZIP File / File e-Return", "Upload Files on Existing Receipt Number", "Print Reports", "Registration for Digital Signatures"}, names)
        End Using
    End Sub

    <Fact>
    Public Sub PickingTheWorkbookSetsItsFolder()
        Dim workbook As String = Save(MainForm())
        Using form As New ReturnForm52B.MenuPage()
            form.OpenFileDialog1.FileName = workbook
            ' With FileName preset, AnsweringDialogs accepts the file dialog the link opens
            ' through its own button, and the dialog yields the workbook.
            AnsweringDialogs(Sub() Click(form.LinkLabel1))
            Assert.Equal(workbook, form.TextBox1.Text)
            Assert.Equal(Path.GetDirectoryName(workbook), ReturnForm52B.Validate.DIRName)
        End Using
    End Sub

    <Fact>
    Public Sub TemporaryReceiptFieldsFollowThePeriodAndDigitising()
        Using form As New ReturnForm52B.MenuPage()
            ' Choosing month or quarter enables only that combo and selects its first item;
            ' choosing year disables both.
            form.FCRC_RBMonth.Checked = True
            Assert.Equal({True, False}, {form.FC_ComboMonth.Enabled, form.FC_ComboQuarter.Enabled})
            Assert.Equal(0, form.FC_ComboMonth.SelectedIndex)
            form.FCRC_RBQuarter.Checked = True
            Assert.Equal({False, True}, {form.FC_ComboMonth.Enabled, form.FC_ComboQuarter.Enabled})
            Assert.Equal(0, form.FC_ComboQuarter.SelectedIndex)
            form.FCRC_RBYear.Checked = True
            Assert.Equal({False, False}, {form.FC_ComboMonth.Enabled, form.FC_ComboQuarter.Enabled})
            ' Digitised No fills in "0" and disables the expected-records box and the date picker;
            ' Yes clears the box and enables both.
            form.FCRC_RBDigitisedNo.Checked = True
            Assert.Equal("0", form.txtFCRC_ExpectedNoRec.Text)
            Assert.Equal({False, False}, {form.txtFCRC_ExpectedNoRec.Enabled, form.FCRC_DatePicker.Enabled})
            form.FCRC_RBDigitisedYes.Checked = True
            Assert.Equal("", form.txtFCRC_ExpectedNoRec.Text)
            Assert.Equal({True, True}, {form.txtFCRC_ExpectedNoRec.Enabled, form.FCRC_DatePicker.Enabled})
        End Using
    End Sub

    ''' <summary>The texts the connection views show once their check has come back.</summary>
    Private Shared Function ConnectionTexts() As String()
        Using form As New ReturnForm52B.MenuPage()
            form.Show()
            Dim views As Control() = {form.ConnectStateView1, form.ConnectQualityView1}
            Dim waited As Stopwatch = Stopwatch.StartNew()
            While waited.ElapsedMilliseconds < 10000 AndAlso views.Any(Function(view) view.Controls(0).Text.EndsWith("..."))
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Return views.Select(Function(view) view.Controls(0).Text).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub ConnectionViewsTellWhetherAndHowFastTheServiceAnswers()
        Reset()
        Dim answered As String() = ConnectionTexts()
        Assert.Equal("Connected to e-Return service", answered(0))
        Assert.Matches("^Connection quality: \d+ ms round trip$", answered(1))
        ' This setting stays changed for later tests until the next Reset writes the service
        ' address back.
        ReturnForm52B.My.MySettings.Default("ReturnForm24_FileUpload_UploadXMLFile_Form52") = "http://127.0.0.1:9/ereturnwebservice/UploadXMLFile_Form52.asmx"
        Assert.Equal({"Not connected to e-Return service", "Connection quality: no answer"}, ConnectionTexts())
    End Sub

End Class
