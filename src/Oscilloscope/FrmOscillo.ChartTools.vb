Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

#Region " Fields "

    'Pixel où le bouton de la souris a été enfoncé sur le graphe
    Private PointAppui As Point
    'Vrai pendant que l'offset d'une voie suit la souris (mode déplacement, appui sur une trace)
    Private DeplacementDUneVoie As Boolean = False
    'Ce qui était sous le pointeur au clic droit (menu ContextMenuStrip3)
    Private ElementSousPointeur As DataVisualization.Charting.HitTestResult

#End Region

#Region "Portées et offsets"

    'Numéro de voie (0 à 7) d'un contrôle dont le nom finit par le numéro de la voie (Btn_AugmenterRangeCH3 -> 2)
    Private Function VoieDe(ByVal Controle As Object) As Integer
        ' Strings.Right takes only the last character of the control's name, so this works for
        ' names ending in a single digit: "Btn_DiminuerRangeCH5" gives 5 - 1 = 4. Opt_Thickness1
        ' to 3 also pass through here and get 0 to 2.
        Return CInt(Strings.Right(Controle.Name, 1)) - 1
    End Function

    'Nouvelle portée d'une voie : l'utilisateur la fixe, l'autorange ne la change plus
    Private Sub AppliquerPortee(ByVal I As Integer, ByVal Portee As Double)
        ' The chosen range is written to the channel's box first. Clearing AutorangeActive keeps
        ' the autorange from overriding a range the user picked. The remaining calls redraw the
        ' traces, the trigger lines and the cursor labels in that order.
        TabTxtRangeCH(I).Text = Portee.ToString
        AutorangeActive = False
        MAJ_FacteurEchelle()
        MAJ_Series(True)
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()
    End Sub

    'Portée suivante (+) ou précédente (-) de TabRange ; sans portée saisie, celle du facteur d'échelle courant
    Private Sub Btn_ChangerRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AugmenterRangeCH1.Click, Btn_AugmenterRangeCH2.Click, Btn_AugmenterRangeCH3.Click, Btn_AugmenterRangeCH4.Click, Btn_AugmenterRangeCH5.Click, Btn_AugmenterRangeCH6.Click, Btn_AugmenterRangeCH7.Click, Btn_AugmenterRangeCH8.Click,
        Btn_DiminuerRangeCH1.Click, Btn_DiminuerRangeCH2.Click, Btn_DiminuerRangeCH3.Click, Btn_DiminuerRangeCH4.Click, Btn_DiminuerRangeCH5.Click, Btn_DiminuerRangeCH6.Click, Btn_DiminuerRangeCH7.Click, Btn_DiminuerRangeCH8.Click
        Dim I As Integer = VoieDe(sender)
        ' The current range per division is derived from the display scale. With
        ' HauteurDivisionGrille = 1 and ScaleFactor = 0.5, Portee is 2. A ScaleFactor of 0 gives
        ' an infinite Portee: the upward scan then finds nothing, and the downward scan takes the
        ' last entry of TabRange.
        Dim Portee As Double = HauteurDivisionGrille / Channel(I).DisplayParameters.ScaleFactor
        Try
            If InStr(sender.Name, "Augmenter") > 0 Then
                ' The first entry above the current range is applied, so with TabRange in
                ' ascending order this is the next step up. The 1.000001 margin stops a range
                ' equal to an entry from matching itself after rounding. For example, 2 with {1,
                ' 2, 5} gives 5. Nothing changes when the range is already at or above the last
                ' entry.
                For K As Integer = 0 To UBound(TabRange)
                    If TabRange(K) > Portee * 1.000001 Then AppliquerPortee(I, TabRange(K)) : Exit For
                Next
            Else
                ' The downward scan mirrors the upward one and takes the last entry below the
                ' current range. For example, 2 with {1, 2, 5} gives 1. Below the first entry
                ' nothing changes.
                For K As Integer = UBound(TabRange) To 0 Step -1
                    If TabRange(K) < Portee * 0.999999 Then AppliquerPortee(I, TabRange(K)) : Exit For
                Next
            End If
        Catch ex As Exception
            ' Errors are only written to the log file. The user sees no message and the range
            ' stays as it was.
            MessageToLogFile("Erreur dans la procédure Btn_ChangerRange_Click du module FrmOscillo")
        End Try
    End Sub

    'Entrée valide la portée tapée ; un texte qui n'est pas un nombre positif est refusé et la portée en cours revient
    Private Sub Txt_RangeCH_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt_RangeCH1.KeyDown, Txt_RangeCH2.KeyDown, Txt_RangeCH3.KeyDown, Txt_RangeCH4.KeyDown, Txt_RangeCH5.KeyDown, Txt_RangeCH6.KeyDown, Txt_RangeCH7.KeyDown, Txt_RangeCH8.KeyDown
        Dim I As Integer = VoieDe(sender)
        Dim Portee As Double
        ' Every key except Enter goes through to the text box unchanged.
        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' Suppressing the key press keeps the Enter keystroke out of the text box once it has been
        ' handled here.
        e.SuppressKeyPress = True
        ' A comma is turned into a point and the text is parsed with the invariant culture, so
        ' "2,5" and "2.5" both give 2.5. Zero, negative values and text that is not a number fall
        ' to the Else branch. Because of the comma swap, a thousands separator makes the parse
        ' fail.
        If Double.TryParse(Replace(TabTxtRangeCH(I).Text, ",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Portee) AndAlso Portee > 0 Then
            AppliquerPortee(I, Portee)
        Else
            MsgBox("The range must be a positive number!", MsgBoxStyle.Exclamation)
            ' The refused text is replaced by the range in effect, derived as in
            ' Btn_ChangerRange_Click and rounded to 3 decimals.
            TabTxtRangeCH(I).Text = Math.Round(HauteurDivisionGrille / Channel(I).DisplayParameters.ScaleFactor, 3).ToString
        End If
    End Sub

    Private Sub Btn_StartAutorange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_StartAutorange.Click, CMS1_AdjustTheRange.Click
        ' The button and the context-menu item share this handler. The flag is set first, and the
        ' signal statistics are refreshed before Autorange is called.
        AutorangeActive = True
        MAJ_StatisquesSignal()
        Autorange()
    End Sub

    'Offset gardé en unités d'écran (milieu = 0 dans Txt_OffsetCH) ; affiché en divisions
    Private Sub AppliquerOffset(ByVal I As Integer, ByVal Offset As Double)
        ' The offset is stored in screen (axis) units, but the box shows divisions counted from
        ' the middle of the Y axis. For example, with axes 0 to 10 and divisions of 1, an offset
        ' of 7 is shown as (7 - 5) / 1 = 2.
        Channel(I).DisplayParameters.Offset = Offset
        TabTxtOffsetCH(I).Text = Math.Round((Offset - (AXIS_Y_Max + AXIS_Y_Min) / 2) / HauteurDivisionGrille, 2).ToString
    End Sub

    Private Sub Btn_ResetOffsets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ResetOffsets.Click
        ' All eight channels are put back at the middle of the Y axis, which the offset boxes show
        ' as 0.
        For I As Integer = 0 To 7
            AppliquerOffset(I, (AXIS_Y_Max + AXIS_Y_Min) / 2)
        Next
        MAJ_Series(True)
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()
    End Sub

    'Le milieu du signal (entre son minimum et son maximum) au milieu de l'écran
    Private Sub CMS1_AutoOffsetCH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS1_AutoOffsetCH1.Click, CMS1_AutoOffsetCH2.Click, CMS1_AutoOffsetCH3.Click, CMS1_AutoOffsetCH4.Click, CMS1_AutoOffsetCH5.Click, CMS1_AutoOffsetCH6.Click, CMS1_AutoOffsetCH7.Click, CMS1_AutoOffsetCH8.Click
        Dim I As Integer = VoieDe(sender)
        ' A channel with no samples is left alone, so no statistics are taken on an empty signal.
        If Channel(I).Points Is Nothing OrElse Channel(I).Points.Length = 0 Then Exit Sub
        ' The statistics are refreshed first so that SignalMinimumValue and signalMaximumValue
        ' describe the current samples.
        MAJ_StatisquesSignal()
        With Channel(I)
            ' The offset is the screen middle minus the scaled middle of the signal. With axes -5
            ' to 5, a signal from 1 to 3 and ScaleFactor 2, it gives 0 - 2 × 2 = -4.
            AppliquerOffset(I, (AXIS_Y_Max + AXIS_Y_Min) / 2 - (.SignalMinimumValue + .signalMaximumValue) / 2 * .DisplayParameters.ScaleFactor)
        End With
        MAJ_Series(True)
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()
    End Sub

#End Region

#Region "Couleurs, masques, écran"

    Private Sub Btn_CH_Color_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_CH1_Color.Click, Btn_CH2_Color.Click, Btn_CH3_Color.Click, Btn_CH4_Color.Click, Btn_CH5_Color.Click, Btn_CH6_Color.Click, Btn_CH7_Color.Click, Btn_CH8_Color.Click
        ' The channel index is the sender's position in TabBtnCHColor, not its name, so that array
        ' must list the buttons in channel order.
        Dim I As Integer = Array.IndexOf(TabBtnCHColor, sender)
        ColorDialog1.Color = TabBtnCHColor(I).BackColor
        ' Cancelling the dialog leaves the button, the series, the channel and the settings
        ' untouched.
        If ColorDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        TabBtnCHColor(I).BackColor = ColorDialog1.Color
        Chart1.Series("Channel_" & (I + 1)).Color = ColorDialog1.Color
        Channel(I).DisplayParameters.Color = ColorDialog1.Color
        ' A channel with no signal name keeps grey text, as in Btn_LoadDefaultConfig_Click.
        If Channel(I).SignalName <> "" Then
            TabTxtSignalOnCH(I).ForeColor = ColorDialog1.Color
        Else
            TabTxtSignalOnCH(I).ForeColor = Color.Gray
        End If
        ' The colour is kept in My.Settings under CH1_Color to CH8_Color, so those setting names
        ' must exist.
        My.Settings("CH" & (I + 1) & "_Color") = ColorDialog1.Color
        ' This call follows each of the colour changes made by this handler and the grid and
        ' screen handlers.
        RefreshCursorLabelBGColor()
    End Sub

    Private Sub Btn_GridColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_GridColor.Click
        ColorDialog1.Color = Btn_GridColor.BackColor
        If ColorDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Btn_GridColor.BackColor = ColorDialog1.Color
        ' The X and Y major grids and the two origin series share one colour. Screen.GridColor is
        ' also the pen colour of the zoom frame drawn in Chart1_MouseMove.
        Chart1.ChartAreas(0).AxisX.MajorGrid.LineColor = ColorDialog1.Color
        Chart1.ChartAreas(0).AxisY.MajorGrid.LineColor = ColorDialog1.Color
        Chart1.Series("X_Origin").Color = ColorDialog1.Color
        Chart1.Series("Y_Origin").Color = ColorDialog1.Color
        GlobalVariable.Screen.GridColor = ColorDialog1.Color
        My.Settings.Screen_GridColor = ColorDialog1.Color
        RefreshCursorLabelBGColor()
    End Sub

    Private Sub Btn_ScreenColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ScreenColor.Click
        ColorDialog1.Color = Btn_ScreenColor.BackColor
        If ColorDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Btn_ScreenColor.BackColor = ColorDialog1.Color
        ' Only the chart area's background changes. The form around the chart keeps its colour.
        Chart1.ChartAreas(0).BackColor = ColorDialog1.Color
        GlobalVariable.Screen.BackColor = ColorDialog1.Color
        My.Settings.Screen_BackColor = ColorDialog1.Color
        RefreshCursorLabelBGColor()
    End Sub

    'Masque d'affichage de la voie (Formatage d'affichage) pris dans son champ, puis tracé
    Private Sub Btn_ChangeMaskCH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ChangeMaskCH1.Click, Btn_ChangeMaskCH2.Click, Btn_ChangeMaskCH3.Click, Btn_ChangeMaskCH4.Click, Btn_ChangeMaskCH5.Click, Btn_ChangeMaskCH6.Click, Btn_ChangeMaskCH7.Click, Btn_ChangeMaskCH8.Click
        Dim I As Integer = VoieDe(sender)
        ' The mask is taken from the channel's box and the traces are redrawn. Pressing Enter in
        ' that box (Txt_MasqueCH_KeyDown) does the same.
        Channel(I).DisplayParameters.Mask = TabTxtMaskCH(I).Text
        MAJ_Series(True)
    End Sub

    Private Sub Txt_MasqueCH_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt_MasqueCH1.KeyDown, Txt_MasqueCH2.KeyDown, Txt_MasqueCH3.KeyDown, Txt_MasqueCH4.KeyDown, Txt_MasqueCH5.KeyDown, Txt_MasqueCH6.KeyDown, Txt_MasqueCH7.KeyDown, Txt_MasqueCH8.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        e.SuppressKeyPress = True
        ' The text is read from the sender box itself, and Enter is suppressed as in
        ' Txt_RangeCH_KeyDown.
        Channel(VoieDe(sender)).DisplayParameters.Mask = sender.Text
        MAJ_Series(True)
    End Sub

    ' Designer and Me.Load set these boxes too; Me.Load reads Screen from My.Settings after InitializeComponent, and
    ' FrmOscillo_FormClosing writes Screen back to My.Settings. Each box sets only its own value: while Me.Load sets
    ' them one by one, the boxes not yet set still hold their designer defaults.
    Private Sub Chk_Grid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_HorizontalGrid.CheckedChanged, Chk_VerticalGrid.CheckedChanged, Chk_Origin.CheckedChanged
        Try
            If sender Is Chk_HorizontalGrid Then GlobalVariable.Screen.HorizontalGrid = Chk_HorizontalGrid.Checked
            If sender Is Chk_VerticalGrid Then GlobalVariable.Screen.VerticalGrid = Chk_VerticalGrid.Checked
            If sender Is Chk_Origin Then GlobalVariable.Screen.Origin = Chk_Origin.Checked
            ' All four chart settings are reapplied from Screen whichever box changed. Horizontal
            ' lines belong to the Y axis grid and vertical lines to the X axis grid.
            Chart1.ChartAreas(0).AxisY.MajorGrid.Enabled = GlobalVariable.Screen.HorizontalGrid
            Chart1.ChartAreas(0).AxisX.MajorGrid.Enabled = GlobalVariable.Screen.VerticalGrid
            Chart1.Series("X_Origin").Enabled = GlobalVariable.Screen.Origin
            Chart1.Series("Y_Origin").Enabled = GlobalVariable.Screen.Origin
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Chk_Grid_CheckedChanged du module FrmOscillo")
        End Try
    End Sub

    'Tracé 1 points / 2 lignes / 3 escalier ; épaisseur 1 à 3
    Private Sub Opt_PlotThickness_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt_Point.CheckedChanged, Opt_Line.CheckedChanged, Opt_StepLine.CheckedChanged, Opt_Thickness1.CheckedChanged, Opt_Thickness2.CheckedChanged, Opt_Thickness3.CheckedChanged
        ' In a group of option buttons, CheckedChanged fires for the one being unchecked as well.
        ' Only the newly checked button goes on, so the series are updated once per change.
        If Not sender.Checked Then Exit Sub
        Try
            If sender Is Opt_Point Then GlobalVariable.Screen.Plot = 1
            If sender Is Opt_Line Then GlobalVariable.Screen.Plot = 2
            If sender Is Opt_StepLine Then GlobalVariable.Screen.Plot = 3
            ' VoieDe returns the last digit minus one, so Opt_Thickness1 to 3 give thicknesses 1
            ' to 3.
            If InStr(sender.Name, "Opt_Thickness") > 0 Then GlobalVariable.Screen.Thickness = VoieDe(sender) + 1
            For I As Integer = 1 To 8
                With Chart1.Series("Channel_" & I)
                    ' Math.Max keeps the line at least one pixel wide even when Thickness is 0.
                    .BorderWidth = Math.Max(1, GlobalVariable.Screen.Thickness)
                    ' Plot 1 draws points, 3 draws steps, and any other value draws lines.
                    .ChartType = If(GlobalVariable.Screen.Plot = 1, DataVisualization.Charting.SeriesChartType.Point, If(GlobalVariable.Screen.Plot = 3, DataVisualization.Charting.SeriesChartType.StepLine, DataVisualization.Charting.SeriesChartType.Line))
                End With
            Next
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Opt_PlotThickness_CheckedChanged du module FrmOscillo")
        End Try
    End Sub

    Private Sub Chk_InvertCH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_InvertCH1.CheckedChanged, Chk_InvertCH2.CheckedChanged, Chk_InvertCH3.CheckedChanged, Chk_InvertCH4.CheckedChanged, Chk_InvertCH5.CheckedChanged, Chk_InvertCH6.CheckedChanged, Chk_InvertCH7.CheckedChanged, Chk_InvertCH8.CheckedChanged
        ' Signe is -1 for an inverted channel and 1 otherwise. The statistics are recomputed
        ' before the redraw.
        Channel(VoieDe(sender)).DisplayParameters.Signe = If(sender.Checked, -1, 1)
        MAJ_StatisquesSignal()
        MAJ_Series(True)
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()
    End Sub

    'Les mesures sont calculées : on ne les tape pas (copie permise)
    Private Sub Txt_MeasureValue_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt_MeasureValue1.KeyDown, Txt_MeasureValue2.KeyDown, Txt_MeasureValue3.KeyDown, Txt_MeasureValue4.KeyDown
        ' Every key except Ctrl+C is suppressed, so the value can be copied but not edited.
        KeyDownNotOk = Not (e.Control And e.KeyCode = Keys.C)
        e.SuppressKeyPress = KeyDownNotOk
    End Sub

#End Region

#Region "Zoom, déplacement, curseurs"

    'Fenêtre de largeur Largeur centrée sur Centre, gardée dans [Min, Max]
    Private Sub Fenetre(ByRef Debut As Double, ByRef Fin As Double, ByVal Centre As Double, ByVal Largeur As Double, ByVal Min As Double, ByVal Max As Double)
        ' The width is capped to the axis span, then the start is clamped so the window stays
        ' inside [Min, Max]. For Min 0, Max 10 and width 4: centre 9 gives min(7, 6) = 6, so 6 to
        ' 10; centre 1 gives max(0, -1) = 0, so 0 to 4.
        Largeur = Math.Min(Largeur, Max - Min)
        Debut = Math.Max(Min, Math.Min(Centre - Largeur / 2, Max - Largeur))
        Fin = Debut + Largeur
    End Sub

    'PositionZoom* -> axes, puis tout ce qui est placé en pixels
    Private Sub AppliquerZoom()
        ' The axes take the PositionZoom window. Trigger lines, cursor labels and T cursor labels
        ' are placed in pixels, so they are moved after every change of window.
        With Chart1.ChartAreas(0)
            .AxisX.Minimum = PositionZoomX_Start
            .AxisX.Maximum = PositionZoomX_Stop
            .AxisY.Minimum = PositionZoomY_Start
            .AxisY.Maximum = PositionZoomY_Stop
        End With
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()
        MAJ_CurseursT()
    End Sub

    'Zoom avant (Facteur 0.5) ou arrière (2) centré sur le pointeur ; Y seulement sans ZoomXOnly
    Private Sub Zoomer(ByVal Facteur As Double)
        ' The new width is width + 2 × IncrementZoom = width × Facteur. Width 10 with Facteur 0.5
        ' gives an increment of -2.5 and a new width of 5. Facteur 2 gives 20, which Fenetre caps
        ' to the axis span. The window is centred on the pointer.
        IncrementZoom = (PositionZoomX_Stop - PositionZoomX_Start) * (Facteur - 1) / 2
        Fenetre(PositionZoomX_Start, PositionZoomX_Stop, MousePointerPosX, PositionZoomX_Stop - PositionZoomX_Start + 2 * IncrementZoom, AXIS_X_Min, AXIS_X_Max)
        ' With ZoomXOnly set, the vertical window is kept as it is.
        If Not ZoomXOnly Then
            IncrementZoom = (PositionZoomY_Stop - PositionZoomY_Start) * (Facteur - 1) / 2
            Fenetre(PositionZoomY_Start, PositionZoomY_Stop, MousePointerPosY, PositionZoomY_Stop - PositionZoomY_Start + 2 * IncrementZoom, AXIS_Y_Min, AXIS_Y_Max)
        End If
        AppliquerZoom()
    End Sub

    'La fenêtre glisse de DX, DY (unités d'écran) sans sortir des axes
    Private Sub Deplacer(ByVal DX As Double, ByVal DY As Double)
        ' The width stays the same and only the centre moves. Fenetre clamps the window, so
        ' panning stops at the edges of the axes.
        Fenetre(PositionZoomX_Start, PositionZoomX_Stop, (PositionZoomX_Start + PositionZoomX_Stop) / 2 + DX, PositionZoomX_Stop - PositionZoomX_Start, AXIS_X_Min, AXIS_X_Max)
        Fenetre(PositionZoomY_Start, PositionZoomY_Stop, (PositionZoomY_Start + PositionZoomY_Stop) / 2 + DY, PositionZoomY_Stop - PositionZoomY_Start, AXIS_Y_Min, AXIS_Y_Max)
        AppliquerZoom()
    End Sub

    'Position X du curseur T1 ou T2 (série CursorT1/2), NaN s'il n'est pas posé
    Private Function PositionCurseurT(ByVal N As Integer) As Double
        ' An empty CursorT series means the cursor has not been placed. Otherwise its first point
        ' holds the X position.
        With Chart1.Series("CursorT" & N).Points
            If .Count = 0 Then Return Double.NaN
            Return .Item(0).XValue
        End With
    End Function

    Private Sub PlacerCurseurT(ByVal N As Integer, ByVal X As Double)
        ' The X position is clamped to the axes. The two points, at AXIS_Y_Min and AXIS_Y_Max,
        ' draw a vertical line across the whole height.
        X = Math.Max(AXIS_X_Min, Math.Min(AXIS_X_Max, X))
        With Chart1.Series("CursorT" & N).Points
            ' Clearing first keeps exactly two points in the series, and PositionCurseurT reads
            ' the first of them.
            .Clear()
            .AddXY(X, AXIS_Y_Min)
            .AddXY(X, AXIS_Y_Max)
        End With
        MAJ_CurseursT()
    End Sub

    'Etiquettes T1/T2 au pied de leurs lignes et écart de temps dT (µs, la base de temps étant en µs par division)
    Private Sub MAJ_CurseursT()
        Dim Etiquettes() As Label = {Lbl_CursorT1, Lbl_CursorT2}
        Dim X As Double
        Try
            For N As Integer = 1 To 2
                X = PositionCurseurT(N)
                With Chart1.ChartAreas(0).AxisX
                    ' A label is shown only when its cursor is placed and lies inside the X window
                    ' currently shown.
                    Etiquettes(N - 1).Visible = Not Double.IsNaN(X) AndAlso X >= .Minimum AndAlso X <= .Maximum
                    ' The label is centred on its line's pixel position and sits 2 pixels above
                    ' the bottom of the chart.
                    If Etiquettes(N - 1).Visible Then Etiquettes(N - 1).Location = New Point(.ValueToPixelPosition(X) - Etiquettes(N - 1).Width / 2, Chart1.ClientSize.Height - Etiquettes(N - 1).Height - 2)
                End With
            Next
            If Double.IsNaN(PositionCurseurT(1)) Or Double.IsNaN(PositionCurseurT(2)) Then
                Lbl_dT.Text = "dT ="
            Else
                ' The factor 10 treats the full X axis as ten divisions. With axes 0 to 1000,
                ' cursors at 250 and 750 and a time base of 50, dT = 500 × 50 × 10 / 1000 = 250
                ' µs.
                Lbl_dT.Text = "dT = " & Math.Round(Math.Abs(PositionCurseurT(2) - PositionCurseurT(1)) * TimeBaseCourante() * 10 / (AXIS_X_Max - AXIS_X_Min), 3) & " µs"
            End If
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure MAJ_CurseursT du module FrmOscillo")
        End Try
    End Sub

    Private Sub Btn_Quick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_QuickZoom.Click, Btn_QuickSelect.Click, Btn_QuickDisplacement.Click
        ' Each quick button sets the mouse mode and the chart's pointer shape, and the underline
        ' labels show which mode is active.
        If sender Is Btn_QuickZoom Then ActionToScreen = EnumAction.Zoom : Chart1.Cursor = Cursors.Cross
        If sender Is Btn_QuickSelect Then ActionToScreen = EnumAction.Selection : Chart1.Cursor = Cursors.SizeWE
        If sender Is Btn_QuickDisplacement Then ActionToScreen = EnumAction.Displacement : Chart1.Cursor = Cursors.SizeAll
        Lbl_UnderlineQuickZoom.Visible = (ActionToScreen = EnumAction.Zoom)
        Lbl_UnderlineQuickSelect.Visible = (ActionToScreen = EnumAction.Selection)
        Lbl_UnderlineQuickSizeAll.Visible = (ActionToScreen = EnumAction.Displacement)
        'Les curseurs apparaissent avec le mode sélection
        If ActionToScreen = EnumAction.Selection And Double.IsNaN(PositionCurseurT(1)) Then CMS1_ResetCursors_Click(sender, e)
    End Sub

    Private Sub Chart1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseDown
        Dim Element As DataVisualization.Charting.HitTestResult
        Try
            ' These flags allow dragging in Chart1_MouseMove, and Chart1_MouseUp clears them.
            MouseOnScreen = True
            MouseLeftButtonPressed = (e.Button = MouseButtons.Left)
            MouseRightButtonPressed = (e.Button = MouseButtons.Right)
            PointAppui = e.Location
            ' The pointer's axis values are recorded for any button. Zoomer and the panning in
            ' Chart1_MouseMove use them as the anchor.
            MousePointerPosX = Chart1.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
            MousePointerPosY = Chart1.ChartAreas(0).AxisY.PixelPositionToValue(e.Y)
            ' Right clicks stop here. Their menus open in Chart1_MouseUp.
            If Not MouseLeftButtonPressed Then Exit Sub

            Select Case ActionToScreen
                Case EnumAction.Selection
                    'Le curseur le plus proche du pointeur suit la souris
                    If Not Double.IsNaN(PositionCurseurT(1)) Then
                        ' The cursor nearer the pointer is chosen, and a tie goes to T1. Only the
                        ' selected cursor follows the mouse.
                        CursorT1.Selected = Math.Abs(PositionCurseurT(1) - MousePointerPosX) <= Math.Abs(PositionCurseurT(2) - MousePointerPosX)
                        CursorT2.Selected = Not CursorT1.Selected
                    End If
                Case EnumAction.Displacement
                    'Appui sur une trace : son offset suit la souris ; ailleurs la fenêtre glisse
                    Element = Chart1.HitTest(e.X, e.Y)
                    ' Only a data point of a "Channel_" series starts dragging a channel's offset.
                    ' A press anywhere else pans the window.
                    DeplacementDUneVoie = Element.ChartElementType = DataVisualization.Charting.ChartElementType.DataPoint AndAlso Element.Series.Name.StartsWith("Channel_")
                    If DeplacementDUneVoie Then
                        ' Mid from position 9 skips "Channel_", so "Channel_3" gives index 2. The
                        ' offset and the Y value at the press are saved so the drag is measured
                        ' from them.
                        SelectedChannelIndex = CInt(Mid(Element.Series.Name, 9)) - 1
                        OffsetPrecedent = Channel(SelectedChannelIndex).DisplayParameters.Offset
                        MousePointerPosClicY = MousePointerPosY
                    End If
            End Select
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Chart1_MouseDown du module FrmOscillo")
        End Try
    End Sub

    Private Sub Chart1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseMove
        ' Nothing happens unless the left button was pressed on the chart.
        If Not (MouseOnScreen And MouseLeftButtonPressed) Then Exit Sub
        Try
            Dim X As Double = Chart1.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
            Dim Y As Double = Chart1.ChartAreas(0).AxisY.PixelPositionToValue(e.Y)
            Select Case ActionToScreen
                Case EnumAction.Zoom
                    'Cadre du zoom, du point d'appui au pointeur (toute la hauteur en zoom X seul)
                    Chart1.Refresh()
                    Using G As Graphics = Chart1.CreateGraphics, Crayon As New Pen(GlobalVariable.Screen.GridColor) With {.DashStyle = Drawing2D.DashStyle.Dash}
                        If ZoomXOnly Then
                            ' In zoom-on-X-only mode the frame spans the full chart height, since
                            ' Y will not change.
                            G.DrawRectangle(Crayon, Math.Min(PointAppui.X, e.X), 0, Math.Abs(e.X - PointAppui.X), Chart1.Height - 1)
                        Else
                            G.DrawRectangle(Crayon, Math.Min(PointAppui.X, e.X), Math.Min(PointAppui.Y, e.Y), Math.Abs(e.X - PointAppui.X), Math.Abs(e.Y - PointAppui.Y))
                        End If
                    End Using
                Case EnumAction.Selection
                    ' Chart1_MouseDown selects at most one cursor, so only that one moves.
                    If CursorT1.Selected Then PlacerCurseurT(1, X)
                    If CursorT2.Selected Then PlacerCurseurT(2, X)
                Case EnumAction.Displacement
                    If DeplacementDUneVoie Then
                        ' The offset moves by the distance in axis units between the pointer and
                        ' the Y value recorded at the press.
                        DeplacementPourOffsetY = Y - MousePointerPosClicY
                        AppliquerOffset(SelectedChannelIndex, OffsetPrecedent + DeplacementPourOffsetY)
                        MAJ_Series(False)
                        MAJ_PositionLignesDeclenchement()
                        MAJ_PositionLabelsCurseurs()
                    Else
                        'Le point saisi reste sous le pointeur
                        Deplacer(MousePointerPosX - X, MousePointerPosY - Y)
                    End If
            End Select
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Chart1_MouseMove du module FrmOscillo")
        End Try
    End Sub

    Private Sub Chart1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseUp
        Dim X1, X2, Y1, Y2 As Double
        Try
            ' A frame has to be more than 3 pixels wide to zoom. A narrower press counts as a
            ' click, which Chart1_Click handles.
            If e.Button = MouseButtons.Left And ActionToScreen = EnumAction.Zoom And MouseOnScreen And Math.Abs(e.X - PointAppui.X) > 3 Then
                With Chart1.ChartAreas(0)
                    X1 = .AxisX.PixelPositionToValue(PointAppui.X) : X2 = .AxisX.PixelPositionToValue(e.X)
                    Y1 = .AxisY.PixelPositionToValue(PointAppui.Y) : Y2 = .AxisY.PixelPositionToValue(e.Y)
                End With
                ' The bounds are ordered and clamped to the axes, so a frame drawn in either
                ' direction gives a valid window.
                PositionZoomX_Start = Math.Max(AXIS_X_Min, Math.Min(X1, X2))
                PositionZoomX_Stop = Math.Min(AXIS_X_Max, Math.Max(X1, X2))
                ' The Y window changes only if the frame is also more than 3 pixels tall.
                ' Otherwise the current Y window is kept.
                If Not ZoomXOnly And Math.Abs(e.Y - PointAppui.Y) > 3 Then
                    PositionZoomY_Start = Math.Max(AXIS_Y_Min, Math.Min(Y1, Y2))
                    PositionZoomY_Stop = Math.Min(AXIS_Y_Max, Math.Max(Y1, Y2))
                End If
                AppliquerZoom()
            ElseIf e.Button = MouseButtons.Right Then
                'Clic droit : menu d'une trace ou d'une annotation (ContextMenuStrip3), sinon celui du mode
                MousePointerPosX = Chart1.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
                MousePointerPosY = Chart1.ChartAreas(0).AxisY.PixelPositionToValue(e.Y)
                ' The element is kept for CMS3_AddAnnotation_Click and
                ' CMS3_RemoveAnnotation_Click, which run after the menu closes.
                ElementSousPointeur = Chart1.HitTest(e.X, e.Y)
                CMS3_AddAnnotation.Enabled = ElementSousPointeur.ChartElementType = DataVisualization.Charting.ChartElementType.DataPoint AndAlso ElementSousPointeur.Series.Name.StartsWith("Channel_")
                CMS3_RemoveAnnotation.Enabled = ElementSousPointeur.ChartElementType = DataVisualization.Charting.ChartElementType.Annotation
                ' ContextMenuStrip3 has priority over the mode menus when the pointer is on a
                ' trace point or an annotation.
                If CMS3_AddAnnotation.Enabled Or CMS3_RemoveAnnotation.Enabled Then
                    ContextMenuStrip3.Show(Chart1, e.Location)
                ElseIf ActionToScreen = EnumAction.Displacement Then
                    ContextMenuStrip2.Show(Chart1, e.Location)
                Else
                    ContextMenuStrip1.Show(Chart1, e.Location)
                End If
            End If
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Chart1_MouseUp du module FrmOscillo")
        End Try
        ' This reset follows the Try block, so it runs even when an error was logged. Invalidate
        ' erases any zoom frame left on the chart.
        MouseOnScreen = False
        MouseLeftButtonPressed = False
        MouseRightButtonPressed = False
        DeplacementDUneVoie = False
        CursorT1.Selected = False
        CursorT2.Selected = False
        Chart1.Invalidate()
    End Sub

    'En mode zoom, un clic gauche sans cadre zoome sur le pointeur
    Private Sub Chart1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chart1.Click
        ' Only mouse clicks carry MouseEventArgs. Any other kind of Click is ignored.
        Dim Souris As MouseEventArgs = TryCast(e, MouseEventArgs)
        If Souris Is Nothing OrElse Souris.Button <> MouseButtons.Left OrElse ActionToScreen <> EnumAction.Zoom Then Exit Sub
        ' A drag of more than 3 pixels was already handled by Chart1_MouseUp. This check keeps the
        ' same gesture from also zooming on the pointer.
        If Math.Abs(Souris.X - PointAppui.X) > 3 Then Exit Sub
        MousePointerPosX = Chart1.ChartAreas(0).AxisX.PixelPositionToValue(Souris.X)
        MousePointerPosY = Chart1.ChartAreas(0).AxisY.PixelPositionToValue(Souris.Y)
        ' The click zooms in by half around the point clicked, whose axis values were stored just
        ' above.
        Zoomer(0.5)
    End Sub

    Private Sub CMS1_ZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS1_ZoomIn.Click
        ' Halves the window around the last pointer position recorded.
        Zoomer(0.5)
    End Sub

    Private Sub CMS1_ZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS1_ZoomOut.Click
        ' Doubles the window, capped to the full axis span by Fenetre.
        Zoomer(2)
    End Sub

    Private Sub CMS1_ViewAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS1_ViewAll.Click
        ' ZoomOutAll sets the window, and AppliquerZoom copies it to the axes.
        ZoomOutAll()
        AppliquerZoom()
    End Sub

    Private Sub CMS1_ZoomXonly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS1_ZoomXonly.Click
        ' The menu's check mark follows the flag so the current mode can be seen.
        ZoomXOnly = Not ZoomXOnly
        CMS1_ZoomXonly.Checked = ZoomXOnly
    End Sub

    'Curseurs T1 et T2 au quart et aux trois quarts de la fenêtre affichée
    Private Sub CMS1_ResetCursors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS1_ResetCursors.Click
        ' With a window from 0 to 100, T1 goes to 25 and T2 to 75. Both stay inside the window
        ' shown.
        PlacerCurseurT(1, PositionZoomX_Start + (PositionZoomX_Stop - PositionZoomX_Start) / 4)
        PlacerCurseurT(2, PositionZoomX_Start + (PositionZoomX_Stop - PositionZoomX_Start) * 3 / 4)
    End Sub

    'La fenêtre glisse d'une division de la vue dans le sens indiqué
    Private Sub CMS2_Move_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS2_Left.Click, CMS2_Right.Click, CMS2_Up.Click, CMS2_Down.Click
        ' Each step is one tenth of the visible width or height. Up adds to Y and Down subtracts
        ' from it.
        DeplacementX = (PositionZoomX_Stop - PositionZoomX_Start) / 10
        DeplacementY = (PositionZoomY_Stop - PositionZoomY_Start) / 10
        If sender Is CMS2_Left Then Deplacer(-DeplacementX, 0)
        If sender Is CMS2_Right Then Deplacer(DeplacementX, 0)
        If sender Is CMS2_Up Then Deplacer(0, DeplacementY)
        If sender Is CMS2_Down Then Deplacer(0, -DeplacementY)
    End Sub

#End Region

#Region "Annotations"

    'Valeur de la voie au point visé, posée sur ce point
    Private Sub CMS3_AddAnnotation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS3_AddAnnotation.Click
        ' The handler exits when no series was hit under the pointer.
        If ElementSousPointeur Is Nothing OrElse ElementSousPointeur.Series Is Nothing Then Exit Sub
        ' The channel index comes from the series name, as in Chart1_MouseDown.
        Dim I As Integer = CInt(Mid(ElementSousPointeur.Series.Name, 9)) - 1
        Dim Point As DataVisualization.Charting.DataPoint = ElementSousPointeur.Series.Points(ElementSousPointeur.PointIndex)
        Dim Note As New DataVisualization.Charting.TextAnnotation
        With Channel(I)
            ' The chart point's index is used to read Channel(I).Points, so the two must line up.
            ' The value shown is the sample × Signe × UnitFactor, rounded to 3 decimals.
            Note.Text = "CH" & (I + 1) & " = " & Math.Round(.Points(ElementSousPointeur.PointIndex) * .DisplayParameters.Signe * .DisplayParameters.UnitFactor, 3) & " " & .SignalUnit
            Note.ForeColor = .DisplayParameters.Color
        End With
        ' The annotation is tied to the chart axes and anchored at the point's axis values, so it
        ' stays on that point through zooms and pans.
        Note.AxisX = Chart1.ChartAreas(0).AxisX
        Note.AxisY = Chart1.ChartAreas(0).AxisY
        Note.AnchorX = Point.XValue
        Note.AnchorY = Point.YValues(0)
        Chart1.Annotations.Add(Note)
    End Sub

    Private Sub CMS3_RemoveAnnotation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS3_RemoveAnnotation.Click
        ' Only an annotation hit by the right click is removed. Any other element leaves the chart
        ' unchanged.
        If ElementSousPointeur IsNot Nothing AndAlso TypeOf ElementSousPointeur.Object Is DataVisualization.Charting.Annotation Then
            Chart1.Annotations.Remove(ElementSousPointeur.Object)
        End If
    End Sub

    Private Sub CMS3_ClearAllAnnotations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS3_ClearAllAnnotations.Click
        ' Clears every annotation on the chart, not just those from one channel.
        Chart1.Annotations.Clear()
    End Sub

#End Region

End Class
