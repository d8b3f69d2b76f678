' Checks annexure sheets 12 through 16 of the workbook picked in OpenFileDialog1, with one
' link-click handler per sheet, and reports the outcome on the form. Every handler follows the
' same path: confirm the workbook's file name, make the Form52BErrors, XML and ZIP folders beside
' it, check the sheet with ChkValidExcelFile, load it with SqlDataFunctions.LoadData, build four
' position-matched column lists and pass them with the rows to a checker. The handlers share fso1,
' SQL and dt, so each click replaces what the previous one left in them. Results show in lblerr,
' in the sheet's LinkAnnx label and in its PB picture box, and any exception ends in one fixed
' message box.
Imports System.IO
Imports System.Data.OleDb
Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the Annexure_12 check when its link is clicked. Unlike the four handlers below, it
    ''' hands the rows to CheckGridValues rather than CheckValues, with the same argument order.
    ''' </summary>
    Private Sub lnkAnnexure12_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure12.LinkClicked
        Try


            ' A new FileSystemObject is built on every click and stored in fso1, replacing the one
            ' left by any earlier handler.
            fso1 = New Scripting.FileSystemObject
            ' The name is upper-cased first, so "ReturnForm52B.xlsx" also passes. A file is turned
            ' away only when its name differs from both literals, and here both are
            ' RETURNFORM52B.XLSX, so that is the only name accepted. Only the file name is
            ' compared, not its folder.
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If
            ' Each folder is made only when FolderExists reports it missing, so repeat clicks
            ' reuse it. The folders are made before the sheet checks, so they exist even when a
            ' later step rejects the file.
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")
            End If
            ' The 5 here equals the number of entries each of the four lists below receives. The
            ' later handlers pass 9, 7, 8 and 5 to match their own lists, so adding a column means
            ' changing both places.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_12", 5) = False Then
                lblerr.ForeColor = Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.returns-portal.example"
                lblerr.Visible = True
                Exit Sub
            End If
            ' The rows from any earlier load are cleared and the old result disposed before dt is
            ' pointed at the newly loaded sheet.
            dt.Clear()
            dt.Dispose()
            ' The sheet name in square brackets with a trailing $ is how the OLE DB Excel
            ' providers address a whole worksheet. The same sheet name is also passed to LoadData.
            SQL = "SELECT * FROM [Annexure_12$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_12")
            ' The four lists are read in step by position, as the numbered trailing comments mark,
            ' so entry N of each describes column N of the sheet. DescCol gives a type tag,
            ' maxlength a length held as a string, MinLength a caption and colname a field name.
            ' All four lists must keep the same count.
            Dim DescCol As New ArrayList
            Dim maxlength As New ArrayList
            Dim MinLength As New ArrayList
            Dim colname As New ArrayList
            DescCol.Add("TIN") '1
            DescCol.Add("AYear") '2
            DescCol.Add("Char") '3
            DescCol.Add("Char") '4
            DescCol.Add("Number") '5
            ' For the first column, the TIN tag pairs with "11", the caption "Dealer TIN" and the
            ' name DealerTin. These first two positions are the same in all five handlers.
            maxlength.Add("11") '1
            maxlength.Add("9") '2
            maxlength.Add("6") '3
            maxlength.Add("250") '4
            maxlength.Add("18") '5

            MinLength.Add("Dealer TIN") ' 1
            MinLength.Add("Assessment Year") ' 2
            MinLength.Add("Code") '3
            MinLength.Add("") '4
            MinLength.Add("Amount") '5
            colname.Add("DealerTin") ' 1
            colname.Add("AssYear") ' 2
            colname.Add("Code") ' 3
            colname.Add("") ' 4
            colname.Add("Amount") ' 5
            ' An empty sheet only relabels the link. lblerr, the picture box and the link's
            ' enabled state are left as the previous click set them.
            If dt.Rows.Count = 0 Then
                LinkAnnx12.Text = "No Data Found.."

                Exit Sub
            End If
            ' The checker gets the workbook's folder, the same one under which Form52BErrors was
            ' made, and the failure message below points the user there.
            If CheckGridValues(dt, DescCol, maxlength, MinLength, colname, "Annexure_12", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString()) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\Form52BErrors"
                lblerr.ForeColor = Color.Red
                lblerr.Visible = True
                ' On failure the link stays enabled and reads "Remove Errors", so the user can
                ' correct the sheet and click again. PB14 shows its ErrorImage.
                LinkAnnx12.Enabled = True
                LinkAnnx12.Text = "Remove Errors"
                PB14.Visible = True
                PB14.Image = PB14.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\XML"
                lblerr.ForeColor = Color.Green
                lblerr.Visible = True
                ' Success disables the link and turns it green, so this annexure is not checked
                ' again from the same link.
                LinkAnnx12.Enabled = False
                LinkAnnx12.Text = "Success"
                LinkAnnx12.ForeColor = Color.Green
                ' On success PB14 gets back its own image, in place of an ErrorImage left by an
                ' earlier check.
                PB14.Visible = True
                PB14.Image = SuccessImage(PB14)
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception from the steps above lands here, including one from folder creation or
            ' loading. Nothing on the form is changed in this branch; only a message box is shown.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the Annexure_13 check when its link is clicked. It repeats the Annexure_12 steps with
    ''' nine columns and uses CheckValues as the checker.
    ''' </summary>
    Private Sub lnkAnnexure13_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure13.LinkClicked
        Try


            fso1 = New Scripting.FileSystemObject
            ' As above, both compared names are RETURNFORM52B.XLSX, so only that name, in any
            ' letter case, gets past this check.
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")
            End If
            ' The 9 here matches the nine entries added to each list below.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_13", 9) = False Then
                lblerr.ForeColor = Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.returns-portal.example"
                lblerr.Visible = True
                Exit Sub
            End If
            dt.Clear()
            dt.Dispose()
            SQL = "SELECT * FROM [Annexure_13$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_13")
            Dim DescCol As New ArrayList
            Dim maxlength As New ArrayList
            Dim MinLength As New ArrayList
            Dim colname As New ArrayList
            ' Column 7 is the only Date-tagged column here, with maxlength "10". The Number
            ' columns all get "18" and the two Char bank columns get "250".
            DescCol.Add("TIN") '1
            DescCol.Add("AYear") '2
            DescCol.Add("Number") '3
            DescCol.Add("Number") '4
            DescCol.Add("Char") '5
            DescCol.Add("Number") '6
            DescCol.Add("Date") '7
            DescCol.Add("Char") '8
            DescCol.Add("Char") '9

            maxlength.Add("11") '1
            maxlength.Add("9") '2
            maxlength.Add("18") '3
            maxlength.Add("18") '4
            maxlength.Add("10") '5
            maxlength.Add("18") '6
            maxlength.Add("10") '7
            maxlength.Add("250") '8
            maxlength.Add("250") '9

            ' The caption for column 3 ends in a space, and every caption is passed on exactly as
            ' written.
            MinLength.Add("Dealer TIN") ' 1
            MinLength.Add("Assessment Year") ' 2
            MinLength.Add("No. of Form XXXI ") ' 3
            MinLength.Add("Amount of TDS") ' 4
            MinLength.Add("Month") ' 5
            MinLength.Add("Diposited Amount") ' 6
            MinLength.Add("Deposite Date") ' 7
            MinLength.Add("Bank Name") ' 8
            MinLength.Add("Branch of Bank") ' 9


            ' The field names here use underscores, such as No_FormXXXI and Bank_Branch, and they
            ' pair by position with the captions above.
            colname.Add("DealerTin") ' 1
            colname.Add("AssYear") ' 2
            colname.Add("No_FormXXXI") ' 3
            colname.Add("TDSAmount") ' 4
            colname.Add("Month") ' 5
            colname.Add("Diposited_Amount") ' 6
            colname.Add("Deposite_Date") ' 7
            colname.Add("Bank_Name") ' 8
            colname.Add("Bank_Branch") ' 9
            ' As in the other handlers, an empty sheet changes only LinkAnnx13's text.
            If dt.Rows.Count = 0 Then
                LinkAnnx13.Text = "No Data Found.."

                Exit Sub
            End If
            ' CheckValues returning False selects the error branch, whose message names the
            ' Form52BErrors folder created earlier.
            If CheckValues(dt, DescCol, maxlength, MinLength, colname, "Annexure_13", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString()) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\Form52BErrors"
                lblerr.ForeColor = Color.Red
                lblerr.Visible = True
                LinkAnnx13.Enabled = True
                LinkAnnx13.Text = "Remove Errors"
                PB15.Visible = True
                PB15.Image = PB15.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\XML"
                lblerr.ForeColor = Color.Green
                lblerr.Visible = True
                LinkAnnx13.Enabled = False
                LinkAnnx13.Text = "Success"
                LinkAnnx13.ForeColor = Color.Green
                PB15.Visible = True
                PB15.Image = SuccessImage(PB15)
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

   
    ''' <summary>
    ''' Runs the Annexure_14 check when its link is clicked. It has seven columns and uses
    ''' CheckValues; apart from the lists and control names, it repeats the Annexure_13 steps.
    ''' </summary>
    Private Sub lnkAnnexure14_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure14.LinkClicked
        Try


            fso1 = New Scripting.FileSystemObject
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")
            End If
            ' The 7 here matches the seven entries in each list below.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_14", 7) = False Then
                lblerr.ForeColor = Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.returns-portal.example"
                lblerr.Visible = True
                Exit Sub
            End If
            dt.Clear()
            dt.Dispose()
            SQL = "SELECT * FROM [Annexure_14$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_14")
            Dim DescCol As New ArrayList
            Dim maxlength As New ArrayList
            Dim MinLength As New ArrayList
            Dim colname As New ArrayList
            ' Here Month is tagged Char with maxlength "3", and the Date column sits last at
            ' position 7.
            DescCol.Add("TIN") '1
            DescCol.Add("AYear") '2
            DescCol.Add("Char") '3
            DescCol.Add("Number") '4
            DescCol.Add("Char") '5
            DescCol.Add("Char") '6
            DescCol.Add("Date") '7

            maxlength.Add("11") '1
            maxlength.Add("9") '2
            maxlength.Add("3") '3
            maxlength.Add("18") '4
            maxlength.Add("5") '5
            maxlength.Add("20") '6
            maxlength.Add("10") '7

            MinLength.Add("Dealer TIN") ' 1
            MinLength.Add("Assessment Year") ' 2
            MinLength.Add("Month") ' 3
            MinLength.Add("Amount") ' 4
            ' Position 5 shows how the lists pair up: the caption "Year from which adjusted" goes
            ' with the tag Char, maxlength "5" and field name Year.
            MinLength.Add("Year from which adjusted") ' 5
            MinLength.Add("Form XXXIII-A Order No.") ' 6
            MinLength.Add("Date") ' 7

            colname.Add("DealerTin") ' 1
            colname.Add("AssYear") ' 2
            colname.Add("Month") ' 3
            colname.Add("Amount") ' 4
            colname.Add("Year") ' 5
            colname.Add("Orderno") ' 6
            colname.Add("Date") ' 7

            If dt.Rows.Count = 0 Then
                LinkAnnx14.Text = "No Data Found.."

                Exit Sub
            End If
            ' On False, LinkAnnx14 and PB16 switch to the error state; on True they switch to the
            ' success state, as in the Annexure_12 handler.
            If CheckValues(dt, DescCol, maxlength, MinLength, colname, "Annexure_14", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString()) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\Form52BErrors"
                lblerr.ForeColor = Color.Red
                lblerr.Visible = True
                LinkAnnx14.Enabled = True
                LinkAnnx14.Text = "Remove Errors"
                PB16.Visible = True
                PB16.Image = PB16.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\XML"
                lblerr.ForeColor = Color.Green
                lblerr.Visible = True
                LinkAnnx14.Enabled = False
                LinkAnnx14.Text = "Success"
                LinkAnnx14.ForeColor = Color.Green
                PB16.Visible = True
                PB16.Image = SuccessImage(PB16)
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

   
    ''' <summary>
    ''' Runs the Annexure_15 check when its link is clicked. It has eight columns and follows the
    ''' same steps as the handlers above, but its file-name test accepts two names.
    ''' </summary>
    Private Sub lnkAnnexure15_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure15.LinkClicked
        Try


            fso1 = New Scripting.FileSystemObject
            ' Here the two literals differ, so either RETURNFORM52B.XLSX or RETURNFORM52A.XLSX is
            ' accepted, in any letter case. A file named returnform52a.xlsx gets through here,
            ' while the three handlers above refuse it.
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52A.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If
            ' The errors folder keeps the Form52BErrors name whichever of the two workbooks was
            ' chosen.
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")
            End If
            ' The 8 here matches the eight entries in each list below.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_15", 8) = False Then
                lblerr.ForeColor = Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.returns-portal.example"
                lblerr.Visible = True
                Exit Sub
            End If
            dt.Clear()
            dt.Dispose()
            SQL = "SELECT * FROM [Annexure_15$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_15")
            Dim DescCol As New ArrayList
            Dim maxlength As New ArrayList
            Dim MinLength As New ArrayList
            Dim colname As New ArrayList
            ' Date sits at position 6, and the two bank columns follow at 7 and 8 with maxlength
            ' "200" and "250".
            DescCol.Add("TIN") '1
            DescCol.Add("AYear") '2
            DescCol.Add("Char") '3
            DescCol.Add("Number") '4
            DescCol.Add("Char") '5
            DescCol.Add("Date") '6
            DescCol.Add("Char") '7
            DescCol.Add("Char") '8


            maxlength.Add("11") '1
            maxlength.Add("9") '2
            maxlength.Add("3") '3
            maxlength.Add("18") '4
            maxlength.Add("20") '5
            maxlength.Add("10") '6
            maxlength.Add("200") '7
            maxlength.Add("250") '8

            MinLength.Add("Dealer TIN") ' 1
            MinLength.Add("Assessment Year") ' 2
            MinLength.Add("Month") ' 3
            MinLength.Add("Amount") ' 4
            MinLength.Add("TC Number") ' 5
            MinLength.Add("Date") ' 6
            MinLength.Add("Name of Bank") ' 7
            MinLength.Add("Address  of  the  Branch") ' 8

            colname.Add("DealerTin") ' 1
            colname.Add("AssYear") ' 2
            colname.Add("Month") ' 3
            colname.Add("Amount") ' 4
            colname.Add("TCno") ' 5
            colname.Add("Date") ' 6
            colname.Add("BankName") ' 7
            colname.Add("Address_Branch") ' 8
            ' An empty sheet relabels LinkAnnx15 only.
            If dt.Rows.Count = 0 Then
                LinkAnnx15.Text = "No Data Found.."

                Exit Sub
            End If
            If CheckValues(dt, DescCol, maxlength, MinLength, colname, "Annexure_15", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString()) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\Form52BErrors"
                lblerr.ForeColor = Color.Red
                lblerr.Visible = True
                LinkAnnx15.Enabled = True
                LinkAnnx15.Text = "Remove Errors"
                PB17.Visible = True
                PB17.Image = PB17.ErrorImage
                Exit Sub
            Else
                ' The success text reports the XML folder beside the workbook, which this handler
                ' created at its start.
                lblerr.Text = "XML Files created at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\XML"
                lblerr.ForeColor = Color.Green
                lblerr.Visible = True
                LinkAnnx15.Enabled = False
                LinkAnnx15.Text = "Success"
                LinkAnnx15.ForeColor = Color.Green
                PB17.Visible = True
                PB17.Image = SuccessImage(PB17)
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

   
    ''' <summary>
    ''' Runs the Annexure_16 check when its link is clicked. It uses the same five column
    ''' descriptions as Annexure_12, checks them with CheckValues and accepts both workbook names,
    ''' as the Annexure_15 handler does.
    ''' </summary>
    Private Sub lnkAnnexure16_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure16.LinkClicked
        Try


            fso1 = New Scripting.FileSystemObject
            ' Accepts RETURNFORM52B.XLSX or RETURNFORM52A.XLSX in any letter case, as in the
            ' Annexure_15 handler.
            If UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52A.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            End If
            If fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then
                fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")
            End If
            ' The 5 here matches the five entries in each list below, as for Annexure_12.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_16", 5) = False Then
                lblerr.ForeColor = Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.returns-portal.example"
                lblerr.Visible = True
                Exit Sub
            End If
            dt.Clear()
            dt.Dispose()
            SQL = "SELECT * FROM [Annexure_16$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_16")
            Dim DescCol As New ArrayList
            Dim maxlength As New ArrayList
            Dim MinLength As New ArrayList
            Dim colname As New ArrayList
            ' These lists match the Annexure_12 lists entry for entry, but they are built
            ' separately, so a change to one set does not carry over to the other.
            DescCol.Add("TIN") '1
            DescCol.Add("AYear") '2
            DescCol.Add("Char") '3
            DescCol.Add("Char") '4
            DescCol.Add("Number") '5

            maxlength.Add("11") '1
            maxlength.Add("9") '2
            maxlength.Add("6") '3
            maxlength.Add("250") '4
            maxlength.Add("18") '5

            MinLength.Add("Dealer TIN") ' 1
            MinLength.Add("Assessment Year") ' 2
            MinLength.Add("Code") '3
            MinLength.Add("") '4
            MinLength.Add("Amount") '5
            colname.Add("DealerTin") ' 1
            colname.Add("AssYear") ' 2
            colname.Add("Code") ' 3
            colname.Add("") ' 4
            colname.Add("Amount") ' 5
            ' An empty sheet relabels LinkAnnx16 only, and the earlier status stays on lblerr and
            ' PB18.
            If dt.Rows.Count = 0 Then
                LinkAnnx16.Text = "No Data Found.."

                Exit Sub
            End If
            ' The checker gets the sheet name Annexure_16 and the workbook folder, and the failure
            ' message sends the user to Form52BErrors under that folder.
            If CheckValues(dt, DescCol, maxlength, MinLength, colname, "Annexure_16", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString()) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\Form52BErrors"
                lblerr.ForeColor = Color.Red
                lblerr.Visible = True
                LinkAnnx16.Enabled = True
                LinkAnnx16.Text = "Remove Errors"
                PB18.Visible = True
                PB18.Image = PB18.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " + System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString + "\XML"
                lblerr.ForeColor = Color.Green
                lblerr.Visible = True
                LinkAnnx16.Enabled = False
                LinkAnnx16.Text = "Success"
                LinkAnnx16.ForeColor = Color.Green
                PB18.Visible = True
                PB18.Image = SuccessImage(PB18)
                Exit Sub
            End If
        Catch ex As Exception
            ' As in every handler, the exception's own details are not shown; only the fixed
            ' message appears.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
