Imports System.Data.OleDb

''' <summary>
''' Reads one sheet of the return workbook into a DataTable named after the sheet, taking the first
''' row as column names and every cell as text.
''' </summary>
Public Class DataFunctions

    Public Function LoadData(ByVal file As String, ByVal SQL As String, ByVal Sheet As String) As DataTable
        Dim Excelcn As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & file & ";Extended Properties=""Excel 12.0 Xml;MaxScanRows=0;HDR=YES;IMEX=1;"";Persist Security Info=False")
        Dim ExcelAdpt As New OleDbDataAdapter(New OleDbCommand(SQL, Excelcn))
        Dim Exceltbl As New DataTable(Sheet)
        Excelcn.Open()
        ExcelAdpt.Fill(Exceltbl)
        Excelcn.Close()
        Return Exceltbl
    End Function

End Class
