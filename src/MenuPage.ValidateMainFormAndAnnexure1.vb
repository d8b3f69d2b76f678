' Lets the user pick the ReturnForm52B workbook, then validates its Main_Form sheet or its
' Annexure_1 sheet when the matching link is clicked. The file picker leaves the chosen path in
' OpenFileDialog1 and its folder in ReturnForm52B.Validate.DIRName. Both validation handlers read
' OpenFileDialog1.FileName again, so the picker must run first. Each handler checks the file name,
' makes sure Form52BErrors, XML and ZIP subfolders exist beside the workbook, confirms the sheet
' with ChkValidExcelFile, loads it into the form-level dt through SqlDataFunctions.LoadData, and
' passes four parallel column-rule lists to a Validate routine whose result sets lblerr and a
' per-sheet link and picture box.
Imports Scripting

Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form

    Private WithEvents Label41 As System.Windows.Forms.Label
    Private WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Private WithEvents Label47 As System.Windows.Forms.Label
    Private WithEvents lbl_validfrom As System.Windows.Forms.Label
    Private WithEvents Label43 As System.Windows.Forms.Label
    Private WithEvents lbl_thumbprint As System.Windows.Forms.Label
    Private WithEvents Label38 As System.Windows.Forms.Label
    Private WithEvents Label40 As System.Windows.Forms.Label
    Private WithEvents Label45 As System.Windows.Forms.Label
    Private WithEvents Label46 As System.Windows.Forms.Label
    Private WithEvents lbl_validto As System.Windows.Forms.Label
    Private WithEvents lbl_issuer As System.Windows.Forms.Label
    Private WithEvents lbl_friendlyName As System.Windows.Forms.Label

    ''' <summary>
    ''' Being Shared, this one table belongs to the MenuPage class itself rather than to each form
    ''' instance.
    ''' </summary>
    Private Shared printtable As New DataTable

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The dialog opens in the application folder, and its default filter lists only files
        ' named exactly ReturnForm52B.xlsx, with an all-files choice as a fallback.
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Filter = "VAT Excel Files|ReturnForm52B.xlsx|All files|*.*"

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox1.Text = OpenFileDialog1.FileName
        End If

        ' This is set outside the OK branch, so it takes the folder of whatever FileName the
        ' dialog holds once it closes.
        ReturnForm52B.Validate.DIRName = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName)

    End Sub

    ''' <summary>
    ''' Validates the Main_Form sheet of the selected workbook; any exception from file access,
    ''' loading or validation ends in the single generic message box below instead of propagating.
    ''' </summary>
    Private Sub LinkMainForm_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkMainForm.LinkClicked
        'First Check File Type
        Try
            ReturnForm52B.Validate.fso1 = New FileSystemObjectClass
            ' UCase makes the name check case-insensitive, so returnform52b.xlsx passes, but any
            ' other file name is rejected before any folder is created.
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", vbCritical, "File not correct")
                Exit Sub
            End If

            ' Output folders are created beside the workbook, not beside the application; the
            ' FolderExists guards stop repeat clicks from calling CreateFolder on a folder that
            ' already exists.
            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors")
            End If
            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML")
            End If
            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP")
            End If

            'Check if valid file
            If ReturnForm52B.Validate.ChkValidExcelFile(OpenFileDialog1.FileName, "Main_Form", 2) = False Then
                ' ChkValidExcelFile gets the sheet name and 2 here, while the Annexure_1 handler
                ' passes 10; a False result stops the handler before any data is loaded.
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                lblerr.Visible = True
                Exit Sub
            End If


            'Now move ahead;
            dt.Clear()
            ' The form-level dt is shared by both handlers; it is emptied here and then replaced
            ' by the table that LoadData returns.
            dt.Dispose()

            ' Wrapping the sheet name plus $ in brackets is how a worksheet is addressed in a
            ' query against an Excel workbook; SQL is a form-level field.
            SQL = "SELECT * FROM [Main_Form$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Main_Form")

            ' The four lists are parallel: entry i of each describes one column, giving its type
            ' rule, a length value as a string, the display name used in error messages, and the
            ' sheet's column header. For example, entry 0 is TIN, "11", "Dealer TIN", tin.
            Dim dttypeArr As New ArrayList
            Dim dtlenArr As New ArrayList
            Dim dtnmArr As New ArrayList
            Dim dtExcelName As New ArrayList

            ' To add or remove a column, change all four lists at the same position, or the
            ' entries stop describing the same column.
            dttypeArr.Add("TIN")
            dttypeArr.Add("AYear")

            ' Both tax-period columns use type Date with length 10.
            dttypeArr.Add("Date")
            dttypeArr.Add("Date")

            dtlenArr.Add("11")
            dtlenArr.Add("9")

            dtlenArr.Add("10")
            dtlenArr.Add("10")

            dtnmArr.Add("Dealer TIN")
            dtnmArr.Add("Assessment Year")

            dtnmArr.Add("Taxperiod begin from ")
            dtnmArr.Add("Taxpriod ending on ")

            dtExcelName.Add("tin")
            dtExcelName.Add("assessment_year")

            dtExcelName.Add("TaxperiodStarton")
            dtExcelName.Add("TaxperiodEndon")


            ' ChkMainForm receives the workbook folder as its last argument; False means errors
            ' were found, and the message then points to Form52BErrors under that folder.
            If ReturnForm52B.Validate.ChkMainForm(dt, dttypeArr, dtlenArr, dtnmArr, dtExcelName, "Main_Form", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Visible = True
                ' On failure Linkmain stays enabled and reads Remove Errors, and PB21 shows its
                ' ErrorImage; on success the link is disabled, coloured green and labelled
                ' Success, and lblerr reports the XML folder.
                Linkmain.Enabled = True
                Linkmain.Text = "Remove Errors"
                PB21.Visible = True
                PB21.Image = PB21.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Drawing.Color.Green
                lblerr.Visible = True
                Linkmain.Enabled = False
                Linkmain.Text = "Success"
                Linkmain.ForeColor = Drawing.Color.Green
                PB21.Visible = True
                ' SuccessImage is passed the picture box itself, and its return value becomes that
                ' box's image.
                PB21.Image = SuccessImage(PB21)
            End If

        Catch ex As Exception
            ' ex is neither shown nor logged, so the user sees the same message whatever step
            ' failed.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", vbCritical)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as LinkMainForm_LinkClicked but for the Annexure_1 sheet, with ten
    ''' columns and CheckValues in place of ChkMainForm; results go to LinkAnnx1 and PB2, and lblerr
    ''' is shared with the other handler.
    ''' </summary>
    Private Sub lnkAnnexure1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure1.LinkClicked
        'First Check File Type
        Try
            ReturnForm52B.Validate.fso1 = New FileSystemObjectClass
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", vbCritical, "File not correct")
                Exit Sub
            End If

            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors")
            End If
            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML")
            End If
            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP")
            End If

            'Check if valid file
            If ReturnForm52B.Validate.ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_1", 10) = False Then
                ' Here ChkValidExcelFile gets the Annexure_1 name and 10; a False result stops the
                ' handler before dt is touched.
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                lblerr.Visible = True
                Exit Sub
            End If

            'Now move ahead;
            dt.Clear()
            dt.Dispose()

            SQL = "SELECT * FROM [Annexure_1$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_1")

            Dim dttypeArr As New ArrayList
            Dim dtlenArr As New ArrayList
            Dim dtnmArr As New ArrayList
            Dim dtExcelName As New ArrayList

            dttypeArr.Add("TIN")
            dttypeArr.Add("AYear")

            ' After TIN and assessment year come one Char column of length 250 for the form name
            ' and seven Number columns of length 18 for the counts and the covered amount.
            dttypeArr.Add("Char")
            dttypeArr.Add("Number")
            dttypeArr.Add("Number")
            dttypeArr.Add("Number")
            dttypeArr.Add("Number")
            dttypeArr.Add("Number")
            dttypeArr.Add("Number")
            dttypeArr.Add("Number")


            ' Entry 7 of the lists, for example, lines up as Number, "18", "Lost/Destroyed No.",
            ' lostno.
            dtlenArr.Add("11")
            dtlenArr.Add("9")

            dtlenArr.Add("250")
            dtlenArr.Add("18")
            dtlenArr.Add("18")
            dtlenArr.Add("18")
            dtlenArr.Add("18")
            dtlenArr.Add("18")
            dtlenArr.Add("18")
            dtlenArr.Add("18")

            dtnmArr.Add("Dealer TIN")
            dtnmArr.Add("Assessment Year")

            dtnmArr.Add("Form Name")
            dtnmArr.Add("Opening Balance No.")
            dtnmArr.Add("Received No.")
            dtnmArr.Add("Used No.")
            dtnmArr.Add("Used amount Coveded")
            dtnmArr.Add("Lost/Destroyed No.")
            dtnmArr.Add("Surrendered Total No.")
            dtnmArr.Add("Closing balance Total no.")

            dtExcelName.Add("tin")
            dtExcelName.Add("assessment_year")

            dtExcelName.Add("fname")
            dtExcelName.Add("openbalanceno")
            dtExcelName.Add("receivedno")
            dtExcelName.Add("usedno")
            dtExcelName.Add("amountcovered")
            dtExcelName.Add("lostno")
            dtExcelName.Add("surrenderedno")
            dtExcelName.Add("closingbalanceno")

            ' CheckValues takes the same argument order as ChkMainForm; False sends the user to
            ' Form52BErrors beside the workbook.
            If ReturnForm52B.Validate.CheckValues(dt, dttypeArr, dtlenArr, dtnmArr, dtExcelName, "Annexure_1", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Visible = True
                ' LinkAnnx1 and PB2 act like Linkmain and PB21 in the Main_Form handler; because
                ' lblerr is shared, its text reflects whichever handler ran last.
                LinkAnnx1.Enabled = True
                LinkAnnx1.Text = "Remove Errors"
                PB2.Visible = True
                PB2.Image = PB2.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Drawing.Color.Green
                lblerr.Visible = True
                LinkAnnx1.Enabled = False
                LinkAnnx1.Text = "Success"
                LinkAnnx1.ForeColor = Drawing.Color.Green
                PB2.Visible = True
                PB2.Image = SuccessImage(PB2)
            End If

        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", vbCritical)
        End Try

    End Sub

End Class
