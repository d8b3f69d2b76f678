Imports System.Threading

''' <summary>
''' Shows at the top of the window how fast the e-return service answers (its round trip),
''' measured once when the control loads, away from the window's thread.
''' </summary>
Public Class ConnectQualityView
    Inherits UserControl

    Private ReadOnly lblQuality As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = "Measuring connection..."}

    Public Sub New()
        Controls.Add(lblQuality)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ThreadPool.QueueUserWorkItem(Sub() ShowQuality(ServiceRoundTrip()))
    End Sub

    Private Sub ShowQuality(ByVal Milliseconds As Long)
        If IsDisposed OrElse Not IsHandleCreated Then Exit Sub
        BeginInvoke(Sub() lblQuality.Text = If(Milliseconds < 0, "Connection quality: no answer", "Connection quality: " & Milliseconds & " ms round trip"))
    End Sub

End Class
