' Checks spreadsheet sheets, passed in as DataTables, cell by cell against per-column type rules.
' Every row goes into a per-sheet XML file and every failed cell into a per-sheet error text file.
' Each check function opens both files through fso1 and records failing row and column indexes in
' the public RowErr/ColErr lists. It then keeps only one file: the error text when anything
' failed, otherwise the XML plus a password-protected ZIP of it. The Func validators build their
' messages in the shared FuncError buffer and compare TINs and years with TinGlobal and
' YearGlobal, which each check function sets from the sheet first.
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports ICSharpCode.SharpZipLib
Imports Ionic.Zip


Module Validate
    ''' <summary>
    ''' Shared result buffer. Every Func validator clears it on entry and returns it, so a returned
    ''' string must be used before the next validator call overwrites it.
    ''' </summary>
    Dim FuncError As String
    ''' <summary>
    ''' Messages for the current cell. The check functions reset it for each cell and append the
    ''' validators' results, and OpenRootTag appends to it as well. Any non-empty value after the
    ''' validators run marks the cell as failed.
    ''' </summary>
    Dim ErrorMessage As String
    ''' <summary>
    ''' Failed-cell indexes, kept as parallel pairs with the matching ColErr list. Each failure
    ''' appends the zero-based data row here and the column to the partner list at the same time, so
    ''' entry k of both lists names one cell. A cell is added once however many messages it has.
    ''' Nothing in this module clears the lists, so they keep growing across runs.
    ''' </summary>
    Public RowErrMain As New ArrayList
    Public RowErrAnnx1 As New ArrayList
    Public RowErrAnnx2 As New ArrayList
    Public RowErrAnnx3 As New ArrayList
    Public RowErrAnnx4 As New ArrayList
    Public RowErrAnnx5 As New ArrayList
    ''' <summary>
    ''' Only CheckGridValues adds to this pair, when the root tag is Annexure_5a.
    ''' </summary>
    Public RowErrAnnx5a As New ArrayList
    Public RowErrAnnx6 As New ArrayList
    Public RowErrAnnx7 As New ArrayList
    Public RowErrAnnx8 As New ArrayList
    Public RowErrAnnx9 As New ArrayList
    Public RowErrAnnx10 As New ArrayList
    Public RowErrAnnx11 As New ArrayList
    Public RowErrAnnx12 As New ArrayList
    Public RowErrAnnx13 As New ArrayList
    Public RowErrAnnx14 As New ArrayList
    Public RowErrAnnx15 As New ArrayList
    Public RowErrAnnx16 As New ArrayList
    Public RowErrAnnx17 As New ArrayList
    Public RowErrAnnxA As New ArrayList
    Public RowErrAnnxB As New ArrayList
    Public RowErrAnnxC As New ArrayList
    Public RowErrBranchDetail As New ArrayList

    ''' <summary>
    ''' Column halves of the pairs above. ChkMainForm always stores 1 here, because it reads every
    ''' main-form value from the second sheet column.
    ''' </summary>
    Public ColErrMain As New ArrayList
    Public ColErrAnnx1 As New ArrayList
    Public ColErrAnnx2 As New ArrayList
    Public ColErrAnnx3 As New ArrayList
    Public ColErrAnnx4 As New ArrayList
    Public ColErrAnnx5 As New ArrayList
    Public ColErrAnnx5a As New ArrayList
    Public ColErrAnnx6 As New ArrayList
    Public ColErrAnnx7 As New ArrayList
    Public ColErrAnnx8 As New ArrayList
    Public ColErrAnnx9 As New ArrayList
    Public ColErrAnnx10 As New ArrayList
    Public ColErrAnnx11 As New ArrayList
    Public ColErrAnnx12 As New ArrayList
    Public ColErrAnnx13 As New ArrayList
    Public ColErrAnnx14 As New ArrayList
    Public ColErrAnnx15 As New ArrayList
    Public ColErrAnnx16 As New ArrayList
    Public ColErrAnnx17 As New ArrayList
    Public ColErrAnnxA As New ArrayList
    Public ColErrAnnxB As New ArrayList
    Public ColErrAnnxC As New ArrayList
    Public ColErrBranchDetail As New ArrayList
    Dim ExcelValue As String
    ''' <summary>
    ''' TIN of the return, taken from the first data row before any validator runs. It is padded
    ''' from 10 to 11 characters when it lacks a leading zero. FuncTin requires a field named Dealer
    ''' TIN to equal it, and FuncSTin requires STin values to differ from it.
    ''' </summary>
    Public TinGlobal As String
    ''' <summary>
    ''' Assessment year, taken together with TinGlobal. FuncYear rejects any AYear cell that is not
    ''' exactly equal to it.
    ''' </summary>
    Public YearGlobal As String
    Public PeriodGlobal As String
    Public MonthGlobal As String
    Public QuarterGlobal As String
    Public Filename As String
    ''' <summary>
    ''' Lookup data for commodity codes. ChkCommCode scans the first column of its first table, so a
    ''' table must be loaded here before any CommCode column is validated.
    ''' </summary>
    Public DSXML As New System.Data.DataSet
    Public XMLFileName1 As String
    Public XMLFileName2 As String
    Public path1 As String
    Public ZIPXMLName As String
    ''' <summary>
    ''' Scripting runtime object that creates both output files. Each check function sets it to
    ''' Nothing after closing them, so the caller must assign a fresh FileSystemObject before every
    ''' call.
    ''' </summary>
    Public fso1 As Scripting.FileSystemObject
    ''' <summary>
    ''' Output XML stream, open only between a check function's CreateTextFile call and its Close.
    ''' GenerateXML, OpenRootTag and CloseRootTag also write to it and need it open.
    ''' </summary>
    Public XMLFile As Scripting.TextStream
    Dim ErrorFile As Scripting.TextStream
    Public FolderCHK As String
    Public XMLFolderPath As String
    Public ProcessCount As Integer
    Public ChkInstance As Boolean
    Public DIRName As String


    ''' <summary>
    ''' Paths of the current run's two files, kept so that after both are closed the unwanted one
    ''' can be deleted with Kill.
    ''' </summary>
    Dim ErrorFilePath As String
    Dim XmlFilePath As String

    ''' <summary>
    ''' Validates a sheet laid out as one record per row. ColumnType, ColumnLength, ColumnName and
    ''' ColumnXmlTag are parallel lists indexed by sheet column. The type picks a validator, the
    ''' length is passed as its FieldLength, the name labels messages (and, when empty, keeps the
    ''' column out of the XML), and the tag names the XML element. Only as many columns as
    ''' ColumnType holds are read. Returns True after zipping the XML when no cell failed, and False
    ''' when any cell did. An empty table returns False without creating files.
    ''' </summary>
    Public Function CheckValues(ByVal DTab As System.Data.DataTable, ByVal ColumnType As ArrayList, ByVal ColumnLength As ArrayList, ByVal ColumnName As ArrayList, ByVal ColumnXmlTag As ArrayList, ByVal XMLRootTag As String, ByVal DirectoryName As String) As Boolean
        Dim ErrorFlag As Boolean = False
        If (DTab.Rows.Count > 0) Then
            ' Root tags are compared case-sensitively and pick fixed file names. With
            ' DirectoryName Out and tag Annexure_3, errors go to
            ' Out\Form52BErrors\Form52BAnnexure_3.txt and the XML to Out\XML\Form52BAnnexure3.xml.
            ' Both subfolders must already exist, and CreateTextFile with True replaces files left
            ' by an earlier run. Letter annexures must arrive in lower case as Annexure_a, _b and
            ' _c, although their file names use upper case.
            Select Case XMLRootTag
                '''''''''''''''''''' Main Form
                Case "Main_Form"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BMain_Form" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BMainForm" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_1"
                    '''''''''''''''''''' End Of  Main Form
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_1" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure1" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_2"
                    '''''''''''''''''''' End Of  Annexure1
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_2" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure2" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_3"
                    '''''''''''''''''''' End Of  Annexure2
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_3" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure3" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_4"
                    '''''''''''''''''''' End Of  Annexure3
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_4" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure4" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_5"
                    '''''''''''''''''''' End Of  Annexure4
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_5" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure5" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_6"
                    '''''''''''''''''''' End Of  Annexure5
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_6" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure6" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_7"
                    '''''''''''''''''''' End Of  Annexure6
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_7" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure7" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_8"
                    '''''''''''''''''''' End Of  Annexure7
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_8" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure8" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_9"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_9" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure9" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_10"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_10" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure10" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_11"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_11" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure11" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)

                Case "Annexure_12"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_12" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure12" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_13"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_13" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure13" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)

                Case "Annexure_14"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_14" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure14" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_15"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_15" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure15" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_16"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_16" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure16" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_17"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_17" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure17" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_a"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_A" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexureA" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_b"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_B" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexureB" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)


                Case "Annexure_c"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_C" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexureC" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Branch_Detail"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BBranch_Detail" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BBranchDetail" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
            End Select

            ' The XML has the root tag as document element, one Record element per sheet row and
            ' one child element per mapped column. ValidateExcelData relies on this shape when it
            ' reads the file back and takes Record as its first table.
            XMLFile.WriteLine("<?xml version='1.0'?>")
            XMLFile.WriteLine("<" & XMLRootTag & ">")
            ' ErrFlag is reset for each row, so a failing row gets one line-number heading however
            ' many of its cells fail. ErrorFlag stays set for the whole sheet once any cell fails.
            For i As Integer = 0 To DTab.Rows.Count - 1
                Dim ErrFlag = False
                XMLFile.WriteLine("<" & "Record" & ">")
                For j As Integer = 0 To ColumnType.Count - 1
                    Dim FieldValue As String = String.Empty
                    Dim FieldLen As Integer = 0
                    ErrorMessage = String.Empty
                    ' Row 0 seeds TinGlobal and YearGlobal from columns 0 and 1 before its cells
                    ' are checked, so FuncTin and FuncYear on the first row compare with that
                    ' row's own values. The sheet must therefore start with the TIN and the
                    ' assessment year. The block reruns for each column of row 0 with the same
                    ' result. Padding example: 1234567890 becomes 01234567890, while 0123456789 is
                    ' left alone.
                    If i = 0 Then
                        TinGlobal = Trim(IIf(IsDBNull(DTab.Rows(0).Item(0)), "", DTab.Rows(0).Item(0)))
                        YearGlobal = Trim(IIf(IsDBNull(DTab.Rows(0).Item(1)), "", DTab.Rows(0).Item(1)))
                        If Mid(TinGlobal, 1, 1) <> "0" And Len(TinGlobal) = 10 Then
                            TinGlobal = "0" & TinGlobal
                        End If
                    End If
                    ' DBNull cells become empty strings, so the validators' blank checks report
                    ' them.
                    FieldValue = Trim(IIf(IsDBNull(DTab.Rows(i).Item(j)), "", DTab.Rows(i).Item(j)))
                    ' A 10-character TIN or STin value not starting with 0 gets a 0 prepended
                    ' before validation and before it is written. Its length then becomes 11 and
                    ' it can match TinGlobal, which was padded the same way.
                    If ColumnType(j) = "TIN" Or ColumnType(j) = "STin" Then
                        If Mid(FieldValue, 1, 1) <> "0" And Len(FieldValue) = 10 Then
                            FieldValue = "0" & FieldValue
                        End If
                    End If

                    ' The type tests are separate Ifs, but each type string matches only one of
                    ' them. A type matching none is not validated at all, yet its value is still
                    ' written to the XML.
                    If ColumnType(j) = "TIN" Then
                        ErrorMessage += FuncTin(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "AYear" Then
                        ErrorMessage += FuncYear(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    ' A one-digit day or month gets a leading zero, so 5/3/2010 becomes
                    ' 05/03/2010, which fits dd/mm/yyyy. The padded value is also what goes into
                    ' the XML. Only slashes are split here, so 5-3-2010 stays as it is. It later
                    ' fails FuncDate's length and slash-position tests after its dashes become
                    ' slashes. Blank dates skip the padding and get FuncDate's blank message.
                    If ColumnType(j) = "Date" Then
                        If Not (String.IsNullOrEmpty(FieldValue)) Then
                            Dim words As String() = Split(FieldValue, "/")
                            If words.Length = 3 Then
                                If Len(words(0)) = 1 Then
                                    words(0) = "0" & words(0)
                                End If
                                If Len(words(1)) = 1 Then
                                    words(1) = "0" & words(1)
                                End If
                                FieldValue = words(0) & "/" & words(1) & "/" & words(2)
                            End If
                        End If
                        ErrorMessage += FuncDate(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "Char" Then
                        ErrorMessage += FuncCharChk(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "Number" Then
                        ErrorMessage += FuncNumericChkWithMaxLen(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If

                    ' The types from NegNumber down are checked only in this function. ChkMainForm
                    ' and CheckGridValues have no branches for them, so a column of these types
                    ' passes unchecked there.
                    If ColumnType(j) = "NegNumber" Then
                        ErrorMessage += FuncWithNegValues(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "NumberWithFixLen" Then
                        ErrorMessage += FuncNumericChkWithFixLen(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "SaleOrPurchase" Then
                        ErrorMessage += FuncSaleOrPurchase(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    ' Each CommCode cell scans the whole of DSXML's first table through
                    ' ChkCommCode, so that table must be loaded before this function runs on such
                    ' a sheet.
                    If ColumnType(j) = "CommCode" Then
                        ErrorMessage += FuncCommCode(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "Type" Then
                        ErrorMessage += FuncType(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    ' STin was padded above and then must differ from TinGlobal. Because both are
                    ' padded the same way, 1234567890 and 01234567890 count as the same TIN here.
                    If ColumnType(j) = "STin" Then
                        ErrorMessage += FuncSTin(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "EXUPTin" Then
                        ErrorMessage += FuncEXUPTin(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If

                    ' Validation still runs for unnamed columns, with an empty name in any
                    ' message.
                    If Not ColumnName(j) = String.Empty Then ' Irrelevant Columns which are not mapped in XML
                        XMLFile.WriteLine("<" & ColumnXmlTag(j) & ">" & FieldValue & "</" & ColumnXmlTag(j) & ">")
                    End If
                    ' A failing cell's validator text goes out indented under the row's heading.
                    ' It may span several lines, since each validator ends every message with
                    ' vbCrLf.
                    If Not (String.IsNullOrEmpty(ErrorMessage)) Then
                        If ErrFlag = False Then
                            ErrorFile.WriteLine("Errors in Line Number : " & i + 2 & vbCrLf) ' Since Column Name also occupy 1st row in Excel Sheet
                            ErrFlag = True
                        End If
                        ErrorFile.WriteLine("   " & ErrorMessage)
                        ErrorFlag = True
                        ' The failing cell is also recorded as zero-based row i and column j in
                        ' the sheet's list pair. These row numbers are not the i + 2 line numbers
                        ' printed in the error file.
                        Select Case (XMLRootTag)
                            Case "Main_Form"
                                RowErrMain.Add(i)
                                ColErrMain.Add(j)
                            Case "Annexure_1"
                                RowErrAnnx1.Add(i)
                                ColErrAnnx1.Add(j)
                            Case "Annexure_2"
                                RowErrAnnx2.Add(i)
                                ColErrAnnx2.Add(j)

                            Case "Annexure_3"
                                RowErrAnnx3.Add(i)
                                ColErrAnnx3.Add(j)

                            Case "Annexure_4"
                                RowErrAnnx4.Add(i)
                                ColErrAnnx4.Add(j)
                            Case "Annexure_5"
                                RowErrAnnx5.Add(i)
                                ColErrAnnx5.Add(j)

                            Case "Annexure_6"
                                RowErrAnnx6.Add(i)
                                ColErrAnnx6.Add(j)
                            Case "Annexure_7"
                                RowErrAnnx7.Add(i)
                                ColErrAnnx7.Add(j)
                            Case "Annexure_8"
                                RowErrAnnx8.Add(i)
                                ColErrAnnx8.Add(j)

                            Case "Annexure_9"
                                RowErrAnnx9.Add(i)
                                ColErrAnnx9.Add(j)
                            Case "Annexure_10"
                                RowErrAnnx10.Add(i)
                                ColErrAnnx10.Add(j)
                            Case "Annexure_11"
                                RowErrAnnx11.Add(i)
                                ColErrAnnx11.Add(j)

                            Case "Annexure_12"
                                RowErrAnnx12.Add(i)
                                ColErrAnnx12.Add(j)
                            Case "Annexure_13"
                                RowErrAnnx13.Add(i)
                                ColErrAnnx13.Add(j)
                            Case "Annexure_14"
                                RowErrAnnx14.Add(i)
                                ColErrAnnx14.Add(j)

                            Case "Annexure_15"
                                RowErrAnnx15.Add(i)
                                ColErrAnnx15.Add(j)
                            Case "Annexure_16"
                                RowErrAnnx16.Add(i)
                                ColErrAnnx16.Add(j)
                            Case "Annexure_17"
                                RowErrAnnx17.Add(i)
                                ColErrAnnx17.Add(j)
                            Case "Annexure_a"
                                RowErrAnnxA.Add(i)
                                ColErrAnnxA.Add(j)
                            Case "Annexure_b"
                                RowErrAnnxB.Add(i)
                                ColErrAnnxB.Add(j)

                            Case "Annexure_c"
                                RowErrAnnxC.Add(i)
                                ColErrAnnxC.Add(j)

                            Case "Branch_Detail"
                                RowErrBranchDetail.Add(i)
                                ColErrBranchDetail.Add(j)
                        End Select
                    End If
                Next
                XMLFile.WriteLine("</Record>")
            Next
            XMLFile.WriteLine("</" & XMLRootTag & ">")
            fso1 = Nothing
            ' Both streams must be closed before the Kill calls below, because Windows will not
            ' delete a file that is still open.
            XMLFile.Close()
            ErrorFile.Close()
            XMLFile = Nothing
            ErrorFile = Nothing
            ' Only one output survives. With errors, the XML is deleted and the error text stays
            ' for the user. Without errors, the error file, which holds nothing, is deleted and
            ' the XML is zipped into DirectoryName\ZIP\ under its own base name, for example
            ' Form52BAnnexure3.zip. The XML itself stays in the XML folder, where
            ' ValidateExcelData later reads it.
            If ErrorFlag = True Then
                Kill(XmlFilePath)
                CheckValues = False
            Else
                Kill(ErrorFilePath)
                CreateZipFile(DirectoryName + "\ZIP\", Path.GetFileNameWithoutExtension(XmlFilePath) & ".zip", XmlFilePath)
                CheckValues = True
            End If
        Else

        End If
    End Function

    ''' <summary>
    ''' Validates the main form, which runs down the sheet rather than across it. Row i holds one
    ''' field whose value is in column 1, and ColumnType, ColumnLength, ColumnName and ColumnXmlTag
    ''' are indexed by row, so they need at least one entry per row. The whole sheet becomes a
    ''' single Record element. Only the TIN, AYear, Date, Char and Number types are checked. Returns
    ''' True with a zip named Form52BMainForm.zip, False on any failed field, and False without
    ''' files for an empty table.
    ''' </summary>
    Public Function ChkMainForm(ByVal DTab As System.Data.DataTable, ByVal ColumnType As ArrayList, ByVal ColumnLength As ArrayList, ByVal ColumnName As ArrayList, ByVal ColumnXmlTag As ArrayList, ByVal XMLRootTag As String, ByVal DirectoryName As String) As Boolean
        Dim ErrorFlag As Boolean = False
        If (DTab.Rows.Count > 0) Then
            ' ErrFlag is set once for the whole sheet, not per row. Only the first failing field
            ' therefore gets a line-number heading, and the messages of later failures follow
            ' beneath it.
            Dim ErrFlag = False
            ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BMain_Form" & ".txt"
            XmlFilePath = DirectoryName & "\XML\" & "Form52BMainForm" & ".xml"
            XMLFile = fso1.CreateTextFile(XmlFilePath, True)
            ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
            XMLFile.WriteLine("<?xml version='1.0'?>")
            XMLFile.WriteLine("<" & XMLRootTag & ">")
            XMLFile.WriteLine("<" & "Record" & ">")
            ' TIN and year are seeded from column 1 of rows 0 and 1, so the sheet needs at least
            ' two rows, with the TIN first and the assessment year second.
            TinGlobal = Trim(IIf(IsDBNull(DTab.Rows(0).Item(1)), "", DTab.Rows(0).Item(1)))
            YearGlobal = Trim(IIf(IsDBNull(DTab.Rows(1).Item(1)), "", DTab.Rows(1).Item(1)))
            If Mid(TinGlobal, 1, 1) <> "0" And Len(TinGlobal) = 10 Then
                TinGlobal = "0" & TinGlobal
            End If
            ' Each pass handles one field, with i indexing both the sheet row and the four column
            ' lists.
            For i As Integer = 0 To DTab.Rows.Count - 1
                Dim FieldValue As String = String.Empty
                Dim FieldLen As Integer = 0
                ErrorMessage = String.Empty
                FieldValue = Trim(IIf(IsDBNull(DTab.Rows(i).Item(1)), "", DTab.Rows(i).Item(1)))
                If ColumnType(i) = "TIN" Or ColumnType(i) = "STin" Then
                    If Mid(FieldValue, 1, 1) <> "0" And Len(FieldValue) = 10 Then
                        FieldValue = "0" & FieldValue
                    End If
                End If
                ' TinGlobal, and YearGlobal below, are set to the field itself just before
                ' validation. The equality tests in FuncTin and FuncYear therefore pass for this
                ' row, and only the blank, length, numeric and format tests can fail it.
                If ColumnType(i) = "TIN" Then
                    TinGlobal = FieldValue
                    ErrorMessage += FuncTin(FieldValue, CInt(ColumnLength(i)), ColumnName(i))
                End If
                If ColumnType(i) = "AYear" Then
                    YearGlobal = FieldValue
                    ErrorMessage += FuncYear(FieldValue, CInt(ColumnLength(i)), ColumnName(i))
                End If
                ' Unlike CheckValues, there is no blank guard before splitting. A blank value
                ' splits into a single empty part, so it reaches FuncDate unchanged and gets the
                ' blank message.
                If ColumnType(i) = "Date" Then
                    Dim words As String() = Split(FieldValue, "/")
                    If words.Length = 3 Then
                        If Len(words(0)) = 1 Then
                            words(0) = "0" & words(0)
                        End If
                        If Len(words(1)) = 1 Then
                            words(1) = "0" & words(1)
                        End If
                        FieldValue = words(0) & "/" & words(1) & "/" & words(2)
                    End If
                    ErrorMessage += FuncDate(FieldValue, CInt(ColumnLength(i)), ColumnName(i))
                End If
                If ColumnType(i) = "Char" Then
                    ErrorMessage += FuncCharChk(Trim(FieldValue), CInt(ColumnLength(i)), ColumnName(i))
                End If

                If ColumnType(i) = "Number" Then
                    ErrorMessage += FuncNumericChkWithMaxLen(FieldValue, CInt(ColumnLength(i)), ColumnName(i))
                End If

                ' Here a zero ColumnLength, not an empty name, keeps a field out of the XML. Such
                ' a field is still validated.
                If Not CInt(ColumnLength(i)) = 0 Then
                    XMLFile.WriteLine("<" & ColumnXmlTag(i) & ">" & FieldValue & "</" & ColumnXmlTag(i) & ">")
                End If

                If Not (String.IsNullOrEmpty(ErrorMessage)) Then
                    If ErrFlag = False Then
                        ErrorFile.WriteLine("Errors in Line Number : " & i + 2 & vbCrLf) ' Since Column Name also occupy 1st row in Excel Sheet
                        ErrFlag = True
                    End If
                    ErrorFile.WriteLine("   " & ErrorMessage)
                    ErrorFlag = True
                    ' Only the Main_Form tag is recorded. The column is fixed at 1 because every
                    ' value comes from that column.
                    Select Case (XMLRootTag)
                        Case "Main_Form"
                            RowErrMain.Add(i)
                            ColErrMain.Add(1)
                    End Select
                End If
            Next
            XMLFile.WriteLine("</Record>")
            XMLFile.WriteLine("</" & XMLRootTag & ">")
            fso1 = Nothing
            XMLFile.Close()
            ErrorFile.Close()
            XMLFile = Nothing
            ErrorFile = Nothing
            If ErrorFlag = True Then
                Kill(XmlFilePath)
                ChkMainForm = False
            Else
                Kill(ErrorFilePath)

                ' The zip name is fixed here rather than taken from the XML file name, though both
                ' give Form52BMainForm.zip.
                CreateZipFile(DirectoryName + "\ZIP\", "Form52BMainForm.zip", XmlFilePath)
                ChkMainForm = True
            End If
        Else

        End If
    End Function
    ''' <summary>
    ''' Follows the same flow as CheckValues with a smaller set of validators: TIN, AYear, Date,
    ''' Char, Number and CommCode. The first row's TIN and year are read only at their matching
    ''' column indexes, and dates are split without a blank guard. Failures under the Annexure_5a
    ''' tag are recorded in their own list pair. Return values match: True after zipping, and False
    ''' on any failure or an empty table.
    ''' </summary>
    Public Function CheckGridValues(ByVal DTab As System.Data.DataTable, ByVal ColumnType As ArrayList, ByVal ColumnLength As ArrayList, ByVal ColumnName As ArrayList, ByVal ColumnXmlTag As ArrayList, ByVal XMLRootTag As String, ByVal DirectoryName As String) As Boolean
        Dim ErrorFlag As Boolean = False
        If (DTab.Rows.Count > 0) Then
            Select Case XMLRootTag
                '''''''''''''''''''' Main Form
                Case "Main_Form"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BMain_Form" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BMainForm" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_1"
                    '''''''''''''''''''' End Of  Main Form
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_1" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure1" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_2"
                    '''''''''''''''''''' End Of  Annexure1
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_2" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure2" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_3"
                    '''''''''''''''''''' End Of  Annexure2
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_3" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure3" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_4"
                    '''''''''''''''''''' End Of  Annexure3
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_4" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure4" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_5"
                    '''''''''''''''''''' End Of  Annexure4
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_5" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure5" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_6"
                    '''''''''''''''''''' End Of  Annexure5
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_6" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure6" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_7"
                    '''''''''''''''''''' End Of  Annexure6
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_7" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure7" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_8"
                    '''''''''''''''''''' End Of  Annexure7
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_8" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure8" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_9"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_9" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure9" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_10"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_10" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure10" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_11"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_11" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure11" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)

                Case "Annexure_12"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_12" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure12" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_13"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_13" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure13" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)

                Case "Annexure_14"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_14" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure14" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_15"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_15" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure15" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_16"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_16" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure16" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_17"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_17" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexure17" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_a"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_A" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexureA" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Annexure_b"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_B" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexureB" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)


                Case "Annexure_c"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BAnnexure_C" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BAnnexureC" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
                Case "Branch_Detail"
                    ErrorFilePath = DirectoryName & "\Form52BErrors\" & "Form52BBranch_Detail" & ".txt"
                    XmlFilePath = DirectoryName & "\XML\" & "Form52BBranchDetail" & ".xml"
                    XMLFile = fso1.CreateTextFile(XmlFilePath, True)
                    ErrorFile = fso1.CreateTextFile(ErrorFilePath, True)
            End Select

            XMLFile.WriteLine("<?xml version='1.0'?>")
            XMLFile.WriteLine("<" & XMLRootTag & ">")
            For i As Integer = 0 To DTab.Rows.Count - 1
                Dim ErrFlag = False
                XMLFile.WriteLine("<" & "Record" & ">")
                For j As Integer = 0 To ColumnType.Count - 1
                    Dim FieldValue As String = String.Empty
                    Dim FieldLen As Integer = 0
                    ErrorMessage = String.Empty
                    If i = 0 Then
                        ' On row 0, column 0 sets TinGlobal as read. Column 1 sets YearGlobal and
                        ' then pads TinGlobal, so the padding happens only when the sheet has at
                        ' least two checked columns.
                        Select Case j
                            Case 0
                                TinGlobal = Trim(IIf(IsDBNull(DTab.Rows(i).Item(j)), "", DTab.Rows(i).Item(j)))
                            Case 1
                                YearGlobal = Trim(IIf(IsDBNull(DTab.Rows(i).Item(j)), "", DTab.Rows(i).Item(j)))
                                If Mid(TinGlobal, 1, 1) <> "0" And Len(TinGlobal) = 10 Then
                                    TinGlobal = "0" & TinGlobal
                                End If
                        End Select
                    End If
                    FieldValue = Trim(IIf(IsDBNull(DTab.Rows(i).Item(j)), "", DTab.Rows(i).Item(j)))
                    If ColumnType(j) = "TIN" Or ColumnType(j) = "STin" Then
                        If Mid(FieldValue, 1, 1) <> "0" And Len(FieldValue) = 10 Then
                            FieldValue = "0" & FieldValue
                        End If
                    End If

                    If ColumnType(j) = "TIN" Then
                        ErrorMessage += FuncTin(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "AYear" Then
                        ErrorMessage += FuncYear(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "Date" Then
                        ' An empty date is split too. It yields a single part, so it passes
                        ' unpadded to FuncDate and gets the blank message there.
                        Dim words As String() = Split(FieldValue, "/")
                        If words.Length = 3 Then
                            If Len(words(0)) = 1 Then
                                words(0) = "0" & words(0)
                            End If
                            If Len(words(1)) = 1 Then
                                words(1) = "0" & words(1)
                            End If
                            FieldValue = words(0) & "/" & words(1) & "/" & words(2)
                        End If
                        ErrorMessage += FuncDate(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "Char" Then
                        ErrorMessage += FuncCharChk(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "Number" Then
                        ErrorMessage += FuncNumericChkWithMaxLen(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If
                    If ColumnType(j) = "CommCode" Then
                        ErrorMessage += FuncCommCode(FieldValue, CInt(ColumnLength(j)), ColumnName(j))
                    End If

                    If Not ColumnName(j) = String.Empty Then ' Irrelevant Columns which are not mapped in XML
                        XMLFile.WriteLine("<" & ColumnXmlTag(j) & ">" & FieldValue & "</" & ColumnXmlTag(j) & ">")
                    End If
                    If Not (String.IsNullOrEmpty(ErrorMessage)) Then
                        If ErrFlag = False Then
                            ErrorFile.WriteLine("Errors in Line Number : " & i + 2 & vbCrLf) ' Since Column Name also occupy 1st row in Excel Sheet
                            ErrFlag = True
                        End If
                        ErrorFile.WriteLine("   " & ErrorMessage)
                        ErrorFlag = True
                        Select Case (XMLRootTag)
                            Case "Main_Form"
                                RowErrMain.Add(i)
                                ColErrMain.Add(j)
                            Case "Annexure_1"
                                RowErrAnnx1.Add(i)
                                ColErrAnnx1.Add(j)
                            Case "Annexure_2"
                                RowErrAnnx2.Add(i)
                                ColErrAnnx2.Add(j)

                            Case "Annexure_3"
                                RowErrAnnx3.Add(i)
                                ColErrAnnx3.Add(j)

                            Case "Annexure_4"
                                RowErrAnnx4.Add(i)
                                ColErrAnnx4.Add(j)
                            Case "Annexure_5"
                                RowErrAnnx5.Add(i)
                                ColErrAnnx5.Add(j)
                            Case "Annexure_5a"
                                RowErrAnnx5a.Add(i)
                                ColErrAnnx5a.Add(j)
                            Case "Annexure_6"
                                RowErrAnnx6.Add(i)
                                ColErrAnnx6.Add(j)
                            Case "Annexure_7"
                                RowErrAnnx7.Add(i)
                                ColErrAnnx7.Add(j)
                            Case "Annexure_8"
                                RowErrAnnx8.Add(i)
                                ColErrAnnx8.Add(j)

                            Case "Annexure_9"
                                RowErrAnnx9.Add(i)
                                ColErrAnnx9.Add(j)
                            Case "Annexure_10"
                                RowErrAnnx10.Add(i)
                                ColErrAnnx10.Add(j)
                            Case "Annexure_11"
                                RowErrAnnx11.Add(i)
                                ColErrAnnx11.Add(j)

                            Case "Annexure_12"
                                RowErrAnnx12.Add(i)
                                ColErrAnnx12.Add(j)
                            Case "Annexure_13"
                                RowErrAnnx13.Add(i)
                                ColErrAnnx13.Add(j)
                            Case "Annexure_14"
                                RowErrAnnx14.Add(i)
                                ColErrAnnx14.Add(j)

                            Case "Annexure_15"
                                RowErrAnnx15.Add(i)
                                ColErrAnnx15.Add(j)
                            Case "Annexure_16"
                                RowErrAnnx16.Add(i)
                                ColErrAnnx16.Add(j)
                            Case "Annexure_17"
                                RowErrAnnx17.Add(i)
                                ColErrAnnx17.Add(j)
                            Case "Annexure_a"
                                RowErrAnnxA.Add(i)
                                ColErrAnnxA.Add(j)
                            Case "Annexure_b"
                                RowErrAnnxB.Add(i)
                                ColErrAnnxB.Add(j)

                            Case "Annexure_c"
                                RowErrAnnxC.Add(i)
                                ColErrAnnxC.Add(j)

                            Case "Branch_Detail"
                                RowErrBranchDetail.Add(i)
                                ColErrBranchDetail.Add(j)
                        End Select
                    End If
                Next
                XMLFile.WriteLine("</Record>")
            Next
            XMLFile.WriteLine("</" & XMLRootTag & ">")
            fso1 = Nothing
            XMLFile.Close()
            ErrorFile.Close()
            XMLFile = Nothing
            ErrorFile = Nothing
            If ErrorFlag = True Then
                Kill(XmlFilePath)
                CheckGridValues = False
            Else
                Kill(ErrorFilePath)
                CreateZipFile(DirectoryName + "\ZIP\", Path.GetFileNameWithoutExtension(XmlFilePath) & ".zip", XmlFilePath)
                CheckGridValues = True
            End If
        Else

        End If
    End Function

    ''' <summary>
    ''' Returns the messages for a TIN cell, or an empty string if it passes. A blank value gets
    ''' only the blank message. Otherwise, a field named exactly Dealer TIN must equal TinGlobal,
    ''' the length must equal FieldLength and the value must be numeric, with each failed test
    ''' adding its own line. A 10-character value without a leading zero is spared the length
    ''' message. Example with FieldLength 11: 12345 gets the length message, and as Dealer TIN also
    ''' the invalid message unless TinGlobal is 12345.
    ''' </summary>
    Public Function FuncTin(ByVal DealerTin As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(DealerTin) Or DealerTin = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If FieldName = "Dealer TIN" Then
                If Not DealerTin = TinGlobal Then
                    FuncError += " Invalid " & FieldName & vbCrLf
                End If
            End If
            If Not Len(DealerTin) = FieldLength Then
                If Mid(DealerTin, 1, 1) <> "0" And Len(DealerTin) = 10 Then
                    ExcelValue = "0" & DealerTin
                Else
                    FuncError += " Length of " & FieldName & " Must be " & FieldLength & vbCrLf
                End If
            End If
            If Not IsNumeric(DealerTin) Then
                FuncError += " " & FieldName & " Must be Numeric." & vbCrLf
            End If
        End If
        Return FuncError
    End Function

    ''' <summary>
    ''' The year must equal YearGlobal, have FieldLength characters, have a dash at position 5 and
    ''' end with the year after the one it starts with. Each failure adds a line, so one value can
    ''' collect several. With FieldLength 9, 2009-2010 passes the format tests. 2009-11 fails the
    ''' length test and the sequence test, since Val gives 2009 + 1 = 2010 against 11.
    ''' </summary>
    Public Function FuncYear(ByVal AssessmentYear As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(AssessmentYear) Or AssessmentYear = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If Not AssessmentYear = YearGlobal Then
                FuncError += " Invalid " & FieldName & vbCrLf
            End If
            If Not Len(AssessmentYear) = FieldLength Then
                FuncError += " Length of " & FieldName & " must be " & FieldLength & vbCrLf
            End If
            If Not Val(Mid(AssessmentYear, 1, 4)) + 1 = Val(Mid(AssessmentYear, 6, 4)) Then
                FuncError += " Invalid " & FieldName & vbCrLf
            End If
            If Not Mid(AssessmentYear, 5, 1) = "-" Then
                FuncError += " " & FieldName & " Must be in the format 2009-2010" & vbCrLf
            End If
        End If

        Return FuncError
    End Function

    ''' <summary>
    ''' Dashes and dots are first turned into slashes, but only in this copy, because the parameter
    ''' is ByVal; the XML keeps the separators the cell had. The date must then have FieldLength
    ''' characters, slashes at positions 3 and 6, numeric day, month and year parts, values in
    ''' range, and pass IsDate. Every failed test adds its own line.
    ''' </summary>
    Public Function FuncDate(ByVal Fieldvalue As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        Fieldvalue = Replace(Fieldvalue, "-", "/")
        Fieldvalue = Replace(Fieldvalue, ".", "/")
        FuncError = ""
        If String.IsNullOrEmpty(Fieldvalue) Or Fieldvalue = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If Not Len(Fieldvalue) = FieldLength Then
                FuncError += " Length of " & FieldName & " Must be maximum.Must be in dd/mm/yyyy format. " & vbCrLf
            End If
            If Not Mid(Fieldvalue, 3, 1) = "/" Or Not Mid(Fieldvalue, 6, 1) = "/" Then
                FuncError += " " & FieldName & " Must be in dd/mm/yyyy format." & vbCrLf
            Else
                ' Only reached when both slashes are in place. The parts are tested as numeric
                ' first, so the CInt conversions below receive numeric text.
                If Not IsNumeric(Mid(Fieldvalue, 1, 2)) Or Not IsNumeric(Mid(Fieldvalue, 4, 2)) Or Not IsNumeric(Mid(Fieldvalue, 7, 4)) Then
                    FuncError += " Invalid " & FieldName & ". Must be valid date in dd/mm/yyyy format." & vbCrLf
                Else
                    ' The day and month ranges are checked apart from IsDate, so 31/04/2010 passes
                    ' them and is caught only by IsDate. IsDate reads the text in the current
                    ' culture's date order; 31/02/2010 fails it in either order.
                    If CInt(Mid(Fieldvalue, 1, 2)) < 1 Or CInt(Mid(Fieldvalue, 1, 2)) > 31 Then
                        FuncError += " Invalid " & FieldName & ". Day must be between 1 and 31." & vbCrLf
                    End If
                    If CInt(Mid(Fieldvalue, 4, 2)) < 1 Or CInt(Mid(Fieldvalue, 4, 2)) > 12 Then
                        FuncError += " Invalid " & FieldName & ". Month must be between 1 and 12." & vbCrLf
                    End If
                    If CInt(Mid(Fieldvalue, 7, 4)) < 1 Then
                        FuncError += " Invalid " & FieldName & ". Year is Wrong." & vbCrLf
                    End If
                    If Not IsDate(Fieldvalue) Then
                        FuncError += " Invalid " & FieldName & "." & vbCrLf
                    End If
                End If
            End If
        End If
        Return FuncError
    End Function

    ''' <summary>
    ''' Builds a DateTime from a slash-separated string read as month, day, year: the first part is
    ''' the month, the second the day and the third the year. Any failure, from too few parts,
    ''' non-numeric text or an impossible date, is caught and returns False. 02/30/2010 therefore
    ''' gives False.
    ''' </summary>
    Private Function ValidateDate(ByVal dateString As String) As Boolean
        Try
            Dim dates As String() = dateString.Split("/")
            Dim validDate As New DateTime(Convert.ToInt32(dates(2)), Convert.ToInt32(dates(0)), Convert.ToInt32(dates(1)))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns messages for a non-negative number of at most FieldLength characters. After the
    ''' blank test, each rule is checked independently and adds its own line: numeric, free of &amp;
    ''' * # ; ' and comma, not below zero, and within the length. A value such as 1,000 is rejected
    ''' for its comma even where IsNumeric accepts it.
    ''' </summary>
    Public Function FuncNumericChkWithMaxLen(ByVal Fieldvalue As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(Fieldvalue) Or Fieldvalue = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If Not IsNumeric(Fieldvalue) Then
                FuncError += " " & FieldName & " Must be Numeric." & vbCrLf
            End If
            ' InStr returns 0 when a character is absent, so each Not ... = 0 term is true when
            ' that character occurs.
            If Not InStr(Fieldvalue, "&") = 0 Or Not InStr(Fieldvalue, "*") = 0 Or Not InStr(Fieldvalue, "#") = 0 Or Not InStr(Fieldvalue, ";") = 0 Or Not InStr(Fieldvalue, "'") = 0 Or Not InStr(Fieldvalue, ",") = 0 Then
                FuncError += FieldName & " should not contain special characters. " & vbCrLf
            End If
            ' The sign test runs only after IsNumeric succeeds, since CDbl would throw on text
            ' such as 12a. For example, -5 gets the negative message.
            If IsNumeric(Fieldvalue) Then
                If CDbl(Fieldvalue) < 0 Then
                    FuncError += FieldName & " cannot be Negative " & vbCrLf
                End If
            End If
            ' Len counts signs, decimal points and digits alike, so with FieldLength 5 the value
            ' 12.50 fits and 123.45 does not.
            If Len(Fieldvalue) > FieldLength Then
                FuncError += " Length of " & FieldName & " Must be maximum " & FieldLength & vbCrLf
            End If
        End If
        Return FuncError
    End Function

    ''' <summary>
    ''' Like FuncNumericChkWithMaxLen, but with no test against negative values. For example, -12.5
    ''' passes when FieldLength is at least 5, with the sign counting toward the length.
    ''' </summary>
    Public Function FuncWithNegValues(ByVal Fieldvalue As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(Fieldvalue) Or Fieldvalue = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If Not InStr(Fieldvalue, "&") = 0 Or Not InStr(Fieldvalue, "*") = 0 Or Not InStr(Fieldvalue, "#") = 0 Or Not InStr(Fieldvalue, ";") = 0 Or Not InStr(Fieldvalue, "'") = 0 Or Not InStr(Fieldvalue, ",") = 0 Then
                FuncError += FieldName & " should not contain special characters. " & vbCrLf
            End If
            If Len(Fieldvalue) > FieldLength Then
                FuncError += " Length of " & FieldName & " Must be maximum " & FieldLength & vbCrLf
            End If
            If Not IsNumeric(Fieldvalue) Then
                FuncError += " " & FieldName & " Must be Numeric." & vbCrLf
            End If
        End If

        Return FuncError
    End Function

    ''' <summary>
    ''' Requires a number of exactly FieldLength characters. A value no longer than FieldLength is
    ''' measured as it is. A longer one is measured after Format, using a pattern made from
    ''' FieldLength's digits. Any resulting length other than FieldLength adds the length message:
    ''' with FieldLength 6, 1234 measures 4 and fails, while 123456 passes. Special characters and
    ''' non-numeric text get their own messages, as in the other number checks.
    ''' </summary>
    Public Function FuncNumericChkWithFixLen(ByVal Fieldvalue As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(Fieldvalue) Or Fieldvalue = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If Not InStr(Fieldvalue, "&") = 0 Or Not InStr(Fieldvalue, "*") = 0 Or Not InStr(Fieldvalue, "#") = 0 Or Not InStr(Fieldvalue, ";") = 0 Or Not InStr(Fieldvalue, "'") = 0 Or Not InStr(Fieldvalue, ",") = 0 Then
                FuncError += FieldName & " should not contain special characters. " & vbCrLf
            End If

            Dim strFieldLength As String
            Dim Length As Long
            If Len(Fieldvalue) > FieldLength Then
                strFieldLength = Format(FieldLength, "0")
                Length = Len(Format(Fieldvalue, strFieldLength))
            Else
                Length = Len(Fieldvalue)
            End If

            If Not Length = FieldLength Then
                FuncError += " Length of " & FieldName & " Must be " & FieldLength & vbCrLf
            End If
            If Not IsNumeric(Fieldvalue) Then
                FuncError += " " & FieldName & " Must be Numeric." & vbCrLf
            End If
        End If
        Return FuncError
    End Function

    ''' <summary>
    ''' Free-text check with no blank test, so an empty value passes. It adds a message when the
    ''' text is longer than FieldLength and when it contains &amp; * # ; or an apostrophe. Unlike
    ''' the number checks, a comma is allowed, so A, B passes when FieldLength is at least 4.
    ''' </summary>
    Public Function FuncCharChk(ByVal Fieldvalue As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If Len(Fieldvalue) > FieldLength Then
            FuncError += " Length of " & FieldName & " Must be maximum " & FieldLength & vbCrLf
        End If
        If Not InStr(Fieldvalue, "&") = 0 Or Not InStr(Fieldvalue, "*") = 0 Or Not InStr(Fieldvalue, "#") = 0 Or Not InStr(Fieldvalue, ";") = 0 Or Not InStr(Fieldvalue, "'") = 0 Then
            FuncError += FieldName & " should not contain special characters. " & vbCrLf
        End If
        Return FuncError
    End Function

    ''' <summary>
    ''' A commodity code must be non-blank, exactly 8 characters and present in DSXML's first table.
    ''' The 8 is fixed and FieldLength appears only in the message text. A 7-character code that is
    ''' in the table still gets the length message.
    ''' </summary>
    Public Function FuncCommCode(ByVal Fieldvalue As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(Fieldvalue) Or Fieldvalue = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If Not Len(Fieldvalue) = 8 Then
                FuncError += " Length of " & FieldName & " Must be " & FieldLength & "." & vbCrLf
            End If

            If Not ChkCommCode(Fieldvalue) Then
                FuncError += " Invalid " & FieldName & ".Please refer to the list of Commodity Codes to get correct Commodity Codes." & vbCrLf
            End If
        End If
        Return FuncError
    End Function

    ''' <summary>
    ''' Walks every row of DSXML's first table and returns True if any trimmed first-column value
    ''' equals the trimmed code. The comparison is case-sensitive and the loop does not stop at the
    ''' first match. An empty table gives False, and DSXML must hold at least one table or Tables(0)
    ''' throws.
    ''' </summary>
    Public Function ChkCommCode(ByVal CommCode As String) As Boolean
        ChkCommCode = False
        Dim DRow As DataRow
        For Each DRow In DSXML.Tables(0).Rows
            If Trim(DRow.Item(0).ToString) = Trim(CommCode) Then
                ChkCommCode = True
            End If
        Next
        Return ChkCommCode
    End Function

    ''' <summary>
    ''' Accepts only S or P, in either case, and also requires exactly FieldLength characters. With
    ''' FieldLength 1, the word Sale gets both the length message and the S-or-P message.
    ''' </summary>
    Public Function FuncSaleOrPurchase(ByVal Fieldvalue As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(Fieldvalue) Or Fieldvalue = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If Not Len(Fieldvalue) = FieldLength Then
                FuncError += " Length of " & FieldName & " Must be " & FieldLength & vbCrLf
            End If
            If Not UCase(Fieldvalue) = "S" And Not UCase(Fieldvalue) = "P" Then
                FuncError += " " & FieldName & " Must be either S or P.S for Sale and P for Purchase." & vbCrLf
            End If
        End If
        Return FuncError
    End Function


    Public Function FuncType(ByVal Fieldvalue As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(Fieldvalue) Or Fieldvalue = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            ' InStr is 1-based and returns 0 when the mark is absent. Adding 1 therefore points
            ' just past the mark or, if it is missing, at the name's first character.
            Dim LengthOpen As Integer = InStr(FieldName, "(") + 1
            Dim LengthOuter As Integer = InStr(FieldName, "/") + 1
            Dim val1 As String = Mid(FieldName, LengthOpen, 1)
            Dim val2 As String = Mid(FieldName, LengthOuter, FieldLength)
            If String.IsNullOrEmpty(Fieldvalue) Or Fieldvalue = "" Then
                FuncError += " " & FieldName & " Must be either " & val1 & " or " & val2 & vbCrLf
            End If
            If Not UCase(Fieldvalue) = UCase(val1) And Not UCase(Fieldvalue) = UCase(val2) Then
                FuncError += " " & FieldName & " Must be either " & val1 & " or " & val2 & vbCrLf
            End If
        End If
        Return FuncError
    End Function

    ''' <summary>
    ''' Like FuncTin, except that the value must differ from TinGlobal rather than match it. A blank
    ''' value gets only the blank message. Otherwise the length must equal FieldLength, again
    ''' sparing 10-character values without a leading zero, and the value must be numeric.
    ''' </summary>
    Public Function FuncSTin(ByVal DealerTin As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""
        If String.IsNullOrEmpty(DealerTin) Or DealerTin = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If DealerTin = TinGlobal Then
                FuncError += " Invalid " & FieldName & ".Seller/Purchase TIN should be different from Dealer TIN" & vbCrLf
            End If
            If Not Len(DealerTin) = FieldLength Then
                If Mid(DealerTin, 1, 1) <> "0" And Len(DealerTin) = 10 Then
                    ExcelValue = "0" & DealerTin
                Else
                    FuncError += " Length of " & FieldName & " Must be " & FieldLength & vbCrLf
                End If
            End If
            If Not IsNumeric(DealerTin) Then
                FuncError += " " & FieldName & " Must be Numeric." & vbCrLf
            End If
        End If
        Return FuncError
    End Function
    ''' <summary>
    ''' Ignores FieldLength and always requires exactly 11 characters of numeric text. 1234567890
    ''' gets the 11-digits message, because the callers pad only TIN and STin columns.
    ''' </summary>
    Public Function FuncEXUPTin(ByVal EXUPTin As String, ByVal FieldLength As Integer, ByVal FieldName As String) As String
        FuncError = ""

        If String.IsNullOrEmpty(EXUPTin) Or EXUPTin = "" Then
            FuncError += FieldName & " cannot be Blank " & vbCrLf
        Else
            If Not IsNumeric(EXUPTin) Then
                FuncError += " " & FieldName & " Must be Numeric." & vbCrLf
            End If
            If Not Len(EXUPTin) = 11 Then
                FuncError += " " & FieldName & " Must be 11 digits only." & vbCrLf
            End If
        End If
        Return FuncError
    End Function

    ''' <summary>
    ''' Writes one trimmed element to XMLFile. The caller must have XMLFile open; the check
    ''' functions leave it closed and set to Nothing when they finish.
    ''' </summary>
    Public Sub GenerateXML(ByVal RSData As String, ByVal TagXML As String)
        XMLFile.WriteLine("<" & TagXML & ">" & Trim(RSData) & "</" & TagXML & ">")
    End Sub

    ''' <summary>
    ''' Flags 1 and 2 both open a Record element. Any other flag writes nothing and appends Invalid
    ''' Type to ErrorMessage, which the check functions reset at every cell.
    ''' </summary>
    Public Sub OpenRootTag(ByVal XMLFileFlag As String)
        If XMLFileFlag = "1" Then
            XMLFile.WriteLine("<" & "Record" & ">")
        ElseIf XMLFileFlag = "2" Then
            XMLFile.WriteLine("<" & "Record" & ">")
        Else
            ErrorMessage += "Invalid Type"
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of OpenRootTag: flags 1 and 2 close the Record element, and any other flag does
    ''' nothing.
    ''' </summary>
    Public Sub CloseRootTag(ByVal XMLFileFlag As String)
        If XMLFileFlag = "1" Then
            XMLFile.WriteLine("</" & "Record" & ">")
        ElseIf XMLFileFlag = "2" Then
            XMLFile.WriteLine("</" & "Record" & ">")
        End If
    End Sub

    ''' <summary>
    ''' Reads the first row of the named sheet and returns True only when the cell at ColumnIndex
    ''' holds exactly the marker text compared below. The connection uses HDR=NO, so the sheet's
    ''' first line is data row 0 rather than column names. It also uses IMEX=1, so mixed columns
    ''' come back as text. A sheet name outside the list leaves the query empty, and Fill throws;
    ''' the Finally still closes the connection.
    ''' </summary>
    Public Function ChkValidExcelFile(ByVal file As String, ByVal Sheet As String, ByVal ColumnIndex As Integer) As Boolean
        Dim strExcelConn As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & file & ";Extended Properties=""Excel 12.0 Xml;MaxScanRows=0;HDR=YES;IMEX=1;"";Persist Security Info=False"
        Dim Excelcn = New OleDbConnection
        Dim Excelcmd = New OleDbCommand
        Dim ExcelAdpt = New OleDbDataAdapter
        Dim Exceltbl As New System.Data.DataSet
        Excelcn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & file & ";Extended Properties=""Excel 12.0 Xml;MaxScanRows=0;HDR=NO;IMEX=1;"";Persist Security Info=False"
        Dim strSQL As String = String.Empty

        If Sheet = "Main_Form" Then
            strSQL = "SELECT  top 1 * FROM [Main_Form$]"
        End If

        If Sheet = "Annexure_1" Then
            strSQL = "SELECT  top 1 * FROM [Annexure_1$]"
        End If

        If Sheet = "Annexure_2" Then
            strSQL = "SELECT top 1 * FROM [Annexure_2$]"
        End If

        If Sheet = "Annexure_3" Then
            strSQL = "SELECT top 1 * FROM [Annexure_3$]"
        End If

        If Sheet = "Annexure_4" Then
            strSQL = "SELECT top 1 * FROM [Annexure_4$]"
        End If

        If Sheet = "Annexure_5" Then
            strSQL = "SELECT top 1 * FROM [Annexure_5$]"
        End If

        If Sheet = "Annexure_6" Then
            strSQL = "SELECT top 1 * FROM [Annexure_6$]"
        End If

        If Sheet = "Annexure_7" Then
            strSQL = "SELECT top 1 * FROM [Annexure_7$]"
        End If

        If Sheet = "Annexure_8" Then
            strSQL = "SELECT top 1 * FROM [Annexure_8$]"
        End If

        If Sheet = "Annexure_9" Then
            strSQL = "SELECT top 1 * FROM [Annexure_9$]"
        End If

        If Sheet = "Annexure_10" Then
            strSQL = "SELECT top 1 * FROM [Annexure_10$]"
        End If

        If Sheet = "Annexure_11" Then
            strSQL = "SELECT top 1 * FROM [Annexure_11$]"
        End If

        If Sheet = "Annexure_12" Then
            strSQL = "SELECT top 1 * FROM [Annexure_12$]"
        End If

        If Sheet = "Annexure_13" Then
            strSQL = "SELECT top 1 * FROM [Annexure_13$]"
        End If

        If Sheet = "Annexure_14" Then
            strSQL = "SELECT top 1 * FROM [Annexure_14$]"
        End If

        If Sheet = "Annexure_15" Then
            strSQL = "SELECT top 1 * FROM [Annexure_15$]"
        End If

        If Sheet = "Annexure_16" Then
            strSQL = "SELECT top 1 * FROM [Annexure_16$]"
        End If

        If Sheet = "Annexure_17" Then
            strSQL = "SELECT top 1 * FROM [Annexure_17$]"
        End If


        If Sheet = "Annexure_a" Then
            strSQL = "SELECT top 1 * FROM [Annexure_a$]"
        End If

        If Sheet = "Annexure_b" Then
            strSQL = "SELECT top 1 * FROM [Annexure_b$]"
        End If

        If Sheet = "Annexure_c" Then
            strSQL = "SELECT top 1 * FROM [Annexure_c$]"
        End If

        If Sheet = "Branch_Detail" Then
            strSQL = "SELECT top 1 * FROM [Branch_Detail$]"
        End If

        Excelcn.Open()
        Try
            Excelcmd = New OleDbCommand(strSQL, Excelcn)
            ExcelAdpt.SelectCommand = Excelcmd
            ExcelAdpt.Fill(Exceltbl, "Data")
        Finally
            Excelcn.Close()
        End Try

        ' A blank cell maps to empty text and gives False. An empty sheet, or an index past the
        ' last column, throws here instead.
        If IIf(IsDBNull(Exceltbl.Tables("Data").Rows(0).Item(ColumnIndex)), "", Exceltbl.Tables("Data").Rows(0).Item(ColumnIndex)) = "MIVEZA" Then
            ChkValidExcelFile = True
        Else
            ChkValidExcelFile = False
        End If


    End Function
    ''' <summary>
    ''' Creates the archive at zipFileStoragePath joined directly to zipFileName, so the path must
    ''' end in a separator, as the \ZIP\ passed by the callers does. The empty directory argument
    ''' places the file at the archive root without its folders.
    ''' </summary>
    Public Sub CreateZipFile(ByVal zipFileStoragePath As String, ByVal zipFileName As String, ByVal fileToCompress As String)
        Using zip As Ionic.Zip.ZipFile = New ZipFile()
            ' The password must be set before AddFile, because DotNetZip applies it to entries
            ' added after it is set.
            zip.Password = "<zip-password>"
            zip.AddFile(Path.GetFullPath(fileToCompress), "")
            zip.Save(zipFileStoragePath + zipFileName)
        End Using
    End Sub
    ''' <summary>
    ''' Reads back every XML file in XMLPath whose name, ignoring case, matches one of the known
    ''' output names, and checks the set as a whole. The main form must be present, and each
    ''' annexure's first record must carry the main form's first two values, TIN and year. Problems
    ''' are collected into one message shown with MsgBox, and the function returns False. With no
    ''' problems it returns True without showing anything.
    ''' </summary>
    Public Function ValidateExcelData(ByVal XMLPath As String) As Boolean

        Dim ds As System.Data.DataSet = New System.Data.DataSet
        Dim MainFormTable As DataTable = New DataTable
        Dim Annexure1Table As DataTable = New DataTable
        Dim Annexure2Table As DataTable = New DataTable
        Dim Annexure3Table As DataTable = New DataTable
        Dim Annexure4Table As DataTable = New DataTable
        Dim Annexure5Table As DataTable = New DataTable
        Dim Annexure6Table As DataTable = New DataTable
        Dim Annexure7Table As DataTable = New DataTable
        Dim Annexure8Table As DataTable = New DataTable
        Dim Annexure9Table As DataTable = New DataTable
        Dim Annexure10Table As DataTable = New DataTable
        Dim Annexure11Table As DataTable = New DataTable
        Dim Annexure12Table As DataTable = New DataTable
        Dim Annexure13Table As DataTable = New DataTable
        Dim Annexure14Table As DataTable = New DataTable
        Dim Annexure15Table As DataTable = New DataTable
        Dim Annexure16Table As DataTable = New DataTable
        Dim Annexure17Table As DataTable = New DataTable
        Dim AnnexureATable As DataTable = New DataTable
        Dim AnnexureBTable As DataTable = New DataTable
        Dim AnnexureCTable As DataTable = New DataTable
        Dim BranchDetailTable As DataTable = New DataTable


        ' GetFiles returns only files directly in XMLPath with an .xml extension; subfolders are
        ' not searched.
        Dim _dir As DirectoryInfo = New DirectoryInfo(Trim(XMLPath))

        Dim _files As FileInfo() = _dir.GetFiles("*.xml")

        Dim file As FileInfo
        Dim strMsg As String = String.Empty

        ' Starts True and is only ever set to False below, so any single problem fails the whole
        ' check.
        ValidateExcelData = True

        Dim strTinZIP As String = String.Empty
        Dim strYearZIP As String = String.Empty
        Dim strNatureReturnZIP As String = String.Empty
        Dim strIncomeYearZIP As String = String.Empty
        Dim strRevisedReturnZIP As String = String.Empty


        For Each file In _files

            If UCase(file.Name) = UCase("Form52BMainForm.XML") Then
                ' A fresh DataSet per file keeps the tables of one file from mixing with
                ' another's. ReadXml turns the repeated Record elements into its first table. Copy
                ' detaches that table, so it survives when ds is replaced for the next file.
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()
                ds.ReadXml(XMLPath & "\Form52BMainForm.xml")
                MainFormTable = ds.Tables(0).Copy
            End If
            If UCase(file.Name) = UCase("Form52BAnnexure1.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()
                ds.ReadXml(XMLPath & "\Form52BAnnexure1.xml")
                Annexure1Table = ds.Tables(0).Copy
            End If
            If UCase(file.Name) = UCase("Form52BAnnexure2.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure2.xml")
                Annexure2Table = ds.Tables(0).Copy

            End If
            If UCase(file.Name) = UCase("Form52BAnnexure3.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure3.xml")
                Annexure3Table = ds.Tables(0).Copy

            End If
            If UCase(file.Name) = UCase("Form52BAnnexure4.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure4.xml")
                Annexure4Table = ds.Tables(0).Copy

            End If

            If UCase(file.Name) = UCase("Form52BAnnexure5.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure5.xml")
                Annexure5Table = ds.Tables(0).Copy

            End If


            If UCase(file.Name) = UCase("Form52BAnnexure6.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure6.xml")
                Annexure6Table = ds.Tables(0).Copy

            End If

            If UCase(file.Name) = UCase("Form52BAnnexure7.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure7.xml")
                Annexure7Table = ds.Tables(0).Copy

            End If

            If UCase(file.Name) = UCase("Form52BAnnexure8.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure8.xml")
                Annexure8Table = ds.Tables(0).Copy

            End If
            If UCase(file.Name) = UCase("Form52BAnnexure9.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure9.xml")
                Annexure9Table = ds.Tables(0).Copy

            End If

            If UCase(file.Name) = UCase("Form52BAnnexure10.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure10.xml")
                Annexure10Table = ds.Tables(0).Copy

            End If

            If UCase(file.Name) = UCase("Form52BAnnexure11.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure11.xml")
                Annexure11Table = ds.Tables(0).Copy

            End If

            If UCase(file.Name) = UCase("Form52BAnnexure12.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure12.xml")
                Annexure12Table = ds.Tables(0).Copy

            End If
            If UCase(file.Name) = UCase("Form52BAnnexure13.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure13.xml")
                Annexure13Table = ds.Tables(0).Copy

            End If

            If UCase(file.Name) = UCase("Form52BAnnexure14.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure14.xml")
                Annexure14Table = ds.Tables(0).Copy

            End If


            If UCase(file.Name) = UCase("Form52BAnnexure15.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure15.xml")
                Annexure15Table = ds.Tables(0).Copy

            End If


            If UCase(file.Name) = UCase("Form52BAnnexure16.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure16.xml")
                Annexure16Table = ds.Tables(0).Copy

            End If


            If UCase(file.Name) = UCase("Form52BAnnexure17.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexure17.xml")
                Annexure17Table = ds.Tables(0).Copy

            End If


            If UCase(file.Name) = UCase("Form52BAnnexureA.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexureA.xml")
                AnnexureATable = ds.Tables(0).Copy

            End If

            If UCase(file.Name) = UCase("Form52BAnnexureB.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexureB.xml")
                AnnexureBTable = ds.Tables(0).Copy

            End If


            If UCase(file.Name) = UCase("Form52BAnnexureC.XML") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BAnnexureC.xml")
                AnnexureCTable = ds.Tables(0).Copy

            End If


            If UCase(file.Name) = UCase("Form52BBranchDetail.xml") Then
                ds = New Data.DataSet
                ds.Clear()
                ds.Dispose()

                ds.ReadXml(XMLPath & "\Form52BBranchDetail.xml")
                BranchDetailTable = ds.Tables(0).Copy

            End If

        Next

        ' Without a main form, this MsgBox appears at once. It appears again at the end with the
        ' closing instruction added, since strMsg is no longer empty. strTinZIP and strYearZIP
        ' then stay empty, so any annexure with a TIN and year is also reported as not matching.
        If MainFormTable.Rows.Count = 0 Then
            strMsg = strMsg + ">> Main Form is Mandatory to upload" & vbCrLf
            MsgBox(strMsg)
            ValidateExcelData = False
        End If


        ' The main form's XML has one Record whose columns follow its field rows. Items 0 and 1
        ' are therefore the first two mapped fields, which ChkMainForm reads as TIN and year when
        ' both are mapped. The main form's values are trimmed here, while annexure values are
        ' compared untrimmed; both were trimmed when written.
        If MainFormTable.Rows.Count > 0 Then

            strTinZIP = Trim(MainFormTable.Rows(0).Item(0).ToString)
            strYearZIP = Trim(MainFormTable.Rows(0).Item(1).ToString)
        End If
        ' Each annexure present is compared on its first record only; rows after the first are not
        ' checked against the main form. A mismatch in either TIN or year adds one line naming the
        ' sheet.
        If Annexure1Table.Rows.Count > 0 Then
            If Not Annexure1Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure1Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure1 Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure2Table.Rows.Count > 0 Then
            If Not Annexure2Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure2Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure2  Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If

        If Annexure3Table.Rows.Count > 0 Then
            If Not Annexure3Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure3Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year   in Annexure-3 Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure4Table.Rows.Count > 0 Then
            If Not Annexure4Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure4Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-4 Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure5Table.Rows.Count > 0 Then
            If Not Annexure5Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure5Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-5 Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure6Table.Rows.Count > 0 Then
            If Not Annexure6Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure6Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year in Annexure-6 Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure7Table.Rows.Count > 0 Then
            If Not Annexure7Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure7Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year in Annexure-7 Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure8Table.Rows.Count > 0 Then
            If Not Annexure8Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure8Table.Rows(0).Item(1).ToString = strYearZIP Then
                ' The messages label tables 8 to 11 as 8a to 8d and reuse the 8d label for tables
                ' 12 to 17. An 8d message can therefore come from any of those tables, so check
                ' the table in the condition, not the label, when tracing one.
                strMsg = strMsg + ">> Tin Number/Assessment Year in Annexure-8a Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If

        If Annexure9Table.Rows.Count > 0 Then
            If Not Annexure9Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure9Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year in Annexure-8b Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure10Table.Rows.Count > 0 Then
            If Not Annexure10Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure10Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year in Annexure-8c Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure11Table.Rows.Count > 0 Then
            If Not Annexure11Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure11Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-8d Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure12Table.Rows.Count > 0 Then
            If Not Annexure12Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure12Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-8d Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure13Table.Rows.Count > 0 Then
            If Not Annexure13Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure13Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-8d Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If

        If Annexure14Table.Rows.Count > 0 Then
            If Not Annexure14Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure14Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-8d Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If

        If Annexure15Table.Rows.Count > 0 Then
            If Not Annexure15Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure15Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-8d Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure16Table.Rows.Count > 0 Then
            If Not Annexure16Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure16Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-8d Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If Annexure17Table.Rows.Count > 0 Then
            If Not Annexure17Table.Rows(0).Item(0).ToString = strTinZIP Or Not Annexure17Table.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-8d Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If AnnexureATable.Rows.Count > 0 Then
            If Not AnnexureATable.Rows(0).Item(0).ToString = strTinZIP Or Not AnnexureATable.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-A Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If AnnexureBTable.Rows.Count > 0 Then
            If Not AnnexureBTable.Rows(0).Item(0).ToString = strTinZIP Or Not AnnexureBTable.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-B Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If AnnexureCTable.Rows.Count > 0 Then
            If Not AnnexureCTable.Rows(0).Item(0).ToString = strTinZIP Or Not AnnexureCTable.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year  in Annexure-C Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If
        If BranchDetailTable.Rows.Count > 0 Then
            If Not BranchDetailTable.Rows(0).Item(0).ToString = strTinZIP Or Not BranchDetailTable.Rows(0).Item(1).ToString = strYearZIP Then
                strMsg = strMsg + ">> Tin Number/Assessment Year in BranchDetail Sheet does not Match with Main Form." & vbCrLf
                ValidateExcelData = False
            End If
        End If

        ' Any collected problem ends in one combined MsgBox with the instruction appended, and the
        ' result is False.
        If Len(Trim(strMsg)) > 0 Then
            strMsg += "Please Rectify these Errors,Validate and Create ZIP's Again and then try to Upload Files"
            MsgBox(strMsg)
            ValidateExcelData = False
        End If

    End Function

End Module
