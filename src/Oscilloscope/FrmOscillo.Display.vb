Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form


#Region " Fields "

#End Region

#Region "Affichage"

    ''' <summary>
    ''' The combo's SelectedIndex is -1 when nothing is chosen; clamping it to 0 falls back to the
    ''' first TimeBase entry, which is the time per division used by every X conversion below.
    ''' </summary>
    Private Function TimeBaseCourante() As Double
        Return TimeBase(Math.Max(0, Cbo_TimeBase.SelectedIndex))
    End Function

    ''' <summary>
    ''' PCChannelTrigNbr counts channels from 1, while Channel is indexed from 0; a value of 0 or
    ''' less is clamped to channel 0.
    ''' </summary>
    Private Function VoieTrigger() As Integer
        Return Math.Max(0, PCChannelTrigNbr - 1)
    End Function

    'Position du trigger à l'écran : X = centre + retard (Txt_TriggerPosition), Y = niveau (Txt_TriggerLevel) sur la voie de trigger
    Private Function PositionXDeclenchement() As Double
        ' The centre of the X axis is the trigger instant, and the delay is scaled by axis width
        ' over ten divisions. Example: X axis 0 to 1000, time base 1, position 2 gives 500 + 2 *
        ' 1000 / 10 = 700. Commas become dots so Val reads French decimals; text that Val cannot
        ' read counts as 0.
        Return (AXIS_X_Max + AXIS_X_Min) / 2 + Val(Replace(Txt_TriggerPosition.Text, ",", ".")) * (AXIS_X_Max - AXIS_X_Min) / (TimeBaseCourante() * 10)
    End Function

    Private Function PositionYDeclenchement() As Double
        ' The level, in signal units, goes through the trigger channel's sign, scale and offset to
        ' reach chart Y. Example: level 3, Signe 1, ScaleFactor 20, Offset 400 gives 460.
        With Channel(VoieTrigger()).DisplayParameters
            Return Val(Replace(Txt_TriggerLevel.Text, ",", ".")) * .Signe * .ScaleFactor + .Offset
        End With
    End Function

    'Remise à zéro des voies (signal, paramètres d'affichage) et des séries
    Public Sub InitCanauxEtSeries()
        ' Errors are only logged, so a failure part way leaves the later steps undone.
        Try
            For I As Integer = 0 To 7
                With Channel(I).DisplayParameters
                    .Signe = 1
                    .UnitFactor = 1
                    .ScaleFactor = 1
                    ' Each trace starts centred vertically; the colour is taken from the channel
                    ' button and copied to its chart series.
                    .Offset = (AXIS_Y_Max + AXIS_Y_Min) / 2
                    .Mask = ""
                    .Color = TabBtnCHColor(I).BackColor
                    Chart1.Series("Channel_" & (I + 1)).Color = .Color
                End With
            Next
            ' ClearInterface keeps DisplayParameters, so the defaults set just above survive it.
            ClearInterface()
            Chart1.Series("CursorT1").Points.Clear()
            Chart1.Series("CursorT2").Points.Clear()
            'Origines : axe horizontal au milieu de l'écran, axe vertical au centre (instant du trigger)
            Chart1.Series("X_Origin").Points.Clear()
            Chart1.Series("X_Origin").Points.AddXY(AXIS_X_Min, (AXIS_Y_Max + AXIS_Y_Min) / 2)
            Chart1.Series("X_Origin").Points.AddXY(AXIS_X_Max, (AXIS_Y_Max + AXIS_Y_Min) / 2)
            Chart1.Series("Y_Origin").Points.Clear()
            Chart1.Series("Y_Origin").Points.AddXY((AXIS_X_Max + AXIS_X_Min) / 2, AXIS_Y_Min)
            Chart1.Series("Y_Origin").Points.AddXY((AXIS_X_Max + AXIS_X_Min) / 2, AXIS_Y_Max)
            ' This overwrites the ScaleFactor of 1 wherever a range field holds a positive value.
            ' It has to run before the trigger lines, whose Y position depends on ScaleFactor.
            MAJ_FacteurEchelle()
            MAJ_PositionLignesDeclenchement()
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure InitCanauxEtSeries du module FrmOscillo")
        End Try
    End Sub

    'Voies sans signal, champs vides, séries effacées ; les paramètres d'affichage restent
    Public Sub ClearInterface()
        ' Affichage holds each channel's display parameters while the element is reset to Nothing,
        ' and is written back right after, so only signal data and name are lost.
        Dim Affichage As DisplayStruct
        Try
            For I As Integer = 0 To 7
                Affichage = Channel(I).DisplayParameters
                Channel(I) = Nothing
                Channel(I).DisplayParameters = Affichage
                Channel(I).SignalName = ""
                TabTxtSignalOnCH(I).Text = DefaultSignalText
                TabTxtSignalOnCH(I).ForeColor = Color.Gray
                TabLblUnitCH(I).Text = ""
                TabShpCH(I).BackColor = Color.Gray
                Chart1.Series("Channel_" & (I + 1)).Points.Clear()
            Next
            For J As Integer = 0 To 3
                TabTxtMeasureValue(J).Text = ""
            Next
            ' Emptying the trigger source list and its Tag leaves nothing selectable until
            ' channels are loaded again.
            Cbo_TriggerSource.Items.Clear()
            Cbo_TriggerSource.Tag = Nothing
            Lbl_ChannelTrigValue.Visible = False
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure ClearInterface du module FrmOscillo")
        End Try
    End Sub

    ''' <summary>
    ''' Zoom bounds go back to the full axis limits.
    ''' </summary>
    Public Sub ZoomOutAll()
        PositionZoomX_Start = AXIS_X_Min
        PositionZoomX_Stop = AXIS_X_Max
        PositionZoomY_Start = AXIS_Y_Min
        PositionZoomY_Stop = AXIS_Y_Max
        With Chart1.ChartAreas(0)
            .AxisX.Minimum = PositionZoomX_Start
            .AxisX.Maximum = PositionZoomX_Stop
            .AxisY.Minimum = PositionZoomY_Start
            .AxisY.Maximum = PositionZoomY_Stop
        End With
        ' Label pixel positions depend on the axis limits, so they are recomputed after every zoom
        ' change.
        MAJ_PositionLabelsCurseurs()
    End Sub

    'Facteur d'échelle de chaque voie : une division (HauteurDivisionGrille) vaut la portée TabTxtRangeCH
    Public Sub MAJ_FacteurEchelle()
        Dim Portee As Double
        For I As Integer = 0 To 7
            ' Example: HauteurDivisionGrille 100 and range 5 give ScaleFactor 20, so 5 signal
            ' units fill one division. A range of zero, a negative range or unreadable text leaves
            ' the previous factor in place.
            Portee = Val(Replace(TabTxtRangeCH(I).Text, ",", "."))
            If Portee > 0 Then Channel(I).DisplayParameters.ScaleFactor = HauteurDivisionGrille / Portee
        Next
    End Sub

    'Tracé des voies : échantillon k à k * période, l'écran couvrant 10 divisions de la base de temps
    Public Sub MAJ_Series(ByVal ToutesLesVoies As Boolean)
        Dim Pas As Double
        Try
            For I As Integer = 0 To 7
                ' With False, only the channel at SelectedChannelIndex is redrawn.
                If ToutesLesVoies Or I = SelectedChannelIndex Then
                    Dim Serie = Chart1.Series("Channel_" & (I + 1))
                    Serie.Points.Clear()
                    If Channel(I).Points IsNot Nothing Then
                        ' Pas is the chart X distance between two samples: the sample period
                        ' (SamplingFactor * MinimumSamplingTime) over the ten-division screen
                        ' duration, times axis width. Example: period 0.01, time base 1, axis
                        ' width 1000 gives 1 unit per sample.
                        Pas = Channel(I).SamplingFactor * Channel(I).MinimumSamplingTime * (AXIS_X_Max - AXIS_X_Min) / (TimeBaseCourante() * 10)
                        With Channel(I).DisplayParameters
                            For K As Integer = 0 To UBound(Channel(I).Points)
                                ' Raw sample to screen: sign and unit factor give signal units,
                                ' ScaleFactor gives chart units, Offset shifts the trace.
                                Serie.Points.AddXY(AXIS_X_Min + K * Pas, Channel(I).Points(K) * .Signe * .UnitFactor * .ScaleFactor + .Offset)
                            Next
                        End With
                    End If
                End If
            Next
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure MAJ_Series du module FrmOscillo")
        End Try
    End Sub

    'Minimum et maximum de chaque voie, en unités du signal
    Public Sub MAJ_StatisquesSignal()
        Dim A As Double, B As Double
        For I As Integer = 0 To 7
            If Channel(I).Points IsNot Nothing AndAlso Channel(I).Points.Length > 0 Then
                With Channel(I)
                    ' A negative Signe or UnitFactor turns the raw minimum into the largest value,
                    ' so Math.Min and Math.Max restore the order. Empty channels keep their old
                    ' statistics.
                    A = .Points.Min * .DisplayParameters.Signe * .DisplayParameters.UnitFactor
                    B = .Points.Max * .DisplayParameters.Signe * .DisplayParameters.UnitFactor
                    .SignalMinimumValue = Math.Min(A, B)
                    .signalMaximumValue = Math.Max(A, B)
                End With
            End If
        Next
        ' True also refreshes the unit labels of the measurement table.
        MAJ_TableauMesures(True)
    End Sub

    'Plus petite portée de TabRange qui fait tenir le signal entre son offset et le bord de l'écran
    Public Sub Autorange()
        Dim Amplitude As Double, Divisions As Double
        If Not AutorangeActive Then Exit Sub
        For I As Integer = 0 To 7
            If Channel(I).Points IsNot Nothing AndAlso Channel(I).Points.Length > 0 Then
                ' This uses the statistics from MAJ_StatisquesSignal, which must have run first.
                Amplitude = Math.Max(Math.Abs(Channel(I).SignalMinimumValue), Math.Abs(Channel(I).signalMaximumValue))
                ' This is the room, in divisions, from the offset to the nearer screen edge.
                ' Example: Y axis 0 to 800, offset 400, division 100 gives 4 divisions, so an
                ' amplitude of 7 needs a range of at least 1.75.
                Divisions = Math.Min(AXIS_Y_Max - Channel(I).DisplayParameters.Offset, Channel(I).DisplayParameters.Offset - AXIS_Y_Min) / HauteurDivisionGrille
                ' With no amplitude, or an offset at or past an edge, the channel's range stays
                ' unchanged.
                If Amplitude > 0 And Divisions > 0 Then
                    For K As Integer = 0 To UBound(TabRange)
                        ' The first entry in TabRange order that fits is taken; if none fits, the
                        ' last entry is used.
                        If TabRange(K) * Divisions >= Amplitude Or K = UBound(TabRange) Then
                            TabTxtRangeCH(I).Text = TabRange(K).ToString
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        ' Scale, traces, trigger lines and labels all depend on the new ranges, so each is rebuilt
        ' in this order.
        MAJ_FacteurEchelle()
        MAJ_Series(True)
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()
    End Sub

    'Lignes TrigLevel et TrigDelay depuis les champs de niveau et de position du trigger
    Public Sub MAJ_PositionLignesDeclenchement()
        Dim X As Double, Y As Double
        Try
            X = PositionXDeclenchement()
            Y = PositionYDeclenchement()
            With Chart1.Series("TrigLevel")
                .Points.Clear()
                ' The lines span the current visible axis limits, so after a zoom they only cover
                ' the zoomed area.
                .Points.AddXY(Chart1.ChartAreas(0).AxisX.Minimum, Y)
                .Points.AddXY(Chart1.ChartAreas(0).AxisX.Maximum, Y)
            End With
            With Chart1.Series("TrigDelay")
                .Points.Clear()
                .Points.AddXY(X, Chart1.ChartAreas(0).AxisY.Minimum)
                .Points.AddXY(X, Chart1.ChartAreas(0).AxisY.Maximum)
            End With
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure MAJ_PositionLignesDeclenchement du module FrmOscillo")
        End Try
    End Sub

    'Etiquettes de trigger placées sur les lignes (coordonnées du graphe)
    Public Sub MAJ_PositionLabelsCurseurs()
        Try
            ' Labels are centred on the pixel position of the trigger coordinates; the conversion
            ' needs a laid-out chart, and failures are logged.
            Lbl_TrigPosX.Left = Chart1.ChartAreas(0).AxisX.ValueToPixelPosition(PositionXDeclenchement()) - Lbl_TrigPosX.Width / 2
            Dim Y As Double = Chart1.ChartAreas(0).AxisY.ValueToPixelPosition(PositionYDeclenchement())
            Lbl_ColoredTrigPosY.Top = Y - Lbl_ColoredTrigPosY.Height / 2
            Lbl_TrigPosY.Top = Y - Lbl_TrigPosY.Height / 2
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure MAJ_PositionLabelsCurseurs du module FrmOscillo")
        End Try
    End Sub

    'Inverse : l'étiquette déplacée à la souris donne le niveau ou la position du trigger
    Public Sub MAJ_ChampTexteDeclenchement()
        Dim Valeur As Double
        ' Selected marks which trigger label is being dragged; either or both fields can update.
        If TriggerPosY.Selected Then
            Valeur = Chart1.ChartAreas(0).AxisY.PixelPositionToValue(Lbl_ColoredTrigPosY.Top + Lbl_ColoredTrigPosY.Height / 2)
            With Channel(VoieTrigger()).DisplayParameters
                ' This reverses PositionYDeclenchement at two decimals: chart Y 460, Offset 400,
                ' Signe 1, ScaleFactor 20 gives level 3.
                Txt_TriggerLevel.Text = Math.Round((Valeur - .Offset) / (.Signe * .ScaleFactor), 2).ToString
            End With
        End If
        If TriggerPosX.Selected Then
            Valeur = Chart1.ChartAreas(0).AxisX.PixelPositionToValue(Lbl_TrigPosX.Left + Lbl_TrigPosX.Width / 2)
            ' This reverses PositionXDeclenchement: chart X 700 on a 0 to 1000 axis with time base
            ' 1 gives (700 - 500) * 10 / 1000 = 2.
            Txt_TriggerPosition.Text = Math.Round((Valeur - (AXIS_X_Max + AXIS_X_Min) / 2) * TimeBaseCourante() * 10 / (AXIS_X_Max - AXIS_X_Min), 2).ToString
        End If
    End Sub

    'Mesures 1 à 4 : type choisi par Cbo_MeasureN, voie par Cbo_ChannelSelectN ; DEC ou HEX selon le Tag du champ
    Public Sub MAJ_TableauMesures(ByVal MajUnites As Boolean)
        Dim CH As Integer, Valeur As Double, Valeurs() As Double
        Dim Mesure As String
        For J As Integer = 0 To 3
            CH = TabCboChannelSelect(J).SelectedIndex
            ' SelectedIndex -1, an index outside the eight channels, or a channel without samples
            ' all blank the field.
            If CH < 0 OrElse CH > 7 OrElse Channel(CH).Points Is Nothing OrElse Channel(CH).Points.Length = 0 Then
                TabTxtMeasureValue(J).Text = ""
                Continue For
            End If
            If MajUnites Then TabLblMeasureUnit(J).Text = Channel(CH).SignalUnit
            Dim Facteur As Double = Channel(CH).DisplayParameters.Signe * Channel(CH).DisplayParameters.UnitFactor
            ' Values are in signal units, with sign and unit factor applied, matching the
            ' statistics.
            Valeurs = Channel(CH).Points.Select(Function(P) P * Facteur).ToArray
            Mesure = LCase(TabCboMeasureType(J).Text)
            ' Select Case True takes the first matching substring, so "peak" is tested before
            ' "min" and "max"; a type containing both "min" and "max" reads as min.
            Select Case True
                Case InStr(Mesure, "peak") > 0
                    Valeur = Valeurs.Max - Valeurs.Min
                Case InStr(Mesure, "min") > 0
                    Valeur = Valeurs.Min
                Case InStr(Mesure, "max") > 0
                    Valeur = Valeurs.Max
                Case InStr(Mesure, "rms") > 0
                    ' RMS is the square root of the mean of the squared values.
                    Valeur = Math.Sqrt(Valeurs.Average(Function(P) P * P))
                Case InStr(Mesure, "mean") > 0, InStr(Mesure, "average") > 0
                    Valeur = Valeurs.Average
                Case Else
                    TabTxtMeasureValue(J).Text = ""
                    Continue For
            End Select
            If TabTxtMeasureValue(J).Tag = "HEX" Then
                ' CLng rounds to the nearest integer, halves to even, before Hex, so fractions are
                ' lost; negative values print in two's complement.
                TabTxtMeasureValue(J).Text = Hex(CLng(Valeur))
            Else
                ' Decimal display keeps three decimals.
                TabTxtMeasureValue(J).Text = Math.Round(Valeur, 3).ToString
            End If
        Next
    End Sub

#End Region

End Class
