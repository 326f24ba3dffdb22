Imports System.Linq
Imports System.ServiceModel
Imports System.Windows.Forms

'Le serveur des tests de l'oscilloscope, comme DriveHost (fenêtre cachée, ServiceHost(AllDriveServices)), dans son propre
'processus : Mono WinForms supporte mal la fenêtre d'un serveur et celle de l'oscilloscope sur deux threads d'un même processus.
'Sa fenêtre de configuration se répond seule : le simulateur démarré s'il ne l'est pas, sinon fermée. Il finit avec le test.
Module ServeurDeTest

    Private Test As Process

    Sub Main(ByVal Args() As String)
        Test = Process.GetProcessById(CInt(Args(0)))
        Dim Hote As New ServiceHost(GetType(DriveService.AllDriveServices))
        Dim Fenetre As New Form With {.ShowInTaskbar = False, .Opacity = 0}
        AddHandler Fenetre.Load, Sub() Hote.Open()
        Dim Automate As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler Automate.Tick, AddressOf Repondre
        Application.Run(Fenetre)
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        If Test.HasExited Then End
        Dim F As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(X) X.GetType.Name = "ComConfig" AndAlso X.Visible)
        If F Is Nothing Then Exit Sub
        'Connecté, la fenêtre verrouille le choix du périphérique
        Dim Simulateur = CType(F.Controls.Find("Opt_Simulator", True)(0), RadioButton)
        If Not Simulateur.Parent.Enabled Then
            CType(F.Controls.Find("Btn_Close", True)(0), Button).PerformClick()
        Else
            Simulateur.Checked = True
            CType(F.Controls.Find("Btn_StartStopCOM", True)(0), Button).PerformClick()
        End If
    End Sub

End Module
