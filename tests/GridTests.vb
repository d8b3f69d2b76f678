Imports ReturnForm52B

''' <summary>
''' Remove errors: a faulty sheet's status link opens it in the grid, and the grid's Check Data
''' re-validates the edited values.
''' </summary>
Public Class GridTests

    ''' <summary>
    ''' Builds a workbook whose Annexure_3 sheet has eight headers, the last two MIVEZA and NICSO,
    ''' and two data rows of six values each. The second row's PurchaseAmount "2O0" holds a letter
    ''' O, so only that row fails.
    ''' </summary>
    Private Shared Function FaultyAnnexure3() As String
        Return Save(Sheet("Annexure_3", {"tin", "assessment_year", "CommName", "TaxRate", "PurchaseAmount", "PurchaseTaxAmount", "MIVEZA", "NICSO"},
                          {Tin, Year, "Works contract", "100", "200", "300"},
                          {Tin, Year, "Transport", "100", "2O0", "300"}))
    End Function

    ''' <summary>Validates Annexure_3, clicks its "Remove Errors" link; returns the grid it opens.</summary>
    Private Shared Function OpenFaultySheet(ByVal Workbook As String, ByVal Form As MenuPage) As GridData
        ' The link handler gets the workbook from the dialog's FileName. Validate.DIRName is set
        ' by hand because the workbook is never picked through LinkLabel1, which is what sets it
        ' in StartTests; the XML, ZIP and error folders checked below sit under it.
        Form.OpenFileDialog1.FileName = Workbook
        ReturnForm52B.Validate.DIRName = Path.GetDirectoryName(Workbook)
        Click(Form.lnkAnnexure3)
        Assert.Equal("Remove Errors", Form.LinkAnnx3.Text)
        Click(Form.LinkAnnx3)
        Assert.False(Form.LinkAnnx3.Visible)
        ' Single fails if an earlier test left a grid open, which is why each test closes its grid
        ' in Finally.
        Return Application.OpenForms.OfType(Of GridData)().Single()
    End Function

    <Fact>
    Public Sub FaultyCellShowsRedAndCorrectedGridWritesXmlAndZip()
        Dim workbook As String = FaultyAnnexure3()
        Dim folder As String = Path.GetDirectoryName(workbook)
        Using form As New MenuPage()
            Dim grid As GridData = OpenFaultySheet(workbook, form)
            Try
                Assert.Equal(7, grid.DataGridView1.Columns.Count)
                ' Item takes column then row, so (4, 1) is PurchaseAmount of the second data row.
                ' That cell is marked red and its row's first cell CornflowerBlue, while the same
                ' cell of the good row stays uncoloured.
                Assert.Equal(Drawing.Color.Red, grid.DataGridView1.Item(4, 1).Style.BackColor)
                Assert.Equal(Drawing.Color.CornflowerBlue, grid.DataGridView1.Item(0, 1).Style.BackColor)
                Assert.Equal(Drawing.Color.Empty, grid.DataGridView1.Item(4, 0).Style.BackColor)

                grid.DataGridView1.Item(4, 1).Value = "200"
                grid.BtnChkData.PerformClick()
                Assert.StartsWith("XML Files created at", grid.lblErr.Text)
                Assert.Contains("<PurchaseAmount>200</PurchaseAmount>", File.ReadAllText(Path.Combine(folder, "XML", "Form52BAnnexure3.xml")))
                Assert.True(File.Exists(Path.Combine(folder, "ZIP", "Form52BAnnexure3.zip")))
                Assert.Equal(Drawing.Color.Empty, grid.DataGridView1.Item(4, 1).Style.BackColor)
            Finally
                grid.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GridStillFaultyKeepsErrorFileAndRecolours()
        Dim workbook As String = FaultyAnnexure3()
        Dim folder As String = Path.GetDirectoryName(workbook)
        Using form As New MenuPage()
            Dim grid As GridData = OpenFaultySheet(workbook, form)
            Try
                grid.DataGridView1.Item(4, 1).Value = "200"
                grid.DataGridView1.Item(2, 0).Value = "Works; contract"
                grid.BtnChkData.PerformClick()
                Assert.StartsWith("Error Found.", grid.lblErr.Text)
                Assert.Contains("Errors in Line Number : 2", File.ReadAllText(Path.Combine(folder, "Form52BErrors", "Form52BAnnexure_3.txt")))
                Assert.False(File.Exists(Path.Combine(folder, "XML", "Form52BAnnexure3.xml")))
                Assert.Equal(Drawing.Color.Red, grid.DataGridView1.Item(2, 0).Style.BackColor)
                Assert.Equal(Drawing.Color.Empty, grid.DataGridView1.Item(4, 1).Style.BackColor)
            Finally
                grid.Close()
            End Try
        End Using
    End Sub

End Class
