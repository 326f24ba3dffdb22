''' <summary>
''' Fiche de démarrage (MainForm de MyApplication) : lit les paramètres de la ligne de commande, crée et montre
''' FrmOscillo, reste cachée et se ferme avec elle, ce qui termine le programme.
''' Paramètres : "ProjectMode" et "ConnectedDevicesInProject=&lt;noeuds séparés par ;&gt;".
''' </summary>
Public Class FrmStart
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.ShowInTaskbar = False
        Me.FormBorderStyle = FormBorderStyle.None
        Me.Size = New Size(1, 1)
        Me.Opacity = 0
    End Sub

    Private Sub FrmStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        For Each Argument As String In Environment.GetCommandLineArgs()
            If String.Equals(Argument.TrimStart("/"c, "-"c), "ProjectMode", StringComparison.OrdinalIgnoreCase) Then ProjectMode = True
            If Argument.StartsWith("ConnectedDevicesInProject=", StringComparison.OrdinalIgnoreCase) Then
                ConnectedDevicesInProject = Mid(Argument, Len("ConnectedDevicesInProject=") + 1)
                ProjectMode = True
            End If
        Next

        'L'écran d'accueil reste jusqu'à 3 s, moins si l'utilisateur clique Skip
        If Not My.Settings.NoSplashScreen And My.Application.SplashScreen IsNot Nothing Then
            Dim Attente As Stopwatch = Stopwatch.StartNew
            Do While Not SkipSplashscreen And Attente.ElapsedMilliseconds < 3000
                Threading.Thread.Sleep(50)
            Loop
        End If

        MyFrmOscillo = New FrmOscillo
        AddHandler MyFrmOscillo.FormClosed, Sub() Me.Close()
        MyFrmOscillo.Show()

    End Sub

    Private Sub FrmStart_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Hide()
        MyFrmOscillo.Activate()
    End Sub

End Class
