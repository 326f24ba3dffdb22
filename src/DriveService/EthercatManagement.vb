' Bridges the communication-configuration window and an EthercatMaster instance. It fills the
' window's EtherCAT combo boxes, runs slave detection, opens or closes the chosen network
' interface, and carries SDO reads and writes for server clients. Combo state is the hand-off:
' InitComConfigInterface, which calls FillComboBoxWithInterFaces, must run before
' DetectConnectedDrive or Ethercat_Connect, because both read the selected indexes and the
' interface combo's Tag array. The three option combos are packed into one "conn;frame;addr" index
' string for both detection and opening. During an SDO transfer, SdoProgressIdClient routes the
' master's progress events to the calling client's callback.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports EthercatCom

Module EthercatManagement

    ''' <summary>
    ''' WithEvents lets ReportSdoProgress attach to OnSdoProgress through its Handles clause; this
    ''' single master instance serves detection, connection and every SDO call.
    ''' </summary>
    Dim WithEvents EcMaster As EthercatMaster = New EthercatMaster
    ''' <summary>
    ''' Index into IdentClient of the client whose SDO is running; Send_Ethercat_SDO writes it just
    ''' before the transfer and ReportSdoProgress reads it.
    ''' </summary>
    Dim SdoProgressIdClient As Int16 = 0
    Dim SimulRead As Boolean = False



    ''' <summary>
    ''' Builds the whole EtherCAT section of the window, then restores the options saved from the
    ''' last session in a separate Try, so a failure while restoring does not undo the fill.
    ''' </summary>
    Public Sub InitComConfigInterface()
        'This procedure initializes the com config window

        LogFileManagement.MessageToLogFile("EthercatManagement.InitComConfigInterface in progress...")

        Try
            ' The interface list is filled first so entry 0 can be selected right away; when
            ' interface detection failed, that entry is the error text.
            FillComboBoxWithInterFaces()

            If FenetreComConfig.CboSelectEthercatInterface.Items.Count >= 1 Then FenetreComConfig.CboSelectEthercatInterface.SelectedIndex = 0

            'Init de la config Ethercat
            ' put the list in the combo before the default value to avoid the focus moving to another control
            FenetreComConfig.CboSelectEthercatConnType.Items.Clear()
            FenetreComConfig.CboSelectEthercatConnType.Items.Add("Type1")
            FenetreComConfig.CboSelectEthercatConnType.Items.Add("Type2")
            FenetreComConfig.CboSelectEthercatConnType.SelectedIndex = 0

            FenetreComConfig.cboSelectEthercatFrType.Items.Clear()
            FenetreComConfig.cboSelectEthercatFrType.Items.Add("Basic EtherCAT")
            FenetreComConfig.cboSelectEthercatFrType.Items.Add("UDP EtherCAT")
            FenetreComConfig.cboSelectEthercatFrType.SelectedIndex = 0

            FenetreComConfig.CboSelectEthercatAddrType.Items.Clear()
            FenetreComConfig.CboSelectEthercatAddrType.Items.Add("Addressing by switches")
            FenetreComConfig.CboSelectEthercatAddrType.Items.Add("Slave position")
            FenetreComConfig.CboSelectEthercatAddrType.SelectedIndex = 0

            ' Connection and addressing choices are shown only with the EtherCAT_Dev option; when
            ' hidden they stay at index 0, which still goes into the option string.
            If EtherCAT_Dev Then
                FenetreComConfig.Lbl_EthercatConnectType.Visible = True
                FenetreComConfig.CboSelectEthercatConnType.Visible = True
                FenetreComConfig.Lbl_EthercatAddressType.Visible = True
                FenetreComConfig.CboSelectEthercatAddrType.Visible = True
            Else
                FenetreComConfig.Lbl_EthercatConnectType.Visible = False
                FenetreComConfig.CboSelectEthercatConnType.Visible = False
                FenetreComConfig.Lbl_EthercatAddressType.Visible = False
                FenetreComConfig.CboSelectEthercatAddrType.Visible = False
            End If

            FenetreComConfig.Lbl_EtatDetectionEthercat.ForeColor = Color.Black
            FenetreComConfig.Lbl_EtatDetectionEthercat.Text = ""


            FenetreComConfig.Refresh()

            LogFileManagement.MessageToLogFile("EthercatManagement.InitComConfigInterface terminated")

        Catch ex As Exception
            LogFileManagement.MessageToLogFile("EthercatManagement.InitComConfigInterface procedure failed (" & ex.Message & ")")
        End Try

        'Initialize com config window with last com config selected (if exists)
        Try
            ' "2" matches the PeripheralType value Ethercat_Connect sets on success.
            ' LastPeripheralParam holds the interface name at 0, connection type at 1, frame type
            ' at 2 and addressing type at 3, each matched against the item text.
            If LastPeripheralType = "2" AndAlso FenetreComConfig.CboSelectEthercatInterface.Items.Count > 0 Then
                ' Cleared first so that a saved interface no longer present leaves nothing
                ' selected instead of another adapter; the other three combos fall back to index 0
                ' when their saved text is not found.
                FenetreComConfig.CboSelectEthercatInterface.SelectedIndex = -1
                Dim J As Short
                For J = 0 To FenetreComConfig.CboSelectEthercatInterface.Items.Count - 1
                    If FenetreComConfig.CboSelectEthercatInterface.Items(J) = LastPeripheralParam(0) Then
                        FenetreComConfig.CboSelectEthercatInterface.SelectedIndex = J
                        Exit For
                    End If
                Next J

                FenetreComConfig.CboSelectEthercatConnType.SelectedIndex = 0
                For J = 0 To FenetreComConfig.CboSelectEthercatConnType.Items.Count - 1
                    If FenetreComConfig.CboSelectEthercatConnType.Items(J) = LastPeripheralParam(1) Then
                        FenetreComConfig.CboSelectEthercatConnType.SelectedIndex = J
                        Exit For
                    End If
                Next J

                FenetreComConfig.CboSelectEthercatAddrType.SelectedIndex = 0
                For J = 0 To FenetreComConfig.CboSelectEthercatAddrType.Items.Count - 1
                    If FenetreComConfig.CboSelectEthercatAddrType.Items(J) = LastPeripheralParam(3) Then
                        FenetreComConfig.CboSelectEthercatAddrType.SelectedIndex = J
                        Exit For
                    End If
                Next J

                FenetreComConfig.cboSelectEthercatFrType.SelectedIndex = 0
                For J = 0 To FenetreComConfig.cboSelectEthercatFrType.Items.Count - 1
                    If FenetreComConfig.cboSelectEthercatFrType.Items(J) = LastPeripheralParam(2) Then
                        FenetreComConfig.cboSelectEthercatFrType.SelectedIndex = J
                        Exit For
                    End If
                Next J
            End If

        Catch
            'in case of fail:nothing to do
        End Try
    End Sub

    Private Sub FillComboBoxWithInterFaces()
        'This procedure fills the interface combo box with detected interfaces

        Try
            Dim ListOfInterfaces As New List(Of String)
            Dim EcRet As Int16
            Try
                ' GetInterfacesName fills the list and returns a code, and values below 1 are
                ' failures; an exception is folded into -10000 so it takes the same path.
                EcRet = EcMaster.GetInterfacesName(ListOfInterfaces)
            Catch ex As Exception
                EcRet = -10000
                MessageToLogFile("ethercat GetNICsName fail, message = " & ex.Message)
            End Try


            ' On failure the list is replaced by one readable message, which becomes the combo's
            ' only entry; for example -21 shows the NPF driver text, while -10000 falls to the
            ' generic "code -10000" text.
            If EcRet < 1 Then
                ListOfInterfaces.Clear()
                If EcRet = -22 Then
                    ListOfInterfaces.Add("Err -22: No network interface detected")
                ElseIf EcRet = -21 Then
                    ListOfInterfaces.Add("Err -21: NPF driver (WinPcap) is not running")
                ElseIf EcRet = -20 Then
                    ListOfInterfaces.Add("Err -20: Make sure WinPcap is correctly installed")
                ElseIf EcRet = -10 Then
                    ListOfInterfaces.Add("Err -10: Incompatible cfg file")
                ElseIf EcRet = -5 Then
                    ListOfInterfaces.Add("Err -5: Unable to get files path")
                ElseIf EcRet = -6 Then
                    ListOfInterfaces.Add("Err -6: Unable to get files path")
                ElseIf EcRet = -4 Then
                    ListOfInterfaces.Add("Err -4: dll missing")
                ElseIf EcRet = -3 Then
                    ListOfInterfaces.Add("Err -3: Fail reading EtherCAT Cfg")
                ElseIf EcRet = -2 Then
                    ListOfInterfaces.Add("Err -2: Make sure WinPcap is installed")
                ElseIf EcRet = -1 Then
                    ListOfInterfaces.Add("Err -1: Error retrieving NICs name")
                Else
                    ListOfInterfaces.Add("Fail getting NICs name, code " & EcRet.ToString())
                End If
                MessageToLogFile("EthercatManagement.FillcomboBoxWithInterfaces GetInterfacesName failed (return code = " & EcRet.ToString() & ")")
            End If

            FenetreComConfig.CboSelectEthercatInterface.Items.Clear()
            Dim IdxItem As Byte = 0
            ' Tag holds one adapter index per combo entry, with entry i mapped to i;
            ' DetectConnectedDrive searches it to turn the adapter reported by the master back
            ' into a combo position.
            FenetreComConfig.CboSelectEthercatInterface.Tag = New Object(ListOfInterfaces.Count + 1) {}
            For Each Name As String In ListOfInterfaces
                FenetreComConfig.CboSelectEthercatInterface.Items.Add(Name)
                FenetreComConfig.CboSelectEthercatInterface.Tag(IdxItem) = IdxItem
                IdxItem = IdxItem + 1
            Next

        Catch ex As Exception
            MessageToLogFile("EthercatManagement.FillcomboBoxWithInterfaces procedure failed (" & ex.Message & ")")
        End Try
    End Sub

    Public Sub DetectConnectedDrive()
        'This procedure enables to detect drive(s) connected to the selected interface
        Dim AdapterIndex As Byte

        Try
            'set form display
            FenetreComConfig.Lbl_EtatDetectionEthercat.ForeColor = Color.Green
            ' Refresh paints the green progress text before the blocking detection call, since the
            ' window cannot repaint during that call.
            FenetreComConfig.Lbl_EtatDetectionEthercat.Text = Translate(LangueCourante, "EthercatManagement", "Messages", 2, "", "", "", "")
            FenetreComConfig.Refresh()

            ' operate the detection
            Dim RetCode As Int32 = EcMaster.DetectConnectedSlave(AdapterIndex, FenetreComConfig.CboSelectEthercatConnType.SelectedIndex.ToString() & ";" & FenetreComConfig.cboSelectEthercatFrType.SelectedIndex.ToString() & ";" & FenetreComConfig.CboSelectEthercatAddrType.SelectedIndex.ToString())

            ' check result
            If RetCode = 1 Then
                ' The option string sent to detection is the three combo indexes joined by ";", so
                ' Type1 over UDP EtherCAT addressed by switches gives "0;1;0". A return of 1 means
                ' a slave was found.
                If FenetreComConfig.CboSelectEthercatInterface.Items.Count > 0 Then
                    For IdxItem As UInt32 = 0 To FenetreComConfig.CboSelectEthercatInterface.Items.Count - 1
                        ' AdapterIndex returns the adapter index where the drive was
                        ' found, and the matching combo entry is selected.
                        If FenetreComConfig.CboSelectEthercatInterface.Tag(IdxItem) = AdapterIndex Then
                            FenetreComConfig.CboSelectEthercatInterface.SelectedIndex = IdxItem
                            Exit For
                        End If
                    Next

                    FenetreComConfig.Lbl_EtatDetectionEthercat.ForeColor = Color.Black
                    FenetreComConfig.Lbl_EtatDetectionEthercat.Text = ""
                End If

            ElseIf RetCode = -4 Then
                ' A return of -4 shows translated message 1 in red; any other code is only logged
                ' and the status label is cleared.
                FenetreComConfig.Lbl_EtatDetectionEthercat.ForeColor = Color.Red
                FenetreComConfig.Lbl_EtatDetectionEthercat.Text = Translate(LangueCourante, "EthercatManagement", "Messages", 1, "", "", "", "")
            Else
                MessageToLogFile("EthercatManagement.DetectConnectedDrive procedure failed (return code = " & RetCode.ToString() & ")")

                FenetreComConfig.Lbl_EtatDetectionEthercat.ForeColor = Color.Black
                FenetreComConfig.Lbl_EtatDetectionEthercat.Text = ""
            End If
            FenetreComConfig.Refresh()


        Catch ex As Exception
            MessageToLogFile("EthercatManagement.DetectConnectedDrive procedure failed (" & ex.Message & ")")

            FenetreComConfig.Lbl_EtatDetectionEthercat.ForeColor = Color.Black
            FenetreComConfig.Lbl_EtatDetectionEthercat.Text = ""
            FenetreComConfig.Refresh()
        End Try
    End Sub


    ''' <summary>
    ''' Opens the interface selected in the combo, using SelectedIndex as the adapter number, which
    ''' equals the Tag value stored for that entry. A return of 1 or more publishes PeripheralType
    ''' 2, state 1 and the interface text in CommunicationConfig. Any failure, including no
    ''' selection, resets them to -1 and an empty string.
    ''' </summary>
    Public Function Ethercat_Connect() As Boolean
        'This function enables to connect an Ethercat drive

        If FenetreComConfig.CboSelectEthercatInterface.SelectedIndex >= 0 Then
            Dim Results As Int32
            Dim Adapter As Byte = FenetreComConfig.CboSelectEthercatInterface.SelectedIndex
            Try
                Results = EcMaster.OpenInterface(Adapter, FenetreComConfig.CboSelectEthercatConnType.SelectedIndex.ToString() & ";" & FenetreComConfig.cboSelectEthercatFrType.SelectedIndex.ToString() & ";" & FenetreComConfig.CboSelectEthercatAddrType.SelectedIndex.ToString())
            Catch ex As Exception
                ' An exception is mapped to -10000 so it is logged and handled as an ordinary
                ' failed open.
                Results = -10000
                MessageToLogFile("ethercat connection fail, message = " & ex.Message)
            End Try


            If Results >= 1 Then
                'Connection completed
                CommunicationConfig.PeripheralType = 2
                CommunicationConfig.PeripheralState = 1
                CommunicationConfig.PeripheralInfos = FenetreComConfig.CboSelectEthercatInterface.Text
                Ethercat_Connect = True
            Else
                CommunicationConfig.PeripheralType = -1
                CommunicationConfig.PeripheralInfos = ""
                CommunicationConfig.PeripheralState = -1
                MessageToLogFile("EtherCAT OpenInterface fail, ret = " & Results.ToString())
                Ethercat_Connect = False
            End If

        Else
            CommunicationConfig.PeripheralType = -1
            CommunicationConfig.PeripheralInfos = ""
            CommunicationConfig.PeripheralState = -1
            Ethercat_Connect = False
        End If
    End Function

    Public Sub Ethercat_Disconnect()
        ' This procedure enables to disconnect the Ethercat drive
        Dim RetCode As Int32

        Try
            ' Exceptions from closing are only logged, so disconnecting never throws to the
            ' caller.
            RetCode = EcMaster.CloseInterface()
        Catch ex As Exception
            MessageToLogFile("Ethercat_Disconnect procedure failed (" & ex.Message & ")")
        End Try
    End Sub

    ''' <summary>
    ''' NbOctets chooses the direction: 0 reads into Donnees, which is ByRef so the read data
    ''' reaches the caller, and any other count writes that many bytes. Returns True only when the
    ''' master returns a positive code.
    ''' </summary>
    Public Function Send_Ethercat_SDO(ByVal ClientNumber As Int16, ByVal NodeID As Int16, ByVal Index As UInt16, ByVal SousIndex As UInt16, ByVal NbOctets As Integer, ByRef Donnees As Byte(), ByVal TimeOut_s As Byte) As Boolean
        ' this procedure enables to send an Ethercat SDO
        Dim RetCode As Integer
        Dim AbortCode As UInt32
        Dim ErrorAdditionalInfo As UInt32

        ' Set before the transfer so progress events raised during it reach this client, and
        ' progress is reported only if the client asked for notifications.
        SdoProgressIdClient = ClientNumber
        EcMaster.ReportSdoProgress = IdentClient(ClientNumber).WithNotification
        Dim tSDO As System.DateTime = Date.Now

        Try
            If NbOctets = 0 Then
                RetCode = EcMaster.SDOr(NodeID, Index, SousIndex, CUShort(NbOctets), Donnees, AbortCode, TimeOut_s, ErrorAdditionalInfo)
            Else
                RetCode = EcMaster.SDOw(NodeID, Index, SousIndex, NbOctets, Donnees, AbortCode, TimeOut_s, ErrorAdditionalInfo)
            End If
        Catch ex As Exception
            RetCode = -10000
            MessageToLogFile("T_avant_SDO=" & tSDO.ToString("dd/MM/yy à HH:mm::ss,fff ||") & "error sdo ethercat, message=" & ex.Message)
        End Try

        If RetCode > 0 Then
            Send_Ethercat_SDO = True
        Else
            If RetCode = -500 Then
                ' -500 is an abort from the slave. An abort code with bit 31 set is only logged;
                ' any other abort code is kept in the global AbortCode for callers to read.
                If (AbortCode And &H80000000UI) = &H80000000UI Then 'test bit31
                    MessageToLogFile("T_avant_SDO=" & tSDO.ToString("dd/MM/yy à HH:mm::ss,fff ||") & "error sdo ethercat abort bit31, ID" & NodeID.ToString & " NbBytes:" & NbOctets.ToString & " Index:0x" & Convert.ToString(Index, 16) & " Sub:" & SousIndex.ToString() & " abort:" & Convert.ToString(AbortCode, 16))
                Else
                    GlobalDeclarations.AbortCode = AbortCode
                End If
            Else
                ' Other failures log the node, size, index in hex, subindex, return code and
                ' additional error info, stamped with the time taken before the call.
                MessageToLogFile("T_avant_SDO=" & tSDO.ToString("dd/MM/yy à HH:mm::ss,fff ||") & "error sdo ethercat, ID" & NodeID.ToString & " NbBytes:" & NbOctets.ToString & " Index:0x" & Convert.ToString(Index, 16) & " Sub:" & SousIndex.ToString() & " Code:" & RetCode.ToString & "ErrorAdditionnal:0x" & Convert.ToString(ErrorAdditionalInfo, 16))
            End If
            Send_Ethercat_SDO = False
        End If

    End Function


    ''' <summary>
    ''' Throttles progress events: each is forwarded to the current client at most about once per
    ''' second, but first and last segments always pass so the client sees the start and end.
    ''' LastTime minus Timer is normally negative, so Math.Abs turns it into elapsed seconds;
    ''' LastTime 100.0 and Timer 101.5 give 1.5, which forwards.
    ''' </summary>
    Private Sub ReportSdoProgress(ByVal TotalBytes As UInt32, ByVal BytesRemaining As UInt32, ByVal FirstSeg As Boolean, ByVal LastSeg As Boolean) Handles EcMaster.OnSdoProgress
        Static LastTime As Double = 0

        If Math.Abs(LastTime - DateAndTime.Timer) > 1 Or LastSeg = True Or FirstSeg = True Then
            IdentClient(SdoProgressIdClient).Callback.Sub_ServerCommandProgress(TotalBytes, BytesRemaining)
            ' DoEvents lets the window repaint and handle input while the synchronous SDO call is
            ' still running.
            System.Windows.Forms.Application.DoEvents()
            LastTime = DateAndTime.Timer
        End If
    End Sub

    ''' <summary>
    ''' Uses the same timestamp format as the SDO log lines, for callers that stamp events.
    ''' </summary>
    Public Function GetEventDateTime_Str() As String
        Return Date.Now.ToString("dd/MM/yy à HH:mm::ss,fff")
    End Function

End Module
