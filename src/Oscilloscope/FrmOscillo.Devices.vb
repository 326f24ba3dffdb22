' Drives are found, read and written through myService, and their scope settings are shown on the
' form and kept up to date. ConnectToDevices probes each node and fills DeviceList with the drives
' that answer. ReadDevicesParameters then maps each drive's scope channels onto the eight PC
' channels in Channel. It must run the trigger, time base and trigger-source steps in that order.
' All device access goes through ReadDriveParameter and WriteDriveParameter, which return 1 on
' success. The NoEvent flag is set around changes made by code so that handlers which test it
' ignore those changes.
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualBasic.PowerPacks

Imports DriveInterface.Constants
Imports DriveInterface.ErrorCodes
Imports DriveInterface.DataTypes

Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form


    'Requise par le Concepteur Windows Form


    'This procedure aims at reading trigger configuration on device
    Private Sub ReadDevicesTriggerConfiguration()

        Dim TriggerLevel As Int32
        Dim TriggerType As Int16
        Dim StrSubIndex As String, StrIndex As String, Type As DataTypes
        Dim K As Int32, V As Object
        Dim I As Int32

        Try

            'Trigger level
            StrIndex = "5822"
            ' Index 5822 on the trigger node holds the trigger settings, and subindex 03 is the
            ' level as a signed 32-bit value. V is loaded with TriggerLevel's initial 0 first, so
            ' a failed read leaves the level at 0.
            StrSubIndex = "03"
            Type = DataTypes.Integer32
            V = TriggerLevel
            ReadDriveParameter(NodeIDAxeTrig, StrIndex, StrSubIndex, Type, V, 1)
            TriggerLevel = V

            ' The raw level is shown in the trigger channel's units, rounded to two decimals; for
            ' example, a level of 1234 with a UnitFactor of 0.01 is shown as "12.34".
            Txt_TriggerLevel.Text = Math.Round(TriggerLevel * Channel(PCChannelTrigNbr - 1).DisplayParameters.UnitFactor, 2).ToString

            MAJ_PositionLignesDeclenchement()
            MAJ_PositionLabelsCurseurs()

            'Trigger type
            StrIndex = "5822"
            ' A failed read leaves TriggerType at 0, which selects the first list entry below.
            StrSubIndex = "02"
            Type = DataTypes.Integer16
            V = TriggerType
            ReadDriveParameter(NodeIDAxeTrig, StrIndex, StrSubIndex, Type, V, 1)
            TriggerType = V

            ' The device codes do not follow the list order: 0 to 3 map to the same positions, 12
            ' maps to 4 and 8 maps to 5. Codes 4 to 7 and any other value leave the current
            ' selection unchanged.
            Select Case TriggerType
                Case 0 'New edge
                    Cbo_TriggerType.SelectedIndex = 0

                Case 1 'Fallong
                    Cbo_TriggerType.SelectedIndex = 1

                Case 2 'Rising edge
                    Cbo_TriggerType.SelectedIndex = 2

                Case 3 'Logical OR
                    Cbo_TriggerType.SelectedIndex = 3

                Case 12 'Bit mask
                    Cbo_TriggerType.SelectedIndex = 4

                Case 8 'Triggre pattern
                    Cbo_TriggerType.SelectedIndex = 5

                    ' All sixteen bit labels are reset to "0" first, so marks from a previously
                    ' loaded pattern do not stay on screen.
                    For I = 0 To 15
                        TabLblTriggerBitMask(I).Text = "0"
                    Next

                    'Valeur du masque
                    StrIndex = "5822"
                    StrSubIndex = "04"
                    Type = DataTypes.Unsigned16
                    V = K
                    ReadDriveParameter(NodeIDAxeTrig, StrIndex, StrSubIndex, Type, V, 1)
                    K = V

                    For I = 0 To 15
                        ' Mask 04 marks bits that are clear rather than set. For example, K = 5
                        ' (binary 101) leaves bits 0 and 2 at "0" and turns the other fourteen
                        ' labels into "X".
                        If (K And Math.Pow(2, I)) <> Math.Pow(2, I) Then
                            TabLblTriggerBitMask(I).Text = "X"
                        End If
                    Next

                    'Valeur masquée sur les fronts montants
                    StrIndex = "5822"
                    StrSubIndex = "05"
                    Type = DataTypes.Unsigned16
                    V = K
                    ReadDriveParameter(NodeIDAxeTrig, StrIndex, StrSubIndex, Type, V, 1)
                    K = V

                    For I = 0 To 15
                        If (K And Math.Pow(2, I)) = Math.Pow(2, I) Then 'Rising : on teste la présence du niveau avant et après la période d'échantillonage,
                            TabLblTriggerBitMask(I).Text = "1"
                        End If

                    Next

                    'Valeur masquée sur les fronts descendants
                    StrIndex = "5822"
                    StrSubIndex = "06"
                    Type = DataTypes.Unsigned16
                    V = K
                    ReadDriveParameter(NodeIDAxeTrig, StrIndex, StrSubIndex, Type, V, 1)
                    K = V

                    For I = 0 To 15
                        If (K And Math.Pow(2, I)) = Math.Pow(2, I) Then 'Falling : on teste l'absence du niveau avant et après la période d'échantillonage,
                            TabLblTriggerBitMask(I).Text = "U"
                        End If
                    Next

                    'Valeur masquée avec détection d'évènement
                    StrIndex = "5822"
                    StrSubIndex = "07"
                    Type = DataTypes.Unsigned16
                    V = K
                    ReadDriveParameter(NodeIDAxeTrig, StrIndex, StrSubIndex, Type, V, 1)
                    K = V

                    For I = 0 To 15
                        If (K And Math.Pow(2, I)) = Math.Pow(2, I) Then 'Event detection : les deux conditions précédentes sont testées
                            'sur le même échantillon
                            TabLblTriggerBitMask(I).Text = "D"
                        End If
                    Next

                Case 4
                Case 5
                Case 6
                Case 7


            End Select

        Catch ex As Exception
            ' On an error, the combo box and bit labels stay as far as they had been updated.
            MessageToLogFile("Erreur dans la procédure ReadDevicesTriggerConfiguration du module FrmOscillo")
        End Try

    End Sub
    'This procedure populates the trigger source list with the different channel selected on the PC
    Private Sub UpdateTriggerSources()


        ' When the flag is already set, another code-driven update is running and the list is left
        ' as it is.
        If NoEvent = True Then
            Exit Sub
        End If

        Try
            'Remove all sources on combobox
            Cbo_TriggerSource.Items.Clear()

            ' J receives the index returned by Items.Add, which keeps the item and its Tag entry
            ' aligned.
            Dim I As Int32, J As UInt32

            'Add all selected channels
            For I = 0 To 7
                ' Only PC channels with a mapped signal become trigger sources, so the item index
                ' is not the channel number; for example, if only channels 2 and 5 are mapped,
                ' item 1 is "CH5 : ...".
                If Channel(I).SignalName <> "" Then
                    'Add channel source to combo box
                    J = Cbo_TriggerSource.Items.Add("CH" & I + 1 & " : " & TabTxtSignalOnCH(I).Text)
                    'Memorize node ID for each item
                    ReDim Preserve Cbo_TriggerSource.Tag(Cbo_TriggerSource.Items.Count)
                    ' Each Tag entry holds "node;PC channel", for example "3;5".
                    ' SelectTriggerSourceItem reads the second field to find the item for
                    ' PCChannelTrigNbr.
                    Cbo_TriggerSource.Tag(J) = Channel(I).DeviceNodeID & ";" & (I + 1).ToString
                End If

            Next

            If Cbo_TriggerSource.Items.Count > 0 Then
                ' The default selection is made under NoEvent, so the change is not treated as a
                ' user choice.
                NoEvent = True
                Cbo_TriggerSource.SelectedIndex = 0
                NoEvent = False
            End If

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure UpdateTriggerSources du module FrmOscillo")
        End Try



    End Sub
    'This function reads the trigger status and updates ellipses color
    Private Function ReadTriggerStatus() As Boolean

        Dim TriggerState As UInt16
        Dim I As Int32
        ' The result starts as True, so with no channel selected the function reports everything
        ' stopped.
        Dim AllStopped As Boolean = True

        Try

            For I = 0 To 7
                If Channel(I).Selected = True Then
                    ' TriggerState is not reset between channels. Because ReadDriveParameter
                    ' leaves Value unchanged when a read fails, a failed channel shows the
                    ' previous channel's state, or 0 for the first one.
                    ReadDriveParameter(Channel(I).DeviceNodeID, "5829", "0", DataTypes.Unsigned16, TriggerState, 1)
                    ' Only state 0 leaves AllStopped True. Any other value, including unknown ones
                    ' shown in grey, means at least one channel is still running.
                    Select Case TriggerState
                        Case 0
                            'Displaying PC channel in green
                            TabShpCH(I).BackColor = Color.Green
                        Case 1
                            'Displaying PC channel in yellow
                            TabShpCH(I).BackColor = Color.Yellow
                            AllStopped = False
                        Case 2
                            'Displaying PC channel in red
                            TabShpCH(I).BackColor = Color.Red
                            AllStopped = False
                        Case 3
                            'Displaying PC channel in purple
                            TabShpCH(I).BackColor = Color.Purple
                            AllStopped = False
                        Case Else
                            'Displaying PC channel in grey
                            TabShpCH(I).BackColor = Color.Gray
                            AllStopped = False
                    End Select
                Else
                    ' Unselected channels are greyed out and do not affect the result.
                    TabShpCH(I).BackColor = Color.Gray
                End If
                ' Refresh repaints the shape at once, because this loop runs without returning to
                ' the message loop between channels.
                TabShpCH(I).Refresh()
            Next


        Catch ex As Exception
            ' A failure during the scan is reported as all stopped, so callers do not wait on a
            ' channel whose state is unknown.
            AllStopped = True
        End Try

        Return AllStopped

    End Function
    'This procedures reads time base configuration on device
    Private Sub ReadDevicesTimeBaseConfiguration()

        Dim d As Double
        Dim J As Int32, I As Int32
        Dim TriggerPretrig As Int32, TriggerPosition As Double
        Dim SamplingFactor As Double
        Dim IndexTB As Int32
        Dim MinimumDifference As Int32, MinimumDifferenceIndex As Int32

        Try

            ' Each selected channel gets its own sampling factor and copies the sampling limits of
            ' the first DeviceList entry with the same node ID.
            For J = 0 To 7
                If Channel(J).Selected = True Then
                    'Reading sampling time of the oscilloscope
                    ReadDriveParameter(Channel(J).DeviceNodeID, "5804", "04", DataTypes.Integer16, Channel(J).SamplingFactor, 1)


                    For IndexTB = 0 To UBound(DeviceList)
                        If DeviceList(IndexTB).NodeID = Channel(J).DeviceNodeID Then
                            Channel(J).MinimumSamplingTime = DeviceList(IndexTB).MinimumSamplingTime
                            Channel(J).BufferLen = DeviceList(IndexTB).BufferLen
                            Exit For
                        End If
                    Next
                End If
            Next

            ' If no entry matches the trigger node, IndexTB ends one past the last entry. The
            ' DeviceList access below then throws, and the Catch leaves the display unchanged.
            For IndexTB = 0 To UBound(DeviceList)
                If DeviceList(IndexTB).NodeID = NodeIDAxeTrig Then
                    Exit For
                End If
            Next

            ' The time base shown is taken from the trigger drive only.
            ReadDriveParameter(NodeIDAxeTrig, "5804", "04", DataTypes.Integer16, SamplingFactor, 1)

            'Calculating timebase
            d = SamplingFactor * DeviceList(IndexTB).MinimumSamplingTime

            ' d is one sample period and BufferTime is the whole buffer. For example, factor 2
            ' with MinimumSamplingTime 0.05 gives d = 0.1, and with BufferLen 2000 this gives
            ' BufferTime = 200, so each of the ten screen divisions should span 20.
            Dim BufferTime As Double = 0
            BufferTime = d * DeviceList(IndexTB).BufferLen

            'Looking for the closest timebase value
            MinimumDifference = Math.Abs(BufferTime / 10 - TimeBase(0)) 'Initialisation of the minimum difference
            ' Each entry's distance is compared with the previous entry's distance, not with a
            ' running minimum. The index kept is the last one whose distance is smaller than its
            ' predecessor's, or 0 if there is none. Because MinimumDifference is Int32, the
            ' distances are rounded to whole numbers first.
            For I = 1 To UBound(TimeBase)
                If MinimumDifference > Math.Abs(BufferTime / 10 - TimeBase(I)) Then
                    'We memorize the index of the minimum difference
                    MinimumDifferenceIndex = I
                End If
                'New inital difference
                MinimumDifference = Math.Abs(BufferTime / 10 - TimeBase(I))
            Next
            'Selecting time base
            NoEvent = True
            ' The time base is selected under NoEvent, so loading a value is not treated as a user
            ' change.
            Cbo_TimeBase.SelectedIndex = MinimumDifferenceIndex
            NoEvent = False

            'Looking for trigger position in pre or post-triggering
            Dim SamplesPerScreen As Int32
            ' This is the number of samples on ten divisions at the selected time base; for
            ' example, 20 per division with d = 0.1 gives 2000.
            SamplesPerScreen = TimeBase(Cbo_TimeBase.SelectedIndex) * 10 / d
            ' The pretrigger sample count is read from the trigger node, and TriggerPretrig stays
            ' 0 if the read fails.
            ReadDriveParameter(NodeIDAxeTrig, "5805", "0", DataTypes.Integer32, TriggerPretrig, 1)
            ' This is in units of d. It is zero when the pretrigger count equals BufferLen minus
            ' half the displayed samples. For example, pretrigger 1500, BufferLen 2000 and
            ' SamplesPerScreen 2000 give (1500 - 2000 + 1000) * 1 = 500.
            TriggerPosition = ((TriggerPretrig - DeviceList(IndexTB).BufferLen) + SamplesPerScreen / 2) * d

            ' The position is shown rounded to two decimals before the trigger line and cursor
            ' labels are moved.
            Txt_TriggerPosition.Text = Math.Round(TriggerPosition, 2).ToString
            MAJ_PositionLignesDeclenchement()
            MAJ_PositionLabelsCurseurs()

        Catch ex As Exception
            'Nothing to do
        End Try

    End Sub
    'This procedure reads signal value at trigger position (given by user via trig level field in intrface or trig level graphic component on screen)
    Private Sub ReadAndDisplaySignalValue()

        Dim SignalValue As Double, Typ As DataTypes, SignalScreenPosition As Double, PixelsPerUnit As Double

        Try

            ' SignalType is a string such as "0x0003". Mid from the third character gives "0003",
            ' which parses as hex to the type code 3. ReadDevicesParameters only ever sets codes
            ' 2, 3 or 4.
            Select Case CInt("&h" & Mid(Channel(PCChannelTrigNbr - 1).SignalType, 3))

                Case 2
                    Typ = DataTypes.Integer8
                Case 3
                    Typ = DataTypes.Integer16
                Case 4
                    Typ = DataTypes.Integer32
                Case 5
                    Typ = DataTypes.Unsigned8
                Case 6
                    Typ = DataTypes.Unsigned16
                Case 7
                    Typ = DataTypes.Unsigned32
                Case 9 'Real32
                    Lbl_ChannelTrigValue.Visible = False
                    Exit Sub
                Case 10 'Real64
                    Lbl_ChannelTrigValue.Visible = False
                    Exit Sub
                Case Else
                    Lbl_ChannelTrigValue.Visible = False
                    Exit Sub
            End Select

            ' The live value is read from the trigger node at the signal's own index and subindex,
            ' formatted as hex strings as ReadDriveParameter expects.
            ReadDriveParameter(NodeIDAxeTrig, Hex(Channel(PCChannelTrigNbr - 1).SignalIndex), Hex(Channel(PCChannelTrigNbr - 1).SignalSubIndex), Typ, SignalValue, 1)

            MAJ_FacteurEchelle()

            'Converting the signal value according to configuration
            SignalScreenPosition = SignalValue * Channel(PCChannelTrigNbr - 1).DisplayParameters.Signe * Channel(PCChannelTrigNbr - 1).DisplayParameters.UnitFactor * Channel(PCChannelTrigNbr - 1).DisplayParameters.ScaleFactor + Channel(PCChannelTrigNbr - 1).DisplayParameters.Offset

            'Converting the position of the value in pixel to avoid the crossing between the graph and the label values

            If SignalScreenPosition < AXIS_Y_Min Then
                ' A value outside the Y axis range is pinned to a fixed position and flagged with
                ' a red background.
                SignalScreenPosition = 100
                Lbl_ChannelTrigValue.BackColor = Color.Red
            ElseIf SignalScreenPosition > AXIS_Y_Max Then
                SignalScreenPosition = 4900
                Lbl_ChannelTrigValue.BackColor = Color.Red
            Else
                ' An in-range value restores the screen background and uses the channel's trace
                ' colour.
                Lbl_ChannelTrigValue.BackColor = Screen.BackColor
                Lbl_ChannelTrigValue.ForeColor = Channel(PCChannelTrigNbr - 1).DisplayParameters.Color
            End If

            ' This is the pixel height of one display unit; for example, a 500-pixel chart zoomed
            ' from 0 to 5000 gives 0.1.
            PixelsPerUnit = Chart1.Height / (PositionZoomY_Stop - PositionZoomY_Start)

            Lbl_ChannelTrigValue.Left = Lbl_TrigPosY.Width + Lbl_ColoredTrigPosY.Width
            ' Pixel Y grows downward, so the offset from the zoom start is subtracted from the
            ' chart height. Half the label height is then removed to centre the label on the
            ' value; for example, a value of 2500 in the zoom above puts the label centre at pixel
            ' 250.
            Lbl_ChannelTrigValue.Top = Chart1.Height - PixelsPerUnit * (SignalScreenPosition - PositionZoomY_Start) - Lbl_ChannelTrigValue.Height / 2

            'The label field is updated
            Lbl_ChannelTrigValue.Text = "-- CH" & PCChannelTrigNbr.ToString & "=" & Math.Round(SignalValue * Channel(PCChannelTrigNbr - 1).DisplayParameters.Signe * Channel(PCChannelTrigNbr - 1).DisplayParameters.UnitFactor, 2) & " " & Channel(PCChannelTrigNbr - 1).SignalUnit
            Lbl_ChannelTrigValue.Visible = True

        Catch ex As Exception
            'Nothing to do
        End Try

    End Sub
    'Lecture d'un objet du drive par le serveur, décodé selon son type (Value garde sa valeur si la lecture échoue)
    'Retour : 1 Ok, 2 serveur occupé, 3 erreur
    Public Function ReadDriveParameter(ByVal NodeID As Short, ByVal Index As String, ByVal SubIndex As String, ByVal Type As DataTypes, ByRef Value As Object, Optional ByVal TimeOut As Short = 1) As Integer

        Dim Donnees() As Byte = Nothing

        Try
            ' Any result other than 1 returns at once, leaving Value as the caller set it, so
            ' callers preload Value with their default.
            ReadDriveParameter = myService.Fct_ReadPort(MyClientNumber, NodeID, Index, SubIndex, Donnees, TimeOut)
            If ReadDriveParameter <> 1 Then Exit Function
            ' A missing payload is treated as empty. Strings then decode to "", and integers
            ' decode as 0 after the padding below.
            If Donnees Is Nothing Then ReDim Donnees(-1)

            Select Case Type
                Case DataTypes.VisibleString
                    ' Trailing NUL characters padding the string on the device are removed.
                    Value = System.Text.Encoding.ASCII.GetString(Donnees).TrimEnd(Chr(0))
                    Exit Function
                Case DataTypes.OctetString
                    Value = Donnees
                    Exit Function
            End Select

            'Les entiers arrivent en little-endian, complétés par des zéros jusqu'à 4 octets
            If UBound(Donnees) < 3 Then ReDim Preserve Donnees(3)
            ' Short payloads are zero-padded to four bytes, so every integer type can decode from
            ' offset 0. For example, {&H34, &H12} read as Integer16 gives &H1234 = 4660. Types not
            ' listed here leave Value unchanged but still return 1.
            Select Case Type
                Case DataTypes.Integer8
                    ' The single byte is sign-extended by hand; for example, &HFE (254) becomes
                    ' -2.
                    Value = CSByte(If(Donnees(0) > 127, CInt(Donnees(0)) - 256, CInt(Donnees(0))))
                Case DataTypes.Integer16
                    Value = BitConverter.ToInt16(Donnees, 0)
                Case DataTypes.Integer32
                    Value = BitConverter.ToInt32(Donnees, 0)
                Case DataTypes.Unsigned8
                    Value = Donnees(0)
                Case DataTypes.Unsigned16
                    Value = BitConverter.ToUInt16(Donnees, 0)
                Case DataTypes.Unsigned32
                    Value = BitConverter.ToUInt32(Donnees, 0)
            End Select

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure ReadDriveParameter du module FrmOscillo (" & Index & ":" & SubIndex & ")")
            ' Any exception, including a failed conversion when assigning to Value, is reported as
            ' code 3.
            ReadDriveParameter = 3
        End Try

    End Function
    'Ecriture d'un objet du drive par le serveur, codé selon son type
    Public Function WriteDriveParameter(ByVal NodeID As Short, ByVal Index As String, ByVal SubIndex As String, ByVal Type As DataTypes, ByVal Value As Object, Optional ByVal TimeOut As Short = 1) As Integer

        Dim Donnees() As Byte

        Try
            Select Case Type
                Case DataTypes.Integer8
                    ' Negative values are cut to their low byte; for example, -2 And &HFF gives
                    ' 254 (&HFE), the same byte that ReadDriveParameter decodes back to -2.
                    Donnees = New Byte() {CByte(CInt(Value) And &HFF)}
                Case DataTypes.Unsigned8
                    Donnees = New Byte() {CByte(Value)}
                Case DataTypes.Integer16
                    ' A value outside the target range makes the conversion throw, for example
                    ' 40000 as Integer16. The Catch then returns 3 and nothing is written.
                    Donnees = BitConverter.GetBytes(CShort(Value))
                Case DataTypes.Unsigned16
                    Donnees = BitConverter.GetBytes(CUShort(Value))
                Case DataTypes.Integer32
                    Donnees = BitConverter.GetBytes(CInt(Value))
                Case DataTypes.Unsigned32
                    Donnees = BitConverter.GetBytes(CUInt(Value))
                Case DataTypes.VisibleString
                    Donnees = System.Text.Encoding.ASCII.GetBytes(CStr(Value))
                Case Else
                    ' Any other type, such as OctetString, expects Value to already be a byte
                    ' array.
                    Donnees = Value
            End Select

            ' The service's return code is passed through unchanged, and 1 means success.
            WriteDriveParameter = myService.Fct_WritePort(MyClientNumber, NodeID, Index, SubIndex, Donnees, TimeOut)

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure WriteDriveParameter du module FrmOscillo (" & Index & ":" & SubIndex & ")")
            WriteDriveParameter = 3
        End Try

    End Function
    'Recherche des drives : noeuds du projet (ConnectedDevicesInProject) ou de My.Settings.NodeIDToCheck (noeud 1 si vide)
    Public Sub ConnectToDevices()

        Dim Noeuds As String
        Dim V As Object
        Dim Appareil As DeviceStruct

        Try
            ' The list is emptied first, so a new search never keeps drives from an earlier
            ' connection.
            ReDim DeviceList(-1)
            AtLeastOneDriveConnected = False

            ' The project's device list is used only in project mode and only when it is not
            ' empty. Otherwise the node list comes from the settings, and a blank result falls
            ' back to node 1.
            If ProjectMode And ConnectedDevicesInProject <> "" Then
                Noeuds = ConnectedDevicesInProject
            Else
                Noeuds = My.Settings.NodeIDToCheck
            End If
            If Trim(Noeuds) = "" Then Noeuds = "1"

            ' Semicolons, commas and spaces all separate entries, so "1; 3,5" probes nodes 1, 3
            ' and 5. Val turns non-numeric text into node 0.
            For Each Element As String In Noeuds.Split(New Char() {";"c, ","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
                ' The structure is cleared on each pass, so fields from the previous drive never
                ' carry over.
                Appareil = Nothing
                Appareil.NodeID = CShort(Val(Element))
                'Seul un drive qui a un scope répond à 5801
                V = 0UI
                ' Nodes whose probe does not return 1 are skipped without a log entry.
                If ReadDriveParameter(Appareil.NodeID, ScopeInfosIndex, ScopeMinimumSamplingTimeSubIndex, DataTypes.Unsigned32, V, 1) = 1 Then
                    ' The raw sampling time is divided by 1000, so a reading of 50 gives 0.05,
                    ' which is the value used in the time base arithmetic.
                    Appareil.MinimumSamplingTime = V / 1000
                    V = 0
                    ReadDriveParameter(Appareil.NodeID, ScopeInfosIndex, ScopeBufferLenSubIndex, DataTypes.Unsigned16, V, 1)
                    Appareil.BufferLen = V
                    V = 0
                    ReadDriveParameter(Appareil.NodeID, ScopeInfosIndex, ScopeMultiAxisSubIndex, DataTypes.Unsigned8, V, 1)
                    Appareil.MultiAxisDevice = (V <> 0)
                    ' Each optional read has a preloaded default that stays if the read fails: the
                    ' name "Node n", serial number 0, buffer length 0 and not multi-axis.
                    V = "Node " & Appareil.NodeID
                    ReadDriveParameter(Appareil.NodeID, "1008", "00", DataTypes.VisibleString, V, 1)
                    Appareil.DeviceName = V
                    V = 0UI
                    ReadDriveParameter(Appareil.NodeID, "1018", "04", DataTypes.Unsigned32, V, 1)
                    Appareil.SerialNumber = V

                    ' Drives are appended in probe order. A node listed twice is probed and added
                    ' twice.
                    ReDim Preserve DeviceList(UBound(DeviceList) + 1)
                    DeviceList(UBound(DeviceList)) = Appareil
                    MessageToLogFile("Drive trouvé : noeud " & Appareil.NodeID & " (" & Appareil.DeviceName & ")")
                End If
            Next

            ' The connection flag and status text depend only on whether any drive answered.
            AtLeastOneDriveConnected = (UBound(DeviceList) >= 0)
            If AtLeastOneDriveConnected Then
                Toolstrip_ConnectionStatus.Text = "Connected: " & (UBound(DeviceList) + 1) & " device(s)"
            Else
                Toolstrip_ConnectionStatus.Text = "No device found"
            End If

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure ConnectToDevices du module FrmOscillo")
        End Try

    End Sub
    Public Sub DisconnectFromDevices()

        ' The timers are stopped first so that no tick uses the connection while it is being
        ' closed. The abort flags are raised only for work that is running.
        TimTrigger.Enabled = False
        TimAffichage.Enabled = False
        TriggeringAbort = TriggeringInProgress
        BufferReadingAbort = BufferReadingInProgress

        Try
            ' The client is removed from the service before the channel factory is aborted,
            ' because the removal call goes over that channel.
            If ConnectedOnServer Then
                'retrait de ce client de la liste des clients du service
                myService.Fct_RemoveClientReference(MyClientNumber)
                myChannelFactory.Abort()
            End If
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure DisconnectFromDevices du module FrmOscillo")
        End Try

        ' This state is reset outside the Try, so the form shows as disconnected even when the
        ' service calls fail.
        ConnectedOnServer = False
        AtLeastOneDriveConnected = False
        ReDim DeviceList(-1)
        Toolstrip_ConnectionStatus.Text = "Disconnected"
        Btn_Connect.Text = "Connect"

    End Sub
    'Lecture de la configuration du scope des drives : signaux des voies, trigger, base de temps
    Public Sub ReadDevicesParameters()

        Dim V As Object
        Dim I As Integer = 0, N As Integer
        Dim Mapping As UInteger

        Try
            For Each Appareil As DeviceStruct In DeviceList
                For N = 1 To ScopeChannelsPerDrive
                    V = 0UI
                    ' AndAlso stops reading once all eight PC channels are used. A mapping of 0
                    ' marks an unused scope channel, which is skipped.
                    If I <= 7 AndAlso ReadDriveParameter(Appareil.NodeID, ScopeMappingIndex, N.ToString("00"), DataTypes.Unsigned32, V, 1) = 1 AndAlso V <> 0 Then
                        Mapping = V
                        With Channel(I)
                            .DeviceName = Appareil.DeviceName
                            .DeviceNodeID = Appareil.NodeID
                            .DeviceSerialNumber = Appareil.SerialNumber
                            .DeviceChannelNumber = N
                            ' The mapping packs the index, subindex and bit length. For example,
                            ' &H20010210 gives index &H2001, subindex &H02 and length 16, shown as
                            ' "0x2001/02".
                            .SignalIndex = Mapping >> 16
                            .SignalSubIndex = (Mapping >> 8) And &HFF
                            .SignalLength = Mapping And &HFF
                            'Le mapping ne donne que la longueur : signal signé de cette taille
                            .SignalType = If(.SignalLength = 8, "0x0002", If(.SignalLength = 16, "0x0003", "0x0004"))
                            .SignalName = "0x" & Hex(.SignalIndex).PadLeft(4, "0"c) & "/" & Hex(.SignalSubIndex).PadLeft(2, "0"c)
                            .MinimumSamplingTime = Appareil.MinimumSamplingTime
                            .BufferLen = Appareil.BufferLen
                            .Selected = True
                            TabTxtSignalOnCH(I).Text = .SignalName & " on " & .DeviceName
                            TabTxtSignalOnCH(I).ForeColor = .DisplayParameters.Color
                        End With
                        I += 1
                    End If
                Next
            Next

            'Source du trigger : voie du scope du drive de trigger (le premier drive par défaut)
            If UBound(DeviceList) >= 0 Then
                ' If the stored trigger node is not among the drives found, the first drive
                ' becomes the trigger node.
                If Array.FindIndex(DeviceList, Function(D) D.NodeID = NodeIDAxeTrig) < 0 Then NodeIDAxeTrig = DeviceList(0).NodeID
                ' V is preloaded with 1, so a failed read picks scope channel 1 as the trigger
                ' source.
                V = 1
                ReadDriveParameter(NodeIDAxeTrig, ScopeTriggerSourceIndex, ScopeTriggerSourceSubIndex, DataTypes.Unsigned16, V, 1)
                DriveChannelTrigNbr = V
                PCChannelTrigNbr = 1
                For I = 0 To 7
                    ' The last matching PC channel wins. With no match, PCChannelTrigNbr stays at
                    ' 1.
                    If Channel(I).Selected And Channel(I).DeviceNodeID = NodeIDAxeTrig And Channel(I).DeviceChannelNumber = DriveChannelTrigNbr Then
                        PCChannelTrigNbr = I + 1
                    End If
                Next
            End If

            ' The order matters. The trigger configuration uses PCChannelTrigNbr, found above. The
            ' source list needs the channels filled above. Rebuilding that list resets the
            ' selection to the first item, so the trigger item has to be selected afterwards.
            ReadDevicesTriggerConfiguration()
            ReadDevicesTimeBaseConfiguration()
            UpdateTriggerSources()
            SelectTriggerSourceItem()

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure ReadDevicesParameters du module FrmOscillo")
        End Try

    End Sub
    'Sélectionne dans Cbo_TriggerSource l'élément de la voie PC de trigger (Tag "noeud;voie")
    Private Sub SelectTriggerSourceItem()
        For J As Integer = 0 To Cbo_TriggerSource.Items.Count - 1
            ' The second Tag field is the PC channel number. The last matching item is selected,
            ' under NoEvent so that it does not count as a user change.
            If Split(Cbo_TriggerSource.Tag(J), ";")(1) = PCChannelTrigNbr.ToString Then
                NoEvent = True
                Cbo_TriggerSource.SelectedIndex = J
                NoEvent = False
            End If
        Next
    End Sub
    Private Sub RefreshCursorLabelBGColor()

        ' The cursor labels take Screen's background colour so that they blend with the plot area.
        Lbl_TrigPosX.BackColor = Screen.BackColor
        Lbl_TrigPosY.BackColor = Screen.BackColor
        Lbl_ChannelTrigValue.BackColor = Screen.BackColor
        Lbl_CursorT1.BackColor = Screen.BackColor
        Lbl_CursorT2.BackColor = Screen.BackColor

    End Sub
    Private Sub Btn_FichierLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_FichierLog.Click

        Dim LogFileProcess As New System.Diagnostics.Process
        ' The file is opened through the shell, so it appears in whichever program is associated
        ' with .log files. Nothing happens if the file does not exist.
        If My.Computer.FileSystem.FileExists(AllUsersDataPath & "\DriveStudio\Oscilloscope\V2\Oscilloscope.log") Then
            ' Start the log file process using a process start info object.
            With LogFileProcess
                ' Prepare the process to run.
                .StartInfo.UseShellExecute = True
                .StartInfo.FileName = AllUsersDataPath & "\DriveStudio\Oscilloscope\V2\Oscilloscope.log"
                .Start()
            End With
        End If

    End Sub
    Private Sub TimNotifications_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimNotifications.Tick
        Try
            Dim I As Int32

            ' The guard stops a slow notification from being entered again by the next tick.
            If NotificationTreatmentInProgress <> False Then Exit Sub
            NotificationTreatmentInProgress = True


            ' Only the first notification slot is processed.
            I = 0
            If TabNotification(I).InProgress Then


                Select Case TabNotification(I).NotificationType
                    ' In project mode, the end-of-project notification saves the current
                    ' configuration.
                    Case 0
                        'Fin du projet
                        ProjectMode = True
                        'End of project
                        SaveCurrentConfiguration()
                    Case 1

                        'Continuation du projet
                        ProjectMode = True 'Continuation of project
                        'Connexion avec les drives utilisés dans le projet
                        ClearInterface()

                        ' Continuing a project clears the interface and the drive list. It then
                        ' reconnects to the nodes passed in Param2 before reloading the stored
                        ' configuration.
                        ReDim DeviceList(-1)

                        AtLeastOneDriveConnected = False
                        ConnectedDevicesInProject = TabNotification(I).Param2 'We memorize device connected before application restart,
                        ConnectToDevices() 'Connection to devices used in project

                        'And we reload configuration
                        LoadMemorizedConfiguration()

                    ' Notification 2 releases the form through Dispose, which reaches the Dispose
                    ' override below.
                    Case 2

                        'Desallocation des ressources avant la fermeture de l'application
                        MyBase.Dispose()
                End Select

            End If

            'Reseting notifications processing
            TabNotification(I).InProgress = False


        Catch ex As Exception
            'nothing to do
        End Try

        ' The guard is cleared outside the Try, so an error never blocks later ticks.
        NotificationTreatmentInProgress = False

    End Sub


    Private Sub Lbl_ColoredTrigPosY_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lbl_TrigPosY.MouseDown, Lbl_ColoredTrigPosY.MouseDown


        If AtLeastOneDriveConnected = True Then
            ' Dragging the trigger level is possible only when a drive is connected.
            TriggerPosY.Selected = True
        End If

    End Sub
    Private Sub Lbl_ColoredTrigPosY_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lbl_TrigPosY.MouseMove, Lbl_ColoredTrigPosY.MouseMove

        'SI on déplace sur la souris dans une position cohérente avec le graphe
        If TriggerPosY.Selected = True Then
            Try
                ' e.Y is relative to the label, so moving the label by e.Y brings its centre under
                ' the cursor. The check stops that centre from leaving the chart's height.
                If (Lbl_ColoredTrigPosY.Top + Lbl_ColoredTrigPosY.Height / 2 + e.Y > 0) And (Lbl_ColoredTrigPosY.Top + e.Y + Lbl_ColoredTrigPosY.Height / 2 < Chart1.Height) Then
                    'Le niveau de déclenchement est ajusté sur l'axe vertical

                    Lbl_ColoredTrigPosY.Top = Lbl_ColoredTrigPosY.Top + e.Y
                    ' Both labels move by the same amount to stay aligned.
                    Lbl_TrigPosY.Top = Lbl_TrigPosY.Top + e.Y

                    ' The level line is redrawn as a horizontal segment across the whole X axis,
                    ' at the axis value under the label's centre.
                    Chart1.Series("TrigLevel").Points.Clear()
                    'mise à jour du trigger graphique avec les deux points du graphique du burst
                    Chart1.Series("TrigLevel").Points.AddXY(Chart1.ChartAreas(0).AxisX.Minimum, Chart1.ChartAreas(0).AxisY.PixelPositionToValue(Lbl_ColoredTrigPosY.Top + Lbl_ColoredTrigPosY.Height / 2))
                    Chart1.Series("TrigLevel").Points.AddXY(Chart1.ChartAreas(0).AxisX.Maximum, Chart1.ChartAreas(0).AxisY.PixelPositionToValue(Lbl_ColoredTrigPosY.Top + Lbl_ColoredTrigPosY.Height / 2))

                    'Mise à jour du champ de texte utilisateur par le niveau de déclenchement
                    MAJ_ChampTexteDeclenchement()

                End If

            Catch ex As Exception
                'Nothing to do
            End Try
        End If

    End Sub
    Private Sub Lbl_ColoredTrigPosY_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lbl_TrigPosY.MouseUp, Lbl_ColoredTrigPosY.MouseUp

        ' Releasing the button ends the drag, so later mouse moves are ignored.
        TriggerPosY.Selected = False

    End Sub
    Private Sub Lbl_TrigPosX_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lbl_TrigPosX.MouseDown

        If AtLeastOneDriveConnected = True Then
            ' Dragging the trigger delay is possible only when a drive is connected.
            TriggerPosX.Selected = True
        End If

    End Sub
    Private Sub Lbl_TrigPosX_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lbl_TrigPosX.MouseMove


        If TriggerPosX.Selected = True Then
            Try
                ' e.X is relative to the label. This check keeps the label's centre inside the
                ' chart's width.
                If Lbl_TrigPosX.Left + Lbl_TrigPosX.Width / 2 + e.X > 0 And Lbl_TrigPosX.Left + e.X + Lbl_TrigPosX.Width / 2 < Chart1.Width Then

                    Lbl_TrigPosX.Left = Lbl_TrigPosX.Left + e.X

                    ' The delay line is redrawn as a vertical segment from the Y minimum to the Y
                    ' maximum, at the X value under the label's centre.
                    Chart1.Series("TrigDelay").Points.Clear()
                    'mise à jour du trigger graphique
                    Chart1.Series("TrigDelay").Points.AddXY(Chart1.ChartAreas(0).AxisX.PixelPositionToValue(Lbl_TrigPosX.Left + Lbl_TrigPosX.Width / 2), Chart1.ChartAreas(0).AxisY.Minimum)
                    Chart1.Series("TrigDelay").Points.AddXY(Chart1.ChartAreas(0).AxisX.PixelPositionToValue(Lbl_TrigPosX.Left + Lbl_TrigPosX.Width / 2), Chart1.ChartAreas(0).AxisY.Maximum)
                    'Mise à jour du champ de texte utilisateur par le niveau de déclenchement
                    MAJ_ChampTexteDeclenchement()
                End If

            Catch ex As Exception
                'Nothing to do
            End Try
        End If

    End Sub
    Private Sub Lbl_TrigPosX_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Lbl_TrigPosX.MouseUp

        ' Releasing the button ends the horizontal drag.
        TriggerPosX.Selected = False

    End Sub

    Private Sub Rtb_AdditionalTitleOnPrint_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rtb_AdditionalTitleOnPrint.KeyDown

        Dim TmpBuffer As String

        ' KeyDown runs before the key is applied, so the placeholder is removed first and the
        ' typed character lands in an empty box. Setting NoEvent keeps TextChanged from reacting
        ' to this edit.
        NoEvent = True
        TmpBuffer = Rtb_AdditionalTitleOnPrint.Text
        If InStr(TmpBuffer, "< add a title >") <> 0 Then
            TmpBuffer = Replace(TmpBuffer, "< add a title >", "")
            Rtb_AdditionalTitleOnPrint.Text = TmpBuffer
            Rtb_AdditionalTitleOnPrint.ForeColor = Color.Black
            ' The caret is moved to the end so that typing continues after the text that remains.
            Rtb_AdditionalTitleOnPrint.SelectionStart = Rtb_AdditionalTitleOnPrint.TextLength
        Else
            If TmpBuffer = "" Then

                Rtb_AdditionalTitleOnPrint.ForeColor = Color.DimGray
                ' An empty box gets the grey placeholder back.
                Rtb_AdditionalTitleOnPrint.Text = "< add a title >"

            End If
        End If
        NoEvent = False

    End Sub
    Private Sub Rtb_AdditionalTitleOnPrint_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rtb_AdditionalTitleOnPrint.TextChanged

        Dim TmpBuffer As String

        ' Setting Text here raises TextChanged again, and the flag stops that from recursing. The
        ' same placeholder rules then apply to pasted or otherwise changed text.
        If Not NoEvent Then
            NoEvent = True

            TmpBuffer = Rtb_AdditionalTitleOnPrint.Text
            If InStr(TmpBuffer, "< add a title >") <> 0 Then
                TmpBuffer = Replace(TmpBuffer, "< add a title >", "")
                Rtb_AdditionalTitleOnPrint.Text = TmpBuffer
                Rtb_AdditionalTitleOnPrint.ForeColor = Color.Black
                Rtb_AdditionalTitleOnPrint.SelectionStart = Rtb_AdditionalTitleOnPrint.TextLength
            Else
                If TmpBuffer = "" Then

                    Rtb_AdditionalTitleOnPrint.ForeColor = Color.DimGray
                    Rtb_AdditionalTitleOnPrint.Text = "< add a title >"

                End If
            End If
            NoEvent = False

        End If

    End Sub
    Private Sub Rtb_AdditionalCommentOnPrint_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rtb_AdditionalCommentOnPrint.KeyDown

        Dim TmpBuffer As String

        ' This is the same placeholder handling as for the title box, using the comment
        ' placeholder text.
        NoEvent = True
        TmpBuffer = Rtb_AdditionalCommentOnPrint.Text
        If InStr(TmpBuffer, "< add a comment >") <> 0 Then
            TmpBuffer = Replace(TmpBuffer, "< add a comment >", "")
            Rtb_AdditionalCommentOnPrint.Text = TmpBuffer
            Rtb_AdditionalCommentOnPrint.ForeColor = Color.Black
            Rtb_AdditionalCommentOnPrint.SelectionStart = Rtb_AdditionalCommentOnPrint.TextLength
        Else
            If TmpBuffer = "" Then

                Rtb_AdditionalCommentOnPrint.ForeColor = Color.DimGray
                Rtb_AdditionalCommentOnPrint.Text = "< add a comment >"

            End If
        End If
        NoEvent = False

    End Sub
    Private Sub Rtb_AdditionalCommentOnPrint_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rtb_AdditionalCommentOnPrint.TextChanged

        Dim TmpBuffer As String

        ' NoEvent stops the recursion when this handler sets Text itself.
        If Not NoEvent Then
            NoEvent = True

            TmpBuffer = Rtb_AdditionalCommentOnPrint.Text
            If InStr(TmpBuffer, "< add a comment >") <> 0 Then
                TmpBuffer = Replace(TmpBuffer, "< add a comment >", "")
                Rtb_AdditionalCommentOnPrint.Text = TmpBuffer
                Rtb_AdditionalCommentOnPrint.ForeColor = Color.Black
                Rtb_AdditionalCommentOnPrint.SelectionStart = Rtb_AdditionalCommentOnPrint.TextLength
            Else
                If TmpBuffer = "" Then

                    Rtb_AdditionalCommentOnPrint.ForeColor = Color.DimGray
                    Rtb_AdditionalCommentOnPrint.Text = "< add a comment >"

                End If
            End If
            NoEvent = False

        End If

    End Sub

    'Click on the textbox containing measure values in decimal or hexadecimal
    Private Sub Txt_MeasureValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Txt_MeasureValue4.Click, Txt_MeasureValue3.Click, Txt_MeasureValue2.Click, Txt_MeasureValue1.Click

        Dim Objet As TextBox

        Objet = sender
        ' Each click switches the box between hexadecimal and decimal display. Any Tag other than
        ' "HEX", including none, switches to "HEX".
        If Objet.Tag = "HEX" Then
            Objet.Tag = "DEC"
        Else
            Objet.Tag = "HEX"
        End If

        ' The measure table is rebuilt so the new display format appears at once.
        MAJ_TableauMesures(False)

    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            ' Child components are released only on an explicit dispose, not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If

        Finally
            ' The base form is disposed even if releasing the components throws.
            MyBase.Dispose(disposing)

        End Try

    End Sub

End Class
