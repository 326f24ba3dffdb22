' Drives a CAN adapter through the VCI3 library and runs CANopen SDO client transfers over it.
' FillComboBoxWithInterFaces takes a snapshot of the device list into Vci3DeviceList and fills the
' configuration form's interface combo box, keeping each device's VciObjectId at the same index in
' the combo's Tag array. CAN_IXXAT_SelectPeripheral and CAN_IXXAT_Connect match devices through
' that Tag array, so the list must be filled first. Connect selects the device, picks the SDO
' COB-ID bases and opens the channel, reader, writer and controller in InitSocket. Send_IXXAT_SDO
' then works only after a successful Connect: it builds each request in SDOClient, sends it with
' SendMessage and waits in LectureMessageQueue for the reply in SDOServeur.
Imports Ixxat.Vci3
Imports Ixxat.Vci3.Bal
Imports Ixxat.Vci3.Bal.Can
Imports System.Threading


''' <summary>
''' All state lives in module-level fields, so there is one set of VCI objects and one SDO exchange
''' buffer pair for the whole program.
''' </summary>
Module CANopenIxxatManagement

    ''' <summary>
    ''' Device chosen by SelectDevice; InitSocket opens its bus access layer, and CloseVciObjects
    ''' disposes it.
    ''' </summary>
    Private Vci3Device As IVciDevice = Nothing
    ''' <summary>
    ''' The channel, reader, writer and controller below are opened in InitSocket and disposed and
    ''' set to Nothing in CloseVciObjects; Nothing-checks on the writer gate SendMessage and the
    ''' timer tick.
    ''' </summary>
    Private Vci3CanChannel As ICanChannel = Nothing
    Private Vci3MessageReader As ICanMessageReader = Nothing
    Private Vci3MessageWriter As ICanMessageWriter = Nothing
    Private Vci3CanControl As ICanControl = Nothing
    ''' <summary>
    ''' Signalled by the message reader once its FIFO holds at least Threshold (1) messages;
    ''' LectureMessageQueue blocks on it, so it must have been created by InitSocket first.
    ''' </summary>
    Private mRxEvent As AutoResetEvent = Nothing
    ''' <summary>
    ''' Started by CAN_IXXAT_Connect and aborted then joined by CloseCurrentExistingController
    ''' before the VCI objects are disposed.
    ''' </summary>
    Private rxThread As Thread = Nothing
    Private Vci3DeviceManager As IVciDeviceManager = Nothing
    ''' <summary>
    ''' Snapshot filled by FillComboBoxWithInterFaces and reused by CAN_IXXAT_AvailableCards,
    ''' CAN_IXXAT_SelectPeripheral and SelectDevice; each of those takes a fresh enumerator from it
    ''' into deviceEnum.
    ''' </summary>
    Private Vci3DeviceList As IVciDeviceList = Nothing
    Private deviceEnum As System.Collections.IEnumerator = Nothing
    Private changeEvent As AutoResetEvent = New AutoResetEvent(True)
    Private interfaceChangeThread As Thread = Nothing
    ''' <summary>
    ''' InitComConfigInterface attaches TimerSendData_Tick, sets a 1 ms interval and leaves the
    ''' timer disabled.
    ''' </summary>
    Dim TimerSendData As New System.Timers.Timer ' creation du timer de monitoring 
    ''' <summary>
    ''' Eight request bytes (indices 0 to 7) built by Send_IXXAT_SDO and copied one-to-one into the
    ''' CAN frame by SendMessage.
    ''' </summary>
    Private SDOClient(7) As Byte
    ''' <summary>
    ''' Eight reply bytes filled by LectureMessageQueue; Send_IXXAT_SDO clears them at the start of
    ''' each transfer and reads the command byte at index 0.
    ''' </summary>
    Private SDOServeur(7) As Byte
    ''' <summary>
    ''' Cleared before each send and after each successful read, set when LectureMessageQueue sees a
    ''' frame from SDO_TX_COB_ID; it ends the polling loop there.
    ''' </summary>
    Private CanMessageReceived As Boolean
    '-------------------------------------------------------------------------------------------------------------
    ' INTERFACE CONFIG MANAGEMENT
    '-------------------------------------------------------------------------------------------------------------
    Public Sub InitComConfigInterface()
        LogFileManagement.MessageToLogFile("CANopenIxxat.InitComConfigInterface in progress...")
        Dim index As Int16
        Try
            ' Also refreshes Vci3DeviceList; the first interface is selected when at least one
            ' exists, so Connect has a default.
            FillComboBoxWithInterFaces()
            If FenetreComConfig.CboSelectIXXATInterface.Items.Count >= 1 Then
                FenetreComConfig.CboSelectIXXATInterface.SelectedIndex = 0
            End If
            ' rajouter 1Mbit/s en plus par rapport à IXXAT tele
            FenetreComConfig.CboSelectIXXATSpeed.Items.Clear()
            ' The order of these four items must match the SelectedIndex cases in
            ' GetSelectedBaudRate (0=125, 1=250, 2=500, anything else=1000).
            FenetreComConfig.CboSelectIXXATSpeed.Items.Add("125")
            FenetreComConfig.CboSelectIXXATSpeed.Items.Add("250")
            FenetreComConfig.CboSelectIXXATSpeed.Items.Add("500")
            FenetreComConfig.CboSelectIXXATSpeed.Items.Add("1000")
            ' Index 3 selects 1000 kBit/s by default.
            FenetreComConfig.CboSelectIXXATSpeed.SelectedIndex = 3
            AddHandler TimerSendData.Elapsed, AddressOf TimerSendData_Tick ' adresse de la fonction executee a chaque tick du timer 
            TimerSendData.Enabled = False
            ' Interval is in milliseconds, so the tick would send a frame every 1 ms once enabled.
            TimerSendData.Interval = 1
            LogFileManagement.MessageToLogFile("CANopenIxxatManagement.InitComConfigInterface terminated")
        Catch excep As Exception
            ' The restore block below runs in its own Try, so a failure here still lets the last
            ' configuration be applied.
            LogFileManagement.MessageToLogFile("CANopenIxxatManagement.InitComConfigInterface procedure failed" & " (" & excep.Message & ")")
        End Try
        Try
            ' --- If previously connected with USB-CANii dongle , restore last configuration ---
            If LastPeripheralType = "1" Then
                If FenetreComConfig.CboSelectIXXATInterface.Items.Count > 0 Then
                    ' LastPeripheralParam holds the board's VciObjectId at (0), the speed text at
                    ' (1) and the SDO set name at (2); the board id is compared against the Tag
                    ' array built by FillComboBoxWithInterFaces.
                    Dim LastIXXATBoard As Long = LastPeripheralParam(0)
                    ' Cleared first so that, when the stored board is no longer present, nothing
                    ' stays selected and Connect returns False.
                    FenetreComConfig.CboSelectIXXATInterface.SelectedIndex = -1
                    For index = 0 To FenetreComConfig.CboSelectIXXATInterface.Items.Count - 1
                        If FenetreComConfig.CboSelectIXXATInterface.Tag(index) = LastIXXATBoard Then
                            FenetreComConfig.CboSelectIXXATInterface.SelectedIndex = index
                            Exit For
                        End If
                    Next
                    ' GetSelectedBaudRate reads SelectedIndex, so the stored text takes effect
                    ' only through the combo item it selects.
                    FenetreComConfig.CboSelectIXXATSpeed.Text = LastPeripheralParam(1)
                    ' SDO1 uses request base &H600 and response base &H580, SDO2 &H640 and &H5C0;
                    ' the node id is added later, e.g. node 5 on SDO1 gives &H605 and &H585. Any
                    ' other stored value falls back to SDO1.
                    If LastPeripheralParam(2) = "SDO1" Then
                        FenetreComConfig.Opt_SDO1.Checked = True
                        SDO_RX = &H600
                        SDO_TX = &H580
                    Else
                        If LastPeripheralParam(2) = "SDO2" Then
                            FenetreComConfig.Opt_SDO2.Checked = True
                            SDO_RX = &H640
                            SDO_TX = &H5C0
                        Else
                            FenetreComConfig.Opt_SDO1.Checked = True
                            SDO_RX = &H600
                            SDO_TX = &H580
                        End If
                    End If
                End If
            End If
        Catch
            ' do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Refills the device list and returns each device's UniqueHardwareId text in enumeration
    ''' order. With no devices the loop never runs and CardList is returned as Nothing; an exception
    ''' returns an empty array instead.
    ''' </summary>
    Public Function CAN_IXXAT_AvailableCards() As String()
        Dim CardList As String() = Nothing
        Dim CardIx As Integer
        Try
            FillComboBoxWithInterFaces()
            CardIx = 0
            Dim currentDevice As IVciDevice = Nothing
            deviceEnum = Vci3DeviceList.GetEnumerator()
            While deviceEnum.MoveNext()
                currentDevice = deviceEnum.Current
                ' Grows the array by one slot per device, keeping earlier entries.
                ReDim Preserve CardList(CardIx)
                ' The hardware id text can carry embedded null characters, which are stripped so
                ' string comparisons in callers work.
                CardList(CardIx) = Replace(currentDevice.UniqueHardwareId.ToString(), vbNullChar, "")
                CardIx += 1
            End While
            Return CardList
        Catch ex As Exception
            CAN_IXXAT_AvailableCards = New String() {}
            LogFileManagement.MessageToLogFile("Error during IXXAT cards enumeration")
        End Try
    End Function

    ''' <summary>
    ''' For each combo entry, finds the device with that entry's VciObjectId and checks whether its
    ''' hardware id contains PeriphHWId. Exit While leaves only the inner device loop, so the outer
    ''' loop keeps going and the last matching entry is the one selected. Returns the selected
    ''' index, or -1 when nothing matched or the list failed.
    ''' </summary>
    Public Function CAN_IXXAT_SelectPeripheral(ByVal PeriphHWId As String) As Integer
        ' --- positionne le curseur sur une carte en particulier ---
        Try
            Dim boardIx As Integer
            Dim enumerationNumber As Long
            Dim currentDevice As IVciDevice
            FenetreComConfig.CboSelectIXXATInterface.SelectedIndex = -1
            For boardIx = 0 To FenetreComConfig.CboSelectIXXATInterface.Items.Count - 1
                enumerationNumber = FenetreComConfig.CboSelectIXXATInterface.Tag(boardIx)
                currentDevice = Nothing
                deviceEnum = Vci3DeviceList.GetEnumerator()
                deviceEnum.Reset()
                While deviceEnum.MoveNext()
                    currentDevice = deviceEnum.Current
                    If currentDevice.VciObjectId = enumerationNumber AndAlso InStr(currentDevice.UniqueHardwareId.ToString, PeriphHWId) <> 0 Then
                        FenetreComConfig.CboSelectIXXATInterface.SelectedIndex = boardIx
                        Exit While
                    End If
                End While
            Next
        Catch
            LogFileManagement.MessageToLogFile("CAN_IXXAT_SelectPeripheral procedure failed")
        End Try
        Return FenetreComConfig.CboSelectIXXATInterface.SelectedIndex
    End Function

    ''' <summary>
    ''' Tears down any earlier connection, then opens the selected interface in a fixed order:
    ''' device, SDO bases, sockets, receive thread, published state. Returns False with
    ''' PeripheralType and PeripheralState at -1 when nothing is selected or any step throws,
    ''' including the exception InitSocket rethrows.
    ''' </summary>
    Public Function CAN_IXXAT_Connect() As Boolean
        Try
            CloseCurrentExistingController()
            If (FenetreComConfig.CboSelectIXXATInterface.SelectedIndex >= 0) Then
                ' Tag(i) holds the VciObjectId of combo item i, as stored by
                ' FillComboBoxWithInterFaces.
                SelectDevice(FenetreComConfig.CboSelectIXXATInterface.Tag(FenetreComConfig.CboSelectIXXATInterface.SelectedIndex))
                ' The SDO bases must be set before InitSocket, because its acceptance filter is
                ' computed from SDO_TX.
                If FenetreComConfig.Opt_SDO1.Checked = True Then
                    SDO_RX = &H600
                    SDO_TX = &H580
                ElseIf FenetreComConfig.Opt_SDO2.Checked = True Then
                    SDO_RX = &H640
                    SDO_TX = &H5C0
                Else
                    SDO_RX = &H600
                    SDO_TX = &H580
                End If
                ' Channel number 0 is the first CAN line of the adapter.
                InitSocket(0)
                rxThread = New Thread(AddressOf ReceiveThreadFunc)
                rxThread.Start()
                CommunicationConfig.PeripheralType = 1
                CommunicationConfig.PeripheralState = 1
                ' Example: the interface description followed by ", 500 kBit/s" when the
                ' second-to-last speed item is chosen.
                CommunicationConfig.PeripheralInfos = FenetreComConfig.CboSelectIXXATInterface.Text & ", " & FenetreComConfig.CboSelectIXXATSpeed.Text & " kBit/s"
                Return True
            Else
                CommunicationConfig.PeripheralType = -1
                CommunicationConfig.PeripheralInfos = ""
                CommunicationConfig.PeripheralState = -1
                Return False
            End If
        Catch excep As Exception
            CommunicationConfig.PeripheralType = -1
            CommunicationConfig.PeripheralInfos = ""
            CommunicationConfig.PeripheralState = -1
            CAN_IXXAT_Connect = False
            LogFileManagement.MessageToLogFile("CAN_IXXAT_Connect procedure failed" & " (" & excep.Message & ")")
        End Try
    End Function

    ''' <summary>
    ''' Releases all VCI objects and the receive thread; CommunicationConfig is left as it was.
    ''' </summary>
    Public Sub CAN_IXXAT_Disconnect()
        CloseCurrentExistingController()
    End Sub
    '-------------------------------------------------------------------------------------------------------------

    Private Sub FillComboBoxWithInterFaces()
        ' Cleared first so the combo items and the Tag array are rebuilt together and their
        ' indices stay aligned.
        FenetreComConfig.CboSelectIXXATInterface.Items.Clear()
        Try
            ' VciServer is the library's entry point; the returned list is kept in Vci3DeviceList
            ' for the other lookups.
            Vci3DeviceManager = VciServer.GetDeviceManager()
            Vci3DeviceList = Vci3DeviceManager.GetDeviceList()

            deviceEnum = Vci3DeviceList.GetEnumerator()
            deviceEnum.Reset()
            ' Starts with a one-slot Tag array; with no devices it stays like that while the combo
            ' remains empty.
            Dim TagArray = New Object(0) {}
            FenetreComConfig.CboSelectIXXATInterface.Tag = TagArray
            Dim Index As Integer
            While deviceEnum.MoveNext()
                ' for the current device, store the description in the
                ' drop down list box and its object id in the tag array
                ' Vci3Device, the open adapter, is left as it is; SelectDevice sets it before
                ' connecting.
                Dim Device As IVciDevice = deviceEnum.Current
                Index = FenetreComConfig.CboSelectIXXATInterface.Items.Add(Device.Description)
                ' Items.Add returns the new item's index, and the Tag array is grown to that index
                ' so both stay the same length.
                ReDim Preserve FenetreComConfig.CboSelectIXXATInterface.Tag(Index)
                FenetreComConfig.CboSelectIXXATInterface.Tag(Index) = Device.VciObjectId
            End While
        Catch excep As Exception
            LogFileManagement.MessageToLogFile("CANopenIxxatManagement.FillComboBoxWithInterfaces procedure failed" & " (" & excep.Message & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Stops the controller first, then ends the receive thread, and only then disposes the objects
    ''' that thread and the controller use. StopLine errors are ignored so teardown always goes on.
    ''' </summary>
    Private Sub CloseCurrentExistingController()
        If Not (Vci3CanControl Is Nothing) Then
            Try : Vci3CanControl.StopLine()
            Catch ex As Exception
            End Try
        End If
        If Not (rxThread Is Nothing) Then
            rxThread.Abort()
            ' Join waits until the aborted thread has really ended before its objects are
            ' disposed.
            rxThread.Join()
            rxThread = Nothing
        End If
        CloseVciObjects(False)
    End Sub

    ''' <summary>
    ''' Disposes reader and writer before the channel they were taken from, then the controller,
    ''' then the device. Each field except Vci3Device is set to Nothing so later Nothing-checks see
    ''' a closed connection; CAN_IXXAT_Connect calls SelectDevice again before InitSocket uses
    ''' Vci3Device.
    ''' </summary>
    Private Sub CloseVciObjects(ByVal closeVciObject As Boolean)
        If Not (Vci3MessageReader Is Nothing) Then
            DisposeVciObject(Vci3MessageReader)
            Vci3MessageReader = Nothing
        End If
        If Not (Vci3MessageWriter Is Nothing) Then
            DisposeVciObject(Vci3MessageWriter)
            Vci3MessageWriter = Nothing
        End If
        If Not (Vci3CanChannel Is Nothing) Then
            DisposeVciObject(Vci3CanChannel)
            Vci3CanChannel = Nothing
        End If
        If Not (Vci3CanControl Is Nothing) Then
            DisposeVciObject(Vci3CanControl)
            Vci3CanControl = Nothing
        End If
        DisposeVciObject(Vci3Device)
    End Sub

    ''' <summary>
    ''' Disposes any object that implements IDisposable; callers clear their own fields afterwards,
    ''' since obj is a ByVal copy. CType throws if the object does not implement IDisposable.
    ''' </summary>
    Private Sub DisposeVciObject(ByVal obj As Object)
        If (Not obj Is Nothing) Then
            Dim vciObj As IDisposable = CType(obj, IDisposable)
            If (Not vciObj Is Nothing) Then
                vciObj.Dispose()
                obj = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on a timer pool thread and sends a fixed 8-byte data frame with identifier &amp;H100
    ''' and bytes 00 01 02 … 07. When SendMessage reports failure the timer disables itself, so
    ''' sending stops.
    ''' </summary>
    Private Sub TimerSendData_Tick(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim canMessage As CanMessage
        If Not (Vci3MessageWriter Is Nothing) Then
            canMessage.TimeStamp = 0
            canMessage.Identifier = &H100
            canMessage.FrameType = CanMsgFrameType.Data
            canMessage.DataLength = 8
            canMessage.SelfReceptionRequest = True
            For i As Byte = 0 To 7 Step 1
                canMessage.Data(i) = i
            Next
            If Not Vci3MessageWriter.SendMessage(canMessage) Then
                TimerSendData.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the speed combo's index to a CiA bit rate; index -1 or any index above 2 gives 1000
    ''' kBit/s.
    ''' </summary>
    Private Function GetSelectedBaudRate() As CanBitrate
        Select Case (FenetreComConfig.CboSelectIXXATSpeed.SelectedIndex)
            Case 0
                Return CanBitrate.Cia125KBit
            Case 1
                Return CanBitrate.Cia250KBit
            Case 2
                Return CanBitrate.Cia500KBit
            Case Else
                Return CanBitrate.Cia1000KBit
        End Select

    End Function

    ''' <summary>
    ''' Opens the CAN channel on line canNo with its reader and writer, activates it, then opens the
    ''' controller, sets mode and bit rate, restricts reception to SDO reply frames and starts the
    ''' line. Any exception is rethrown to CAN_IXXAT_Connect, which logs it and marks the peripheral
    ''' as not connected.
    ''' </summary>
    Private Sub InitSocket(ByVal canNo As Byte)
        Dim channelSocketType As Type = GetType(ICanChannel)
        Dim controlSocketType As Type = GetType(ICanControl)
        Dim vci3Bal As IBalObject
        Try
            vci3Bal = Vci3Device.OpenBusAccessLayer()
            ' opening reader/writer and control
            Vci3CanChannel = CType(vci3Bal.OpenSocket(canNo, channelSocketType), ICanChannel)
            ' initializing the channel
            Vci3CanChannel.Initialize(1024, 128, False)
            ' opening a message reader
            Vci3MessageReader = Vci3CanChannel.GetMessageReader()
            ' A threshold of 1 signals mRxEvent as soon as one frame is queued, so
            ' LectureMessageQueue wakes per frame.
            Vci3MessageReader.Threshold = 1
            mRxEvent = New AutoResetEvent(False)
            Vci3MessageReader.AssignEvent(mRxEvent)
            ' opening a message writer 
            Vci3MessageWriter = Vci3CanChannel.GetMessageWriter()
            Vci3MessageWriter.Threshold = 1
            ' activating the channel
            Vci3CanChannel.Activate()

            Dim accCode, accMask As UInteger
            Dim currentMode As Byte
            Dim canBaudRate As CanBitrate

            Vci3CanControl = CType(vci3Bal.OpenSocket(canNo, controlSocketType), ICanControl)
            ' bus parameters
            currentMode = CByte(CanOperatingModes.Standard Or CanOperatingModes.Extended Or CanOperatingModes.ErrFrame)
            canBaudRate = GetSelectedBaudRate()
            Vci3CanControl.InitLine(CType(currentMode, CanOperatingModes), canBaudRate)

            ' baud, silent and restrictive mode must always be 
            ' used before reset
            ' initializing and start of the controller
            ' --- RESET + START ---
            ' default acceptance is everything (not filtered)
            ' to filter only one single message, you must enter:
            ' Acceptance code (id << 1) and
            ' Acceptance mask (id << 1) + 1

            accCode = SDO_TX
            ' Worked example with SDO_TX = &H580: the code is &H580 << 1 = &HB00, and the mask is
            ' &HFFFFFF80 << 1 = &HFFFFFF00 (the top bit drops out of the UInteger), plus 1, giving
            ' &HFFFFFF01. If set mask bits mark bits that must equal the code, then data frames
            ' with identifiers &H580 to &H5FF get through, which covers every node's reply.
            accMask = SDO_TX Or &HFFFFFF00L
            accCode <<= 1
            accMask <<= 1
            accMask += 1
            ' With SDO_TX = &H5C0 the same steps give code &HB80 and mask &HFFFFFF81, which lets
            ' data frames &H5C0 to &H5FF through.
            Vci3CanControl.SetAccFilter(CanFilter.Std, accCode, accMask)

            ' activating the line   
            ' --- START ---
            Vci3CanControl.StartLine()
            ' Reaching this Return means every object was opened and the line is running.
            Return
        Catch
            Throw
        End Try
    End Sub

    Private Sub ReceiveThreadFunc()
    End Sub

    ''' <summary>
    ''' Dispatches a received frame to a handler chosen by its frame type; types without a case are
    ''' ignored.
    ''' </summary>
    Private Sub ShowReceivedMessage(ByVal canMessage As CanMessage)
        Select Case (canMessage.FrameType)
            Case CanMsgFrameType.Data
                ShowDataMessage(canMessage)
            Case CanMsgFrameType.Error
                ShowErrorMessage(canMessage)
            Case CanMsgFrameType.Info
                ShowInfoMessage(canMessage)
            Case CanMsgFrameType.Status
                ShowStatusMessage(canMessage)
            Case CanMsgFrameType.TimeOverrun
                ShowTimerOverrunMessage(canMessage)
            Case CanMsgFrameType.TimeReset
                ShowTimerResetMessage(canMessage)
            Case CanMsgFrameType.WakeUp
                ShowWakeUpMessage(canMessage)
            Case Else
                'nothing to do yet
        End Select
    End Sub

    Private Sub ShowDataMessage(ByVal canMessage As CanMessage)
        Dim text As String
        Dim i As Byte
        ' Builds text such as "Time: 1234 ID: 585h 43 00 10 …", with each data byte as two hex
        ' digits.
        text = "Time: " & _
                    canMessage.TimeStamp.ToString() & _
                    " ID: " & _
                    canMessage.Identifier.ToString("X3") & _
                    "h"
        ' A remote request carries no data, so only its requested length is shown.
        If (canMessage.RemoteTransmissionRequest = True) Then
            text = text & _
                        " Remote Request Data Length: " & _
                        canMessage.DataLength.ToString()
        Else
            For i = 1 To canMessage.DataLength Step 1
                text = text & " " & canMessage.Data(i - 1).ToString("X2")
            Next i
        End If
        If (canMessage.SelfReceptionRequest = True) Then
            text = text & " Self Reception"
        End If
    End Sub

    Private Sub ShowErrorMessage(ByVal canMessage As CanMessage)
        ' The first data byte of an error frame holds the error kind, so it is cast to
        ' CanMsgError.
        Select Case CType(canMessage.Data(0), CanMsgError)
            Case CanMsgError.Acknowledge
                Exit Select
            Case CanMsgError.Bit
                Exit Select
            Case CanMsgError.Crc
                Exit Select
            Case CanMsgError.Form
                Exit Select
            Case CanMsgError.Stuff
                Exit Select
            Case CanMsgError.Other
                Exit Select
        End Select
    End Sub

    Private Sub ShowInfoMessage(ByVal canMessage As CanMessage)
    End Sub

    Private Sub ShowStatusMessage(ByVal canMessage As CanMessage)
    End Sub

    Private Sub ShowTimerOverrunMessage(ByVal canMessage As CanMessage)
    End Sub

    Private Sub ShowTimerResetMessage(ByVal canMessage As CanMessage)
    End Sub

    Private Sub ShowWakeUpMessage(ByVal canMessage As CanMessage)
    End Sub

    ''' <summary>
    ''' Scans the whole list and keeps the device whose VciObjectId equals the requested number. The
    ''' loop does not stop at a match, and when no device matches Vci3Device is left as it was.
    ''' Exceptions are swallowed.
    ''' </summary>
    Private Sub SelectDevice(ByVal DeviceEnumNumber As Long)
        Dim currentDevice As IVciDevice = Nothing
        Try
            deviceEnum = Vci3DeviceList.GetEnumerator()
            deviceEnum.Reset()
            While deviceEnum.MoveNext()
                ' keep the device whose object id matches the requested one
                currentDevice = deviceEnum.Current
                If currentDevice.VciObjectId = DeviceEnumNumber Then
                    Vci3Device = currentDevice
                End If
            End While
        Catch excep As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When the GUID's first two bytes are the ASCII characters H and W, all 16 bytes are decoded
    ''' as ASCII text; otherwise the GUID's standard string form is returned.
    ''' </summary>
    Private Function GetSerialNumber(ByVal inputGuid As System.Guid) As String
        Dim GuidBytes As Byte()
        Dim SerialString As String
        GuidBytes = inputGuid.ToByteArray()
        If (Chr(GuidBytes(0)) = "H" And Chr(GuidBytes(1)) = "W") Then
            SerialString = System.Text.ASCIIEncoding.ASCII.GetString(GuidBytes)
        Else
            SerialString = inputGuid.ToString()
        End If
        Return SerialString
    End Function

    '-------------------------------------------------------------------------------------------------------------
    ' CANOPEN PROTOCOL MANAGEMENT
    '-------------------------------------------------------------------------------------------------------------
    Public Function Send_IXXAT_SDO(ByVal ClientNumber As Int16, ByVal NodeID As Int16, ByVal Index As UInt16, ByVal SousIndex As UInt16, ByVal NbOctets As Int32, ByRef Donnees() As Byte) As Boolean
        Dim i As Int32 = 0
        Dim LastProgressTime As Double
        Dim rValue As Boolean = True
        Dim TotalOctetsAtransferer As Double
        Dim ToggleBit, End_Seg_Transfer As Byte
        Dim IndexSegDebut As Int32
        Dim NbOctetsInSegment As Byte
        Dim NbOctetsInCurrentRequestSegment As Byte
        Dim RemainingOctets As Int32
        Dim OctetsInProgress As Int32
        ' Example: node 3 on SDO1 sends requests on &H603 and expects replies on &H583.
        ' SendMessage and LectureMessageQueue read these module values.
        SDO_RX_COB_ID = SDO_RX + NodeID : SDO_TX_COB_ID = SDO_TX + NodeID
        AbortCode = 0
        Array.Clear(SDOServeur, 0, SDOServeur.Length)   '  remise à zéro du buffer de Rx
        ' ==========================================
        ' forming and sending of the message
        ' ==========================================        
        If NbOctets <> 0 Then '0 When Read procedure
            ' -------------------------------------
            ' Cas d'une requete d'ECRITURE (domaine)
            ' -------------------------------------       
            '**************** Expedited transfer *********************         
            If NbOctets <= 4 Then
                ' write le contenu d'un object de 1 à 4 bytes
                NbOctetsInSegment = 4 - NbOctets
                ' Command &H23 is an initiate download with the expedited and size bits set; bits
                ' 2-3 carry the count of unused bytes. Example: NbOctets 2 gives 2 unused, so &H23
                ' Or 8 = &H2B; 1 byte gives &H2F, 4 bytes &H23.
                SDOClient(0) = &H23 Or (NbOctetsInSegment * &H4)
                ' The object index goes little-endian: &H6040 becomes &H40 then &H60.
                SDOClient(1) = Index And &HFF              ' MULTIPLEXOR (LSB)
                SDOClient(2) = (Index \ &H100) And &HFF     ' MULTIPLEXOR (MSB)
                SDOClient(3) = SousIndex And &HFF          ' SUB-MULTIPLEXOR
                ' Donnees must hold at least NbOctets elements; the unused tail bytes are sent as
                ' 0.
                SDOClient(4) = Donnees(0)
                If NbOctets >= 2 Then SDOClient(5) = Donnees(1) Else SDOClient(5) = 0
                If NbOctets >= 3 Then SDOClient(6) = Donnees(2) Else SDOClient(6) = 0
                If NbOctets = 4 Then SDOClient(7) = Donnees(3) Else SDOClient(7) = 0
                ' ----------------------
                ' Envoi du message      |
                ' ----------------------
                If SendMessage() = False Then
                    rValue = False
                    GoTo FinEnErreur
                End If
                ' -------------------------------------------------
                ' Lecture de la reponse : Attente avec time out   |
                ' -------------------------------------------------
                If LectureMessageQueue() = False Then
                    rValue = False
                    GoTo FinEnErreur
                Else
                    ' Command &H80 is an abort; any other reply to an expedited download counts as
                    ' success.
                    If SDOServeur(0) = &H80 Then    'un code erreur est envoyé en retour 
                        ' The abort code is little-endian: bytes 11 22 33 44 give &H44332211.
                        AbortCode = (CDbl(SDOServeur(4)) * 1) + (CDbl(SDOServeur(5)) * 256) + (CDbl(SDOServeur(6)) * 65536) + ((CDbl(SDOServeur(7)) * 16777216))
                        rValue = False
                        GoTo FinEnErreur
                    End If
                End If
                '**************** SEGMENTED TRANSFER *********************
            Else
                ' Octets >= 5 -> SegmentedTransfer
                ' Envoi du message d'INIT
                SDOClient(0) = &H21
                SDOClient(1) = Index And &HFF
                SDOClient(2) = (Index \ &H100) And &HFF
                SDOClient(3) = SousIndex And &HFF
                SDOClient(4) = NbOctets And &HFF
                SDOClient(5) = (NbOctets \ &H100) And &HFF
                SDOClient(6) = 0
                SDOClient(7) = 0
                ' -------------------------------------------------
                ' Lecture de la reponse : Attente avec time out   | 
                ' -------------------------------------------------
                If SendMessage() = False Then
                    rValue = False
                    GoTo FinEnErreur
                End If
                If LectureMessageQueue() = False Then
                    rValue = False
                    GoTo FinEnErreur
                Else
                    If SDOServeur(0) = &H80 Then    'un code erreur est envoyé en retour 
                        AbortCode = CDbl(SDOServeur(4)) * 1 + (CDbl(SDOServeur(5)) * 256) + (CDbl(SDOServeur(6)) * 65536) + (CDbl(SDOServeur(7)) * 16777216)  'code abort de l' esclave
                        rValue = False
                        GoTo FinEnErreur
                    End If

                    ' &H60 is the initiate download response. Any other non-abort reply goes to
                    ' the error exit with AbortCode still 0.
                    If SDOServeur(0) = &H60 Then ' INIT OK au reçu de la reponse d'INIT
                        ' Envoi de(s) messages de données
                        ToggleBit = 1
                        End_Seg_Transfer = 0
                        IndexSegDebut = 0
                        OctetsInProgress = 0
                        RemainingOctets = NbOctets

                        Do
                            Application.DoEvents()
                            ' NbOctets is at least 5 here, so 5 to 7 bytes fit in one last segment
                            ' with toggle 0. Example: 6 bytes gives 1 unused byte and command 1 +
                            ' 2 = &H03.
                            If NbOctets <= 7 Then
                                ToggleBit = 0
                                End_Seg_Transfer = 1
                                NbOctetsInSegment = 7 - NbOctets
                            Else
                                ' toggle bit alternant à chaque message 
                                If ToggleBit = 0 Then ToggleBit = 1 Else ToggleBit = 0
                                ' IndexSegDebut is the number of bytes already sent, taken before
                                ' OctetsInProgress is advanced below.
                                IndexSegDebut = OctetsInProgress
                                If (NbOctets - OctetsInProgress) <= 7 Then
                                    End_Seg_Transfer = 1
                                    NbOctetsInSegment = 7 - (NbOctets - OctetsInProgress)
                                Else
                                    NbOctetsInSegment = 0
                                End If

                            End If
                            ' Advances by the data bytes actually carried: 7 minus the unused
                            ' count.
                            OctetsInProgress = OctetsInProgress + 7 - NbOctetsInSegment '7 octets envoyés mais parfois non utilisés (donc -nbOctsInSeg = nb octs rx ds trame seg)
                            ' Command byte layout is bit 0 last segment, bits 1-3 unused bytes,
                            ' bit 4 toggle. Worked example for 20 bytes: bytes 0-6 with &H00,
                            ' bytes 7-13 with &H10, then 6 remaining so 1 unused and last, toggle
                            ' 0, giving &H03 for bytes 14-19.
                            SDOClient(0) = (End_Seg_Transfer + (NbOctetsInSegment * 2) + (ToggleBit * &H10))
                            ' Positions past the end of Donnees are sent as 0, which fills the
                            ' unused tail of the last segment.
                            If IndexSegDebut <= NbOctets - 1 Then SDOClient(1) = Donnees(IndexSegDebut) Else SDOClient(1) = 0
                            If IndexSegDebut + 1 <= NbOctets - 1 Then SDOClient(2) = Donnees(IndexSegDebut + 1) Else SDOClient(2) = 0
                            If IndexSegDebut + 2 <= NbOctets - 1 Then SDOClient(3) = Donnees(IndexSegDebut + 2) Else SDOClient(3) = 0
                            If IndexSegDebut + 3 <= NbOctets - 1 Then SDOClient(4) = Donnees(IndexSegDebut + 3) Else SDOClient(4) = 0
                            If IndexSegDebut + 4 <= NbOctets - 1 Then SDOClient(5) = Donnees(IndexSegDebut + 4) Else SDOClient(5) = 0
                            If IndexSegDebut + 5 <= NbOctets - 1 Then SDOClient(6) = Donnees(IndexSegDebut + 5) Else SDOClient(6) = 0
                            If IndexSegDebut + 6 <= NbOctets - 1 Then SDOClient(7) = Donnees(IndexSegDebut + 6) Else SDOClient(7) = 0
                            ' ----------------------
                            ' Envoi du message      |
                            ' ----------------------
                            If SendMessage() = False Then
                                rValue = False
                                GoTo FinEnErreur
                            End If

                            ' -------------------------------------------------
                            ' Lecture de la reponse : Attente avec time out   |
                            ' -------------------------------------------------
                            If LectureMessageQueue() = False Then
                                rValue = False
                                GoTo FinEnErreur
                            Else
                                ' Each segment reply is checked only for an abort before the next
                                ' segment is sent.
                                If SDOServeur(0) = &H80 Then    'un code erreur est envoyé en retour 
                                    AbortCode = CDbl(SDOServeur(4)) * 1 + (CDbl(SDOServeur(5)) * 256) + (CDbl(SDOServeur(6)) * 65536) + (CDbl(SDOServeur(7)) * 16777216)  'code abort de l' esclave
                                    rValue = False
                                    GoTo FinEnErreur
                                End If
                                ' transfer notification to calling client if requested 
                                If NbOctets >= 50 Then
                                    ' RemainingOctets holds the bytes still to send, so the client
                                    ' sees it fall toward 0.
                                    RemainingOctets = NbOctets - OctetsInProgress
                                    If IdentClient(ClientNumber).WithNotification Then
                                        ' DateAndTime.Timer is seconds since midnight, so reports
                                        ' come at most about once per second; LastProgressTime
                                        ' starts at 0, so the first qualifying segment normally
                                        ' reports.
                                        If Math.Abs(LastProgressTime - DateAndTime.Timer) > 1 Then
                                            IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctets, RemainingOctets)
                                            LastProgressTime = DateAndTime.Timer
                                        End If
                                    End If
                                End If
                            End If
                        Loop Until End_Seg_Transfer = 1
                        ' Sends a final zero-remaining report to any client that asked for
                        ' notification, whatever the transfer size.
                        If IdentClient(ClientNumber).WithNotification Then
                            IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctets, 0)
                        End If
                    Else
                        ' pas de reponse : time out
                        GoTo FinEnErreur
                    End If
                End If
            End If
        Else
            ' -------------------------------------------
            ' Cas d'une requete de LECTURE (un domaine)
            ' ------------------------------------------- 
            ' on purge la file de messages avant tout
            ' Unload the received message queue
            Dim rxValue As UShort = If(Vci3MessageReader Is Nothing, 0, Vci3MessageReader.FillCount)
            Dim jjj As UShort
            If rxValue <> 0 Then
                For jjj = 1 To rxValue

                    Dim ReadMessage As CanMessage
                    Vci3MessageReader.ReadMessage(ReadMessage)
                Next jjj
            End If

            ' Envoi du message d'INIT
            SDOClient(0) = &H40
            SDOClient(1) = Index And &HFF
            SDOClient(2) = (Index \ &H100) And &HFF
            SDOClient(3) = SousIndex And &HFF
            SDOClient(4) = 0
            SDOClient(5) = 0
            SDOClient(6) = 0
            SDOClient(7) = 0
            ' ----------------------
            ' Envoi du message      |
            ' ----------------------
            If SendMessage() = False Then
                GoTo FinEnErreur     ' remove multiple messaging
            End If

            ' -------------------------------------------------
            ' Lecture de la reponse : Attente avec time out   | 
            ' -------------------------------------------------
            If LectureMessageQueue() = False Then
                rValue = False
                GoTo FinEnErreur
            Else
                '------------------------
                If SDOServeur(0) = &H80 Then 'erreur 
                    ' access denied
                    AbortCode = (CDbl(SDOServeur(4)) * 1) + (CDbl(SDOServeur(5)) * 256) + (CDbl(SDOServeur(6)) * 65536) + (CDbl(SDOServeur(7)) * 16777216)
                    GoTo FinEnErreur
                Else
                    'SDOServeur(1) Index
                    'SDOServeur(2) Index
                    'SDOServeur(3) SousIndex
                    If ((SDOServeur(0) And &HF3) = &H43) Then 'reponse 1 output=4 , 1 output=3,2 output=2,3 output=1
                        'Cas d'une lecture en mode Expedited de 1 à 4 bytes
                        ' retour de Lecture Expedited
                        NbOctetsInSegment = (SDOServeur(0) \ 4) And 3
                        ReDim Donnees(4 - NbOctetsInSegment - 1)
                        For i = 4 To 7 - NbOctetsInSegment
                            Donnees(i - 4) = SDOServeur(i)
                        Next
                        IndexBufferLecture = 3 - NbOctetsInSegment
                    ElseIf ((SDOServeur(0) And &HF3) = &H41) Or ((SDOServeur(0) And &HF3) = &H40) Then
                        'Lecture des données en mode segmented TRANSFER
                        If ((SDOServeur(0) And &HF3) = &H41) Then
                            ' &H41 announces the total size little-endian in bytes 4 to 7; &H40
                            ' announces none, which leaves the total at 0, so no progress reports
                            ' are sent.
                            TotalOctetsAtransferer = (CDbl(SDOServeur(7)) * 16777216) + (CDbl(SDOServeur(6)) * 65536) + (CDbl(SDOServeur(5)) * 256) + SDOServeur(4)
                        Else
                            ' reponse sans taille annoncée par l' esclave (protocole indé)
                            TotalOctetsAtransferer = 0
                        End If
                        ' Envoi de(s) messages de données
                        ToggleBit = 0
                        ' An upload segment request carries only its command byte; the other seven
                        ' bytes are 0.
                        SDOClient(1) = 0
                        SDOClient(2) = 0
                        SDOClient(3) = 0
                        SDOClient(4) = 0
                        SDOClient(5) = 0
                        SDOClient(6) = 0
                        SDOClient(7) = 0
                        ' IndexBufferLecture holds the index of the last byte stored, so -1 means
                        ' nothing stored yet.
                        IndexBufferLecture = -1
                        Do         ' TotalOctetsAtransferer = 45  exemple 
                            ' dans ce while il y a 7 octets de données à traiter sauf pour le dernier
                            ' message ( 4 octets )
                            ' qui peuvent être moins si aller DansBufferConsigne dépasse de la 
                            ' limite spécifiée.
                            ' la diminution des données lues se fait dans l algo de retour.

                            Application.DoEvents()
                            ' Envoi du message Request segment
                            '--------------------------------
                            SDOClient(0) = &H60 + (ToggleBit * &H10)
                            If SendMessage() = False Then
                                GoTo FinEnErreur
                            End If

                            ' -------------------------------------------------
                            ' Lecture de la reponse : Attente avec time out   | 
                            ' -------------------------------------------------
                            If LectureMessageQueue() = False Then
                                rValue = False
                                GoTo FinEnErreur
                            Else
                                If (SDOServeur(0) = &H80) Then 'erreur
                                    AbortCode = (CDbl(SDOServeur(4)) * 1) + (CDbl(SDOServeur(5)) * 256) + (CDbl(SDOServeur(6)) * 65536) + (CDbl(SDOServeur(7)) * 16777216)
                                    rValue = False
                                    GoTo FinEnErreur
                                End If
                                ' Data is appended only when the reply's toggle bit (bit 4)
                                ' matches the request's toggle.
                                If ((((SDOServeur(0) And 16) = 16) And ToggleBit = 1) Or (((SDOServeur(0) And 16) = 0) And ToggleBit = 0)) Then
                                    'traite le cas ou la trame RX a le bon toggle bit 
                                    NbOctetsInCurrentRequestSegment = (SDOServeur(0) \ 2) And 7
                                    ' Grows Donnees to hold the new bytes while keeping those
                                    ' already read.
                                    ReDim Preserve Donnees(IndexBufferLecture + 7 - NbOctetsInCurrentRequestSegment)
                                    For i = 1 To 7 - NbOctetsInCurrentRequestSegment
                                        Donnees(IndexBufferLecture + i) = SDOServeur(i)
                                    Next
                                    IndexBufferLecture = IndexBufferLecture + 7 - NbOctetsInCurrentRequestSegment
                                End If
                                ' traite le cas ou la trame RX à le mauvais toggle bit, c'est la meme trame
                                ' rx retraansmise ,l'exemple concerne l implementation BRK
                                ' mais on ne traite pas cette erreur ici, il y a penalite de perf
                                '********************************************************
                                If ToggleBit = 0 Then ToggleBit = 1 Else ToggleBit = 0
                                ' Bit 0 of the reply marks the last segment and ends the loop.
                                End_Seg_Transfer = SDOServeur(0) And &H1
                                If (TotalOctetsAtransferer >= 50) Then

                                    ' Bytes still expected: the announced total minus the bytes
                                    ' stored so far, IndexBufferLecture + 1.
                                    RemainingOctets = TotalOctetsAtransferer - (IndexBufferLecture + 1)
                                    If IdentClient(ClientNumber).WithNotification Then
                                        If Math.Abs(LastProgressTime - DateAndTime.Timer) > 1 Then
                                            IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(TotalOctetsAtransferer, RemainingOctets)
                                            LastProgressTime = DateAndTime.Timer
                                        End If
                                    End If
                                End If

                            End If
                        Loop Until End_Seg_Transfer = 1
                        If IdentClient(ClientNumber).WithNotification Then IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(TotalOctetsAtransferer, 0)
                    Else
                        AbortCode = (CDbl(SDOServeur(4)) * 1) + (CDbl(SDOServeur(5)) * 256) + (CDbl(SDOServeur(6)) * 65536) + (CDbl(SDOServeur(7)) * 16777216)
                        GoTo FinEnErreur
                    End If
                End If
            End If
        End If
        ' ==============================================================
        Return rValue
        'fin exit function
        '-----------------------
FinEnErreur:
        rValue = False
        ' TotalOctetsAtransferer is set only in a segmented upload, so for downloads and expedited
        ' reads no closing report is sent on failure.
        If TotalOctetsAtransferer >= 50 And IdentClient(ClientNumber).WithNotification Then IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(TotalOctetsAtransferer, 0)
        Return rValue

    End Function

    ''' <summary>
    ''' Copies SDOClient into an 8-byte data frame on SDO_RX_COB_ID and queues it for sending.
    ''' Returns False without sending when the writer is missing, its transmit FIFO has no free
    ''' slot, or sending throws. Self reception echoes the frame into the reader, where
    ''' LectureMessageQueue drops it because of its identifier.
    ''' </summary>
    Private Function SendMessage() As Boolean
        ' ----------------------
        ' Envoi du message      |
        ' ----------------------
        If Not (Vci3MessageWriter Is Nothing) Then
            Try

                Dim canMessage As CanMessage
                canMessage.TimeStamp = 0
                canMessage.Identifier = SDO_RX_COB_ID
                canMessage.FrameType = CanMsgFrameType.Data
                canMessage.DataLength = 8
                canMessage.SelfReceptionRequest = True
                canMessage.Data(0) = SDOClient(0)
                canMessage.Data(1) = SDOClient(1)
                canMessage.Data(2) = SDOClient(2)
                canMessage.Data(3) = SDOClient(3)
                canMessage.Data(4) = SDOClient(4)
                canMessage.Data(5) = SDOClient(5)
                canMessage.Data(6) = SDOClient(6)
                canMessage.Data(7) = SDOClient(7)
                ' Capacity is the free space in the transmit FIFO; a full FIFO makes the send
                ' report failure instead of blocking.
                If Vci3MessageWriter.Capacity > 0 Then
                    CanMessageReceived = False
                    Return Vci3MessageWriter.SendMessage(canMessage)
                End If
                Return False

            Catch excep As Exception
                SendMessage = False
                LogFileManagement.MessageToLogFile("CANopenIxxatManagement procedure failed" & " (" & excep.Message & ")")
            End Try
        Else
            SendMessage = False
        End If
        ' ----------------------
    End Function

    ''' <summary>
    ''' Waits up to Var_COM_TIMEOUT seconds (0.5 gives WaitOne(500)) for any frame. It then polls
    ''' the reader until a data frame from SDO_TX_COB_ID arrives or another Var_COM_TIMEOUT passes,
    ''' so the total wait can reach twice the timeout. Frames from other identifiers are read and
    ''' dropped. The result is True when the reply came before the deadline, with its bytes in
    ''' SDOServeur.
    ''' </summary>
    Private Function LectureMessageQueue() As Boolean
        Dim canMessage As CanMessage
        ' -------------------------------------------------
        ' Lecture de la reponse : Attente avec time out   | 
        ' -------------------------------------------------
        Dim TimerSecond As Date
        ' regle le time out de reception ici, vaut mieux le laisser =500ms
        If mRxEvent.WaitOne(CInt(Var_COM_TIMEOUT * 1000), False) Then      ' Si trame recue 

            ' The polling deadline counts from when the event fired, not from the send.
            TimerSecond = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
            CanMessageReceived = False
            Do
                '............................
                If Vci3MessageReader.ReadMessage(canMessage) Then
                    If (canMessage.Identifier = SDO_TX_COB_ID) AndAlso (canMessage.FrameType = CanMsgFrameType.Data) Then
                        ' Copies DataLength bytes; an SDO reply carries 8, which fills all of
                        ' SDOServeur.
                        For i As Byte = 0 To canMessage.DataLength - 1
                            SDOServeur(i) = canMessage.Data(i)
                        Next
                        CanMessageReceived = True
                    End If
                End If
                ' -----------------------------
            Loop Until CanMessageReceived Or (Date.UtcNow >= TimerSecond)
        End If

        ' -----------------------------
        If Date.UtcNow > TimerSecond Then
            ' If the event never fired, TimerSecond is still its first, earliest date, so the
            ' check reports a timeout.
            LectureMessageQueue = False
        Else
            LectureMessageQueue = True
            ' Cleared so the next exchange starts without a leftover match.
            CanMessageReceived = False
        End If

    End Function
    '-------------------------------------------------------------------------------------------------------------
End Module
    
