Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf

''' <summary>
''' Prints the acknowledgement receipt of an e-return as a PDF on the user's Desktop.
''' </summary>
Public Class Reports

    ''' <summary>
    ''' Writes AckReceipt_[receipt number].pdf to the Desktop: the receipt number, the NSDL/FC
    ''' user who asked for it, and one line for each row of the DataSet's table "Data".
    ''' </summary>
    Public Sub FC_PrintAckReceipt(ByVal RptDataSet As DataSet, ByVal ReceiptNo As String, ByVal NFCUserID As String)
        Dim Desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Directory.CreateDirectory(Desktop)
        Dim Data As DataTable = RptDataSet.Tables("Data")
        Dim doc As New Document(PageSize.A4.Rotate())
        Using output As New FileStream(Path.Combine(Desktop, "AckReceipt_" & ReceiptNo & ".pdf"), FileMode.Create)
            PdfWriter.GetInstance(doc, output)
            doc.Open()
            doc.Add(New Paragraph("Acknowledgement Receipt of e-Return Form-52B", FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 14)))
            doc.Add(New Paragraph("Receipt Number : " & ReceiptNo))
            doc.Add(New Paragraph("NSDL/FC User ID : " & NFCUserID))
            doc.Add(New Paragraph("Printed on : " & Now.ToString("dd/MM/yyyy HH:mm")))
            doc.Add(New Paragraph(" "))
            Dim table As New PdfPTable(Data.Columns.Count) With {.WidthPercentage = 100}
            For Each column As DataColumn In Data.Columns
                table.AddCell(New Phrase(column.ColumnName, FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 10)))
            Next
            For Each row As DataRow In Data.Rows
                For Each value As Object In row.ItemArray
                    table.AddCell(New Phrase(Convert.ToString(value), FontFactory.GetFont(FontFactory.HELVETICA, 10)))
                Next
            Next
            doc.Add(table)
            doc.Close()
        End Using
    End Sub

End Class
