Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Helpers of the upload, registration and report tabs: the salts, the password hashes and the
''' check that the e-return service answers.
''' </summary>
Module Functions

    Private ReadOnly Generator As New Random()

    ''' <summary>A random whole number from Min to Max.</summary>
    Public Function RandomNumber(ByVal Min As Integer, ByVal Max As Integer) As Integer
        SyncLock Generator
            Return Generator.Next(Min, Max + 1)
        End SyncLock
    End Function

    ''' <summary>The MD5 of the text's UTF-8 bytes as upper-case hex.</summary>
    Public Function GetMD5Hash(ByVal Text As String) As String
        Using md5 As MD5 = MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(Text))).Replace("-", "")
        End Using
    End Function

    ''' <summary>True when the e-return service answers.</summary>
    Public Function GotInternet() As Boolean
        Return ServiceRoundTrip() >= 0
    End Function

    ''' <summary>
    ''' Milliseconds the e-return service takes to answer a request for its address, or -1 when it
    ''' does not answer within three seconds. An error page is an answer too.
    ''' </summary>
    Public Function ServiceRoundTrip() As Long
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Try
            Dim request As WebRequest = WebRequest.Create(My.Settings.ReturnForm24_FileUpload_UploadXMLFile_Form52)
            request.Timeout = 3000
            request.GetResponse().Close()
        Catch ex As WebException When ex.Response IsNot Nothing
            ex.Response.Close()
        Catch ex As Exception
            Return -1
        End Try
        Return watch.ElapsedMilliseconds
    End Function

End Module
