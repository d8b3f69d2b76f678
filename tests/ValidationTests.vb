Imports ReturnForm52B

''' <summary>
''' Validate and create ZIP: the sheet links of the "Validate Excel and Create ZIP" tab, and the
''' rules of Validate that they rest on.
''' </summary>
Public Class ValidationTests

    ''' <summary>
    ''' Columns 10 and 11 are the MIVEZA and NICSO markers; WorkbookWithoutMarkerIsInvalid replaces
    ''' column 10 to make the workbook invalid.
    ''' </summary>
    Private Shared ReadOnly Annexure1Header As String() = {"tin", "assessment_year", "fname", "openbalanceno", "receivedno", "usedno", "amountcovered", "lostno", "surrenderedno", "closingbalanceno", "MIVEZA", "NICSO"}

    ''' <summary>
    ''' Ten values with the closing balance last; the marker cells are left out, so the row has no
    ''' cells past J.
    ''' </summary>
    Private Shared Function Annexure1Row(ByVal ClosingBalance As String) As String()
        Return {Tin, Year, "Form C", "10", "5", "3", "45000", "0", "0", ClosingBalance}
    End Function

    ''' <summary>
    ''' Presets the workbook for the links' handler and clicks each named link in order through
    ''' Control. The caller disposes the returned form.
    ''' </summary>
    Private Shared Function Validated(ByVal Workbook As String, ByVal ParamArray Links As String()) As MenuPage
        Dim form As New MenuPage()
        form.OpenFileDialog1.FileName = Workbook
        For Each name As String In Links
            Click(Control(Of LinkLabel)(form, name))
        Next
        Return form
    End Function

    <Fact>
    Public Sub GoodSheetGivesXmlAndZipAndBadCellGivesErrorFile()
        ' Annexure_1 holds a good row with closing balance 12 and a bad one with 1,2.
        Dim workbook As String = Save(MainForm(), Sheet("Annexure_1", Annexure1Header, Annexure1Row("12"), Annexure1Row("1,2")))
        Dim folder As String = Path.GetDirectoryName(workbook)
        ' Only the main form is validated at first, so the later Annexure_1 results come from its
        ' own click.
        Using form As MenuPage = Validated(workbook, "LinkMainForm")
            Assert.StartsWith("XML Files created at", form.lblerr.Text)
            Assert.Equal("Success", form.Linkmain.Text)
            Assert.Contains("<tin>01234567890</tin>", File.ReadAllText(Path.Combine(folder, "XML", "Form52BMainForm.xml")))
            Assert.True(File.Exists(Path.Combine(folder, "ZIP", "Form52BMainForm.zip")))
            Assert.False(File.Exists(Path.Combine(folder, "Form52BErrors", "Form52BMain_Form.txt")))

            Click(form.lnkAnnexure1)
            Assert.StartsWith("Error Found.", form.lblerr.Text)
            Assert.Equal("Remove Errors", form.LinkAnnx1.Text)
            Dim errors As String = File.ReadAllText(Path.Combine(folder, "Form52BErrors", "Form52BAnnexure_1.txt"))
            Assert.Contains("Errors in Line Number : 3", errors)
            Assert.Contains("Closing balance Total no. should not contain special characters.", errors)
            Assert.False(File.Exists(Path.Combine(folder, "XML", "Form52BAnnexure1.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub WorkbookWithoutMarkerIsInvalid()
        ' Clone keeps the shared header intact for the other tests.
        Dim header As String() = CType(Annexure1Header.Clone(), String())
        header(10) = "Remarks"
        Using form As MenuPage = Validated(Save(Sheet("Annexure_1", header, Annexure1Row("12"))), "lnkAnnexure1")
            Assert.StartsWith("Invalid Excel File.", form.lblerr.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EmptySheetHasNoData()
        ' A sheet holding only its header row reports "No Data Found.." on its link.
        Using form As MenuPage = Validated(Save(Sheet("Annexure_2", {"tin", "assessment_year", "Code", "Description", "VatgoodsAmount", "NonVatgoodsAmount", "ExemptgoodsAmount", "MIVEZA", "NICSO"})), "lnkAnnexure2")
            Assert.Equal("No Data Found..", form.LinkAnnx2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OtherFileNameIsRefused()
        Dim workbook As String = Save(MainForm())
        ' Only the file name differs from what Save writes. The workbook is refused with one
        ' message before any XML folder is made.
        Dim other As String = Path.Combine(Path.GetDirectoryName(workbook), "Return.xlsx")
        File.Move(workbook, other)
        ' Validated runs inside AnsweringDialogs so the message box is read and closed, and the
        ' form is disposed there too.
        Dim messages As List(Of String) = AnsweringDialogs(Sub() Validated(other, "LinkMainForm").Dispose())
        Assert.Equal({"Sorry, Incorrect file selected"}, messages)
        Assert.False(Directory.Exists(Path.Combine(Path.GetDirectoryName(workbook), "XML")))
    End Sub

    <Fact>
    Public Sub MissingSheetGivesMessage()
        ' A workbook holding only Main_Form gives exactly one message, starting "An Error
        ' Occured", when lnkAnnexure6 is clicked.
        Dim messages As List(Of String) = AnsweringDialogs(Sub() Validated(Save(MainForm()), "lnkAnnexure6").Dispose())
        Assert.StartsWith("An Error Occured in the application.", Assert.Single(messages))
    End Sub

    ''' <summary>A sheet first checked with a faulty last amount, then again once the workbook is corrected.</summary>
    <Theory>
    <InlineData("Annexure_7", "DealerTin,AssYear,Code,Column4,Amount", "Goods so,Goods sold,1500", "lnkAnnexure7", "PB9")>
    <InlineData("Annexure_8", "DealerTin,AssYear,CommName,TaxRate,Saleturnover,TaxAmount", "Goods sold,5,1500,75", "lnkAnnexure8", "PB10")>
    <InlineData("Annexure_9", "DealerTin,AssYear,CommName,TurnoverParticulars,TaxRate,Saleturnover,TaxAmount", "Goods sold,Sales,5,1500,75", "lnkAnnexure9", "PB11")>
    <InlineData("Annexure_10", "DealerTin,AssYear,Code,Column4,Amount", "Goods,Goods sold,1500", "lnkAnnexure10", "PB12")>
    <InlineData("Annexure_11", "DealerTin,AssYear,work_nature,Contact_no,Date,Received_Amount,Deduction_Allowed,composition_liable_Amount,Composition_Rate,Total_Composition_amount", "Building,Contract 7,15/06/2009,1500,100,1400,4,56", "lnkAnnexure11", "PB13")>
    Public Sub CorrectedSheetLosesErrorImage(ByVal Name As String, ByVal Header As String, ByVal Values As String, ByVal Link As String, ByVal Box As String)
        ' Each data row is tin and year followed by the split values. The faulty copy replaces the
        ' last amount with "7O", a letter O after the 7; for Annexure_8 the good row ends 1500,75
        ' and the bad one 1500,7O.
        Dim headerRow As String() = (Header & ",MIVEZA,NICSO").Split(","c)
        Dim good As String() = {Tin, Year}.Concat(Values.Split(","c)).ToArray()
        Dim bad As String() = CType(good.Clone(), String())
        bad(bad.Length - 1) = "7O"
        Dim workbook As String = Save(Sheet(Name, headerRow, bad))
        Using form As MenuPage = Validated(workbook, Link)
            ' After the faulty check, the PictureBox named by Box shows its own ErrorImage object.
            Dim status As PictureBox = Control(Of PictureBox)(form, Box)
            Assert.Same(status.ErrorImage, status.Image)
            ' Write rewrites the workbook in place with the good row, and the same form's link is
            ' clicked again.
            Write(workbook, {Sheet(Name, headerRow, good)})
            Click(Control(Of LinkLabel)(form, Link))
            Assert.StartsWith("XML Files created at", form.lblerr.Text)
            Assert.NotSame(status.ErrorImage, status.Image)
        End Using
    End Sub

    <Fact>
    Public Sub TinRules()
        ' TinGlobal holds the dealer's TIN. The asserts expect a Dealer TIN other than it to be
        ' invalid, the same value to pass as a Seller TIN, and FuncSTin to reject a seller TIN
        ' equal to it.
        TinGlobal = Tin
        Assert.Equal("", FuncTin(Tin, 11, "Dealer TIN"))
        Assert.Contains("cannot be Blank", FuncTin("", 11, "Dealer TIN"))
        Assert.Contains(" Invalid Dealer TIN", FuncTin("01234567899", 11, "Dealer TIN"))
        Assert.Equal("", FuncTin("01234567899", 11, "Seller TIN"))
        Assert.Contains("Length of Seller TIN Must be 11", FuncTin("012345678", 11, "Seller TIN"))
        Assert.Contains("Must be Numeric", FuncTin("0123456789A", 11, "Seller TIN"))
        Assert.Contains("should be different from Dealer TIN", FuncSTin(Tin, 11, "Seller TIN"))
    End Sub

    <Fact>
    Public Sub YearRules()
        ' YearGlobal is set before each case. A year other than it is invalid, 2009-2011 is
        ' invalid even when it matches, and a slash separator fails on format.
        YearGlobal = Year
        Assert.Equal("", FuncYear(Year, 9, "Assessment Year"))
        Assert.Contains("cannot be Blank", FuncYear("", 9, "Assessment Year"))
        Assert.Contains("Invalid Assessment Year", FuncYear("2010-2011", 9, "Assessment Year"))
        YearGlobal = "2009-2011"
        Assert.Contains("Invalid Assessment Year", FuncYear("2009-2011", 9, "Assessment Year"))
        YearGlobal = "2009/2010"
        Assert.Contains("Must be in the format 2009-2010", FuncYear("2009/2010", 9, "Assessment Year"))
    End Sub

    <Fact>
    Public Sub DateRules()
        ' Both slash and dash separators pass. Each bad part of a date gets its own message, and
        ' 31/02/2010 is reported as an invalid date.
        Assert.Equal("", FuncDate("31/03/2010", 10, "Date"))
        Assert.Equal("", FuncDate("31-03-2010", 10, "Date"))
        Assert.Contains("cannot be Blank", FuncDate("", 10, "Date"))
        Assert.Contains("Must be in dd/mm/yyyy format.", FuncDate("2010/03/31", 10, "Date"))
        Assert.Contains("Month must be between 1 and 12.", FuncDate("31/13/2010", 10, "Date"))
        Assert.Contains("Day must be between 1 and 31.", FuncDate("32/01/2010", 10, "Date"))
        Assert.Contains(" Invalid Date." & vbCrLf, FuncDate("31/02/2010", 10, "Date"))
        Assert.Contains("Year is Wrong.", FuncDate("15/06/0000", 10, "Date"))
    End Sub

    <Fact>
    Public Sub NumberAndCharacterRules()
        ' The second argument is the length limit: 1234 exceeds 3, and FuncNumericChkWithFixLen
        ' wants exactly 6. FuncWithNegValues accepts -250 where the plain numeric check refuses
        ' it, and FuncCharChk allows blank text and commas but not an ampersand.
        Assert.Equal("", FuncNumericChkWithMaxLen("12345.50", 18, "Amount"))
        Assert.Contains("cannot be Blank", FuncNumericChkWithMaxLen("", 18, "Amount"))
        Assert.Contains("cannot be Negative", FuncNumericChkWithMaxLen("-250", 18, "Amount"))
        Assert.Contains("Must be Numeric", FuncNumericChkWithMaxLen("12A", 18, "Amount"))
        Assert.Contains("Must be maximum 3", FuncNumericChkWithMaxLen("1234", 3, "Amount"))
        Assert.Equal("", FuncWithNegValues("-250", 18, "Amount"))
        Assert.Contains("Must be 6", FuncNumericChkWithFixLen("12345", 6, "Code"))
        Assert.Equal("", FuncCharChk("", 20, "Name"))
        Assert.Equal("", FuncCharChk("Goods, sold", 20, "Name"))
        Assert.Contains("should not contain special characters", FuncCharChk("A & B", 20, "Name"))
        Assert.Contains("Must be maximum 5", FuncCharChk("Goods sold", 5, "Name"))
    End Sub

End Class
