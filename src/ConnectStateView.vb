Imports System.Threading

''' <summary>
''' Shows at the top of the window whether the e-return service answers, checked once when the
''' control loads, away from the window's thread.
''' </summary>
Public Class ConnectStateView
    Inherits UserControl

    Private ReadOnly lblState As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = "Checking connection..."}

    Public Sub New()
        Controls.Add(lblState)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ThreadPool.QueueUserWorkItem(Sub() ShowState(GotInternet()))
    End Sub

    Private Sub ShowState(ByVal Answered As Boolean)
        If IsDisposed OrElse Not IsHandleCreated Then Exit Sub
        BeginInvoke(Sub()
                        lblState.Text = If(Answered, "Connected to e-Return service", "Not connected to e-Return service")
                        lblState.ForeColor = If(Answered, Color.Green, Color.Red)
                    End Sub)
    End Sub

End Class
