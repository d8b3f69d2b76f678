Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Cryptography.X509Certificates
Imports CAPICOM
Imports System.Web.Mail
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Drawing.Printing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services.Protocols
Imports Scripting
Imports Ionic.Zip
Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the entries for the certificate drop-downs. Index 0 is always a "Select" placeholder,
    ''' which is why the handlers test SelectedIndex &lt;&gt; 0. After it comes one entry per
    ''' certificate in the current user's "My" store. The text is the subject's simple name. The
    ''' value is the serial number and thumbprint joined by a comma, and the other handlers find the
    ''' chosen certificate again by matching both.
    ''' </summary>
    Function GetCertificateItems() As List(Of ListItem)
        ' Typed as Object, so Add and the conversion of the return value to List(Of ListItem) are
        ' resolved at run time.
        Dim NewList As Object = New List(Of ListItem)()
        Dim oCert As New CAPICOM.Certificate
        Dim oStore As New CAPICOM.Store
        Dim ocertstatus As CAPICOM.Certificate
        Dim list As Object = New List(Of ListItem)
        Dim _RetThumbPrint As String, _RetSerialNo As String, _RetName As String
        ' The 0 becomes the string "0" through the ListItem constructor's String parameter.
        NewList.Add(New ListItem(0, "Select"))

        ' The store is opened read-only, since the certificates are only listed here.
        oStore.Open(CAPICOM.CAPICOM_STORE_LOCATION.CAPICOM_CURRENT_USER_STORE, "My", CAPICOM.CAPICOM_STORE_OPEN_MODE.CAPICOM_STORE_OPEN_READ_ONLY)
        For Each ocertstatus In oStore.Certificates
            _RetName = String.Empty
            _RetThumbPrint = String.Empty
            _RetSerialNo = String.Empty
            oCert = ocertstatus

            _RetName = ocertstatus.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME)
            _RetThumbPrint = ocertstatus.Thumbprint.ToString()
            _RetSerialNo = ocertstatus.SerialNumber
            ' Two certificates with the same simple name are told apart by this value. For
            ' example, serial "1A2B" and thumbprint "FF00" give "1A2B,FF00".
            NewList.Add(New ListItem(_RetSerialNo & "," & _RetThumbPrint, _RetName))
        Next
        oStore.Close()
        Return NewList

    End Function

    ''' <summary>
    ''' btnUpload_Click reads CheckBox1 to decide whether to look up a signing certificate. The list
    ''' is usable only while the box is checked.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.Checked Then
            CMBNew_DigiSign.Enabled = True
        Else
            CMBNew_DigiSign.Enabled = False
        End If
    End Sub
    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked Then
            CmbPendingDigiSign.Enabled = True
        Else
            CmbPendingDigiSign.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Sends the receipt number, the user ID and a salted hash of the password, never the password
    ''' itself, to the service. It prints the acknowledgement only when rows come back.
    ''' </summary>
    Private Sub btnRptAck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRptAck.Click
        Dim RptDataSet As DataSet
        Dim Hashvalue As String
        Dim Randomkey As String
        Dim ReceiptNo As Object
        Dim ClsReportObj As New Reports
        Dim SecPass As String
        RptDataSet = New DataSet
        Dim user_type As String
        Dim NFCUseriD As String
        Dim str As String
        If Not GotInternet() Then
            MsgBox("You are NOT connected to Internet")
            Exit Sub
        End If
        ' Or evaluates both sides. A receipt passes only when it has exactly 14 characters and
        ' IsNumeric accepts it, so "1234" fails on length alone.
        If txtRptReceiptNo.Text.Length <> 14 Or Not IsNumeric(txtRptReceiptNo.Text) Then
            MsgBox("Invalid Receipt No.")
            Exit Sub
        End If
        Dim Result As String
        ' A six-digit salt from 100000 to 999999. It is sent beside the hash so that the service
        ' can rebuild the hash.
        Randomkey = RandomNumber(100000, 999999).ToString()
        NFCUseriD = txtRptNFCID.Text
        ' Hashes password plus user ID, lower-cases that hex, appends the salt and hashes again in
        ' upper case. With password "pw", user "u1" and salt "123456", the outer MD5 is taken over
        ' the lower-case MD5 of "pwu1" followed by "123456". Registration and upload use the same
        ' scheme with the TIN or the PAN in place of the user ID.
        Hashvalue = UCase(GetMD5Hash(LCase(GetMD5Hash(txtRptNFCpwd.Text + NFCUseriD)) + Randomkey))
        ReceiptNo = txtRptReceiptNo.Text
        RptDataSet = FileUploadRef.FC_GetAckReceipt(ReceiptNo, NFCUseriD, Hashvalue, Randomkey)
        ' When there is no "Data" table, nothing is printed.
        If Not RptDataSet.Tables.Contains("Data") Then
            MessageBox.Show("Records Not Found...!!!")
        Else
            ' An empty first table ends the click with no message at all.
            If RptDataSet.Tables(0).Rows.Count > 0 Then
                ClsReportObj.FC_PrintAckReceipt(RptDataSet, ReceiptNo, txtRptNFCID.Text)
                MessageBox.Show("Report Has been saved on your Desktop.!!")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Setting SelectedIndex to 0 requires each combo to hold at least one item. Month, quarter and
    ''' year are exclusive, so each handler enables only the combo its choice needs.
    ''' </summary>
    Private Sub FCRC_RBMonth_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FCRC_RBMonth.CheckedChanged
        FC_ComboMonth.SelectedIndex = 0
        FC_ComboMonth.Enabled = True
        FC_ComboQuarter.Enabled = False
    End Sub

    Private Sub FCRC_RBQuarter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FCRC_RBQuarter.CheckedChanged
        FC_ComboQuarter.SelectedIndex = 0
        FC_ComboMonth.Enabled = False
        FC_ComboQuarter.Enabled = True
    End Sub

    ''' <summary>
    ''' For a whole year neither combo applies, so both are reset to their first entry and disabled.
    ''' </summary>
    Private Sub FCRC_RBYear_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FCRC_RBYear.CheckedChanged
        FC_ComboMonth.SelectedIndex = 0
        FC_ComboQuarter.SelectedIndex = 0
        FC_ComboMonth.Enabled = False
        FC_ComboQuarter.Enabled = False
    End Sub
  
    ''' <summary>
    ''' Takes the receipt number from the link's Name and copies the upload tab's user ID and
    ''' password into the report fields. It then moves one tab to the right, so it relies on the
    ''' report tab following the current one.
    ''' </summary>
    Private Sub lnkFCUP_PrintReport_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkFCUP_PrintReport.LinkClicked

        txtRptReceiptNo.Text = lnkFCUP_PrintReport.Name()
        txtRptNFCID.Text = txtFCUP_UserId.Text
        txtRptNFCpwd.Text = txtFCUP_Pwd.Text
        TabControl1.SelectTab(TabControl1.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' The integer 0 is converted to the text "0". The date goes back to the current time, so an
    ''' earlier choice does not linger.
    ''' </summary>
    Private Sub FCRC_RBDigitisedNo_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FCRC_RBDigitisedNo.CheckedChanged
        txtFCRC_ExpectedNoRec.Text = 0
        txtFCRC_ExpectedNoRec.Enabled = False
        FCRC_DatePicker.Enabled = False
        FCRC_DatePicker.Value = System.DateTime.Now
    End Sub

    ''' <summary>
    ''' Clears the count so the user must type a new one.
    ''' </summary>
    Private Sub FCRC_RBDigitisedYes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FCRC_RBDigitisedYes.CheckedChanged
        txtFCRC_ExpectedNoRec.Text = ""
        txtFCRC_ExpectedNoRec.Enabled = True
        FCRC_DatePicker.Enabled = True

    End Sub

    ''' <summary>
    ''' Rebuilds the hash from the certificate password and the TIN, then searches the store again
    ''' for the chosen certificate. It sends that certificate's details with RegDigitalSign and
    ''' shows the service's reply.
    ''' </summary>
    Private Sub btn_registerdc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_registerdc.Click
        Dim Hashvalue As String
        Dim Randomkey As String
        Dim CertSerialNumber As String
        Dim Company_Name As String
        Dim CertValidFrom As Object
        Dim CertValidTo As Object
        Dim FCUP_IssuerName As String
        Dim CertThumbPrint As String
        Dim FCUP_Pk As String
        Dim cert_validFromDate As DateTime
        Dim cert_validToDate As DateTime
        Company_Name = String.Empty
        If ComboBox4.SelectedIndex = 0 Then
            MsgBox("Please Select Digital Certificate")
            Exit Sub
        Else
            Randomkey = RandomNumber(100000, 999999).ToString()

            Hashvalue = UCase(GetMD5Hash(LCase(GetMD5Hash(txtDCPwd.Text + txt_tindr.Text)) + Randomkey))
            If ComboBox4.SelectedIndex <> 0 Then

                Dim NewList As Object = New List(Of ListItem)
                Dim oCert As New CAPICOM.Certificate
                Dim oStore As New CAPICOM.Store
                Dim ocertstatus As CAPICOM.Certificate
                Dim list As Object = New List(Of ListItem)

                NewList.Add(New ListItem(0, "Select"))
                oStore.Open(CAPICOM.CAPICOM_STORE_LOCATION.CAPICOM_CURRENT_USER_STORE, "My", CAPICOM.CAPICOM_STORE_OPEN_MODE.CAPICOM_STORE_OPEN_READ_ONLY)
                For Each ocertstatus In oStore.Certificates
                    oCert = ocertstatus
                    Company_Name = ocertstatus.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME)

                    ' Both the simple name and "serial,thumbprint" must match, the same pairing
                    ' that GetCertificateItems built. When none matches, the certificate variables
                    ' stay unset.
                    If Trim(ComboBox4.SelectedItem.text) = Trim(Company_Name) And Trim(ComboBox4.SelectedItem.value) = ocertstatus.SerialNumber & "," & ocertstatus.Thumbprint.ToString() Then
                        Label39.Text = Company_Name.ToString
                        Label42.Text = ocertstatus.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_ISSUER_DNS_NAME)
                        Label44.Text = ocertstatus.ValidFromDate.ToString
                        Label48.Text = ocertstatus.ValidToDate.ToString
                        Label49.Text = ocertstatus.Thumbprint.ToString()
                        ' The date's text form is assigned to a DateTime, so the conversion back
                        ' follows the current culture.
                        cert_validFromDate = ocertstatus.ValidFromDate.ToString
                        cert_validToDate = ocertstatus.ValidToDate.ToString
                        CertThumbPrint = ocertstatus.Thumbprint.ToString()
                        CertSerialNumber = ocertstatus.SerialNumber
                        FCUP_IssuerName = ocertstatus.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_ISSUER_DNS_NAME)
                        ' The value sent as PublicKey is the key algorithm's friendly name.
                        FCUP_Pk = ocertstatus.PublicKey.Algorithm.FriendlyName
                    End If

                Next
                oStore.Close()
            Else
                MsgBox("Please Select Digital Certificate")
                Exit Sub

            End If

        End If
        Dim ValidFromDate As Object = String.Empty
        Dim ValidToDate As Object = String.Empty
        ' Builds month/day/year with no leading zeros. Month 3, day 5 gives "3/5/" followed by the
        ' year.
        ValidFromDate = cert_validFromDate.Month & "/" & cert_validFromDate.Day & "/" & cert_validFromDate.Year
        ValidToDate = cert_validToDate.Month & "/" & cert_validToDate.Day & "/" & cert_validToDate.Year

        ' Label39 holds the matched simple name and goes as CN. Email is sent empty.
        MsgBox(FileUploadRef.RegDigitalSign(txt_tindr.Text, Hashvalue, Randomkey, Label39.Text, CertThumbPrint, FCUP_IssuerName, CertSerialNumber, ValidFromDate, ValidToDate, "", FCUP_Pk))
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clears the detail labels and disables registration on every new choice. The button comes
    ''' back only when a store certificate matches the chosen entry by both name and value.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox4.SelectedIndexChanged

        ' Choosing the placeholder changes nothing here, so earlier labels stay.
        ' btn_registerdc_Click refuses index 0 on its own.
        If ComboBox4.SelectedIndex <> 0 Then

            Dim NewList As Object = New List(Of ListItem)
            Dim oCert As New CAPICOM.Certificate
            Dim oStore As New CAPICOM.Store
            Dim ocertstatus As CAPICOM.Certificate
            Dim list As Object = New List(Of ListItem)
            NewList.Add(New ListItem(0, "Select"))
            Label39.Text = String.Empty
            Label42.Text = String.Empty
            Label44.Text = String.Empty
            Label48.Text = String.Empty
            Label49.Text = String.Empty
            btn_registerdc.Enabled = False
            Dim Company_Name As String
            Dim CertThumbPrint As String
            Dim CertSerialNumber As String

            oStore.Open(CAPICOM.CAPICOM_STORE_LOCATION.CAPICOM_CURRENT_USER_STORE, "My", CAPICOM.CAPICOM_STORE_OPEN_MODE.CAPICOM_STORE_OPEN_READ_ONLY)
            For Each ocertstatus In oStore.Certificates
                Company_Name = String.Empty
                CertThumbPrint = String.Empty
                CertSerialNumber = String.Empty
                oCert = ocertstatus

                Company_Name = ocertstatus.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_SUBJECT_SIMPLE_NAME)
                CertThumbPrint = ocertstatus.Thumbprint.ToString()
                CertSerialNumber = ocertstatus.SerialNumber

                If Trim(ComboBox4.SelectedItem.text) = Trim(Company_Name) And Trim(ComboBox4.SelectedItem.value) = CertSerialNumber & "," & CertThumbPrint Then
                    Label39.Text = Company_Name.ToString
                    Label42.Text = ocertstatus.GetInfo(CAPICOM.CAPICOM_CERT_INFO_TYPE.CAPICOM_CERT_INFO_ISSUER_DNS_NAME)
                    Label44.Text = ocertstatus.ValidFromDate.ToString
                    Label48.Text = ocertstatus.ValidToDate.ToString
                    Label49.Text = ocertstatus.Thumbprint.ToString()
                    ' Registration is possible only once a real certificate has been matched.
                    btn_registerdc.Enabled = True

                End If
            Next
            oStore.Close()
        End If


    End Sub

End Class
''' <summary>
''' A value/text pair for the certificate combo boxes. The combos show Text through DisplayMember,
''' and Value carries "serial,thumbprint".
''' </summary>
Public Class ListItem
    Private mID As String
    Private mName As String

    Public Sub New(ByVal Value As String, ByVal Text As String)
        mID = Value
        mName = Text
    End Sub

    Public Property Value() As String
        Get
            Return mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
End Class
