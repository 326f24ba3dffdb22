' Lets background threads update the form's status strip safely: a message label with its color,
' and a progress bar for byte transfers. Each public method checks InvokeRequired and, off the UI
' thread, posts a call to itself onto the UI thread, where the second pass writes to the controls.
' A small x/y point structure is also declared.
Imports System.Threading
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

#Region "Message Management thread safe"
    Public Delegate Sub SetMessageInfosCallback(ByVal text As String, ByVal Couleur As Color)

    Public Sub MessageInfos(ByVal Text As String, ByVal Couleur As Color)
        'BeginInvoke : un thread de service ne reste pas bloqué sur le thread de la fiche
        If Me.InvokeRequired Then
            ' BeginInvoke queues the same method with the same arguments on the form's thread and
            ' returns without waiting. The queued call finds InvokeRequired false and takes the
            ' Else branch.
            Me.BeginInvoke(New SetMessageInfosCallback(AddressOf MessageInfos), New Object() {Text, Couleur})
        Else
            ToolStripStatusLabel1.ForeColor = Couleur
            ToolStripStatusLabel1.Text = Text
        End If
    End Sub

#End Region

#Region "ProgressBar management"
    Public Delegate Sub SetProgressBarCallback(ByVal NbOctetsTotal As Integer, ByVal NbOctetsRestants As Integer)

    Public Sub UpdateProgressBar(ByVal NbOctetsTotal As Integer, ByVal NbOctetsRestants As Integer)
        If Me.InvokeRequired Then
            ' Posts asynchronously in the same way as MessageInfos, so the caller's byte counts
            ' are applied later on the UI thread.
            Me.BeginInvoke(New SetProgressBarCallback(AddressOf UpdateProgressBar), New Object() {NbOctetsTotal, NbOctetsRestants})
        ElseIf NbOctetsTotal <= 0 Then
            '(0, 0) : pas de transfert en cours
            ToolStripProgressBar1.Value = 0
        Else
            ' Maximum is set before Value so the new Value is checked against the current total.
            ToolStripProgressBar1.Maximum = NbOctetsTotal
            ' The bar shows bytes done, clamped to 0..total. For example, total 1000 and remaining
            ' 300 gives 700, and a remaining count of 1200 gives 0.
            ToolStripProgressBar1.Value = Math.Max(0, Math.Min(NbOctetsTotal, NbOctetsTotal - NbOctetsRestants))
        End If
    End Sub

#End Region

    Public Structure points
        Public x As Double
        Public y As Double
    End Structure

End Class
