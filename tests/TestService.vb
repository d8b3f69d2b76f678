Imports System.Net.Sockets

''' <summary>
''' The e-return stand-in, run as its own process on a loopback port with the program's setting
''' pointed at it; each test lays its data anew.
''' </summary>
Module TestService

    Public Const Password As String = "Dealer@123"
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "rf52b-service-" & Guid.NewGuid().ToString("N"))
    Private Service As Process
    Private ServiceToolVersion As String

    ''' <summary>
    ''' Starts the service if need be, with that current tool version, and lays its data anew with
    ''' the dealer of Workbooks.Tin and one NSDL/FC user registered; returns its data folder.
    ''' </summary>
    Function Reset(Optional ByVal ToolVersion As String = ReturnForm52B.MenuPage.ToolVersion) As String
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Path.Combine(Folder, "returns"))
        File.WriteAllText(Path.Combine(Folder, "dealers.txt"), Workbooks.Tin & vbTab & Password & vbLf)
        File.WriteAllText(Path.Combine(Folder, "users.txt"), "FC0001" & vbTab & "Fc@123" & vbLf)
        If ToolVersion <> ServiceToolVersion Then
            If Service Is Nothing Then
                AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Service.Kill()
            Else
                Service.Kill()
                Service.WaitForExit()
            End If
            Service = Process.Start(New ProcessStartInfo("mono", """" & GetType(EReturnService).Assembly.Location & """ --port 18052 --data """ & Folder & """ --tool-version " & ToolVersion) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Service.StandardOutput.ReadLine()
            ServiceToolVersion = ToolVersion
        End If
        ReturnForm52B.My.MySettings.Default("ReturnForm24_FileUpload_UploadXMLFile_Form52") = "http://127.0.0.1:18052/ereturnwebservice/UploadXMLFile_Form52.asmx"
        Return Folder
    End Function

End Module
