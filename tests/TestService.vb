''' <summary>
''' The e-return stand-in on the port that the tests' app.config names, started once; each test
''' lays its data anew.
''' </summary>
Module TestService

    Public Const Password As String = "Dealer@123"
    Private Folder As String
    Private Service As EReturnService

    ''' <summary>Starts the service if need be, with the dealer of Workbooks.Tin registered.</summary>
    Function Reset(Optional ByVal ToolVersion As String = ReturnForm52B.MenuPage.ToolVersion) As String
        If Folder Is Nothing Then
            Folder = Path.Combine(Path.GetTempPath(), "rf52b-service-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(Folder)
        End If
        If Service IsNot Nothing Then Service.Stop()
        Directory.Delete(Folder, True)
        Service = New EReturnService(Folder, ToolVersion)
        Service.Start("http://127.0.0.1:18052/")
        ReturnForm52B.My.MySettings.Default("ReturnForm24_FileUpload_UploadXMLFile_Form52") = "http://127.0.0.1:18052/ereturnwebservice/UploadXMLFile_Form52.asmx"
        File.WriteAllText(Path.Combine(Folder, "dealers.txt"), Workbooks.Tin & vbTab & Password & vbLf)
        File.WriteAllText(Path.Combine(Folder, "users.txt"), "FC0001" & vbTab & "Fc@123" & vbLf)
        Return Folder
    End Function

End Module
