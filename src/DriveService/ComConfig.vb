' Backs a Windows Forms dialog where the user picks and opens a communication link to a drive:
' serial, CAN through an IXXAT card, EtherCAT, a simulator or USB. UpdateInterface first calls
' ReadINIfile to learn which link kinds DriveServer.ini permits and which option flags are on,
' hides the choices that are not permitted, then restores the last used link and its settings from
' LastPeripheral.xml. The start/stop button calls the matching connect or disconnect routine and
' locks or unlocks the settings group boxes. On a successful connect it rewrites
' LastPeripheral.xml through MiseAJourFichierConfig, so the next UpdateInterface call can restore
' that link. State shared with the rest of the program is CommunicationConfig.PeripheralState,
' which the code treats as connected at 1, cleanly closed at 0 and failed at -1, together with
' PeripheralType. The remaining handlers owner-draw the two EtherCAT combo boxes with tooltips,
' and MeasureDisplayStr sizes those tooltips.
Imports System.Text

Public NotInheritable Class ComConfig

    ''' <summary>
    ''' ReadINIfile clears these three flags and then sets them from the [Periph] section of
    ''' DriveServer.ini. UpdateInterface reads them to show or hide the EtherCAT, IXXAT and USB
    ''' choices; no code here ever disables the serial or simulator choices.
    ''' </summary>
    Friend EthercatAutorized As Boolean = False
    Friend IXXATAutorized As Boolean = False
    Friend USBAutorized As Boolean = False

    ''' <summary>
    ''' Reads DriveServer.ini in four independent Try blocks, so a failure in one section does not
    ''' stop the others from being read. It fills the three Autorized fields and the shared
    ''' RSmonitoring, Logfile and EtherCAT_Dev flags. A missing file or key gives
    ''' GetPrivateProfileString's empty default, so every flag ends up false.
    ''' </summary>
    Public Sub ReadINIfile()

        Dim strPeriph As StringBuilder
        Dim res As Integer
        ' Chr(92) is a backslash, so this path is
        ' AllUsersDataPath\DriveStudio\DriveServer\DriveServer.ini; LastPeripheral.xml is kept in
        ' the same folder.
        Dim Periph_ini_file As String = AllUsersDataPath & Chr(92) + "DriveStudio" & Chr(92) + "DriveServer" & Chr(92) + "DriveServer.ini"

        Dim I As UInt16
        Dim Periph_tab As String = ""
        ' All three flags start false, so a slot removed from the INI file since the last call no
        ' longer enables its link.
        IXXATAutorized = False
        EthercatAutorized = False
        USBAutorized = False

        Try
            ' One 50-character buffer is reused for every read. GetPrivateProfileString overwrites
            ' it on each call and truncates any longer value to fit the capacity passed in.
            strPeriph = New StringBuilder(50)
            ' Slots Periph1 to Periph8 are scanned. Any slot may name any link, and neither order
            ' nor repeats matter; for example, Periph1=usb and Periph3=IXXAT enable USB and IXXAT
            ' and leave EtherCAT off.
            For I = 1 To 8
                ' A missing key returns the empty default, which falls through to Case Else and
                ' enables nothing.
                res = GetPrivateProfileString("Periph", "Periph" & CStr(I), "", strPeriph, strPeriph.Capacity, Periph_ini_file)
                Periph_tab = strPeriph.ToString
                ' UCase makes the link names case-insensitive; unrecognised names are ignored.
                Select Case UCase(Periph_tab)
                    Case "IXXAT"
                        IXXATAutorized = True
                    Case "ETHERCAT"
                        EthercatAutorized = True
                    Case "USB"
                        USBAutorized = True
                    Case Else
                End Select
            Next I
        Catch
            ' Any exception during the scan disables all three links rather than keeping a partial
            ' result.
            IXXATAutorized = False
            EthercatAutorized = False
            USBAutorized = False
        End Try

        Try
            ' Each option key holds the whole name=value text, and only an exact, case-sensitive
            ' match turns the flag on. Option1=RSmonitoring=1 sets RSmonitoring, while
            ' rsmonitoring=1, RSmonitoring=0 or a missing key leave it false.
            res = GetPrivateProfileString("Options", "Option1", "", strPeriph, strPeriph.Capacity, Periph_ini_file)
            Periph_tab = strPeriph.ToString
            If Periph_tab = "RSmonitoring=1" Then
                RSmonitoring = True
            Else
                RSmonitoring = False
            End If
        Catch
            RSmonitoring = False
        End Try

        Try
            ' Option2 follows the same exact-match rule and controls the shared Logfile flag.
            res = GetPrivateProfileString("Options", "Option2", "", strPeriph, strPeriph.Capacity, Periph_ini_file)
            Periph_tab = strPeriph.ToString
            If Periph_tab = "LogFile=1" Then
                Logfile = True
            Else
                Logfile = False
            End If
        Catch
            Logfile = False
        End Try

        Try
            ' Option3 follows the same exact-match rule and controls the shared EtherCAT_Dev flag.
            res = GetPrivateProfileString("Options", "Option3", "", strPeriph, strPeriph.Capacity, Periph_ini_file)
            Periph_tab = strPeriph.ToString
            If Periph_tab = "EtherCAT_Dev=1" Then
                EtherCAT_Dev = True
            Else
                EtherCAT_Dev = False
            End If
        Catch
            EtherCAT_Dev = False
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the link. A PeripheralState of 1 is taken as connected, so the click disconnects;
    ''' any other value, including -1 after a failure, is taken as disconnected, so the click
    ''' connects. The link kind comes from whichever radio button is checked, tested in a fixed
    ''' order from serial to USB.
    ''' </summary>
    Private Sub Btn_StartStopCOM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_StartStopCOM.Click
        If CommunicationConfig.PeripheralState = 1 Then
            Try
                If Opt_Serial.Checked = True Then
                    RS232_Disconnect()
                ElseIf Opt_CanIxxat.Checked = True Then
                    CAN_IXXAT_Disconnect()
                ElseIf Opt_Ethercat.Checked = True Then
                    Ethercat_Disconnect()
                ElseIf Opt_Simulator.Checked Then
                    Simulator_Disconnect()
                ElseIf Opt_USB.Checked Then
                    USB_Disconnect()
                End If
                ' After a clean disconnect the settings are unlocked, the state is set to 0 and
                ' the peripheral description is cleared; PeripheralType keeps its value.
                DeverrouillerInterface()
                CommunicationConfig.PeripheralState = 0
                CommunicationConfig.PeripheralInfos = ""
            Catch
                ' If a disconnect routine throws, the settings are still unlocked, but both state
                ' and type become -1, so the rest of the program sees an undefined link rather
                ' than a closed one.
                DeverrouillerInterface()
                CommunicationConfig.PeripheralInfos = ""

                CommunicationConfig.PeripheralState = -1
                CommunicationConfig.PeripheralType = -1
            End Try
        Else
            Try
                If Opt_Serial.Checked = True Then
                    ' Only a successful connect locks the settings and saves them to
                    ' LastPeripheral.xml. A failed connect unlocks the settings again and leaves
                    ' the previously saved configuration untouched.
                    If RS232_Connect() Then
                        VerrouillerInterface()
                        MiseAJourFichierConfig()
                    Else
                        DeverrouillerInterface()
                    End If
                ElseIf Opt_CanIxxat.Checked = True Then
                    If CAN_IXXAT_Connect() Then
                        VerrouillerInterface()
                        MiseAJourFichierConfig()
                    Else
                        DeverrouillerInterface()
                    End If
                ElseIf Opt_Ethercat.Checked = True Then
                    If Ethercat_Connect() Then
                        VerrouillerInterface()
                        MiseAJourFichierConfig()
                    Else
                        DeverrouillerInterface()
                    End If
                ElseIf Opt_Simulator.Checked Then
                    If Simulator_Connect() Then
                        VerrouillerInterface()
                        'Simulator--------------------------------------------------------------
                        MiseAJourFichierConfig()
                    Else
                        DeverrouillerInterface()
                    End If
                ElseIf Opt_USB.Checked Then
                    If USB_Connect() Then
                        VerrouillerInterface()
                        MiseAJourFichierConfig()
                    Else
                        DeverrouillerInterface()
                    End If
                Else
                    ' With no link option checked, the type is marked -1 and no connection is
                    ' attempted.
                    CommunicationConfig.PeripheralType = -1
                End If
                ' Nothing in this handler sets the state to 1, so this test sees the value left by
                ' the connect routine; when it is 1, the dialog closes itself by calling the close
                ' handler directly.
                If CommunicationConfig.PeripheralState = 1 Then
                    Btn_Close_Click(Nothing, New System.EventArgs)
                End If
            Catch
                ' An exception in any connect step unlocks the settings and sets state and type to
                ' -1, the same outcome as a failed disconnect.
                DeverrouillerInterface()
                CommunicationConfig.PeripheralInfos = ""
                CommunicationConfig.PeripheralState = -1
                CommunicationConfig.PeripheralType = -1
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Disables every GroupBox that is a direct child of the form; deeper controls are disabled
    ''' through their group box. It also sets the start/stop caption to translation entry 18, the
    ''' same caption TranslateForm uses while PeripheralState is 1. The Catch repeats the caption
    ''' step, so the caption is set even if the loop throws.
    ''' </summary>
    Public Sub VerrouillerInterface()
        Try
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is GroupBox Then
                    ctrl.Enabled = False
                End If
            Next
            Btn_StartStopCOM.Text = Translate(LangueCourante, "ComConfig", "Interface", 18, "", "", "", "")
        Catch ex As Exception
            Btn_StartStopCOM.Text = Translate(LangueCourante, "ComConfig", "Interface", 18, "", "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of VerrouillerInterface. It re-enables the direct-child group boxes and sets the
    ''' caption to entry 6, which TranslateForm uses whenever the state is not 1.
    ''' </summary>
    Public Sub DeverrouillerInterface()
        Try
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is GroupBox Then
                    ctrl.Enabled = True
                End If
            Next
            Btn_StartStopCOM.Text = Translate(LangueCourante, "ComConfig", "Interface", 6, "", "", "", "")
        Catch ex As Exception
            Btn_StartStopCOM.Text = Translate(LangueCourante, "ComConfig", "Interface", 6, "", "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Disables the group boxes and both buttons and shows the wait cursor. DeverrouillerFenetre
    ''' undoes exactly these steps, so the two are meant to be used as a pair around a long
    ''' operation.
    ''' </summary>
    Public Sub VerrouillerFenetre()
        Try
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is GroupBox Then
                    ctrl.Enabled = False
                End If
            Next
            Btn_StartStopCOM.Enabled = False
            Btn_Close.Enabled = False
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Catch ex As Exception
            Btn_StartStopCOM.Enabled = False
            Btn_Close.Enabled = False
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        End Try
    End Sub
    ''' <summary>
    ''' Re-enables the group boxes and both buttons and restores the default cursor. As in the other
    ''' lock helpers, the Catch repeats the button and cursor steps, so they still happen if the
    ''' group-box loop throws.
    ''' </summary>
    Public Sub DeverrouillerFenetre()
        Try
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is GroupBox Then
                    ctrl.Enabled = True
                End If
            Next
            Btn_StartStopCOM.Enabled = True
            Btn_Close.Enabled = True
            Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            Btn_StartStopCOM.Enabled = True
            Btn_Close.Enabled = True
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Each refresh button only rebuilds its own link's list through that module's
    ''' InitComConfigInterface; no saved selection is reapplied afterwards.
    ''' </summary>
    Private Sub Btn_RefreshRS232_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RefreshRS232.Click
        ComPortManagement.InitComConfigInterface()
    End Sub
    Private Sub Btn_RefreshUSB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RefreshUSB.Click
        USBManagement.InitComConfigInterface()
    End Sub
    Private Sub Btn_RefreshIXXAT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RefreshIXXAT.Click
        CANopenIxxatManagement.InitComConfigInterface()
    End Sub
    ''' <summary>
    ''' The wait cursor is shown only while the synchronous DetectConnectedDrive call runs.
    ''' </summary>
    Private Sub Btn_DetectEthercat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_DetectEthercat.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        EthercatManagement.DetectConnectedDrive()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button being unchecked as well as the one being checked, so
    ''' this handler acts only when its button becomes checked. It shows the serial group box, hides
    ''' the other four and refreshes the port list. The refresh is skipped while InitializedServer
    ''' is false.
    ''' </summary>
    Private Sub Opt_Serial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt_Serial.CheckedChanged
        If Opt_Serial.Checked = True Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            GB_Ethercat.Visible = False
            GB_CanIXXAT.Visible = False
            GB_Serial.Visible = True
            GB_Simulator.Visible = False
            GB_USB.Visible = False
            If InitializedServer = True Then
                ComPortManagement.InitComConfigInterface()
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the IXXAT CAN option and its group box.
    ''' </summary>
    Private Sub Opt_CanIxxat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt_CanIxxat.CheckedChanged
        If Opt_CanIxxat.Checked = True Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            GB_Ethercat.Visible = False
            GB_Serial.Visible = False
            GB_CanIXXAT.Visible = True
            GB_Simulator.Visible = False
            GB_USB.Visible = False
            If InitializedServer = True Then
                CANopenIxxatManagement.InitComConfigInterface()
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for EtherCAT and its group box.
    ''' </summary>
    Private Sub Opt_Ethercat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt_Ethercat.CheckedChanged
        If Opt_Ethercat.Checked = True Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            GB_Serial.Visible = False
            GB_CanIXXAT.Visible = False
            GB_Ethercat.Visible = True
            GB_Simulator.Visible = False
            GB_USB.Visible = False
            If InitializedServer = True Then
                EthercatManagement.InitComConfigInterface()
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' The simulator only switches the visible group box; nothing is rebuilt and no wait cursor is
    ''' shown.
    ''' </summary>
    Private Sub Opt_Simulator_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt_Simulator.CheckedChanged
        If Opt_Simulator.Checked = True Then
            GB_Serial.Visible = False
            GB_CanIXXAT.Visible = False
            GB_Ethercat.Visible = False
            GB_Simulator.Visible = True
            GB_USB.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for USB and its group box.
    ''' </summary>
    Private Sub Opt_USB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt_USB.CheckedChanged
        If Opt_USB.Checked = True Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            GB_Serial.Visible = False
            GB_CanIXXAT.Visible = False
            GB_Ethercat.Visible = False
            GB_Simulator.Visible = False
            GB_USB.Visible = True
            If InitializedServer = True Then
                USBManagement.InitComConfigInterface()
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub ComConfig_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

    End Sub

    ''' <summary>
    ''' Each time the form is shown while not connected, the checked link's lists are rebuilt so
    ''' they reflect the devices present at that moment. While connected the handler returns at
    ''' once, so the lists and selections belonging to the live link stay as they are.
    ''' </summary>
    Private Sub ComConfig_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'Mise à jour des interfaces de comm réseau

        If CommunicationConfig.PeripheralState = 1 Then
            Exit Sub
        End If
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Only the USB branch sets group-box visibility itself; the other links rely on what their
        ' CheckedChanged handlers already did. The simulator matches none of the branches, so
        ' nothing is rebuilt for it.
        If Opt_USB.Checked = True Then
            GB_Serial.Visible = False
            GB_CanIXXAT.Visible = False
            GB_Ethercat.Visible = False
            GB_Simulator.Visible = False
            GB_USB.Visible = True
            If InitializedServer = True Then
                USBManagement.InitComConfigInterface()
            End If
        ElseIf Opt_CanIxxat.Checked = True Then
            If InitializedServer = True Then
                CANopenIxxatManagement.InitComConfigInterface()
            End If
        ElseIf Opt_Ethercat.Checked = True Then
            If InitializedServer = True Then
                EthercatManagement.InitComConfigInterface()
            End If
        ElseIf Opt_Serial.Checked = True Then
            If InitializedServer = True Then
                ComPortManagement.InitComConfigInterface()
            End If
        End If
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Every caption comes from Translate with the ComConfig/Interface section and a numeric entry.
    ''' The start/stop caption follows the connection state, so it agrees with what the lock helpers
    ''' set: entry 18 when connected, entry 6 otherwise. The serial, IXXAT and USB refresh buttons
    ''' share entry 11.
    ''' </summary>
    Public Sub TranslateForm()
        '-----------------------------------------------------------------
        '-- Traduit la fenêtre et tous ses composants
        '-----------------------------------------------------------------
        Me.Text = Translate(LangueCourante, "ComConfig", "Interface", 1, "", "", "", "")
        GB_CommunicationType.Text = Translate(LangueCourante, "ComConfig", "Interface", 2, "", "", "", "")
        Opt_Serial.Text = Translate(LangueCourante, "ComConfig", "Interface", 3, "", "", "", "")
        Opt_CanIxxat.Text = Translate(LangueCourante, "ComConfig", "Interface", 4, "", "", "", "")
        Opt_Ethercat.Text = Translate(LangueCourante, "ComConfig", "Interface", 5, "", "", "", "")
        Opt_Simulator.Text = Translate(LangueCourante, "ComConfig", "Interface", 21, "", "", "", "")

        If CommunicationConfig.PeripheralState = 1 Then
            Btn_StartStopCOM.Text = Translate(LangueCourante, "ComConfig", "Interface", 18, "", "", "", "")
        Else
            Btn_StartStopCOM.Text = Translate(LangueCourante, "ComConfig", "Interface", 6, "", "", "", "")
        End If

        Btn_Close.Text = Translate(LangueCourante, "ComConfig", "Interface", 7, "", "", "", "")

        GB_Serial.Text = Translate(LangueCourante, "ComConfig", "Interface", 8, "", "", "", "")
        Lbl_ComPort.Text = Translate(LangueCourante, "ComConfig", "Interface", 9, "", "", "", "")
        Lbl_ComSpeed.Text = Translate(LangueCourante, "ComConfig", "Interface", 10, "", "", "", "")
        Btn_RefreshRS232.Text = Translate(LangueCourante, "ComConfig", "Interface", 11, "", "", "", "")

        GB_Ethercat.Text = Translate(LangueCourante, "ComConfig", "Interface", 12, "", "", "", "")
        Lbl_EthercatNetworkInterface.Text = Translate(LangueCourante, "ComConfig", "Interface", 26, "", "", "", "")
        Lbl_EthercatConnectType.Text = Translate(LangueCourante, "ComConfig", "Interface", 13, "", "", "", "")
        Lbl_EthercatFramesType.Text = Translate(LangueCourante, "ComConfig", "Interface", 14, "", "", "", "")
        Lbl_EthercatAddressType.Text = Translate(LangueCourante, "ComConfig", "Interface", 27, "", "", "", "")
        Btn_DetectEthercat.Text = Translate(LangueCourante, "ComConfig", "Interface", 25, "", "", "", "")

        GB_CanIXXAT.Text = Translate(LangueCourante, "ComConfig", "Interface", 15, "", "", "", "")
        Lbl_IXXAT_interface.Text = Translate(LangueCourante, "ComConfig", "Interface", 16, "", "", "", "")
        Lbl_IXXAT_Speed.Text = Translate(LangueCourante, "ComConfig", "Interface", 17, "", "", "", "")
        Btn_RefreshIXXAT.Text = Translate(LangueCourante, "ComConfig", "Interface", 11, "", "", "", "")

        GB_USB.Text = Translate(LangueCourante, "ComConfig", "Interface", 22, "", "", "", "")
        ' The USB info label is cleared rather than translated, so any text it held is lost on
        ' every call.
        Lbl_USB_Info.Text = ""

        Btn_RefreshUSB.Text = Translate(LangueCourante, "ComConfig", "Interface", 11, "", "", "", "")

    End Sub
    ''' <summary>
    ''' Besides the button click, the start/stop handler calls this directly after a successful
    ''' connect.
    ''' </summary>
    Private Sub Btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Close.Click
        Close()
    End Sub

    ''' <summary>
    ''' Writes the selected link and its settings to LastPeripheral.xml, which UpdateInterface later
    ''' reads back. The document is rebuilt from scratch and overwrites the file, so only the last
    ''' configuration is kept. Any exception is logged and otherwise ignored.
    ''' </summary>
    Private Sub MiseAJourFichierConfig()
        Dim TypePeripherique As String = ""
        Dim ListeParamPeriph(4) As String
        Try
            Dim I As UInt16
            ' All five slots start empty, so unused parameters are written as empty elements and
            ' every link kind produces the same five-element layout.
            For I = 0 To 4
                ListeParamPeriph(I) = ""
            Next
            '--Recherche de la config cible----------------------------------------------------------------------------
            If Opt_Serial.Checked = True Then
                TypePeripherique = "0"
                ListeParamPeriph(0) = CboSelectComPort.Text
                ListeParamPeriph(1) = CboSelectComSpeed.Text
            ElseIf Opt_CanIxxat.Checked = True Then
                TypePeripherique = "1"
                If CboSelectIXXATInterface.SelectedIndex <> -1 Then
                    ' For IXXAT the value saved is the selected row's entry in the combo's Tag
                    ' array, not its visible text. UpdateInterface compares the same Tag entries
                    ' against it as a Long. With no row selected, the slot stays empty.
                    ListeParamPeriph(0) = CboSelectIXXATInterface.Tag(CboSelectIXXATInterface.SelectedIndex).ToString
                End If
                ListeParamPeriph(1) = CboSelectIXXATSpeed.Text
                ' When neither SDO option is checked the value falls back to SDO1, the same
                ' fallback used when the file is read back.
                If Opt_SDO1.Checked = True Then
                    ListeParamPeriph(2) = "SDO1"
                ElseIf Opt_SDO2.Checked = True Then
                    ListeParamPeriph(2) = "SDO2"
                Else
                    ListeParamPeriph(2) = "SDO1"
                End If
            ElseIf Opt_Ethercat.Checked = True Then
                TypePeripherique = "2"
                ' For EtherCAT the interface is saved by its displayed text, which UpdateInterface
                ' matches against the list items.
                If CboSelectEthercatInterface.SelectedIndex <> -1 Then
                    ListeParamPeriph(0) = CboSelectEthercatInterface.Text
                End If
                ListeParamPeriph(1) = CboSelectEthercatConnType.Text
                ListeParamPeriph(2) = cboSelectEthercatFrType.Text
                ListeParamPeriph(3) = CboSelectEthercatAddrType.Text
            ElseIf Opt_Simulator.Checked Then
                ' The simulator has no parameters, so all five slots stay empty.
                TypePeripherique = "3"
            ElseIf Opt_USB.Checked = True Then
                TypePeripherique = "4"
                ListeParamPeriph(0) = CboSelectUSBComPort.Text
            End If
            '----Supression du fichier de config------------------------------------------------------------------------------
            Dim xmlConfigList As Xml.XmlDocument = New Xml.XmlDocument
            Dim objDecl As Xml.XmlProcessingInstruction
            ' The XML declaration is added by hand as a processing instruction. The document ends
            ' up as ConfigurationList, then LastConfiguration, holding PeripheralType and
            ' PeripheralParam1 to PeripheralParam5.
            objDecl = xmlConfigList.CreateProcessingInstruction("xml", "version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34))
            xmlConfigList.AppendChild(objDecl)
            Dim XMLConfigListElemt As Xml.XmlElement = xmlConfigList.CreateElement("ConfigurationList")
            xmlConfigList.AppendChild(XMLConfigListElemt)
            Dim XMLLastConfigElemt As Xml.XmlElement = xmlConfigList.CreateElement("LastConfiguration")
            XMLConfigListElemt.AppendChild(XMLLastConfigElemt)
            Dim XMLPeriphTypeElemt As Xml.XmlElement = xmlConfigList.CreateElement("PeripheralType")
            XMLPeriphTypeElemt.InnerText = TypePeripherique
            XMLLastConfigElemt.AppendChild(XMLPeriphTypeElemt)
            For I = 0 To 4
                ' I + 1 turns the zero-based array index into the one-based element name, so slot
                ' 0 is written as PeripheralParam1.
                Dim XMLPeriphParam As Xml.XmlElement = xmlConfigList.CreateElement("PeripheralParam" & (I + 1).ToString)
                XMLPeriphParam.InnerText = ListeParamPeriph(I)
                XMLLastConfigElemt.AppendChild(XMLPeriphParam)
            Next

            ' Save replaces any existing file at this path.
            xmlConfigList.Save(AllUsersDataPath & Chr(92) + "DriveStudio" & Chr(92) + "DriveServer" & Chr(92) + "LastPeripheral.xml")

        Catch ex As Exception
            MessageToLogFile("MiseAJourFichierConfig procedure failed (" & ex.Message & ")")
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the dialog before use. It reloads the INI permissions and shows only the permitted
    ''' link choices. When LastPeripheral.xml exists, it checks the saved link kind, rebuilds that
    ''' link's list and reselects the saved device and settings. ReadINIfile has to run first,
    ''' because the IXXAT and EtherCAT restore steps exit early when their option is disabled.
    ''' </summary>
    Public Sub UpdateInterface()
        '----Detecte le type du fichier de config-----------------------------------------------------------------------
        Dim xmlConfigList As New Xml.XmlDocument()
        Dim nList As Xml.XmlNode
        Dim nChild As Xml.XmlNode
        Dim xnl As Xml.XmlNodeList
        ReadINIfile()
        ' When not connected, the serial option is checked as the default, so the dialog has a
        ' valid choice even if the saved link cannot be restored. While connected, the current
        ' choice is kept.
        If CommunicationConfig.PeripheralState <> 1 Then
            Opt_Serial.Checked = True
        End If
        Try
            ' Each permitted link is both enabled and shown, and a forbidden one is hidden and
            ' disabled; the restore steps below test that Enabled state.
            If EthercatAutorized = True Then
                Opt_Ethercat.Enabled = True
                Opt_Ethercat.Visible = True
            Else
                Opt_Ethercat.Enabled = False
                Opt_Ethercat.Visible = False
            End If
        Catch ex As Exception
            MessageToLogFile("ComConfig.UpdateInterface() error, message = " + ex.Message)
        End Try


        If IXXATAutorized = True Then
            Opt_CanIxxat.Enabled = True
            Opt_CanIxxat.Visible = True
        Else
            Opt_CanIxxat.Enabled = False
            Opt_CanIxxat.Visible = False
        End If

        If USBAutorized = True Then
            Opt_USB.Enabled = True
            Opt_USB.Visible = True
        Else
            Opt_USB.Enabled = False
            Opt_USB.Visible = False
        End If

        ' Without the file nothing is restored, and the choice made above stays.
        If My.Computer.FileSystem.FileExists(AllUsersDataPath & Chr(92) + "DriveStudio" & Chr(92) + "DriveServer" & Chr(92) + "LastPeripheral.xml") Then
            Try
                ' Clearing XmlResolver stops the loader from resolving any external DTD or entity
                ' the file refers to.
                xmlConfigList.XmlResolver = Nothing
                xmlConfigList.Load(AllUsersDataPath & Chr(92) + "DriveStudio" & Chr(92) + "DriveServer" & Chr(92) + "LastPeripheral.xml")
                ' Every LastConfiguration element is visited, so if the file held several, the
                ' last one's values would win. Unknown child elements are ignored, and missing
                ' ones leave the shared LastPeripheralType and LastPeripheralParam entries
                ' unchanged.
                xnl = xmlConfigList.DocumentElement.GetElementsByTagName("LastConfiguration")
                For Each nList In xnl
                    For Each nChild In nList.ChildNodes
                        If nChild.LocalName = "PeripheralType" Then
                            LastPeripheralType = nChild.InnerText
                        ElseIf nChild.LocalName = "PeripheralParam1" Then
                            LastPeripheralParam(0) = nChild.InnerText
                        ElseIf nChild.LocalName = "PeripheralParam2" Then
                            LastPeripheralParam(1) = nChild.InnerText
                        ElseIf nChild.LocalName = "PeripheralParam3" Then
                            LastPeripheralParam(2) = nChild.InnerText
                        ElseIf nChild.LocalName = "PeripheralParam4" Then
                            LastPeripheralParam(3) = nChild.InnerText
                        ElseIf nChild.LocalName = "PeripheralParam5" Then
                            LastPeripheralParam(4) = nChild.InnerText
                        End If
                    Next
                Next
            Catch ex As Exception
                MessageToLogFile("UpdateInterface procedure failed (" & ex.Message & ")")
            End Try

            ' If loading failed, the selection below still runs on whatever values the shared
            ' LastPeripheralType and LastPeripheralParam held before.
            Dim I As UInt16
            Dim tempByte As Byte
            Dim tempLong As Long
            Dim tempUSB As Byte

            ' Each case checks its option, which runs that option's CheckedChanged handler. It
            ' then calls InitComConfigInterface directly, whatever InitializedServer holds, so the
            ' list is filled before the saved device is looked up.
            Select Case LastPeripheralType
                Case "0"    'Serial link
                    Opt_Serial.Checked = True
                    ComPortManagement.InitComConfigInterface()
                    Try
                        If (CboSelectComPort.Items.Count > 0) Then
                            ' The saved port name is reduced to its number before matching against
                            ' the Tag entries, so COM12 or com12 becomes 12. A name that does not
                            ' convert to a Byte, such as an empty string or a number above 255,
                            ' throws; the empty Catch then skips the rest of this case.
                            tempByte = CByte(Replace(UCase(LastPeripheralParam(0)), "COM", ""))
                            ' The selection is cleared first, so if the saved port is no longer
                            ' present, no port ends up selected rather than the list's previous
                            ' choice.
                            CboSelectComPort.SelectedIndex = -1
                            For I = 0 To CboSelectComPort.Items.Count - 1
                                If CboSelectComPort.Tag(I) = tempByte Then
                                    CboSelectComPort.SelectedIndex = I
                                    Exit For
                                End If
                            Next
                            CboSelectComSpeed.Text = LastPeripheralParam(1)
                        End If
                    Catch
                    End Try
                Case "1"    'IXXAT Can card
                    ' If the INI file no longer permits IXXAT, the whole method returns here and
                    ' keeps whichever option was checked earlier.
                    If Opt_CanIxxat.Enabled = False Then
                        Exit Sub
                    End If
                    Opt_CanIxxat.Checked = True
                    CANopenIxxatManagement.InitComConfigInterface()
                    Try
                        If (CboSelectIXXATInterface.Items.Count > 0) Then
                            ' The saved IXXAT value is the Tag entry written by
                            ' MiseAJourFichierConfig. CLng throws on an empty or non-numeric
                            ' value, and the empty Catch then skips the rest of this case.
                            tempLong = CLng(LastPeripheralParam(0))
                            CboSelectIXXATInterface.SelectedIndex = -1
                            For I = 0 To CboSelectIXXATInterface.Items.Count - 1
                                If CboSelectIXXATInterface.Tag(I) = tempLong Then
                                    CboSelectIXXATInterface.SelectedIndex = I
                                    Exit For
                                End If
                            Next
                            CboSelectIXXATSpeed.Text = LastPeripheralParam(1)
                            ' The SDO choice also sets the shared SDO_RX and SDO_TX values: 600h
                            ' and 580h for SDO1, 640h and 5C0h for SDO2. Any other saved text
                            ' falls back to the SDO1 pair.
                            If LastPeripheralParam(2) = "SDO1" Then
                                Opt_SDO1.Checked = True
                                SDO_RX = &H600
                                SDO_TX = &H580
                            ElseIf LastPeripheralParam(2) = "SDO2" Then
                                Opt_SDO2.Checked = True
                                SDO_RX = &H640
                                SDO_TX = &H5C0
                            Else
                                Opt_SDO1.Checked = True
                                SDO_RX = &H600
                                SDO_TX = &H580
                            End If
                        End If
                    Catch
                    End Try
                Case "2"    'EtherCAT
                    ' As with IXXAT, a link the INI file no longer permits ends the method here.
                    If Opt_Ethercat.Enabled = False Then
                        Exit Sub
                    End If
                    Opt_Ethercat.Checked = True
                    EthercatManagement.InitComConfigInterface()
                    Try
                        If (CboSelectEthercatInterface.Items.Count > 0) Then
                            ' The interface is matched by its list text, and when nothing matches
                            ' none is selected. The connection, frame and address lists instead
                            ' default to their first entry when the saved text is not found.
                            CboSelectEthercatInterface.SelectedIndex = -1
                            For I = 0 To CboSelectEthercatInterface.Items.Count - 1
                                If CboSelectEthercatInterface.Items(I) = LastPeripheralParam(0) Then
                                    CboSelectEthercatInterface.SelectedIndex = I
                                    Exit For
                                End If
                            Next
                            CboSelectEthercatConnType.SelectedIndex = 0
                            For I = 0 To CboSelectEthercatConnType.Items.Count - 1
                                If CboSelectEthercatConnType.Items(I) = LastPeripheralParam(1) Then
                                    CboSelectEthercatConnType.SelectedIndex = I
                                    Exit For
                                End If
                            Next
                            ' The frame type is matched only while its combo is visible; when the
                            ' combo is hidden, entry 1 is forced regardless of what was saved.
                            If cboSelectEthercatFrType.Visible Then
                                cboSelectEthercatFrType.SelectedIndex = 0
                                For I = 0 To cboSelectEthercatFrType.Items.Count - 1
                                    If cboSelectEthercatFrType.Items(I) = LastPeripheralParam(2) Then
                                        cboSelectEthercatFrType.SelectedIndex = I
                                        Exit For
                                    End If
                                Next
                            Else
                                cboSelectEthercatFrType.SelectedIndex = 1
                            End If
                            CboSelectEthercatAddrType.SelectedIndex = 0
                            For I = 0 To CboSelectEthercatAddrType.Items.Count - 1
                                If CboSelectEthercatAddrType.Items(I) = LastPeripheralParam(3) Then
                                    CboSelectEthercatAddrType.SelectedIndex = I
                                    Exit For
                                End If
                            Next
                        End If
                    Catch
                    End Try
                Case "3" 'Simulator
                    ' Setting Checked shows the simulator group box through its handler, and
                    ' PerformClick also raises the button's Click event.
                    Opt_Simulator.Checked = True
                    Opt_Simulator.PerformClick()
                Case "4" 'USB
                    ' USB is restored like serial: the saved name is reduced to its port number
                    ' and matched against the Tag entries. Unlike IXXAT and EtherCAT, this case
                    ' does not first check whether the USB option is enabled.
                    Opt_USB.Checked = True
                    USBManagement.InitComConfigInterface()
                    Try
                        If (CboSelectUSBComPort.Items.Count > 0) Then
                            tempUSB = CByte(Replace(UCase(LastPeripheralParam(0)), "COM", ""))
                            CboSelectUSBComPort.SelectedIndex = -1
                            For I = 0 To CboSelectUSBComPort.Items.Count - 1
                                If CboSelectUSBComPort.Tag(I) = tempUSB Then
                                    CboSelectUSBComPort.SelectedIndex = I
                                    Exit For
                                End If
                            Next
                        End If
                    Catch
                    End Try
                ' An unknown or empty saved type restores nothing.
                Case Else
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Owner-draws the connection-type list. While the list is open, the highlighted row is drawn
    ''' in white on the selection background. When no mouse button is held, that row also gets a
    ''' tooltip titled with the row text. Its body is translation entry 19 for row 0, with the
    ''' chosen interface name passed as a parameter, or entry 20 for row 1; other rows get an empty
    ''' body. The tooltip is placed three box heights above the combo and hides after 5000 ms.
    ''' </summary>
    Private Sub CboSelectEthercatType_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles CboSelectEthercatConnType.DrawItem

        Try
            If e.Index = -1 Then
                'We need this, because this event will also be raised (with an index of -1)
                'whenever Windows decides the mouse has passed over an item in the list.
                'In the past when this code returned here erroneously (with an outstanding
                'tooltip showing), it made the control do some really strange redrawing that
                'was cleaned up by passing Nothing into the drawstring item.  Calling .Hide()
                'doesn't seem to have the same issue.
                'e, itself, should be set to DrawItemEventArgs.Empty, but we can't do that...
                ttEcType.Hide(Me)
                Exit Sub
            End If
            'We need the selected index to ensure that we're drawing the one with the mouse over it
            'Not drawing the selectedIndex first made some really strange drawing errors.
            'Also, if you have multiple items selected, you could get "trails" on the screen if you
            'try to draw the box around the first item selected in the group.  Ick.
            If CboSelectEthercatConnType.DroppedDown Then
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    'spin through the items and set up tooltip
                    ttEcType.RemoveAll()
                    If MouseButtons = System.Windows.Forms.MouseButtons.None Then
                        ttEcType.ToolTipTitle = CboSelectEthercatConnType.Items(e.Index).ToString()
                        Dim sMessage As String = ""
                        Dim sTitre As String = ""
                        Select Case (e.Index)
                            Case 0 'matériel
                                sMessage = Translate(LangueCourante, "ComConfig", "Interface", 19, CboSelectEthercatInterface.Text, "", "", "")
                            Case 1 'simulateur
                                sMessage = Translate(LangueCourante, "ComConfig", "Interface", 20, "", "", "", "")
                            Case Else
                        End Select

                        ttEcType.Show(sMessage, CboSelectEthercatConnType, New Point(e.Bounds.X, -CboSelectEthercatConnType.Height * 3), 5000)
                    End If

                    e.DrawBackground()
                    e.Graphics.DrawString(CboSelectEthercatConnType.Items(e.Index).ToString(), e.Font, Brushes.White, e.Bounds.X, e.Bounds.Y)
                Else
                    e.DrawBackground()
                    e.Graphics.DrawString(CboSelectEthercatConnType.Items(e.Index).ToString(), e.Font, Brushes.Black, e.Bounds.X, e.Bounds.Y)
                End If
            Else
                ' With the list closed, the row is drawn in black over a plain white rectangle,
                ' ignoring its selection state.
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.Bounds.Location, e.Bounds.Size))
                e.Graphics.DrawString(CboSelectEthercatConnType.Items(e.Index).ToString(), e.Font, Brushes.Black, e.Bounds.X, e.Bounds.Y)
            End If
        Catch ex As Exception
            MessageToLogFile("CboSelectEthercatConn.DrawItem procedure failed (" & ex.Message & ")")
        End Try
    End Sub
    ''' <summary>
    ''' Closing the list removes any tooltip left by the DrawItem handler.
    ''' </summary>
    Private Sub CboSelectEthercatType_Quit(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboSelectEthercatConnType.DropDownClosed
        Try
            ttEcType.RemoveAll()

        Catch ex As Exception
            MessageToLogFile("CboSelectEthercatType_Quit procedure failed (" & ex.Message & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Collapses any text selection to a caret at its start, so clicking the box does not leave the
    ''' interface name highlighted.
    ''' </summary>
    Private Sub CboSelectEthercatInterface_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboSelectEthercatInterface.Click
        Try
            CboSelectEthercatInterface.Select(CboSelectEthercatInterface.SelectionStart, 0)
        Catch ex As Exception
            MessageToLogFile("CboSelectEthercatInterface_Click procedure failed (" & ex.Message & ")")
        End Try
    End Sub
    ''' <summary>
    ''' Owner-draws the interface list. Ordinary rows are drawn the same way as in the
    ''' connection-type list. When the highlighted row's text is wider than the combo, this handler
    ''' draws nothing for that row and instead shows the full text as a tooltip at x 0, at the row's
    ''' top plus the combo height. The text is stored in the tooltip's Tag so ttEcNic_Popup can size
    ''' it.
    ''' </summary>
    Private Sub CboSelectEthercatInterface_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles CboSelectEthercatInterface.DrawItem
        Try
            If e.Index = -1 Then
                'We need this, because this event will also be raised (with an index of -1)
                'whenever Windows decides the mouse has passed over an item in the list.
                'In the past when this code returned here erroneously (with an outstanding
                'tooltip showing), it made the control do some really strange redrawing that
                'was cleaned up by passing Nothing into the drawstring item.  Calling .Hide()
                'doesn't seem to have the same issue.
                'e, itself, should be set to DrawItemEventArgs.Empty, but we can't do that...
                ttEcNic.Hide(Me)
                Exit Sub
            End If
            'We need the selected index to ensure that we're drawing the one with the mouse over it
            'Not drawing the selectedIndex first made some really strange drawing errors.
            'Also, if you have multiple items selected, you could get "trails" on the screen if you
            'try to draw the box around the first item selected in the group.  Ick.
            If CboSelectEthercatInterface.DroppedDown Then
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    ' we set-up the tooltip if we are going to need it
                    Dim strTitle As String = CboSelectEthercatInterface.Items(e.Index).ToString()
                    Dim Tipsize As SizeF = New SizeF()
                    Tipsize = MeasureDisplayStr(strTitle, CboSelectEthercatInterface.Font)
                    ttEcNic.RemoveAll()
                    ' For example, a name measuring 300 pixels in a 200-pixel-wide combo gets the
                    ' tooltip, while a 150-pixel name is drawn normally.
                    If Tipsize.Width > CboSelectEthercatInterface.Width Then
                        If MouseButtons = System.Windows.Forms.MouseButtons.None Then
                            ttEcNic.Tag = strTitle
                            ttEcNic.Show(strTitle, CboSelectEthercatInterface, New Point(0, e.Bounds.Y + CboSelectEthercatInterface.Height))
                        End If
                    Else
                        e.DrawBackground()
                        e.Graphics.DrawString(CboSelectEthercatInterface.Items(e.Index).ToString(), e.Font, System.Drawing.Brushes.White, e.Bounds.X, e.Bounds.Y)
                    End If
                Else
                    e.DrawBackground()
                    e.Graphics.DrawString(CboSelectEthercatInterface.Items(e.Index).ToString(), e.Font, System.Drawing.Brushes.Black, e.Bounds.X, e.Bounds.Y)
                End If
            Else
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.Bounds.Location, e.Bounds.Size))
                e.Graphics.DrawString(CboSelectEthercatInterface.Items(e.Index).ToString(), e.Font, System.Drawing.Brushes.Black, e.Bounds.X, e.Bounds.Y)
            End If
        Catch ex As Exception
            MessageToLogFile("CboSelectEthercatInterface.DrawItem procedure failed (" & ex.Message & ")")
        End Try
    End Sub
    ''' <summary>
    ''' Closing the list removes any tooltip shown for an over-wide row.
    ''' </summary>
    Private Sub CboSelectEthercatInterface_Quit(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboSelectEthercatInterface.DropDownClosed
        Try
            ttEcNic.RemoveAll()
        Catch ex As Exception
            MessageToLogFile("CboSelectEthercatInterface_Quit procedure failed (" & ex.Message & ")")
        End Try
    End Sub

    ''' <summary>
    ''' Paints the tooltip with the system highlight colour as background and white text in the
    ''' combo's font, matching the highlighted row it stands in for. The brush is created on each
    ''' call and disposed at the end.
    ''' </summary>
    Private Sub ttEcNic_Draw(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs) Handles ttEcNic.Draw
        Try
            Dim br As SolidBrush = New SolidBrush(SystemColors.Highlight)

            e.Graphics.FillRectangle(br, New Rectangle(e.Bounds.Location, e.Bounds.Size))
            e.Graphics.DrawString(e.ToolTipText, e.AssociatedControl.Font, _
                   System.Drawing.Brushes.White, e.Bounds.Location)
            br.Dispose()

        Catch ex As Exception
            MessageToLogFile("ttEcNic_Draw procedure failed (" & ex.Message & ")")
        End Try
    End Sub
    Private Sub ttEcNic_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ttEcNic.Popup
        Try
            ' The size is that of the hovered row's text, which DrawItem keeps in Tag as it shows
            ' the tooltip.
            e.ToolTipSize = MeasureDisplayStr(ttEcNic.Tag, e.AssociatedControl.Font)
        Catch ex As Exception
            MessageToLogFile("ttEcNic_Popup procedure failed (" & ex.Message & ")")
        End Try

    End Sub
    ''' <summary>
    ''' Measures how large a string renders in a given font, using a 1×1 bitmap only to obtain a
    ''' Graphics object. The height comes from MeasureString. The width is the right edge of a
    ''' single character range covering the whole string, plus one pixel; for example, a right edge
    ''' of 120.4 gives CInt(121.4) = 121. The 1000×1000 layout rectangle bounds the measurement, so
    ''' longer text wraps and its width stops growing near 1000.
    ''' </summary>
    Private Function MeasureDisplayStr(ByVal BannerText As String, ByVal Font_ As Font) As Size
        Try
            'Create a test bitmap from which to grab a graphics object
            Dim bm As New Bitmap(1, 1, Imaging.PixelFormat.Format32bppArgb)
            'Create the graphics object to do the measuring and grab a second rect for the layout
            Dim G As Graphics = Graphics.FromImage(bm)
            Dim layoutRect As New RectangleF(0, 0, 1000, 1000)
            'Measure the string
            Dim SizeOfString As SizeF = G.MeasureString(BannerText, Font_)
            'Measure using the graphics object's Character Ranges.
            'The generic code will measure a one character string to get the height,
            'but since we already did that with G.MeasureString
            'we know the height already.
            'Set up the string format and stuff, then measure the string
            Dim StrFormat As New StringFormat
            ' The range spans the full string, so the bounds give the width of all the characters
            ' together rather than of any single one.
            Dim CRange As New CharacterRange(0, BannerText.Length)
            ''Break the stringformat function variable CRange intoo an array
            Dim CRanges() As CharacterRange = {CRange}
            Dim Rects(1) As Region
            StrFormat.SetMeasurableCharacterRanges(CRanges)
            Rects = G.MeasureCharacterRanges(BannerText, Font_, layoutRect, StrFormat)
            ' Only one range was set, so the first region holds the whole string's bounds.
            Dim boundRect As RectangleF = Rects(0).GetBounds(G)
            'We're done rendering, so we can close the graphics object. 
            G.Dispose()
            bm.Dispose()
            'return the two pieces of info we need
            Return New Size(CInt(boundRect.Right + 1), CInt(SizeOfString.Height))
        Catch ex As Exception
            MessageToLogFile("MeasureDisplayStr procedure failed (" & ex.Message & ")")
        End Try
    End Function


End Class
