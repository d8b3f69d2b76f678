Public Class StartTests

    <Fact>
    Public Sub MainFormHoldsItsSixTabs()
        Using form As New ReturnForm52B.MenuPage()
            Dim names As New List(Of String)
            For Each page As TabPage In form.TabControl1.TabPages
                names.Add(page.Text)
            Next
            Assert.Equal({"Temporary Receipt/Zero Return", "Validate Excel and Create ZIP", "Upload ZIP File / File e-Return", "Upload Files on Existing Receipt Number", "Print Reports", "Registration for Digital Signatures"}, names)
        End Using
    End Sub

End Class
