' Sets up the main oscilloscope form, restores the last session onto it and saves that session
' again on close. The constructor only chooses the start position, and FrmOscillo_Load does the
' rest in order: it builds the per-channel and per-measurement control arrays, the time-base and
' range tables and the help topics, applies the saved settings to the chart, then calls
' InitCanauxEtSeries and ZoomOutAll and sets LoadCompleted. GlobalVariable.Screen and the channel
' colour buttons hold the display settings between Load and FormClosing. FormClosing writes them
' back to My.Settings and disconnects from the devices if still connected.
Imports System.Runtime.InteropServices

Imports System.Drawing.Printing
Imports System.Reflection.Assembly
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets handlers in this class attach to the document's events with a Handles
    ''' clause.
    ''' </summary>
    Public WithEvents docToPrint As New PrintDocument
    Public StopPrint As Boolean = False

    ''' <summary>
    ''' Liste des portées (valeurs de la plage d'une voie) utilisées dans le programme
    '''</summary>
    Public TabRange(30) As Double

    ''' <summary>
    ''' Objets de la page tab General
    ''' </summary>
    ''' <remarks></remarks>
    Public TabBtnCHColor(7) As Button
    ''' <summary>
    ''' Like TabBtnCHColor, each of these arrays has a bound of 7, which gives 8 slots (0 to 7), one
    ''' per channel. They hold Nothing until FrmOscillo_Load replaces them with arrays of the
    ''' designer controls.
    ''' </summary>
    Public TabTxtSignalOnCH(7) As TextBox
    Public TabTxtRangeCH(7) As TextBox
    Public TabLblUnitCH(7) As Label
    ''' <summary>
    ''' Bound 3 gives four measurement rows; the unit label, value box, type combo and channel combo
    ''' at the same index form one row.
    ''' </summary>
    Public TabLblMeasureUnit(3) As Label
    Public TabTxtMeasureValue(3) As TextBox
    Public TabCboMeasureType(3) As ComboBox
    Public TabCboChannelSelect(3) As ComboBox

    ''' <summary>
    ''' Objets de la page tab Measurements
    ''' </summary>
    ''' <remarks></remarks>
    Public TabTxtOffsetCH(7) As TextBox
    Public TabTxtMaskCH(7) As TextBox
    ''' <summary>
    ''' Sixteen slots, one label per trigger bit, with the index equal to the bit number 0 to 15.
    ''' </summary>
    Public TabLblTriggerBitMask(15) As Label
    Public TabLblTriggerBitMaskLegend(15) As Label
    ''' <summary>
    ''' OvalShape comes from the Visual Basic PowerPacks; there is one indicator per channel.
    ''' </summary>
    Public TabShpCH(7) As OvalShape

    ''' <summary>
    ''' Seventeen slots (0 to 16), matching the seventeen values FrmOscillo_Load assigns in the
    ''' order of Cbo_TimeBase entries; for example, index 7 holds 1000.
    ''' </summary>
    Public TimeBase(16) As Double

    'Utilisé pour savoir si on accepte ou on refuse les zooms X et Y
    Public ZoomXOnly As Boolean = True

    Public MouseOnScreen As Boolean = False

    'A True si une lecture de données est en cours (utilisé pour éviter plusieurs lectures simultanées)
    Public BufferReadingInProgress As Boolean = False

    'Disponible en phase de lecture de données, si true, indique que la lecture est annulée
    Public BufferReadingAbort As Boolean = False

    'A True si une attente de Trigger est en cours
    Public TriggeringInProgress As Boolean = False

    'Disponible pendant le Triggering, si true, annule l'attente du Trigger 
    Public TriggeringAbort As Boolean = False

    'A True si un traitement est en cours
    Public TraitementEnCours As Boolean = False

    Public MultiAxis As Boolean = False ' If true then display each channel on a single Axis

    ''' <summary>
    ''' Variable utilisée pour trier les voies sur les plotages multiaxes
    ''' '''</summary>
    Public MainTrigStatus As Integer = -1

    Public KeyDownNotOk As Boolean = False

    ''' <summary>
    ''' Initialise la fiche avec les paramètres de la dernière session de travail
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une instruction quelconque après l'appel InitializeComponent().
        Try
            'Si la configuration a été sauvegardée
            If My.Settings.Screen_Left = 0 And My.Settings.Screen_Top = 0 Then
                ' Both coordinates equal to zero is taken as "no saved position", so the form is
                ' centred. FrmOscillo_Load restores Left and Top only when either is nonzero, so
                ' the two tests agree.
                Me.StartPosition = FormStartPosition.CenterScreen
            End If

        Catch
            ' A failure here is only logged, and the form keeps its designer start position.
            LogFileManagement.MessageToLogFile("Erreur dans la procédure New() du module FrmOscillo")
        End Try

    End Sub

    'Procedure InitHelpTopicID pour chaque contrôle de la fiche FrmOscillo
    Private Sub InitHelpTopicID()
        Dim ctrl As Control
        ' Me.Controls and TabPage.Controls list only direct children. So the form-level keyword 12
        ' does not reach controls on the tab pages, and each page's own controls get that page's
        ' topic. Controls nested inside containers on a page are not visited. Indexing a missing
        ' tab page throws, and the empty Catch leaves the later pages without topics.
        Try
            ' Controls of FrmSelectObject are registered on this form's HelpProvider1 with topic
            ' 14.
            For Each ctrl In FrmSelectObject.Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "14")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "12")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            ' Pages 0 to 6 are addressed directly, so this assumes at least seven tab pages.
            For Each ctrl In Me.TabControl1.TabPages(0).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "3")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(1).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "5")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(2).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "6")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(3).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "7")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(4).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "8")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(5).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "9")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(6).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "10")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
        Catch ex As Exception

        End Try
      
    End Sub

    Private Sub FrmOscillo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' MyFrmOscillo is set first, so code that reaches the form through it during the rest
            ' of Load gets this instance.
            MyFrmOscillo = Me
            InitHelpTopicID()

            'Tableaux de contrôles (indice 0 = voie 1)
            TabBtnCHColor = {Btn_CH1_Color, Btn_CH2_Color, Btn_CH3_Color, Btn_CH4_Color, Btn_CH5_Color, Btn_CH6_Color, Btn_CH7_Color, Btn_CH8_Color}
            ' The order of each literal sets which control a channel index reaches; reordering one
            ' silently swaps channels.
            TabTxtSignalOnCH = {Txt_SignalOnCH1, Txt_SignalOnCH2, Txt_SignalOnCH3, Txt_SignalOnCH4, Txt_SignalOnCH5, Txt_SignalOnCH6, Txt_SignalOnCH7, Txt_SignalOnCH8}
            TabTxtRangeCH = {Txt_RangeCH1, Txt_RangeCH2, Txt_RangeCH3, Txt_RangeCH4, Txt_RangeCH5, Txt_RangeCH6, Txt_RangeCH7, Txt_RangeCH8}
            TabLblUnitCH = {Lbl_UnitCH1, Lbl_UnitCH2, Lbl_UnitCH3, Lbl_UnitCH4, Lbl_UnitCH5, Lbl_UnitCH6, Lbl_UnitCH7, Lbl_UnitCH8}
            TabLblMeasureUnit = {Lbl_MeasureUnit1, Lbl_MeasureUnit2, Lbl_MeasureUnit3, Lbl_MeasureUnit4}
            TabTxtMeasureValue = {Txt_MeasureValue1, Txt_MeasureValue2, Txt_MeasureValue3, Txt_MeasureValue4}
            TabCboMeasureType = {Cbo_Measure1, Cbo_Measure2, Cbo_Measure3, Cbo_Measure4}
            TabCboChannelSelect = {Cbo_ChannelSelect1, Cbo_ChannelSelect2, Cbo_ChannelSelect3, Cbo_ChannelSelect4}
            TabTxtOffsetCH = {Txt_OffsetCH1, Txt_OffsetCH2, Txt_OffsetCH3, Txt_OffsetCH4, Txt_OffsetCH5, Txt_OffsetCH6, Txt_OffsetCH7, Txt_OffsetCH8}
            TabTxtMaskCH = {Txt_MasqueCH1, Txt_MasqueCH2, Txt_MasqueCH3, Txt_MasqueCH4, Txt_MasqueCH5, Txt_MasqueCH6, Txt_MasqueCH7, Txt_MasqueCH8}
            TabLblTriggerBitMask = {Lbl_BitMask0, Lbl_BitMask1, Lbl_BitMask2, Lbl_BitMask3, Lbl_BitMask4, Lbl_BitMask5, Lbl_BitMask6, Lbl_BitMask7, Lbl_BitMask8, Lbl_BitMask9, Lbl_BitMask10, Lbl_BitMask11, Lbl_BitMask12, Lbl_BitMask13, Lbl_BitMask14, Lbl_BitMask15}
            TabLblTriggerBitMaskLegend = {Lbl_LegendMask0, Lbl_LegendMask1, Lbl_LegendMask2, Lbl_LegendMask3, Lbl_LegendMask4, Lbl_LegendMask5, Lbl_LegendMask6, Lbl_LegendMask7, Lbl_LegendMask8, Lbl_LegendMask9, Lbl_LegendMask10, Lbl_LegendMask11, Lbl_LegendMask12, Lbl_LegendMask13, Lbl_LegendMask14, Lbl_LegendMask15}
            For J As Integer = 0 To 3
                ' Items are added only when a combo is empty, so designer items are neither
                ' duplicated nor replaced. With these lists, type index 0 to 4 means Minimum to
                ' RMS, and channel index 0 means CH1.
                If TabCboMeasureType(J).Items.Count = 0 Then TabCboMeasureType(J).Items.AddRange(New Object() {"Minimum", "Maximum", "Peak to peak", "Average", "RMS"})
                If TabCboChannelSelect(J).Items.Count = 0 Then TabCboChannelSelect(J).Items.AddRange(New Object() {"CH1", "CH2", "CH3", "CH4", "CH5", "CH6", "CH7", "CH8"})
            Next
            TabShpCH = {Shp_StateCH1, Shp_StateCH2, Shp_StateCH3, Shp_StateCH4, Shp_StateCH5, Shp_StateCH6, Shp_StateCH7, Shp_StateCH8}

            'Bases de temps dans l'ordre de Cbo_TimeBase (µs par division)
            TimeBase = {12.5, 25, 50, 100, 200, 250, 500, 1000, 2000, 2500, 5000, 10000, 20000, 25000, 50000, 100000, 200000}
            'Portées par division : suite 1, 2, 5 de 0.001 à 10 000 000
            For I As Integer = 0 To 30
                ' I Mod 3 picks 1, 2 or 5 and I \ 3 - 3 is the power of ten. I=0 gives 1*10^-3 =
                ' 0.001, I=4 gives 2*10^-2 = 0.02, and I=30 gives 1*10^7. Rounding to three
                ' decimals removes floating-point noise such as 0.0020000000000000005.
                TabRange(I) = Math.Round(Choose(I Mod 3 + 1, 1, 2, 5) * 10 ^ (I \ 3 - 3), 3)
            Next
            ' The screen is divided into ten divisions per axis; an axis span of 100 would give
            ' divisions of 10.
            LargeurDivisionGrille = (AXIS_X_Max - AXIS_X_Min) / 10
            HauteurDivisionGrille = (AXIS_Y_Max - AXIS_Y_Min) / 10

            'Dossier de données commun, comme le simulateur le trouve
            Try
                ' If the key is missing, OpenSubKey returns Nothing and GetValue throws; the empty
                ' Catch then leaves AllUsersDataPath to the ProgramData fallback. A missing value
                ' gives Nothing, which VB compares equal to "", so no assignment is made. Replace
                ' collapses doubled backslashes.
                Dim Valeur As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").GetValue("Common AppData")
                If Valeur <> "" Then AllUsersDataPath = Replace(Valeur, "\\", "\")
            Catch
            End Try
            ' Concatenating "" turns a missing environment variable (Nothing) into an empty
            ' string.
            If AllUsersDataPath = "" Then AllUsersDataPath = Environment.GetEnvironmentVariable("ProgramData") & ""
            ' A trailing backslash is removed, so the path is always kept without a final
            ' separator.
            If Strings.Right(AllUsersDataPath, 1) = "\" Then AllUsersDataPath = Mid(AllUsersDataPath, 1, Len(AllUsersDataPath) - 1)

            'Réglages de la dernière session
            Dim Couleurs() As Color = {My.Settings.CH1_Color, My.Settings.CH2_Color, My.Settings.CH3_Color, My.Settings.CH4_Color, My.Settings.CH5_Color, My.Settings.CH6_Color, My.Settings.CH7_Color, My.Settings.CH8_Color}
            For I As Integer = 0 To 7
                ' The buttons' BackColor is where channel colours live; FormClosing saves them
                ' from the buttons, not from the chart.
                TabBtnCHColor(I).BackColor = Couleurs(I)
            Next
            ' Settings go into GlobalVariable.Screen first, and the chart and check boxes are then
            ' set from it, because FormClosing saves from Screen.
            GlobalVariable.Screen.BackColor = My.Settings.Screen_BackColor
            GlobalVariable.Screen.GridColor = My.Settings.Screen_GridColor
            GlobalVariable.Screen.Origin = My.Settings.Screen_Origin
            GlobalVariable.Screen.VerticalGrid = My.Settings.Screen_VerticalGrid
            GlobalVariable.Screen.HorizontalGrid = My.Settings.Screen_HorizontalGrid
            GlobalVariable.Screen.Legend = My.Settings.Screen_Legend
            GlobalVariable.Screen.Thickness = My.Settings.Thickness
            GlobalVariable.Screen.Plot = My.Settings.Plot
            Btn_ScreenColor.BackColor = GlobalVariable.Screen.BackColor
            Chart1.ChartAreas(0).BackColor = GlobalVariable.Screen.BackColor
            Btn_GridColor.BackColor = GlobalVariable.Screen.GridColor
            Chart1.ChartAreas(0).AxisX.MajorGrid.LineColor = GlobalVariable.Screen.GridColor
            Chart1.ChartAreas(0).AxisY.MajorGrid.LineColor = GlobalVariable.Screen.GridColor
            Chart1.ChartAreas(0).AxisX.MajorGrid.Enabled = GlobalVariable.Screen.VerticalGrid
            Chart1.ChartAreas(0).AxisY.MajorGrid.Enabled = GlobalVariable.Screen.HorizontalGrid
            ' The origin lines are the X_Origin and Y_Origin series, drawn in the grid colour and
            ' shown only when Origin is on.
            Chart1.Series("X_Origin").Color = GlobalVariable.Screen.GridColor
            Chart1.Series("Y_Origin").Color = GlobalVariable.Screen.GridColor
            Chart1.Series("X_Origin").Enabled = GlobalVariable.Screen.Origin
            Chart1.Series("Y_Origin").Enabled = GlobalVariable.Screen.Origin
            Chart1.Series("TrigLevel").Color = My.Settings.TrigLevel_Color
            Chart1.Series("TrigDelay").Color = My.Settings.TrigDelay_Color
            Chk_Origin.Checked = GlobalVariable.Screen.Origin
            Chk_VerticalGrid.Checked = GlobalVariable.Screen.VerticalGrid
            Chk_HorizontalGrid.Checked = GlobalVariable.Screen.HorizontalGrid
            'Epaisseur 1 à 3, tracé 1 points / 2 lignes / 3 escalier
            Opt_Thickness1.Checked = (GlobalVariable.Screen.Thickness = 1)
            ' A saved Thickness or Plot outside 1 to 3 leaves every option in its group unchecked.
            Opt_Thickness2.Checked = (GlobalVariable.Screen.Thickness = 2)
            Opt_Thickness3.Checked = (GlobalVariable.Screen.Thickness = 3)
            Opt_Point.Checked = (GlobalVariable.Screen.Plot = 1)
            Opt_Line.Checked = (GlobalVariable.Screen.Plot = 2)
            Opt_StepLine.Checked = (GlobalVariable.Screen.Plot = 3)
            For I As Integer = 1 To 8
                With Chart1.Series("Channel_" & I)
                    .BorderWidth = GlobalVariable.Screen.Thickness
                    ' Plot 1 gives points and Plot 3 gives steps; 2 or any other value gives
                    ' lines. A missing Channel_n series throws, which ends the rest of Load in the
                    ' outer Catch.
                    .ChartType = If(GlobalVariable.Screen.Plot = 1, SeriesChartType.Point, If(GlobalVariable.Screen.Plot = 3, SeriesChartType.StepLine, SeriesChartType.Line))
                End With
            Next
            Chk_SplashScreen.Checked = My.Settings.NoSplashScreen
            ' Position is restored only when a saved one exists, but Width and Height are always
            ' applied.
            If My.Settings.Screen_Left <> 0 Or My.Settings.Screen_Top <> 0 Then
                Me.Left = My.Settings.Screen_Left
                Me.Top = My.Settings.Screen_Top
            End If
            Me.Width = My.Settings.Screen_Width
            Me.Height = My.Settings.Screen_Height
            RefreshCursorLabelBGColor()

            ' Index 7 is applied only when nothing is selected and the combo has at least eight
            ' entries; with the TimeBase table that is 1000. NoEvent brackets the assignment so a
            ' change handler that tests the flag can skip its work, and it must be reset
            ' afterwards.
            If Cbo_TimeBase.SelectedIndex < 0 And Cbo_TimeBase.Items.Count > 7 Then
                NoEvent = True
                Cbo_TimeBase.SelectedIndex = 7
                NoEvent = False
            End If
            ' Channels and series are set up before ZoomOutAll resets the view. LoadCompleted is
            ' set last, so any exception earlier in Load skips it.
            InitCanauxEtSeries()
            ZoomOutAll()
            LoadCompleted = True

        Catch ex As Exception
            ' Load errors are logged with the exception message and not shown to the user.
            MessageToLogFile("Erreur dans la procédure FrmOscillo_Load du module FrmOscillo : " & ex.Message)
        End Try

    End Sub

    Private Sub FrmOscillo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Position et réglages enregistrés à la fermeture du programme (SaveMySettingsOnExit)
        If Me.WindowState = FormWindowState.Normal Then
            My.Settings.Screen_Left = Me.Left
            My.Settings.Screen_Top = Me.Top
            My.Settings.Screen_Width = Me.Width
            My.Settings.Screen_Height = Me.Height
        End If
        My.Settings.Screen_BackColor = GlobalVariable.Screen.BackColor
        My.Settings.Screen_GridColor = GlobalVariable.Screen.GridColor
        My.Settings.Screen_Origin = GlobalVariable.Screen.Origin
        My.Settings.Screen_VerticalGrid = GlobalVariable.Screen.VerticalGrid
        My.Settings.Screen_HorizontalGrid = GlobalVariable.Screen.HorizontalGrid
        My.Settings.Screen_Legend = GlobalVariable.Screen.Legend
        My.Settings.Thickness = GlobalVariable.Screen.Thickness
        My.Settings.Plot = GlobalVariable.Screen.Plot
        My.Settings.NoSplashScreen = Chk_SplashScreen.Checked
        ' The colours are read back from the buttons, mirroring how FrmOscillo_Load restored them.
        My.Settings.CH1_Color = Btn_CH1_Color.BackColor
        My.Settings.CH2_Color = Btn_CH2_Color.BackColor
        My.Settings.CH3_Color = Btn_CH3_Color.BackColor
        My.Settings.CH4_Color = Btn_CH4_Color.BackColor
        My.Settings.CH5_Color = Btn_CH5_Color.BackColor
        My.Settings.CH6_Color = Btn_CH6_Color.BackColor
        My.Settings.CH7_Color = Btn_CH7_Color.BackColor
        My.Settings.CH8_Color = Btn_CH8_Color.BackColor

        ' Devices are disconnected only when a server connection is active.
        If ConnectedOnServer Then DisconnectFromDevices()

    End Sub

End Class
