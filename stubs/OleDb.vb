' Stand-in for the Excel OLE DB provider (Microsoft.ACE.OLEDB), which is Windows-only; Mono's
' System.Data.OleDb is not implemented. These global-namespace classes take the place of
' OleDbConnection, OleDbCommand and OleDbDataAdapter for the members the program calls, and read
' the workbook named by Data Source with ExcelDataReader. They answer "SELECT [top N] * FROM
' [Sheet$]". HDR=YES takes the first row as column names (an empty one becomes F1, F2 ...),
' HDR=NO names the columns F1 ... Fn and keeps that row as data. Every cell comes as text (IMEX=1),
' empty cells as DBNull, and rows with nothing in them are left out.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports ExcelDataReader

Public Class OleDbConnection

    Public Property ConnectionString As String = ""
    Public Property State As ConnectionState = ConnectionState.Closed

    Public Sub New()
    End Sub

    Public Sub New(ByVal ConnectionString As String)
        Me.ConnectionString = ConnectionString
    End Sub

    Public Sub Open()
        ' A missing workbook throws FileNotFoundException here, where the real provider raises an
        ' OleDbException.
        If Not File.Exists(DataSource) Then Throw New FileNotFoundException("The workbook was not found.", DataSource)
        State = ConnectionState.Open
    End Sub

    Public Sub Close()
        State = ConnectionState.Closed
    End Sub

    Friend ReadOnly Property DataSource As String
        Get
            Return Setting(ConnectionString, "Data Source")
        End Get
    End Property

    Friend ReadOnly Property HasHeader As Boolean
        Get
            Return UCase(Setting(Setting(ConnectionString, "Extended Properties"), "HDR")) <> "NO"
        End Get
    End Property

    Private Shared Function Setting(ByVal Text As String, ByVal Key As String) As String
        Dim builder As New DbConnectionStringBuilder()
        builder.ConnectionString = Text
        Dim value As Object = Nothing
        If builder.TryGetValue(Key, value) Then Return CStr(value)
        Return ""
    End Function
End Class

Public Class OleDbCommand
    Public Property CommandText As String = ""
    Public Property Connection As OleDbConnection

    Public Sub New()
    End Sub

    Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
        Me.CommandText = CommandText
        Me.Connection = Connection
    End Sub
End Class

Public Class OleDbDataAdapter
    ''' <summary>
    ''' Only "SELECT * FROM [Sheet$]", with an optional "TOP n", is understood; any other statement
    ''' the real provider would run is refused as a syntax error here.
    ''' </summary>
    Private Shared ReadOnly Query As New Regex("^\s*SELECT\s+(?:TOP\s+(?<top>\d+)\s+)?\*\s+FROM\s+\[(?<sheet>[^\]]+)\$\]\s*$", RegexOptions.IgnoreCase)

    Public Property SelectCommand As OleDbCommand

    Public Sub New()
    End Sub

    Public Sub New(ByVal SelectCommand As OleDbCommand)
        Me.SelectCommand = SelectCommand
    End Sub

    Public Function Fill(ByVal DataSet As DataSet, ByVal SrcTable As String) As Integer
        Dim table As DataTable = If(DataSet.Tables.Contains(SrcTable), DataSet.Tables(SrcTable), DataSet.Tables.Add(SrcTable))
        Return Fill(table)
    End Function

    Public Function Fill(ByVal DataTable As DataTable) As Integer
        Dim connection As OleDbConnection = SelectCommand.Connection
        ' Unlike OleDbDataAdapter, which opens a closed connection itself and closes it again
        ' after Fill, this stub throws unless the caller has already opened the connection.
        If connection Is Nothing OrElse connection.State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is not open.")
        Dim parts As Match = Query.Match(SelectCommand.CommandText)
        If Not parts.Success Then Throw New ArgumentException("Syntax error in query: " & SelectCommand.CommandText)
        Dim top As Integer = If(parts.Groups("top").Success, CInt(parts.Groups("top").Value), Integer.MaxValue)
        Dim rows As List(Of String()) = ReadSheet(connection.DataSource, parts.Groups("sheet").Value)

        Dim width As Integer = 0
        For Each row As String() In rows
            width = Math.Max(width, row.Length)
        Next
        Dim first As Integer = 0
        If connection.HasHeader AndAlso rows.Count > 0 Then first = 1
        For c As Integer = 0 To width - 1
            Dim name As String = "F" & (c + 1)
            If first = 1 AndAlso c < rows(0).Length AndAlso rows(0)(c) IsNot Nothing Then name = rows(0)(c)
            If DataTable.Columns.Contains(name) Then name = "F" & (c + 1)
            If Not DataTable.Columns.Contains(name) Then DataTable.Columns.Add(name, GetType(String))
        Next
        Dim count As Integer = 0
        For r As Integer = first To rows.Count - 1
            If count >= top Then Exit For
            Dim values(DataTable.Columns.Count - 1) As Object
            For c As Integer = 0 To values.Length - 1
                values(c) = If(c < rows(r).Length AndAlso rows(r)(c) IsNot Nothing, CObj(rows(r)(c)), DBNull.Value)
            Next
            DataTable.Rows.Add(values)
            count += 1
        Next
        Return count
    End Function

    ' The sheet's rows as text, with empty cells as Nothing and empty rows left out.
    Private Shared Function ReadSheet(ByVal Workbook As String, ByVal Sheet As String) As List(Of String())
        Using stream As New FileStream(Workbook, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                Do
                    If String.Equals(reader.Name, Sheet, StringComparison.OrdinalIgnoreCase) Then
                        Dim rows As New List(Of String())
                        While reader.Read()
                            Dim cells(reader.FieldCount - 1) As String
                            Dim used As Boolean = False
                            For c As Integer = 0 To reader.FieldCount - 1
                                cells(c) = CellText(reader.GetValue(c))
                                If cells(c) IsNot Nothing Then used = True
                            Next
                            If used Then rows.Add(cells)
                        End While
                        Return rows
                    End If
                Loop While reader.NextResult()
            End Using
        End Using
        Throw New ArgumentException("The Microsoft Access database engine could not find the object '" & Sheet & "$'.")
    End Function

    Private Shared Function CellText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return Nothing
        Dim text As String
        If TypeOf Value Is Date Then
            text = CDate(Value).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        ElseIf TypeOf Value Is Double Then
            text = CDbl(Value).ToString("R", CultureInfo.InvariantCulture)
        Else
            text = Convert.ToString(Value, CultureInfo.InvariantCulture)
        End If
        If text = "" Then Return Nothing
        Return text
    End Function
End Class
