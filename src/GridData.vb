''' <summary>
''' This form shows one return sheet's data in a grid, highlights faulty rows and cells, lets the
''' user edit them, and re-runs validation and XML/ZIP creation on the edited values.
''' </summary>
Public Class GridData

    ''' <summary>
    ''' This is the first load of a sheet. It drops the NICSO column, binds the table, remembers the
    ''' sheet name, and marks each error cell given by the parallel ErrRow and ErrCol lists.
    ''' </summary>
    Public Sub LoadDatagrid(ByVal dt As DataTable, ByVal SheetName As String, ByVal ErrRow As ArrayList, ByVal ErrCol As ArrayList)

        ' The steps run in a fixed order and stop at the first one that throws. The hidden label
        ' is set only after Remove and binding succeed, so a failed load leaves lblSheetname
        ' holding whatever it held before. A later click on BtnChkData then validates under that
        ' older name, or under no name at all if this was the first load.
        Try
            ' The table must contain a column named NICSO, or Remove throws and the catch below
            ' shows the message without binding the grid. Removing it also changes the caller's
            ' DataTable, and that table is what stays bound to the grid.
            dt.Columns.Remove("NICSO")
            ' Binding turns each remaining table column into a grid column, in table order.
            ' BtnChkData later rebuilds a table from these grid columns by index, and ValidateData
            ' pairs that table's columns with its lists by position. The column order fixed here
            ' is therefore the order every per-sheet list in ValidateData must follow.
            DataGridView1.DataSource = dt
            ' The label is hidden and only carries the trimmed sheet name to the button handler,
            ' where ValidateData switches on it.
            lblSheetname.Text = (Trim(SheetName))
            ' With no errors the grid is bound and left uncoloured. Each ErrRow entry paints one
            ' row blue and one cell red.
            If ErrRow.Count > 0 Then
                ' Worked example: with ErrRow = {2, 5} and ErrCol = {1, 3}, this loop runs twice.
                ' Rows 2 and 5 turn fully blue, then cell (column 1, row 2) and cell (column 3,
                ' row 5) turn red. The ArrayList entries are Object values and are converted to
                ' integer indices when they are passed to Item.
                For i = 0 To ErrRow.Count - 1
                    ' Item takes the column index first and the row index second, which is why j
                    ' comes before ErrRow(i). The loop runs over Columns.Count, so every grid
                    ' column in the faulty row is painted, whether or not that column is visible.
                    For j = 0 To DataGridView1.Columns.Count - 1
                        ' Row indices refer to grid rows after binding, so they must count from 0
                        ' over the table's rows in the same order. A row listed twice is simply
                        ' painted again.
                        DataGridView1.Item(j, ErrRow(i)).Style.BackColor = Drawing.Color.CornflowerBlue
                    Next
                    ' Paints the faulty cell red after the whole row was painted blue. Keep this
                    ' order, or the blue loop would overwrite the red. ErrRow and ErrCol are
                    ' parallel lists: entry i of each names one faulty cell. ErrCol must have at
                    ' least as many entries as ErrRow, and every row index must exist in the bound
                    ' grid.
                    DataGridView1.Item(ErrCol(i), ErrRow(i)).Style.BackColor = Drawing.Color.Red
                Next
            End If
        Catch ex As Exception
            ' Any failure, including a missing NICSO column or an out-of-range error index, ends
            ' here. The user sees one fixed message and the exception text is not shown.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' This reloads the grid after a validation run on this form. It is the same as LoadDatagrid
    ''' except that it neither removes NICSO nor changes the stored sheet name.
    ''' </summary>
    Public Sub LoadDatagridFromSamePage(ByVal dt As DataTable, ByVal ErrRow As ArrayList, ByVal ErrCol As ArrayList)

        ' Failures here, such as an error index beyond the rebuilt table's rows or columns, are
        ' caught inside this method. The calling case in ValidateData never sees them, so lblErr
        ' keeps the text and colour it was given just before this call.
        Try
            ' There is no NICSO removal here. The table passed in is rebuilt from the grid
            ' columns, which no longer include NICSO, so calling Remove again would throw.
            DataGridView1.DataSource = dt
            ' The indices are read against the grid only after it is bound to dt, so they must
            ' count rows of dt in dt's own order, and columns in the grid column order.
            If ErrRow.Count > 0 Then
                ' The pairing rule is the same as in LoadDatagrid. If ErrCol is shorter than
                ' ErrRow, the out-of-range error reaches the catch below only after the earlier
                ' entries have already been painted, so the grid is left partly coloured.
                For i = 0 To ErrRow.Count - 1
                    For j = 0 To DataGridView1.Columns.Count - 1
                        ' The column index comes first and the row index second, exactly as in
                        ' LoadDatagrid.
                        DataGridView1.Item(j, ErrRow(i)).Style.BackColor = Drawing.Color.CornflowerBlue
                    Next
                    ' When the same row appears in two entries, the second pass paints the whole
                    ' row blue again, including a cell the first entry made red. Only the last
                    ' listed cell for that row stays red.
                    DataGridView1.Item(ErrCol(i), ErrRow(i)).Style.BackColor = Drawing.Color.Red
                Next
            End If
        Catch ex As Exception
            ' ex is not used, so the user sees the same text whether binding or painting failed.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' This builds a new table from the current grid contents, makes sure the output folders exist,
    ''' and then validates that table under the stored sheet name.
    ''' </summary>
    Private Sub BtnChkData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChkData.Click
        ' A new local table is made on each click. After ValidateData rebinds, the grid's
        ' DataSource is this table, so the next click copies from a grid that is already bound to
        ' a string-typed table built on the previous click.
        Dim dt As DataTable

        ' NewRow creates a separate row object on each pass, so reusing this one variable across
        ' iterations never makes two table rows share data.
        Dim dr As DataRow

        ' ValidateData, LoadDatagrid and LoadDatagridFromSamePage each catch their own exceptions.
        ' This catch therefore only ever sees failures from building the table or creating the
        ' folders.
        Try


            ' A new table is built instead of reusing the bound one, so validation always works on
            ' what the grid currently shows, in grid column order.
            dt = New DataTable()

            ' Worked example: a Main_Form grid with four columns makes this loop add four columns,
            ' named after their DataPropertyName values in Columns index order. ValidateData then
            ' pairs those four columns with its four-entry lists.
            For i = 0 To DataGridView1.Columns.Count - 1


                ' Columns are added by DataPropertyName without a type, so each defaults to String
                ' and validation sees the values as text or DBNull rather than as the original
                ' spreadsheet types. NICSO was removed at load, so it is not rebuilt here. Two
                ' grid columns with the same DataPropertyName would make Add throw.
                dt.Columns.Add(DataGridView1.Columns(i).DataPropertyName)
            Next

            ' AllowUserToAddRows is False in the designer, so Rows.Count is exactly the number of
            ' data rows and no blank placeholder row is copied into the table.
            For j = 0 To DataGridView1.Rows.Count - 1
                ' NewRow returns a detached row that has the new table's columns. It joins the
                ' table only at Rows.Add further down.
                dr = dt.NewRow
                ' Each grid row has one cell per grid column, and the new table has exactly one
                ' column per grid column, so k stays in range for both the row's cells and dr.
                For k = 0 To DataGridView1.Columns.Count - 1

                    ' Values are read from the grid cells, not from the original table, so
                    ' corrections the user typed in place are what get validated. Cell k is paired
                    ' with column k because both loops walk the grid's own column order.
                    dr(k) = DataGridView1.Rows(j).Cells(k).Value
                Next
                ' Rows are added in the grid's current Rows order, so row j of this table is grid
                ' row j. Any row index counted over this table points at the same row once the
                ' grid is rebound to it.
                dt.Rows.Add(dr)
            Next

            ' The folder checks make repeat clicks harmless: an existing folder is left as it is.
            fso1 = New Scripting.FileSystemObject
            ' The output folders are created before validation because the status text below
            ' points the user to Form52BErrors and XML under DIRName. CreateFolder makes only one
            ' level, so DIRName itself must already exist.
            If Not fso1.FolderExists(DIRName & "\Form52BErrors") Then
                ' FileSystemObject.CreateFolder raises an error when the folder already exists,
                ' which is why each call sits behind FolderExists. A failure here, for example
                ' when DIRName itself is missing, jumps to the catch before ValidateData runs, so
                ' no validation happens on that click.
                fso1.CreateFolder(DIRName & "\Form52BErrors")
            End If
            ' This is the folder that the success text in ValidateData names.
            If Not fso1.FolderExists(DIRName & "\XML") Then
                fso1.CreateFolder(DIRName & "\XML")
            End If
            ' The ZIP folder is created together with the other two, even though no message on
            ' this form names it.
            If Not fso1.FolderExists(DIRName & "\ZIP") Then
                fso1.CreateFolder(DIRName & "\ZIP")
            End If

            ' The sheet name comes from the hidden label filled by LoadDatagrid. This form must
            ' have been loaded through LoadDatagrid before this button is used, or the name is
            ' empty and no sheet case matches.
            ValidateData(Trim(lblSheetname.Text), dt)
        Catch ex As Exception
            ' This is reached only when building the table or creating a folder fails.
            ' ValidateData is then never called, so lblErr and the grid keep their state from
            ' before the click.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' This selects the column rules for the named sheet, runs the check, then reports the result
    ''' in lblErr and redraws the grid with that sheet's error cells. The check returns False when
    ''' errors were found. On True the XML files are reported as created.
    ''' </summary>
    Sub ValidateData(ByVal SheetName As String, ByVal dtab As DataTable)

        ' Inside this method the local name len hides the Visual Basic Len function, because names
        ' are not case-sensitive. A call written as len(x) here would index this list instead.
        Dim col, len, headname, Xmlcolname As ArrayList
        ' Every case below runs the same five steps: build the four lists, clear that sheet's
        ' error pair, run the check, set lblErr, and rebind. Only the list contents and the error
        ' pair differ between cases. An exception inside a case skips the rest of that case,
        ' including the label update and the rebind.
        Try
            ' The match is exact and case-sensitive, and the sheet names use mixed case
            ' ("Annexure_a", "Branch_Detail"). A name not listed here matches no case, so nothing
            ' is validated, no label text changes and no message appears.
            Select Case SheetName
                ' Main_Form uses the RowErrMain and ColErrMain lists. Each annexure case uses its
                ' own pair, so highlighting from one sheet never mixes with another.
                Case "Main_Form"
                    ' The lists are local and built anew on each call, so no entry carries over
                    ' between clicks or between sheets.
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    ' The four lists built in each case are positional and must have the same
                    ' length. Entry i gives the type tag, the maximum length, the heading and the
                    ' XML element name for data column i. For example, Main_Form has 4 entries in
                    ' each list, so its table is expected to have 4 columns after NICSO is
                    ' removed.
                    col.Add("TIN")
                    ' Every case in this method starts with TIN at index 0 and AYear at index 1,
                    ' with lengths 11 and 9 in len at the same indices.
                    col.Add("AYear")
                    ' Both tax-period columns use the Date tag. Across every case in this method,
                    ' a Date tag is paired with length 10.
                    col.Add("Date")
                    col.Add("Date")


                    ' Lengths are stored as strings, not numbers. They are matched to col by
                    ' position, so a value added or removed here must be added or removed at the
                    ' same index in all four lists.
                    len.Add("11")
                    ' Worked pairing for index 0: tag TIN, length "11", heading "Dealer TIN" and
                    ' XML name "tin".
                    len.Add("9")
                    len.Add("10")
                    len.Add("10")


                    ' Headings are passed exactly as written, trailing spaces included, as in the
                    ' two tax-period entries here.
                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Taxperiod begin from ")
                    headname.Add("Taxpriod ending on ")

                    ' Main_Form, Annexure_1 and Annexure_2 use the XML names "tin" and
                    ' "assessment_year" for the first two columns. Every other case uses
                    ' "DealerTin" and "AssYear".
                    Xmlcolname.Add("tin")
                    Xmlcolname.Add("assessment_year")
                    Xmlcolname.Add("TaxperiodStarton")
                    Xmlcolname.Add("TaxperiodEndon")

                    ' The per-sheet error lists are cleared before the check. The highlighting
                    ' after it therefore shows only entries from this run, not from an earlier
                    ' click.
                    RowErrMain.Clear()
                    ' Both lists are cleared together, so they start the run at equal length,
                    ' which LoadDatagridFromSamePage relies on when it pairs entry i of each.
                    ' Nothing else in this method adds to them, so whatever they hold at the
                    ' redraw below was added during the check call.
                    ColErrMain.Clear()
                    ' Main_Form is the only sheet checked with ChkMainForm. Every other sheet goes
                    ' through CheckGridValues with the same argument order.
                    If (Not ChkMainForm(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        ' The path shown is DIRName plus the Form52BErrors folder that BtnChkData
                        ' made sure exists before calling this method.
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        ' lblErr serves both outcomes. Each run sets its text, colour and
                        ' visibility together, so a red result fully replaces an earlier green
                        ' one, and the other way round.
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        ' dtab is the string-typed table rebuilt from the grid. Rebinding to it
                        ' recreates the rows, which drops the colours from the previous run before
                        ' the current error cells are painted.
                        LoadDatagridFromSamePage(dtab, RowErrMain, ColErrMain)
                    Else
                        ' This form writes no file itself. The text only reports that the check
                        ' call returned True.
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        ' The grid is also rebound on success. The error lists are empty then, so
                        ' the highlighting from earlier runs disappears and nothing is painted.
                        LoadDatagridFromSamePage(dtab, RowErrMain, ColErrMain)

                    End If
                ' Annexure cases follow the same pattern: four parallel lists, clear that sheet's
                ' error lists, check, then rebind with that sheet's lists. A new sheet needs its
                ' own case, with the lists matching its grid columns one for one.
                Case "Annexure_1"
                    ' Annexure_1 has ten columns: TIN, AYear, one text column, and seven Number
                    ' columns.
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    ' The text column at index 2 is Char with length 250. The seven Number columns
                    ' after it all have length 18 in len.
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("250")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Form Name")
                    headname.Add("Opening Balance No.")
                    headname.Add("Received No.")
                    headname.Add("Used No.")
                    headname.Add("Used amount Coveded")
                    headname.Add("Lost/Destroyed No.")
                    headname.Add("Surrendered Total No.")
                    headname.Add("Closing balance Total no.")

                    ' These XML names are lower case with no separators, unlike the underscore
                    ' style used from Annexure_11 onward.
                    Xmlcolname.Add("tin")
                    Xmlcolname.Add("assessment_year")
                    Xmlcolname.Add("fname")
                    Xmlcolname.Add("openbalanceno")
                    Xmlcolname.Add("receivedno")
                    Xmlcolname.Add("usedno")
                    Xmlcolname.Add("amountcovered")
                    Xmlcolname.Add("lostno")
                    Xmlcolname.Add("surrenderedno")
                    Xmlcolname.Add("closingbalanceno")

                    ' The case label, the pair cleared here and the pair passed to the redraw must
                    ' all belong to the same sheet. Otherwise the grid would show another sheet's
                    ' error cells.
                    RowErrAnnx1.Clear()
                    ColErrAnnx1.Clear()
                    ' From here on, every case calls CheckGridValues with the same seven arguments
                    ' in the same order as ChkMainForm above: table, tags, lengths, headings, XML
                    ' names, sheet name and folder.
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        ' The rebind receives the same pair that was cleared before the check, so
                        ' the red cells belong to this run of Annexure_1 only.
                        LoadDatagridFromSamePage(dtab, RowErrAnnx1, ColErrAnnx1)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx1, ColErrAnnx1)

                    End If
                ' Annexure_2 has seven columns. Index 2 is a Char code of length 6, index 3 is a
                ' Char text of length 250, and three Number amounts of length 18 follow.
                Case "Annexure_2"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("6")
                    len.Add("250")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Code")
                    ' This empty heading, and the empty XML name at the same position, still
                    ' occupy index 3. Removing either one would shift every later column onto the
                    ' wrong type, length and name.
                    headname.Add("")
                    headname.Add("Vat goods Amount")
                    headname.Add("Non Vat goods Amount")
                    headname.Add("Exempt  goods Amount")

                    Xmlcolname.Add("tin")
                    Xmlcolname.Add("assessment_year")
                    Xmlcolname.Add("Code")
                    Xmlcolname.Add("")
                    Xmlcolname.Add("VatgoodsAmount")
                    Xmlcolname.Add("NonVatgoodsAmount")
                    Xmlcolname.Add("ExemptgoodsAmount")

                    ' This is the same clear, check and rebind sequence, using the Annexure_2
                    ' pair.
                    RowErrAnnx2.Clear()
                    ColErrAnnx2.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx2, ColErrAnnx2)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx2, ColErrAnnx2)

                    End If

                ' Annexure_3 has six columns: a Char name of length 200 and three Number values of
                ' length 18. Annexure_5, Annexure_6 and Annexure_8 use the same tags and lengths,
                ' but their headings and XML names differ from this case.
                Case "Annexure_3"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")


                    len.Add("11")
                    len.Add("9")
                    len.Add("200")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Commodity Name")
                    headname.Add("Tax Rate")
                    headname.Add("Turnover on Purchase")
                    headname.Add("Purchase Tax Amount")

                    ' Annexure_3 is the first case whose XML names switch to DealerTin and
                    ' AssYear.
                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("CommName")
                    Xmlcolname.Add("TaxRate")
                    Xmlcolname.Add("PurchaseAmount")
                    Xmlcolname.Add("PurchaseTaxAmount")


                    ' The Annexure_3 pair is cleared before its check, in the same way as every
                    ' other case.
                    RowErrAnnx3.Clear()
                    ColErrAnnx3.Clear()


                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx3, ColErrAnnx3)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx3, ColErrAnnx3)

                    End If
                ' Annexure_4 has five columns, the same shape as Annexure_7, Annexure_10,
                ' Annexure_12 and Annexure_16: a code, an unnamed text column and one amount. Only
                ' the lengths of the two text columns change between these cases, and here they
                ' are 6 and 300.
                Case "Annexure_4"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("6")
                    len.Add("300")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Code")
                    ' The empty heading at index 3 has an empty XML name at the same index four
                    ' lines below, as in Annexure_2.
                    headname.Add("")
                    headname.Add("Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Code")
                    Xmlcolname.Add("")
                    Xmlcolname.Add("Amount")


                    ' The Annexure_4 pair is cleared before its check.
                    RowErrAnnx4.Clear()
                    ColErrAnnx4.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx4, ColErrAnnx4)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx4, ColErrAnnx4)

                    End If

                ' The four lists here match Annexure_6 entry for entry. The two cases differ only
                ' in the sheet name they match and the error pair they use.
                Case "Annexure_5"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")


                    len.Add("11")
                    len.Add("9")
                    len.Add("200")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Commodity Name")
                    headname.Add("Tax Rate")
                    headname.Add("Taxable  turnover")
                    headname.Add("Tax Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("CommName")
                    Xmlcolname.Add("TaxRate")
                    Xmlcolname.Add("Taxableturnover")
                    Xmlcolname.Add("TaxAmount")


                    RowErrAnnx5.Clear()
                    ColErrAnnx5.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx5, ColErrAnnx5)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx5, ColErrAnnx5)

                    End If

                ' These lists are the same as those of Annexure_5. Each case builds its own lists,
                ' so an edit to one case does not reach the other.
                Case "Annexure_6"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")


                    len.Add("11")
                    len.Add("9")
                    len.Add("200")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Commodity Name")
                    headname.Add("Tax Rate")
                    headname.Add("Taxable  turnover")
                    headname.Add("Tax Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("CommName")
                    Xmlcolname.Add("TaxRate")
                    Xmlcolname.Add("Taxableturnover")
                    Xmlcolname.Add("TaxAmount")


                    ' The Annexure_6 pair is used here, not the Annexure_5 pair, even though the
                    ' lists are the same.
                    RowErrAnnx6.Clear()
                    ColErrAnnx6.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx6, ColErrAnnx6)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx6, ColErrAnnx6)

                    End If

                ' This case has the same five-column layout as Annexure_4, including length 300
                ' for the unnamed text column at index 3.
                Case "Annexure_7"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    ' The code at index 2 has length 8 here, while the code columns in the other
                    ' five-column cases use 6.
                    len.Add("8")
                    len.Add("300")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Code")
                    headname.Add("")
                    headname.Add("Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Code")
                    Xmlcolname.Add("")
                    Xmlcolname.Add("Amount")


                    RowErrAnnx7.Clear()
                    ColErrAnnx7.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx7, ColErrAnnx7)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx7, ColErrAnnx7)

                    End If

                ' The tags and lengths match Annexure_3. The turnover column is headed "Taxable
                ' turnover of sale" and written as Saleturnover, and Annexure_9 uses the same
                ' pair.
                Case "Annexure_8"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")


                    len.Add("11")
                    len.Add("9")
                    len.Add("200")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Commodity Name")
                    headname.Add("Tax Rate")
                    headname.Add("Taxable  turnover of sale")
                    headname.Add("Tax Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("CommName")
                    Xmlcolname.Add("TaxRate")
                    Xmlcolname.Add("Saleturnover")
                    Xmlcolname.Add("TaxAmount")


                    RowErrAnnx8.Clear()
                    ColErrAnnx8.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx8, ColErrAnnx8)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx8, ColErrAnnx8)

                    End If

                ' Annexure_9 has seven columns, with two Char columns of lengths 200 and 250
                ' before the three Number columns. Tax Rate therefore sits at index 4 here but at
                ' index 3 in Annexure_8.
                Case "Annexure_9"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")


                    len.Add("11")
                    len.Add("9")
                    len.Add("200")
                    len.Add("250")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Commodity Name")
                    headname.Add("Turnover Particulars")
                    headname.Add("Tax Rate")
                    headname.Add("Taxable  turnover of sale")
                    headname.Add("Tax Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("CommName")
                    Xmlcolname.Add("TurnoverParticulars")
                    Xmlcolname.Add("TaxRate")
                    Xmlcolname.Add("Saleturnover")
                    Xmlcolname.Add("TaxAmount")


                    RowErrAnnx9.Clear()
                    ColErrAnnx9.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx9, ColErrAnnx9)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx9, ColErrAnnx9)

                    End If

                ' The four lists here are identical to those of Annexure_12 and Annexure_16. Each
                ' of the three cases keeps its own error pair.
                Case "Annexure_10"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("6")
                    len.Add("250")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Code")
                    headname.Add("")
                    headname.Add("Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Code")
                    Xmlcolname.Add("")
                    Xmlcolname.Add("Amount")


                    RowErrAnnx10.Clear()
                    ColErrAnnx10.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx10, ColErrAnnx10)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx10, ColErrAnnx10)

                    End If

                ' Annexure_11 has ten columns: two Char fields of length 20, a Date at index 4,
                ' then five Number columns of length 18.
                Case "Annexure_11"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList

                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Date")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("20")
                    len.Add("20")
                    ' Length 10 at index 4 goes with the Date tag at the same index in col.
                    len.Add("10")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Nature Of Work Contracte")
                    headname.Add("Contact No.")
                    headname.Add("Date")
                    headname.Add("Total Amount Received or receivable")
                    headname.Add("Deduction Allowed")
                    headname.Add("Amount liable to composition Money")
                    headname.Add("Rate of Composition")
                    headname.Add("Amount Of Composition money")


                    ' The XML names from this case onward mostly join words with underscores, for
                    ' example Received_Amount.
                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("work_nature")
                    Xmlcolname.Add("Contact_no")
                    Xmlcolname.Add("Date")
                    Xmlcolname.Add("Received_Amount")
                    Xmlcolname.Add("Deduction_Allowed")
                    Xmlcolname.Add("composition_liable_Amount")
                    Xmlcolname.Add("Composition_Rate")
                    Xmlcolname.Add("Total_Composition_amount")


                    ' The Annexure_11 pair is cleared before its check.
                    RowErrAnnx11.Clear()
                    ColErrAnnx11.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx11, ColErrAnnx11)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx11, ColErrAnnx11)

                    End If
                ' The four lists here are the same as those of Annexure_10, but this case clears
                ' and redraws with its own pair.
                Case "Annexure_12"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("6")
                    len.Add("250")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Code")
                    headname.Add("")
                    headname.Add("Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Code")
                    Xmlcolname.Add("")
                    Xmlcolname.Add("Amount")


                    RowErrAnnx12.Clear()
                    ColErrAnnx12.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx12, ColErrAnnx12)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx12, ColErrAnnx12)

                    End If
                ' Annexure_13 has nine columns, and the first two after AYear are Number columns
                ' rather than text. Month is tagged Char with length 10 here, while Annexure_14
                ' and Annexure_15 tag Month as Char with length 3.
                Case "Annexure_13"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList

                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Char")
                    col.Add("Number")
                    ' The Date at index 6 is matched by len "10" at index 6.
                    col.Add("Date")
                    col.Add("Char")
                    col.Add("Char")



                    len.Add("11")
                    len.Add("9")
                    len.Add("18")
                    len.Add("18")
                    len.Add("10")
                    len.Add("18")
                    len.Add("10")
                    ' Bank name and bank branch are both Char with length 250.
                    len.Add("250")
                    len.Add("250")


                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("No. of Form XXXI ")
                    headname.Add("Amount of TDS")
                    headname.Add("Month")
                    headname.Add("Diposited Amount")
                    headname.Add("Deposite Date")
                    headname.Add("Bank Name")
                    headname.Add("Branch of Bank")


                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("No_FormXXXI")
                    Xmlcolname.Add("TDSAmount")
                    Xmlcolname.Add("Month")
                    Xmlcolname.Add("Diposited_Amount")
                    Xmlcolname.Add("Deposite_Date")
                    Xmlcolname.Add("Bank_Name")
                    Xmlcolname.Add("Bank_Branch")


                    RowErrAnnx13.Clear()
                    ColErrAnnx13.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx13, ColErrAnnx13)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx13, ColErrAnnx13)

                    End If
                ' Annexure_14 has seven columns ending with a Date. The year at index 4 is a Char
                ' of length 5, not an AYear column.
                Case "Annexure_14"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Date")
                    ' The len entries follow col directly here without a blank line, and they
                    ' still match col index for index. Indices 2 to 6 get 3, 18, 5, 20 and 10.
                    len.Add("11")
                    len.Add("9")
                    len.Add("3")
                    len.Add("18")
                    len.Add("5")
                    len.Add("20")
                    len.Add("10")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Month")
                    headname.Add("Amount")
                    headname.Add("Year from which adjusted")
                    headname.Add("Form XXXIII-A Order No.")
                    headname.Add("Date")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Month")
                    Xmlcolname.Add("Amount")
                    Xmlcolname.Add("Year")
                    Xmlcolname.Add("Orderno")
                    Xmlcolname.Add("Date")

                    RowErrAnnx14.Clear()
                    ColErrAnnx14.Clear()

                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx14, ColErrAnnx14)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx14, ColErrAnnx14)

                    End If
                ' Annexure_15 has eight columns. Month and Amount at indices 2 and 3 match
                ' Annexure_14 (Char 3, Number 18). A Char TC number of length 20, a Date, and two
                ' Char bank fields of 200 and 250 follow.
                Case "Annexure_15"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Char")
                    col.Add("Date")
                    col.Add("Char")
                    col.Add("Char")


                    len.Add("11")
                    len.Add("9")
                    len.Add("3")
                    len.Add("18")
                    len.Add("20")
                    len.Add("10")
                    len.Add("200")
                    len.Add("250")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Month")
                    headname.Add("Amount")
                    headname.Add("TC Number")
                    headname.Add("Date")
                    headname.Add("Name of Bank")
                    headname.Add("Address  of  the  Branch")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Month")
                    Xmlcolname.Add("Amount")
                    Xmlcolname.Add("TCno")
                    Xmlcolname.Add("Date")
                    Xmlcolname.Add("BankName")
                    Xmlcolname.Add("Address_Branch")

                    ' The Annexure_15 pair is cleared before its check.
                    RowErrAnnx15.Clear()
                    ColErrAnnx15.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx15, ColErrAnnx15)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx15, ColErrAnnx15)

                    End If

                ' This is the third case whose lists are identical to those of Annexure_10.
                Case "Annexure_16"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("6")
                    len.Add("250")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Code")
                    headname.Add("")
                    headname.Add("Amount")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Code")
                    Xmlcolname.Add("")
                    Xmlcolname.Add("Amount")


                    RowErrAnnx16.Clear()
                    ColErrAnnx16.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx16, ColErrAnnx16)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx16, ColErrAnnx16)

                    End If

                ' Annexure_17 has eight columns: a Char act name of length 200, then five Number
                ' columns of length 18.
                Case "Annexure_17"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("200")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Name of Act")
                    headname.Add("Tax Payable")
                    headname.Add("ITC adjusted")
                    headname.Add("Net Tax Payable")
                    headname.Add("Tax deposited/adjusted/TDS")
                    headname.Add("Demand/refund")

                    ' These XML names mix styles, such as ITCadjusted and
                    ' Taxdeposited_adjusted_TDS, and they are passed exactly as written.
                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("ActName")
                    Xmlcolname.Add("TaxPayable")
                    Xmlcolname.Add("ITCadjusted")
                    Xmlcolname.Add("NetTaxPayable")
                    Xmlcolname.Add("Taxdeposited_adjusted_TDS")
                    Xmlcolname.Add("Demand_refund")


                    RowErrAnnx17.Clear()
                    ColErrAnnx17.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx17, ColErrAnnx17)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnx17, ColErrAnnx17)

                    End If

                ' This case, Annexure_b and Annexure_c use lowercase letters in the sheet name,
                ' and the match must be exact.
                Case "Annexure_a"
                    ' Annexure_a has ten columns. Only index 0 carries the TIN tag. The contractor
                    ' TIN at index 5 is tagged Number with length 11, the only Number entry in
                    ' this method whose length is not 18.
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    col.Add("Number")
                    ' The Date is last, at index 9, and is matched by len "10" at the same index.
                    col.Add("Date")

                    len.Add("11")
                    len.Add("9")
                    len.Add("20")
                    len.Add("200")
                    len.Add("250")
                    len.Add("11")
                    len.Add("18")
                    len.Add("18")
                    len.Add("18")
                    len.Add("10")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Certificate From XXXI  No.")
                    headname.Add("Sub-contractor Name")
                    headname.Add("Sub-contractor address")
                    headname.Add("contractor TIN")
                    headname.Add("Gross Amount Paid")
                    headname.Add("TDS Deducted")
                    headname.Add("TDS Deposited")
                    headname.Add("Date of deposit in bank/treasury")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("CertificateFrom_XXXINo")
                    Xmlcolname.Add("Subcontractor_Name")
                    Xmlcolname.Add("Subcontractor_address")
                    Xmlcolname.Add("contractor_TIN")
                    Xmlcolname.Add("Gross_Amount_Paid")
                    Xmlcolname.Add("TDS_Deducted")
                    Xmlcolname.Add("TDS_Deposited")
                    Xmlcolname.Add("Deposited_Date")


                    ' The sheet name uses a lowercase letter, but the error pair for this sheet is
                    ' RowErrAnnxA and ColErrAnnxA.
                    RowErrAnnxA.Clear()
                    ColErrAnnxA.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnxA, ColErrAnnxA)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnxA, ColErrAnnxA)

                    End If

                ' Annexure_b has eight columns with the same tags and lengths as Annexure_c. The
                ' two cases differ only in the heading and XML name at index 3.
                Case "Annexure_b"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Char")
                    ' The Date sits at index 5, with len "10" at the same index.
                    col.Add("Date")
                    col.Add("Char")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("250")
                    len.Add("20")
                    len.Add("20")
                    len.Add("10")
                    len.Add("200")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Name of the Seller")
                    headname.Add("No of Form-38")
                    headname.Add("Invoice no./Bill no./Challan no")
                    headname.Add("Date")
                    headname.Add("Name of the Commodity")
                    headname.Add("Value of goods")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Seller_name")
                    Xmlcolname.Add("No_of_Forms_38")
                    Xmlcolname.Add("Invoiceno")
                    Xmlcolname.Add("Date")
                    Xmlcolname.Add("Commodity_name")
                    Xmlcolname.Add("Goods_value")


                    ' The Annexure_b pair is cleared before its check.
                    RowErrAnnxB.Clear()
                    ColErrAnnxB.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnxB, ColErrAnnxB)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnxB, ColErrAnnxB)

                    End If


                ' This case has the same shape as Annexure_b. Index 3 is headed for Form-C/Form-F
                ' and written as No_of_Forms_C_F.
                Case "Annexure_c"
                    col = New ArrayList
                    len = New ArrayList
                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Char")
                    col.Add("Date")
                    col.Add("Char")
                    col.Add("Number")

                    len.Add("11")
                    len.Add("9")
                    len.Add("250")
                    len.Add("20")
                    len.Add("20")
                    len.Add("10")
                    len.Add("200")
                    len.Add("18")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Name of the Seller")
                    headname.Add("No of Form-C/Form-F")
                    headname.Add("Invoice no./Bill no./Challan no")
                    headname.Add("Date")
                    headname.Add("Name of the Commodity")
                    headname.Add("Value of goods")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("Seller_name")
                    Xmlcolname.Add("No_of_Forms_C_F")
                    Xmlcolname.Add("Invoiceno")
                    Xmlcolname.Add("Date")
                    Xmlcolname.Add("Commodity_name")
                    Xmlcolname.Add("Goods_value")

                    ' The Annexure_c pair is cleared before its check.
                    RowErrAnnxC.Clear()
                    ColErrAnnxC.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True
                        ' This case and Branch_Detail call the rebind without a blank line before
                        ' it, but the order of steps matches every other case.
                        LoadDatagridFromSamePage(dtab, RowErrAnnxC, ColErrAnnxC)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrAnnxC, ColErrAnnxC)

                    End If

                ' Branch_Detail has only four columns: TIN, year and two text fields.
                Case "Branch_Detail"
                    ' No Number or Date tag appears here. Both text fields are Char, with lengths
                    ' 200 and 250.
                    col = New ArrayList
                    len = New ArrayList


                    headname = New ArrayList
                    Xmlcolname = New ArrayList
                    col.Add("TIN")
                    col.Add("AYear")
                    col.Add("Char")
                    col.Add("Char")

                    len.Add("11")
                    len.Add("9")
                    len.Add("200")
                    len.Add("250")

                    headname.Add("Dealer TIN")
                    headname.Add("Assessment Year")
                    headname.Add("Branch Name")
                    headname.Add("Branch Address")

                    Xmlcolname.Add("DealerTin")
                    Xmlcolname.Add("AssYear")
                    Xmlcolname.Add("BranchName")
                    Xmlcolname.Add("BranchAddress")
                    ' The clear follows the lists directly, but it still comes before the check,
                    ' as in every other case.
                    RowErrBranchDetail.Clear()
                    ColErrBranchDetail.Clear()
                    If (Not CheckGridValues(dtab, col, len, headname, Xmlcolname, SheetName, DIRName.ToString)) Then
                        lblErr.Text = "Error Found.Please refer to error file at " & DIRName.ToString & "\Form52BErrors"
                        lblErr.ForeColor = Color.Red
                        lblErr.Visible = True
                        ' The rebind receives the Branch_Detail pair that was cleared two
                        ' statements before the check.
                        LoadDatagridFromSamePage(dtab, RowErrBranchDetail, ColErrBranchDetail)
                    Else
                        lblErr.Text = "XML Files created at " & DIRName.ToString & "\XML"
                        lblErr.ForeColor = Color.Green
                        lblErr.Visible = True

                        LoadDatagridFromSamePage(dtab, RowErrBranchDetail, ColErrBranchDetail)

                    End If


            End Select
        Catch ex As Exception
            ' Any exception during checking or rebinding shows the same fixed message. lblErr then
            ' keeps whatever text it had before this run.
            MsgBox("An Error Occured in the application.Please check the data in your excel sheet.If the problem persist,please contact Commercial Taxes Department", MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' This only closes the form. Edits that were not validated are not saved anywhere by this
    ''' form.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Closing does not touch the per-sheet error lists. The next ValidateData run clears its
        ' own sheet's pair before checking, so entries left from this form do not reach the next
        ' redraw.
        Me.Close()
    End Sub
End Class
