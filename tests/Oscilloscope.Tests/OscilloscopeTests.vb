Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Oscilloscope
Imports Xunit

'La fenêtre de l'oscilloscope ouverte comme le programme le fait (FrmStart), sous Xvfb
Public Class OscilloscopeTests
    Implements IDisposable

    'Réponses aux fenêtres modales : OK aux messages (leur texte est noté), le fichier choisi au dialogue d'ouverture
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Empty means no file is waiting. ChargerTrace sets it before clicking Btn_LoadTrace, and the
    ''' timer clears it once RepondreFichier reports that OpenFileDialog1 took it, so each path is
    ''' handed to one dialog only.
    ''' </summary>
    Private FichierAOuvrir As String = ""
    ''' <summary>
    ''' A WinForms timer ticks on the UI thread, including inside the message loop of a modal box or
    ''' dialog. That is how it can answer windows opened by a button click.
    ''' </summary>
    Private WithEvents Automate As New Timer With {.Interval = 100, .Enabled = True}

    Private Sub Automate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Automate.Tick
        RepondreMessages(Messages)
        ' Because of AndAlso, RepondreFichier is only tried when a path is waiting and the form
        ' exists. A tick that comes before the dialog is shown returns False and leaves the path
        ' for the next tick.
        If FichierAOuvrir <> "" AndAlso MyFrmOscillo IsNot Nothing AndAlso RepondreFichier(MyFrmOscillo.OpenFileDialog1, FichierAOuvrir) Then FichierAOuvrir = ""
    End Sub

    'xunit crée une instance par test : la fenêtre et l'automate du test s'arrêtent avec lui
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is stopped before the form closes, so no tick acts on a form that is closing.
        Automate.Dispose()
        If MyFrmOscillo IsNot Nothing AndAlso Not MyFrmOscillo.IsDisposed Then MyFrmOscillo.Close()
        'Les réglages écrits à la fermeture ne passent pas au test suivant
        Global.Oscilloscope.My.MySettings.Default.Reload()
    End Sub

    Private Function Ouvrir() As FrmStart
        Dim Depart As New FrmStart
        Depart.Show()
        ' FrmStart opens the oscilloscope form by itself. The test only waits for the shared
        ' MyFrmOscillo reference to be set and the form to be visible.
        Attendre(Function() MyFrmOscillo IsNot Nothing AndAlso MyFrmOscillo.Visible)
        ' This is set after the window is up, so it points later actions, such as
        ' Btn_LoadDefaultConfig, at a temporary folder.
        AllUsersDataPath = Path.Combine(Path.GetTempPath, "OscilloscopeTests")
        Return Depart
    End Function

    Private Function ChargerTrace(ByVal Contenu As String) As FrmOscillo
        Ouvrir()
        ' A fresh GUID name keeps the trace files of different tests apart.
        FichierAOuvrir = Path.Combine(Path.GetTempPath, "trace_" & Guid.NewGuid.ToString("N") & ".osc")
        File.WriteAllText(FichierAOuvrir, Contenu)
        ' The path is already in FichierAOuvrir, so the timer can give it to the dialog this click
        ' opens.
        Cliquer(MyFrmOscillo.Btn_LoadTrace)
        Return MyFrmOscillo
    End Function

    <Fact>
    Public Sub LaFenetreSOuvreParFrmStartEtLeFermeAvecElle()
        Dim Depart = Ouvrir()
        Dim Fenetre = MyFrmOscillo
        Assert.True(LoadCompleted)
        Assert.Equal(7, Fenetre.TabControl1.TabPages.Count)
        Assert.Equal(DefaultSignalText, Fenetre.Txt_SignalOnCH1.Text)
        Assert.Equal(Color.Fuchsia, Fenetre.Chart1.Series("Channel_1").Color)
        'Grilles et origine ôtées : elles le restent au démarrage suivant
        Fenetre.Chk_Origin.Checked = False
        Fenetre.Chk_VerticalGrid.Checked = False
        Fenetre.Chk_HorizontalGrid.Checked = False
        Fenetre.Close()
        ' Closing the oscilloscope form is expected to dispose FrmStart too.
        Attendre(Function() Depart.IsDisposed)
        Assert.True(Depart.IsDisposed)
        Ouvrir()
        Assert.Equal({False, False, False}, {MyFrmOscillo.Chk_Origin.Checked, MyFrmOscillo.Chk_VerticalGrid.Checked, MyFrmOscillo.Chk_HorizontalGrid.Checked})
        ' Checking the chart axis shows that the saved choice reached the chart and not only the
        ' check box.
        Assert.False(MyFrmOscillo.Chart1.ChartAreas(0).AxisY.MajorGrid.Enabled)
    End Sub

    'Ecran d'accueil refusé par le réglage : il se ferme au chargement sans rien afficher
    <Fact>
    Public Sub LEcranDAccueilRefuseSeFermeSansImage()
        ' NoSplashScreen is shared with the other tests, so the Finally puts it back even if an
        ' assert fails.
        Global.Oscilloscope.My.MySettings.Default.NoSplashScreen = True
        Dim Accueil As New Global.Oscilloscope.SplashScreen
        Try
            Accueil.Show()
            ' Show returns with the splash already disposed, so the form closed itself during its
            ' load.
            Assert.True(Accueil.IsDisposed)
            Assert.Equal({False, False, False, False}, {Accueil.PictureBox1.Visible, Accueil.PictureBox2.Visible, Accueil.PictureBox3.Visible, Accueil.PictureBox4.Visible})
        Finally
            Global.Oscilloscope.My.MySettings.Default.NoSplashScreen = False
        End Try
    End Sub

    <Fact>
    Public Sub LaConfigurationParDefautRemetCouleursEtFichier()
        Ouvrir()
        Dim Fenetre = MyFrmOscillo
        Dim Cfg = AllUsersDataPath & "\DriveStudio\Oscilloscope\V2\OscilloScan.cfg"
        Directory.CreateDirectory(AllUsersDataPath & "\DriveStudio\Oscilloscope\V2")
        ' A stub file holding only a section header. The default button is expected to delete it.
        File.WriteAllText(Cfg, "[Configuration]")
        ' Non-default values are set for the CH6 colour, the chart background and the CH6 signal
        ' name, so the reset has something to undo.
        Fenetre.Btn_CH6_Color.BackColor = Color.Red
        Fenetre.Chart1.ChartAreas(0).BackColor = Color.Black
        Channel(5).SignalName = "Courant"

        Cliquer(Fenetre.Btn_LoadDefaultConfig)

        ' Exactly one message box, recorded by the timer.
        Assert.Single(Messages)
        Assert.False(File.Exists(Cfg))
        Assert.Equal(Color.MediumTurquoise, Fenetre.Btn_CH6_Color.BackColor)
        Assert.Equal(Color.MediumTurquoise, Fenetre.Chart1.Series("Channel_6").Color)
        Assert.Equal(Color.MediumTurquoise, Fenetre.Txt_SignalOnCH6.ForeColor)
        Assert.Equal(Color.Gray, Fenetre.Txt_SignalOnCH1.ForeColor)
        Assert.Equal(Color.White, Fenetre.Chart1.ChartAreas(0).BackColor)
    End Sub

    <Fact>
    Public Sub UneTraceOscEstChargeeEtTracee()
        Dim Fenetre = ChargerTrace(String.Join(vbCrLf, "; trace de test", "TimeBase: 1000", "TrigDelay: 0", "SamplesPerScreen: 4",
            "Channel 1: Analog", "AxisNameOrID: Axe1", "SignalName: Vitesse", "Index/SubIndex: 606C/00", "SignalUnit: rpm/div",
            "NumberOfSamples: 4", "SampleValue: 10", "SampleValue: -20,5", "SampleValue: 30", "SampleValue: 0"))

        Assert.Empty(Messages)
        Assert.Equal(7, Fenetre.Cbo_TimeBase.SelectedIndex)
        Assert.Equal("Vitesse (606C/00) on Axe1", Fenetre.Txt_SignalOnCH1.Text)
        'Autorange : 30 tient en 5 divisions de 10 ; 500 points d'écran par division, zéro au milieu (2500)
        Assert.Equal("10", Fenetre.Txt_RangeCH1.Text)
        Dim Points = Fenetre.Chart1.Series("Channel_1").Points
        ' Worked values, with 10 per division and 500 points per division around 2500: 10 → 3000,
        ' -20,5 → 2500 − 1025 = 1475, 30 → 4000, and 0 → 2500.
        Assert.Equal({3000.0, 1475.0, 4000.0, 2500.0}, Points.Select(Function(P) P.YValues(0)).ToArray)
        ' Four samples per screen over 5000 points gives a step of 1250.
        Assert.Equal({0.0, 1250.0, 2500.0, 3750.0}, Points.Select(Function(P) P.XValue).ToArray)
    End Sub

    <Fact>
    Public Sub UneTraceOscSansBaseDeTempsNumeriqueEstRefusee()
        Dim Fenetre = ChargerTrace(String.Join(vbCrLf, "TimeBase: abc", "SamplesPerScreen: 4", "Channel 1: Analog",
            "SignalName: Vitesse", "NumberOfSamples: 1", "SampleValue: 10"))

        ' A non-numeric TimeBase stops the load with this single message and plots nothing.
        Assert.Equal({"File decoding error!"}, Messages)
        Assert.Equal(0, Fenetre.Chart1.Series("Channel_1").Points.Count)
    End Sub

End Class
