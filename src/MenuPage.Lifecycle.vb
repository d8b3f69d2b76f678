Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ReturnForm52B.FileUpload

Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim Conn As New OleDbConnection
    Dim Comm As New OleDbCommand
    Dim da As New OleDbDataAdapter
    Dim dt As New DataTable
    Dim SqlDataFunctions As New DataFunctions
    ''' <summary>
    ''' One proxy shared by every handler of the form. Its address is fixed from the settings when
    ''' the form is built.
    ''' </summary>
    Dim FileUploadRef As New FileUpload.UploadXMLFile_Form52
    Dim str As String = String.Empty
    Dim heightY As Single = 0
    ''' <summary>
    ''' Set to True after a successful main-form upload and sent on later uploads onto an existing
    ''' receipt.
    ''' </summary>
    Dim IsValid As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
