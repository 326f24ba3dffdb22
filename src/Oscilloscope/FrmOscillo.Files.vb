' Handles the oscilloscope's file side: resetting display defaults, pulling settings from the
' connected drives, reading trace files in two text formats, and keeping a file of memorized
' configurations. A trace file is parsed line by line into the shared Channel entries and their
' controls, and the caller then refreshes scale, series, statistics and range. The configuration
' file holds "[Configuration]" blocks, most recent first, each identified by the set of drives its
' used channels point to. SaveCurrentConfiguration snapshots the screen, puts that snapshot first
' and drops any older block for the same drives. LoadMemorizedConfiguration applies the first
' block whose drives are all in DeviceList, and combo selections made by code are wrapped in
' NoEvent.
Imports System.IO
Imports DriveInterface
Imports DriveInterface.ClsDrive
Imports DriveInterface.ClsDrive.AnalyserMode
Imports DriveInterface.ClsDrive.CaptureModeOscillo
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

#Region "GestionFichiers"

    ''' <summary>
    ''' After the user confirms, deletes the memorized configuration file and resets every colour,
    ''' the form bounds and the eight channel colours to fixed values. Any exception is only logged,
    ''' and changes made before the failure stay on screen.
    ''' </summary>
    Private Sub Btn_LoadDefaultConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_LoadDefaultConfig.Click
        'lecture de la configuration par defaut

        Try

            ' Cancel leaves both the file and the display untouched.
            If MsgBox("The default configuration will be loaded." + vbCrLf + "Please confirm.", MsgBoxStyle.OkCancel + MsgBoxStyle.Question) = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            'effacement du fichier de config
            Dim Scope_ConfigFilename As String = AllUsersDataPath + "\DriveStudio\Oscilloscope\V2\OscilloScan.cfg"

            ' Deleting the file removes every memorized block, so LoadMemorizedConfiguration finds
            ' nothing until SaveCurrentConfiguration writes the file again. The path must stay
            ' identical to ConfigurationFileName.
            If File.Exists(Scope_ConfigFilename) Then
                File.Delete(Scope_ConfigFilename)
            End If

            ' Each colour is set on both the picker button and the chart element, so the two stay
            ' in step. GlobalVariable.Screen is set too.
            Btn_ScreenColor.BackColor = System.Drawing.Color.White
            Chart1.ChartAreas(0).BackColor = System.Drawing.Color.White
            GlobalVariable.Screen.BackColor = System.Drawing.Color.White
            Chart1.Series("CursorT1").Color = System.Drawing.Color.Red
            Chart1.Series("CursorT2").Color = System.Drawing.Color.Red
            Btn_GridColor.BackColor = System.Drawing.Color.DimGray
            Chart1.ChartAreas(0).AxisX.MajorGrid.LineColor = System.Drawing.Color.DimGray
            Chart1.ChartAreas(0).AxisY.MajorGrid.LineColor = System.Drawing.Color.DimGray
            Chart1.Series("X_Origin").Color = System.Drawing.Color.DimGray
            Chart1.Series("Y_Origin").Color = System.Drawing.Color.DimGray

            ' Fixed size, placed at the top-left corner of the screen.
            Me.Height = 733
            Me.Width = 1145
            Me.Left = 0
            Me.Top = 0

            Btn_CH1_Color.BackColor = System.Drawing.Color.Fuchsia
            Chart1.Series("Channel_1").Color = System.Drawing.Color.Fuchsia

            ' A channel label takes the channel colour only when a signal is assigned, otherwise
            ' gray. The same rule repeats for channels 2 to 8, using Channel indices 1 to 7.
            If GlobalVariable.Channel(0).SignalName <> "" Then
                Txt_SignalOnCH1.ForeColor = System.Drawing.Color.Fuchsia
            Else
                Txt_SignalOnCH1.ForeColor = System.Drawing.Color.Gray
            End If

            Btn_CH2_Color.BackColor = System.Drawing.Color.Green
            Chart1.Series("Channel_2").Color = System.Drawing.Color.Green

            If GlobalVariable.Channel(1).SignalName <> "" Then
                Txt_SignalOnCH2.ForeColor = System.Drawing.Color.Green
            Else
                Txt_SignalOnCH2.ForeColor = System.Drawing.Color.Gray
            End If

            Btn_CH3_Color.BackColor = System.Drawing.Color.Navy
            Chart1.Series("Channel_3").Color = System.Drawing.Color.Navy

            If GlobalVariable.Channel(2).SignalName <> "" Then
                Txt_SignalOnCH3.ForeColor = System.Drawing.Color.Navy
            Else
                Txt_SignalOnCH3.ForeColor = System.Drawing.Color.Gray
            End If

            Btn_CH4_Color.BackColor = System.Drawing.Color.Blue
            Chart1.Series("Channel_4").Color = System.Drawing.Color.Blue

            If GlobalVariable.Channel(3).SignalName <> "" Then
                Txt_SignalOnCH4.ForeColor = System.Drawing.Color.Blue
            Else
                Txt_SignalOnCH4.ForeColor = System.Drawing.Color.Gray
            End If

            Btn_CH5_Color.BackColor = System.Drawing.Color.Purple
            Chart1.Series("Channel_5").Color = System.Drawing.Color.Purple

            If GlobalVariable.Channel(4).SignalName <> "" Then
                Txt_SignalOnCH5.ForeColor = System.Drawing.Color.Purple
            Else
                Txt_SignalOnCH5.ForeColor = System.Drawing.Color.Gray
            End If

            Btn_CH6_Color.BackColor = System.Drawing.Color.MediumTurquoise
            Chart1.Series("Channel_6").Color = System.Drawing.Color.MediumTurquoise

            If GlobalVariable.Channel(5).SignalName <> "" Then
                Txt_SignalOnCH6.ForeColor = System.Drawing.Color.MediumTurquoise
            Else
                Txt_SignalOnCH6.ForeColor = System.Drawing.Color.Gray
            End If

            Btn_CH7_Color.BackColor = System.Drawing.Color.Coral
            Chart1.Series("Channel_7").Color = System.Drawing.Color.Coral

            If GlobalVariable.Channel(6).SignalName <> "" Then
                Txt_SignalOnCH7.ForeColor = System.Drawing.Color.Coral
            Else
                Txt_SignalOnCH7.ForeColor = System.Drawing.Color.Gray
            End If

            Btn_CH8_Color.BackColor = System.Drawing.Color.Olive
            Chart1.Series("Channel_8").Color = System.Drawing.Color.Olive

            If GlobalVariable.Channel(7).SignalName <> "" Then
                Txt_SignalOnCH8.ForeColor = System.Drawing.Color.Olive
            Else
                Txt_SignalOnCH8.ForeColor = System.Drawing.Color.Gray
            End If

            ' Runs after all the colour assignments above.
            RefreshCursorLabelBGColor()

        Catch ex As Exception
            ' Only a log entry is written; the user sees no message.
            MessageToLogFile("Erreur dans la procédure Btn_LoadDefaultConfig_Click du module FrmOscillo")
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing without a connected drive. It refuses the whole operation if any entry of
    ''' DeviceList is a multi-axis device. Otherwise it clears the screen, reads the drives'
    ''' parameters and writes them at once into the configuration file as the block for these
    ''' drives.
    ''' </summary>
    Private Sub Btn_LoadDevicesConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_LoadDevicesConfig.Click
        'chargement des parametres actuels de la carte

        If AtLeastOneDriveConnected Then

            ' Every device is checked before anything changes, so a refusal leaves the interface
            ' as it was.
            For i As Integer = LBound(DeviceList) To UBound(DeviceList)

                If DeviceList(i).MultiAxisDevice = True Then
                    MsgBox("Unauthorized operation for this type of device!", MsgBoxStyle.Information, "Information")
                    Exit Sub
                End If
            Next

            ClearInterface()

            ' Must run before the save, so that the snapshot taken by SaveCurrentConfiguration
            ' holds the parameters just read.
            ReadDevicesParameters()

            'Sauvegarde immédiate dans le fichier de config
            SaveCurrentConfiguration()

            ReadTriggerStatus()

        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick one trace file, stops any live connection, resets the channels and zoom,
    ''' then calls the parser that matches the extension. Only when parsing succeeds are the
    ''' display, graph tab and window title refreshed.
    ''' </summary>
    Private Sub Btn_LoadTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_LoadTrace.Click
        'chargement d'un fichier contenant les parametres + signaux 

        With OpenFileDialog1
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = "sco"
            .DereferenceLinks = True
            ' Two filters: the first offers current *.sco files, the second older *.osc files.
            .Filter = "Oscilloscope files (*.sco)|*.sco|Oscilloscope files - old version (*.osc)|*.osc"
            .Multiselect = False
            .RestoreDirectory = True
            .ShowReadOnly = False
            .ReadOnlyChecked = False
            .Title = "Please select an oscilloscope file"
            .FileName = ""
            .ValidateNames = True

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                'Arret des lectures en cours:
                If ConnectedOnServer Then
                    DisconnectFromDevices()
                End If

                ' Runs before parsing because neither parser ever sets Selected back to False;
                ' they only set it to True for the channels the file names.
                InitCanauxEtSeries()

                ZoomOutAll()

                MessageInfos("Loading file in progress...", Color.Black)

                Dim ResultOfStreamReading As Boolean
                ' The extension is upper-cased before comparing, so ".osc" and ".OSC" take the
                ' same branch.
                If Path.GetExtension(OpenFileDialog1.FileName).ToUpper = ".OSC" Then
                    ResultOfStreamReading = ExtractDataFromOldFile(OpenFileDialog1.FileName)
                    ' This message appears whatever the parser returns; a failure is reported
                    ' afterwards by the decoding-error box.
                    MessageInfos("File conversion ok!", Color.Black)
                ElseIf Path.GetExtension(OpenFileDialog1.FileName).ToUpper = ".SCO" Then
                    ResultOfStreamReading = ExtractDataFromFile(OpenFileDialog1.FileName)
                    MessageInfos("File reading ok!", Color.Black)
                Else
                    'Ce n'est pas un fichier .OSC ou .SCO:
                    MessageInfos("The selected file is not an oscilloscope file!", Color.Red)
                    MsgBox("The selected file is not an oscilloscope file!", MsgBoxStyle.Critical)
                    ' By this point the channels and zoom have already been reset, so the previous
                    ' trace is no longer shown.
                    Exit Sub
                End If

                ' On failure nothing is refreshed, and the channels keep whatever the parser
                ' filled in before its exception.
                If ResultOfStreamReading = True Then

                    MessageInfos("Current file: " & OpenFileDialog1.FileName, Color.Black)

                    MAJ_FacteurEchelle()
                    MAJ_Series(True)
                    MAJ_StatisquesSignal()

                    ' Runs after series and statistics are rebuilt from the new points.
                    Autorange()

                    'Passage devant l'affichage du graphe
                    TabControl1.SelectedIndex = 0

                    'Ajoute le nom de fichier dans le nom de la page pour pouvoir le retrouver dans le bureau windows
                    Me.Text = "Oscilloscope - V2.8 - Current file: " & OpenFileDialog1.FileName

                Else
                    ' The log entry written by the parser carries the detail; this box carries
                    ' none.
                    MsgBox("File decoding error!", MsgBoxStyle.Critical)
                End If

            End If

        End With
    End Sub

    ''' <summary>
    ''' Reads an old *.osc trace with at most four channels. Each tag is found with InStr anywhere
    ''' in the line, and its value is the text after the tag's length. Header lines set the time
    ''' base and sampling factor. Each "Channel n:" line starts a new channel and resets the name
    ''' parts and the sample counter. "NumberOfSamples:" composes the signal name, and each
    ''' "SampleValue:" appends one point. Returns True after rebuilding the trigger sources, or
    ''' False after logging any exception.
    ''' </summary>
    Private Function ExtractDataFromOldFile(ByVal FilePath As String) As Boolean
        'fonction permettant de lire un fichier texte au format *.osc anterieur a la version 2.2
        Dim DataRecord As String
        ' Divisor in the sampling factor, equal to the MinimumSamplingTime given to every channel.
        ' With TimeBase 100 and SamplesPerScreen 1000, Fe = 100 * 10 / 1000 / 0.5 = 2.
        Dim Facteur As Double = 0.5
        Dim Fe As Double
        Dim CH As Integer
        Dim TimeBaseValue As Double
        Dim SignalName As String = ""
        Dim IndexSubIndex As String = ""
        Dim SlaveName As String = ""
        Dim Compteur As Integer
        Dim SamplesPerScreen As Integer
        Dim LaTrace As StreamReader = Nothing

        Try
            'ouverture du fichier texte *.osc en lecture
            LaTrace = My.Computer.FileSystem.OpenTextFileReader(FilePath)

            ' Starts at -1 so the first SampleValue lands at index 0.
            Compteur = -1

            Do While LaTrace.EndOfStream <> True
                ' A ";" anywhere in the line, not only at its start, makes the whole line ignored.
                DataRecord = LaTrace.ReadLine

                'lecture d'une ligne mais avant on teste si ce n'est pas un commentaire
                If InStr(DataRecord, ";") = 0 Then

                    ' The offset of 10 is the length of "TimeBase: ". The string is converted
                    ' implicitly into TimeBaseValue.
                    If InStr(1, DataRecord, "TimeBase: ") <> 0 Then
                        TimeBaseValue = Mid(DataRecord, InStr(1, DataRecord, "TimeBase: ") + 10)

                        ' Needs an exact text match. For example "250" selects index 5, and a
                        ' value not in this list leaves the combo as it was while TimeBaseValue
                        ' still takes the value.
                        Select Case Mid(DataRecord, InStr(1, DataRecord, "TimeBase: ") + 10)
                            Case "12.5" : Cbo_TimeBase.SelectedIndex = 0
                            Case "25" : Cbo_TimeBase.SelectedIndex = 1
                            Case "50" : Cbo_TimeBase.SelectedIndex = 2
                            Case "100" : Cbo_TimeBase.SelectedIndex = 3
                            Case "200" : Cbo_TimeBase.SelectedIndex = 4
                            Case "250" : Cbo_TimeBase.SelectedIndex = 5
                            Case "500" : Cbo_TimeBase.SelectedIndex = 6
                            Case "1000" : Cbo_TimeBase.SelectedIndex = 7
                            Case "2000" : Cbo_TimeBase.SelectedIndex = 8
                            Case "2500" : Cbo_TimeBase.SelectedIndex = 9
                            Case "5000" : Cbo_TimeBase.SelectedIndex = 10
                            Case "10000" : Cbo_TimeBase.SelectedIndex = 11
                            Case "20000" : Cbo_TimeBase.SelectedIndex = 12
                            Case "25000" : Cbo_TimeBase.SelectedIndex = 13
                            Case "50000" : Cbo_TimeBase.SelectedIndex = 14
                            Case "100000" : Cbo_TimeBase.SelectedIndex = 15
                            Case "200000" : Cbo_TimeBase.SelectedIndex = 16
                        End Select

                    ElseIf InStr(1, DataRecord, "TrigDelay: ") <> 0 Then
                        ' Commas become points because Val only reads "." as the decimal mark, so
                        ' "1,5" gives 1.5. Val also stops at the first character it cannot read.
                        Txt_TriggerPosition.Text = Val(Replace(Mid(DataRecord, InStr(1, DataRecord, "TrigDelay: ") + 11), ",", "."))
                    ElseIf InStr(1, DataRecord, "SamplesPerScreen: ") <> 0 Then
                        ' Fe uses the TimeBase read earlier, so TimeBase must come before
                        ' SamplesPerScreen in the file. A SamplesPerScreen of 0 makes this Double
                        ' division give an infinite or NaN value instead of raising.
                        SamplesPerScreen = Val(Mid(DataRecord, InStr(1, DataRecord, "SamplesPerScreen: ") + 18))
                        Fe = TimeBaseValue * 10 / SamplesPerScreen / Facteur
                    ElseIf InStr(1, DataRecord, "Resolution: 1/1") = 0 Then
                        If InStr(1, DataRecord, "Resolution: 1/2") = 0 Then
                            If InStr(1, DataRecord, "Resolution: 1/4") = 0 Then
                                If InStr(1, DataRecord, "Resolution: 1/8") = 0 Then
                                    ' The old format has only Channel 1 to 4. Each header clears
                                    ' the name parts and counter so values from the previous
                                    ' channel cannot carry over.
                                    If InStr(1, DataRecord, "Channel 1: ") <> 0 Then
                                        CH = 0
                                        Channel(CH).MinimumSamplingTime = 0.5
                                        Channel(CH).Selected = True
                                        Compteur = -1
                                        SlaveName = ""
                                        SignalName = ""
                                        IndexSubIndex = ""
                                    ElseIf InStr(1, DataRecord, "Channel 2: ") <> 0 Then
                                        CH = 1
                                        Channel(CH).MinimumSamplingTime = 0.5
                                        Channel(CH).Selected = True
                                        Compteur = -1
                                        SlaveName = ""
                                        SignalName = ""
                                        IndexSubIndex = ""
                                    ElseIf InStr(1, DataRecord, "Channel 3: ") <> 0 Then
                                        CH = 2
                                        Channel(CH).MinimumSamplingTime = 0.5
                                        Channel(CH).Selected = True
                                        Compteur = -1
                                        SlaveName = ""
                                        SignalName = ""
                                        IndexSubIndex = ""
                                    ElseIf InStr(1, DataRecord, "Channel 4: ") <> 0 Then
                                        CH = 3
                                        Channel(CH).MinimumSamplingTime = 0.5
                                        Channel(CH).Selected = True
                                        Compteur = -1
                                        SlaveName = ""
                                        SignalName = ""
                                        IndexSubIndex = ""
                                    ElseIf InStr(1, DataRecord, "AxisNameOrID: ") <> 0 Then
                                        ' Offsets 14, 12 and 16 in the branches below are the
                                        ' lengths of their tags, trailing space included.
                                        SlaveName = Mid(DataRecord, InStr(1, DataRecord, "AxisNameOrID: ") + 14)
                                    ElseIf InStr(1, DataRecord, "SignalName: ") <> 0 Then
                                        SignalName = Mid(DataRecord, InStr(1, DataRecord, "SignalName: ") + 12)
                                    ElseIf InStr(1, DataRecord, "Index/SubIndex:") <> 0 Then
                                        IndexSubIndex = Mid(DataRecord, InStr(1, DataRecord, "Index/SubIndex: ") + 16)
                                    ElseIf InStr(1, DataRecord, "SignalUnit: ") <> 0 Then
                                        ' The label keeps the unit as written, while the channel
                                        ' stores it without "/div": "V/div" shows "V/div" and
                                        ' stores "V".
                                        TabLblUnitCH(CH).Text = Mid(DataRecord, InStr(1, DataRecord, "SignalUnit: ") + 12)
                                        Channel(CH).SignalUnit = Replace(Mid(DataRecord, InStr(1, DataRecord, "SignalUnit: ") + 12), "/div", "")
                                    ElseIf InStr(1, DataRecord, "AcquisitionType: ") <> 0 Then
                                        If InStr(1, DataRecord, "Digital") <> 0 Then

                                        End If
                                    ElseIf InStr(1, DataRecord, "NumberOfSamples: ") <> 0 Then
                                        ' The name is composed here, so AxisNameOrID, SignalName
                                        ' and Index/SubIndex must precede NumberOfSamples within a
                                        ' channel. For example "Speed", "6064/00" and "Axis1" give
                                        ' "Speed (6064/00) on Axis1"; without an index it is
                                        ' "Speed on Axis1".
                                        If IndexSubIndex <> "" Then
                                            Channel(CH).SignalName = SignalName & " (" & IndexSubIndex & ") on " & SlaveName
                                            TabTxtSignalOnCH(CH).Text = SignalName & " (" & IndexSubIndex & ") on " & SlaveName
                                        Else
                                            Channel(CH).SignalName = SignalName & " on " & SlaveName
                                            TabTxtSignalOnCH(CH).Text = SignalName & " on " & SlaveName
                                        End If

                                        Channel(CH).PointsNbr = Val(Mid(DataRecord, InStr(1, DataRecord, "NumberOfSamples: ") + 17))
                                        ' Every channel gets the same Fe from the header.
                                        Channel(CH).SamplingFactor = Fe
                                    ElseIf InStr(1, DataRecord, "SampleValue: ") <> 0 Then
                                        ' The array grows by one element per sample. Its final
                                        ' size is the count of SampleValue lines, whatever
                                        ' NumberOfSamples said.
                                        Compteur = Compteur + 1

                                        ReDim Preserve Channel(CH).Points(Compteur)
                                        Channel(CH).Points(Compteur) = Val(Replace(Mid(DataRecord, InStr(1, DataRecord, "SampleValue: ") + 13), ",", "."))
                                    End If

                                End If
                            End If
                        End If
                    End If

                End If
            Loop

            ' The reader is closed on this path and in the Catch, so the file is released either
            ' way.
            LaTrace.Close()
            ' Runs once every channel in the file has been marked Selected.
            UpdateTriggerSources()
            Return True

        Catch ex As Exception
            If LaTrace IsNot Nothing Then LaTrace.Close()
            MessageToLogFile("Erreur dans la procédure ExtractDataFromOldFile du module FrmOscillo")
            Return False
        End Try

    End Function

    'Lecture d'une trace *.sco (V2) : une ligne "Tag: valeur" par donnée, les lignes commençant par ";" sont des commentaires.
    'En-tête : TimeBase (une des valeurs de TimeBase), TrigDelay, TrigLevel. Puis pour chaque voie : "Channel: n" (1 à 8),
    'DeviceName, DeviceNodeID, DeviceSerialNumber, DeviceChannelNumber, SignalIndex et SignalSubIndex (hexa), SignalName,
    'SignalUnit, SignalType, SignalLength, SignalRange, MinimumSamplingTime, SamplingFactor, Signe, UnitFactor, Offset,
    'Mask, Color (ARGB), NumberOfSamples, puis une ligne "SampleValue: v" par échantillon.
    Private Function ExtractDataFromFile(ByVal FilePath As String) As Boolean
        ' -1 means no "Channel:" line seen yet; channel tags met before the first one are ignored.
        Dim CH As Integer = -1
        Dim Compteur As Integer
        Dim Pos As Integer, Tag As String, Valeur As String, Nombre As Double

        Try
            ' The whole file is read into memory first. Each line is split at its first ": ".
            For Each DataRecord As String In File.ReadAllLines(FilePath)
                Pos = InStr(DataRecord, ": ")
                ' Lines starting with ";" and lines without ": " are skipped.
                If DataRecord.StartsWith(";") Or Pos = 0 Then Continue For
                ' Only the tag is trimmed, and the value keeps everything after the first ": ".
                ' "SignalName: A: B" gives tag "SignalName" and value "A: B".
                Tag = Trim(Mid(DataRecord, 1, Pos - 1))
                Valeur = Mid(DataRecord, Pos + 2)
                ' Computed for every line, text values included; for text that is not a number Val
                ' gives 0.
                Nombre = Val(Replace(Valeur, ",", "."))

                Select Case Tag
                    Case "TimeBase"
                        'Une base de temps non numérique ou hors liste refuse le fichier
                        Dim Indice As Integer = Array.IndexOf(TimeBase, Double.Parse(Valeur, Globalization.CultureInfo.InvariantCulture))
                        If Indice < 0 Then Return False
                        ' NoEvent is raised only around the selection made by code, the same
                        ' pattern used for the other combos in this file.
                        NoEvent = True
                        Cbo_TimeBase.SelectedIndex = Indice
                        NoEvent = False
                    Case "TrigDelay"
                        ' The Double is turned into text implicitly, so the box shows it in the
                        ' current culture's format.
                        Txt_TriggerPosition.Text = Nombre
                    Case "TrigLevel"
                        Txt_TriggerLevel.Text = Nombre
                    Case "Channel"
                        ' File channels are numbered 1 to 8: "Channel: 3" gives index 2. Any other
                        ' number refuses the whole file, though values already assigned stay in
                        ' place.
                        CH = CInt(Valeur) - 1
                        If CH < 0 Or CH > 7 Then Return False
                        Channel(CH).Selected = True
                        ' Clearing the points and setting the counter to -1 makes this channel's
                        ' samples start again at index 0.
                        Channel(CH).Points = Nothing
                        Compteur = -1
                    Case Else
                        If CH < 0 Then Continue For
                        With Channel(CH)
                            Select Case Tag
                                Case "DeviceName" : .DeviceName = Valeur
                                Case "DeviceNodeID" : .DeviceNodeID = Nombre
                                Case "DeviceSerialNumber" : .DeviceSerialNumber = Nombre
                                Case "DeviceChannelNumber" : .DeviceChannelNumber = Nombre
                                ' Index and sub-index are stored in hexadecimal: "6064" becomes
                                ' &H6064 = 24676. Text that is not valid hexadecimal raises, and
                                ' the file is refused.
                                Case "SignalIndex" : .SignalIndex = CInt("&H" & Valeur)
                                Case "SignalSubIndex" : .SignalSubIndex = CInt("&H" & Valeur)
                                Case "SignalName" : .SignalName = Valeur
                                Case "SignalUnit" : .SignalUnit = Valeur
                                Case "SignalType" : .SignalType = Valeur
                                Case "SignalLength" : .SignalLength = Nombre
                                ' The range goes only to the channel's text box, not into the
                                ' Channel entry.
                                Case "SignalRange" : TabTxtRangeCH(CH).Text = Valeur
                                Case "MinimumSamplingTime" : .MinimumSamplingTime = Nombre
                                Case "SamplingFactor" : .SamplingFactor = Nombre
                                Case "Signe" : .DisplayParameters.Signe = Nombre
                                Case "UnitFactor" : .DisplayParameters.UnitFactor = Nombre
                                Case "Offset" : .DisplayParameters.Offset = Nombre
                                Case "Mask" : .DisplayParameters.Mask = Valeur
                                ' The number is a signed ARGB value: -65536 is &HFFFF0000, opaque
                                ' red. A value outside the Integer range raises, and the file is
                                ' refused.
                                Case "Color" : .DisplayParameters.Color = Color.FromArgb(CInt(Nombre))
                                ' Stored as given; it is not checked against the number of
                                ' SampleValue lines.
                                Case "NumberOfSamples" : .PointsNbr = Nombre
                                Case "SampleValue"
                                    Compteur = Compteur + 1
                                    ReDim Preserve Channel(CH).Points(Compteur)
                                    Channel(CH).Points(Compteur) = Nombre
                            End Select
                        End With
                End Select
            Next

            ' CH is reused as the loop variable. Only selected channels update their controls;
            ' channel index k draws series "Channel_k+1".
            For CH = 0 To 7
                If Channel(CH).Selected Then
                    TabTxtSignalOnCH(CH).Text = Channel(CH).SignalName & " on " & Channel(CH).DeviceName
                    TabTxtSignalOnCH(CH).ForeColor = Channel(CH).DisplayParameters.Color
                    TabBtnCHColor(CH).BackColor = Channel(CH).DisplayParameters.Color
                    Chart1.Series("Channel_" & (CH + 1)).Color = Channel(CH).DisplayParameters.Color
                    ' Adds back the "/div" suffix that the label shows and the stored unit leaves
                    ' out.
                    TabLblUnitCH(CH).Text = Channel(CH).SignalUnit & "/div"
                End If
            Next
            ' The source list is rebuilt from the newly selected channels before an item is chosen
            ' in it.
            UpdateTriggerSources()
            SelectTriggerSourceItem()
            Return True

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure ExtractDataFromFile du module FrmOscillo")
            Return False
        End Try

    End Function

    'Fichier des configurations mémorisées (blocs ConfigStruct, le plus récent en tête)
    Private Function ConfigurationFileName() As String
        ' Btn_LoadDefaultConfig_Click builds and deletes the same path, so both must change
        ' together.
        Return AllUsersDataPath + "\DriveStudio\Oscilloscope\V2\OscilloScan.cfg"
    End Function

    'Configuration affichée -> CurrentConfiguration
    Private Sub MemoriserConfigurationCourante()
        ' The whole structure is reset first so that no field from an earlier snapshot survives,
        ' then all eight channel slots are allocated.
        CurrentConfiguration = Nothing
        ReDim CurrentConfiguration.Channel(7)
        For I As Integer = 0 To 7
            With CurrentConfiguration.Channel(I)
                .DeviceNodeID = Channel(I).DeviceNodeID
                .DeviceName = Channel(I).DeviceName
                .DeviceSerialNumber = Channel(I).DeviceSerialNumber
                .DeviceChannelNumber = Channel(I).DeviceChannelNumber
                .SignalIndex = Channel(I).SignalIndex
                .SignalSubIndex = Channel(I).SignalSubIndex
                .SignalName = Channel(I).SignalName
                .SignalLength = Channel(I).SignalLength
                ' The range comes from the text box, which is the only place the trace reader
                ' stores it.
                .SignalRange = TabTxtRangeCH(I).Text
                .SignalType = Channel(I).SignalType
                .SignalUnit = Channel(I).SignalUnit
            End With
        Next
        CurrentConfiguration.TriggerSourceIndex = Cbo_TriggerSource.SelectedIndex
        ' Commas become points before Val, so "0,5" is stored as 0.5.
        CurrentConfiguration.TriggerLevel = Val(Replace(Txt_TriggerLevel.Text, ",", "."))
        CurrentConfiguration.TriggerDelay = Val(Replace(Txt_TriggerPosition.Text, ",", "."))
        CurrentConfiguration.TriggerTypeIndex = Cbo_TriggerType.SelectedIndex
        CurrentConfiguration.TriggerMask = ""
        ' Built from label 15 down to label 0, taking the first character of each. The appended
        ' "0" turns an empty label into "0", so the mask always has 16 characters.
        ' AppliquerConfiguration reads it back in the same order.
        For I As Integer = 15 To 0 Step -1
            CurrentConfiguration.TriggerMask &= Mid(TabLblTriggerBitMask(I).Text & "0", 1, 1)
        Next
        CurrentConfiguration.TimeBaseIndex = Cbo_TimeBase.SelectedIndex
    End Sub

    'Drives d'une configuration : "noeud/numéro de série" des voies utilisées
    Private Function DevicesKey(ByVal Config As ConfigStruct) As String
        ' Lists the distinct "node/serial" pairs of the channels that have a signal, sorted and
        ' joined with ";". Nodes 2/100 and 1/50 give "1/50;2/100" whatever channels they sit on. A
        ' configuration with no signal gives "".
        Dim Cles As New List(Of String)
        For Each Voie As ChannelConfigStruct In Config.Channel
            If Voie.SignalName <> "" AndAlso Not Cles.Contains(Voie.DeviceNodeID & "/" & Voie.DeviceSerialNumber) Then
                Cles.Add(Voie.DeviceNodeID & "/" & Voie.DeviceSerialNumber)
            End If
        Next
        Cles.Sort()
        Return String.Join(";", Cles)
    End Function

    ''' <summary>
    ''' Rebuilds FileConfigurationContent from the configuration file in file order, keeping at most
    ''' MaxConfigBlocs blocks. Each "[Configuration]" line opens a block with eight channel slots,
    ''' and the key=value lines after it fill that block.
    ''' </summary>
    Private Sub ReadConfigurationFile()
        Dim Pos As Integer, Voie As Integer, Champs() As String
        ' An empty array means zero blocks, which is the result when the file is missing.
        ReDim FileConfigurationContent(-1)
        If Not File.Exists(ConfigurationFileName()) Then Exit Sub

        For Each Ligne As String In File.ReadAllLines(ConfigurationFileName())
            Pos = InStr(Ligne, "=")
            If Ligne = "[Configuration]" Then
                ' When the limit is reached, reading stops and the rest of the file is ignored.
                If UBound(FileConfigurationContent) + 1 >= MaxConfigBlocs Then Exit For
                ReDim Preserve FileConfigurationContent(UBound(FileConfigurationContent) + 1)
                ReDim FileConfigurationContent(UBound(FileConfigurationContent)).Channel(7)
                Voie = 0
            ElseIf Pos > 0 And UBound(FileConfigurationContent) >= 0 Then
                With FileConfigurationContent(UBound(FileConfigurationContent))
                    ' The key is the text before the first "=", and the value is everything after
                    ' it, so a value may itself contain "=".
                    Select Case Mid(Ligne, 1, Pos - 1)
                        Case "TriggerSourceIndex" : .TriggerSourceIndex = Val(Mid(Ligne, Pos + 1))
                        ' Val reads "." as the decimal mark, matching the invariant format
                        ' SaveCurrentConfiguration writes.
                        Case "TriggerLevel" : .TriggerLevel = Val(Mid(Ligne, Pos + 1))
                        Case "TriggerDelay" : .TriggerDelay = Val(Mid(Ligne, Pos + 1))
                        Case "TriggerTypeIndex" : .TriggerTypeIndex = Val(Mid(Ligne, Pos + 1))
                        Case "TriggerMask" : .TriggerMask = Mid(Ligne, Pos + 1)
                        Case "TimeBaseIndex" : .TimeBaseIndex = Val(Mid(Ligne, Pos + 1))
                        ' Channel lines fill slots 0 to 7 in the order they appear, and any beyond
                        ' the eighth are dropped. A line with fewer than 11 tab-separated fields
                        ' is skipped but still uses up its slot.
                        Case "Channel"
                            Champs = Split(Mid(Ligne, Pos + 1), vbTab)
                            If Voie <= 7 And UBound(Champs) >= 10 Then
                                With .Channel(Voie)
                                    .DeviceNodeID = Val(Champs(0))
                                    .DeviceName = Champs(1)
                                    .DeviceSerialNumber = Val(Champs(2))
                                    .DeviceChannelNumber = Val(Champs(3))
                                    ' Index and sub-index are stored here in decimal, unlike the
                                    ' hexadecimal of trace files.
                                    .SignalIndex = Val(Champs(4))
                                    .SignalSubIndex = Val(Champs(5))
                                    .SignalName = Champs(6)
                                    .SignalLength = Val(Champs(7))
                                    .SignalRange = Champs(8)
                                    .SignalType = Champs(9)
                                    .SignalUnit = Champs(10)
                                End With
                            End If
                            Voie += 1
                    End Select
                End With
            End If
        Next
    End Sub

    'La configuration affichée remplace dans le fichier le bloc des mêmes drives et passe en tête
    Public Sub SaveCurrentConfiguration()
        Dim Texte As New System.Text.StringBuilder
        Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Try
            ' Takes the snapshot and also publishes it in GlobalVariable.SaveCurrentConfiguration
            ' before the file is touched.
            MemoriserConfigurationCourante()
            GlobalVariable.SaveCurrentConfiguration = CurrentConfiguration
            ReadConfigurationFile()

            ' The snapshot goes first, followed by the stored blocks for other drive sets in their
            ' file order, up to MaxConfigBlocs blocks. A block for the same drives is replaced:
            ' with stored keys "1/50" and "2/100" and current "2/100", the result is current, then
            ' "1/50".
            Dim Blocs As New List(Of ConfigStruct) From {CurrentConfiguration}
            For Each Bloc As ConfigStruct In FileConfigurationContent
                If DevicesKey(Bloc) <> DevicesKey(CurrentConfiguration) And Blocs.Count < MaxConfigBlocs Then Blocs.Add(Bloc)
            Next
            ' The in-memory list now matches what is about to be written.
            FileConfigurationContent = Blocs.ToArray

            For Each Bloc As ConfigStruct In FileConfigurationContent
                Texte.AppendLine("[Configuration]")
                Texte.AppendLine("TriggerSourceIndex=" & Bloc.TriggerSourceIndex)
                ' The invariant culture keeps the decimal mark as ".", so Val can read the value
                ' back. The integer fields are simply concatenated.
                Texte.AppendLine("TriggerLevel=" & Bloc.TriggerLevel.ToString(Inv))
                Texte.AppendLine("TriggerDelay=" & Bloc.TriggerDelay.ToString(Inv))
                Texte.AppendLine("TriggerTypeIndex=" & Bloc.TriggerTypeIndex)
                Texte.AppendLine("TriggerMask=" & Bloc.TriggerMask)
                Texte.AppendLine("TimeBaseIndex=" & Bloc.TimeBaseIndex)
                For Each Voie As ChannelConfigStruct In Bloc.Channel
                    ' The field order must match the indices 0 to 10 that ReadConfigurationFile
                    ' reads. Values must not contain tabs, or the fields will shift.
                    Texte.AppendLine("Channel=" & String.Join(vbTab, New String() {Voie.DeviceNodeID, Voie.DeviceName, Voie.DeviceSerialNumber, Voie.DeviceChannelNumber, Voie.SignalIndex, Voie.SignalSubIndex, Voie.SignalName, Voie.SignalLength, Voie.SignalRange, Voie.SignalType, Voie.SignalUnit}))
                Next
            Next

            ' Creates the folder on first use; a folder that already exists is left as is.
            Directory.CreateDirectory(AllUsersDataPath + "\DriveStudio\Oscilloscope\V2")
            ' The whole file is rewritten each time.
            File.WriteAllText(ConfigurationFileName(), Texte.ToString)

        Catch ex As Exception
            ' An error here is only logged, so the screen can differ from the file without the
            ' user being told.
            MessageToLogFile("Erreur dans la procédure SaveCurrentConfiguration du module FrmOscillo")
        End Try
    End Sub

    'Premier bloc du fichier dont tous les drives sont connectés, appliqué à l'interface
    Public Sub LoadMemorizedConfiguration()
        Dim Trouve As Boolean

        Try
            ' Blocks are in file order, most recent first, so the most recent match is applied.
            ReadConfigurationFile()
            For B As Integer = 0 To UBound(FileConfigurationContent)
                ' The shared ConfigurationInTest holds the block being checked. If nothing
                ' matches, it keeps the last block examined.
                ConfigurationInTest = FileConfigurationContent(B)
                ' A block with no signal has an empty key and is never chosen.
                Trouve = DevicesKey(ConfigurationInTest) <> ""
                For Each Voie As ChannelConfigStruct In ConfigurationInTest.Channel
                    ' Every channel with a signal must find a DeviceList entry with the same
                    ' NodeID and the same SerialNumber.
                    If Voie.SignalName <> "" AndAlso Array.FindIndex(DeviceList, Function(D) D.NodeID = Voie.DeviceNodeID And D.SerialNumber = Voie.DeviceSerialNumber) < 0 Then Trouve = False
                Next
                If Trouve Then
                    AppliquerConfiguration(ConfigurationInTest)
                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure LoadMemorizedConfiguration du module FrmOscillo")
        End Try
    End Sub

    ''' <summary>
    ''' Makes the block the current configuration, clears the screen, then copies each channel that
    ''' has a signal into Channel and its controls. It then sets time base, trigger type, level,
    ''' delay, mask and source, and refreshes scale, trigger lines and cursor labels.
    ''' </summary>
    Private Sub AppliquerConfiguration(ByVal Config As ConfigStruct)
        Dim Indice As Integer

        CurrentConfiguration = Config
        ClearInterface()
        For I As Integer = 0 To 7
            With Config.Channel(I)
                If .SignalName <> "" Then
                    Channel(I).DeviceNodeID = .DeviceNodeID
                    Channel(I).DeviceName = .DeviceName
                    Channel(I).DeviceSerialNumber = .DeviceSerialNumber
                    Channel(I).DeviceChannelNumber = .DeviceChannelNumber
                    Channel(I).SignalIndex = .SignalIndex
                    Channel(I).SignalSubIndex = .SignalSubIndex
                    Channel(I).SignalName = .SignalName
                    Channel(I).SignalLength = .SignalLength
                    Channel(I).SignalType = .SignalType
                    Channel(I).SignalUnit = .SignalUnit
                    Channel(I).Selected = True
                    Dim Noeud As Integer = .DeviceNodeID
                    ' The device is found by NodeID alone. If none matches, the sampling time and
                    ' buffer length stay as ClearInterface left them.
                    Indice = Array.FindIndex(DeviceList, Function(D) D.NodeID = Noeud)
                    If Indice >= 0 Then
                        Channel(I).MinimumSamplingTime = DeviceList(Indice).MinimumSamplingTime
                        Channel(I).BufferLen = DeviceList(Indice).BufferLen
                    End If
                    TabTxtSignalOnCH(I).Text = .SignalName & " on " & .DeviceName
                    ' The colour comes from the channel's current display settings, since a block
                    ' stores no colour.
                    TabTxtSignalOnCH(I).ForeColor = Channel(I).DisplayParameters.Color
                    TabLblUnitCH(I).Text = .SignalUnit & "/div"
                End If
                ' A stored range is applied even to a channel without a signal.
                If .SignalRange <> "" Then TabTxtRangeCH(I).Text = .SignalRange
            End With
        Next

        NoEvent = True
        ' An index outside the combo's items leaves that selection unchanged.
        If Config.TimeBaseIndex >= 0 And Config.TimeBaseIndex < Cbo_TimeBase.Items.Count Then Cbo_TimeBase.SelectedIndex = Config.TimeBaseIndex
        If Config.TriggerTypeIndex >= 0 And Config.TriggerTypeIndex < Cbo_TriggerType.Items.Count Then Cbo_TriggerType.SelectedIndex = Config.TriggerTypeIndex
        NoEvent = False
        ' Numbers are shown as text in the current culture's format.
        Txt_TriggerLevel.Text = Config.TriggerLevel
        Txt_TriggerPosition.Text = Config.TriggerDelay
        If Len(Config.TriggerMask) = 16 Then
            For I As Integer = 0 To 15
                TabLblTriggerBitMask(I).Text = Mid(Config.TriggerMask, 16 - I, 1)
            Next
        End If

        ' The source list is rebuilt before the stored index is checked against its item count.
        UpdateTriggerSources()
        If Config.TriggerSourceIndex >= 0 And Config.TriggerSourceIndex < Cbo_TriggerSource.Items.Count Then
            NoEvent = True
            Cbo_TriggerSource.SelectedIndex = Config.TriggerSourceIndex
            NoEvent = False
            'Tag "noeud;voie" de la source choisie
            NodeIDAxeTrig = Val(Split(Cbo_TriggerSource.Tag(Config.TriggerSourceIndex), ";")(0))
            ' PC channel numbers start at 1, hence the -1 below. A tag "3;2" gives node 3, PC
            ' channel 2, and the drive channel of Channel(1).
            PCChannelTrigNbr = Val(Split(Cbo_TriggerSource.Tag(Config.TriggerSourceIndex), ";")(1))
            DriveChannelTrigNbr = Channel(PCChannelTrigNbr - 1).DeviceChannelNumber
        End If

        ' Runs after every channel and trigger field is set.
        MAJ_FacteurEchelle()
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()
    End Sub

#End Region

End Class
