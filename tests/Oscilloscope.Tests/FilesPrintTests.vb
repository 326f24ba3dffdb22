Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Oscilloscope
Imports Xunit

'Sauvegarde, export CSV, presse-papiers et impression d'une trace, par les boutons des pages Files et Print (Xvfb)
Public Class FilesPrintTests
    Implements IDisposable

    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Fichiers As New Queue(Of String)
    Private WithEvents Automate As New Timer With {.Interval = 100, .Enabled = True}

    Private Shared ReadOnly TraceSco As String = String.Join(vbCrLf, "; trace de test", "TimeBase: 1000", "TrigDelay: 250", "TrigLevel: 1.5",
        "Channel: 1", "DeviceName: Drive1", "DeviceNodeID: 1", "DeviceSerialNumber: 1234", "DeviceChannelNumber: 1", "SignalIndex: 606C",
        "SignalSubIndex: 0", "SignalName: Vitesse", "SignalUnit: rpm", "SignalType: 0x0004", "SignalLength: 32", "MinimumSamplingTime: 62.5",
        "SamplingFactor: 4", "Signe: -1", "UnitFactor: 0.5", "Offset: 2500", "Color: -65281", "NumberOfSamples: 3",
        "SampleValue: 10", "SampleValue: -20.5", "SampleValue: 30",
        "Channel: 3", "DeviceName: Drive1", "SignalName: Courant", "SignalUnit: A", "MinimumSamplingTime: 62.5", "SamplingFactor: 4",
        "Signe: 1", "UnitFactor: 1", "Offset: 2500", "Color: -16776961", "NumberOfSamples: 2", "SampleValue: 1", "SampleValue: 2")

    'Messages : OK (texte noté) ; dialogues d'ouverture et d'enregistrement : le fichier suivant de la file
    Private Sub Automate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Automate.Tick
        RepondreMessages(Messages)
        If Fichiers.Count = 0 OrElse MyFrmOscillo Is Nothing Then Exit Sub
        For Each Dialogue As FileDialog In {MyFrmOscillo.OpenFileDialog1, MyFrmOscillo.SaveFileDialog1}
            If RepondreFichier(Dialogue, Fichiers.Peek) Then
                Fichiers.Dequeue()
                Exit For
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Automate.Dispose()
        If MyFrmOscillo IsNot Nothing AndAlso Not MyFrmOscillo.IsDisposed Then MyFrmOscillo.Close()
        'Les couleurs de la trace chargée passent dans My.Settings à la fermeture : les tests suivants repartent des réglages d'origine
        Global.Oscilloscope.My.MySettings.Default.Reload()
    End Sub

    Private Shared Function NouveauFichier(ByVal Extension As String) As String
        Return Path.Combine(Path.GetTempPath, "trace_" & Guid.NewGuid.ToString("N") & Extension)
    End Function

    'Clic d'un bouton (sa page affichée d'abord) avec le fichier à donner au dialogue
    Private Sub Cliquer(ByVal Bouton As Button, Optional ByVal Fichier As String = Nothing)
        If Fichier IsNot Nothing Then Fichiers.Enqueue(Fichier)
        Aides.Cliquer(Bouton)
    End Sub

    'La fenêtre ouverte par FrmStart, la trace de test chargée par Btn_LoadTrace
    Private Function OuvrirTrace() As FrmOscillo
        Dim Depart As New FrmStart
        Depart.Show()
        Dim Chrono = Stopwatch.StartNew
        Do Until (MyFrmOscillo IsNot Nothing AndAlso MyFrmOscillo.Visible) Or Chrono.ElapsedMilliseconds > 10000
            Application.DoEvents()
        Loop
        Dim Fichier = NouveauFichier(".sco")
        File.WriteAllText(Fichier, TraceSco)
        Cliquer(MyFrmOscillo.Btn_LoadTrace, Fichier)
        Return MyFrmOscillo
    End Function

    <Fact>
    Public Sub UneTraceSauveeSeRechargeALIdentique()
        Dim Fenetre = OuvrirTrace()
        Dim Sauvee = NouveauFichier(".sco"), Resauvee = NouveauFichier(".sco")
        Cliquer(Fenetre.Btn_SaveTrace, Sauvee)
        Fenetre.Cbo_TimeBase.SelectedIndex = 0
        Fenetre.Txt_TriggerPosition.Text = "0"
        Fenetre.Cbo_TriggerSource.SelectedIndex = 1

        Cliquer(Fenetre.Btn_LoadTrace, Sauvee)
        Cliquer(Fenetre.Btn_SaveTrace, Resauvee)

        Assert.Empty(Messages)
        Assert.Equal(File.ReadAllText(Sauvee), File.ReadAllText(Resauvee))
        Assert.Equal(7, Fenetre.Cbo_TimeBase.SelectedIndex)
        Assert.Equal("250", Fenetre.Txt_TriggerPosition.Text)
        'La source de trigger affichée est celle en usage
        Assert.StartsWith("CH" & PCChannelTrigNbr & " ", Fenetre.Cbo_TriggerSource.Text)
        Assert.Equal({True, False, True, False}, Channel.Take(4).Select(Function(C) C.Selected).ToArray)
        Assert.Equal({10.0, -20.5, 30.0}, Channel(0).Points)
        Assert.Equal({&H606C, -1, 4.0, Color.Fuchsia.ToArgb}, {Channel(0).SignalIndex, Channel(0).DisplayParameters.Signe, Channel(0).SamplingFactor, Channel(0).DisplayParameters.Color.ToArgb})
    End Sub

    <Fact>
    Public Sub LeCsvDonneUneLigneParEchantillonDansLesUnites()
        Dim Fenetre = OuvrirTrace()
        Dim Csv = NouveauFichier(".csv")

        Cliquer(Fenetre.Btn_ExportCSVtrace, Csv)

        Assert.Equal({"""Time (µs)"",""Vitesse (rpm)"",""Courant (A)""", "0,-5,1", "250,10.25,2", "500,-15,"}, File.ReadAllLines(Csv))
    End Sub

    <Fact>
    Public Sub LePressePapiersNePorteLesMesuresQueSiLaCaseEstCochee()
        Dim Fenetre = OuvrirTrace()
        Fenetre.Cbo_Measure1.SelectedIndex = 1
        Fenetre.Cbo_ChannelSelect1.SelectedIndex = 0
        Fenetre.MAJ_TableauMesures(True)
        Fenetre.Rtb_AdditionalTitleOnPrint.Text = "Essai 12"
        'Commentaire tapé puis effacé : l'invite revient et n'est pas copiée
        Fenetre.Rtb_AdditionalCommentOnPrint.Text = "x"
        Fenetre.Rtb_AdditionalCommentOnPrint.Text = ""

        Cliquer(Fenetre.Btn_PrintToClipboard)
        Assert.Equal("Essai 12", Clipboard.GetText)
        Assert.True(Clipboard.ContainsImage)

        Fenetre.Chk_PrintMeasureData.Checked = True
        Cliquer(Fenetre.Btn_PrintToClipboard)
        Assert.Equal("Essai 12" & vbCrLf & "CH1 Maximum: 10.25 rpm", Clipboard.GetText)
    End Sub

    'Page rendue dans une image (Mono n'a pas d'imprimante) par l'événement PrintPage du document de la fenêtre
    Private Class PageImage
        Inherits Printing.PrintDocument
        Public Page As Bitmap
        Public Sub Imprimer(ByVal Marges As Rectangle)
            Page = New Bitmap(Marges.Right + 20, Marges.Bottom + 20)
            Using G = Graphics.FromImage(Page)
                G.Clear(Color.White)
                OnPrintPage(New Printing.PrintPageEventArgs(G, Marges, New Rectangle(0, 0, Page.Width, Page.Height), Nothing))
            End Using
        End Sub
    End Class

    <Fact>
    Public Sub LaPageImprimeePorteLeTitreEtLeGraphe()
        Dim Fenetre = OuvrirTrace()
        Dim Document As New PageImage
        Fenetre.Rtb_AdditionalTitleOnPrint.Text = "Essai"
        Fenetre.docToPrint = Document

        Document.Imprimer(New Rectangle(20, 20, Fenetre.Chart1.Width, Fenetre.Chart1.Height + 100))

        'Titre en haut de la zone (rien d'autre n'y est noir) ; le graphe dessous, à l'échelle 1, avec la couleur de la voie 1
        Dim Pixels = Function(Y0 As Integer, Y1 As Integer) From X In Enumerable.Range(0, Document.Page.Width) From Y In Enumerable.Range(Y0, Y1 - Y0) Select Document.Page.GetPixel(X, Y)
        Assert.Contains(Pixels(20, 40), Function(P) P.GetBrightness < 0.3)
        Assert.Contains(Pixels(40, Document.Page.Height), Function(P) P.ToArgb = Color.Fuchsia.ToArgb)
    End Sub

End Class
