Imports Microsoft.Win32

Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

#Region "Connexion"

    'Connexion au serveur (comme ReferenceToServer de 007/009), choix du bus dans la fenêtre du serveur, puis lecture des drives.
    'Appui pendant la connexion : déconnexion.
    Private Sub Btn_Connect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Connect.Click

        Dim RegKey As RegistryKey
        Dim DriveServerNameKey As String, DriveServerPathKey As String
        Dim ComType As SByte, ComInfos As String = ""
        Dim Lance As Boolean = False, Attente As Integer = 0

        ' The button toggles: while a server connection is open, a click disconnects and nothing
        ' else runs.
        If ConnectedOnServer Then
            DisconnectFromDevices()
            MessageInfos("Disconnected from the drive server", Color.Black)
            Exit Sub
        End If

        'Nom et chemin du serveur
        Try
            ' OpenSubKey returns Nothing when the key is absent, so the GetValue call then throws
            ' and the Catch reports the server as not installed.
            RegKey = Registry.Users.OpenSubKey(".Default\Software\DriveServer\Infos")
            DriveServerNameKey = RegKey.GetValue("DriveServerName")
            DriveServerPathKey = RegKey.GetValue("DriveServerPath")
        Catch
            MessageInfos("The drive server is not installed!", Color.Red)
            MsgBox("The drive server is not installed!", MsgBoxStyle.Critical)
            Exit Sub
        End Try

        MessageInfos("Connection to the drive server in progress...", Color.Black)
        ' Retry loop. On the first failure only, the server executable is started if no process
        ' with its name runs, and Attente becomes 20. Each failure then costs one count and a 500
        ' ms sleep, so a started server gets 20 more tries, about 10 s. If the process already
        ' runs, or starting it throws, Attente stays 0 and the first failure ends the loop.
        Do
            Try
                ' A new factory and callback instance is built on every try, because a failed one
                ' is aborted below.
                myChannelFactory = New ServiceModel.DuplexChannelFactory(Of IDriveService)(New ServiceModel.InstanceContext(New CbCallbackClass), "NetTcpBinding_IDriveService")
                myService = myChannelFactory.CreateChannel
                MyClientNumber = myService.Fct_AddClientReference(True)
                ' Exit Do runs even when the server hands out a number of 0 or less.
                ' ConnectedOnServer then stays False and the check after the loop reports the
                ' failure.
                ConnectedOnServer = (MyClientNumber > 0)
                Exit Do
            Catch ex As Exception
                ' Aborts the faulted factory before the next try.
                If myChannelFactory IsNot Nothing Then myChannelFactory.Abort()
                'Le serveur ne répond pas : il est lancé s'il ne tourne pas, puis attendu 10 s
                If Not Lance Then
                    Lance = True
                    Try
                        If Process.GetProcessesByName(DriveServerNameKey).Length = 0 Then
                            Dim myDriveProcess As New Process
                            myDriveProcess.StartInfo.FileName = DriveServerPathKey
                            myDriveProcess.Start()
                            ' Close only releases this Process object. The started server keeps
                            ' running.
                            myDriveProcess.Close()
                            Attente = 20
                        End If
                    Catch
                    End Try
                End If
                Attente -= 1
                If Attente < 0 Then Exit Do
                Threading.Thread.Sleep(500)
            End Try
        Loop

        If Not ConnectedOnServer Then
            If myChannelFactory IsNot Nothing Then myChannelFactory.Abort()
            Toolstrip_ConnectionStatus.Text = "Not connected"
            MessageInfos("Connection to the drive server failed!", Color.Red)
            MsgBox("Connection to the drive server failed!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Btn_Connect.Text = "Disconnect"
        MessageToLogFile("Connecté au serveur, client " & MyClientNumber)

        'Fenêtre de configuration de la communication du serveur ; 1 = bus connecté
        Try
            ' A result other than 1 leaves ConnectedOnServer True and the button reading
            ' "Disconnect", so the next click disconnects.
            If myService.Fct_CommConfig(MyClientNumber, ComType, ComInfos, PossibleLanguage.GB) <> 1 Then
                Toolstrip_ConnectionStatus.Text = "No communication bus"
                MessageInfos("No communication bus is connected on the drive server", Color.Red)
                Exit Sub
            End If
        Catch ex As Exception
            MessageToLogFile("Erreur de Fct_CommConfig : " & ex.Message)
            ' DisconnectFromDevices removes this client from the server and aborts the factory, so
            ' a later click starts a fresh connection.
            DisconnectFromDevices()
            MessageInfos("Connection to the drive server failed!", Color.Red)
            Exit Sub
        End Try
        MessageInfos("Communication: " & ComInfos, Color.Black)

        ' Order matters. ConnectToDevices fills DeviceList and AtLeastOneDriveConnected.
        ' ReadDevicesParameters maps the channels and the trigger from that list.
        ' ReadTriggerStatus paints the indicators. Only then does the display timer start.
        ConnectToDevices()
        If AtLeastOneDriveConnected Then
            ClearInterface()
            ReadDevicesParameters()
            ReadTriggerStatus()
            TimAffichage.Enabled = True
        Else
            MessageInfos("No device with an oscilloscope found", Color.Red)
        End If

    End Sub

#End Region

#Region "Base de temps et trigger"

    'Base de temps : facteur d'échantillonnage de chaque drive (inverse de ReadDevicesTimeBaseConfiguration), position du trigger gardée
    Private Sub Cbo_TimeBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbo_TimeBase.Click, Cbo_TimeBase.SelectedIndexChanged

        Dim Position As Double

        ' NoEvent is set while code changes the selection, for example when
        ' ReadDevicesTimeBaseConfiguration snaps the combo to the nearest time base, so the drives
        ' are not rewritten.
        If NoEvent Or Cbo_TimeBase.SelectedIndex < 0 Then Exit Sub

        Try
            If AtLeastOneDriveConnected Then
                ' Val reads only the leading number, so text that is not a number gives 0, which
                ' puts the trigger at the screen centre.
                Position = Val(Replace(Txt_TriggerPosition.Text, ",", "."))
                For Each Appareil As DeviceStruct In DeviceList
                    ' The factors must be written before EcrirePretrigger, which reads 0x5804:04
                    ' back to compute each drive's sample period.
                    WriteDriveParameter(Appareil.NodeID, "5804", "04", DataTypes.Integer16, FacteurEchantillonnage(Appareil), 1)
                Next
                EcrirePretrigger(Position)
                ' Reading back snaps the combo to the nearest time base and rewrites the trigger
                ' position text from what the drives accepted.
                ReadDevicesTimeBaseConfiguration()
            End If

            AfficherPeriodeEchantillonnage()
            MAJ_Series(True)
            MAJ_PositionLignesDeclenchement()
            MAJ_PositionLabelsCurseurs()

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Cbo_TimeBase_Click du module FrmOscillo")
        End Try

    End Sub

    'Facteur d'échantillonnage d'un drive pour la base de temps choisie : tampon entier = 10 divisions
    '(facteur · période minimale · BufferLen = TimeBase · 10), inverse de ReadDevicesTimeBaseConfiguration
    Private Function FacteurEchantillonnage(ByVal Appareil As DeviceStruct) As Short
        ' Example: time base 200, minimum sampling time 0.1 and BufferLen 2000 give 2000 / 200 =
        ' 10. Max keeps the factor at 1 or more for short time bases. A zero sampling time or
        ' buffer length gives a non-finite value, and its conversion to Short throws, which the
        ' caller's Try catches.
        Return Math.Max(1, Math.Round(TimeBaseCourante() * 10 / (Appareil.MinimumSamplingTime * Appareil.BufferLen)))
    End Function

    'Période d'échantillonnage du drive de trigger à côté de la base de temps
    Private Sub AfficherPeriodeEchantillonnage()
        ' Boxed Short so ReadDriveParameter can replace it by reference. It stays 0 when the read
        ' fails.
        Dim Facteur As Object = CShort(0)
        ' The index is -1 when no device has the trigger node, and the label is then cleared.
        Dim Indice As Integer = Array.FindIndex(DeviceList, Function(D) D.NodeID = NodeIDAxeTrig)
        If Indice >= 0 AndAlso ReadDriveParameter(NodeIDAxeTrig, "5804", "04", DataTypes.Integer16, Facteur, 1) = 1 Then
            ' Example: factor 10 × minimum sampling time 0.1 gives "(sampling 1 µs)".
            Lbl_TimeBaseValue.Text = "(sampling " & Math.Round(Facteur * DeviceList(Indice).MinimumSamplingTime, 4) & " µs)"
        Else
            Lbl_TimeBaseValue.Text = ""
        End If
    End Sub

    'Prétrigger (0x5805) de chaque drive pour la position du trigger en µs : inverse de ReadDevicesTimeBaseConfiguration
    Private Sub EcrirePretrigger(ByVal Position As Double)
        ' Facteur is reset to a boxed 0 for each drive so that a failed read gives d = 0 and not
        ' the previous drive's factor.
        Dim Facteur As Object, d As Double
        For Each Appareil As DeviceStruct In DeviceList
            Facteur = CShort(0)
            ReadDriveParameter(Appareil.NodeID, "5804", "04", DataTypes.Integer16, Facteur, 1)
            d = Facteur * Appareil.MinimumSamplingTime
            ' Skips drives whose factor read failed or whose sampling time is zero, which avoids a
            ' division by zero.
            If d > 0 Then
                ' This solves the TriggerPosition formula for the pretrigger count. Example:
                ' position 500, d = 1, BufferLen 2000 and time base 200 give 500 + 2000 − 1000 =
                ' 1500.
                WriteDriveParameter(Appareil.NodeID, "5805", "0", DataTypes.Integer32, CInt(Math.Round(Position / d + Appareil.BufferLen - TimeBaseCourante() * 10 / (2 * d))), 1)
            End If
        Next
    End Sub

    'Source du trigger : Tag "noeud;voie" de l'élément (UpdateTriggerSources), voie du scope écrite dans le drive
    Private Sub Cbo_TriggerSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbo_TriggerSource.Click, Cbo_TriggerSource.SelectedIndexChanged

        If NoEvent Or Cbo_TriggerSource.SelectedIndex < 0 Then Exit Sub

        Try
            ' The Tag array is parallel to the items. A Tag without ";" makes the index (1) throw,
            ' and the Catch logs it.
            NodeIDAxeTrig = Val(Split(Cbo_TriggerSource.Tag(Cbo_TriggerSource.SelectedIndex), ";")(0))
            PCChannelTrigNbr = Val(Split(Cbo_TriggerSource.Tag(Cbo_TriggerSource.SelectedIndex), ";")(1))
            ' PCChannelTrigNbr is 1-based, and the drive's own scope channel number is what gets
            ' written.
            DriveChannelTrigNbr = Channel(PCChannelTrigNbr - 1).DeviceChannelNumber

            If AtLeastOneDriveConnected Then
                WriteDriveParameter(NodeIDAxeTrig, ScopeTriggerSourceIndex, ScopeTriggerSourceSubIndex, DataTypes.Unsigned16, DriveChannelTrigNbr, 1)
                'Niveau dans l'unité de la nouvelle voie de trigger
                ReadDevicesTriggerConfiguration()
            End If
            MAJ_PositionLignesDeclenchement()
            MAJ_PositionLabelsCurseurs()

        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Cbo_TriggerSource_Click du module FrmOscillo")
        End Try

    End Sub

    'Code 0x5822:02 de chaque élément de Cbo_TriggerType
    Private Shared ReadOnly CodesTypeTrigger() As Short = {0, 1, 2, 3, 12, 8}

    'Type du trigger : code 0x5822:02 (inverse de ReadDevicesTriggerConfiguration) ; masque affiché pour "Bit mask" et "Trigger pattern"
    Private Sub Cbo_TriggerType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbo_TriggerType.Click, Cbo_TriggerType.SelectedIndexChanged

        ' Items 4 and 5 are the two mask types (codes 12 and 8).
        Dim AvecMasque As Boolean = (Cbo_TriggerType.SelectedIndex = 4 Or Cbo_TriggerType.SelectedIndex = 5)

        ' Visibility is updated before the NoEvent check, so a selection made by
        ' ReadDevicesTriggerConfiguration still shows or hides the mask.
        For I As Integer = 0 To 15
            TabLblTriggerBitMask(I).Visible = AvecMasque
            TabLblTriggerBitMaskLegend(I).Visible = AvecMasque
        Next
        Lbl_LegendMask.Visible = AvecMasque
        Btn_HelpTriggerMask.Visible = AvecMasque

        If NoEvent Or Cbo_TriggerType.SelectedIndex < 0 Or Not AtLeastOneDriveConnected Then Exit Sub
        ' The selected index picks the drive code from CodesTypeTrigger. Item order and array
        ' order must stay the same.
        WriteDriveParameter(NodeIDAxeTrig, "5822", "02", DataTypes.Integer16, CodesTypeTrigger(Cbo_TriggerType.SelectedIndex), 1)

    End Sub

    'Valeur saisie (virgule ou point) ; Nothing si elle n'est pas un nombre
    Private Function ValeurSaisie(ByVal Champ As TextBox) As Double?
        Dim Valeur As Double
        ' With invariant culture and the comma swapped for a point, "1,5" and "1.5" both give 1.5.
        ' Float accepts a sign and an exponent but no thousands separator, so "1,000" gives 1.
        If Double.TryParse(Replace(Trim(Champ.Text), ",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Valeur) Then Return Valeur
        MsgBox("Invalid value: " & Champ.Text, MsgBoxStyle.Exclamation)
        ' For a Double? result, Nothing is a value with HasValue False, not zero.
        Return Nothing
    End Function

    '0x5822:03 = niveau / facteur d'unité de la voie de trigger
    Private Sub EcrireNiveauTrigger(ByVal Niveau As Double)
        Dim UnitFactor As Double = Channel(VoieTrigger()).DisplayParameters.UnitFactor
        ' A zero unit factor is treated as 1 so the division below cannot fail.
        If UnitFactor = 0 Then UnitFactor = 1
        ' The drive stores the level in raw units. Example: level 2.5 with unit factor 0.01 writes
        ' 250.
        WriteDriveParameter(NodeIDAxeTrig, "5822", "03", DataTypes.Integer32, CInt(Math.Round(Niveau / UnitFactor)), 1)
    End Sub

    'Niveau du trigger sur Entrée
    Private Sub Txt_TriggerLevel_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt_TriggerLevel.KeyDown

        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' Keeps Enter from reaching the text box as a key press once it has been handled here.
        e.SuppressKeyPress = True

        Dim Niveau As Double? = ValeurSaisie(Txt_TriggerLevel)
        ' ValeurSaisie has already shown the error. Nothing is written and the lines are not
        ' moved.
        If Not Niveau.HasValue Then Exit Sub

        ' Without a drive, only the on-screen lines and labels follow the typed level.
        If AtLeastOneDriveConnected Then EcrireNiveauTrigger(Niveau.Value)
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()

    End Sub

    'Position du trigger (µs) sur Entrée : prétrigger 0x5805 de chaque drive
    Private Sub Txt_TriggerPosition_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt_TriggerPosition.KeyDown

        If e.KeyCode <> Keys.Enter Then Exit Sub
        e.SuppressKeyPress = True

        Dim Position As Double? = ValeurSaisie(Txt_TriggerPosition)
        ' An invalid entry leaves the drives and the display unchanged.
        If Not Position.HasValue Then Exit Sub

        ' Each drive gets its own pretrigger from its own sample period.
        If AtLeastOneDriveConnected Then EcrirePretrigger(Position.Value)
        MAJ_PositionLignesDeclenchement()
        MAJ_PositionLabelsCurseurs()

    End Sub

    'Bit du masque : 0 -> 1 -> X -> U -> D -> 0, puis 0x5822:04-07 écrits (inverse de ReadDevicesTriggerConfiguration)
    Private Sub Lbl_BitMask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lbl_BitMask0.Click, Lbl_BitMask1.Click, Lbl_BitMask2.Click, Lbl_BitMask3.Click, Lbl_BitMask4.Click, Lbl_BitMask5.Click, Lbl_BitMask6.Click, Lbl_BitMask7.Click, Lbl_BitMask8.Click, Lbl_BitMask9.Click, Lbl_BitMask10.Click, Lbl_BitMask11.Click, Lbl_BitMask12.Click, Lbl_BitMask13.Click, Lbl_BitMask14.Click, Lbl_BitMask15.Click

        Dim Etats As String = "01XUD"
        Dim Masques(3) As Integer
        Dim Lettre As String

        Dim Bit As Label = sender
        ' InStr gives a 1-based position, so Mod and + 1 step to the next letter. "U" at 4 gives
        ' 5, "D". "D" at 5 wraps to 1, "0". Text not in the list gives position 0, which becomes
        ' "0".
        Bit.Text = Mid(Etats, InStr(Etats, Bit.Text) Mod Len(Etats) + 1, 1)

        CurrentConfiguration.TriggerMask = ""
        ' The loop goes from bit 15 down, so TriggerMask reads left to right like the labels.
        ' Example: bit 3 set to "1" and the rest "0" give &HFFFF for 04 and &H8 for 05.
        For I As Integer = 15 To 0 Step -1
            ' Appending "0" makes an empty label count as "0".
            Lettre = Mid(TabLblTriggerBitMask(I).Text & "0", 1, 1)
            CurrentConfiguration.TriggerMask &= Lettre
            '04 : bit pris en compte (pas X) ; 05 : 1 ; 06 : U ; 07 : D
            If Lettre <> "X" Then Masques(0) = Masques(0) Or (1 << I)
            If Lettre = "1" Then Masques(1) = Masques(1) Or (1 << I)
            If Lettre = "U" Then Masques(2) = Masques(2) Or (1 << I)
            If Lettre = "D" Then Masques(3) = Masques(3) Or (1 << I)
        Next

        If AtLeastOneDriveConnected Then
            For J As Integer = 0 To 3
                ' Sub-indexes "04" to "07" come from "0" & 4 to 7.
                WriteDriveParameter(NodeIDAxeTrig, "5822", "0" & (J + 4), DataTypes.Unsigned16, Masques(J), 1)
            Next
        End If

    End Sub

    Private Sub Btn_HelpTrigger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_HelpTrigger.Click
        ' With a help file present, topic 3 opens. Otherwise a built-in summary is shown.
        If HelpFilePath <> "" AndAlso IO.File.Exists(HelpFilePath) Then
            Help.ShowHelp(Me, HelpFilePath, HelpNavigator.TopicId, "3")
        Else
            MsgBox("Trigger types:" & vbCrLf &
                   "New edge: the trigger signal crosses the level in either direction." & vbCrLf &
                   "Falling edge: the signal crosses the level downwards." & vbCrLf &
                   "Rising edge: the signal crosses the level upwards." & vbCrLf &
                   "Logical OR: one of the bits set in the level is set in the signal." & vbCrLf &
                   "Bit mask / Trigger pattern: the bits of the signal match the trigger mask." & vbCrLf & vbCrLf &
                   "The level is in the unit of the trigger channel; the position is the delay in µs from the centre of the screen (Enter to apply).",
                   MsgBoxStyle.Information, "Trigger")
        End If
    End Sub

    Private Sub Btn_HelpTriggerMask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_HelpTriggerMask.Click
        ' This opens the same topic as the trigger help button.
        If HelpFilePath <> "" AndAlso IO.File.Exists(HelpFilePath) Then
            Help.ShowHelp(Me, HelpFilePath, HelpNavigator.TopicId, "3")
        Else
            MsgBox("Trigger mask, bit 15 on the left to bit 0 on the right; click a bit to change it:" & vbCrLf &
                   "0: the bit must be 0" & vbCrLf &
                   "1: the bit must be 1" & vbCrLf &
                   "X: the bit is ignored" & vbCrLf &
                   "U: the bit must rise (0 then 1)" & vbCrLf &
                   "D: the bit must fall (1 then 0)",
                   MsgBoxStyle.Information, "Trigger mask")
        End If
    End Sub

#End Region

#Region "Timers"

    'Valeur en direct de la voie de trigger, sauf pendant la lecture d'un tampon
    Private Sub TimAffichage_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimAffichage.Tick
        ' PCChannelTrigNbr below 1 means no trigger channel, and the check keeps the Channel index
        ' from reaching -1.
        If BufferReadingInProgress Or Not AtLeastOneDriveConnected Or PCChannelTrigNbr < 1 Then Exit Sub
        If Not Channel(PCChannelTrigNbr - 1).Selected Then Exit Sub
        ReadAndDisplaySignalValue()
    End Sub

    'Etat du trigger (voyants) ; capture déclenchée et finie dans tous les drives -> lecture des tampons
    Private Sub TimTrigger_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimTrigger.Tick

        If Not AtLeastOneDriveConnected Then Exit Sub

        ' TriggeringAbort is set by DisconnectFromDevices during a capture. This tick consumes it
        ' and clears both flags so the next capture starts clean.
        If TriggeringAbort Then
            TimTrigger.Enabled = False
            TriggeringInProgress = False
            TriggeringAbort = False
            Exit Sub
        End If

        ' And does not short-circuit, so ReadTriggerStatus runs and repaints the indicators on
        ' every tick. It returns True only when every selected channel reads state 0.
        If ReadTriggerStatus() And TriggeringInProgress And Not BufferReadingInProgress Then
            ' The flag and the timer are cleared before the buffer read starts, so a later tick
            ' cannot start a second read.
            TriggeringInProgress = False
            TimTrigger.Enabled = False
            StartReadDevicesBuffers()
        End If

    End Sub

#End Region

End Class
