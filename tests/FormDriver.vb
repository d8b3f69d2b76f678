Imports System.Reflection

''' <summary>
''' Drives the program's forms as a user would: clicks reach the handlers through the controls'
''' own events, and the message boxes a click opens are read and closed.
''' </summary>
Module FormDriver

    ''' <summary>The form's control of that name, as its own code reaches it.</summary>
    Function Control(Of T)(ByVal Form As Form, ByVal Name As String) As T
        Return CType(Form.GetType().GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Form), T)
    End Function

    Sub Click(ByVal Link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})
    End Sub

    ''' <summary>Presses the button, shown or not, through its Click event.</summary>
    Sub Press(ByVal Button As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Button, {EventArgs.Empty})
    End Sub

    ''' <summary>Runs the action, answering each dialog it opens; returns the texts of the message boxes.</summary>
    Function AnsweringDialogs(ByVal Action As Action, Optional ByVal Answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String)
        Dim watcher As New Timer With {.Interval = 50}
        AddHandler watcher.Tick, Sub()
                                     For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                         If open.GetType().Name = "MessageBoxForm" Then
                                             texts.Add(CStr(open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open)))
                                             open.DialogResult = Answer
                                         ElseIf open.Modal Then
                                             ' A file or folder dialog answers through its own button.
                                             open.AcceptButton.PerformClick()
                                         End If
                                     Next
                                 End Sub
        watcher.Start()
        Try
            Action()
        Finally
            watcher.Dispose()
        End Try
        Return texts
    End Function

End Module
