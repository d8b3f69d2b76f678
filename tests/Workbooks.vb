Imports System.IO.Compression
Imports System.Security

''' <summary>
''' Writes small .xlsx workbooks for the tests: each sheet a list of rows, each cell inline text,
''' an empty or Nothing cell left out.
''' </summary>
Module Workbooks

    ''' <summary>
    ''' Tin and Year fill every test row, and Reset registers Tin as the service's dealer.
    ''' </summary>
    Public Const Tin As String = "01234567890"
    Public Const Year As String = "2009-2010"

    ''' <summary>A Main_Form sheet as the template lays it out, with the marker at column 2.</summary>
    Function MainForm(Optional ByVal TaxPeriodEnd As String = "31/03/2010") As KeyValuePair(Of String, String()())
        ' A header row, then four field-value rows; TaxPeriodEnd lets callers change the last
        ' date.
        Return Sheet("Main_Form", {"Field", "Value", "MIVEZA", "NICSO"}, {"Dealer TIN", Tin}, {"Assessment Year", Year}, {"Taxperiod begin from", "01/04/2009"}, {"Taxpriod ending on", TaxPeriodEnd})
    End Function

    ''' <summary>
    ''' Rows may differ in length; a row shorter than its header simply has fewer cells.
    ''' </summary>
    Function Sheet(ByVal Name As String, ParamArray Rows As String()()) As KeyValuePair(Of String, String()())
        Return New KeyValuePair(Of String, String()())(Name, Rows)
    End Function

    ''' <summary>A new folder with the workbook saved in it as ReturnForm52B.xlsx; returns its path.</summary>
    Function Save(ParamArray Sheets As KeyValuePair(Of String, String()())()) As String
        ' A new folder per workbook means the XML, ZIP and Form52BErrors folders the tests look
        ' for never hold files from another test. The fixed name ReturnForm52B.xlsx is the one the
        ' program accepts, as OtherFileNameIsRefused shows.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rf52b-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, "ReturnForm52B.xlsx")
        Write(file, Sheets)
        Return file
    End Function

    Sub Write(ByVal File As String, ByVal Sheets As KeyValuePair(Of String, String()())())
        Const Head As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>"
        ' The content-types, workbook and relationship parts gain one entry per sheet inside the
        ' loop, and are closed and written after it.
        Dim types As New Text.StringBuilder(Head & "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/>")
        Dim book As New Text.StringBuilder(Head & "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets>")
        Dim rels As New Text.StringBuilder(Head & "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">")
        ' FileMode.Create overwrites an existing file, which is how CorrectedSheetLosesErrorImage
        ' corrects a workbook in place. Disposing the archive finishes the zip and closes the
        ' stream.
        Using zip As New ZipArchive(New FileStream(File, FileMode.Create), ZipArchiveMode.Create)
            ' Sheets are numbered from 1, and the same number ties each sheet's part name, sheetId
            ' and rId together: the second sheet is sheet2.xml with r:id rId2.
            For s As Integer = 1 To Sheets.Length
                types.Append("<Override PartName=""/xl/worksheets/sheet" & s & ".xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/>")
                book.Append("<sheet name=""" & Sheets(s - 1).Key & """ sheetId=""" & s & """ r:id=""rId" & s & """/>")
                rels.Append("<Relationship Id=""rId" & s & """ Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet" & s & ".xml""/>")
                Dim data As New Text.StringBuilder(Head & "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
                Dim rows As String()() = Sheets(s - 1).Value
                For r As Integer = 0 To rows.Length - 1
                    data.Append("<row r=""" & (r + 1) & """>")
                    For c As Integer = 0 To rows(r).Length - 1
                        ' Cells are inline strings, so no shared-strings part is needed. The
                        ' reference is the column letter from 65 + c (A for c = 0, L for the
                        ' twelfth column, letters only up to Z) plus the 1-based row. Text is
                        ' XML-escaped, so "A & B" is written as "A &amp; B".
                        If Not String.IsNullOrEmpty(rows(r)(c)) Then data.Append("<c r=""" & ChrW(65 + c) & (r + 1) & """ t=""inlineStr""><is><t>" & SecurityElement.Escape(rows(r)(c)) & "</t></is></c>")
                    Next
                    data.Append("</row>")
                Next
                Entry(zip, "xl/worksheets/sheet" & s & ".xml", data.Append("</sheetData></worksheet>").ToString())
            Next
            Entry(zip, "[Content_Types].xml", types.Append("</Types>").ToString())
            Entry(zip, "_rels/.rels", Head & "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
            Entry(zip, "xl/workbook.xml", book.Append("</sheets></workbook>").ToString())
            Entry(zip, "xl/_rels/workbook.xml.rels", rels.Append("</Relationships>").ToString())
        End Using
    End Sub

    Private Sub Entry(ByVal Zip As ZipArchive, ByVal Name As String, ByVal Text As String)
        ' Disposing the writer flushes the text and closes the entry's stream before the next
        ' entry is created.
        Using writer As New StreamWriter(Zip.CreateEntry(Name).Open())
            writer.Write(Text)
        End Using
    End Sub

End Module
