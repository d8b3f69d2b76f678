' Validates worksheets Annexure_2 through Annexure_6 of the workbook chosen in OpenFileDialog1,
' with one link click per sheet. Each handler takes the same path: it checks the file name and
' makes sure the Form52BErrors, XML and ZIP folders exist beside the workbook. It then calls
' ChkValidExcelFile with the sheet name and a column count, loads the sheet into dt through
' SqlDataFunctions.LoadData, and passes it to CheckValues with four parallel lists that describe
' each column. All handlers share the form fields fso1, dt and SQL and the status label lblerr, so
' the sheet clicked last decides the message shown. The Boolean from CheckValues picks either a
' red error state or a green success state for that sheet's link and picture box.
Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the Annexure_2 link, whose sheet has seven columns. The four handlers below follow
    ''' the same flow, so their comments note mainly what differs. OpenFileDialog1.FileName must
    ''' already hold the chosen workbook path, because nothing here opens the dialog.
    ''' </summary>
    Private Sub lnkAnnexure2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure2.LinkClicked
        Try
            fso1 = New Scripting.FileSystemObject
            ' UCase makes the name test case-insensitive, and GetFileName drops the folder part.
            ' So "C:\Returns\returnform52b.xlsx" passes, while any other file name only gets the
            ' message box and nothing else on the form changes.
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
            Else
                ' Each folder is created in the workbook's own directory. FolderExists is tested
                ' first because FileSystemObject.CreateFolder raises an error when the folder
                ' already exists, which would land in the Catch and stop every click after the
                ' first.
                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP")
                End If

                ' The structure check runs before any rows are read, and the 7 equals the number
                ' of entries each of the four lists below receives. On failure the sub exits with
                ' only lblerr changed, so LinkAnnx2 and PB4 keep whatever state they had.
                If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_2", 7) = False Then
                    lblerr.ForeColor = Color.Red
                    lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                    lblerr.Visible = True
                    Exit Sub
                End If
                ' dt is cleared and disposed before LoadData assigns a new table to it, so rows
                ' from a sheet checked earlier cannot mix with this sheet's rows.
                dt.Clear()
                dt.Dispose()
                ' The bracketed sheet name with a trailing $ addresses the whole worksheet. SELECT
                ' * returns its columns in sheet order, which is the order the lists below rely
                ' on.
                SQL = "SELECT * FROM [Annexure_2$]"

                dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_2")

                ' The four lists are parallel: entry i of each list describes the same column.
                ' Adding, removing or reordering a column means changing all four lists at the
                ' same index, and also the count given to ChkValidExcelFile.
                Dim DataTypeList As New ArrayList()
                Dim FieldSizeList As New ArrayList()
                Dim FieldNameList As New ArrayList()
                Dim ValueList As New ArrayList()

                ' For example, index 0 pairs type "TIN" with size "11", display name "Dealer TIN"
                ' and key "tin". Index 1 pairs "AYear" with "9", "Assessment Year" and
                ' "assessment_year".
                DataTypeList.Add("TIN")
                DataTypeList.Add("AYear")
                DataTypeList.Add("Char")
                DataTypeList.Add("Char")
                DataTypeList.Add("Number")
                DataTypeList.Add("Number")
                DataTypeList.Add("Number")

                ' Sizes are stored as strings rather than numbers, so whatever reads them has to
                ' convert them. Each of the three amount columns allows "18".
                FieldSizeList.Add("11")
                FieldSizeList.Add("9")
                FieldSizeList.Add("6")
                FieldSizeList.Add("250")
                FieldSizeList.Add("18")
                FieldSizeList.Add("18")
                FieldSizeList.Add("18")

                FieldNameList.Add("Dealer TIN")
                FieldNameList.Add("Assessment Year")
                FieldNameList.Add("Code")
                ' The fourth column (index 3) has type "Char" and size "250" but an empty display
                ' name, and ValueList below gives it an empty key as well.
                FieldNameList.Add("")
                FieldNameList.Add("Vat goods Amount")
                FieldNameList.Add("Non Vat goods Amount")
                FieldNameList.Add("Exempt  goods Amount")

                ' The first two keys here use lower case and an underscore, unlike the "DealerTin"
                ' and "AssYear" keys used by the other annexures.
                ValueList.Add("tin")
                ValueList.Add("assessment_year")
                ValueList.Add("Code")
                ValueList.Add("")
                ValueList.Add("VatgoodsAmount")
                ValueList.Add("NonVatgoodsAmount")
                ValueList.Add("ExemptgoodsAmount")

                ' The row count is tested after the lists are built but before CheckValues. An
                ' empty sheet therefore changes only the link text, and lblerr, PB4 and
                ' LinkAnnx2's Enabled state stay as they were.
                If dt.Rows.Count = 0 Then
                    LinkAnnx2.Text = "No Data Found.."
                    Return
                End If

                ' The sheet name and the workbook's folder are passed along with dt and the lists.
                ' The messages in both branches point to the Form52BErrors and XML folders under
                ' that same folder.
                If CheckValues(dt, DataTypeList, FieldSizeList, FieldNameList, ValueList, "Annexure_2", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                    lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                    lblerr.ForeColor = Color.Red
                    lblerr.Visible = True
                    ' In the error branch the link stays enabled and its text becomes "Remove
                    ' Errors". After editing the workbook, the user can click it again to rerun
                    ' the whole sequence from the file-name check onward.
                    LinkAnnx2.Enabled = True
                    LinkAnnx2.Text = "Remove Errors"
                    PB4.Visible = True
                    PB4.Image = PB4.ErrorImage
                Else
                    lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                    lblerr.ForeColor = Color.Green
                    lblerr.Visible = True
                    ' On success the link is disabled and turned green, so this sheet cannot be
                    ' run again from this link unless other code re-enables it.
                    LinkAnnx2.Enabled = False
                    LinkAnnx2.Text = "Success"
                    LinkAnnx2.ForeColor = Color.Green
                    PB4.Visible = True
                    ' PB4 shows its own ErrorImage when the check fails, but shows the image
                    ' returned by SuccessImage(PB4) when it passes.
                    PB4.Image = SuccessImage(PB4)
                End If
            End If
        Catch ex As Exception
            ' Any exception from the folder calls, LoadData, CheckValues or the control updates
            ' lands here. The ex details are not shown to the user, and any control changed before
            ' the failure keeps its new state.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Annexure_3 link. Unlike Annexure_2, this sheet has six columns and no entry with
    ''' an empty name, and its results go to LinkAnnx3 and PB5.
    ''' </summary>
    Private Sub lnkAnnexure3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure3.LinkClicked
        Try
            fso1 = New Scripting.FileSystemObject
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
            Else
                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP")
                End If

                ' The count 6 matches the six entries each list below receives.
                If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_3", 6) = False Then
                    lblerr.ForeColor = Color.Red
                    lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                    lblerr.Visible = True
                    Exit Sub
                End If

                dt.Clear()
                dt.Dispose()
                SQL = "SELECT * FROM [Annexure_3$]"

                dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_3")

                Dim DataTypeList As New ArrayList()
                Dim FieldSizeList As New ArrayList()
                Dim FieldNameList As New ArrayList()
                Dim ValueList As New ArrayList()

                ' The layout is TIN (11), assessment year (9), a "Char" commodity name of up to
                ' 200, then three "Number" columns of size 18 for tax rate, purchase turnover and
                ' purchase tax.
                DataTypeList.Add("TIN")
                DataTypeList.Add("AYear")
                DataTypeList.Add("Char")
                DataTypeList.Add("Number")
                DataTypeList.Add("Number")
                DataTypeList.Add("Number")

                FieldSizeList.Add("11")
                FieldSizeList.Add("9")
                FieldSizeList.Add("200")
                FieldSizeList.Add("18")
                FieldSizeList.Add("18")
                FieldSizeList.Add("18")

                FieldNameList.Add("Dealer TIN")
                FieldNameList.Add("Assessment Year")
                FieldNameList.Add("Commodity Name")
                FieldNameList.Add("Tax Rate")
                FieldNameList.Add("Turnover on Purchase")
                FieldNameList.Add("Purchase Tax Amount")

                ' The keys switch to the "DealerTin" and "AssYear" spelling, which the Annexure_4
                ' to Annexure_6 handlers also use.
                ValueList.Add("DealerTin")
                ValueList.Add("AssYear")
                ValueList.Add("CommName")
                ValueList.Add("TaxRate")
                ValueList.Add("PurchaseAmount")
                ValueList.Add("PurchaseTaxAmount")

                ' As in the Annexure_2 handler, an empty sheet changes only LinkAnnx3's text and
                ' returns before CheckValues is reached.
                If dt.Rows.Count = 0 Then
                    LinkAnnx3.Text = "No Data Found.."
                    Return
                End If

                ' A failure leaves LinkAnnx3 enabled for another run. A success disables it and
                ' sets PB5 to the image from SuccessImage(PB5).
                If CheckValues(dt, DataTypeList, FieldSizeList, FieldNameList, ValueList, "Annexure_3", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                    lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                    lblerr.ForeColor = Color.Red
                    lblerr.Visible = True
                    LinkAnnx3.Enabled = True
                    LinkAnnx3.Text = "Remove Errors"
                    PB5.Visible = True
                    PB5.Image = PB5.ErrorImage
                Else
                    lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                    lblerr.ForeColor = Color.Green
                    lblerr.Visible = True
                    LinkAnnx3.Enabled = False
                    LinkAnnx3.Text = "Success"
                    LinkAnnx3.ForeColor = Color.Green
                    PB5.Visible = True
                    PB5.Image = SuccessImage(PB5)
                End If
            End If
        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Annexure_4 link, the narrowest sheet with five columns. Its results go to
    ''' LinkAnnx4 and PB6.
    ''' </summary>
    Private Sub lnkAnnexure4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure4.LinkClicked
        Try
            fso1 = New Scripting.FileSystemObject
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
            Else
                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP")
                End If

                ' The count 5 matches the five entries each list below receives.
                If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_4", 5) = False Then
                    lblerr.ForeColor = Color.Red
                    lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                    lblerr.Visible = True
                    Exit Sub
                End If

                dt.Clear()
                dt.Dispose()

                SQL = "SELECT * FROM [Annexure_4$]"

                dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_4")

                Dim DataTypeList As New ArrayList()
                Dim FieldSizeList As New ArrayList()
                Dim FieldNameList As New ArrayList()
                Dim ValueList As New ArrayList()

                DataTypeList.Add("TIN")
                DataTypeList.Add("AYear")
                ' Index 2 is a "Char" code of size 6. Index 3 is a "Char" column of size 300 whose
                ' display name and key are both empty, the same pattern as the fourth Annexure_2
                ' column but with a larger size.
                DataTypeList.Add("Char")
                DataTypeList.Add("Char")
                DataTypeList.Add("Number")

                FieldSizeList.Add("11")
                FieldSizeList.Add("9")
                FieldSizeList.Add("6")
                FieldSizeList.Add("300")
                FieldSizeList.Add("18")

                FieldNameList.Add("Dealer TIN")
                FieldNameList.Add("Assessment Year")
                FieldNameList.Add("Code")
                FieldNameList.Add("")
                ' The only "Number" column is at index 4, with size 18, and is keyed "Amount".
                FieldNameList.Add("Amount")

                ValueList.Add("DealerTin")
                ValueList.Add("AssYear")
                ValueList.Add("Code")
                ValueList.Add("")
                ValueList.Add("Amount")

                ' An empty sheet stops here and changes only LinkAnnx4's text.
                If dt.Rows.Count = 0 Then
                    LinkAnnx4.Text = "No Data Found.."
                    Return
                End If

                ' The error branch keeps LinkAnnx4 enabled so the sheet can be rechecked. The
                ' success branch disables it and uses SuccessImage(PB6).
                If CheckValues(dt, DataTypeList, FieldSizeList, FieldNameList, ValueList, "Annexure_4", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                    lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                    lblerr.ForeColor = Color.Red
                    lblerr.Visible = True
                    LinkAnnx4.Enabled = True
                    LinkAnnx4.Text = "Remove Errors"
                    PB6.Visible = True
                    PB6.Image = PB6.ErrorImage
                Else
                    lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                    lblerr.ForeColor = Color.Green
                    lblerr.Visible = True
                    LinkAnnx4.Enabled = False
                    LinkAnnx4.Text = "Success"
                    LinkAnnx4.ForeColor = Color.Green
                    PB6.Visible = True
                    PB6.Image = SuccessImage(PB6)
                End If
            End If
        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Annexure_5 link. Its column types and sizes match Annexure_3 exactly; only the
    ''' names and keys of the last two columns differ. Results go to LinkAnnx5 and PB7.
    ''' </summary>
    Private Sub lnkAnnexure5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure5.LinkClicked
        Try
            fso1 = New Scripting.FileSystemObject
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
            Else
                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP")
                End If

                ' The count 6 matches the six entries per list, the same as for Annexure_3.
                If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_5", 6) = False Then
                    lblerr.ForeColor = Color.Red
                    lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                    lblerr.Visible = True
                    Exit Sub
                End If
                dt.Clear()
                dt.Dispose()
                SQL = "SELECT * FROM [Annexure_5$]"

                dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_5")

                Dim DataTypeList As New ArrayList()
                Dim FieldSizeList As New ArrayList()
                Dim FieldNameList As New ArrayList()
                Dim ValueList As New ArrayList()

                DataTypeList.Add("TIN")
                DataTypeList.Add("AYear")
                DataTypeList.Add("Char")
                DataTypeList.Add("Number")
                DataTypeList.Add("Number")
                DataTypeList.Add("Number")

                FieldSizeList.Add("11")
                FieldSizeList.Add("9")
                FieldSizeList.Add("200")
                FieldSizeList.Add("18")
                FieldSizeList.Add("18")
                FieldSizeList.Add("18")

                FieldNameList.Add("Dealer TIN")
                FieldNameList.Add("Assessment Year")
                FieldNameList.Add("Commodity Name")
                FieldNameList.Add("Tax Rate")
                ' "Taxable  turnover" contains two spaces while its key "Taxableturnover" has
                ' none, which shows that display names and keys are independent strings.
                FieldNameList.Add("Taxable  turnover")
                FieldNameList.Add("Tax Amount")

                ValueList.Add("DealerTin")
                ValueList.Add("AssYear")
                ValueList.Add("CommName")
                ValueList.Add("TaxRate")
                ValueList.Add("Taxableturnover")
                ValueList.Add("TaxAmount")

                ' As in the other handlers, zero rows changes only LinkAnnx5's text and skips
                ' CheckValues.
                If dt.Rows.Count = 0 Then
                    LinkAnnx5.Text = "No Data Found.."
                    Return
                End If

                ' Failure leaves LinkAnnx5 enabled and shows PB7's ErrorImage. Success disables
                ' the link and uses SuccessImage(PB7).
                If CheckValues(dt, DataTypeList, FieldSizeList, FieldNameList, ValueList, "Annexure_5", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                    lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                    lblerr.ForeColor = Color.Red
                    lblerr.Visible = True
                    LinkAnnx5.Enabled = True
                    LinkAnnx5.Text = "Remove Errors"
                    PB7.Visible = True
                    PB7.Image = PB7.ErrorImage
                Else
                    lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                    lblerr.ForeColor = Color.Green
                    lblerr.Visible = True
                    LinkAnnx5.Enabled = False
                    LinkAnnx5.Text = "Success"
                    LinkAnnx5.ForeColor = Color.Green
                    PB7.Visible = True
                    PB7.Image = SuccessImage(PB7)
                End If
            End If
        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Annexure_6 link. All four lists are identical to those for Annexure_5, so both
    ''' sheets are checked by the same rules and differ only in sheet name, link LinkAnnx6 and
    ''' picture box PB8.
    ''' </summary>
    Private Sub lnkAnnexure6_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure6.LinkClicked
        Try
            fso1 = New Scripting.FileSystemObject
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
            Else
                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML")
                End If

                If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP") = False Then
                    fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP")
                End If

                ' The count 6 again matches the six entries each list receives.
                If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_6", 6) = False Then
                    lblerr.ForeColor = Color.Red
                    lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                    lblerr.Visible = True
                    Exit Sub
                End If
                dt.Clear()
                dt.Dispose()
                SQL = "SELECT * FROM [Annexure_6$]"

                dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_6")

                Dim DataTypeList As New ArrayList()
                Dim FieldSizeList As New ArrayList()
                Dim FieldNameList As New ArrayList()
                Dim ValueList As New ArrayList()

                DataTypeList.Add("TIN")
                DataTypeList.Add("AYear")
                DataTypeList.Add("Char")
                DataTypeList.Add("Number")
                DataTypeList.Add("Number")
                DataTypeList.Add("Number")

                FieldSizeList.Add("11")
                FieldSizeList.Add("9")
                FieldSizeList.Add("200")
                FieldSizeList.Add("18")
                FieldSizeList.Add("18")
                FieldSizeList.Add("18")

                FieldNameList.Add("Dealer TIN")
                FieldNameList.Add("Assessment Year")
                FieldNameList.Add("Commodity Name")
                FieldNameList.Add("Tax Rate")
                FieldNameList.Add("Taxable  turnover")
                FieldNameList.Add("Tax Amount")

                ValueList.Add("DealerTin")
                ValueList.Add("AssYear")
                ValueList.Add("CommName")
                ValueList.Add("TaxRate")
                ValueList.Add("Taxableturnover")
                ValueList.Add("TaxAmount")

                If dt.Rows.Count = 0 Then
                    LinkAnnx6.Text = "No Data Found.."
                    ' Exit Sub has the same effect here as the Return used by the other handlers,
                    ' because a Sub returns no value.
                    Exit Sub
                End If

                ' Failure keeps LinkAnnx6 enabled for a rerun. Success disables it and shows
                ' SuccessImage(PB8), and in both cases lblerr reports the matching folder.
                If CheckValues(dt, DataTypeList, FieldSizeList, FieldNameList, ValueList, "Annexure_6", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                    lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                    lblerr.ForeColor = Color.Red
                    lblerr.Visible = True
                    LinkAnnx6.Enabled = True
                    LinkAnnx6.Text = "Remove Errors"
                    PB8.Visible = True
                    PB8.Image = PB8.ErrorImage
                Else
                    lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                    lblerr.ForeColor = Color.Green
                    lblerr.Visible = True
                    LinkAnnx6.Enabled = False
                    LinkAnnx6.Text = "Success"
                    LinkAnnx6.ForeColor = Color.Green
                    PB8.Visible = True
                    PB8.Image = SuccessImage(PB8)
                End If
            End If
        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
