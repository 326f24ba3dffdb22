Imports System.Threading
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

#Region "Message Management thread safe"
    ''' <summary>
    ''' Signature for passing a message and its color to Invoke, since Windows Forms controls may
    ''' only be changed on the thread that created them.
    ''' </summary>
    Public Delegate Sub SetMessageInfosCallback(ByVal text As String, ByVal Couleur As Color)

#End Region

#Region "ProgressBar management"
    ''' <summary>
    ''' Same Invoke pattern for the progress bar; it receives the total and the remaining byte
    ''' counts, not a count already done.
    ''' </summary>
    Public Delegate Sub SetProgressBarCallback(ByVal NbOctetsTotal As Integer, ByVal NbOctetsRestants As Integer)

#End Region

    ''' <summary>
    ''' One plotted sample as a pair of doubles; being a structure, it is copied on assignment.
    ''' </summary>
    Public Structure points
        Public x As Double
        Public y As Double
    End Structure

End Class
