' Stand-in for the COM Scripting runtime (Scripting.FileSystemObject), which is not to be had
' outside Windows: the folder and text-file members the program calls, over System.IO.
Imports System.IO

Namespace Global.Scripting

    Public Class FileSystemObject

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return Directory.Exists(FolderSpec)
        End Function

        Public Function CreateFolder(ByVal Path As String) As Object
            If Directory.Exists(Path) Then Throw New IOException("File already exists: " & Path)
            Return Directory.CreateDirectory(Path)
        End Function

        ''' <summary>
        ''' There is no Unicode argument, and text is written as UTF-8, where FileSystemObject
        ''' writes ANSI unless asked for Unicode.
        ''' </summary>
        Public Function CreateTextFile(ByVal FileName As String, Optional ByVal Overwrite As Boolean = True) As TextStream
            Return New TextStream(New FileStream(FileName, If(Overwrite, FileMode.Create, FileMode.CreateNew), FileAccess.Write))
        End Function
    End Class

    Public Class FileSystemObjectClass
        Inherits FileSystemObject
    End Class

    Public Class TextStream
        Private ReadOnly Writer As StreamWriter

        Friend Sub New(ByVal Stream As Stream)
            Writer = New StreamWriter(Stream) With {.NewLine = vbCrLf}
        End Sub

        Public Sub WriteLine(Optional ByVal Text As String = "")
            Writer.WriteLine(Text)
        End Sub

        Public Sub Close()
            Writer.Close()
        End Sub
    End Class

End Namespace
