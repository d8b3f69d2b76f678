' Validates five sheets of the workbook already chosen in OpenFileDialog1 (Annexure_17,
' Annexure_a, Annexure_b, Annexure_c and Branch_Detail), and opens a grid of a sheet's errors when
' its status link is clicked. Each validation handler checks the file name, makes sure
' Form52BErrors, XML and ZIP folders exist beside the workbook, and tests the workbook with
' ChkValidExcelFile. It then loads the sheet into the shared dt field through
' SqlDataFunctions.LoadData and passes it, with four index-aligned lists of column rules, to
' CheckValues. The result is shown on the shared lblerr label, the sheet's status link and a
' picture box. After a failed check the status link reads "Remove Errors", and clicking it goes
' through LinkAnnx_LinkClicked to ShowErrorsInGrid, which reloads the sheet and hands it to
' GridData with that sheet's row and column error lists.
Option Strict Off
Option Explicit On
Imports Scripting
Imports System.Data
Imports It = iTextSharp.text
Imports System.IO
Imports System.Drawing.Color

Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Validation handler for Annexure_17, and the model for the four handlers below, which differ
    ''' only in sheet name, column rules, accepted file names and the status link and picture box
    ''' they update.
    ''' </summary>
    Private Sub lnkAnnexure17_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexure17.LinkClicked
        Try
            fso1 = New FileSystemObjectClass
            ' UCase strips case before comparing, and GetFileName drops the folder part, so
            ' "C:\Data\ReturnForm52a.xlsx" becomes "RETURNFORM52A.XLSX" and passes. This handler
            ' accepts either the 52A or the 52B workbook name.
            If UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52A.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If

            ' CreateFolder raises an error when the folder already exists, so each folder is
            ' created only after FolderExists returns False. The folders are made before the
            ' workbook check, so they exist even when the workbook is then rejected.
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then fso1.CreateFolder((Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors"))
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")

            ' The number passed equals the count of columns this handler describes in its four
            ' lists below: 8 here.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_17", 8) = False Then
                lblerr.ForeColor = Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                lblerr.Visible = True
                Exit Sub
            End If

            ' dt is a form field shared by every handler and by ShowErrorsInGrid, so the previous
            ' sheet's table is emptied and disposed before it is replaced. If dt were Nothing
            ' here, Clear would throw and the Catch would show its generic message.
            dt.Clear()
            dt.Dispose()

            ' SQL is also a shared form field. The bracketed sheet name with a trailing $ is the
            ' form an Excel worksheet takes as a table name in OLE DB queries.
            SQL = "SELECT * FROM [Annexure_17$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_17")

            Dim Fieldtype As New ArrayList
            Dim FieldSize As New ArrayList
            Dim FieldNames As New ArrayList
            Dim ColNames As New ArrayList

            ' The four lists are read in parallel by index, one entry per column. For example,
            ' index 3 pairs type "Number", size "18", display name "Tax Payable" and column
            ' "TaxPayable". Sizes are stored as strings.
            Fieldtype.Add("TIN") : Fieldtype.Add("AYear") : Fieldtype.Add("Char") : Fieldtype.Add("Number") : Fieldtype.Add("Number") : Fieldtype.Add("Number") : Fieldtype.Add("Number") : Fieldtype.Add("Number")
            FieldSize.Add("11") : FieldSize.Add("9") : FieldSize.Add("200") : FieldSize.Add("18") : FieldSize.Add("18") : FieldSize.Add("18") : FieldSize.Add("18") : FieldSize.Add("18")
            FieldNames.Add("Dealer TIN") : FieldNames.Add("Assessment Year") : FieldNames.Add("Name of Act") : FieldNames.Add("Tax Payable") : FieldNames.Add("ITC adjusted") : FieldNames.Add("Net Tax Payable") : FieldNames.Add("Tax deposited/adjusted/TDS") : FieldNames.Add("Demand/refund")
            ColNames.Add("DealerTin") : ColNames.Add("AssYear") : ColNames.Add("ActName") : ColNames.Add("TaxPayable") : ColNames.Add("ITCadjusted") : ColNames.Add("NetTaxPayable") : ColNames.Add("Taxdeposited_adjusted_TDS") : ColNames.Add("Demand_refund")

            ' The empty test comes after loading but before CheckValues. An empty sheet changes
            ' only the link text, and lblerr and PB19 keep whatever an earlier run left on them.
            If dt.Rows.Count = 0 Then
                LinkAnnx17.Text = "No Data Found.."
                Exit Sub
            End If

            ' CheckValues gets the workbook's folder, and its Boolean result alone picks the
            ' branch. The label texts point the user to Form52BErrors on failure and to XML on
            ' success.
            If CheckValues(dt, Fieldtype, FieldSize, FieldNames, ColNames, "Annexure_17", Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Red
                lblerr.Visible = True
                ' Leaving LinkAnnx17 enabled lets its click reach LinkAnnx_LinkClicked, which
                ' opens this sheet with RowErrAnnx17 and ColErrAnnx17.
                LinkAnnx17.Enabled = True
                LinkAnnx17.Text = "Remove Errors"
                PB19.Visible = True
                ' The box's ErrorImage is reused as the failure mark. The success branch puts the
                ' box's own image back.
                PB19.Image = PB19.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Green
                lblerr.Visible = True
                ' Disabling the link on success stops it from opening the error grid for a sheet
                ' that passed.
                LinkAnnx17.Enabled = False
                LinkAnnx17.Text = "Success"
                LinkAnnx17.ForeColor = Green
                PB19.Visible = True
                ' This replaces the ErrorImage that an earlier failed run may have left in the
                ' box.
                PB19.Image = SuccessImage(PB19)
            End If


        Catch ex As Exception
            ' Any exception from the folder calls, loading or checking ends here. Labels and
            ' images set before the throw stay as they were.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Validates Annexure_a, which has 10 columns, and reports the result on LinkAnnxA and PB20.
    ''' </summary>
    Private Sub lnkAnnexureA_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAnnexureA.LinkClicked

        Try
            fso1 = New FileSystemObjectClass
            ' Both comparisons use the same name, so only a file whose name upper-cases to
            ' RETURNFORM52B.XLSX gets past this check.
            If UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If

            ' As in the Annexure_17 handler, the three folders are created only when missing, and
            ' before the workbook is checked.
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then fso1.CreateFolder((Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors"))
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")

            ' 10 is the count of entries each rule list below receives.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_a", 10) = False Then
                lblerr.ForeColor = Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                lblerr.Visible = True
                Exit Sub
            End If

            ' Frees the shared table from the previous load before it is replaced.
            dt.Clear()
            dt.Dispose()

            SQL = "SELECT * FROM [Annexure_a$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_a")

            Dim Fieldtype As New ArrayList
            Dim FieldSize As New ArrayList
            Dim FieldNames As New ArrayList
            Dim ColNames As New ArrayList

            ' The trailing colon only separates statements, so the Add calls across the two lines
            ' run in order and keep the lists aligned. For example, index 9 is "Date", "10", "Date
            ' of deposit in bank/treasury", "Deposited_Date". The contractor TIN at index 5 is
            ' typed "Number" with size "11", unlike the "TIN" type at index 0.
            Fieldtype.Add("TIN") : Fieldtype.Add("AYear") : Fieldtype.Add("Char") : Fieldtype.Add("Char") : Fieldtype.Add("Char") :
            Fieldtype.Add("Number") : Fieldtype.Add("Number") : Fieldtype.Add("Number") : Fieldtype.Add("Number") : Fieldtype.Add("Date")
            FieldSize.Add("11") : FieldSize.Add("9") : FieldSize.Add("20") : FieldSize.Add("200") : FieldSize.Add("250") :
            FieldSize.Add("11") : FieldSize.Add("18") : FieldSize.Add("18") : FieldSize.Add("18") : FieldSize.Add("10")
            FieldNames.Add("Dealer TIN") : FieldNames.Add("Assessment Year") : FieldNames.Add("Certificate From XXXI  No.") : FieldNames.Add("Sub-contractor Name") : FieldNames.Add("Sub-contractor address") :
            FieldNames.Add("contractor TIN") : FieldNames.Add("Gross Amount Paid") : FieldNames.Add("TDS Deducted") : FieldNames.Add("TDS Deposited") : FieldNames.Add("Date of deposit in bank/treasury")
            ColNames.Add("DealerTin") : ColNames.Add("AssYear") : ColNames.Add("CertificateFrom_XXXINo") : ColNames.Add("Subcontractor_Name") : ColNames.Add("Subcontractor_address") :
            ColNames.Add("contractor_TIN") : ColNames.Add("Gross_Amount_Paid") : ColNames.Add("TDS_Deducted") : ColNames.Add("TDS_Deposited") : ColNames.Add("Deposited_Date")


            ' An empty sheet only relabels LinkAnnxA and leaves lblerr and PB20 unchanged.
            If dt.Rows.Count = 0 Then
                LinkAnnxA.Text = "No Data Found.."
                Exit Sub
            End If

            ' A failure leaves LinkAnnxA enabled as "Remove Errors", and its click shows
            ' Annexure_a with RowErrAnnxA and ColErrAnnxA.
            If CheckValues(dt, Fieldtype, FieldSize, FieldNames, ColNames, "Annexure_a", Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Red
                lblerr.Visible = True
                LinkAnnxA.Enabled = True
                LinkAnnxA.Text = "Remove Errors"
                PB20.Visible = True
                PB20.Image = PB20.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Green
                lblerr.Visible = True
                LinkAnnxA.Enabled = False
                LinkAnnxA.Text = "Success"
                LinkAnnxA.ForeColor = Green
                PB20.Visible = True
                ' Restores PB20's designer image over any earlier ErrorImage.
                PB20.Image = SuccessImage(PB20)
            End If


        Catch ex As Exception
            ' Same generic message as the other handlers, whatever the exception.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Validates Annexure_b, which has 8 columns, and reports the result on LinkAnnxB and PB24.
    ''' </summary>
    Private Sub LinkAnnexureB_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkAnnexureB.LinkClicked

        Try
            fso1 = New FileSystemObjectClass
            ' Only a name that upper-cases to RETURNFORM52B.XLSX passes.
            If UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If

            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then fso1.CreateFolder((Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors"))
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")

            ' 8 matches the eight columns listed below.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_b", 8) = False Then
                lblerr.ForeColor = Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                lblerr.Visible = True
                Exit Sub
            End If

            ' Frees the shared table from the previous load before it is replaced.
            dt.Clear()
            dt.Dispose()

            SQL = "SELECT * FROM [Annexure_b$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_b")

            Dim Fieldtype As New ArrayList
            Dim FieldSize As New ArrayList
            Dim FieldNames As New ArrayList
            Dim ColNames As New ArrayList

            ' Index 5 is a "Date" column of size "10", and index 3 holds the Form-38 number as
            ' "Char" of size "20".
            Fieldtype.Add("TIN") : Fieldtype.Add("AYear") : Fieldtype.Add("Char") : Fieldtype.Add("Char") : Fieldtype.Add("Char") :
            Fieldtype.Add("Date") : Fieldtype.Add("Char") : Fieldtype.Add("Number")
            FieldSize.Add("11") : FieldSize.Add("9") : FieldSize.Add("250") : FieldSize.Add("20") : FieldSize.Add("20") :
            FieldSize.Add("10") : FieldSize.Add("200") : FieldSize.Add("18")
            FieldNames.Add("Dealer TIN") : FieldNames.Add("Assessment Year") : FieldNames.Add("Name of the Seller") : FieldNames.Add("No of Form-38") : FieldNames.Add("Invoice no./Bill no./Challan no") :
            FieldNames.Add("Date") : FieldNames.Add("Name of the Commodity") : FieldNames.Add("Value of goods")
            ColNames.Add("DealerTin") : ColNames.Add("AssYear") : ColNames.Add("Seller_name") : ColNames.Add("No_of_Forms_38") : ColNames.Add("Invoiceno") :
            ColNames.Add("Date") : ColNames.Add("Commodity_name") : ColNames.Add("Goods_value")


            ' An empty sheet only relabels LinkAnnxB.
            If dt.Rows.Count = 0 Then
                LinkAnnxB.Text = "No Data Found.."
                Exit Sub
            End If

            ' A failure keeps LinkAnnxB clickable, and its click shows Annexure_b with RowErrAnnxB
            ' and ColErrAnnxB.
            If CheckValues(dt, Fieldtype, FieldSize, FieldNames, ColNames, "Annexure_b", Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Red
                lblerr.Visible = True
                LinkAnnxB.Enabled = True
                LinkAnnxB.Text = "Remove Errors"
                PB24.Visible = True
                PB24.Image = PB24.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Green
                lblerr.Visible = True
                LinkAnnxB.Enabled = False
                LinkAnnxB.Text = "Success"
                LinkAnnxB.ForeColor = Green
                PB24.Visible = True
                ' Restores PB24's designer image.
                PB24.Image = SuccessImage(PB24)
            End If


        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Validates Annexure_c with the same eight types and sizes as Annexure_b. Only the forms
    ''' column ("No_of_Forms_C_F") and the controls updated (LinkAnnxC, PB23) differ.
    ''' </summary>
    Private Sub LinkAnnexureC_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkAnnexureC.LinkClicked

        Try
            fso1 = New FileSystemObjectClass
            ' Only a name that upper-cases to RETURNFORM52B.XLSX passes.
            If UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If

            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then fso1.CreateFolder((Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors"))
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")

            ' 8 matches the eight columns listed below.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Annexure_c", 8) = False Then
                lblerr.ForeColor = Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                lblerr.Visible = True
                Exit Sub
            End If

            ' Frees the shared table from the previous load before it is replaced.
            dt.Clear()
            dt.Dispose()

            SQL = "SELECT * FROM [Annexure_c$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Annexure_c")

            Dim Fieldtype As New ArrayList
            Dim FieldSize As New ArrayList
            Dim FieldNames As New ArrayList
            Dim ColNames As New ArrayList

            ' The lists are aligned by index. For example, index 7 is "Number", "18", "Value of
            ' goods", "Goods_value".
            Fieldtype.Add("TIN") : Fieldtype.Add("AYear") : Fieldtype.Add("Char") : Fieldtype.Add("Char") : Fieldtype.Add("Char") :
            Fieldtype.Add("Date") : Fieldtype.Add("Char") : Fieldtype.Add("Number")
            FieldSize.Add("11") : FieldSize.Add("9") : FieldSize.Add("250") : FieldSize.Add("20") : FieldSize.Add("20") :
            FieldSize.Add("10") : FieldSize.Add("200") : FieldSize.Add("18")
            FieldNames.Add("Dealer TIN") : FieldNames.Add("Assessment Year") : FieldNames.Add("Name of the Seller") : FieldNames.Add("No of Form-C/Form-F") : FieldNames.Add("Invoice no./Bill no./Challan no") :
            FieldNames.Add("Date") : FieldNames.Add("Name of the Commodity") : FieldNames.Add("Value of goods")
            ColNames.Add("DealerTin") : ColNames.Add("AssYear") : ColNames.Add("Seller_name") : ColNames.Add("No_of_Forms_C_F") : ColNames.Add("Invoiceno") :
            ColNames.Add("Date") : ColNames.Add("Commodity_name") : ColNames.Add("Goods_value")


            ' An empty sheet only relabels LinkAnnxC.
            If dt.Rows.Count = 0 Then
                LinkAnnxC.Text = "No Data Found.."
                Exit Sub
            End If

            ' A failure keeps LinkAnnxC clickable, and its click shows Annexure_c with RowErrAnnxC
            ' and ColErrAnnxC.
            If CheckValues(dt, Fieldtype, FieldSize, FieldNames, ColNames, "Annexure_c", Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Red
                lblerr.Visible = True
                LinkAnnxC.Enabled = True
                LinkAnnxC.Text = "Remove Errors"
                PB23.Visible = True
                PB23.Image = PB23.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Green
                lblerr.Visible = True
                LinkAnnxC.Enabled = False
                LinkAnnxC.Text = "Success"
                LinkAnnxC.ForeColor = Green
                PB23.Visible = True
                ' Restores PB23's designer image.
                PB23.Image = SuccessImage(PB23)
            End If


        Catch ex As Exception
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Validates Branch_Detail, the shortest sheet with four columns, and reports the result on
    ''' Linkbranchdetail and PB22.
    ''' </summary>
    Private Sub lnkBranchDetail_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkBranchDetail.LinkClicked

        Try
            fso1 = New FileSystemObjectClass
            ' Only a name that upper-cases to RETURNFORM52B.XLSX passes.
            If UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" And UCase(Path.GetFileName(OpenFileDialog1.FileName)) <> "RETURNFORM52B.XLSX" Then
                MsgBox("Sorry, Incorrect file selected", MsgBoxStyle.Critical, "File not correct")
                Exit Sub
            End If

            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors") = False Then fso1.CreateFolder((Path.GetDirectoryName(OpenFileDialog1.FileName) + "\Form52BErrors"))
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\XML")
            If fso1.FolderExists(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP") = False Then fso1.CreateFolder(Path.GetDirectoryName(OpenFileDialog1.FileName) + "\ZIP")

            ' 4 matches the four columns listed below.
            If ChkValidExcelFile(OpenFileDialog1.FileName, "Branch_Detail", 4) = False Then
                lblerr.ForeColor = Red
                lblerr.Text = "Invalid Excel File.Please download Latest Excel Files from www.taxportal.example"
                lblerr.Visible = True
                Exit Sub
            End If

            ' Frees the shared table from the previous load before it is replaced.
            dt.Clear()
            dt.Dispose()

            SQL = "SELECT * FROM [Branch_Detail$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, "Branch_Detail")

            Dim Fieldtype As New ArrayList
            Dim FieldSize As New ArrayList
            Dim FieldNames As New ArrayList
            Dim ColNames As New ArrayList

            ' Both text columns are "Char": the branch name has size "200" and the address has
            ' size "250".
            Fieldtype.Add("TIN") : Fieldtype.Add("AYear") : Fieldtype.Add("Char") : Fieldtype.Add("Char")
            FieldSize.Add("11") : FieldSize.Add("9") : FieldSize.Add("200") : FieldSize.Add("250")
            FieldNames.Add("Dealer TIN") : FieldNames.Add("Assessment Year") : FieldNames.Add("Branch Name") : FieldNames.Add("Branch Address")
            ColNames.Add("DealerTin") : ColNames.Add("AssYear") : ColNames.Add("BranchName") : ColNames.Add("BranchAddress")


            ' An empty sheet only relabels Linkbranchdetail.
            If dt.Rows.Count = 0 Then
                Linkbranchdetail.Text = "No Data Found.."
                Exit Sub
            End If

            ' A failure keeps Linkbranchdetail clickable, and its click shows Branch_Detail with
            ' RowErrBranchDetail and ColErrBranchDetail.
            If CheckValues(dt, Fieldtype, FieldSize, FieldNames, ColNames, "Branch_Detail", Path.GetDirectoryName(OpenFileDialog1.FileName).ToString) = False Then
                lblerr.Text = "Error Found.Please refer to error file at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\Form52BErrors"
                lblerr.ForeColor = Red
                lblerr.Visible = True
                Linkbranchdetail.Enabled = True
                Linkbranchdetail.Text = "Remove Errors"
                PB22.Visible = True
                PB22.Image = PB22.ErrorImage
                Exit Sub
            Else
                lblerr.Text = "XML Files created at " & Path.GetDirectoryName(OpenFileDialog1.FileName).ToString & "\XML"
                lblerr.ForeColor = Green
                lblerr.Visible = True
                Linkbranchdetail.Enabled = False
                Linkbranchdetail.Text = "Success"
                Linkbranchdetail.ForeColor = Green
                PB22.Visible = True
                ' Restores PB22's designer image.
                PB22.Image = SuccessImage(PB22)
            End If


        Catch ex As Exception
            ' Same generic message as the other handlers, whatever the exception.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Does for the Main_Form sheet what LinkAnnx_LinkClicked does for the annexures, using the
    ''' main form's own error lists.
    ''' </summary>
    Private Sub Linkmain_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Linkmain.LinkClicked
        ShowErrorsInGrid(Linkmain, "Main_Form", RowErrMain, ColErrMain)
    End Sub

    ''' <summary>
    ''' The "Remove Errors" links of the annexures and Branch_Detail: each shows its sheet in the
    ''' grid with that sheet's error rows and cells, as Linkmain does for Main_Form.
    ''' </summary>
    Private Sub LinkAnnx_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkAnnx1.LinkClicked, LinkAnnx2.LinkClicked, LinkAnnx3.LinkClicked, LinkAnnx4.LinkClicked, LinkAnnx5.LinkClicked, LinkAnnx6.LinkClicked, LinkAnnx7.LinkClicked, LinkAnnx8.LinkClicked, LinkAnnx9.LinkClicked, LinkAnnx10.LinkClicked, LinkAnnx11.LinkClicked, LinkAnnx12.LinkClicked, LinkAnnx13.LinkClicked, LinkAnnx14.LinkClicked, LinkAnnx15.LinkClicked, LinkAnnx16.LinkClicked, LinkAnnx17.LinkClicked, LinkAnnxA.LinkClicked, LinkAnnxB.LinkClicked, LinkAnnxC.LinkClicked, Linkbranchdetail.LinkClicked
        ' Select Case True runs the first Case whose Is test matches the clicked control. The 21
        ' cases cover the 21 controls in the Handles clause. Each sheet string must match the
        ' sheet name its validation handler queries, for example LinkAnnxA with "Annexure_a".
        Select Case True
            Case sender Is LinkAnnx1
                ShowErrorsInGrid(LinkAnnx1, "Annexure_1", RowErrAnnx1, ColErrAnnx1)
            Case sender Is LinkAnnx2
                ShowErrorsInGrid(LinkAnnx2, "Annexure_2", RowErrAnnx2, ColErrAnnx2)
            Case sender Is LinkAnnx3
                ShowErrorsInGrid(LinkAnnx3, "Annexure_3", RowErrAnnx3, ColErrAnnx3)
            Case sender Is LinkAnnx4
                ShowErrorsInGrid(LinkAnnx4, "Annexure_4", RowErrAnnx4, ColErrAnnx4)
            Case sender Is LinkAnnx5
                ShowErrorsInGrid(LinkAnnx5, "Annexure_5", RowErrAnnx5, ColErrAnnx5)
            Case sender Is LinkAnnx6
                ShowErrorsInGrid(LinkAnnx6, "Annexure_6", RowErrAnnx6, ColErrAnnx6)
            Case sender Is LinkAnnx7
                ShowErrorsInGrid(LinkAnnx7, "Annexure_7", RowErrAnnx7, ColErrAnnx7)
            Case sender Is LinkAnnx8
                ShowErrorsInGrid(LinkAnnx8, "Annexure_8", RowErrAnnx8, ColErrAnnx8)
            Case sender Is LinkAnnx9
                ShowErrorsInGrid(LinkAnnx9, "Annexure_9", RowErrAnnx9, ColErrAnnx9)
            Case sender Is LinkAnnx10
                ShowErrorsInGrid(LinkAnnx10, "Annexure_10", RowErrAnnx10, ColErrAnnx10)
            Case sender Is LinkAnnx11
                ShowErrorsInGrid(LinkAnnx11, "Annexure_11", RowErrAnnx11, ColErrAnnx11)
            Case sender Is LinkAnnx12
                ShowErrorsInGrid(LinkAnnx12, "Annexure_12", RowErrAnnx12, ColErrAnnx12)
            Case sender Is LinkAnnx13
                ShowErrorsInGrid(LinkAnnx13, "Annexure_13", RowErrAnnx13, ColErrAnnx13)
            Case sender Is LinkAnnx14
                ShowErrorsInGrid(LinkAnnx14, "Annexure_14", RowErrAnnx14, ColErrAnnx14)
            Case sender Is LinkAnnx15
                ShowErrorsInGrid(LinkAnnx15, "Annexure_15", RowErrAnnx15, ColErrAnnx15)
            Case sender Is LinkAnnx16
                ShowErrorsInGrid(LinkAnnx16, "Annexure_16", RowErrAnnx16, ColErrAnnx16)
            Case sender Is LinkAnnx17
                ShowErrorsInGrid(LinkAnnx17, "Annexure_17", RowErrAnnx17, ColErrAnnx17)
            Case sender Is LinkAnnxA
                ShowErrorsInGrid(LinkAnnxA, "Annexure_a", RowErrAnnxA, ColErrAnnxA)
            Case sender Is LinkAnnxB
                ShowErrorsInGrid(LinkAnnxB, "Annexure_b", RowErrAnnxB, ColErrAnnxB)
            Case sender Is LinkAnnxC
                ShowErrorsInGrid(LinkAnnxC, "Annexure_c", RowErrAnnxC, ColErrAnnxC)
            Case sender Is Linkbranchdetail
                ShowErrorsInGrid(Linkbranchdetail, "Branch_Detail", RowErrBranchDetail, ColErrBranchDetail)
        End Select
    End Sub

    ''' <summary>
    ''' Reloads one sheet from the chosen workbook and opens GridData with it and with the sheet's
    ''' error lists. It reads the file again rather than reusing the table that CheckValues
    ''' examined.
    ''' </summary>
    Private Sub ShowErrorsInGrid(ByVal Link As LinkLabel, ByVal Sheet As String, ByVal RowErr As ArrayList, ByVal ColErr As ArrayList)
        Try
            ' dt is shared with the validation handlers, so their table is freed here before the
            ' reload.
            dt.Clear()
            dt.Dispose()

            ' For Sheet "Annexure_17" this builds "SELECT * FROM [Annexure_17$]", the same query
            ' the validation handler ran.
            SQL = "SELECT * FROM [" & Sheet & "$]"
            dt = SqlDataFunctions.LoadData(OpenFileDialog1.FileName, SQL, Sheet)

            ' The link is hidden before the grid opens, so the sheet is loaded at most once per
            ' run. If Show or LoadDatagrid throws, the link is already hidden and stays that way.
            ' If LoadData throws, the link stays visible and can be clicked again.
            Link.Visible = False
            ' Called before LoadDatagrid, so GridData is shown first and then given the table.
            GridData.Show()
            ' The sheet's RowErr and ColErr lists are passed along with the table so the grid
            ' receives them for this sheet.
            GridData.LoadDatagrid(dt, Sheet, RowErr, ColErr)

        Catch ex As Exception
            ' A throw after the link was hidden leaves it hidden, and only this message tells the
            ' user.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>The image a sheet's status box shows on success: the one the form's designer gave it.</summary>
    Private Function SuccessImage(ByVal Box As PictureBox) As Image
        ' Builds the key from the box's name plus ".Image", so PB19 looks up "PB19.Image", the key
        ' the forms designer uses for a PictureBox's Image in MenuPage's resources. A new resource
        ' manager is made on each call. If the key is missing, GetObject returns Nothing and the
        ' box shows no image.
        Return CType(New System.ComponentModel.ComponentResourceManager(GetType(MenuPage)).GetObject(Box.Name & ".Image"), Image)
    End Function

End Class
