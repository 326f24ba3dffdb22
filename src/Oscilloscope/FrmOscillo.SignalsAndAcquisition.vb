Imports System.Threading

Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

    'A True entre Btn_Refresh et Btn_StopRefresh : chaque acquisition terminée en relance une
    Public RefreshInProgress As Boolean = False

#Region "Choix des signaux"

    ''' <summary>
    ''' The channel index is the last character of the control name minus one, e.g. Txt_SignalOnCH3
    ''' or Lbl_CH3 gives 2. The name must end in a single digit from 1 to 8.
    ''' </summary>
    Private Function IndiceVoie(ByVal Controle As Object) As Integer
        Return CInt(Strings.Right(CType(Controle, Control).Name, 1)) - 1
    End Function

    'Clic gauche sur le signal d'une voie, ou sur son étiquette : le sélecteur de signal
    Private Sub Txt_SignalOnCH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Txt_SignalOnCH1.Click, Txt_SignalOnCH2.Click, Txt_SignalOnCH3.Click, Txt_SignalOnCH4.Click, Txt_SignalOnCH5.Click, Txt_SignalOnCH6.Click, Txt_SignalOnCH7.Click, Txt_SignalOnCH8.Click, Lbl_CH1.Click, Lbl_CH2.Click, Lbl_CH3.Click, Lbl_CH4.Click, Lbl_CH5.Click, Lbl_CH6.Click, Lbl_CH7.Click, Lbl_CH8.Click

        Dim I As Integer = IndiceVoie(sender)

        'Le clic droit ouvre ContextMenuStrip4 (MouseDown)
        If TypeOf sender Is TextBox And MouseRightButtonPressed Then Exit Sub
        ' The signal cannot change while waiting for a trigger or reading buffers, since both of
        ' those use Channel.
        If TriggeringInProgress Or BufferReadingInProgress Then Exit Sub
        ' The clicked channel becomes the selected one even if the selector is then cancelled.
        SelectedChannelIndex = I

        Try
            ' The display is updated only when SelectSignal returns True. The series' old points
            ' are cleared because they belong to the previous signal.
            If FrmSelectObject.SelectSignal(I) Then
                TabLblUnitCH(I).Text = Channel(I).SignalUnit & "/div"
                TabTxtSignalOnCH(I).Text = Channel(I).SignalName & " on " & Channel(I).DeviceName
                Chart1.Series("Channel_" & (I + 1)).Points.Clear()
            End If
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Txt_SignalOnCH_Click du module FrmOscillo : " & ex.Message)
        End Try

    End Sub

    'Clic droit : la voie devient la voie sélectionnée, pour les éléments de ContextMenuStrip4 (menu de la zone)
    Private Sub Txt_SignalOnCH_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_SignalOnCH1.MouseDown, Txt_SignalOnCH2.MouseDown, Txt_SignalOnCH3.MouseDown, Txt_SignalOnCH4.MouseDown, Txt_SignalOnCH5.MouseDown, Txt_SignalOnCH6.MouseDown, Txt_SignalOnCH7.MouseDown, Txt_SignalOnCH8.MouseDown

        ' These flags record the button of this press. Click follows MouseDown and reads
        ' MouseRightButtonPressed to ignore right clicks on the text boxes.
        MouseRightButtonPressed = (e.Button = MouseButtons.Right)
        MouseLeftButtonPressed = (e.Button = MouseButtons.Left)
        If MouseRightButtonPressed Then SelectedChannelIndex = IndiceVoie(sender)

    End Sub

    'Texte de la voie : couleur de la voie, gris sans signal ; les sources de trigger suivent
    Private Sub Txt_SignalOnCH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Txt_SignalOnCH1.TextChanged, Txt_SignalOnCH2.TextChanged, Txt_SignalOnCH3.TextChanged, Txt_SignalOnCH4.TextChanged, Txt_SignalOnCH5.TextChanged, Txt_SignalOnCH6.TextChanged, Txt_SignalOnCH7.TextChanged, Txt_SignalOnCH8.TextChanged

        Dim I As Integer = IndiceVoie(sender)

        'Rien tant que la fiche n'a pas rempli ses tableaux de contrôles (Me.Load)
        If Not LoadCompleted OrElse TabTxtSignalOnCH(I) IsNot sender Then Exit Sub
        ' An empty SignalName means the channel has no signal.
        If Channel(I).SignalName = "" Then
            TabTxtSignalOnCH(I).ForeColor = Color.Gray
        Else
            TabTxtSignalOnCH(I).ForeColor = Channel(I).DisplayParameters.Color
        End If

        ' The trigger source list is rebuilt from the channels on every channel text change.
        UpdateTriggerSources()
        If Cbo_TriggerSource.Items.Count = 0 Or NoEvent Then Exit Sub
        'La voie de trigger reste la même si elle a encore un signal, sinon la première source
        If PCChannelTrigNbr < 1 OrElse Channel(PCChannelTrigNbr - 1).SignalName = "" Then
            ' Each Tag entry of Cbo_TriggerSource is split on ";" into node ID and 1-based
            ' channel. For example, a first entry "3;2" gives node 3 and channel 2, whose drive
            ' channel number comes from Channel(1).
            NodeIDAxeTrig = Val(Split(Cbo_TriggerSource.Tag(0), ";")(0))
            PCChannelTrigNbr = Val(Split(Cbo_TriggerSource.Tag(0), ";")(1))
            DriveChannelTrigNbr = Channel(PCChannelTrigNbr - 1).DeviceChannelNumber
        End If
        SelectTriggerSourceItem()

    End Sub

    'Voie sans signal ; ses paramètres d'affichage restent
    Private Sub MettreVoieAOff(ByVal I As Integer)
        ' Assigning Nothing resets every field of the channel structure to its default, including
        ' Selected. The display parameters are saved first and restored, so colour, factor and
        ' offset survive.
        Dim Affichage As DisplayStruct = Channel(I).DisplayParameters
        Channel(I) = Nothing
        Channel(I).DisplayParameters = Affichage
        Channel(I).SignalName = ""
        TabLblUnitCH(I).Text = ""
        TabShpCH(I).BackColor = Color.Gray
        Chart1.Series("Channel_" & (I + 1)).Points.Clear()
        ' Setting the text raises TextChanged, which greys it and refreshes the trigger sources.
        TabTxtSignalOnCH(I).Text = DefaultSignalText
        MAJ_TableauMesures(False)
    End Sub

    Private Sub CMS4_SetThisChannelToOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS4_SetThisChannelToOff.Click
        If TriggeringInProgress Or BufferReadingInProgress Then Exit Sub
        ' Acts only when SelectedChannelIndex designates one of the eight channels.
        If SelectedChannelIndex >= 0 And SelectedChannelIndex <= 7 Then MettreVoieAOff(SelectedChannelIndex)
    End Sub

    Private Sub CMS4_SetAllChannelsToOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS4_SetAllChannelsToOff.Click
        If TriggeringInProgress Or BufferReadingInProgress Then Exit Sub
        For I As Integer = 0 To 7
            MettreVoieAOff(I)
        Next
    End Sub

#End Region

#Region "Acquisition"

    Private Sub Btn_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Start.Click
        ' A single acquisition: any running refresh loop is cancelled first.
        RefreshInProgress = False
        DemarrerAcquisition()
    End Sub

    Private Sub Btn_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Refresh.Click
        ' Refresh mode stays on only if the start succeeded.
        RefreshInProgress = DemarrerAcquisition()
    End Sub

    'La relance s'arrête ; l'acquisition en cours va jusqu'au bout
    Private Sub Btn_StopRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_StopRefresh.Click
        RefreshInProgress = False
        MessageInfos("Refresh stopped", Color.Black)
    End Sub

    Private Sub Btn_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Stop.Click

        RefreshInProgress = False
        ' Stopping the timer ends the trigger wait. The abort flags record which phase was
        ' running, so the reading thread and AfficherTampons discard their results.
        TimTrigger.Enabled = False
        TriggeringAbort = TriggeringInProgress
        BufferReadingAbort = BufferReadingInProgress
        TriggeringInProgress = False

        'Arrêt de l'acquisition sur chaque drive
        For Each Appareil As DeviceStruct In DeviceList
            ' The control object is written to 0 on every device in DeviceList, armed or not.
            WriteDriveParameter(Appareil.NodeID, ScopeControlIndex, ScopeControlSubIndex, DataTypes.Unsigned8, 0, 1)
        Next
        MessageInfos("Acquisition stopped", Color.Black)

    End Sub

    'Signaux sur les voies du scope (5802), trigger et base de temps, puis armement (5800 = 1) et attente du trigger (TimTrigger)
    Private Function DemarrerAcquisition() As Boolean

        Dim Mapping As UInteger, Facteur As Integer
        Dim Utilise As Boolean

        ' Returns False while an acquisition is running, so Btn_Refresh does not turn refresh mode
        ' on.
        If TriggeringInProgress Or BufferReadingInProgress Then Return False
        If Not AtLeastOneDriveConnected OrElse Not Channel.Any(Function(C) C.Selected And C.SignalName <> "") Then
            MessageInfos("Select at least one signal on a connected device", Color.Red)
            Return False
        End If

        Try
            ' On each drive, every scope channel from 1 to ScopeChannelsPerDrive is written. It
            ' gets the mapping of the channel placed there, or 0, which clears unused scope
            ' channels.
            For Each Appareil As DeviceStruct In DeviceList
                Utilise = False
                For N As Integer = 1 To ScopeChannelsPerDrive
                    Mapping = 0
                    For I As Integer = 0 To 7
                        With Channel(I)
                            If .Selected And .SignalName <> "" And .DeviceNodeID = Appareil.NodeID And .DeviceChannelNumber = N Then
                                ' The index goes in bits 16-31, the subindex in bits 8-15 and the
                                ' length in bits 0-7, e.g. &H2000, 1 and 16 give &H20000110. When
                                ' several channels claim the same drive channel, the highest index
                                ' wins.
                                Mapping = (CUInt(.SignalIndex) << 16) Or (CUInt(.SignalSubIndex) << 8) Or CUInt(.SignalLength)
                            End If
                        End With
                    Next
                    If Mapping <> 0 Then Utilise = True
                    ' N is formatted with two digits as the subindex, so 1 gives "01".
                    WriteDriveParameter(Appareil.NodeID, ScopeMappingIndex, N.ToString("00"), DataTypes.Unsigned32, Mapping, 1)
                Next
                ' Drives with no mapped signal get no time base and no sampling factor.
                If Not Utilise Then Continue For

                'Base de temps : la mémoire du scope couvre les 10 divisions (inverse de ReadDevicesTimeBaseConfiguration)
                Facteur = FacteurEchantillonnage(Appareil)
                WriteDriveParameter(Appareil.NodeID, "5804", "04", DataTypes.Integer16, Facteur, 1)
                For I As Integer = 0 To 7
                    ' The factor is copied to every channel on this drive. Btn_SaveTrace and the
                    ' CSV time step read it later.
                    If Channel(I).DeviceNodeID = Appareil.NodeID Then Channel(I).SamplingFactor = Facteur
                Next
            Next
            EcrirePretrigger(Val(Replace(Txt_TriggerPosition.Text, ",", ".")))

            'Trigger : source, type et niveau sur le drive de trigger
            WriteDriveParameter(NodeIDAxeTrig, ScopeTriggerSourceIndex, ScopeTriggerSourceSubIndex, DataTypes.Unsigned16, Channel(VoieTrigger()).DeviceChannelNumber, 1)
            ' The type is written only when one is chosen. CodesTypeTrigger turns the list
            ' position into the written code.
            If Cbo_TriggerType.SelectedIndex >= 0 Then WriteDriveParameter(NodeIDAxeTrig, "5822", "02", DataTypes.Integer16, CodesTypeTrigger(Cbo_TriggerType.SelectedIndex), 1)
            EcrireNiveauTrigger(Val(Replace(Txt_TriggerLevel.Text, ",", ".")))

            'Armement
            For Each Appareil As DeviceStruct In DeviceList
                ' Only drives with at least one selected channel are armed.
                If Channel.Any(Function(C) C.Selected And C.DeviceNodeID = Appareil.NodeID) Then
                    WriteDriveParameter(Appareil.NodeID, ScopeControlIndex, ScopeControlSubIndex, DataTypes.Unsigned8, 1, 1)
                End If
            Next

            ' Flags are reset before the timer starts, so the new wait is not taken as aborted.
            ' TimTrigger then leads to StartReadDevicesBuffers.
            TriggeringAbort = False
            BufferReadingAbort = False
            TriggeringInProgress = True
            TimTrigger.Enabled = True
            MessageInfos("Waiting for trigger...", Color.Black)
            Return True

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure DemarrerAcquisition du module FrmOscillo : " & ex.Message)
            Return False
        End Try

    End Function

    'Acquisition terminée sur les drives (TimTrigger) : lecture des tampons dans ThreadForReadDevicesbuffers
    Public Sub StartReadDevicesBuffers()

        ' The timer is stopped first so no further tick starts a second read.
        TimTrigger.Enabled = False
        ' After an aborted wait, or while a read is already running, nothing is read.
        If TriggeringAbort Or BufferReadingInProgress Then Exit Sub
        TriggeringInProgress = False
        BufferReadingInProgress = True
        BufferReadingAbort = False
        MessageInfos("Reading buffers...", Color.Black)
        ' A background thread keeps the form responsive during the parameter reads and does not
        ' hold the process open on exit.
        ThreadForReadDevicesbuffers = New Thread(AddressOf ReadDevicesBuffers) With {.IsBackground = True}
        ThreadForReadDevicesbuffers.Start()

    End Sub

    'Tampon de chaque voie (5803:n du drive) : BufferLen échantillons de 4 octets little-endian, décodés selon le type du signal
    Private Sub ReadDevicesBuffers()

        ' Entries stay Nothing for channels that are skipped, failed or aborted. AfficherTampons
        ' leaves the previous points of those channels unchanged.
        Dim Tampons(7)() As Double
        Dim V As Object, Octets() As Byte, Code As Integer

        Try
            For I As Integer = 0 To 7
                ' The abort flag is only checked between channels, not within one.
                If BufferReadingAbort Then Exit For
                If Not Channel(I).Selected Or Channel(I).SignalName = "" Then Continue For
                V = Nothing
                ' Only a return of 1 is taken as success; any other value skips the channel.
                If ReadDriveParameter(Channel(I).DeviceNodeID, ScopeBufferIndex, Channel(I).DeviceChannelNumber.ToString("00"), DataTypes.OctetString, V, 1) <> 1 Then Continue For
                Octets = V
                ' SignalType is read as a hexadecimal code from its third character on, e.g.
                ' "0x0004" gives 4.
                Code = Val("&h" & Mid(Channel(I).SignalType, 3))
                ' The sample count is the byte count divided by 4, with leftover bytes ignored:
                ' 400 bytes give 100 samples, indices 0 to 99.
                ReDim Tampons(I)(Octets.Length \ 4 - 1)
                For K As Integer = 0 To UBound(Tampons(I))
                    ' Each sample takes 4 bytes, and narrower types are read from its first bytes.
                    ' For Integer8, a byte of 200 gives -56. Any code not listed is read as a
                    ' signed 32-bit value.
                    Select Case Code
                        Case DataTypes.Integer8 : Tampons(I)(K) = CSByte(If(Octets(4 * K) > 127, CInt(Octets(4 * K)) - 256, CInt(Octets(4 * K))))
                        Case DataTypes.Integer16 : Tampons(I)(K) = BitConverter.ToInt16(Octets, 4 * K)
                        Case DataTypes.Unsigned8 : Tampons(I)(K) = Octets(4 * K)
                        Case DataTypes.Unsigned16 : Tampons(I)(K) = BitConverter.ToUInt16(Octets, 4 * K)
                        Case DataTypes.Unsigned32 : Tampons(I)(K) = BitConverter.ToUInt32(Octets, 4 * K)
                        Case Else : Tampons(I)(K) = BitConverter.ToInt32(Octets, 4 * K)
                    End Select
                Next
            Next
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure ReadDevicesBuffers du module FrmOscillo : " & ex.Message)
        End Try

        ' Invoke runs even after an error, so partial data reaches the form thread, where
        ' BufferReadingInProgress is cleared.
        Try
            Me.Invoke(New Action(Of Double()())(AddressOf AfficherTampons), New Object() {Tampons})
        Catch
            ' If Invoke fails, for example on a closed form, the flag is cleared here so a new
            ' acquisition can start.
            BufferReadingInProgress = False
        End Try

    End Sub

    'Sur le thread de la fiche : points des voies, tracé, mesures ; relance en mode Refresh
    Private Sub AfficherTampons(ByVal Tampons()() As Double)

        ' The abort flag is captured on entry because it is reset below. It decides both whether
        ' to display and whether to relaunch.
        Dim Abandon As Boolean = BufferReadingAbort

        Try
            If Not Abandon Then
                For I As Integer = 0 To 7
                    If Tampons(I) IsNot Nothing Then
                        ' Only channels read in this pass get new points.
                        Channel(I).Points = Tampons(I)
                        Channel(I).PointsNbr = Tampons(I).Length
                    End If
                Next
                MAJ_FacteurEchelle()
                MAJ_Series(True)
                MAJ_StatisquesSignal()
                MAJ_TableauMesures(True)
                If AutorangeActive Then Autorange()
                MessageInfos("Acquisition done", Color.Green)
            End If
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure AfficherTampons du module FrmOscillo : " & ex.Message)
        End Try

        ' Both flags are cleared even after an error, so the next acquisition is not blocked.
        BufferReadingInProgress = False
        BufferReadingAbort = False
        UpdateProgressBar(0, 0)
        ' The refresh loop restarts here. If the restart fails, RefreshInProgress becomes False
        ' and the loop ends.
        If RefreshInProgress And Not Abandon Then RefreshInProgress = DemarrerAcquisition()

    End Sub

#End Region

End Class
