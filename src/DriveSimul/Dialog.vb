' Appends each message as a new line in a log box and scrolls it to the end, and it refuses every
' user attempt to close the window.
Imports System
Public Class Dialog
    Public Sub DisplayMessage(ByVal Message As String)
        If Rtb_infos.Text = "" Then
            Rtb_infos.Text = Message
        Else
            Rtb_infos.Text = Rtb_infos.Text & vbCrLf & Message
        End If
        Rtb_infos.Refresh()

        Rtb_infos.SelectionStart = Rtb_infos.TextLength
        Rtb_infos.ScrollToCaret()
    End Sub
    Private Sub Dialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling keeps the form available for DisplayMessage until Commands.Close disposes it.
        e.Cancel = True
    End Sub
End Class
