' Five link handlers on the menu form each check one annexure sheet, Annexure_7 to Annexure_11, of
' the workbook chosen through OpenFileDialog1. Every handler runs the same sequence: confirm the
' file name, make the Form52BErrors, XML and ZIP folders beside the workbook, check the sheet with
' ReturnForm52B.Validate.ChkValidExcelFile, and load its rows into the form-level table dt through
' SqlDataFunctions.LoadData. It then describes each column in four parallel lists and passes the
' table and lists to ReturnForm52B.Validate.CheckValues. The Boolean from CheckValues sets the
' shared status label lblerr and that annexure's own link label and picture box. The handlers
' share dt, SQL, lblerr and Validate.fso1, so each click overwrites what the previous click left
' there, and no handler needs another to have run first.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Drawing
Imports System.Collections
Imports System.Xml.XPath
Imports System.Web


Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the five-field Annexure_7 sheet and reports through lblerr, LinkAnnx7 and PB9.
    ''' Nothing is returned, and all feedback goes to controls or message boxes.
    ''' </summary>
    Private Sub lnkAnnexure7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure7.LinkClicked
        ' The four lists are parallel: entry i of each one describes the same sheet field. Every
        ' Add below must be matched in the other three lists at the same position, or CheckValues
        ' will pair a field with the wrong settings.
        Dim ValidList As ArrayList
        Dim ValNamesList As ArrayList
        Dim DataTypeList As ArrayList
        Dim ValDataList As ArrayList
        Try
            ' A fresh FileSystemObject is stored in the shared Validate.fso1 field on every click,
            ' and the folder checks below reach it through that field.
            ReturnForm52B.Validate.fso1 = New Scripting.FileSystemObject
            ' UCase makes the comparison ignore case, so returnform52b.xlsx passes. Any other file
            ' name, or the same name with another extension such as .xls, stops here before any
            ' folder is made.
            If (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") And (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If

            ' Each output folder is created next to the workbook only when it is missing, so
            ' repeat clicks keep folders that already exist. A workbook in D:\Returns gives
            ' D:\Returns\Form52BErrors, D:\Returns\XML and D:\Returns\ZIP.
            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\Form52BErrors")
            End If
            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\XML")
            End If

            If ReturnForm52B.Validate.fso1.FolderExists(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP") = False Then
                ReturnForm52B.Validate.fso1.CreateFolder(System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & "\ZIP")
            End If


            ' The folders already exist at this point even when this sheet check fails. In every
            ' handler here, the count argument equals the number of entries each list receives
            ' below: five for Annexure_7.
            If ReturnForm52B.Validate.ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_7", 5) = False Then
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxreturns.example"
                lblerr.Visible = True
                Exit Sub
            End If

            ' dt is a form-level table reused by all five handlers. The table left by the previous
            ' click is cleared and disposed before its reference is replaced by the one LoadData
            ' returns.
            dt.Clear()
            dt.Dispose()

            ' A sheet name in brackets with a trailing $ is how Excel SQL dialects address a whole
            ' worksheet as a table. The bare sheet name goes to LoadData as its third argument.
            SQL = "SELECT * FROM [Annexure_7$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_7")

            ValDataList = New ArrayList
            ValidList = New ArrayList
            ValNamesList = New ArrayList
            DataTypeList = New ArrayList

            'String Char Number Date
            ValDataList.Add("TIN")
            ' Field kinds are listed in column order. TIN and AYear are kinds of their own, and
            ' the remaining fields use the Char, Number and Date kinds named in the comment above.
            ' Annexure_7 has no Date field.
            ValDataList.Add("AYear")
            ValDataList.Add("Char")
            ValDataList.Add("Char")
            ValDataList.Add("Number")
            ' ValidList holds one numeric string per field, in the same order as the kinds. The
            ' strings are handed to CheckValues unchanged.
            ValidList.Add("11")
            ValidList.Add("9")
            ValidList.Add("8")
            ValidList.Add("300")
            ValidList.Add("18")
            ' ValNamesList holds a caption per field. The fourth field here has an empty caption,
            ' and its DataTypeList tag below is empty as well.
            ValNamesList.Add("Dealer TIN")
            ValNamesList.Add("Assessment Year")
            ValNamesList.Add("Code")
            ValNamesList.Add("")
            ValNamesList.Add("Amount")
            ' DataTypeList holds a tag per field, passed to CheckValues at the same index as that
            ' field's kind, value and caption.
            DataTypeList.Add("DealerTin")
            DataTypeList.Add("AssYear")
            DataTypeList.Add("Code")
            DataTypeList.Add("")
            DataTypeList.Add("Amount")
            ' The empty check runs after the lists are built but before validation. An empty sheet
            ' changes only LinkAnnx7's text, so lblerr and PB9 keep whatever the last click left.
            If dt.Rows.Count = 0 Then
                LinkAnnx7.Text = "No Data Found.."
                Exit Sub
            End If


            ' CheckValues gets the workbook's folder, the same base under which Form52BErrors and
            ' XML were made. Its Boolean chooses between the two status branches below.
            If ReturnForm52B.Validate.CheckValues(dt, ValDataList, ValidList, ValNamesList, DataTypeList, "Annexure_7", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                ' On False, lblerr points to the error folder, and the link stays clickable with
                ' the text Remove Errors. PB9 shows its ErrorImage, which marks this annexure as
                ' the one that failed.
                lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Visible = True
                LinkAnnx7.Enabled = True
                LinkAnnx7.Text = "Remove Errors"
                PB9.Visible = True
                PB9.Image = PB9.ErrorImage
            Else
                ' On True, lblerr names the XML folder. The link turns green and is disabled, so
                ' it cannot be clicked again while it reads Success.
                lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Drawing.Color.Green
                lblerr.Visible = True
                LinkAnnx7.Enabled = False
                LinkAnnx7.Text = "Success"
                LinkAnnx7.ForeColor = Drawing.Color.Green
                PB9.Visible = True
                PB9.Image = SuccessImage(PB9)
            End If

        Catch ex As Exception
            ' Any exception from the folder, load or validation steps ends here. The label, link
            ' and picture box keep their earlier state, and folders made before the failure stay
            ' on disk.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same sequence as the Annexure_7 handler for the six-field Annexure_8 sheet,
    ''' reporting through LinkAnnx8 and PB10.
    ''' </summary>
    Private Sub lnkAnnexure8_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure8.LinkClicked
        Dim ValidList As ArrayList
        Dim ValNamesList As ArrayList
        Dim DataTypeList As ArrayList
        Dim ValDataList As ArrayList
        Try
            ' The shared fso1 field is replaced again here, so its value is always the object
            ' created by the most recent click of any annexure link.
            ReturnForm52B.Validate.fso1 = New Scripting.FileSystemObject
            ' The file name check repeats in every handler because any link may be the first one
            ' clicked after a new file is chosen.
            If (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") And (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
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


            ' The count argument of 6 matches the six entries each list receives below.
            If ReturnForm52B.Validate.ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_8", 6) = False Then
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxreturns.example"
                lblerr.Visible = True
                Exit Sub
            End If

            ' Clearing and disposing here releases whichever annexure's table the previous click
            ' loaded, not only an earlier Annexure_8 table.
            dt.Clear()
            dt.Dispose()


            ' SQL is a form-level field, so after this handler returns it still holds this query
            ' until another handler overwrites it.
            SQL = "SELECT * FROM [Annexure_8$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_8")

            ValDataList = New ArrayList
            ValidList = New ArrayList
            ValNamesList = New ArrayList
            DataTypeList = New ArrayList


            'String Char Number Date
            ValDataList.Add("TIN")
            ' Annexure_8 has one Char field, the commodity name, followed by three Number fields
            ' for rate, sale turnover and tax amount.
            ValDataList.Add("AYear")
            ValDataList.Add("Char")
            ValDataList.Add("Number")
            ValDataList.Add("Number")
            ValDataList.Add("Number")

            ' The last three values are equal because the three Number fields share one setting,
            ' which keeps the three lists aligned field by field.
            ValidList.Add("11")
            ValidList.Add("9")
            ValidList.Add("200")
            ValidList.Add("18")
            ValidList.Add("18")
            ValidList.Add("18")

            ValNamesList.Add("Dealer TIN")
            ValNamesList.Add("Assessment Year")
            ValNamesList.Add("Commodity Name")
            ValNamesList.Add("Tax Rate")
            ValNamesList.Add("Taxable  turnover of sale")
            ValNamesList.Add("Tax Amount")

            DataTypeList.Add("DealerTin")
            DataTypeList.Add("AssYear")
            DataTypeList.Add("CommName")
            DataTypeList.Add("TaxRate")
            DataTypeList.Add("Saleturnover")
            DataTypeList.Add("TaxAmount")
            ' An empty Annexure_8 sheet changes only LinkAnnx8's text, and PB10 is not shown.
            If dt.Rows.Count = 0 Then
                LinkAnnx8.Text = "No Data Found.."
                Exit Sub
            End If


            ' A False result leaves the error details in the Form52BErrors folder, and lblerr only
            ' points the user there.
            If ReturnForm52B.Validate.CheckValues(dt, ValDataList, ValidList, ValNamesList, DataTypeList, "Annexure_8", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Visible = True
                LinkAnnx8.Enabled = True
                LinkAnnx8.Text = "Remove Errors"
                PB10.Visible = True
                ' PB10.ErrorImage is the picture box's built-in error image, used here as the
                ' failure marker.
                PB10.Image = PB10.ErrorImage
            Else
                lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Drawing.Color.Green
                lblerr.Visible = True
                LinkAnnx8.Enabled = False
                LinkAnnx8.Text = "Success"
                LinkAnnx8.ForeColor = Drawing.Color.Green
                PB10.Visible = True
                ' SuccessImage receives the picture box itself, and its result becomes that box's
                ' image.
                PB10.Image = SuccessImage(PB10)
            End If

        Catch ex As Exception
            ' The same generic message box appears for every annexure, so it does not say which
            ' sheet failed.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the shared sequence for the seven-field Annexure_9 sheet, reporting through LinkAnnx9
    ''' and PB11.
    ''' </summary>
    Private Sub lnkAnnexure9_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure9.LinkClicked
        Dim ValidList As ArrayList
        Dim ValNamesList As ArrayList
        Dim DataTypeList As ArrayList
        Dim ValDataList As ArrayList
        Try
            ReturnForm52B.Validate.fso1 = New Scripting.FileSystemObject
            If (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") And (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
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


            ' The count argument of 7 matches the seven entries each list receives below.
            If ReturnForm52B.Validate.ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_9", 7) = False Then
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxreturns.example"
                lblerr.Visible = True
                Exit Sub
            End If

            ' Releasing the old table first means a failure in LoadData leaves dt referring to a
            ' disposed, emptied table until the next successful load.
            dt.Clear()
            dt.Dispose()

            SQL = "SELECT * FROM [Annexure_9$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_9")

            ValDataList = New ArrayList
            ValidList = New ArrayList
            ValNamesList = New ArrayList
            DataTypeList = New ArrayList


            'String Char Number Date
            ValDataList.Add("TIN")
            ' Annexure_9 adds a second Char field for turnover particulars between the commodity
            ' name and the three Number fields used by Annexure_8.
            ValDataList.Add("AYear")
            ValDataList.Add("Char")
            ValDataList.Add("Char")
            ValDataList.Add("Number")
            ValDataList.Add("Number")
            ValDataList.Add("Number")
            ' Values follow the field order: the two Char fields carry 200 and 250, and each
            ' Number field carries 18.
            ValidList.Add("11")
            ValidList.Add("9")
            ValidList.Add("200")
            ValidList.Add("250")
            ValidList.Add("18")
            ValidList.Add("18")
            ValidList.Add("18")
            ValNamesList.Add("Dealer TIN")
            ValNamesList.Add("Assessment Year")
            ValNamesList.Add("Commodity Name")
            ValNamesList.Add("Turnover Particulars")
            ValNamesList.Add("Tax Rate")
            ValNamesList.Add("Taxable  turnover of sale")
            ValNamesList.Add("Tax Amount")
            DataTypeList.Add("DealerTin")
            DataTypeList.Add("AssYear")
            DataTypeList.Add("CommName")
            DataTypeList.Add("TurnoverParticulars")
            DataTypeList.Add("TaxRate")
            DataTypeList.Add("Saleturnover")
            DataTypeList.Add("TaxAmount")
            ' An empty Annexure_9 sheet only relabels LinkAnnx9, and CheckValues is never called.
            If dt.Rows.Count = 0 Then
                LinkAnnx9.Text = "No Data Found.."
                Exit Sub
            End If


            ' The same folder string is rebuilt here for CheckValues and for both status messages,
            ' so all three refer to one directory.
            If ReturnForm52B.Validate.CheckValues(dt, ValDataList, ValidList, ValNamesList, DataTypeList, "Annexure_9", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Visible = True
                LinkAnnx9.Enabled = True
                LinkAnnx9.Text = "Remove Errors"
                PB11.Visible = True
                ' On failure, PB11 is made visible and shows its ErrorImage.
                PB11.Image = PB11.ErrorImage
            Else
                lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Drawing.Color.Green
                lblerr.Visible = True
                LinkAnnx9.Enabled = False
                LinkAnnx9.Text = "Success"
                LinkAnnx9.ForeColor = Drawing.Color.Green
                PB11.Visible = True
                ' On success, PB11 shows the image from SuccessImage.
                PB11.Image = SuccessImage(PB11)
            End If

        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the shared sequence for the five-field Annexure_10 sheet, reporting through LinkAnnx10
    ''' and PB12.
    ''' </summary>
    Private Sub lnkAnnexure10_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure10.LinkClicked
        Dim ValidList As ArrayList
        Dim ValNamesList As ArrayList
        Dim DataTypeList As ArrayList
        Dim ValDataList As ArrayList
        Try
            ReturnForm52B.Validate.fso1 = New Scripting.FileSystemObject
            If (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") And (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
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


            ' The count argument of 5 matches the five entries each list receives below, the same
            ' count as Annexure_7.
            If ReturnForm52B.Validate.ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_10", 5) = False Then
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxreturns.example"
                lblerr.Visible = True
                Exit Sub
            End If

            dt.Clear()
            dt.Dispose()

            ' Annexure_10 is the second sheet queried from the same workbook; only the sheet name
            ' in brackets changes between handlers.
            SQL = "SELECT * FROM [Annexure_10$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_10")

            ValDataList = New ArrayList
            ValidList = New ArrayList
            ValNamesList = New ArrayList
            DataTypeList = New ArrayList


            'String Char Number Date
            ValDataList.Add("TIN")
            ' Kinds, captions and tags match Annexure_7 field for field. Only the ValidList values
            ' for the third and fourth fields differ, 6 and 250 here against 8 and 300 there.
            ValDataList.Add("AYear")
            ValDataList.Add("Char")
            ValDataList.Add("Char")
            ValDataList.Add("Number")
            ValidList.Add("11")
            ValidList.Add("9")
            ValidList.Add("6")
            ValidList.Add("250")
            ValidList.Add("18")
            ValNamesList.Add("Dealer TIN")
            ValNamesList.Add("Assessment Year")
            ValNamesList.Add("Code")
            ' As in Annexure_7, the fourth field has an empty caption and an empty tag.
            ValNamesList.Add("")
            ValNamesList.Add("Amount")
            DataTypeList.Add("DealerTin")
            DataTypeList.Add("AssYear")
            DataTypeList.Add("Code")
            DataTypeList.Add("")
            DataTypeList.Add("Amount")
            ' An empty Annexure_10 sheet only relabels LinkAnnx10.
            If dt.Rows.Count = 0 Then
                LinkAnnx10.Text = "No Data Found.."
                Exit Sub
            End If


            ' Status branches mirror the other handlers, with LinkAnnx10 and PB12 as this
            ' annexure's own indicators.
            If ReturnForm52B.Validate.CheckValues(dt, ValDataList, ValidList, ValNamesList, DataTypeList, "Annexure_10", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Visible = True
                LinkAnnx10.Enabled = True
                LinkAnnx10.Text = "Remove Errors"
                PB12.Visible = True
                PB12.Image = PB12.ErrorImage
            Else
                lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Drawing.Color.Green
                lblerr.Visible = True
                LinkAnnx10.Enabled = False
                LinkAnnx10.Text = "Success"
                LinkAnnx10.ForeColor = Drawing.Color.Green
                PB12.Visible = True
                PB12.Image = SuccessImage(PB12)
            End If

        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the shared sequence for the ten-field Annexure_11 sheet, the widest sheet in this file,
    ''' reporting through LinkAnnx11 and PB13.
    ''' </summary>
    Private Sub lnkAnnexure11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure11.LinkClicked
        Dim ValidList As ArrayList
        Dim ValNamesList As ArrayList
        Dim DataTypeList As ArrayList
        Dim ValDataList As ArrayList
        Try
            ReturnForm52B.Validate.fso1 = New Scripting.FileSystemObject
            If (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") And (UCase(System.IO.Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX") Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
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


            ' The count argument of 10 matches the ten entries each list receives below.
            If ReturnForm52B.Validate.ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_11", 10) = False Then
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxreturns.example"
                lblerr.Visible = True
                Exit Sub
            End If

            dt.Clear()
            dt.Dispose()

            ' The queried sheet name and the name passed to LoadData must both change together if
            ' the sheet is renamed.
            SQL = "SELECT * FROM [Annexure_11$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_11")

            ValDataList = New ArrayList
            ValidList = New ArrayList
            ValNamesList = New ArrayList
            DataTypeList = New ArrayList


            'String Char Number Date
            ValDataList.Add("TIN")
            ' The fifth field is the only Date kind in this file. The five fields after it are all
            ' Number.
            ValDataList.Add("AYear")
            ValDataList.Add("Char")
            ValDataList.Add("Char")
            ValDataList.Add("Date")
            ValDataList.Add("Number")
            ValDataList.Add("Number")
            ValDataList.Add("Number")
            ValDataList.Add("Number")
            ValDataList.Add("Number")
            ' The ten values follow the kinds in order: 11 and 9 for TIN and year, 20 for each
            ' Char field, 10 for the Date field, and 18 for each Number field.
            ValidList.Add("11")
            ValidList.Add("9")
            ValidList.Add("20")
            ValidList.Add("20")
            ValidList.Add("10")
            ValidList.Add("18")
            ValidList.Add("18")
            ValidList.Add("18")
            ValidList.Add("18")
            ValidList.Add("18")
            ' Captions are the text CheckValues receives for each field, so spelling changes here
            ' alter only what it is given, not the field order.
            ValNamesList.Add("Dealer TIN")
            ValNamesList.Add("Assessment Year")
            ValNamesList.Add("Nature Of Work Contracte")
            ValNamesList.Add("Contact No.")
            ValNamesList.Add("Date")
            ValNamesList.Add("Total Amount Received or receivable")
            ValNamesList.Add("Deduction Allowed")
            ValNamesList.Add("Amount liable to composition Money")
            ValNamesList.Add("Rate of Composition")
            ValNamesList.Add("Amount Of Composition money")
            ' Tags here use underscore names, and each sits at the same index as its caption
            ' above.
            DataTypeList.Add("DealerTin")
            DataTypeList.Add("AssYear")
            DataTypeList.Add("work_nature")
            DataTypeList.Add("Contact_no")
            DataTypeList.Add("Date")
            DataTypeList.Add("Received_Amount")
            DataTypeList.Add("Deduction_Allowed")
            DataTypeList.Add("composition_liable_Amount")
            DataTypeList.Add("Composition_Rate")
            DataTypeList.Add("Total_Composition_amount")
            ' An empty Annexure_11 sheet only relabels LinkAnnx11. PB13 stays hidden if no earlier
            ' click showed it.
            If dt.Rows.Count = 0 Then
                LinkAnnx11.Text = "No Data Found.."
                Exit Sub
            End If


            ' The handler ends with PB13 and LinkAnnx11 showing the result, while lblerr holds the
            ' message of whichever handler ran last.
            If ReturnForm52B.Validate.CheckValues(dt, ValDataList, ValidList, ValNamesList, DataTypeList, "Annexure_11", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Drawing.Color.Red
                lblerr.Visible = True
                LinkAnnx11.Enabled = True
                LinkAnnx11.Text = "Remove Errors"
                PB13.Visible = True
                PB13.Image = PB13.ErrorImage
            Else
                lblerr.Text = "XML Files created at " & System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Drawing.Color.Green
                lblerr.Visible = True
                LinkAnnx11.Enabled = False
                LinkAnnx11.Text = "Success"
                LinkAnnx11.ForeColor = Drawing.Color.Green
                PB13.Visible = True
                PB13.Image = SuccessImage(PB13)
            End If

        Catch ex As Exception
            ' Exceptions are not rethrown, so a failing Annexure_11 run leaves the other
            ' annexures' indicators untouched.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
