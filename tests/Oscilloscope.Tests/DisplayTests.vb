Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Oscilloscope
Imports Xunit

'Portées, offsets, couleurs, écran, zoom, curseurs et annotations sur une trace .osc chargée (issue 12), sous Xvfb
Public Class DisplayTests
    Implements IDisposable

    ''' <summary>
    ''' One analog channel with four samples, 10, -20.5, 30 and 0, written with a decimal comma. At
    ''' range 10 they are drawn at 3000, 1475, 4000 and 2500, that is 50 screen units per unit
    ''' around 2500.
    ''' </summary>
    Private Const Trace As String = "TimeBase: 1000" & vbCrLf & "TrigDelay: 0" & vbCrLf & "SamplesPerScreen: 4" & vbCrLf & "Channel 1: Analog" & vbCrLf &
        "AxisNameOrID: Axe1" & vbCrLf & "SignalName: Vitesse" & vbCrLf & "SignalUnit: rpm/div" & vbCrLf & "NumberOfSamples: 4" & vbCrLf &
        "SampleValue: 10" & vbCrLf & "SampleValue: -20,5" & vbCrLf & "SampleValue: 30" & vbCrLf & "SampleValue: 0"

    'Réponses aux fenêtres modales : OK aux messages (texte noté), le fichier au dialogue d'ouverture, la couleur au sélecteur
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Each pending answer is cleared once it is given, so every dialog is answered only once.
    ''' </summary>
    Private FichierAOuvrir As String = ""
    Private CouleurAChoisir As Color = Color.Empty
    Private WithEvents Automate As New Timer With {.Interval = 100, .Enabled = True}
    Private F As FrmOscillo

    Private Sub Automate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Automate.Tick
        RepondreMessages(Messages)
        If MyFrmOscillo Is Nothing Then Exit Sub
        ' The colour dialog keeps its form in a private field. While that form is visible, the
        ' chosen colour is put into the dialog's selected panel and its OK handler is invoked.
        Dim Dialogue As Form = Champ(MyFrmOscillo.ColorDialog1, "form")
        If Not CouleurAChoisir.IsEmpty AndAlso Dialogue IsNot Nothing AndAlso Dialogue.Visible Then
            CType(Champ(MyFrmOscillo.ColorDialog1, "selectedColorPanel"), Panel).BackColor = CouleurAChoisir
            CouleurAChoisir = Color.Empty
            GetType(ColorDialog).GetMethod("OnClickOkButton", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(MyFrmOscillo.ColorDialog1, {Nothing, EventArgs.Empty})
        End If
        ' The file name is cleared only when RepondreFichier found the open dialog shown and
        ' answered it.
        If FichierAOuvrir <> "" AndAlso RepondreFichier(MyFrmOscillo.OpenFileDialog1, FichierAOuvrir) Then FichierAOuvrir = ""
    End Sub

    Public Sub New()
        Dim Depart As New FrmStart
        Depart.Show()
        Attendre(Function() MyFrmOscillo IsNot Nothing AndAlso MyFrmOscillo.Visible)
        AllUsersDataPath = Path.Combine(Path.GetTempPath, "OscilloscopeTests")
        F = MyFrmOscillo
        ' A uniquely named temporary .osc file, given as the answer to the open dialog that
        ' Btn_LoadTrace shows.
        FichierAOuvrir = Path.Combine(Path.GetTempPath, "trace_" & Guid.NewGuid.ToString("N") & ".osc")
        File.WriteAllText(FichierAOuvrir, Trace)
        Cliquer(F.Btn_LoadTrace)
        ' Range 10 is the starting point that every fact assumes.
        Assert.Equal("10", F.Txt_RangeCH1.Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Automate.Dispose()
        If Not F.IsDisposed Then F.Close()
        'Les couleurs choisies passent dans My.Settings : les tests suivants repartent des réglages d'origine
        Global.Oscilloscope.My.MySettings.Default.Reload()
    End Sub

    Private Function Y(Optional ByVal Serie As String = "Channel_1") As Double()
        ' First Y value of each point of a series, Channel_1 unless another name is given.
        Return F.Chart1.Series(Serie).Points.Select(Function(P) P.YValues(0)).ToArray
    End Function

    'Souris sur le graphe en coordonnées d'écran du programme (0..5000), comme Windows Forms la transmet
    Private Sub Souris(ByVal Evenement As String, ByVal Bouton As MouseButtons, ByVal X As Double, ByVal Yv As Double)
        ' Program coordinates are turned into pixels through the chart's axes, so each event lands
        ' where that value is drawn; messages are then pumped so the handlers run.
        Dim Px = CInt(F.Chart1.ChartAreas(0).AxisX.ValueToPixelPosition(X)), Py = CInt(F.Chart1.ChartAreas(0).AxisY.ValueToPixelPosition(Yv))
        GetType(Control).GetMethod(Evenement, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.Chart1, {New MouseEventArgs(Bouton, 1, Px, Py, 0)})
        Application.DoEvents()
    End Sub

    Private Function Axes() As Double()
        With F.Chart1.ChartAreas(0)
            ' Order: X minimum, X maximum, Y minimum, Y maximum.
            Return {.AxisX.Minimum, .AxisX.Maximum, .AxisY.Minimum, .AxisY.Maximum}
        End With
    End Function

    <Fact>
    Public Sub LaPorteeSeChangeParPasSeTapeEtRevientParAutorange()
        ' The scale is 500 / range screen units per unit, around 2500. Range 20 gives 25 per unit,
        ' so 10 goes to 2750 and -20.5 to 1987.5. Range 5 gives 100 per unit, so 30 goes to 5500.
        Cliquer(F.Btn_AugmenterRangeCH1)
        Assert.Equal("20", F.Txt_RangeCH1.Text)
        Assert.Equal({2750.0, 1987.5, 3250.0, 2500.0}, Y)
        Cliquer(F.Btn_DiminuerRangeCH1)
        Cliquer(F.Btn_DiminuerRangeCH1)
        Assert.Equal("5", F.Txt_RangeCH1.Text)
        Assert.Equal(5500.0, Y()(2))

        ' abc is refused, which restores 5 and raises one message. 2,5 is taken as 2.5 without a
        ' message, so 10 goes to 2500 + 10 · 200 = 4500.
        For Each Texte In {"abc", "2,5"}
            F.Txt_RangeCH1.Text = Texte
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.Txt_RangeCH1, {New KeyEventArgs(Keys.Enter)})
            If Texte = "abc" Then Assert.Equal("5", F.Txt_RangeCH1.Text)
        Next
        Assert.Single(Messages)
        Assert.Equal(4500.0, Y()(0))

        ' Autorange brings the range back to 10 and the original points.
        Cliquer(F.Btn_StartAutorange)
        Assert.Equal("10", F.Txt_RangeCH1.Text)
        Assert.Equal({3000.0, 1475.0, 4000.0, 2500.0}, Y)
    End Sub

    <Fact>
    Public Sub OffsetEtInversionDeplacentLaTrace()
        ' Auto offset shifts the trace down by the middle of its extremes: (30 - 20.5) / 2 = 4.75,
        ' times 50, gives 237.5 units.
        F.CMS1_AutoOffsetCH1.PerformClick()
        Assert.Equal({2762.5, 1237.5, 3762.5, 2262.5}, Y)
        Assert.NotEqual("0", F.Txt_OffsetCH1.Text)
        Cliquer(F.Btn_ResetOffsets)
        Assert.Equal({3000.0, 1475.0, 4000.0, 2500.0}, Y)
        Assert.Equal("0", F.Txt_OffsetCH1.Text)
        F.Chk_InvertCH1.Checked = True
        ' Inversion mirrors each point around 2500: 3000 becomes 2000 and 1475 becomes 3525.
        Assert.Equal({2000.0, 3525.0, 1000.0, 2500.0}, Y)
    End Sub

    <Fact>
    Public Sub CouleurEtReglagesDEcranAtteignentLeGraphe()
        ' The timer puts this colour into the colour dialog that the button opens.
        CouleurAChoisir = Color.FromArgb(255, 10, 200, 30)
        Cliquer(F.Btn_CH1_Color)
        Assert.Equal(Color.FromArgb(255, 10, 200, 30).ToArgb, F.Btn_CH1_Color.BackColor.ToArgb)
        Assert.Equal(F.Btn_CH1_Color.BackColor.ToArgb, F.Txt_SignalOnCH1.ForeColor.ToArgb)
        Assert.Equal(F.Btn_CH1_Color.BackColor.ToArgb, F.Chart1.Series("Channel_1").Color.ToArgb)

        ' The horizontal grid is the Y axis major grid, while the vertical grid stays on. The step
        ' line style reaches the last series too, and thickness 3 reaches the first.
        F.Chk_HorizontalGrid.Checked = False
        F.Chk_Origin.Checked = False
        F.Opt_StepLine.Checked = True
        F.Opt_Thickness3.Checked = True
        Assert.False(F.Chart1.ChartAreas(0).AxisY.MajorGrid.Enabled)
        Assert.True(F.Chart1.ChartAreas(0).AxisX.MajorGrid.Enabled)
        Assert.False(F.Chart1.Series("X_Origin").Enabled)
        Assert.Equal(SeriesChartType.StepLine, F.Chart1.Series("Channel_8").ChartType)
        Assert.Equal(3, F.Chart1.Series("Channel_1").BorderWidth)
    End Sub

    <Fact>
    Public Sub LeZoomEtLeDeplacementChangentLesAxes()
        Cliquer(F.Btn_QuickZoom)
        ' In quick zoom mode, a right click on the chart opens the zoom context menu.
        Souris("OnMouseDown", MouseButtons.Right, 1000, 2500)
        Souris("OnMouseUp", MouseButtons.Right, 1000, 2500)
        Assert.True(F.ContextMenuStrip1.Visible)
        F.CMS1_ZoomIn.PerformClick()
        ' Zoom in halves the X span to 0..2500 and leaves Y at 0..5000; after an X-only zoom out,
        ' the full 0..5000 span is back.
        Assert.Equal({0.0, 2500.0, 0.0, 5000.0}, Axes)
        F.CMS1_ZoomXonly.PerformClick()
        F.CMS1_ZoomOut.PerformClick()
        Assert.Equal({0.0, 5000.0, 0.0, 5000.0}, Axes)

        'Cadre de zoom de 1000 à 2000 en X et Y
        Souris("OnMouseDown", MouseButtons.Left, 1000, 1000)
        Souris("OnMouseMove", MouseButtons.Left, 2000, 2000)
        Souris("OnMouseUp", MouseButtons.Left, 2000, 2000)
        ' Pixel rounding makes the zoom box bounds inexact, so they are compared rounded to the
        ' nearest 100.
        Assert.Equal({1000.0, 2000.0, 1000.0, 2000.0}, Axes.Select(Function(V) Math.Round(V / 100) * 100))

        Cliquer(F.Btn_QuickDisplacement)
        Souris("OnMouseUp", MouseButtons.Right, 1500, 1500)
        Assert.True(F.ContextMenuStrip2.Visible)
        ' Each move shifts the view by 100 units: left takes X to 900..1900, and up takes Y to
        ' 1100..2100.
        F.CMS2_Left.PerformClick()
        F.CMS2_Up.PerformClick()
        Assert.Equal({900.0, 1900.0, 1100.0, 2100.0}, Axes.Select(Function(V) Math.Round(V / 100) * 100))
        F.CMS1_ViewAll.PerformClick()
        Assert.Equal({0.0, 5000.0, 0.0, 5000.0}, Axes)
    End Sub

    <Fact>
    Public Sub UnCurseurTireMetAJourDT()
        Cliquer(F.Btn_QuickSelect)
        ' Before any drag, the cursors span the whole 5000 µs screen.
        Assert.Equal("dT = 5000 µs", F.Lbl_dT.Text)
        Assert.True(F.Lbl_CursorT1.Visible)
        Souris("OnMouseDown", MouseButtons.Left, 1300, 2500)
        Souris("OnMouseMove", MouseButtons.Left, 2500, 2500)
        Souris("OnMouseUp", MouseButtons.Left, 2500, 2500)
        ' Mid from character 6 of dT = 5000 µs gives 5000 µs, and Val stops at the space; the
        ' accepted range allows for pixel rounding.
        Dim dT = Val(Mid(F.Lbl_dT.Text, 6))
        Assert.InRange(dT, 2400, 2600)
    End Sub

    <Fact>
    Public Sub UneAnnotationSAjouteSeRetireEtToutesSEffacent()
        Cliquer(F.Btn_QuickZoom)
        For Each X In {0.0, 2500.0}
            ' X 0 and 2500 pick samples 0 and 2 through X / 1250, so each right click lands on the
            ' 10 or the 30 point and adds one annotation.
            Souris("OnMouseUp", MouseButtons.Right, X, Y()(CInt(X / 1250)))
            Assert.True(F.ContextMenuStrip3.Visible)
            F.CMS3_AddAnnotation.PerformClick()
            F.ContextMenuStrip3.Close()
        Next
        Assert.Equal({"CH1 = 10 rpm", "CH1 = 30 rpm"}, F.Chart1.Annotations.Cast(Of TextAnnotation).Select(Function(A) A.Text))
        ' The chart is redrawn first. A right click at Y 3040, 40 units above the first annotated
        ' point, then enables removal of that annotation alone.
        F.Chart1.Refresh()
        Souris("OnMouseUp", MouseButtons.Right, 0, 3040)
        Assert.True(F.CMS3_RemoveAnnotation.Enabled)
        F.CMS3_RemoveAnnotation.PerformClick()
        Assert.Single(F.Chart1.Annotations)
        F.CMS3_ClearAllAnnotations.PerformClick()
        Assert.Empty(F.Chart1.Annotations)
    End Sub

End Class
