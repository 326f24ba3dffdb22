Imports Microsoft.VisualBasic.PowerPacks

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOscillo
    Inherits System.Windows.Forms.Form

    Public MyPrintPreviewDialog As PrintPreviewDialog
    Public ThreadForReadDevicesbuffers As Threading.Thread
    Public LargeurDivisionGrille, HauteurDivisionGrille As Double
    Public PositionZoomX_Start, PositionZoomX_Stop, PositionZoomY_Start, PositionZoomY_Stop As Double
    Public DeplacementX, DeplacementY, DeplacementPourOffsetY, IncrementZoom As Double
    Public MousePointerPosClicY, MousePointerPosX, MousePointerPosY As Double
    Public OffsetPrecedent As Double
    Public SelectedChannelIndex As Integer
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series5 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series6 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series7 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series8 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series9 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series10 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series11 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series12 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series13 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series14 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TimAffichage = New System.Windows.Forms.Timer(Me.components)
        Me.TimTrigger = New System.Windows.Forms.Timer(Me.components)
        Me.TimNotifications = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMS1_ZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_ZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_ViewAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_ZoomXonly = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AdjustTheRange = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffset = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_ResetCursors = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffsetCH1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffsetCH2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffsetCH3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffsetCH4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffsetCH5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffsetCH6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffsetCH7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS1_AutoOffsetCH8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMS2_Left = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS2_Right = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS2_Up = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS2_Down = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMS3_AddAnnotation = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS3_RemoveAnnotation = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS3_ClearAllAnnotations = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip4 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMS4_SetThisChannelToOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS4_SetAllChannelsToOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Toolstrip_ConnectionStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.Panel_QuickMenu = New System.Windows.Forms.Panel()
        Me.Btn_QuickZoom = New System.Windows.Forms.Button()
        Me.Lbl_UnderlineQuickZoom = New System.Windows.Forms.Label()
        Me.Btn_QuickSelect = New System.Windows.Forms.Button()
        Me.Lbl_UnderlineQuickSelect = New System.Windows.Forms.Label()
        Me.Btn_QuickDisplacement = New System.Windows.Forms.Button()
        Me.Lbl_UnderlineQuickSizeAll = New System.Windows.Forms.Label()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Lbl_TrigPosX = New System.Windows.Forms.Label()
        Me.Lbl_TrigPosY = New System.Windows.Forms.Label()
        Me.Lbl_ColoredTrigPosY = New System.Windows.Forms.Label()
        Me.Lbl_ChannelTrigValue = New System.Windows.Forms.Label()
        Me.Lbl_CursorT1 = New System.Windows.Forms.Label()
        Me.Lbl_CursorT2 = New System.Windows.Forms.Label()
        Me.Btn_StartAutorange = New System.Windows.Forms.Button()
        Me.Btn_ResetOffsets = New System.Windows.Forms.Button()
        Me.Btn_StartAutora = New System.Windows.Forms.Button()
        Me.Btn_ResetOff = New System.Windows.Forms.Button()
        Me.Btn_SetRangeToDefa = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Lbl_CH1 = New System.Windows.Forms.Label()
        Me.Txt_SignalOnCH1 = New System.Windows.Forms.TextBox()
        Me.Btn_CH1_Color = New System.Windows.Forms.Button()
        Me.Btn_DiminuerRangeCH1 = New System.Windows.Forms.Button()
        Me.Txt_RangeCH1 = New System.Windows.Forms.TextBox()
        Me.Btn_AugmenterRangeCH1 = New System.Windows.Forms.Button()
        Me.Lbl_UnitCH1 = New System.Windows.Forms.Label()
        Me.Txt_OffsetCH1 = New System.Windows.Forms.TextBox()
        Me.Chk_InvertCH1 = New System.Windows.Forms.CheckBox()
        Me.Lbl_CH2 = New System.Windows.Forms.Label()
        Me.Txt_SignalOnCH2 = New System.Windows.Forms.TextBox()
        Me.Btn_CH2_Color = New System.Windows.Forms.Button()
        Me.Btn_DiminuerRangeCH2 = New System.Windows.Forms.Button()
        Me.Txt_RangeCH2 = New System.Windows.Forms.TextBox()
        Me.Btn_AugmenterRangeCH2 = New System.Windows.Forms.Button()
        Me.Lbl_UnitCH2 = New System.Windows.Forms.Label()
        Me.Txt_OffsetCH2 = New System.Windows.Forms.TextBox()
        Me.Chk_InvertCH2 = New System.Windows.Forms.CheckBox()
        Me.Lbl_CH3 = New System.Windows.Forms.Label()
        Me.Txt_SignalOnCH3 = New System.Windows.Forms.TextBox()
        Me.Btn_CH3_Color = New System.Windows.Forms.Button()
        Me.Btn_DiminuerRangeCH3 = New System.Windows.Forms.Button()
        Me.Txt_RangeCH3 = New System.Windows.Forms.TextBox()
        Me.Btn_AugmenterRangeCH3 = New System.Windows.Forms.Button()
        Me.Lbl_UnitCH3 = New System.Windows.Forms.Label()
        Me.Txt_OffsetCH3 = New System.Windows.Forms.TextBox()
        Me.Chk_InvertCH3 = New System.Windows.Forms.CheckBox()
        Me.Lbl_CH4 = New System.Windows.Forms.Label()
        Me.Txt_SignalOnCH4 = New System.Windows.Forms.TextBox()
        Me.Btn_CH4_Color = New System.Windows.Forms.Button()
        Me.Btn_DiminuerRangeCH4 = New System.Windows.Forms.Button()
        Me.Txt_RangeCH4 = New System.Windows.Forms.TextBox()
        Me.Btn_AugmenterRangeCH4 = New System.Windows.Forms.Button()
        Me.Lbl_UnitCH4 = New System.Windows.Forms.Label()
        Me.Txt_OffsetCH4 = New System.Windows.Forms.TextBox()
        Me.Chk_InvertCH4 = New System.Windows.Forms.CheckBox()
        Me.Lbl_CH5 = New System.Windows.Forms.Label()
        Me.Txt_SignalOnCH5 = New System.Windows.Forms.TextBox()
        Me.Btn_CH5_Color = New System.Windows.Forms.Button()
        Me.Btn_DiminuerRangeCH5 = New System.Windows.Forms.Button()
        Me.Txt_RangeCH5 = New System.Windows.Forms.TextBox()
        Me.Btn_AugmenterRangeCH5 = New System.Windows.Forms.Button()
        Me.Lbl_UnitCH5 = New System.Windows.Forms.Label()
        Me.Txt_OffsetCH5 = New System.Windows.Forms.TextBox()
        Me.Chk_InvertCH5 = New System.Windows.Forms.CheckBox()
        Me.Lbl_CH6 = New System.Windows.Forms.Label()
        Me.Txt_SignalOnCH6 = New System.Windows.Forms.TextBox()
        Me.Btn_CH6_Color = New System.Windows.Forms.Button()
        Me.Btn_DiminuerRangeCH6 = New System.Windows.Forms.Button()
        Me.Txt_RangeCH6 = New System.Windows.Forms.TextBox()
        Me.Btn_AugmenterRangeCH6 = New System.Windows.Forms.Button()
        Me.Lbl_UnitCH6 = New System.Windows.Forms.Label()
        Me.Txt_OffsetCH6 = New System.Windows.Forms.TextBox()
        Me.Chk_InvertCH6 = New System.Windows.Forms.CheckBox()
        Me.Lbl_CH7 = New System.Windows.Forms.Label()
        Me.Txt_SignalOnCH7 = New System.Windows.Forms.TextBox()
        Me.Btn_CH7_Color = New System.Windows.Forms.Button()
        Me.Btn_DiminuerRangeCH7 = New System.Windows.Forms.Button()
        Me.Txt_RangeCH7 = New System.Windows.Forms.TextBox()
        Me.Btn_AugmenterRangeCH7 = New System.Windows.Forms.Button()
        Me.Lbl_UnitCH7 = New System.Windows.Forms.Label()
        Me.Txt_OffsetCH7 = New System.Windows.Forms.TextBox()
        Me.Chk_InvertCH7 = New System.Windows.Forms.CheckBox()
        Me.Lbl_CH8 = New System.Windows.Forms.Label()
        Me.Txt_SignalOnCH8 = New System.Windows.Forms.TextBox()
        Me.Btn_CH8_Color = New System.Windows.Forms.Button()
        Me.Btn_DiminuerRangeCH8 = New System.Windows.Forms.Button()
        Me.Txt_RangeCH8 = New System.Windows.Forms.TextBox()
        Me.Btn_AugmenterRangeCH8 = New System.Windows.Forms.Button()
        Me.Lbl_UnitCH8 = New System.Windows.Forms.Label()
        Me.Txt_OffsetCH8 = New System.Windows.Forms.TextBox()
        Me.Chk_InvertCH8 = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabTimeBase = New System.Windows.Forms.TabPage()
        Me.TabMeasure = New System.Windows.Forms.TabPage()
        Me.TabDisplay = New System.Windows.Forms.TabPage()
        Me.TabSettings = New System.Windows.Forms.TabPage()
        Me.TabFiles = New System.Windows.Forms.TabPage()
        Me.TabPrint = New System.Windows.Forms.TabPage()
        Me.TabInfo = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Btn_Start = New System.Windows.Forms.Button()
        Me.Btn_Stop = New System.Windows.Forms.Button()
        Me.Btn_Refresh = New System.Windows.Forms.Button()
        Me.Btn_StopRefresh = New System.Windows.Forms.Button()
        Me.Lbl_TimeBaseLegend1 = New System.Windows.Forms.Label()
        Me.Cbo_TimeBase = New System.Windows.Forms.ComboBox()
        Me.Lbl_TimeBaseLegend2 = New System.Windows.Forms.Label()
        Me.Lbl_TimeBaseValue = New System.Windows.Forms.Label()
        Me.Lbl_TriggerSource = New System.Windows.Forms.Label()
        Me.Cbo_TriggerSource = New System.Windows.Forms.ComboBox()
        Me.Lbl_TriggeType = New System.Windows.Forms.Label()
        Me.Cbo_TriggerType = New System.Windows.Forms.ComboBox()
        Me.Btn_HelpTrigger = New System.Windows.Forms.Button()
        Me.Lbl_TriggerLevel = New System.Windows.Forms.Label()
        Me.Txt_TriggerLevel = New System.Windows.Forms.TextBox()
        Me.Lbl_TrigLevelUnit = New System.Windows.Forms.Label()
        Me.Lbl_TriggerPosition = New System.Windows.Forms.Label()
        Me.Txt_TriggerPosition = New System.Windows.Forms.TextBox()
        Me.Lbl_TriggerPositionUnit = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask = New System.Windows.Forms.Label()
        Me.Btn_HelpTriggerMask = New System.Windows.Forms.Button()
        Me.Lbl_BitMask15 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask15 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask14 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask14 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask13 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask13 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask12 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask12 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask11 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask11 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask10 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask10 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask9 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask9 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask8 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask8 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask7 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask7 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask6 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask6 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask5 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask5 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask4 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask4 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask3 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask3 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask2 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask2 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask1 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask1 = New System.Windows.Forms.Label()
        Me.Lbl_BitMask0 = New System.Windows.Forms.Label()
        Me.Lbl_LegendMask0 = New System.Windows.Forms.Label()
        Me.GB_TriggerState = New System.Windows.Forms.GroupBox()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Shp_StateCH1 = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.Shp_StateCH2 = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.Shp_StateCH3 = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.Shp_StateCH4 = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.Shp_StateCH5 = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.Shp_StateCH6 = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.Shp_StateCH7 = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.Shp_StateCH8 = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.Lbl_SelectTheMesure = New System.Windows.Forms.Label()
        Me.Lbl_SelectTheChannel = New System.Windows.Forms.Label()
        Me.Cbo_Measure1 = New System.Windows.Forms.ComboBox()
        Me.Lbl_MeasureOn1 = New System.Windows.Forms.Label()
        Me.Cbo_ChannelSelect1 = New System.Windows.Forms.ComboBox()
        Me.Lbl_MeasureEgal1 = New System.Windows.Forms.Label()
        Me.Txt_MeasureValue1 = New System.Windows.Forms.TextBox()
        Me.Lbl_MeasureUnit1 = New System.Windows.Forms.Label()
        Me.Cbo_Measure2 = New System.Windows.Forms.ComboBox()
        Me.Lbl_MeasureOn2 = New System.Windows.Forms.Label()
        Me.Cbo_ChannelSelect2 = New System.Windows.Forms.ComboBox()
        Me.Lbl_MeasureEgal2 = New System.Windows.Forms.Label()
        Me.Txt_MeasureValue2 = New System.Windows.Forms.TextBox()
        Me.Lbl_MeasureUnit2 = New System.Windows.Forms.Label()
        Me.Cbo_Measure3 = New System.Windows.Forms.ComboBox()
        Me.Lbl_MeasureOn3 = New System.Windows.Forms.Label()
        Me.Cbo_ChannelSelect3 = New System.Windows.Forms.ComboBox()
        Me.Lbl_MeasureEgal3 = New System.Windows.Forms.Label()
        Me.Txt_MeasureValue3 = New System.Windows.Forms.TextBox()
        Me.Lbl_MeasureUnit3 = New System.Windows.Forms.Label()
        Me.Cbo_Measure4 = New System.Windows.Forms.ComboBox()
        Me.Lbl_MeasureOn4 = New System.Windows.Forms.Label()
        Me.Cbo_ChannelSelect4 = New System.Windows.Forms.ComboBox()
        Me.Lbl_MeasureEgal4 = New System.Windows.Forms.Label()
        Me.Txt_MeasureValue4 = New System.Windows.Forms.TextBox()
        Me.Lbl_MeasureUnit4 = New System.Windows.Forms.Label()
        Me.Lbl_dT = New System.Windows.Forms.Label()
        Me.GB_Display_Color = New System.Windows.Forms.GroupBox()
        Me.Lbl_Display_Background = New System.Windows.Forms.Label()
        Me.Btn_ScreenColor = New System.Windows.Forms.Button()
        Me.Lbl_Display_Grid = New System.Windows.Forms.Label()
        Me.Btn_GridColor = New System.Windows.Forms.Button()
        Me.GB_Display_Grid = New System.Windows.Forms.GroupBox()
        Me.Chk_HorizontalGrid = New System.Windows.Forms.CheckBox()
        Me.Chk_VerticalGrid = New System.Windows.Forms.CheckBox()
        Me.Chk_Origin = New System.Windows.Forms.CheckBox()
        Me.GB_Display_Thickness = New System.Windows.Forms.GroupBox()
        Me.Opt_Thickness1 = New System.Windows.Forms.RadioButton()
        Me.Opt_Thickness2 = New System.Windows.Forms.RadioButton()
        Me.Opt_Thickness3 = New System.Windows.Forms.RadioButton()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.GP_Display_Points = New System.Windows.Forms.GroupBox()
        Me.Opt_Line = New System.Windows.Forms.RadioButton()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Opt_Point = New System.Windows.Forms.RadioButton()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Opt_StepLine = New System.Windows.Forms.RadioButton()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.GB_Display_Mask = New System.Windows.Forms.GroupBox()
        Me.Txt_MasqueCH1 = New System.Windows.Forms.TextBox()
        Me.Btn_ChangeMaskCH1 = New System.Windows.Forms.Button()
        Me.Txt_MasqueCH2 = New System.Windows.Forms.TextBox()
        Me.Btn_ChangeMaskCH2 = New System.Windows.Forms.Button()
        Me.Txt_MasqueCH3 = New System.Windows.Forms.TextBox()
        Me.Btn_ChangeMaskCH3 = New System.Windows.Forms.Button()
        Me.Txt_MasqueCH4 = New System.Windows.Forms.TextBox()
        Me.Btn_ChangeMaskCH4 = New System.Windows.Forms.Button()
        Me.Txt_MasqueCH5 = New System.Windows.Forms.TextBox()
        Me.Btn_ChangeMaskCH5 = New System.Windows.Forms.Button()
        Me.Txt_MasqueCH6 = New System.Windows.Forms.TextBox()
        Me.Btn_ChangeMaskCH6 = New System.Windows.Forms.Button()
        Me.Txt_MasqueCH7 = New System.Windows.Forms.TextBox()
        Me.Btn_ChangeMaskCH7 = New System.Windows.Forms.Button()
        Me.Txt_MasqueCH8 = New System.Windows.Forms.TextBox()
        Me.Btn_ChangeMaskCH8 = New System.Windows.Forms.Button()
        Me.Gb_Communication = New System.Windows.Forms.GroupBox()
        Me.Btn_Connect = New System.Windows.Forms.Button()
        Me.Btn_LoadDevicesConfig = New System.Windows.Forms.Button()
        Me.Gb_Preferences = New System.Windows.Forms.GroupBox()
        Me.Btn_LoadDefaultConfig = New System.Windows.Forms.Button()
        Me.Chk_SplashScreen = New System.Windows.Forms.CheckBox()
        Me.Btn_FichierLog = New System.Windows.Forms.Button()
        Me.Btn_Debug = New System.Windows.Forms.Button()
        Me.Btn_LoadTrace = New System.Windows.Forms.Button()
        Me.Btn_SaveTrace = New System.Windows.Forms.Button()
        Me.Btn_ExportCSVtrace = New System.Windows.Forms.Button()
        Me.Rtb_AdditionalTitleOnPrint = New System.Windows.Forms.RichTextBox()
        Me.Rtb_AdditionalCommentOnPrint = New System.Windows.Forms.RichTextBox()
        Me.Chk_PrintMeasureData = New System.Windows.Forms.CheckBox()
        Me.Btn_PrintToClipboard = New System.Windows.Forms.Button()
        Me.Btn_PrintToPrinter = New System.Windows.Forms.Button()
        Me.GB_Print = New System.Windows.Forms.GroupBox()
        Me.Pic_PrintEcran = New System.Windows.Forms.PictureBox()
        Me.Pic_PrintInfos = New System.Windows.Forms.PictureBox()
        Me.Rtb_Print = New System.Windows.Forms.RichTextBox()
        Me.Rtb_Infos = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.ContextMenuStrip4.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel_QuickMenu.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabTimeBase.SuspendLayout()
        Me.TabMeasure.SuspendLayout()
        Me.TabDisplay.SuspendLayout()
        Me.TabSettings.SuspendLayout()
        Me.TabFiles.SuspendLayout()
        Me.TabPrint.SuspendLayout()
        Me.TabInfo.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GB_TriggerState.SuspendLayout()
        Me.GB_Display_Color.SuspendLayout()
        Me.GB_Display_Grid.SuspendLayout()
        Me.GB_Display_Thickness.SuspendLayout()
        Me.GP_Display_Points.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB_Display_Mask.SuspendLayout()
        Me.Gb_Communication.SuspendLayout()
        Me.Gb_Preferences.SuspendLayout()
        Me.GB_Print.SuspendLayout()
        CType(Me.Pic_PrintEcran, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_PrintInfos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS1_ZoomIn, Me.CMS1_ZoomOut, Me.CMS1_ViewAll, Me.CMS1_ZoomXonly, Me.CMS1_AdjustTheRange, Me.CMS1_AutoOffset, Me.CMS1_ResetCursors})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(181, 158)
        '
        'CMS1_ZoomIn
        '
        Me.CMS1_ZoomIn.Name = "CMS1_ZoomIn"
        Me.CMS1_ZoomIn.Size = New System.Drawing.Size(162, 22)
        Me.CMS1_ZoomIn.Text = "Zoom in"
        '
        'CMS1_ZoomOut
        '
        Me.CMS1_ZoomOut.Name = "CMS1_ZoomOut"
        Me.CMS1_ZoomOut.Size = New System.Drawing.Size(162, 22)
        Me.CMS1_ZoomOut.Text = "Zoom out"
        '
        'CMS1_ViewAll
        '
        Me.CMS1_ViewAll.Name = "CMS1_ViewAll"
        Me.CMS1_ViewAll.Size = New System.Drawing.Size(162, 22)
        Me.CMS1_ViewAll.Text = "View all"
        '
        'CMS1_ZoomXonly
        '
        Me.CMS1_ZoomXonly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CMS1_ZoomXonly.Checked = True
        Me.CMS1_ZoomXonly.Name = "CMS1_ZoomXonly"
        Me.CMS1_ZoomXonly.Size = New System.Drawing.Size(162, 22)
        Me.CMS1_ZoomXonly.Text = "Zoom X only"
        '
        'CMS1_AdjustTheRange
        '
        Me.CMS1_AdjustTheRange.Name = "CMS1_AdjustTheRange"
        Me.CMS1_AdjustTheRange.Size = New System.Drawing.Size(162, 22)
        Me.CMS1_AdjustTheRange.Text = "Adjust the range"
        '
        'CMS1_AutoOffset
        '
        Me.CMS1_AutoOffset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS1_AutoOffsetCH1, Me.CMS1_AutoOffsetCH2, Me.CMS1_AutoOffsetCH3, Me.CMS1_AutoOffsetCH4, Me.CMS1_AutoOffsetCH5, Me.CMS1_AutoOffsetCH6, Me.CMS1_AutoOffsetCH7, Me.CMS1_AutoOffsetCH8})
        Me.CMS1_AutoOffset.Name = "CMS1_AutoOffset"
        Me.CMS1_AutoOffset.Size = New System.Drawing.Size(162, 22)
        Me.CMS1_AutoOffset.Text = "Auto offset"
        '
        'CMS1_AutoOffsetCH1
        '
        Me.CMS1_AutoOffsetCH1.Name = "CMS1_AutoOffsetCH1"
        Me.CMS1_AutoOffsetCH1.Size = New System.Drawing.Size(100, 22)
        Me.CMS1_AutoOffsetCH1.Text = "CH1"
        '
        'CMS1_AutoOffsetCH2
        '
        Me.CMS1_AutoOffsetCH2.Name = "CMS1_AutoOffsetCH2"
        Me.CMS1_AutoOffsetCH2.Size = New System.Drawing.Size(100, 22)
        Me.CMS1_AutoOffsetCH2.Text = "CH2"
        '
        'CMS1_AutoOffsetCH3
        '
        Me.CMS1_AutoOffsetCH3.Name = "CMS1_AutoOffsetCH3"
        Me.CMS1_AutoOffsetCH3.Size = New System.Drawing.Size(100, 22)
        Me.CMS1_AutoOffsetCH3.Text = "CH3"
        '
        'CMS1_AutoOffsetCH4
        '
        Me.CMS1_AutoOffsetCH4.Name = "CMS1_AutoOffsetCH4"
        Me.CMS1_AutoOffsetCH4.Size = New System.Drawing.Size(100, 22)
        Me.CMS1_AutoOffsetCH4.Text = "CH4"
        '
        'CMS1_AutoOffsetCH5
        '
        Me.CMS1_AutoOffsetCH5.Name = "CMS1_AutoOffsetCH5"
        Me.CMS1_AutoOffsetCH5.Size = New System.Drawing.Size(100, 22)
        Me.CMS1_AutoOffsetCH5.Text = "CH5"
        '
        'CMS1_AutoOffsetCH6
        '
        Me.CMS1_AutoOffsetCH6.Name = "CMS1_AutoOffsetCH6"
        Me.CMS1_AutoOffsetCH6.Size = New System.Drawing.Size(100, 22)
        Me.CMS1_AutoOffsetCH6.Text = "CH6"
        '
        'CMS1_AutoOffsetCH7
        '
        Me.CMS1_AutoOffsetCH7.Name = "CMS1_AutoOffsetCH7"
        Me.CMS1_AutoOffsetCH7.Size = New System.Drawing.Size(100, 22)
        Me.CMS1_AutoOffsetCH7.Text = "CH7"
        '
        'CMS1_AutoOffsetCH8
        '
        Me.CMS1_AutoOffsetCH8.Name = "CMS1_AutoOffsetCH8"
        Me.CMS1_AutoOffsetCH8.Size = New System.Drawing.Size(100, 22)
        Me.CMS1_AutoOffsetCH8.Text = "CH8"
        '
        'CMS1_ResetCursors
        '
        Me.CMS1_ResetCursors.Name = "CMS1_ResetCursors"
        Me.CMS1_ResetCursors.Size = New System.Drawing.Size(162, 22)
        Me.CMS1_ResetCursors.Text = "Reset the cursors"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS2_Left, Me.CMS2_Right, Me.CMS2_Up, Me.CMS2_Down})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(138, 92)
        '
        'CMS2_Left
        '
        Me.CMS2_Left.Name = "CMS2_Left"
        Me.CMS2_Left.Size = New System.Drawing.Size(119, 22)
        Me.CMS2_Left.Text = "Move left"
        '
        'CMS2_Right
        '
        Me.CMS2_Right.Name = "CMS2_Right"
        Me.CMS2_Right.Size = New System.Drawing.Size(119, 22)
        Me.CMS2_Right.Text = "Move right"
        '
        'CMS2_Up
        '
        Me.CMS2_Up.Name = "CMS2_Up"
        Me.CMS2_Up.Size = New System.Drawing.Size(119, 22)
        Me.CMS2_Up.Text = "Move up"
        '
        'CMS2_Down
        '
        Me.CMS2_Down.Name = "CMS2_Down"
        Me.CMS2_Down.Size = New System.Drawing.Size(119, 22)
        Me.CMS2_Down.Text = "Move down"
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS3_AddAnnotation, Me.CMS3_RemoveAnnotation, Me.CMS3_ClearAllAnnotations})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip3"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(197, 70)
        '
        'CMS3_AddAnnotation
        '
        Me.CMS3_AddAnnotation.Name = "CMS3_AddAnnotation"
        Me.CMS3_AddAnnotation.Size = New System.Drawing.Size(178, 22)
        Me.CMS3_AddAnnotation.Text = "Add an annotation"
        '
        'CMS3_RemoveAnnotation
        '
        Me.CMS3_RemoveAnnotation.Name = "CMS3_RemoveAnnotation"
        Me.CMS3_RemoveAnnotation.Size = New System.Drawing.Size(178, 22)
        Me.CMS3_RemoveAnnotation.Text = "Remove the annotation"
        '
        'CMS3_ClearAllAnnotations
        '
        Me.CMS3_ClearAllAnnotations.Name = "CMS3_ClearAllAnnotations"
        Me.CMS3_ClearAllAnnotations.Size = New System.Drawing.Size(178, 22)
        Me.CMS3_ClearAllAnnotations.Text = "Clear all annotations"
        '
        'ContextMenuStrip4
        '
        Me.ContextMenuStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS4_SetThisChannelToOff, Me.CMS4_SetAllChannelsToOff})
        Me.ContextMenuStrip4.Name = "ContextMenuStrip4"
        Me.ContextMenuStrip4.Size = New System.Drawing.Size(203, 48)
        '
        'CMS4_SetThisChannelToOff
        '
        Me.CMS4_SetThisChannelToOff.Name = "CMS4_SetThisChannelToOff"
        Me.CMS4_SetThisChannelToOff.Size = New System.Drawing.Size(184, 22)
        Me.CMS4_SetThisChannelToOff.Text = "Set this channel to Off"
        '
        'CMS4_SetAllChannelsToOff
        '
        Me.CMS4_SetAllChannelsToOff.Name = "CMS4_SetAllChannelsToOff"
        Me.CMS4_SetAllChannelsToOff.Size = New System.Drawing.Size(184, 22)
        Me.CMS4_SetAllChannelsToOff.Text = "Set all channels to Off"
        '
        'ColorDialog1
        '
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SaveFileDialog1
        '
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Visible = False
        '
        'TimAffichage
        '
        Me.TimAffichage.Interval = 500
        '
        'TimTrigger
        '
        Me.TimTrigger.Interval = 200
        '
        'TimNotifications
        '
        Me.TimNotifications.Enabled = True
        Me.TimNotifications.Interval = 100
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.Toolstrip_ConnectionStatus, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 672)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(911, 22)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(644, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.Text = "Ready"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Toolstrip_ConnectionStatus
        '
        Me.Toolstrip_ConnectionStatus.Name = "Toolstrip_ConnectionStatus"
        Me.Toolstrip_ConnectionStatus.Size = New System.Drawing.Size(82, 17)
        Me.Toolstrip_ConnectionStatus.Text = "Not connected"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(150, 16)
        '
        'Panel_QuickMenu
        '
        Me.Panel_QuickMenu.Controls.Add(Me.Btn_QuickZoom)
        Me.Panel_QuickMenu.Controls.Add(Me.Lbl_UnderlineQuickZoom)
        Me.Panel_QuickMenu.Controls.Add(Me.Btn_QuickSelect)
        Me.Panel_QuickMenu.Controls.Add(Me.Lbl_UnderlineQuickSelect)
        Me.Panel_QuickMenu.Controls.Add(Me.Btn_QuickDisplacement)
        Me.Panel_QuickMenu.Controls.Add(Me.Lbl_UnderlineQuickSizeAll)
        Me.Panel_QuickMenu.Location = New System.Drawing.Point(3, 3)
        Me.Panel_QuickMenu.Name = "Panel_QuickMenu"
        Me.Panel_QuickMenu.Size = New System.Drawing.Size(195, 31)
        Me.Panel_QuickMenu.TabIndex = 0
        '
        'Btn_QuickZoom
        '
        Me.Btn_QuickZoom.Location = New System.Drawing.Point(3, 2)
        Me.Btn_QuickZoom.Name = "Btn_QuickZoom"
        Me.Btn_QuickZoom.Size = New System.Drawing.Size(60, 23)
        Me.Btn_QuickZoom.TabIndex = 0
        Me.Btn_QuickZoom.Text = "Zoom"
        Me.Btn_QuickZoom.UseVisualStyleBackColor = True
        '
        'Lbl_UnderlineQuickZoom
        '
        Me.Lbl_UnderlineQuickZoom.BackColor = System.Drawing.Color.DodgerBlue
        Me.Lbl_UnderlineQuickZoom.Location = New System.Drawing.Point(3, 26)
        Me.Lbl_UnderlineQuickZoom.Name = "Lbl_UnderlineQuickZoom"
        Me.Lbl_UnderlineQuickZoom.Size = New System.Drawing.Size(60, 3)
        Me.Lbl_UnderlineQuickZoom.TabIndex = 3
        Me.Lbl_UnderlineQuickZoom.Visible = False
        '
        'Btn_QuickSelect
        '
        Me.Btn_QuickSelect.Location = New System.Drawing.Point(66, 2)
        Me.Btn_QuickSelect.Name = "Btn_QuickSelect"
        Me.Btn_QuickSelect.Size = New System.Drawing.Size(60, 23)
        Me.Btn_QuickSelect.TabIndex = 1
        Me.Btn_QuickSelect.Text = "Select"
        Me.Btn_QuickSelect.UseVisualStyleBackColor = True
        '
        'Lbl_UnderlineQuickSelect
        '
        Me.Lbl_UnderlineQuickSelect.BackColor = System.Drawing.Color.DodgerBlue
        Me.Lbl_UnderlineQuickSelect.Location = New System.Drawing.Point(66, 26)
        Me.Lbl_UnderlineQuickSelect.Name = "Lbl_UnderlineQuickSelect"
        Me.Lbl_UnderlineQuickSelect.Size = New System.Drawing.Size(60, 3)
        Me.Lbl_UnderlineQuickSelect.TabIndex = 4
        Me.Lbl_UnderlineQuickSelect.Visible = False
        '
        'Btn_QuickDisplacement
        '
        Me.Btn_QuickDisplacement.Location = New System.Drawing.Point(129, 2)
        Me.Btn_QuickDisplacement.Name = "Btn_QuickDisplacement"
        Me.Btn_QuickDisplacement.Size = New System.Drawing.Size(60, 23)
        Me.Btn_QuickDisplacement.TabIndex = 2
        Me.Btn_QuickDisplacement.Text = "Move"
        Me.Btn_QuickDisplacement.UseVisualStyleBackColor = True
        '
        'Lbl_UnderlineQuickSizeAll
        '
        Me.Lbl_UnderlineQuickSizeAll.BackColor = System.Drawing.Color.DodgerBlue
        Me.Lbl_UnderlineQuickSizeAll.Location = New System.Drawing.Point(129, 26)
        Me.Lbl_UnderlineQuickSizeAll.Name = "Lbl_UnderlineQuickSizeAll"
        Me.Lbl_UnderlineQuickSizeAll.Size = New System.Drawing.Size(60, 3)
        Me.Lbl_UnderlineQuickSizeAll.TabIndex = 5
        Me.Lbl_UnderlineQuickSizeAll.Visible = False
        '
        'Chart1
        '
        ChartArea1.AxisX.Interval = 500.0R
        ChartArea1.AxisX.LabelStyle.Enabled = False
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.Color.DimGray
        ChartArea1.AxisX.Maximum = 5000.0R
        ChartArea1.AxisX.Minimum = 0.0R
        ChartArea1.AxisY.Interval = 500.0R
        ChartArea1.AxisY.LabelStyle.Enabled = False
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.Color.DimGray
        ChartArea1.AxisY.Maximum = 5000.0R
        ChartArea1.AxisY.Minimum = 0.0R
        ChartArea1.BackColor = System.Drawing.Color.White
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Me.Chart1.Controls.Add(Me.Lbl_TrigPosX)
        Me.Chart1.Controls.Add(Me.Lbl_TrigPosY)
        Me.Chart1.Controls.Add(Me.Lbl_ColoredTrigPosY)
        Me.Chart1.Controls.Add(Me.Lbl_ChannelTrigValue)
        Me.Chart1.Controls.Add(Me.Lbl_CursorT1)
        Me.Chart1.Controls.Add(Me.Lbl_CursorT2)
        Me.Chart1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Chart1.Location = New System.Drawing.Point(3, 36)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Size = New System.Drawing.Size(541, 410)
        Me.Chart1.TabIndex = 1
        Me.Chart1.Text = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Color = System.Drawing.Color.Fuchsia
        Series1.Name = "Channel_1"
        Me.Chart1.Series.Add(Series1)
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series2.Color = System.Drawing.Color.Green
        Series2.Name = "Channel_2"
        Me.Chart1.Series.Add(Series2)
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series3.Color = System.Drawing.Color.Navy
        Series3.Name = "Channel_3"
        Me.Chart1.Series.Add(Series3)
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series4.Color = System.Drawing.Color.Blue
        Series4.Name = "Channel_4"
        Me.Chart1.Series.Add(Series4)
        Series5.ChartArea = "ChartArea1"
        Series5.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series5.Color = System.Drawing.Color.Purple
        Series5.Name = "Channel_5"
        Me.Chart1.Series.Add(Series5)
        Series6.ChartArea = "ChartArea1"
        Series6.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series6.Color = System.Drawing.Color.MediumTurquoise
        Series6.Name = "Channel_6"
        Me.Chart1.Series.Add(Series6)
        Series7.ChartArea = "ChartArea1"
        Series7.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series7.Color = System.Drawing.Color.Coral
        Series7.Name = "Channel_7"
        Me.Chart1.Series.Add(Series7)
        Series8.ChartArea = "ChartArea1"
        Series8.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series8.Color = System.Drawing.Color.Olive
        Series8.Name = "Channel_8"
        Me.Chart1.Series.Add(Series8)
        Series9.ChartArea = "ChartArea1"
        Series9.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series9.Color = System.Drawing.Color.Red
        Series9.Name = "CursorT1"
        Me.Chart1.Series.Add(Series9)
        Series10.ChartArea = "ChartArea1"
        Series10.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series10.Color = System.Drawing.Color.Red
        Series10.Name = "CursorT2"
        Me.Chart1.Series.Add(Series10)
        Series11.ChartArea = "ChartArea1"
        Series11.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series11.Color = System.Drawing.Color.DimGray
        Series11.Name = "X_Origin"
        Me.Chart1.Series.Add(Series11)
        Series12.ChartArea = "ChartArea1"
        Series12.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series12.Color = System.Drawing.Color.DimGray
        Series12.Name = "Y_Origin"
        Me.Chart1.Series.Add(Series12)
        Series13.ChartArea = "ChartArea1"
        Series13.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series13.Color = System.Drawing.Color.Red
        Series13.Name = "TrigLevel"
        Me.Chart1.Series.Add(Series13)
        Series14.ChartArea = "ChartArea1"
        Series14.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series14.Color = System.Drawing.Color.Red
        Series14.Name = "TrigDelay"
        Me.Chart1.Series.Add(Series14)
        '
        'Lbl_TrigPosX
        '
        Me.Lbl_TrigPosX.BackColor = System.Drawing.Color.White
        Me.Lbl_TrigPosX.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.Lbl_TrigPosX.ForeColor = System.Drawing.Color.Red
        Me.Lbl_TrigPosX.Location = New System.Drawing.Point(264, 0)
        Me.Lbl_TrigPosX.Name = "Lbl_TrigPosX"
        Me.Lbl_TrigPosX.Size = New System.Drawing.Size(14, 14)
        Me.Lbl_TrigPosX.TabIndex = 0
        Me.Lbl_TrigPosX.Text = "T"
        Me.Lbl_TrigPosX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_TrigPosY
        '
        Me.Lbl_TrigPosY.BackColor = System.Drawing.Color.White
        Me.Lbl_TrigPosY.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.Lbl_TrigPosY.ForeColor = System.Drawing.Color.Red
        Me.Lbl_TrigPosY.Location = New System.Drawing.Point(0, 198)
        Me.Lbl_TrigPosY.Name = "Lbl_TrigPosY"
        Me.Lbl_TrigPosY.Size = New System.Drawing.Size(12, 14)
        Me.Lbl_TrigPosY.TabIndex = 1
        Me.Lbl_TrigPosY.Text = "T"
        Me.Lbl_TrigPosY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_ColoredTrigPosY
        '
        Me.Lbl_ColoredTrigPosY.BackColor = System.Drawing.Color.Red
        Me.Lbl_ColoredTrigPosY.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.Lbl_ColoredTrigPosY.Location = New System.Drawing.Point(12, 201)
        Me.Lbl_ColoredTrigPosY.Name = "Lbl_ColoredTrigPosY"
        Me.Lbl_ColoredTrigPosY.Size = New System.Drawing.Size(8, 8)
        Me.Lbl_ColoredTrigPosY.TabIndex = 2
        '
        'Lbl_ChannelTrigValue
        '
        Me.Lbl_ChannelTrigValue.AutoSize = True
        Me.Lbl_ChannelTrigValue.BackColor = System.Drawing.Color.White
        Me.Lbl_ChannelTrigValue.Location = New System.Drawing.Point(20, 198)
        Me.Lbl_ChannelTrigValue.Name = "Lbl_ChannelTrigValue"
        Me.Lbl_ChannelTrigValue.Size = New System.Drawing.Size(43, 13)
        Me.Lbl_ChannelTrigValue.TabIndex = 3
        Me.Lbl_ChannelTrigValue.Text = "-- CH1="
        Me.Lbl_ChannelTrigValue.Visible = False
        '
        'Lbl_CursorT1
        '
        Me.Lbl_CursorT1.AutoSize = True
        Me.Lbl_CursorT1.BackColor = System.Drawing.Color.White
        Me.Lbl_CursorT1.ForeColor = System.Drawing.Color.Red
        Me.Lbl_CursorT1.Location = New System.Drawing.Point(100, 395)
        Me.Lbl_CursorT1.Name = "Lbl_CursorT1"
        Me.Lbl_CursorT1.Size = New System.Drawing.Size(20, 13)
        Me.Lbl_CursorT1.TabIndex = 4
        Me.Lbl_CursorT1.Text = "T1"
        Me.Lbl_CursorT1.Visible = False
        '
        'Lbl_CursorT2
        '
        Me.Lbl_CursorT2.AutoSize = True
        Me.Lbl_CursorT2.BackColor = System.Drawing.Color.White
        Me.Lbl_CursorT2.ForeColor = System.Drawing.Color.Red
        Me.Lbl_CursorT2.Location = New System.Drawing.Point(200, 395)
        Me.Lbl_CursorT2.Name = "Lbl_CursorT2"
        Me.Lbl_CursorT2.Size = New System.Drawing.Size(20, 13)
        Me.Lbl_CursorT2.TabIndex = 5
        Me.Lbl_CursorT2.Text = "T2"
        Me.Lbl_CursorT2.Visible = False
        '
        'Btn_StartAutorange
        '
        Me.Btn_StartAutorange.Location = New System.Drawing.Point(204, 5)
        Me.Btn_StartAutorange.Name = "Btn_StartAutorange"
        Me.Btn_StartAutorange.Size = New System.Drawing.Size(90, 25)
        Me.Btn_StartAutorange.TabIndex = 5
        Me.Btn_StartAutorange.Text = "Autorange"
        Me.Btn_StartAutorange.UseVisualStyleBackColor = True
        '
        'Btn_ResetOffsets
        '
        Me.Btn_ResetOffsets.Location = New System.Drawing.Point(298, 5)
        Me.Btn_ResetOffsets.Name = "Btn_ResetOffsets"
        Me.Btn_ResetOffsets.Size = New System.Drawing.Size(90, 25)
        Me.Btn_ResetOffsets.TabIndex = 6
        Me.Btn_ResetOffsets.Text = "Reset offsets"
        Me.Btn_ResetOffsets.UseVisualStyleBackColor = True
        '
        'Btn_StartAutora
        '
        Me.Btn_StartAutora.Location = New System.Drawing.Point(204, 5)
        Me.Btn_StartAutora.Name = "Btn_StartAutora"
        Me.Btn_StartAutora.Size = New System.Drawing.Size(90, 25)
        Me.Btn_StartAutora.TabIndex = 7
        Me.Btn_StartAutora.Text = "Autorange"
        Me.Btn_StartAutora.UseVisualStyleBackColor = True
        Me.Btn_StartAutora.Visible = False
        '
        'Btn_ResetOff
        '
        Me.Btn_ResetOff.Location = New System.Drawing.Point(298, 5)
        Me.Btn_ResetOff.Name = "Btn_ResetOff"
        Me.Btn_ResetOff.Size = New System.Drawing.Size(90, 25)
        Me.Btn_ResetOff.TabIndex = 8
        Me.Btn_ResetOff.Text = "Reset offsets"
        Me.Btn_ResetOff.UseVisualStyleBackColor = True
        Me.Btn_ResetOff.Visible = False
        '
        'Btn_SetRangeToDefa
        '
        Me.Btn_SetRangeToDefa.Location = New System.Drawing.Point(204, 5)
        Me.Btn_SetRangeToDefa.Name = "Btn_SetRangeToDefa"
        Me.Btn_SetRangeToDefa.Size = New System.Drawing.Size(90, 25)
        Me.Btn_SetRangeToDefa.TabIndex = 9
        Me.Btn_SetRangeToDefa.Text = "Default ranges"
        Me.Btn_SetRangeToDefa.UseVisualStyleBackColor = True
        Me.Btn_SetRangeToDefa.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Lbl_CH1)
        Me.GroupBox1.Controls.Add(Me.Txt_SignalOnCH1)
        Me.GroupBox1.Controls.Add(Me.Btn_CH1_Color)
        Me.GroupBox1.Controls.Add(Me.Btn_DiminuerRangeCH1)
        Me.GroupBox1.Controls.Add(Me.Txt_RangeCH1)
        Me.GroupBox1.Controls.Add(Me.Btn_AugmenterRangeCH1)
        Me.GroupBox1.Controls.Add(Me.Lbl_UnitCH1)
        Me.GroupBox1.Controls.Add(Me.Txt_OffsetCH1)
        Me.GroupBox1.Controls.Add(Me.Chk_InvertCH1)
        Me.GroupBox1.Controls.Add(Me.Lbl_CH2)
        Me.GroupBox1.Controls.Add(Me.Txt_SignalOnCH2)
        Me.GroupBox1.Controls.Add(Me.Btn_CH2_Color)
        Me.GroupBox1.Controls.Add(Me.Btn_DiminuerRangeCH2)
        Me.GroupBox1.Controls.Add(Me.Txt_RangeCH2)
        Me.GroupBox1.Controls.Add(Me.Btn_AugmenterRangeCH2)
        Me.GroupBox1.Controls.Add(Me.Lbl_UnitCH2)
        Me.GroupBox1.Controls.Add(Me.Txt_OffsetCH2)
        Me.GroupBox1.Controls.Add(Me.Chk_InvertCH2)
        Me.GroupBox1.Controls.Add(Me.Lbl_CH3)
        Me.GroupBox1.Controls.Add(Me.Txt_SignalOnCH3)
        Me.GroupBox1.Controls.Add(Me.Btn_CH3_Color)
        Me.GroupBox1.Controls.Add(Me.Btn_DiminuerRangeCH3)
        Me.GroupBox1.Controls.Add(Me.Txt_RangeCH3)
        Me.GroupBox1.Controls.Add(Me.Btn_AugmenterRangeCH3)
        Me.GroupBox1.Controls.Add(Me.Lbl_UnitCH3)
        Me.GroupBox1.Controls.Add(Me.Txt_OffsetCH3)
        Me.GroupBox1.Controls.Add(Me.Chk_InvertCH3)
        Me.GroupBox1.Controls.Add(Me.Lbl_CH4)
        Me.GroupBox1.Controls.Add(Me.Txt_SignalOnCH4)
        Me.GroupBox1.Controls.Add(Me.Btn_CH4_Color)
        Me.GroupBox1.Controls.Add(Me.Btn_DiminuerRangeCH4)
        Me.GroupBox1.Controls.Add(Me.Txt_RangeCH4)
        Me.GroupBox1.Controls.Add(Me.Btn_AugmenterRangeCH4)
        Me.GroupBox1.Controls.Add(Me.Lbl_UnitCH4)
        Me.GroupBox1.Controls.Add(Me.Txt_OffsetCH4)
        Me.GroupBox1.Controls.Add(Me.Chk_InvertCH4)
        Me.GroupBox1.Controls.Add(Me.Lbl_CH5)
        Me.GroupBox1.Controls.Add(Me.Txt_SignalOnCH5)
        Me.GroupBox1.Controls.Add(Me.Btn_CH5_Color)
        Me.GroupBox1.Controls.Add(Me.Btn_DiminuerRangeCH5)
        Me.GroupBox1.Controls.Add(Me.Txt_RangeCH5)
        Me.GroupBox1.Controls.Add(Me.Btn_AugmenterRangeCH5)
        Me.GroupBox1.Controls.Add(Me.Lbl_UnitCH5)
        Me.GroupBox1.Controls.Add(Me.Txt_OffsetCH5)
        Me.GroupBox1.Controls.Add(Me.Chk_InvertCH5)
        Me.GroupBox1.Controls.Add(Me.Lbl_CH6)
        Me.GroupBox1.Controls.Add(Me.Txt_SignalOnCH6)
        Me.GroupBox1.Controls.Add(Me.Btn_CH6_Color)
        Me.GroupBox1.Controls.Add(Me.Btn_DiminuerRangeCH6)
        Me.GroupBox1.Controls.Add(Me.Txt_RangeCH6)
        Me.GroupBox1.Controls.Add(Me.Btn_AugmenterRangeCH6)
        Me.GroupBox1.Controls.Add(Me.Lbl_UnitCH6)
        Me.GroupBox1.Controls.Add(Me.Txt_OffsetCH6)
        Me.GroupBox1.Controls.Add(Me.Chk_InvertCH6)
        Me.GroupBox1.Controls.Add(Me.Lbl_CH7)
        Me.GroupBox1.Controls.Add(Me.Txt_SignalOnCH7)
        Me.GroupBox1.Controls.Add(Me.Btn_CH7_Color)
        Me.GroupBox1.Controls.Add(Me.Btn_DiminuerRangeCH7)
        Me.GroupBox1.Controls.Add(Me.Txt_RangeCH7)
        Me.GroupBox1.Controls.Add(Me.Btn_AugmenterRangeCH7)
        Me.GroupBox1.Controls.Add(Me.Lbl_UnitCH7)
        Me.GroupBox1.Controls.Add(Me.Txt_OffsetCH7)
        Me.GroupBox1.Controls.Add(Me.Chk_InvertCH7)
        Me.GroupBox1.Controls.Add(Me.Lbl_CH8)
        Me.GroupBox1.Controls.Add(Me.Txt_SignalOnCH8)
        Me.GroupBox1.Controls.Add(Me.Btn_CH8_Color)
        Me.GroupBox1.Controls.Add(Me.Btn_DiminuerRangeCH8)
        Me.GroupBox1.Controls.Add(Me.Txt_RangeCH8)
        Me.GroupBox1.Controls.Add(Me.Btn_AugmenterRangeCH8)
        Me.GroupBox1.Controls.Add(Me.Lbl_UnitCH8)
        Me.GroupBox1.Controls.Add(Me.Txt_OffsetCH8)
        Me.GroupBox1.Controls.Add(Me.Chk_InvertCH8)
        Me.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBox1.Location = New System.Drawing.Point(3, 452)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(541, 217)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Channels"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(22, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Ch."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(36, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Signal"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(286, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Colour"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(322, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Range"
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(464, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Offset"
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(508, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(28, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Inv."
        '
        'Lbl_CH1
        '
        Me.Lbl_CH1.AutoSize = True
        Me.Lbl_CH1.Location = New System.Drawing.Point(6, 35)
        Me.Lbl_CH1.Name = "Lbl_CH1"
        Me.Lbl_CH1.Size = New System.Drawing.Size(28, 13)
        Me.Lbl_CH1.TabIndex = 6
        Me.Lbl_CH1.Text = "CH1"
        '
        'Txt_SignalOnCH1
        '
        Me.Txt_SignalOnCH1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_SignalOnCH1.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_SignalOnCH1.ContextMenuStrip = Me.ContextMenuStrip4
        Me.Txt_SignalOnCH1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Txt_SignalOnCH1.ForeColor = System.Drawing.Color.Gray
        Me.Txt_SignalOnCH1.Location = New System.Drawing.Point(36, 32)
        Me.Txt_SignalOnCH1.Name = "Txt_SignalOnCH1"
        Me.Txt_SignalOnCH1.ReadOnly = True
        Me.Txt_SignalOnCH1.Size = New System.Drawing.Size(246, 20)
        Me.Txt_SignalOnCH1.TabIndex = 7
        Me.Txt_SignalOnCH1.Text = "--> Click left to select a signal / Click right to set to Off"
        '
        'Btn_CH1_Color
        '
        Me.Btn_CH1_Color.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_CH1_Color.BackColor = System.Drawing.Color.Fuchsia
        Me.Btn_CH1_Color.Location = New System.Drawing.Point(286, 32)
        Me.Btn_CH1_Color.Name = "Btn_CH1_Color"
        Me.Btn_CH1_Color.Size = New System.Drawing.Size(30, 20)
        Me.Btn_CH1_Color.TabIndex = 8
        Me.Btn_CH1_Color.UseVisualStyleBackColor = False
        '
        'Btn_DiminuerRangeCH1
        '
        Me.Btn_DiminuerRangeCH1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_DiminuerRangeCH1.Location = New System.Drawing.Point(322, 32)
        Me.Btn_DiminuerRangeCH1.Name = "Btn_DiminuerRangeCH1"
        Me.Btn_DiminuerRangeCH1.Size = New System.Drawing.Size(20, 20)
        Me.Btn_DiminuerRangeCH1.TabIndex = 9
        Me.Btn_DiminuerRangeCH1.Text = "-"
        Me.Btn_DiminuerRangeCH1.UseVisualStyleBackColor = True
        '
        'Txt_RangeCH1
        '
        Me.Txt_RangeCH1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_RangeCH1.Location = New System.Drawing.Point(344, 32)
        Me.Txt_RangeCH1.Name = "Txt_RangeCH1"
        Me.Txt_RangeCH1.Size = New System.Drawing.Size(50, 20)
        Me.Txt_RangeCH1.TabIndex = 10
        Me.Txt_RangeCH1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_AugmenterRangeCH1
        '
        Me.Btn_AugmenterRangeCH1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_AugmenterRangeCH1.Location = New System.Drawing.Point(396, 32)
        Me.Btn_AugmenterRangeCH1.Name = "Btn_AugmenterRangeCH1"
        Me.Btn_AugmenterRangeCH1.Size = New System.Drawing.Size(20, 20)
        Me.Btn_AugmenterRangeCH1.TabIndex = 11
        Me.Btn_AugmenterRangeCH1.Text = "+"
        Me.Btn_AugmenterRangeCH1.UseVisualStyleBackColor = True
        '
        'Lbl_UnitCH1
        '
        Me.Lbl_UnitCH1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_UnitCH1.Location = New System.Drawing.Point(418, 35)
        Me.Lbl_UnitCH1.Name = "Lbl_UnitCH1"
        Me.Lbl_UnitCH1.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_UnitCH1.TabIndex = 12
        Me.Lbl_UnitCH1.Text = "/div"
        '
        'Txt_OffsetCH1
        '
        Me.Txt_OffsetCH1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_OffsetCH1.Location = New System.Drawing.Point(464, 32)
        Me.Txt_OffsetCH1.Name = "Txt_OffsetCH1"
        Me.Txt_OffsetCH1.Size = New System.Drawing.Size(50, 20)
        Me.Txt_OffsetCH1.TabIndex = 13
        Me.Txt_OffsetCH1.Text = "0"
        Me.Txt_OffsetCH1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Chk_InvertCH1
        '
        Me.Chk_InvertCH1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Chk_InvertCH1.AutoSize = True
        Me.Chk_InvertCH1.Location = New System.Drawing.Point(520, 35)
        Me.Chk_InvertCH1.Name = "Chk_InvertCH1"
        Me.Chk_InvertCH1.Size = New System.Drawing.Size(15, 14)
        Me.Chk_InvertCH1.TabIndex = 14
        Me.Chk_InvertCH1.UseVisualStyleBackColor = True
        '
        'Lbl_CH2
        '
        Me.Lbl_CH2.AutoSize = True
        Me.Lbl_CH2.Location = New System.Drawing.Point(6, 57)
        Me.Lbl_CH2.Name = "Lbl_CH2"
        Me.Lbl_CH2.Size = New System.Drawing.Size(28, 13)
        Me.Lbl_CH2.TabIndex = 15
        Me.Lbl_CH2.Text = "CH2"
        '
        'Txt_SignalOnCH2
        '
        Me.Txt_SignalOnCH2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_SignalOnCH2.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_SignalOnCH2.ContextMenuStrip = Me.ContextMenuStrip4
        Me.Txt_SignalOnCH2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Txt_SignalOnCH2.ForeColor = System.Drawing.Color.Gray
        Me.Txt_SignalOnCH2.Location = New System.Drawing.Point(36, 54)
        Me.Txt_SignalOnCH2.Name = "Txt_SignalOnCH2"
        Me.Txt_SignalOnCH2.ReadOnly = True
        Me.Txt_SignalOnCH2.Size = New System.Drawing.Size(246, 20)
        Me.Txt_SignalOnCH2.TabIndex = 16
        Me.Txt_SignalOnCH2.Text = "--> Click left to select a signal / Click right to set to Off"
        '
        'Btn_CH2_Color
        '
        Me.Btn_CH2_Color.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_CH2_Color.BackColor = System.Drawing.Color.Green
        Me.Btn_CH2_Color.Location = New System.Drawing.Point(286, 54)
        Me.Btn_CH2_Color.Name = "Btn_CH2_Color"
        Me.Btn_CH2_Color.Size = New System.Drawing.Size(30, 20)
        Me.Btn_CH2_Color.TabIndex = 17
        Me.Btn_CH2_Color.UseVisualStyleBackColor = False
        '
        'Btn_DiminuerRangeCH2
        '
        Me.Btn_DiminuerRangeCH2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_DiminuerRangeCH2.Location = New System.Drawing.Point(322, 54)
        Me.Btn_DiminuerRangeCH2.Name = "Btn_DiminuerRangeCH2"
        Me.Btn_DiminuerRangeCH2.Size = New System.Drawing.Size(20, 20)
        Me.Btn_DiminuerRangeCH2.TabIndex = 18
        Me.Btn_DiminuerRangeCH2.Text = "-"
        Me.Btn_DiminuerRangeCH2.UseVisualStyleBackColor = True
        '
        'Txt_RangeCH2
        '
        Me.Txt_RangeCH2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_RangeCH2.Location = New System.Drawing.Point(344, 54)
        Me.Txt_RangeCH2.Name = "Txt_RangeCH2"
        Me.Txt_RangeCH2.Size = New System.Drawing.Size(50, 20)
        Me.Txt_RangeCH2.TabIndex = 19
        Me.Txt_RangeCH2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_AugmenterRangeCH2
        '
        Me.Btn_AugmenterRangeCH2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_AugmenterRangeCH2.Location = New System.Drawing.Point(396, 54)
        Me.Btn_AugmenterRangeCH2.Name = "Btn_AugmenterRangeCH2"
        Me.Btn_AugmenterRangeCH2.Size = New System.Drawing.Size(20, 20)
        Me.Btn_AugmenterRangeCH2.TabIndex = 20
        Me.Btn_AugmenterRangeCH2.Text = "+"
        Me.Btn_AugmenterRangeCH2.UseVisualStyleBackColor = True
        '
        'Lbl_UnitCH2
        '
        Me.Lbl_UnitCH2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_UnitCH2.Location = New System.Drawing.Point(418, 57)
        Me.Lbl_UnitCH2.Name = "Lbl_UnitCH2"
        Me.Lbl_UnitCH2.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_UnitCH2.TabIndex = 21
        Me.Lbl_UnitCH2.Text = "/div"
        '
        'Txt_OffsetCH2
        '
        Me.Txt_OffsetCH2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_OffsetCH2.Location = New System.Drawing.Point(464, 54)
        Me.Txt_OffsetCH2.Name = "Txt_OffsetCH2"
        Me.Txt_OffsetCH2.Size = New System.Drawing.Size(50, 20)
        Me.Txt_OffsetCH2.TabIndex = 22
        Me.Txt_OffsetCH2.Text = "0"
        Me.Txt_OffsetCH2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Chk_InvertCH2
        '
        Me.Chk_InvertCH2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Chk_InvertCH2.AutoSize = True
        Me.Chk_InvertCH2.Location = New System.Drawing.Point(520, 57)
        Me.Chk_InvertCH2.Name = "Chk_InvertCH2"
        Me.Chk_InvertCH2.Size = New System.Drawing.Size(15, 14)
        Me.Chk_InvertCH2.TabIndex = 23
        Me.Chk_InvertCH2.UseVisualStyleBackColor = True
        '
        'Lbl_CH3
        '
        Me.Lbl_CH3.AutoSize = True
        Me.Lbl_CH3.Location = New System.Drawing.Point(6, 79)
        Me.Lbl_CH3.Name = "Lbl_CH3"
        Me.Lbl_CH3.Size = New System.Drawing.Size(28, 13)
        Me.Lbl_CH3.TabIndex = 24
        Me.Lbl_CH3.Text = "CH3"
        '
        'Txt_SignalOnCH3
        '
        Me.Txt_SignalOnCH3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_SignalOnCH3.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_SignalOnCH3.ContextMenuStrip = Me.ContextMenuStrip4
        Me.Txt_SignalOnCH3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Txt_SignalOnCH3.ForeColor = System.Drawing.Color.Gray
        Me.Txt_SignalOnCH3.Location = New System.Drawing.Point(36, 76)
        Me.Txt_SignalOnCH3.Name = "Txt_SignalOnCH3"
        Me.Txt_SignalOnCH3.ReadOnly = True
        Me.Txt_SignalOnCH3.Size = New System.Drawing.Size(246, 20)
        Me.Txt_SignalOnCH3.TabIndex = 25
        Me.Txt_SignalOnCH3.Text = "--> Click left to select a signal / Click right to set to Off"
        '
        'Btn_CH3_Color
        '
        Me.Btn_CH3_Color.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_CH3_Color.BackColor = System.Drawing.Color.Navy
        Me.Btn_CH3_Color.Location = New System.Drawing.Point(286, 76)
        Me.Btn_CH3_Color.Name = "Btn_CH3_Color"
        Me.Btn_CH3_Color.Size = New System.Drawing.Size(30, 20)
        Me.Btn_CH3_Color.TabIndex = 26
        Me.Btn_CH3_Color.UseVisualStyleBackColor = False
        '
        'Btn_DiminuerRangeCH3
        '
        Me.Btn_DiminuerRangeCH3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_DiminuerRangeCH3.Location = New System.Drawing.Point(322, 76)
        Me.Btn_DiminuerRangeCH3.Name = "Btn_DiminuerRangeCH3"
        Me.Btn_DiminuerRangeCH3.Size = New System.Drawing.Size(20, 20)
        Me.Btn_DiminuerRangeCH3.TabIndex = 27
        Me.Btn_DiminuerRangeCH3.Text = "-"
        Me.Btn_DiminuerRangeCH3.UseVisualStyleBackColor = True
        '
        'Txt_RangeCH3
        '
        Me.Txt_RangeCH3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_RangeCH3.Location = New System.Drawing.Point(344, 76)
        Me.Txt_RangeCH3.Name = "Txt_RangeCH3"
        Me.Txt_RangeCH3.Size = New System.Drawing.Size(50, 20)
        Me.Txt_RangeCH3.TabIndex = 28
        Me.Txt_RangeCH3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_AugmenterRangeCH3
        '
        Me.Btn_AugmenterRangeCH3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_AugmenterRangeCH3.Location = New System.Drawing.Point(396, 76)
        Me.Btn_AugmenterRangeCH3.Name = "Btn_AugmenterRangeCH3"
        Me.Btn_AugmenterRangeCH3.Size = New System.Drawing.Size(20, 20)
        Me.Btn_AugmenterRangeCH3.TabIndex = 29
        Me.Btn_AugmenterRangeCH3.Text = "+"
        Me.Btn_AugmenterRangeCH3.UseVisualStyleBackColor = True
        '
        'Lbl_UnitCH3
        '
        Me.Lbl_UnitCH3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_UnitCH3.Location = New System.Drawing.Point(418, 79)
        Me.Lbl_UnitCH3.Name = "Lbl_UnitCH3"
        Me.Lbl_UnitCH3.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_UnitCH3.TabIndex = 30
        Me.Lbl_UnitCH3.Text = "/div"
        '
        'Txt_OffsetCH3
        '
        Me.Txt_OffsetCH3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_OffsetCH3.Location = New System.Drawing.Point(464, 76)
        Me.Txt_OffsetCH3.Name = "Txt_OffsetCH3"
        Me.Txt_OffsetCH3.Size = New System.Drawing.Size(50, 20)
        Me.Txt_OffsetCH3.TabIndex = 31
        Me.Txt_OffsetCH3.Text = "0"
        Me.Txt_OffsetCH3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Chk_InvertCH3
        '
        Me.Chk_InvertCH3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Chk_InvertCH3.AutoSize = True
        Me.Chk_InvertCH3.Location = New System.Drawing.Point(520, 79)
        Me.Chk_InvertCH3.Name = "Chk_InvertCH3"
        Me.Chk_InvertCH3.Size = New System.Drawing.Size(15, 14)
        Me.Chk_InvertCH3.TabIndex = 32
        Me.Chk_InvertCH3.UseVisualStyleBackColor = True
        '
        'Lbl_CH4
        '
        Me.Lbl_CH4.AutoSize = True
        Me.Lbl_CH4.Location = New System.Drawing.Point(6, 101)
        Me.Lbl_CH4.Name = "Lbl_CH4"
        Me.Lbl_CH4.Size = New System.Drawing.Size(28, 13)
        Me.Lbl_CH4.TabIndex = 33
        Me.Lbl_CH4.Text = "CH4"
        '
        'Txt_SignalOnCH4
        '
        Me.Txt_SignalOnCH4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_SignalOnCH4.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_SignalOnCH4.ContextMenuStrip = Me.ContextMenuStrip4
        Me.Txt_SignalOnCH4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Txt_SignalOnCH4.ForeColor = System.Drawing.Color.Gray
        Me.Txt_SignalOnCH4.Location = New System.Drawing.Point(36, 98)
        Me.Txt_SignalOnCH4.Name = "Txt_SignalOnCH4"
        Me.Txt_SignalOnCH4.ReadOnly = True
        Me.Txt_SignalOnCH4.Size = New System.Drawing.Size(246, 20)
        Me.Txt_SignalOnCH4.TabIndex = 34
        Me.Txt_SignalOnCH4.Text = "--> Click left to select a signal / Click right to set to Off"
        '
        'Btn_CH4_Color
        '
        Me.Btn_CH4_Color.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_CH4_Color.BackColor = System.Drawing.Color.Blue
        Me.Btn_CH4_Color.Location = New System.Drawing.Point(286, 98)
        Me.Btn_CH4_Color.Name = "Btn_CH4_Color"
        Me.Btn_CH4_Color.Size = New System.Drawing.Size(30, 20)
        Me.Btn_CH4_Color.TabIndex = 35
        Me.Btn_CH4_Color.UseVisualStyleBackColor = False
        '
        'Btn_DiminuerRangeCH4
        '
        Me.Btn_DiminuerRangeCH4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_DiminuerRangeCH4.Location = New System.Drawing.Point(322, 98)
        Me.Btn_DiminuerRangeCH4.Name = "Btn_DiminuerRangeCH4"
        Me.Btn_DiminuerRangeCH4.Size = New System.Drawing.Size(20, 20)
        Me.Btn_DiminuerRangeCH4.TabIndex = 36
        Me.Btn_DiminuerRangeCH4.Text = "-"
        Me.Btn_DiminuerRangeCH4.UseVisualStyleBackColor = True
        '
        'Txt_RangeCH4
        '
        Me.Txt_RangeCH4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_RangeCH4.Location = New System.Drawing.Point(344, 98)
        Me.Txt_RangeCH4.Name = "Txt_RangeCH4"
        Me.Txt_RangeCH4.Size = New System.Drawing.Size(50, 20)
        Me.Txt_RangeCH4.TabIndex = 37
        Me.Txt_RangeCH4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_AugmenterRangeCH4
        '
        Me.Btn_AugmenterRangeCH4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_AugmenterRangeCH4.Location = New System.Drawing.Point(396, 98)
        Me.Btn_AugmenterRangeCH4.Name = "Btn_AugmenterRangeCH4"
        Me.Btn_AugmenterRangeCH4.Size = New System.Drawing.Size(20, 20)
        Me.Btn_AugmenterRangeCH4.TabIndex = 38
        Me.Btn_AugmenterRangeCH4.Text = "+"
        Me.Btn_AugmenterRangeCH4.UseVisualStyleBackColor = True
        '
        'Lbl_UnitCH4
        '
        Me.Lbl_UnitCH4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_UnitCH4.Location = New System.Drawing.Point(418, 101)
        Me.Lbl_UnitCH4.Name = "Lbl_UnitCH4"
        Me.Lbl_UnitCH4.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_UnitCH4.TabIndex = 39
        Me.Lbl_UnitCH4.Text = "/div"
        '
        'Txt_OffsetCH4
        '
        Me.Txt_OffsetCH4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_OffsetCH4.Location = New System.Drawing.Point(464, 98)
        Me.Txt_OffsetCH4.Name = "Txt_OffsetCH4"
        Me.Txt_OffsetCH4.Size = New System.Drawing.Size(50, 20)
        Me.Txt_OffsetCH4.TabIndex = 40
        Me.Txt_OffsetCH4.Text = "0"
        Me.Txt_OffsetCH4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Chk_InvertCH4
        '
        Me.Chk_InvertCH4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Chk_InvertCH4.AutoSize = True
        Me.Chk_InvertCH4.Location = New System.Drawing.Point(520, 101)
        Me.Chk_InvertCH4.Name = "Chk_InvertCH4"
        Me.Chk_InvertCH4.Size = New System.Drawing.Size(15, 14)
        Me.Chk_InvertCH4.TabIndex = 41
        Me.Chk_InvertCH4.UseVisualStyleBackColor = True
        '
        'Lbl_CH5
        '
        Me.Lbl_CH5.AutoSize = True
        Me.Lbl_CH5.Location = New System.Drawing.Point(6, 123)
        Me.Lbl_CH5.Name = "Lbl_CH5"
        Me.Lbl_CH5.Size = New System.Drawing.Size(28, 13)
        Me.Lbl_CH5.TabIndex = 42
        Me.Lbl_CH5.Text = "CH5"
        '
        'Txt_SignalOnCH5
        '
        Me.Txt_SignalOnCH5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_SignalOnCH5.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_SignalOnCH5.ContextMenuStrip = Me.ContextMenuStrip4
        Me.Txt_SignalOnCH5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Txt_SignalOnCH5.ForeColor = System.Drawing.Color.Gray
        Me.Txt_SignalOnCH5.Location = New System.Drawing.Point(36, 120)
        Me.Txt_SignalOnCH5.Name = "Txt_SignalOnCH5"
        Me.Txt_SignalOnCH5.ReadOnly = True
        Me.Txt_SignalOnCH5.Size = New System.Drawing.Size(246, 20)
        Me.Txt_SignalOnCH5.TabIndex = 43
        Me.Txt_SignalOnCH5.Text = "--> Click left to select a signal / Click right to set to Off"
        '
        'Btn_CH5_Color
        '
        Me.Btn_CH5_Color.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_CH5_Color.BackColor = System.Drawing.Color.Purple
        Me.Btn_CH5_Color.Location = New System.Drawing.Point(286, 120)
        Me.Btn_CH5_Color.Name = "Btn_CH5_Color"
        Me.Btn_CH5_Color.Size = New System.Drawing.Size(30, 20)
        Me.Btn_CH5_Color.TabIndex = 44
        Me.Btn_CH5_Color.UseVisualStyleBackColor = False
        '
        'Btn_DiminuerRangeCH5
        '
        Me.Btn_DiminuerRangeCH5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_DiminuerRangeCH5.Location = New System.Drawing.Point(322, 120)
        Me.Btn_DiminuerRangeCH5.Name = "Btn_DiminuerRangeCH5"
        Me.Btn_DiminuerRangeCH5.Size = New System.Drawing.Size(20, 20)
        Me.Btn_DiminuerRangeCH5.TabIndex = 45
        Me.Btn_DiminuerRangeCH5.Text = "-"
        Me.Btn_DiminuerRangeCH5.UseVisualStyleBackColor = True
        '
        'Txt_RangeCH5
        '
        Me.Txt_RangeCH5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_RangeCH5.Location = New System.Drawing.Point(344, 120)
        Me.Txt_RangeCH5.Name = "Txt_RangeCH5"
        Me.Txt_RangeCH5.Size = New System.Drawing.Size(50, 20)
        Me.Txt_RangeCH5.TabIndex = 46
        Me.Txt_RangeCH5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_AugmenterRangeCH5
        '
        Me.Btn_AugmenterRangeCH5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_AugmenterRangeCH5.Location = New System.Drawing.Point(396, 120)
        Me.Btn_AugmenterRangeCH5.Name = "Btn_AugmenterRangeCH5"
        Me.Btn_AugmenterRangeCH5.Size = New System.Drawing.Size(20, 20)
        Me.Btn_AugmenterRangeCH5.TabIndex = 47
        Me.Btn_AugmenterRangeCH5.Text = "+"
        Me.Btn_AugmenterRangeCH5.UseVisualStyleBackColor = True
        '
        'Lbl_UnitCH5
        '
        Me.Lbl_UnitCH5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_UnitCH5.Location = New System.Drawing.Point(418, 123)
        Me.Lbl_UnitCH5.Name = "Lbl_UnitCH5"
        Me.Lbl_UnitCH5.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_UnitCH5.TabIndex = 48
        Me.Lbl_UnitCH5.Text = "/div"
        '
        'Txt_OffsetCH5
        '
        Me.Txt_OffsetCH5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_OffsetCH5.Location = New System.Drawing.Point(464, 120)
        Me.Txt_OffsetCH5.Name = "Txt_OffsetCH5"
        Me.Txt_OffsetCH5.Size = New System.Drawing.Size(50, 20)
        Me.Txt_OffsetCH5.TabIndex = 49
        Me.Txt_OffsetCH5.Text = "0"
        Me.Txt_OffsetCH5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Chk_InvertCH5
        '
        Me.Chk_InvertCH5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Chk_InvertCH5.AutoSize = True
        Me.Chk_InvertCH5.Location = New System.Drawing.Point(520, 123)
        Me.Chk_InvertCH5.Name = "Chk_InvertCH5"
        Me.Chk_InvertCH5.Size = New System.Drawing.Size(15, 14)
        Me.Chk_InvertCH5.TabIndex = 50
        Me.Chk_InvertCH5.UseVisualStyleBackColor = True
        '
        'Lbl_CH6
        '
        Me.Lbl_CH6.AutoSize = True
        Me.Lbl_CH6.Location = New System.Drawing.Point(6, 145)
        Me.Lbl_CH6.Name = "Lbl_CH6"
        Me.Lbl_CH6.Size = New System.Drawing.Size(28, 13)
        Me.Lbl_CH6.TabIndex = 51
        Me.Lbl_CH6.Text = "CH6"
        '
        'Txt_SignalOnCH6
        '
        Me.Txt_SignalOnCH6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_SignalOnCH6.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_SignalOnCH6.ContextMenuStrip = Me.ContextMenuStrip4
        Me.Txt_SignalOnCH6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Txt_SignalOnCH6.ForeColor = System.Drawing.Color.Gray
        Me.Txt_SignalOnCH6.Location = New System.Drawing.Point(36, 142)
        Me.Txt_SignalOnCH6.Name = "Txt_SignalOnCH6"
        Me.Txt_SignalOnCH6.ReadOnly = True
        Me.Txt_SignalOnCH6.Size = New System.Drawing.Size(246, 20)
        Me.Txt_SignalOnCH6.TabIndex = 52
        Me.Txt_SignalOnCH6.Text = "--> Click left to select a signal / Click right to set to Off"
        '
        'Btn_CH6_Color
        '
        Me.Btn_CH6_Color.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_CH6_Color.BackColor = System.Drawing.Color.MediumTurquoise
        Me.Btn_CH6_Color.Location = New System.Drawing.Point(286, 142)
        Me.Btn_CH6_Color.Name = "Btn_CH6_Color"
        Me.Btn_CH6_Color.Size = New System.Drawing.Size(30, 20)
        Me.Btn_CH6_Color.TabIndex = 53
        Me.Btn_CH6_Color.UseVisualStyleBackColor = False
        '
        'Btn_DiminuerRangeCH6
        '
        Me.Btn_DiminuerRangeCH6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_DiminuerRangeCH6.Location = New System.Drawing.Point(322, 142)
        Me.Btn_DiminuerRangeCH6.Name = "Btn_DiminuerRangeCH6"
        Me.Btn_DiminuerRangeCH6.Size = New System.Drawing.Size(20, 20)
        Me.Btn_DiminuerRangeCH6.TabIndex = 54
        Me.Btn_DiminuerRangeCH6.Text = "-"
        Me.Btn_DiminuerRangeCH6.UseVisualStyleBackColor = True
        '
        'Txt_RangeCH6
        '
        Me.Txt_RangeCH6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_RangeCH6.Location = New System.Drawing.Point(344, 142)
        Me.Txt_RangeCH6.Name = "Txt_RangeCH6"
        Me.Txt_RangeCH6.Size = New System.Drawing.Size(50, 20)
        Me.Txt_RangeCH6.TabIndex = 55
        Me.Txt_RangeCH6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_AugmenterRangeCH6
        '
        Me.Btn_AugmenterRangeCH6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_AugmenterRangeCH6.Location = New System.Drawing.Point(396, 142)
        Me.Btn_AugmenterRangeCH6.Name = "Btn_AugmenterRangeCH6"
        Me.Btn_AugmenterRangeCH6.Size = New System.Drawing.Size(20, 20)
        Me.Btn_AugmenterRangeCH6.TabIndex = 56
        Me.Btn_AugmenterRangeCH6.Text = "+"
        Me.Btn_AugmenterRangeCH6.UseVisualStyleBackColor = True
        '
        'Lbl_UnitCH6
        '
        Me.Lbl_UnitCH6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_UnitCH6.Location = New System.Drawing.Point(418, 145)
        Me.Lbl_UnitCH6.Name = "Lbl_UnitCH6"
        Me.Lbl_UnitCH6.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_UnitCH6.TabIndex = 57
        Me.Lbl_UnitCH6.Text = "/div"
        '
        'Txt_OffsetCH6
        '
        Me.Txt_OffsetCH6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_OffsetCH6.Location = New System.Drawing.Point(464, 142)
        Me.Txt_OffsetCH6.Name = "Txt_OffsetCH6"
        Me.Txt_OffsetCH6.Size = New System.Drawing.Size(50, 20)
        Me.Txt_OffsetCH6.TabIndex = 58
        Me.Txt_OffsetCH6.Text = "0"
        Me.Txt_OffsetCH6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Chk_InvertCH6
        '
        Me.Chk_InvertCH6.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Chk_InvertCH6.AutoSize = True
        Me.Chk_InvertCH6.Location = New System.Drawing.Point(520, 145)
        Me.Chk_InvertCH6.Name = "Chk_InvertCH6"
        Me.Chk_InvertCH6.Size = New System.Drawing.Size(15, 14)
        Me.Chk_InvertCH6.TabIndex = 59
        Me.Chk_InvertCH6.UseVisualStyleBackColor = True
        '
        'Lbl_CH7
        '
        Me.Lbl_CH7.AutoSize = True
        Me.Lbl_CH7.Location = New System.Drawing.Point(6, 167)
        Me.Lbl_CH7.Name = "Lbl_CH7"
        Me.Lbl_CH7.Size = New System.Drawing.Size(28, 13)
        Me.Lbl_CH7.TabIndex = 60
        Me.Lbl_CH7.Text = "CH7"
        '
        'Txt_SignalOnCH7
        '
        Me.Txt_SignalOnCH7.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_SignalOnCH7.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_SignalOnCH7.ContextMenuStrip = Me.ContextMenuStrip4
        Me.Txt_SignalOnCH7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Txt_SignalOnCH7.ForeColor = System.Drawing.Color.Gray
        Me.Txt_SignalOnCH7.Location = New System.Drawing.Point(36, 164)
        Me.Txt_SignalOnCH7.Name = "Txt_SignalOnCH7"
        Me.Txt_SignalOnCH7.ReadOnly = True
        Me.Txt_SignalOnCH7.Size = New System.Drawing.Size(246, 20)
        Me.Txt_SignalOnCH7.TabIndex = 61
        Me.Txt_SignalOnCH7.Text = "--> Click left to select a signal / Click right to set to Off"
        '
        'Btn_CH7_Color
        '
        Me.Btn_CH7_Color.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_CH7_Color.BackColor = System.Drawing.Color.Coral
        Me.Btn_CH7_Color.Location = New System.Drawing.Point(286, 164)
        Me.Btn_CH7_Color.Name = "Btn_CH7_Color"
        Me.Btn_CH7_Color.Size = New System.Drawing.Size(30, 20)
        Me.Btn_CH7_Color.TabIndex = 62
        Me.Btn_CH7_Color.UseVisualStyleBackColor = False
        '
        'Btn_DiminuerRangeCH7
        '
        Me.Btn_DiminuerRangeCH7.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_DiminuerRangeCH7.Location = New System.Drawing.Point(322, 164)
        Me.Btn_DiminuerRangeCH7.Name = "Btn_DiminuerRangeCH7"
        Me.Btn_DiminuerRangeCH7.Size = New System.Drawing.Size(20, 20)
        Me.Btn_DiminuerRangeCH7.TabIndex = 63
        Me.Btn_DiminuerRangeCH7.Text = "-"
        Me.Btn_DiminuerRangeCH7.UseVisualStyleBackColor = True
        '
        'Txt_RangeCH7
        '
        Me.Txt_RangeCH7.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_RangeCH7.Location = New System.Drawing.Point(344, 164)
        Me.Txt_RangeCH7.Name = "Txt_RangeCH7"
        Me.Txt_RangeCH7.Size = New System.Drawing.Size(50, 20)
        Me.Txt_RangeCH7.TabIndex = 64
        Me.Txt_RangeCH7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_AugmenterRangeCH7
        '
        Me.Btn_AugmenterRangeCH7.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_AugmenterRangeCH7.Location = New System.Drawing.Point(396, 164)
        Me.Btn_AugmenterRangeCH7.Name = "Btn_AugmenterRangeCH7"
        Me.Btn_AugmenterRangeCH7.Size = New System.Drawing.Size(20, 20)
        Me.Btn_AugmenterRangeCH7.TabIndex = 65
        Me.Btn_AugmenterRangeCH7.Text = "+"
        Me.Btn_AugmenterRangeCH7.UseVisualStyleBackColor = True
        '
        'Lbl_UnitCH7
        '
        Me.Lbl_UnitCH7.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_UnitCH7.Location = New System.Drawing.Point(418, 167)
        Me.Lbl_UnitCH7.Name = "Lbl_UnitCH7"
        Me.Lbl_UnitCH7.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_UnitCH7.TabIndex = 66
        Me.Lbl_UnitCH7.Text = "/div"
        '
        'Txt_OffsetCH7
        '
        Me.Txt_OffsetCH7.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_OffsetCH7.Location = New System.Drawing.Point(464, 164)
        Me.Txt_OffsetCH7.Name = "Txt_OffsetCH7"
        Me.Txt_OffsetCH7.Size = New System.Drawing.Size(50, 20)
        Me.Txt_OffsetCH7.TabIndex = 67
        Me.Txt_OffsetCH7.Text = "0"
        Me.Txt_OffsetCH7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Chk_InvertCH7
        '
        Me.Chk_InvertCH7.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Chk_InvertCH7.AutoSize = True
        Me.Chk_InvertCH7.Location = New System.Drawing.Point(520, 167)
        Me.Chk_InvertCH7.Name = "Chk_InvertCH7"
        Me.Chk_InvertCH7.Size = New System.Drawing.Size(15, 14)
        Me.Chk_InvertCH7.TabIndex = 68
        Me.Chk_InvertCH7.UseVisualStyleBackColor = True
        '
        'Lbl_CH8
        '
        Me.Lbl_CH8.AutoSize = True
        Me.Lbl_CH8.Location = New System.Drawing.Point(6, 189)
        Me.Lbl_CH8.Name = "Lbl_CH8"
        Me.Lbl_CH8.Size = New System.Drawing.Size(28, 13)
        Me.Lbl_CH8.TabIndex = 69
        Me.Lbl_CH8.Text = "CH8"
        '
        'Txt_SignalOnCH8
        '
        Me.Txt_SignalOnCH8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_SignalOnCH8.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_SignalOnCH8.ContextMenuStrip = Me.ContextMenuStrip4
        Me.Txt_SignalOnCH8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Txt_SignalOnCH8.ForeColor = System.Drawing.Color.Gray
        Me.Txt_SignalOnCH8.Location = New System.Drawing.Point(36, 186)
        Me.Txt_SignalOnCH8.Name = "Txt_SignalOnCH8"
        Me.Txt_SignalOnCH8.ReadOnly = True
        Me.Txt_SignalOnCH8.Size = New System.Drawing.Size(246, 20)
        Me.Txt_SignalOnCH8.TabIndex = 70
        Me.Txt_SignalOnCH8.Text = "--> Click left to select a signal / Click right to set to Off"
        '
        'Btn_CH8_Color
        '
        Me.Btn_CH8_Color.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_CH8_Color.BackColor = System.Drawing.Color.Olive
        Me.Btn_CH8_Color.Location = New System.Drawing.Point(286, 186)
        Me.Btn_CH8_Color.Name = "Btn_CH8_Color"
        Me.Btn_CH8_Color.Size = New System.Drawing.Size(30, 20)
        Me.Btn_CH8_Color.TabIndex = 71
        Me.Btn_CH8_Color.UseVisualStyleBackColor = False
        '
        'Btn_DiminuerRangeCH8
        '
        Me.Btn_DiminuerRangeCH8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_DiminuerRangeCH8.Location = New System.Drawing.Point(322, 186)
        Me.Btn_DiminuerRangeCH8.Name = "Btn_DiminuerRangeCH8"
        Me.Btn_DiminuerRangeCH8.Size = New System.Drawing.Size(20, 20)
        Me.Btn_DiminuerRangeCH8.TabIndex = 72
        Me.Btn_DiminuerRangeCH8.Text = "-"
        Me.Btn_DiminuerRangeCH8.UseVisualStyleBackColor = True
        '
        'Txt_RangeCH8
        '
        Me.Txt_RangeCH8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_RangeCH8.Location = New System.Drawing.Point(344, 186)
        Me.Txt_RangeCH8.Name = "Txt_RangeCH8"
        Me.Txt_RangeCH8.Size = New System.Drawing.Size(50, 20)
        Me.Txt_RangeCH8.TabIndex = 73
        Me.Txt_RangeCH8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_AugmenterRangeCH8
        '
        Me.Btn_AugmenterRangeCH8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Btn_AugmenterRangeCH8.Location = New System.Drawing.Point(396, 186)
        Me.Btn_AugmenterRangeCH8.Name = "Btn_AugmenterRangeCH8"
        Me.Btn_AugmenterRangeCH8.Size = New System.Drawing.Size(20, 20)
        Me.Btn_AugmenterRangeCH8.TabIndex = 74
        Me.Btn_AugmenterRangeCH8.Text = "+"
        Me.Btn_AugmenterRangeCH8.UseVisualStyleBackColor = True
        '
        'Lbl_UnitCH8
        '
        Me.Lbl_UnitCH8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Lbl_UnitCH8.Location = New System.Drawing.Point(418, 189)
        Me.Lbl_UnitCH8.Name = "Lbl_UnitCH8"
        Me.Lbl_UnitCH8.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_UnitCH8.TabIndex = 75
        Me.Lbl_UnitCH8.Text = "/div"
        '
        'Txt_OffsetCH8
        '
        Me.Txt_OffsetCH8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Txt_OffsetCH8.Location = New System.Drawing.Point(464, 186)
        Me.Txt_OffsetCH8.Name = "Txt_OffsetCH8"
        Me.Txt_OffsetCH8.Size = New System.Drawing.Size(50, 20)
        Me.Txt_OffsetCH8.TabIndex = 76
        Me.Txt_OffsetCH8.Text = "0"
        Me.Txt_OffsetCH8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Chk_InvertCH8
        '
        Me.Chk_InvertCH8.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Chk_InvertCH8.AutoSize = True
        Me.Chk_InvertCH8.Location = New System.Drawing.Point(520, 189)
        Me.Chk_InvertCH8.Name = "Chk_InvertCH8"
        Me.Chk_InvertCH8.Size = New System.Drawing.Size(15, 14)
        Me.Chk_InvertCH8.TabIndex = 77
        Me.Chk_InvertCH8.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabTimeBase)
        Me.TabControl1.Controls.Add(Me.TabMeasure)
        Me.TabControl1.Controls.Add(Me.TabDisplay)
        Me.TabControl1.Controls.Add(Me.TabSettings)
        Me.TabControl1.Controls.Add(Me.TabFiles)
        Me.TabControl1.Controls.Add(Me.TabPrint)
        Me.TabControl1.Controls.Add(Me.TabInfo)
        Me.TabControl1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.TabControl1.Location = New System.Drawing.Point(547, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(361, 666)
        Me.TabControl1.TabIndex = 3
        '
        'TabTimeBase
        '
        Me.TabTimeBase.Controls.Add(Me.Panel1)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TimeBaseLegend1)
        Me.TabTimeBase.Controls.Add(Me.Cbo_TimeBase)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TimeBaseLegend2)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TimeBaseValue)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TriggerSource)
        Me.TabTimeBase.Controls.Add(Me.Cbo_TriggerSource)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TriggeType)
        Me.TabTimeBase.Controls.Add(Me.Cbo_TriggerType)
        Me.TabTimeBase.Controls.Add(Me.Btn_HelpTrigger)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TriggerLevel)
        Me.TabTimeBase.Controls.Add(Me.Txt_TriggerLevel)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TrigLevelUnit)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TriggerPosition)
        Me.TabTimeBase.Controls.Add(Me.Txt_TriggerPosition)
        Me.TabTimeBase.Controls.Add(Me.Lbl_TriggerPositionUnit)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask)
        Me.TabTimeBase.Controls.Add(Me.Btn_HelpTriggerMask)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask15)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask15)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask14)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask14)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask13)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask13)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask12)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask12)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask11)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask11)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask10)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask10)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask9)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask9)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask8)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask8)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask7)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask7)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask6)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask6)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask5)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask5)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask4)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask4)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask3)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask3)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask2)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask2)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask1)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask1)
        Me.TabTimeBase.Controls.Add(Me.Lbl_BitMask0)
        Me.TabTimeBase.Controls.Add(Me.Lbl_LegendMask0)
        Me.TabTimeBase.Controls.Add(Me.GB_TriggerState)
        Me.TabTimeBase.Location = New System.Drawing.Point(4, 22)
        Me.TabTimeBase.Name = "TabTimeBase"
        Me.TabTimeBase.Padding = New System.Windows.Forms.Padding(3)
        Me.TabTimeBase.Size = New System.Drawing.Size(353, 640)
        Me.TabTimeBase.TabIndex = 0
        Me.TabTimeBase.Text = "Time base"
        Me.TabTimeBase.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Btn_Start)
        Me.Panel1.Controls.Add(Me.Btn_Stop)
        Me.Panel1.Controls.Add(Me.Btn_Refresh)
        Me.Panel1.Controls.Add(Me.Btn_StopRefresh)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(6, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(341, 58)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Acquisition"
        '
        'Btn_Start
        '
        Me.Btn_Start.Location = New System.Drawing.Point(3, 24)
        Me.Btn_Start.Name = "Btn_Start"
        Me.Btn_Start.Size = New System.Drawing.Size(80, 27)
        Me.Btn_Start.TabIndex = 1
        Me.Btn_Start.Text = "Start"
        Me.Btn_Start.UseVisualStyleBackColor = True
        '
        'Btn_Stop
        '
        Me.Btn_Stop.Location = New System.Drawing.Point(87, 24)
        Me.Btn_Stop.Name = "Btn_Stop"
        Me.Btn_Stop.Size = New System.Drawing.Size(80, 27)
        Me.Btn_Stop.TabIndex = 2
        Me.Btn_Stop.Text = "Stop"
        Me.Btn_Stop.UseVisualStyleBackColor = True
        '
        'Btn_Refresh
        '
        Me.Btn_Refresh.Location = New System.Drawing.Point(171, 24)
        Me.Btn_Refresh.Name = "Btn_Refresh"
        Me.Btn_Refresh.Size = New System.Drawing.Size(80, 27)
        Me.Btn_Refresh.TabIndex = 3
        Me.Btn_Refresh.Text = "Refresh"
        Me.Btn_Refresh.UseVisualStyleBackColor = True
        '
        'Btn_StopRefresh
        '
        Me.Btn_StopRefresh.Location = New System.Drawing.Point(255, 24)
        Me.Btn_StopRefresh.Name = "Btn_StopRefresh"
        Me.Btn_StopRefresh.Size = New System.Drawing.Size(80, 27)
        Me.Btn_StopRefresh.TabIndex = 4
        Me.Btn_StopRefresh.Text = "Stop refresh"
        Me.Btn_StopRefresh.UseVisualStyleBackColor = True
        '
        'Lbl_TimeBaseLegend1
        '
        Me.Lbl_TimeBaseLegend1.AutoSize = True
        Me.Lbl_TimeBaseLegend1.Location = New System.Drawing.Point(6, 78)
        Me.Lbl_TimeBaseLegend1.Name = "Lbl_TimeBaseLegend1"
        Me.Lbl_TimeBaseLegend1.Size = New System.Drawing.Size(62, 13)
        Me.Lbl_TimeBaseLegend1.TabIndex = 1
        Me.Lbl_TimeBaseLegend1.Text = "Time base:"
        '
        'Cbo_TimeBase
        '
        Me.Cbo_TimeBase.Items.AddRange(New Object() {"12.5 µs", "25 µs", "50 µs", "100 µs", "200 µs", "250 µs", "500 µs", "1 ms", "2 ms", "2.5 ms", "5 ms", "10 ms", "20 ms", "25 ms", "50 ms", "100 ms", "200 ms"})
        Me.Cbo_TimeBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_TimeBase.FormattingEnabled = True
        Me.Cbo_TimeBase.Location = New System.Drawing.Point(100, 74)
        Me.Cbo_TimeBase.MaxDropDownItems = 17
        Me.Cbo_TimeBase.Name = "Cbo_TimeBase"
        Me.Cbo_TimeBase.Size = New System.Drawing.Size(100, 21)
        Me.Cbo_TimeBase.TabIndex = 2
        '
        'Lbl_TimeBaseLegend2
        '
        Me.Lbl_TimeBaseLegend2.AutoSize = True
        Me.Lbl_TimeBaseLegend2.Location = New System.Drawing.Point(204, 78)
        Me.Lbl_TimeBaseLegend2.Name = "Lbl_TimeBaseLegend2"
        Me.Lbl_TimeBaseLegend2.Size = New System.Drawing.Size(32, 13)
        Me.Lbl_TimeBaseLegend2.TabIndex = 3
        Me.Lbl_TimeBaseLegend2.Text = "/ div"
        '
        'Lbl_TimeBaseValue
        '
        Me.Lbl_TimeBaseValue.AutoSize = True
        Me.Lbl_TimeBaseValue.Location = New System.Drawing.Point(240, 78)
        Me.Lbl_TimeBaseValue.Name = "Lbl_TimeBaseValue"
        Me.Lbl_TimeBaseValue.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_TimeBaseValue.TabIndex = 4
        Me.Lbl_TimeBaseValue.Text = ""
        '
        'Lbl_TriggerSource
        '
        Me.Lbl_TriggerSource.AutoSize = True
        Me.Lbl_TriggerSource.Location = New System.Drawing.Point(6, 108)
        Me.Lbl_TriggerSource.Name = "Lbl_TriggerSource"
        Me.Lbl_TriggerSource.Size = New System.Drawing.Size(92, 13)
        Me.Lbl_TriggerSource.TabIndex = 5
        Me.Lbl_TriggerSource.Text = "Trigger source:"
        '
        'Cbo_TriggerSource
        '
        Me.Cbo_TriggerSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_TriggerSource.FormattingEnabled = True
        Me.Cbo_TriggerSource.Location = New System.Drawing.Point(100, 104)
        Me.Cbo_TriggerSource.Name = "Cbo_TriggerSource"
        Me.Cbo_TriggerSource.Size = New System.Drawing.Size(246, 21)
        Me.Cbo_TriggerSource.TabIndex = 6
        '
        'Lbl_TriggeType
        '
        Me.Lbl_TriggeType.AutoSize = True
        Me.Lbl_TriggeType.Location = New System.Drawing.Point(6, 136)
        Me.Lbl_TriggeType.Name = "Lbl_TriggeType"
        Me.Lbl_TriggeType.Size = New System.Drawing.Size(80, 13)
        Me.Lbl_TriggeType.TabIndex = 7
        Me.Lbl_TriggeType.Text = "Trigger type:"
        '
        'Cbo_TriggerType
        '
        Me.Cbo_TriggerType.Items.AddRange(New Object() {"New edge", "Falling edge", "Rising edge", "Logical OR", "Bit mask", "Trigger pattern"})
        Me.Cbo_TriggerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_TriggerType.FormattingEnabled = True
        Me.Cbo_TriggerType.Location = New System.Drawing.Point(100, 132)
        Me.Cbo_TriggerType.Name = "Cbo_TriggerType"
        Me.Cbo_TriggerType.Size = New System.Drawing.Size(150, 21)
        Me.Cbo_TriggerType.TabIndex = 8
        '
        'Btn_HelpTrigger
        '
        Me.Btn_HelpTrigger.Location = New System.Drawing.Point(256, 131)
        Me.Btn_HelpTrigger.Name = "Btn_HelpTrigger"
        Me.Btn_HelpTrigger.Size = New System.Drawing.Size(24, 23)
        Me.Btn_HelpTrigger.TabIndex = 9
        Me.Btn_HelpTrigger.Text = "?"
        Me.Btn_HelpTrigger.UseVisualStyleBackColor = True
        '
        'Lbl_TriggerLevel
        '
        Me.Lbl_TriggerLevel.AutoSize = True
        Me.Lbl_TriggerLevel.Location = New System.Drawing.Point(6, 164)
        Me.Lbl_TriggerLevel.Name = "Lbl_TriggerLevel"
        Me.Lbl_TriggerLevel.Size = New System.Drawing.Size(86, 13)
        Me.Lbl_TriggerLevel.TabIndex = 10
        Me.Lbl_TriggerLevel.Text = "Trigger level:"
        '
        'Txt_TriggerLevel
        '
        Me.Txt_TriggerLevel.Location = New System.Drawing.Point(100, 161)
        Me.Txt_TriggerLevel.Name = "Txt_TriggerLevel"
        Me.Txt_TriggerLevel.Size = New System.Drawing.Size(100, 20)
        Me.Txt_TriggerLevel.TabIndex = 11
        Me.Txt_TriggerLevel.Text = "0"
        Me.Txt_TriggerLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_TrigLevelUnit
        '
        Me.Lbl_TrigLevelUnit.AutoSize = True
        Me.Lbl_TrigLevelUnit.Location = New System.Drawing.Point(204, 164)
        Me.Lbl_TrigLevelUnit.Name = "Lbl_TrigLevelUnit"
        Me.Lbl_TrigLevelUnit.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_TrigLevelUnit.TabIndex = 12
        Me.Lbl_TrigLevelUnit.Text = ""
        '
        'Lbl_TriggerPosition
        '
        Me.Lbl_TriggerPosition.AutoSize = True
        Me.Lbl_TriggerPosition.Location = New System.Drawing.Point(6, 192)
        Me.Lbl_TriggerPosition.Name = "Lbl_TriggerPosition"
        Me.Lbl_TriggerPosition.Size = New System.Drawing.Size(104, 13)
        Me.Lbl_TriggerPosition.TabIndex = 13
        Me.Lbl_TriggerPosition.Text = "Trigger position:"
        '
        'Txt_TriggerPosition
        '
        Me.Txt_TriggerPosition.Location = New System.Drawing.Point(100, 189)
        Me.Txt_TriggerPosition.Name = "Txt_TriggerPosition"
        Me.Txt_TriggerPosition.Size = New System.Drawing.Size(100, 20)
        Me.Txt_TriggerPosition.TabIndex = 14
        Me.Txt_TriggerPosition.Text = "0"
        Me.Txt_TriggerPosition.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_TriggerPositionUnit
        '
        Me.Lbl_TriggerPositionUnit.AutoSize = True
        Me.Lbl_TriggerPositionUnit.Location = New System.Drawing.Point(204, 192)
        Me.Lbl_TriggerPositionUnit.Name = "Lbl_TriggerPositionUnit"
        Me.Lbl_TriggerPositionUnit.Size = New System.Drawing.Size(14, 13)
        Me.Lbl_TriggerPositionUnit.TabIndex = 15
        Me.Lbl_TriggerPositionUnit.Text = "µs"
        '
        'Lbl_LegendMask
        '
        Me.Lbl_LegendMask.AutoSize = True
        Me.Lbl_LegendMask.Location = New System.Drawing.Point(6, 224)
        Me.Lbl_LegendMask.Name = "Lbl_LegendMask"
        Me.Lbl_LegendMask.Size = New System.Drawing.Size(194, 13)
        Me.Lbl_LegendMask.TabIndex = 16
        Me.Lbl_LegendMask.Text = "Trigger mask (bit 15 ... bit 0):"
        '
        'Btn_HelpTriggerMask
        '
        Me.Btn_HelpTriggerMask.Location = New System.Drawing.Point(256, 219)
        Me.Btn_HelpTriggerMask.Name = "Btn_HelpTriggerMask"
        Me.Btn_HelpTriggerMask.Size = New System.Drawing.Size(24, 23)
        Me.Btn_HelpTriggerMask.TabIndex = 17
        Me.Btn_HelpTriggerMask.Text = "?"
        Me.Btn_HelpTriggerMask.UseVisualStyleBackColor = True
        '
        'Lbl_BitMask15
        '
        Me.Lbl_BitMask15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask15.Location = New System.Drawing.Point(6, 246)
        Me.Lbl_BitMask15.Name = "Lbl_BitMask15"
        Me.Lbl_BitMask15.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask15.TabIndex = 18
        Me.Lbl_BitMask15.Text = "0"
        Me.Lbl_BitMask15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask15
        '
        Me.Lbl_LegendMask15.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask15.Location = New System.Drawing.Point(6, 266)
        Me.Lbl_LegendMask15.Name = "Lbl_LegendMask15"
        Me.Lbl_LegendMask15.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask15.TabIndex = 19
        Me.Lbl_LegendMask15.Text = "15"
        Me.Lbl_LegendMask15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask14
        '
        Me.Lbl_BitMask14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask14.Location = New System.Drawing.Point(27, 246)
        Me.Lbl_BitMask14.Name = "Lbl_BitMask14"
        Me.Lbl_BitMask14.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask14.TabIndex = 20
        Me.Lbl_BitMask14.Text = "0"
        Me.Lbl_BitMask14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask14
        '
        Me.Lbl_LegendMask14.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask14.Location = New System.Drawing.Point(27, 266)
        Me.Lbl_LegendMask14.Name = "Lbl_LegendMask14"
        Me.Lbl_LegendMask14.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask14.TabIndex = 21
        Me.Lbl_LegendMask14.Text = "14"
        Me.Lbl_LegendMask14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask13
        '
        Me.Lbl_BitMask13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask13.Location = New System.Drawing.Point(48, 246)
        Me.Lbl_BitMask13.Name = "Lbl_BitMask13"
        Me.Lbl_BitMask13.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask13.TabIndex = 22
        Me.Lbl_BitMask13.Text = "0"
        Me.Lbl_BitMask13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask13
        '
        Me.Lbl_LegendMask13.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask13.Location = New System.Drawing.Point(48, 266)
        Me.Lbl_LegendMask13.Name = "Lbl_LegendMask13"
        Me.Lbl_LegendMask13.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask13.TabIndex = 23
        Me.Lbl_LegendMask13.Text = "13"
        Me.Lbl_LegendMask13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask12
        '
        Me.Lbl_BitMask12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask12.Location = New System.Drawing.Point(69, 246)
        Me.Lbl_BitMask12.Name = "Lbl_BitMask12"
        Me.Lbl_BitMask12.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask12.TabIndex = 24
        Me.Lbl_BitMask12.Text = "0"
        Me.Lbl_BitMask12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask12
        '
        Me.Lbl_LegendMask12.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask12.Location = New System.Drawing.Point(69, 266)
        Me.Lbl_LegendMask12.Name = "Lbl_LegendMask12"
        Me.Lbl_LegendMask12.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask12.TabIndex = 25
        Me.Lbl_LegendMask12.Text = "12"
        Me.Lbl_LegendMask12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask11
        '
        Me.Lbl_BitMask11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask11.Location = New System.Drawing.Point(90, 246)
        Me.Lbl_BitMask11.Name = "Lbl_BitMask11"
        Me.Lbl_BitMask11.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask11.TabIndex = 26
        Me.Lbl_BitMask11.Text = "0"
        Me.Lbl_BitMask11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask11
        '
        Me.Lbl_LegendMask11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask11.Location = New System.Drawing.Point(90, 266)
        Me.Lbl_LegendMask11.Name = "Lbl_LegendMask11"
        Me.Lbl_LegendMask11.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask11.TabIndex = 27
        Me.Lbl_LegendMask11.Text = "11"
        Me.Lbl_LegendMask11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask10
        '
        Me.Lbl_BitMask10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask10.Location = New System.Drawing.Point(111, 246)
        Me.Lbl_BitMask10.Name = "Lbl_BitMask10"
        Me.Lbl_BitMask10.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask10.TabIndex = 28
        Me.Lbl_BitMask10.Text = "0"
        Me.Lbl_BitMask10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask10
        '
        Me.Lbl_LegendMask10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask10.Location = New System.Drawing.Point(111, 266)
        Me.Lbl_LegendMask10.Name = "Lbl_LegendMask10"
        Me.Lbl_LegendMask10.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask10.TabIndex = 29
        Me.Lbl_LegendMask10.Text = "10"
        Me.Lbl_LegendMask10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask9
        '
        Me.Lbl_BitMask9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask9.Location = New System.Drawing.Point(132, 246)
        Me.Lbl_BitMask9.Name = "Lbl_BitMask9"
        Me.Lbl_BitMask9.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask9.TabIndex = 30
        Me.Lbl_BitMask9.Text = "0"
        Me.Lbl_BitMask9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask9
        '
        Me.Lbl_LegendMask9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask9.Location = New System.Drawing.Point(132, 266)
        Me.Lbl_LegendMask9.Name = "Lbl_LegendMask9"
        Me.Lbl_LegendMask9.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask9.TabIndex = 31
        Me.Lbl_LegendMask9.Text = "9"
        Me.Lbl_LegendMask9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask8
        '
        Me.Lbl_BitMask8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask8.Location = New System.Drawing.Point(153, 246)
        Me.Lbl_BitMask8.Name = "Lbl_BitMask8"
        Me.Lbl_BitMask8.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask8.TabIndex = 32
        Me.Lbl_BitMask8.Text = "0"
        Me.Lbl_BitMask8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask8
        '
        Me.Lbl_LegendMask8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask8.Location = New System.Drawing.Point(153, 266)
        Me.Lbl_LegendMask8.Name = "Lbl_LegendMask8"
        Me.Lbl_LegendMask8.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask8.TabIndex = 33
        Me.Lbl_LegendMask8.Text = "8"
        Me.Lbl_LegendMask8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask7
        '
        Me.Lbl_BitMask7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask7.Location = New System.Drawing.Point(174, 246)
        Me.Lbl_BitMask7.Name = "Lbl_BitMask7"
        Me.Lbl_BitMask7.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask7.TabIndex = 34
        Me.Lbl_BitMask7.Text = "0"
        Me.Lbl_BitMask7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask7
        '
        Me.Lbl_LegendMask7.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask7.Location = New System.Drawing.Point(174, 266)
        Me.Lbl_LegendMask7.Name = "Lbl_LegendMask7"
        Me.Lbl_LegendMask7.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask7.TabIndex = 35
        Me.Lbl_LegendMask7.Text = "7"
        Me.Lbl_LegendMask7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask6
        '
        Me.Lbl_BitMask6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask6.Location = New System.Drawing.Point(195, 246)
        Me.Lbl_BitMask6.Name = "Lbl_BitMask6"
        Me.Lbl_BitMask6.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask6.TabIndex = 36
        Me.Lbl_BitMask6.Text = "0"
        Me.Lbl_BitMask6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask6
        '
        Me.Lbl_LegendMask6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask6.Location = New System.Drawing.Point(195, 266)
        Me.Lbl_LegendMask6.Name = "Lbl_LegendMask6"
        Me.Lbl_LegendMask6.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask6.TabIndex = 37
        Me.Lbl_LegendMask6.Text = "6"
        Me.Lbl_LegendMask6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask5
        '
        Me.Lbl_BitMask5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask5.Location = New System.Drawing.Point(216, 246)
        Me.Lbl_BitMask5.Name = "Lbl_BitMask5"
        Me.Lbl_BitMask5.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask5.TabIndex = 38
        Me.Lbl_BitMask5.Text = "0"
        Me.Lbl_BitMask5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask5
        '
        Me.Lbl_LegendMask5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask5.Location = New System.Drawing.Point(216, 266)
        Me.Lbl_LegendMask5.Name = "Lbl_LegendMask5"
        Me.Lbl_LegendMask5.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask5.TabIndex = 39
        Me.Lbl_LegendMask5.Text = "5"
        Me.Lbl_LegendMask5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask4
        '
        Me.Lbl_BitMask4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask4.Location = New System.Drawing.Point(237, 246)
        Me.Lbl_BitMask4.Name = "Lbl_BitMask4"
        Me.Lbl_BitMask4.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask4.TabIndex = 40
        Me.Lbl_BitMask4.Text = "0"
        Me.Lbl_BitMask4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask4
        '
        Me.Lbl_LegendMask4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask4.Location = New System.Drawing.Point(237, 266)
        Me.Lbl_LegendMask4.Name = "Lbl_LegendMask4"
        Me.Lbl_LegendMask4.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask4.TabIndex = 41
        Me.Lbl_LegendMask4.Text = "4"
        Me.Lbl_LegendMask4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask3
        '
        Me.Lbl_BitMask3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask3.Location = New System.Drawing.Point(258, 246)
        Me.Lbl_BitMask3.Name = "Lbl_BitMask3"
        Me.Lbl_BitMask3.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask3.TabIndex = 42
        Me.Lbl_BitMask3.Text = "0"
        Me.Lbl_BitMask3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask3
        '
        Me.Lbl_LegendMask3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask3.Location = New System.Drawing.Point(258, 266)
        Me.Lbl_LegendMask3.Name = "Lbl_LegendMask3"
        Me.Lbl_LegendMask3.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask3.TabIndex = 43
        Me.Lbl_LegendMask3.Text = "3"
        Me.Lbl_LegendMask3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask2
        '
        Me.Lbl_BitMask2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask2.Location = New System.Drawing.Point(279, 246)
        Me.Lbl_BitMask2.Name = "Lbl_BitMask2"
        Me.Lbl_BitMask2.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask2.TabIndex = 44
        Me.Lbl_BitMask2.Text = "0"
        Me.Lbl_BitMask2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask2
        '
        Me.Lbl_LegendMask2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask2.Location = New System.Drawing.Point(279, 266)
        Me.Lbl_LegendMask2.Name = "Lbl_LegendMask2"
        Me.Lbl_LegendMask2.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask2.TabIndex = 45
        Me.Lbl_LegendMask2.Text = "2"
        Me.Lbl_LegendMask2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask1
        '
        Me.Lbl_BitMask1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask1.Location = New System.Drawing.Point(300, 246)
        Me.Lbl_BitMask1.Name = "Lbl_BitMask1"
        Me.Lbl_BitMask1.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask1.TabIndex = 46
        Me.Lbl_BitMask1.Text = "0"
        Me.Lbl_BitMask1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask1
        '
        Me.Lbl_LegendMask1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask1.Location = New System.Drawing.Point(300, 266)
        Me.Lbl_LegendMask1.Name = "Lbl_LegendMask1"
        Me.Lbl_LegendMask1.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask1.TabIndex = 47
        Me.Lbl_LegendMask1.Text = "1"
        Me.Lbl_LegendMask1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_BitMask0
        '
        Me.Lbl_BitMask0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_BitMask0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lbl_BitMask0.Location = New System.Drawing.Point(321, 246)
        Me.Lbl_BitMask0.Name = "Lbl_BitMask0"
        Me.Lbl_BitMask0.Size = New System.Drawing.Size(19, 19)
        Me.Lbl_BitMask0.TabIndex = 48
        Me.Lbl_BitMask0.Text = "0"
        Me.Lbl_BitMask0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_LegendMask0
        '
        Me.Lbl_LegendMask0.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.Lbl_LegendMask0.Location = New System.Drawing.Point(321, 266)
        Me.Lbl_LegendMask0.Name = "Lbl_LegendMask0"
        Me.Lbl_LegendMask0.Size = New System.Drawing.Size(19, 13)
        Me.Lbl_LegendMask0.TabIndex = 49
        Me.Lbl_LegendMask0.Text = "0"
        Me.Lbl_LegendMask0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GB_TriggerState
        '
        Me.GB_TriggerState.Controls.Add(Me.ShapeContainer2)
        Me.GB_TriggerState.Location = New System.Drawing.Point(6, 288)
        Me.GB_TriggerState.Name = "GB_TriggerState"
        Me.GB_TriggerState.Size = New System.Drawing.Size(341, 52)
        Me.GB_TriggerState.TabIndex = 50
        Me.GB_TriggerState.TabStop = False
        Me.GB_TriggerState.Text = "Trigger state (CH1 ... CH8)"
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shp_StateCH8, Me.Shp_StateCH7, Me.Shp_StateCH6, Me.Shp_StateCH5, Me.Shp_StateCH4, Me.Shp_StateCH3, Me.Shp_StateCH2, Me.Shp_StateCH1})
        Me.ShapeContainer2.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Size = New System.Drawing.Size(335, 33)
        Me.ShapeContainer2.TabIndex = 0
        Me.ShapeContainer2.TabStop = False
        '
        'Shp_StateCH8
        '
        Me.Shp_StateCH8.BackColor = System.Drawing.Color.Gray
        Me.Shp_StateCH8.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
        Me.Shp_StateCH8.BorderColor = System.Drawing.Color.DimGray
        Me.Shp_StateCH8.Location = New System.Drawing.Point(292, 6)
        Me.Shp_StateCH8.Name = "Shp_StateCH8"
        Me.Shp_StateCH8.Size = New System.Drawing.Size(20, 20)
        '
        'Shp_StateCH7
        '
        Me.Shp_StateCH7.BackColor = System.Drawing.Color.Gray
        Me.Shp_StateCH7.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
        Me.Shp_StateCH7.BorderColor = System.Drawing.Color.DimGray
        Me.Shp_StateCH7.Location = New System.Drawing.Point(252, 6)
        Me.Shp_StateCH7.Name = "Shp_StateCH7"
        Me.Shp_StateCH7.Size = New System.Drawing.Size(20, 20)
        '
        'Shp_StateCH6
        '
        Me.Shp_StateCH6.BackColor = System.Drawing.Color.Gray
        Me.Shp_StateCH6.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
        Me.Shp_StateCH6.BorderColor = System.Drawing.Color.DimGray
        Me.Shp_StateCH6.Location = New System.Drawing.Point(212, 6)
        Me.Shp_StateCH6.Name = "Shp_StateCH6"
        Me.Shp_StateCH6.Size = New System.Drawing.Size(20, 20)
        '
        'Shp_StateCH5
        '
        Me.Shp_StateCH5.BackColor = System.Drawing.Color.Gray
        Me.Shp_StateCH5.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
        Me.Shp_StateCH5.BorderColor = System.Drawing.Color.DimGray
        Me.Shp_StateCH5.Location = New System.Drawing.Point(172, 6)
        Me.Shp_StateCH5.Name = "Shp_StateCH5"
        Me.Shp_StateCH5.Size = New System.Drawing.Size(20, 20)
        '
        'Shp_StateCH4
        '
        Me.Shp_StateCH4.BackColor = System.Drawing.Color.Gray
        Me.Shp_StateCH4.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
        Me.Shp_StateCH4.BorderColor = System.Drawing.Color.DimGray
        Me.Shp_StateCH4.Location = New System.Drawing.Point(132, 6)
        Me.Shp_StateCH4.Name = "Shp_StateCH4"
        Me.Shp_StateCH4.Size = New System.Drawing.Size(20, 20)
        '
        'Shp_StateCH3
        '
        Me.Shp_StateCH3.BackColor = System.Drawing.Color.Gray
        Me.Shp_StateCH3.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
        Me.Shp_StateCH3.BorderColor = System.Drawing.Color.DimGray
        Me.Shp_StateCH3.Location = New System.Drawing.Point(92, 6)
        Me.Shp_StateCH3.Name = "Shp_StateCH3"
        Me.Shp_StateCH3.Size = New System.Drawing.Size(20, 20)
        '
        'Shp_StateCH2
        '
        Me.Shp_StateCH2.BackColor = System.Drawing.Color.Gray
        Me.Shp_StateCH2.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
        Me.Shp_StateCH2.BorderColor = System.Drawing.Color.DimGray
        Me.Shp_StateCH2.Location = New System.Drawing.Point(52, 6)
        Me.Shp_StateCH2.Name = "Shp_StateCH2"
        Me.Shp_StateCH2.Size = New System.Drawing.Size(20, 20)
        '
        'Shp_StateCH1
        '
        Me.Shp_StateCH1.BackColor = System.Drawing.Color.Gray
        Me.Shp_StateCH1.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
        Me.Shp_StateCH1.BorderColor = System.Drawing.Color.DimGray
        Me.Shp_StateCH1.Location = New System.Drawing.Point(12, 6)
        Me.Shp_StateCH1.Name = "Shp_StateCH1"
        Me.Shp_StateCH1.Size = New System.Drawing.Size(20, 20)
        '
        'TabMeasure
        '
        Me.TabMeasure.Controls.Add(Me.Lbl_SelectTheMesure)
        Me.TabMeasure.Controls.Add(Me.Lbl_SelectTheChannel)
        Me.TabMeasure.Controls.Add(Me.Cbo_Measure1)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureOn1)
        Me.TabMeasure.Controls.Add(Me.Cbo_ChannelSelect1)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureEgal1)
        Me.TabMeasure.Controls.Add(Me.Txt_MeasureValue1)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureUnit1)
        Me.TabMeasure.Controls.Add(Me.Cbo_Measure2)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureOn2)
        Me.TabMeasure.Controls.Add(Me.Cbo_ChannelSelect2)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureEgal2)
        Me.TabMeasure.Controls.Add(Me.Txt_MeasureValue2)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureUnit2)
        Me.TabMeasure.Controls.Add(Me.Cbo_Measure3)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureOn3)
        Me.TabMeasure.Controls.Add(Me.Cbo_ChannelSelect3)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureEgal3)
        Me.TabMeasure.Controls.Add(Me.Txt_MeasureValue3)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureUnit3)
        Me.TabMeasure.Controls.Add(Me.Cbo_Measure4)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureOn4)
        Me.TabMeasure.Controls.Add(Me.Cbo_ChannelSelect4)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureEgal4)
        Me.TabMeasure.Controls.Add(Me.Txt_MeasureValue4)
        Me.TabMeasure.Controls.Add(Me.Lbl_MeasureUnit4)
        Me.TabMeasure.Controls.Add(Me.Lbl_dT)
        Me.TabMeasure.Location = New System.Drawing.Point(4, 22)
        Me.TabMeasure.Name = "TabMeasure"
        Me.TabMeasure.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMeasure.Size = New System.Drawing.Size(353, 640)
        Me.TabMeasure.TabIndex = 1
        Me.TabMeasure.Text = "Measure"
        Me.TabMeasure.UseVisualStyleBackColor = True
        '
        'Lbl_SelectTheMesure
        '
        Me.Lbl_SelectTheMesure.AutoSize = True
        Me.Lbl_SelectTheMesure.Location = New System.Drawing.Point(6, 10)
        Me.Lbl_SelectTheMesure.Name = "Lbl_SelectTheMesure"
        Me.Lbl_SelectTheMesure.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_SelectTheMesure.TabIndex = 0
        Me.Lbl_SelectTheMesure.Text = "Measure"
        '
        'Lbl_SelectTheChannel
        '
        Me.Lbl_SelectTheChannel.AutoSize = True
        Me.Lbl_SelectTheChannel.Location = New System.Drawing.Point(140, 10)
        Me.Lbl_SelectTheChannel.Name = "Lbl_SelectTheChannel"
        Me.Lbl_SelectTheChannel.Size = New System.Drawing.Size(44, 13)
        Me.Lbl_SelectTheChannel.TabIndex = 1
        Me.Lbl_SelectTheChannel.Text = "Channel"
        '
        'Cbo_Measure1
        '
        Me.Cbo_Measure1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Measure1.FormattingEnabled = True
        Me.Cbo_Measure1.Location = New System.Drawing.Point(6, 30)
        Me.Cbo_Measure1.Name = "Cbo_Measure1"
        Me.Cbo_Measure1.Size = New System.Drawing.Size(110, 21)
        Me.Cbo_Measure1.TabIndex = 2
        '
        'Lbl_MeasureOn1
        '
        Me.Lbl_MeasureOn1.AutoSize = True
        Me.Lbl_MeasureOn1.Location = New System.Drawing.Point(120, 34)
        Me.Lbl_MeasureOn1.Name = "Lbl_MeasureOn1"
        Me.Lbl_MeasureOn1.Size = New System.Drawing.Size(14, 13)
        Me.Lbl_MeasureOn1.TabIndex = 3
        Me.Lbl_MeasureOn1.Text = "on"
        '
        'Cbo_ChannelSelect1
        '
        Me.Cbo_ChannelSelect1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_ChannelSelect1.FormattingEnabled = True
        Me.Cbo_ChannelSelect1.Location = New System.Drawing.Point(140, 30)
        Me.Cbo_ChannelSelect1.Name = "Cbo_ChannelSelect1"
        Me.Cbo_ChannelSelect1.Size = New System.Drawing.Size(60, 21)
        Me.Cbo_ChannelSelect1.TabIndex = 4
        '
        'Lbl_MeasureEgal1
        '
        Me.Lbl_MeasureEgal1.AutoSize = True
        Me.Lbl_MeasureEgal1.Location = New System.Drawing.Point(204, 34)
        Me.Lbl_MeasureEgal1.Name = "Lbl_MeasureEgal1"
        Me.Lbl_MeasureEgal1.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_MeasureEgal1.TabIndex = 5
        Me.Lbl_MeasureEgal1.Text = "="
        '
        'Txt_MeasureValue1
        '
        Me.Txt_MeasureValue1.Location = New System.Drawing.Point(218, 30)
        Me.Txt_MeasureValue1.Name = "Txt_MeasureValue1"
        Me.Txt_MeasureValue1.Size = New System.Drawing.Size(90, 20)
        Me.Txt_MeasureValue1.TabIndex = 6
        Me.Txt_MeasureValue1.Tag = "DEC"
        Me.Txt_MeasureValue1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_MeasureUnit1
        '
        Me.Lbl_MeasureUnit1.AutoSize = True
        Me.Lbl_MeasureUnit1.Location = New System.Drawing.Point(312, 34)
        Me.Lbl_MeasureUnit1.Name = "Lbl_MeasureUnit1"
        Me.Lbl_MeasureUnit1.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_MeasureUnit1.TabIndex = 7
        Me.Lbl_MeasureUnit1.Text = ""
        '
        'Cbo_Measure2
        '
        Me.Cbo_Measure2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Measure2.FormattingEnabled = True
        Me.Cbo_Measure2.Location = New System.Drawing.Point(6, 58)
        Me.Cbo_Measure2.Name = "Cbo_Measure2"
        Me.Cbo_Measure2.Size = New System.Drawing.Size(110, 21)
        Me.Cbo_Measure2.TabIndex = 8
        '
        'Lbl_MeasureOn2
        '
        Me.Lbl_MeasureOn2.AutoSize = True
        Me.Lbl_MeasureOn2.Location = New System.Drawing.Point(120, 62)
        Me.Lbl_MeasureOn2.Name = "Lbl_MeasureOn2"
        Me.Lbl_MeasureOn2.Size = New System.Drawing.Size(14, 13)
        Me.Lbl_MeasureOn2.TabIndex = 9
        Me.Lbl_MeasureOn2.Text = "on"
        '
        'Cbo_ChannelSelect2
        '
        Me.Cbo_ChannelSelect2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_ChannelSelect2.FormattingEnabled = True
        Me.Cbo_ChannelSelect2.Location = New System.Drawing.Point(140, 58)
        Me.Cbo_ChannelSelect2.Name = "Cbo_ChannelSelect2"
        Me.Cbo_ChannelSelect2.Size = New System.Drawing.Size(60, 21)
        Me.Cbo_ChannelSelect2.TabIndex = 10
        '
        'Lbl_MeasureEgal2
        '
        Me.Lbl_MeasureEgal2.AutoSize = True
        Me.Lbl_MeasureEgal2.Location = New System.Drawing.Point(204, 62)
        Me.Lbl_MeasureEgal2.Name = "Lbl_MeasureEgal2"
        Me.Lbl_MeasureEgal2.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_MeasureEgal2.TabIndex = 11
        Me.Lbl_MeasureEgal2.Text = "="
        '
        'Txt_MeasureValue2
        '
        Me.Txt_MeasureValue2.Location = New System.Drawing.Point(218, 58)
        Me.Txt_MeasureValue2.Name = "Txt_MeasureValue2"
        Me.Txt_MeasureValue2.Size = New System.Drawing.Size(90, 20)
        Me.Txt_MeasureValue2.TabIndex = 12
        Me.Txt_MeasureValue2.Tag = "DEC"
        Me.Txt_MeasureValue2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_MeasureUnit2
        '
        Me.Lbl_MeasureUnit2.AutoSize = True
        Me.Lbl_MeasureUnit2.Location = New System.Drawing.Point(312, 62)
        Me.Lbl_MeasureUnit2.Name = "Lbl_MeasureUnit2"
        Me.Lbl_MeasureUnit2.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_MeasureUnit2.TabIndex = 13
        Me.Lbl_MeasureUnit2.Text = ""
        '
        'Cbo_Measure3
        '
        Me.Cbo_Measure3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Measure3.FormattingEnabled = True
        Me.Cbo_Measure3.Location = New System.Drawing.Point(6, 86)
        Me.Cbo_Measure3.Name = "Cbo_Measure3"
        Me.Cbo_Measure3.Size = New System.Drawing.Size(110, 21)
        Me.Cbo_Measure3.TabIndex = 14
        '
        'Lbl_MeasureOn3
        '
        Me.Lbl_MeasureOn3.AutoSize = True
        Me.Lbl_MeasureOn3.Location = New System.Drawing.Point(120, 90)
        Me.Lbl_MeasureOn3.Name = "Lbl_MeasureOn3"
        Me.Lbl_MeasureOn3.Size = New System.Drawing.Size(14, 13)
        Me.Lbl_MeasureOn3.TabIndex = 15
        Me.Lbl_MeasureOn3.Text = "on"
        '
        'Cbo_ChannelSelect3
        '
        Me.Cbo_ChannelSelect3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_ChannelSelect3.FormattingEnabled = True
        Me.Cbo_ChannelSelect3.Location = New System.Drawing.Point(140, 86)
        Me.Cbo_ChannelSelect3.Name = "Cbo_ChannelSelect3"
        Me.Cbo_ChannelSelect3.Size = New System.Drawing.Size(60, 21)
        Me.Cbo_ChannelSelect3.TabIndex = 16
        '
        'Lbl_MeasureEgal3
        '
        Me.Lbl_MeasureEgal3.AutoSize = True
        Me.Lbl_MeasureEgal3.Location = New System.Drawing.Point(204, 90)
        Me.Lbl_MeasureEgal3.Name = "Lbl_MeasureEgal3"
        Me.Lbl_MeasureEgal3.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_MeasureEgal3.TabIndex = 17
        Me.Lbl_MeasureEgal3.Text = "="
        '
        'Txt_MeasureValue3
        '
        Me.Txt_MeasureValue3.Location = New System.Drawing.Point(218, 86)
        Me.Txt_MeasureValue3.Name = "Txt_MeasureValue3"
        Me.Txt_MeasureValue3.Size = New System.Drawing.Size(90, 20)
        Me.Txt_MeasureValue3.TabIndex = 18
        Me.Txt_MeasureValue3.Tag = "DEC"
        Me.Txt_MeasureValue3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_MeasureUnit3
        '
        Me.Lbl_MeasureUnit3.AutoSize = True
        Me.Lbl_MeasureUnit3.Location = New System.Drawing.Point(312, 90)
        Me.Lbl_MeasureUnit3.Name = "Lbl_MeasureUnit3"
        Me.Lbl_MeasureUnit3.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_MeasureUnit3.TabIndex = 19
        Me.Lbl_MeasureUnit3.Text = ""
        '
        'Cbo_Measure4
        '
        Me.Cbo_Measure4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Measure4.FormattingEnabled = True
        Me.Cbo_Measure4.Location = New System.Drawing.Point(6, 114)
        Me.Cbo_Measure4.Name = "Cbo_Measure4"
        Me.Cbo_Measure4.Size = New System.Drawing.Size(110, 21)
        Me.Cbo_Measure4.TabIndex = 20
        '
        'Lbl_MeasureOn4
        '
        Me.Lbl_MeasureOn4.AutoSize = True
        Me.Lbl_MeasureOn4.Location = New System.Drawing.Point(120, 118)
        Me.Lbl_MeasureOn4.Name = "Lbl_MeasureOn4"
        Me.Lbl_MeasureOn4.Size = New System.Drawing.Size(14, 13)
        Me.Lbl_MeasureOn4.TabIndex = 21
        Me.Lbl_MeasureOn4.Text = "on"
        '
        'Cbo_ChannelSelect4
        '
        Me.Cbo_ChannelSelect4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_ChannelSelect4.FormattingEnabled = True
        Me.Cbo_ChannelSelect4.Location = New System.Drawing.Point(140, 114)
        Me.Cbo_ChannelSelect4.Name = "Cbo_ChannelSelect4"
        Me.Cbo_ChannelSelect4.Size = New System.Drawing.Size(60, 21)
        Me.Cbo_ChannelSelect4.TabIndex = 22
        '
        'Lbl_MeasureEgal4
        '
        Me.Lbl_MeasureEgal4.AutoSize = True
        Me.Lbl_MeasureEgal4.Location = New System.Drawing.Point(204, 118)
        Me.Lbl_MeasureEgal4.Name = "Lbl_MeasureEgal4"
        Me.Lbl_MeasureEgal4.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_MeasureEgal4.TabIndex = 23
        Me.Lbl_MeasureEgal4.Text = "="
        '
        'Txt_MeasureValue4
        '
        Me.Txt_MeasureValue4.Location = New System.Drawing.Point(218, 114)
        Me.Txt_MeasureValue4.Name = "Txt_MeasureValue4"
        Me.Txt_MeasureValue4.Size = New System.Drawing.Size(90, 20)
        Me.Txt_MeasureValue4.TabIndex = 24
        Me.Txt_MeasureValue4.Tag = "DEC"
        Me.Txt_MeasureValue4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_MeasureUnit4
        '
        Me.Lbl_MeasureUnit4.AutoSize = True
        Me.Lbl_MeasureUnit4.Location = New System.Drawing.Point(312, 118)
        Me.Lbl_MeasureUnit4.Name = "Lbl_MeasureUnit4"
        Me.Lbl_MeasureUnit4.Size = New System.Drawing.Size(8, 13)
        Me.Lbl_MeasureUnit4.TabIndex = 25
        Me.Lbl_MeasureUnit4.Text = ""
        '
        'Lbl_dT
        '
        Me.Lbl_dT.AutoSize = True
        Me.Lbl_dT.Location = New System.Drawing.Point(6, 150)
        Me.Lbl_dT.Name = "Lbl_dT"
        Me.Lbl_dT.Size = New System.Drawing.Size(26, 13)
        Me.Lbl_dT.TabIndex = 26
        Me.Lbl_dT.Text = "dT ="
        '
        'TabDisplay
        '
        Me.TabDisplay.Controls.Add(Me.GB_Display_Color)
        Me.TabDisplay.Controls.Add(Me.GB_Display_Grid)
        Me.TabDisplay.Controls.Add(Me.GB_Display_Thickness)
        Me.TabDisplay.Controls.Add(Me.GP_Display_Points)
        Me.TabDisplay.Controls.Add(Me.GB_Display_Mask)
        Me.TabDisplay.Location = New System.Drawing.Point(4, 22)
        Me.TabDisplay.Name = "TabDisplay"
        Me.TabDisplay.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDisplay.Size = New System.Drawing.Size(353, 640)
        Me.TabDisplay.TabIndex = 2
        Me.TabDisplay.Text = "Display"
        Me.TabDisplay.UseVisualStyleBackColor = True
        '
        'GB_Display_Color
        '
        Me.GB_Display_Color.Controls.Add(Me.Lbl_Display_Background)
        Me.GB_Display_Color.Controls.Add(Me.Btn_ScreenColor)
        Me.GB_Display_Color.Controls.Add(Me.Lbl_Display_Grid)
        Me.GB_Display_Color.Controls.Add(Me.Btn_GridColor)
        Me.GB_Display_Color.Location = New System.Drawing.Point(6, 6)
        Me.GB_Display_Color.Name = "GB_Display_Color"
        Me.GB_Display_Color.Size = New System.Drawing.Size(341, 52)
        Me.GB_Display_Color.TabIndex = 0
        Me.GB_Display_Color.TabStop = False
        Me.GB_Display_Color.Text = "Colours"
        '
        'Lbl_Display_Background
        '
        Me.Lbl_Display_Background.AutoSize = True
        Me.Lbl_Display_Background.Location = New System.Drawing.Point(10, 24)
        Me.Lbl_Display_Background.Name = "Lbl_Display_Background"
        Me.Lbl_Display_Background.Size = New System.Drawing.Size(62, 13)
        Me.Lbl_Display_Background.TabIndex = 0
        Me.Lbl_Display_Background.Text = "Background"
        '
        'Btn_ScreenColor
        '
        Me.Btn_ScreenColor.BackColor = System.Drawing.Color.White
        Me.Btn_ScreenColor.Location = New System.Drawing.Point(90, 19)
        Me.Btn_ScreenColor.Name = "Btn_ScreenColor"
        Me.Btn_ScreenColor.Size = New System.Drawing.Size(40, 23)
        Me.Btn_ScreenColor.TabIndex = 1
        Me.Btn_ScreenColor.UseVisualStyleBackColor = False
        '
        'Lbl_Display_Grid
        '
        Me.Lbl_Display_Grid.AutoSize = True
        Me.Lbl_Display_Grid.Location = New System.Drawing.Point(170, 24)
        Me.Lbl_Display_Grid.Name = "Lbl_Display_Grid"
        Me.Lbl_Display_Grid.Size = New System.Drawing.Size(26, 13)
        Me.Lbl_Display_Grid.TabIndex = 2
        Me.Lbl_Display_Grid.Text = "Grid"
        '
        'Btn_GridColor
        '
        Me.Btn_GridColor.BackColor = System.Drawing.Color.DimGray
        Me.Btn_GridColor.Location = New System.Drawing.Point(210, 19)
        Me.Btn_GridColor.Name = "Btn_GridColor"
        Me.Btn_GridColor.Size = New System.Drawing.Size(40, 23)
        Me.Btn_GridColor.TabIndex = 3
        Me.Btn_GridColor.UseVisualStyleBackColor = False
        '
        'GB_Display_Grid
        '
        Me.GB_Display_Grid.Controls.Add(Me.Chk_HorizontalGrid)
        Me.GB_Display_Grid.Controls.Add(Me.Chk_VerticalGrid)
        Me.GB_Display_Grid.Controls.Add(Me.Chk_Origin)
        Me.GB_Display_Grid.Location = New System.Drawing.Point(6, 62)
        Me.GB_Display_Grid.Name = "GB_Display_Grid"
        Me.GB_Display_Grid.Size = New System.Drawing.Size(341, 45)
        Me.GB_Display_Grid.TabIndex = 1
        Me.GB_Display_Grid.TabStop = False
        Me.GB_Display_Grid.Text = "Grid"
        '
        'Chk_HorizontalGrid
        '
        Me.Chk_HorizontalGrid.AutoSize = True
        Me.Chk_HorizontalGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_HorizontalGrid.Checked = True
        Me.Chk_HorizontalGrid.Location = New System.Drawing.Point(10, 19)
        Me.Chk_HorizontalGrid.Name = "Chk_HorizontalGrid"
        Me.Chk_HorizontalGrid.Size = New System.Drawing.Size(80, 17)
        Me.Chk_HorizontalGrid.TabIndex = 0
        Me.Chk_HorizontalGrid.Text = "Horizontal"
        Me.Chk_HorizontalGrid.UseVisualStyleBackColor = True
        '
        'Chk_VerticalGrid
        '
        Me.Chk_VerticalGrid.AutoSize = True
        Me.Chk_VerticalGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_VerticalGrid.Checked = True
        Me.Chk_VerticalGrid.Location = New System.Drawing.Point(120, 19)
        Me.Chk_VerticalGrid.Name = "Chk_VerticalGrid"
        Me.Chk_VerticalGrid.Size = New System.Drawing.Size(68, 17)
        Me.Chk_VerticalGrid.TabIndex = 1
        Me.Chk_VerticalGrid.Text = "Vertical"
        Me.Chk_VerticalGrid.UseVisualStyleBackColor = True
        '
        'Chk_Origin
        '
        Me.Chk_Origin.AutoSize = True
        Me.Chk_Origin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Origin.Checked = True
        Me.Chk_Origin.Location = New System.Drawing.Point(230, 19)
        Me.Chk_Origin.Name = "Chk_Origin"
        Me.Chk_Origin.Size = New System.Drawing.Size(56, 17)
        Me.Chk_Origin.TabIndex = 2
        Me.Chk_Origin.Text = "Origin"
        Me.Chk_Origin.UseVisualStyleBackColor = True
        '
        'GB_Display_Thickness
        '
        Me.GB_Display_Thickness.Controls.Add(Me.Opt_Thickness1)
        Me.GB_Display_Thickness.Controls.Add(Me.Opt_Thickness2)
        Me.GB_Display_Thickness.Controls.Add(Me.Opt_Thickness3)
        Me.GB_Display_Thickness.Controls.Add(Me.ShapeContainer1)
        Me.GB_Display_Thickness.Location = New System.Drawing.Point(6, 111)
        Me.GB_Display_Thickness.Name = "GB_Display_Thickness"
        Me.GB_Display_Thickness.Size = New System.Drawing.Size(168, 95)
        Me.GB_Display_Thickness.TabIndex = 2
        Me.GB_Display_Thickness.TabStop = False
        Me.GB_Display_Thickness.Text = "Thickness"
        '
        'Opt_Thickness1
        '
        Me.Opt_Thickness1.AutoSize = True
        Me.Opt_Thickness1.Checked = True
        Me.Opt_Thickness1.Location = New System.Drawing.Point(10, 20)
        Me.Opt_Thickness1.Name = "Opt_Thickness1"
        Me.Opt_Thickness1.Size = New System.Drawing.Size(14, 13)
        Me.Opt_Thickness1.TabIndex = 0
        Me.Opt_Thickness1.TabStop = True
        Me.Opt_Thickness1.UseVisualStyleBackColor = True
        '
        'Opt_Thickness2
        '
        Me.Opt_Thickness2.AutoSize = True
        Me.Opt_Thickness2.Location = New System.Drawing.Point(10, 45)
        Me.Opt_Thickness2.Name = "Opt_Thickness2"
        Me.Opt_Thickness2.Size = New System.Drawing.Size(14, 13)
        Me.Opt_Thickness2.TabIndex = 1
        Me.Opt_Thickness2.TabStop = True
        Me.Opt_Thickness2.UseVisualStyleBackColor = True
        '
        'Opt_Thickness3
        '
        Me.Opt_Thickness3.AutoSize = True
        Me.Opt_Thickness3.Location = New System.Drawing.Point(10, 70)
        Me.Opt_Thickness3.Name = "Opt_Thickness3"
        Me.Opt_Thickness3.Size = New System.Drawing.Size(14, 13)
        Me.Opt_Thickness3.TabIndex = 2
        Me.Opt_Thickness3.TabStop = True
        Me.Opt_Thickness3.UseVisualStyleBackColor = True
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape3, Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Size = New System.Drawing.Size(162, 76)
        Me.ShapeContainer1.TabIndex = 3
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape3
        '
        Me.LineShape3.BorderWidth = 3
        Me.LineShape3.Name = "LineShape3"
        Me.LineShape3.X1 = 32
        Me.LineShape3.X2 = 150
        Me.LineShape3.Y1 = 61
        Me.LineShape3.Y2 = 61
        '
        'LineShape2
        '
        Me.LineShape2.BorderWidth = 2
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 32
        Me.LineShape2.X2 = 150
        Me.LineShape2.Y1 = 36
        Me.LineShape2.Y2 = 36
        '
        'LineShape1
        '
        Me.LineShape1.BorderWidth = 1
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 32
        Me.LineShape1.X2 = 150
        Me.LineShape1.Y1 = 11
        Me.LineShape1.Y2 = 11
        '
        'GP_Display_Points
        '
        Me.GP_Display_Points.Controls.Add(Me.Opt_Line)
        Me.GP_Display_Points.Controls.Add(Me.PictureBox3)
        Me.GP_Display_Points.Controls.Add(Me.Opt_Point)
        Me.GP_Display_Points.Controls.Add(Me.PictureBox4)
        Me.GP_Display_Points.Controls.Add(Me.Opt_StepLine)
        Me.GP_Display_Points.Controls.Add(Me.PictureBox5)
        Me.GP_Display_Points.Location = New System.Drawing.Point(179, 111)
        Me.GP_Display_Points.Name = "GP_Display_Points"
        Me.GP_Display_Points.Size = New System.Drawing.Size(168, 95)
        Me.GP_Display_Points.TabIndex = 3
        Me.GP_Display_Points.TabStop = False
        Me.GP_Display_Points.Text = "Plot"
        '
        'Opt_Line
        '
        Me.Opt_Line.AutoSize = True
        Me.Opt_Line.Checked = True
        Me.Opt_Line.Location = New System.Drawing.Point(10, 20)
        Me.Opt_Line.Name = "Opt_Line"
        Me.Opt_Line.Size = New System.Drawing.Size(44, 17)
        Me.Opt_Line.TabIndex = 0
        Me.Opt_Line.TabStop = True
        Me.Opt_Line.Text = "Line"
        Me.Opt_Line.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(100, 18)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(56, 20)
        Me.PictureBox3.TabIndex = 1
        Me.PictureBox3.TabStop = False
        '
        'Opt_Point
        '
        Me.Opt_Point.AutoSize = True
        Me.Opt_Point.Location = New System.Drawing.Point(10, 45)
        Me.Opt_Point.Name = "Opt_Point"
        Me.Opt_Point.Size = New System.Drawing.Size(56, 17)
        Me.Opt_Point.TabIndex = 2
        Me.Opt_Point.TabStop = True
        Me.Opt_Point.Text = "Points"
        Me.Opt_Point.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(100, 43)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(56, 20)
        Me.PictureBox4.TabIndex = 3
        Me.PictureBox4.TabStop = False
        '
        'Opt_StepLine
        '
        Me.Opt_StepLine.AutoSize = True
        Me.Opt_StepLine.Location = New System.Drawing.Point(10, 70)
        Me.Opt_StepLine.Name = "Opt_StepLine"
        Me.Opt_StepLine.Size = New System.Drawing.Size(50, 17)
        Me.Opt_StepLine.TabIndex = 4
        Me.Opt_StepLine.TabStop = True
        Me.Opt_StepLine.Text = "Steps"
        Me.Opt_StepLine.UseVisualStyleBackColor = True
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(100, 68)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(56, 20)
        Me.PictureBox5.TabIndex = 5
        Me.PictureBox5.TabStop = False
        '
        'GB_Display_Mask
        '
        Me.GB_Display_Mask.Controls.Add(Me.Txt_MasqueCH1)
        Me.GB_Display_Mask.Controls.Add(Me.Btn_ChangeMaskCH1)
        Me.GB_Display_Mask.Controls.Add(Me.Txt_MasqueCH2)
        Me.GB_Display_Mask.Controls.Add(Me.Btn_ChangeMaskCH2)
        Me.GB_Display_Mask.Controls.Add(Me.Txt_MasqueCH3)
        Me.GB_Display_Mask.Controls.Add(Me.Btn_ChangeMaskCH3)
        Me.GB_Display_Mask.Controls.Add(Me.Txt_MasqueCH4)
        Me.GB_Display_Mask.Controls.Add(Me.Btn_ChangeMaskCH4)
        Me.GB_Display_Mask.Controls.Add(Me.Txt_MasqueCH5)
        Me.GB_Display_Mask.Controls.Add(Me.Btn_ChangeMaskCH5)
        Me.GB_Display_Mask.Controls.Add(Me.Txt_MasqueCH6)
        Me.GB_Display_Mask.Controls.Add(Me.Btn_ChangeMaskCH6)
        Me.GB_Display_Mask.Controls.Add(Me.Txt_MasqueCH7)
        Me.GB_Display_Mask.Controls.Add(Me.Btn_ChangeMaskCH7)
        Me.GB_Display_Mask.Controls.Add(Me.Txt_MasqueCH8)
        Me.GB_Display_Mask.Controls.Add(Me.Btn_ChangeMaskCH8)
        Me.GB_Display_Mask.Location = New System.Drawing.Point(6, 210)
        Me.GB_Display_Mask.Name = "GB_Display_Mask"
        Me.GB_Display_Mask.Size = New System.Drawing.Size(341, 222)
        Me.GB_Display_Mask.TabIndex = 4
        Me.GB_Display_Mask.TabStop = False
        Me.GB_Display_Mask.Text = "Display mask"
        '
        'Txt_MasqueCH1
        '
        Me.Txt_MasqueCH1.Location = New System.Drawing.Point(10, 20)
        Me.Txt_MasqueCH1.Name = "Txt_MasqueCH1"
        Me.Txt_MasqueCH1.Size = New System.Drawing.Size(230, 20)
        Me.Txt_MasqueCH1.TabIndex = 0
        '
        'Btn_ChangeMaskCH1
        '
        Me.Btn_ChangeMaskCH1.Location = New System.Drawing.Point(248, 19)
        Me.Btn_ChangeMaskCH1.Name = "Btn_ChangeMaskCH1"
        Me.Btn_ChangeMaskCH1.Size = New System.Drawing.Size(84, 22)
        Me.Btn_ChangeMaskCH1.TabIndex = 1
        Me.Btn_ChangeMaskCH1.Text = "Apply CH1"
        Me.Btn_ChangeMaskCH1.UseVisualStyleBackColor = True
        '
        'Txt_MasqueCH2
        '
        Me.Txt_MasqueCH2.Location = New System.Drawing.Point(10, 45)
        Me.Txt_MasqueCH2.Name = "Txt_MasqueCH2"
        Me.Txt_MasqueCH2.Size = New System.Drawing.Size(230, 20)
        Me.Txt_MasqueCH2.TabIndex = 2
        '
        'Btn_ChangeMaskCH2
        '
        Me.Btn_ChangeMaskCH2.Location = New System.Drawing.Point(248, 44)
        Me.Btn_ChangeMaskCH2.Name = "Btn_ChangeMaskCH2"
        Me.Btn_ChangeMaskCH2.Size = New System.Drawing.Size(84, 22)
        Me.Btn_ChangeMaskCH2.TabIndex = 3
        Me.Btn_ChangeMaskCH2.Text = "Apply CH2"
        Me.Btn_ChangeMaskCH2.UseVisualStyleBackColor = True
        '
        'Txt_MasqueCH3
        '
        Me.Txt_MasqueCH3.Location = New System.Drawing.Point(10, 70)
        Me.Txt_MasqueCH3.Name = "Txt_MasqueCH3"
        Me.Txt_MasqueCH3.Size = New System.Drawing.Size(230, 20)
        Me.Txt_MasqueCH3.TabIndex = 4
        '
        'Btn_ChangeMaskCH3
        '
        Me.Btn_ChangeMaskCH3.Location = New System.Drawing.Point(248, 69)
        Me.Btn_ChangeMaskCH3.Name = "Btn_ChangeMaskCH3"
        Me.Btn_ChangeMaskCH3.Size = New System.Drawing.Size(84, 22)
        Me.Btn_ChangeMaskCH3.TabIndex = 5
        Me.Btn_ChangeMaskCH3.Text = "Apply CH3"
        Me.Btn_ChangeMaskCH3.UseVisualStyleBackColor = True
        '
        'Txt_MasqueCH4
        '
        Me.Txt_MasqueCH4.Location = New System.Drawing.Point(10, 95)
        Me.Txt_MasqueCH4.Name = "Txt_MasqueCH4"
        Me.Txt_MasqueCH4.Size = New System.Drawing.Size(230, 20)
        Me.Txt_MasqueCH4.TabIndex = 6
        '
        'Btn_ChangeMaskCH4
        '
        Me.Btn_ChangeMaskCH4.Location = New System.Drawing.Point(248, 94)
        Me.Btn_ChangeMaskCH4.Name = "Btn_ChangeMaskCH4"
        Me.Btn_ChangeMaskCH4.Size = New System.Drawing.Size(84, 22)
        Me.Btn_ChangeMaskCH4.TabIndex = 7
        Me.Btn_ChangeMaskCH4.Text = "Apply CH4"
        Me.Btn_ChangeMaskCH4.UseVisualStyleBackColor = True
        '
        'Txt_MasqueCH5
        '
        Me.Txt_MasqueCH5.Location = New System.Drawing.Point(10, 120)
        Me.Txt_MasqueCH5.Name = "Txt_MasqueCH5"
        Me.Txt_MasqueCH5.Size = New System.Drawing.Size(230, 20)
        Me.Txt_MasqueCH5.TabIndex = 8
        '
        'Btn_ChangeMaskCH5
        '
        Me.Btn_ChangeMaskCH5.Location = New System.Drawing.Point(248, 119)
        Me.Btn_ChangeMaskCH5.Name = "Btn_ChangeMaskCH5"
        Me.Btn_ChangeMaskCH5.Size = New System.Drawing.Size(84, 22)
        Me.Btn_ChangeMaskCH5.TabIndex = 9
        Me.Btn_ChangeMaskCH5.Text = "Apply CH5"
        Me.Btn_ChangeMaskCH5.UseVisualStyleBackColor = True
        '
        'Txt_MasqueCH6
        '
        Me.Txt_MasqueCH6.Location = New System.Drawing.Point(10, 145)
        Me.Txt_MasqueCH6.Name = "Txt_MasqueCH6"
        Me.Txt_MasqueCH6.Size = New System.Drawing.Size(230, 20)
        Me.Txt_MasqueCH6.TabIndex = 10
        '
        'Btn_ChangeMaskCH6
        '
        Me.Btn_ChangeMaskCH6.Location = New System.Drawing.Point(248, 144)
        Me.Btn_ChangeMaskCH6.Name = "Btn_ChangeMaskCH6"
        Me.Btn_ChangeMaskCH6.Size = New System.Drawing.Size(84, 22)
        Me.Btn_ChangeMaskCH6.TabIndex = 11
        Me.Btn_ChangeMaskCH6.Text = "Apply CH6"
        Me.Btn_ChangeMaskCH6.UseVisualStyleBackColor = True
        '
        'Txt_MasqueCH7
        '
        Me.Txt_MasqueCH7.Location = New System.Drawing.Point(10, 170)
        Me.Txt_MasqueCH7.Name = "Txt_MasqueCH7"
        Me.Txt_MasqueCH7.Size = New System.Drawing.Size(230, 20)
        Me.Txt_MasqueCH7.TabIndex = 12
        '
        'Btn_ChangeMaskCH7
        '
        Me.Btn_ChangeMaskCH7.Location = New System.Drawing.Point(248, 169)
        Me.Btn_ChangeMaskCH7.Name = "Btn_ChangeMaskCH7"
        Me.Btn_ChangeMaskCH7.Size = New System.Drawing.Size(84, 22)
        Me.Btn_ChangeMaskCH7.TabIndex = 13
        Me.Btn_ChangeMaskCH7.Text = "Apply CH7"
        Me.Btn_ChangeMaskCH7.UseVisualStyleBackColor = True
        '
        'Txt_MasqueCH8
        '
        Me.Txt_MasqueCH8.Location = New System.Drawing.Point(10, 195)
        Me.Txt_MasqueCH8.Name = "Txt_MasqueCH8"
        Me.Txt_MasqueCH8.Size = New System.Drawing.Size(230, 20)
        Me.Txt_MasqueCH8.TabIndex = 14
        '
        'Btn_ChangeMaskCH8
        '
        Me.Btn_ChangeMaskCH8.Location = New System.Drawing.Point(248, 194)
        Me.Btn_ChangeMaskCH8.Name = "Btn_ChangeMaskCH8"
        Me.Btn_ChangeMaskCH8.Size = New System.Drawing.Size(84, 22)
        Me.Btn_ChangeMaskCH8.TabIndex = 15
        Me.Btn_ChangeMaskCH8.Text = "Apply CH8"
        Me.Btn_ChangeMaskCH8.UseVisualStyleBackColor = True
        '
        'TabSettings
        '
        Me.TabSettings.Controls.Add(Me.Gb_Communication)
        Me.TabSettings.Controls.Add(Me.Gb_Preferences)
        Me.TabSettings.Controls.Add(Me.Btn_FichierLog)
        Me.TabSettings.Controls.Add(Me.Btn_Debug)
        Me.TabSettings.Location = New System.Drawing.Point(4, 22)
        Me.TabSettings.Name = "TabSettings"
        Me.TabSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSettings.Size = New System.Drawing.Size(353, 640)
        Me.TabSettings.TabIndex = 3
        Me.TabSettings.Text = "Settings"
        Me.TabSettings.UseVisualStyleBackColor = True
        '
        'Gb_Communication
        '
        Me.Gb_Communication.Controls.Add(Me.Btn_Connect)
        Me.Gb_Communication.Controls.Add(Me.Btn_LoadDevicesConfig)
        Me.Gb_Communication.Location = New System.Drawing.Point(6, 6)
        Me.Gb_Communication.Name = "Gb_Communication"
        Me.Gb_Communication.Size = New System.Drawing.Size(341, 60)
        Me.Gb_Communication.TabIndex = 0
        Me.Gb_Communication.TabStop = False
        Me.Gb_Communication.Text = "Communication"
        '
        'Btn_Connect
        '
        Me.Btn_Connect.Location = New System.Drawing.Point(10, 22)
        Me.Btn_Connect.Name = "Btn_Connect"
        Me.Btn_Connect.Size = New System.Drawing.Size(155, 27)
        Me.Btn_Connect.TabIndex = 0
        Me.Btn_Connect.Text = "Connect"
        Me.Btn_Connect.UseVisualStyleBackColor = True
        '
        'Btn_LoadDevicesConfig
        '
        Me.Btn_LoadDevicesConfig.Location = New System.Drawing.Point(175, 22)
        Me.Btn_LoadDevicesConfig.Name = "Btn_LoadDevicesConfig"
        Me.Btn_LoadDevicesConfig.Size = New System.Drawing.Size(155, 27)
        Me.Btn_LoadDevicesConfig.TabIndex = 1
        Me.Btn_LoadDevicesConfig.Text = "Read the devices"
        Me.Btn_LoadDevicesConfig.UseVisualStyleBackColor = True
        '
        'Gb_Preferences
        '
        Me.Gb_Preferences.Controls.Add(Me.Btn_LoadDefaultConfig)
        Me.Gb_Preferences.Controls.Add(Me.Chk_SplashScreen)
        Me.Gb_Preferences.Location = New System.Drawing.Point(6, 72)
        Me.Gb_Preferences.Name = "Gb_Preferences"
        Me.Gb_Preferences.Size = New System.Drawing.Size(341, 85)
        Me.Gb_Preferences.TabIndex = 1
        Me.Gb_Preferences.TabStop = False
        Me.Gb_Preferences.Text = "Preferences"
        '
        'Btn_LoadDefaultConfig
        '
        Me.Btn_LoadDefaultConfig.Location = New System.Drawing.Point(10, 22)
        Me.Btn_LoadDefaultConfig.Name = "Btn_LoadDefaultConfig"
        Me.Btn_LoadDefaultConfig.Size = New System.Drawing.Size(200, 27)
        Me.Btn_LoadDefaultConfig.TabIndex = 0
        Me.Btn_LoadDefaultConfig.Text = "Load the default configuration"
        Me.Btn_LoadDefaultConfig.UseVisualStyleBackColor = True
        '
        'Chk_SplashScreen
        '
        Me.Chk_SplashScreen.AutoSize = True
        Me.Chk_SplashScreen.Location = New System.Drawing.Point(10, 58)
        Me.Chk_SplashScreen.Name = "Chk_SplashScreen"
        Me.Chk_SplashScreen.Size = New System.Drawing.Size(196, 17)
        Me.Chk_SplashScreen.TabIndex = 1
        Me.Chk_SplashScreen.Text = "Do not show the splash screen at start-up"
        Me.Chk_SplashScreen.UseVisualStyleBackColor = True
        '
        'Btn_FichierLog
        '
        Me.Btn_FichierLog.Location = New System.Drawing.Point(6, 165)
        Me.Btn_FichierLog.Name = "Btn_FichierLog"
        Me.Btn_FichierLog.Size = New System.Drawing.Size(110, 27)
        Me.Btn_FichierLog.TabIndex = 2
        Me.Btn_FichierLog.Text = "Log file"
        Me.Btn_FichierLog.UseVisualStyleBackColor = True
        '
        'Btn_Debug
        '
        Me.Btn_Debug.Location = New System.Drawing.Point(122, 165)
        Me.Btn_Debug.Name = "Btn_Debug"
        Me.Btn_Debug.Size = New System.Drawing.Size(110, 27)
        Me.Btn_Debug.TabIndex = 3
        Me.Btn_Debug.Text = "Debug"
        Me.Btn_Debug.UseVisualStyleBackColor = True
        Me.Btn_Debug.Visible = False
        '
        'TabFiles
        '
        Me.TabFiles.Controls.Add(Me.Btn_LoadTrace)
        Me.TabFiles.Controls.Add(Me.Btn_SaveTrace)
        Me.TabFiles.Controls.Add(Me.Btn_ExportCSVtrace)
        Me.TabFiles.Location = New System.Drawing.Point(4, 22)
        Me.TabFiles.Name = "TabFiles"
        Me.TabFiles.Padding = New System.Windows.Forms.Padding(3)
        Me.TabFiles.Size = New System.Drawing.Size(353, 640)
        Me.TabFiles.TabIndex = 4
        Me.TabFiles.Text = "Files"
        Me.TabFiles.UseVisualStyleBackColor = True
        '
        'Btn_LoadTrace
        '
        Me.Btn_LoadTrace.Location = New System.Drawing.Point(6, 6)
        Me.Btn_LoadTrace.Name = "Btn_LoadTrace"
        Me.Btn_LoadTrace.Size = New System.Drawing.Size(170, 30)
        Me.Btn_LoadTrace.TabIndex = 0
        Me.Btn_LoadTrace.Text = "Load a trace"
        Me.Btn_LoadTrace.UseVisualStyleBackColor = True
        '
        'Btn_SaveTrace
        '
        Me.Btn_SaveTrace.Location = New System.Drawing.Point(6, 42)
        Me.Btn_SaveTrace.Name = "Btn_SaveTrace"
        Me.Btn_SaveTrace.Size = New System.Drawing.Size(170, 30)
        Me.Btn_SaveTrace.TabIndex = 1
        Me.Btn_SaveTrace.Text = "Save the trace"
        Me.Btn_SaveTrace.UseVisualStyleBackColor = True
        '
        'Btn_ExportCSVtrace
        '
        Me.Btn_ExportCSVtrace.Location = New System.Drawing.Point(6, 78)
        Me.Btn_ExportCSVtrace.Name = "Btn_ExportCSVtrace"
        Me.Btn_ExportCSVtrace.Size = New System.Drawing.Size(170, 30)
        Me.Btn_ExportCSVtrace.TabIndex = 2
        Me.Btn_ExportCSVtrace.Text = "Export the trace (CSV)"
        Me.Btn_ExportCSVtrace.UseVisualStyleBackColor = True
        '
        'TabPrint
        '
        Me.TabPrint.Controls.Add(Me.Rtb_AdditionalTitleOnPrint)
        Me.TabPrint.Controls.Add(Me.Rtb_AdditionalCommentOnPrint)
        Me.TabPrint.Controls.Add(Me.Chk_PrintMeasureData)
        Me.TabPrint.Controls.Add(Me.Btn_PrintToClipboard)
        Me.TabPrint.Controls.Add(Me.Btn_PrintToPrinter)
        Me.TabPrint.Controls.Add(Me.GB_Print)
        Me.TabPrint.Location = New System.Drawing.Point(4, 22)
        Me.TabPrint.Name = "TabPrint"
        Me.TabPrint.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPrint.Size = New System.Drawing.Size(353, 640)
        Me.TabPrint.TabIndex = 5
        Me.TabPrint.Text = "Print"
        Me.TabPrint.UseVisualStyleBackColor = True
        '
        'Rtb_AdditionalTitleOnPrint
        '
        Me.Rtb_AdditionalTitleOnPrint.ForeColor = System.Drawing.Color.DimGray
        Me.Rtb_AdditionalTitleOnPrint.Location = New System.Drawing.Point(6, 6)
        Me.Rtb_AdditionalTitleOnPrint.Name = "Rtb_AdditionalTitleOnPrint"
        Me.Rtb_AdditionalTitleOnPrint.Size = New System.Drawing.Size(341, 40)
        Me.Rtb_AdditionalTitleOnPrint.TabIndex = 0
        Me.Rtb_AdditionalTitleOnPrint.Text = ""
        '
        'Rtb_AdditionalCommentOnPrint
        '
        Me.Rtb_AdditionalCommentOnPrint.ForeColor = System.Drawing.Color.DimGray
        Me.Rtb_AdditionalCommentOnPrint.Location = New System.Drawing.Point(6, 52)
        Me.Rtb_AdditionalCommentOnPrint.Name = "Rtb_AdditionalCommentOnPrint"
        Me.Rtb_AdditionalCommentOnPrint.Size = New System.Drawing.Size(341, 80)
        Me.Rtb_AdditionalCommentOnPrint.TabIndex = 1
        Me.Rtb_AdditionalCommentOnPrint.Text = ""
        '
        'Chk_PrintMeasureData
        '
        Me.Chk_PrintMeasureData.AutoSize = True
        Me.Chk_PrintMeasureData.Location = New System.Drawing.Point(6, 140)
        Me.Chk_PrintMeasureData.Name = "Chk_PrintMeasureData"
        Me.Chk_PrintMeasureData.Size = New System.Drawing.Size(140, 17)
        Me.Chk_PrintMeasureData.TabIndex = 2
        Me.Chk_PrintMeasureData.Text = "Print the measure data"
        Me.Chk_PrintMeasureData.UseVisualStyleBackColor = True
        '
        'Btn_PrintToClipboard
        '
        Me.Btn_PrintToClipboard.Location = New System.Drawing.Point(6, 164)
        Me.Btn_PrintToClipboard.Name = "Btn_PrintToClipboard"
        Me.Btn_PrintToClipboard.Size = New System.Drawing.Size(165, 28)
        Me.Btn_PrintToClipboard.TabIndex = 3
        Me.Btn_PrintToClipboard.Text = "Copy to the clipboard"
        Me.Btn_PrintToClipboard.UseVisualStyleBackColor = True
        '
        'Btn_PrintToPrinter
        '
        Me.Btn_PrintToPrinter.Location = New System.Drawing.Point(182, 164)
        Me.Btn_PrintToPrinter.Name = "Btn_PrintToPrinter"
        Me.Btn_PrintToPrinter.Size = New System.Drawing.Size(165, 28)
        Me.Btn_PrintToPrinter.TabIndex = 4
        Me.Btn_PrintToPrinter.Text = "Print..."
        Me.Btn_PrintToPrinter.UseVisualStyleBackColor = True
        '
        'GB_Print
        '
        Me.GB_Print.Controls.Add(Me.Pic_PrintEcran)
        Me.GB_Print.Controls.Add(Me.Pic_PrintInfos)
        Me.GB_Print.Controls.Add(Me.Rtb_Print)
        Me.GB_Print.Location = New System.Drawing.Point(6, 198)
        Me.GB_Print.Name = "GB_Print"
        Me.GB_Print.Size = New System.Drawing.Size(341, 300)
        Me.GB_Print.TabIndex = 5
        Me.GB_Print.TabStop = False
        Me.GB_Print.Text = "Print preview"
        '
        'Pic_PrintEcran
        '
        Me.Pic_PrintEcran.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic_PrintEcran.Location = New System.Drawing.Point(6, 19)
        Me.Pic_PrintEcran.Name = "Pic_PrintEcran"
        Me.Pic_PrintEcran.Size = New System.Drawing.Size(329, 160)
        Me.Pic_PrintEcran.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_PrintEcran.TabIndex = 0
        Me.Pic_PrintEcran.TabStop = False
        '
        'Pic_PrintInfos
        '
        Me.Pic_PrintInfos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic_PrintInfos.Location = New System.Drawing.Point(6, 185)
        Me.Pic_PrintInfos.Name = "Pic_PrintInfos"
        Me.Pic_PrintInfos.Size = New System.Drawing.Size(329, 40)
        Me.Pic_PrintInfos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_PrintInfos.TabIndex = 1
        Me.Pic_PrintInfos.TabStop = False
        '
        'Rtb_Print
        '
        Me.Rtb_Print.Location = New System.Drawing.Point(6, 231)
        Me.Rtb_Print.Name = "Rtb_Print"
        Me.Rtb_Print.ReadOnly = True
        Me.Rtb_Print.Size = New System.Drawing.Size(329, 62)
        Me.Rtb_Print.TabIndex = 2
        Me.Rtb_Print.Text = ""
        '
        'TabInfo
        '
        Me.TabInfo.Controls.Add(Me.Rtb_Infos)
        Me.TabInfo.Location = New System.Drawing.Point(4, 22)
        Me.TabInfo.Name = "TabInfo"
        Me.TabInfo.Padding = New System.Windows.Forms.Padding(3)
        Me.TabInfo.Size = New System.Drawing.Size(353, 640)
        Me.TabInfo.TabIndex = 6
        Me.TabInfo.Text = "Infos"
        Me.TabInfo.UseVisualStyleBackColor = True
        '
        'Rtb_Infos
        '
        Me.Rtb_Infos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Rtb_Infos.Location = New System.Drawing.Point(3, 3)
        Me.Rtb_Infos.Name = "Rtb_Infos"
        Me.Rtb_Infos.ReadOnly = True
        Me.Rtb_Infos.Size = New System.Drawing.Size(347, 634)
        Me.Rtb_Infos.TabIndex = 0
        Me.Rtb_Infos.Text = ""
        '
        'FrmOscillo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(911, 694)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Btn_SetRangeToDefa)
        Me.Controls.Add(Me.Btn_ResetOff)
        Me.Controls.Add(Me.Btn_StartAutora)
        Me.Controls.Add(Me.Btn_ResetOffsets)
        Me.Controls.Add(Me.Btn_StartAutorange)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.Panel_QuickMenu)
        Me.Controls.Add(Me.StatusStrip1)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FrmOscillo"
        Me.Text = "Oscilloscope - V2.8"
        Me.ToolTip1.SetToolTip(Me.Btn_QuickZoom, "Zoom mode")
        Me.ToolTip1.SetToolTip(Me.Btn_QuickSelect, "Cursor selection mode")
        Me.ToolTip1.SetToolTip(Me.Btn_QuickDisplacement, "Displacement mode")
        Me.ToolTip1.SetToolTip(Me.Btn_CH1_Color, "Colour of channel 1")
        Me.ToolTip1.SetToolTip(Me.Btn_CH2_Color, "Colour of channel 2")
        Me.ToolTip1.SetToolTip(Me.Btn_CH3_Color, "Colour of channel 3")
        Me.ToolTip1.SetToolTip(Me.Btn_CH4_Color, "Colour of channel 4")
        Me.ToolTip1.SetToolTip(Me.Btn_CH5_Color, "Colour of channel 5")
        Me.ToolTip1.SetToolTip(Me.Btn_CH6_Color, "Colour of channel 6")
        Me.ToolTip1.SetToolTip(Me.Btn_CH7_Color, "Colour of channel 7")
        Me.ToolTip1.SetToolTip(Me.Btn_CH8_Color, "Colour of channel 8")
        Me.ToolTip1.SetToolTip(Me.Btn_LoadDevicesConfig, "Load the current configuration of the devices")
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_PrintEcran, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_PrintInfos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.ContextMenuStrip4.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel_QuickMenu.ResumeLayout(False)
        Me.Panel_QuickMenu.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabTimeBase.ResumeLayout(False)
        Me.TabTimeBase.PerformLayout()
        Me.TabMeasure.ResumeLayout(False)
        Me.TabMeasure.PerformLayout()
        Me.TabDisplay.ResumeLayout(False)
        Me.TabDisplay.PerformLayout()
        Me.TabSettings.ResumeLayout(False)
        Me.TabSettings.PerformLayout()
        Me.TabFiles.ResumeLayout(False)
        Me.TabFiles.PerformLayout()
        Me.TabPrint.ResumeLayout(False)
        Me.TabPrint.PerformLayout()
        Me.TabInfo.ResumeLayout(False)
        Me.TabInfo.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GB_TriggerState.ResumeLayout(False)
        Me.GB_TriggerState.PerformLayout()
        Me.GB_Display_Color.ResumeLayout(False)
        Me.GB_Display_Color.PerformLayout()
        Me.GB_Display_Grid.ResumeLayout(False)
        Me.GB_Display_Grid.PerformLayout()
        Me.GB_Display_Thickness.ResumeLayout(False)
        Me.GB_Display_Thickness.PerformLayout()
        Me.GP_Display_Points.ResumeLayout(False)
        Me.GP_Display_Points.PerformLayout()
        Me.GB_Display_Mask.ResumeLayout(False)
        Me.GB_Display_Mask.PerformLayout()
        Me.Gb_Communication.ResumeLayout(False)
        Me.Gb_Communication.PerformLayout()
        Me.Gb_Preferences.ResumeLayout(False)
        Me.Gb_Preferences.PerformLayout()
        Me.GB_Print.ResumeLayout(False)
        Me.GB_Print.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Lbl_TrigPosX As System.Windows.Forms.Label
    Friend WithEvents Lbl_TrigPosY As System.Windows.Forms.Label
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Panel_QuickMenu As System.Windows.Forms.Panel
    Friend WithEvents Btn_QuickZoom As System.Windows.Forms.Button
    Friend WithEvents Btn_QuickSelect As System.Windows.Forms.Button
    Friend WithEvents Lbl_UnderlineQuickZoom As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnderlineQuickSelect As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnderlineQuickSizeAll As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickDisplacement As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS1_ZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS1_ZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS1_ViewAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS1_ZoomXonly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS1_AdjustTheRange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GB_Print As System.Windows.Forms.GroupBox
    Friend WithEvents Pic_PrintInfos As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_PrintEcran As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS2_Left As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS2_Right As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS2_Up As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS2_Down As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Lbl_ColoredTrigPosY As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TimAffichage As System.Windows.Forms.Timer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Txt_OffsetCH1 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_RangeCH1 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_DiminuerRangeCH1 As System.Windows.Forms.Button
    Friend WithEvents Btn_AugmenterRangeCH1 As System.Windows.Forms.Button
    Friend WithEvents TabTimeBase As System.Windows.Forms.TabPage
    Friend WithEvents TabMeasure As System.Windows.Forms.TabPage
    Friend WithEvents TabDisplay As System.Windows.Forms.TabPage
    Friend WithEvents TabSettings As System.Windows.Forms.TabPage
    Friend WithEvents TabFiles As System.Windows.Forms.TabPage
    Friend WithEvents Btn_ExportCSVtrace As System.Windows.Forms.Button
    Friend WithEvents Btn_SaveTrace As System.Windows.Forms.Button
    Friend WithEvents Btn_LoadTrace As System.Windows.Forms.Button
    Friend WithEvents TabPrint As System.Windows.Forms.TabPage
    Friend WithEvents Chk_PrintMeasureData As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_PrintToClipboard As System.Windows.Forms.Button
    Friend WithEvents Btn_PrintToPrinter As System.Windows.Forms.Button
    Friend WithEvents Rtb_Print As System.Windows.Forms.RichTextBox
    Friend WithEvents TabInfo As System.Windows.Forms.TabPage
    Friend WithEvents Rtb_Infos As System.Windows.Forms.RichTextBox
    Friend WithEvents Btn_StopRefresh As System.Windows.Forms.Button
    Friend WithEvents Btn_Stop As System.Windows.Forms.Button
    Friend WithEvents Btn_Refresh As System.Windows.Forms.Button
    Friend WithEvents Btn_Start As System.Windows.Forms.Button
    Friend WithEvents Btn_CH8_Color As System.Windows.Forms.Button
    Friend WithEvents Btn_CH7_Color As System.Windows.Forms.Button
    Friend WithEvents Btn_CH6_Color As System.Windows.Forms.Button
    Friend WithEvents Btn_CH5_Color As System.Windows.Forms.Button
    Friend WithEvents Btn_CH4_Color As System.Windows.Forms.Button
    Friend WithEvents Btn_CH3_Color As System.Windows.Forms.Button
    Friend WithEvents Btn_CH2_Color As System.Windows.Forms.Button
    Friend WithEvents Btn_CH1_Color As System.Windows.Forms.Button
    Friend WithEvents Lbl_CH8 As System.Windows.Forms.Label
    Friend WithEvents Txt_SignalOnCH8 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_CH7 As System.Windows.Forms.Label
    Friend WithEvents Txt_SignalOnCH7 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_CH6 As System.Windows.Forms.Label
    Friend WithEvents Txt_SignalOnCH6 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_CH5 As System.Windows.Forms.Label
    Friend WithEvents Txt_SignalOnCH5 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_CH4 As System.Windows.Forms.Label
    Friend WithEvents Txt_SignalOnCH4 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_CH3 As System.Windows.Forms.Label
    Friend WithEvents Txt_SignalOnCH3 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_CH2 As System.Windows.Forms.Label
    Friend WithEvents Txt_SignalOnCH2 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_CH1 As System.Windows.Forms.Label
    Friend WithEvents Txt_SignalOnCH1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Cbo_TimeBase As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_TimeBaseLegend1 As System.Windows.Forms.Label
    Friend WithEvents GB_Display_Mask As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_ChangeMaskCH8 As System.Windows.Forms.Button
    Friend WithEvents Btn_ChangeMaskCH7 As System.Windows.Forms.Button
    Friend WithEvents Btn_ChangeMaskCH6 As System.Windows.Forms.Button
    Friend WithEvents Btn_ChangeMaskCH5 As System.Windows.Forms.Button
    Friend WithEvents Btn_ChangeMaskCH4 As System.Windows.Forms.Button
    Friend WithEvents Btn_ChangeMaskCH3 As System.Windows.Forms.Button
    Friend WithEvents Btn_ChangeMaskCH2 As System.Windows.Forms.Button
    Friend WithEvents Btn_ChangeMaskCH1 As System.Windows.Forms.Button
    Friend WithEvents Txt_MasqueCH8 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MasqueCH7 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MasqueCH6 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MasqueCH5 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MasqueCH4 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MasqueCH3 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MasqueCH2 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MasqueCH1 As System.Windows.Forms.TextBox
    Friend WithEvents GB_Display_Grid As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Origin As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_VerticalGrid As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_HorizontalGrid As System.Windows.Forms.CheckBox
    Friend WithEvents GB_Display_Thickness As System.Windows.Forms.GroupBox
    Friend WithEvents Opt_Thickness3 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Thickness2 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Thickness1 As System.Windows.Forms.RadioButton
    Friend WithEvents ShapeContainer1 As PowerPacks.ShapeContainer
    Friend WithEvents LineShape3 As PowerPacks.LineShape
    Friend WithEvents LineShape2 As PowerPacks.LineShape
    Friend WithEvents LineShape1 As PowerPacks.LineShape
    Friend WithEvents GB_Display_Color As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_GridColor As System.Windows.Forms.Button
    Friend WithEvents Btn_ScreenColor As System.Windows.Forms.Button
    Friend WithEvents Lbl_Display_Grid As System.Windows.Forms.Label
    Friend WithEvents Lbl_Display_Background As System.Windows.Forms.Label
    Friend WithEvents GP_Display_Points As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Opt_StepLine As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Line As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Point As System.Windows.Forms.RadioButton
    Friend WithEvents Lbl_LegendMask As System.Windows.Forms.Label
    Friend WithEvents Btn_HelpTriggerMask As System.Windows.Forms.Button
    Friend WithEvents Lbl_LegendMask15 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask14 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask13 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask12 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask11 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask10 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask9 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask8 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask7 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask6 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask5 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_LegendMask0 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask0 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask5 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask6 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask7 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask8 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask9 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask10 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask11 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask12 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask13 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask14 As System.Windows.Forms.Label
    Friend WithEvents Lbl_BitMask15 As System.Windows.Forms.Label
    Friend WithEvents Lbl_TriggerPositionUnit As System.Windows.Forms.Label
    Friend WithEvents Txt_TriggerPosition As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_TriggerPosition As System.Windows.Forms.Label
    Friend WithEvents Cbo_TriggerType As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_TriggeType As System.Windows.Forms.Label
    Friend WithEvents Txt_TriggerLevel As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_TriggerLevel As System.Windows.Forms.Label
    Friend WithEvents Cbo_TriggerSource As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_TriggerSource As System.Windows.Forms.Label
    Friend WithEvents TimTrigger As System.Windows.Forms.Timer
    Friend WithEvents Lbl_ChannelTrigValue As System.Windows.Forms.Label
    Friend WithEvents Lbl_CursorT1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_CursorT2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TimNotifications As System.Windows.Forms.Timer
    Friend WithEvents Lbl_TimeBaseLegend2 As System.Windows.Forms.Label
    Friend WithEvents GB_TriggerState As System.Windows.Forms.GroupBox
    Friend WithEvents ShapeContainer2 As PowerPacks.ShapeContainer
    Friend WithEvents Shp_StateCH8 As PowerPacks.OvalShape
    Friend WithEvents Shp_StateCH7 As PowerPacks.OvalShape
    Friend WithEvents Shp_StateCH6 As PowerPacks.OvalShape
    Friend WithEvents Shp_StateCH5 As PowerPacks.OvalShape
    Friend WithEvents Shp_StateCH4 As PowerPacks.OvalShape
    Friend WithEvents Shp_StateCH3 As PowerPacks.OvalShape
    Friend WithEvents Shp_StateCH2 As PowerPacks.OvalShape
    Friend WithEvents Shp_StateCH1 As PowerPacks.OvalShape
    Friend WithEvents Rtb_AdditionalTitleOnPrint As System.Windows.Forms.RichTextBox
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS3_AddAnnotation As ToolStripMenuItem
    Friend WithEvents CMS3_RemoveAnnotation As ToolStripMenuItem
    Friend WithEvents CMS3_ClearAllAnnotations As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffset As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffsetCH1 As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffsetCH2 As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffsetCH3 As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffsetCH4 As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffsetCH5 As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffsetCH6 As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffsetCH7 As ToolStripMenuItem
    Friend WithEvents CMS1_AutoOffsetCH8 As ToolStripMenuItem
    Friend WithEvents CMS1_ResetCursors As ToolStripMenuItem
    Friend WithEvents Cbo_Measure4 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_Measure3 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_Measure2 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_Measure1 As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_MeasureValue4 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MeasureValue3 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MeasureValue2 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MeasureValue1 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_MeasureEgal4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureEgal3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureEgal2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureEgal1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_SelectTheMesure As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureUnit4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureUnit3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureUnit2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureUnit1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_dT As System.Windows.Forms.Label
    Friend WithEvents Lbl_TrigLevelUnit As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureOn4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureOn3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureOn2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_MeasureOn1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_SelectTheChannel As System.Windows.Forms.Label
    Friend WithEvents Cbo_ChannelSelect4 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_ChannelSelect3 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_ChannelSelect2 As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_ChannelSelect1 As System.Windows.Forms.ComboBox
    Friend WithEvents Gb_Preferences As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_LoadDefaultConfig As System.Windows.Forms.Button
    Friend WithEvents Gb_Communication As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_LoadDevicesConfig As System.Windows.Forms.Button
    Friend WithEvents Btn_Connect As System.Windows.Forms.Button
    Friend WithEvents Chk_SplashScreen As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_HelpTrigger As System.Windows.Forms.Button
    Friend WithEvents Rtb_AdditionalCommentOnPrint As System.Windows.Forms.RichTextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ContextMenuStrip4 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS4_SetThisChannelToOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Toolstrip_ConnectionStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CMS4_SetAllChannelsToOff As ToolStripMenuItem
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Txt_OffsetCH2 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_RangeCH2 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_DiminuerRangeCH2 As System.Windows.Forms.Button
    Friend WithEvents Btn_AugmenterRangeCH2 As System.Windows.Forms.Button
    Friend WithEvents Txt_OffsetCH8 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_OffsetCH7 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_OffsetCH6 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_OffsetCH5 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_OffsetCH4 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_OffsetCH3 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_RangeCH8 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_RangeCH7 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_RangeCH6 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_RangeCH5 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_RangeCH4 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_RangeCH3 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_DiminuerRangeCH8 As System.Windows.Forms.Button
    Friend WithEvents Btn_AugmenterRangeCH8 As System.Windows.Forms.Button
    Friend WithEvents Btn_DiminuerRangeCH7 As System.Windows.Forms.Button
    Friend WithEvents Btn_AugmenterRangeCH7 As System.Windows.Forms.Button
    Friend WithEvents Btn_DiminuerRangeCH6 As System.Windows.Forms.Button
    Friend WithEvents Btn_AugmenterRangeCH6 As System.Windows.Forms.Button
    Friend WithEvents Btn_DiminuerRangeCH5 As System.Windows.Forms.Button
    Friend WithEvents Btn_AugmenterRangeCH5 As System.Windows.Forms.Button
    Friend WithEvents Btn_DiminuerRangeCH4 As System.Windows.Forms.Button
    Friend WithEvents Btn_AugmenterRangeCH4 As System.Windows.Forms.Button
    Friend WithEvents Btn_DiminuerRangeCH3 As System.Windows.Forms.Button
    Friend WithEvents Btn_AugmenterRangeCH3 As System.Windows.Forms.Button
    Friend WithEvents Chk_InvertCH8 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InvertCH7 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InvertCH6 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InvertCH5 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InvertCH4 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InvertCH3 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InvertCH2 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_InvertCH1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitCH8 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitCH7 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitCH6 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitCH5 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitCH4 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitCH3 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitCH2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_UnitCH1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_StartAutora As System.Windows.Forms.Button
    Friend WithEvents Btn_SetRangeToDefa As System.Windows.Forms.Button
    Friend WithEvents Btn_ResetOff As System.Windows.Forms.Button
    Friend WithEvents Btn_Debug As System.Windows.Forms.Button
    Friend WithEvents Btn_FichierLog As System.Windows.Forms.Button
    Friend WithEvents Lbl_TimeBaseValue As System.Windows.Forms.Label
    Friend WithEvents Btn_StartAutorange As System.Windows.Forms.Button
    Friend WithEvents Btn_ResetOffsets As System.Windows.Forms.Button
End Class
