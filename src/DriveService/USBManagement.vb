Option Strict Off
Option Explicit On
Imports System.Management
Imports System.IO.Ports
Imports System.Threading
Imports System.Timers
Module USBManagement
    'Couche de liaison série (USB)
    Const c_RS_M_START_MARK As Short = &H4DS     'Repère de début : maitre
    Const c_RS_S_START_MARK As Short = &H53S     'Repère de début : esclave
    Const c_RS_S2MMSGTYPE As Short = &H86S       'Accusé de réception du drive
    Const c_RS_M2SMSGTYPE As Short = &H86S       'Demande de effectuée par la ComPort
    Const c_RS_ERRMSGTYPE As Short = &HES        'Erreur de réception d'une trame
    Dim RSSDOClient(11) As Byte             'Trame SDO du ComPort
    Dim RSSDOServeur(12) As Byte            'Trame SDO du drive
    Dim RSRTXIndex As Short                 'Index pour lecture du buffer
    Dim ReqErrCpt As UInt16                 'TimeOut sur la lecture des messages
    Dim RspErrCpt As UInt16                 'TimeOut sur la lecture des messages
    Dim CommError As Boolean                'Erreur en communication
    Dim AvailableUSBComPortList As String()
    Dim ComPort As New SerialPort
    Dim TimerSurveillanceUSB As New System.Timers.Timer
    Dim SurveillanceUSBEnCours As Boolean = False
    '.............................................................................................................
    '                                   InitComConfigInterface
    '.............................................................................................................
    'Purpose: Initialize USB Components
    '.............................................................................................................
    Public Sub InitComConfigInterface()
        Dim i As Short
        Dim ComItemIndex As Long
        Dim ComNumber As Byte

        Try
            AvailableUSBComPortList = USBComPortAvailable() 'get List of active ComPorts of the PC
            '-------------------
            ' ComPort
            '-------------------
            FenetreComConfig.CboSelectUSBComPort.Items.Clear()
            If Not IsNothing(AvailableUSBComPortList) Then
                ' Tag holds one COM number per list position, so Tag(k) is the port of item k.
                ReDim FenetreComConfig.CboSelectUSBComPort.Tag(UBound(AvailableUSBComPortList) + 1)
                For i = LBound(AvailableUSBComPortList) To UBound(AvailableUSBComPortList)
                    ComItemIndex = FenetreComConfig.CboSelectUSBComPort.Items.Add(UCase(AvailableUSBComPortList(i)))
                    ' "COM3" becomes 3 by implicit conversion to Byte. A name that does not reduce
                    ' to a number from 0 to 255 throws and ends this block, leaving the list
                    ' partly filled.
                    ComNumber = Replace(UCase(AvailableUSBComPortList(i)), "COM", "")
                    ' The list is Sorted: the numbers of the items placed after ComItemIndex move down one slot with them.
                    Array.Copy(FenetreComConfig.CboSelectUSBComPort.Tag, ComItemIndex, FenetreComConfig.CboSelectUSBComPort.Tag, ComItemIndex + 1, i - ComItemIndex)
                    FenetreComConfig.CboSelectUSBComPort.Tag(ComItemIndex) = ComNumber
                Next
                If FenetreComConfig.CboSelectUSBComPort.Items.Count >= 1 Then FenetreComConfig.CboSelectUSBComPort.SelectedIndex = 0
                FenetreComConfig.Lbl_USB_Info.Text = Translate(LangueCourante, "ComConfig", "Interface", 23, "", "", "", "")
                FenetreComConfig.Btn_RefreshUSB.Visible = False

            Else
                FenetreComConfig.Lbl_USB_Info.Text = Translate(LangueCourante, "ComConfig", "Interface", 24, "", "", "", "")
                FenetreComConfig.Btn_RefreshUSB.Visible = True
            End If
            AddHandler TimerSurveillanceUSB.Elapsed, New ElapsedEventHandler(AddressOf TimerSurveillanceUSB_Tick)
            TimerSurveillanceUSB.Interval = 100
        Catch ex As Exception
            MessageToLogFile("USBManagement.InitComConfigInterface procedure failed (" & ex.Message & ")")
        End Try


        Try

            ' For type "4" the last used port is reselected by its COM number. The selection is
            ' cleared first, so nothing stays selected when that port is gone.
            If LastPeripheralType = "4" Then
                If FenetreComConfig.CboSelectUSBComPort.Items.Count > 0 Then
                    'from the loop of the USB ports available, select the one used for the last cnx
                    Dim LastComNumber As Byte = Replace(UCase(LastPeripheralParam(0)), "COM", "")
                    FenetreComConfig.CboSelectUSBComPort.SelectedIndex = -1
                    For i = 0 To FenetreComConfig.CboSelectUSBComPort.Items.Count - 1
                        If FenetreComConfig.CboSelectUSBComPort.Tag(i) = LastComNumber Then
                            FenetreComConfig.CboSelectUSBComPort.SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch
            MessageToLogFile("USBManagement.InitComConfigInterface Procedure failed!")
        End Try
    End Sub


#Region "Function/Sub to manage the USB Device"
    ''' <summary>
    ''' Noms "COMn" des ports COM virtuels USB (Win32_SerialPort dont le PNPDeviceID commence par USB),
    ''' Nothing s'il n'y en a aucun ou si WMI échoue.
    ''' </summary>
    Public Function USBComPortAvailable() As String()
        Dim Liste As New List(Of String)
        Try
            For Each WmiUSBDevice As ManagementObject In New ManagementObjectSearcher("root\cimv2", "SELECT * FROM Win32_SerialPort").Get
                If UCase(CStr(WmiUSBDevice("PNPDeviceID"))).StartsWith("USB") Then Liste.Add(CStr(WmiUSBDevice("DeviceID")))
            Next
        Catch ex As Exception
            MessageToLogFile("USBComPortAvailable procedure failed (" & ex.Message & ")")
        End Try
        If Liste.Count = 0 Then Return Nothing
        Return Liste.ToArray
    End Function

    ''' <summary>
    ''' Ouvre le port USB choisi et lance sa surveillance.
    ''' </summary>
    Public Function USB_Connect() As Boolean
        Try
            If ComPort.IsOpen Then ComPort.Close()
            ComPort.PortName = "COM" & FenetreComConfig.CboSelectUSBComPort.Tag(FenetreComConfig.CboSelectUSBComPort.SelectedIndex)
            ComPort.Open()
            TimerSurveillanceUSB.Enabled = True
            CommunicationConfig.PeripheralType = 4
            CommunicationConfig.PeripheralState = 1
            CommunicationConfig.PeripheralInfos = ComPort.PortName
            USB_Connect = True
        Catch ex As Exception
            CommunicationConfig.PeripheralType = -1
            CommunicationConfig.PeripheralInfos = ""
            CommunicationConfig.PeripheralState = -1
            USB_Connect = False
            MessageToLogFile("USB_Connect procedure failed (" & ex.Message & ")")
        End Try
    End Function

    ''' <summary>
    ''' Elapsed runs on a thread-pool thread; the flag skips a tick while the previous check is
    ''' still running.
    ''' </summary>
    Private Sub TimerSurveillanceUSB_Tick(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If SurveillanceUSBEnCours Then Exit Sub
        SurveillanceUSBEnCours = True
        SurveillanceUSB()
        SurveillanceUSBEnCours = False
    End Sub

    ''' <summary>
    ''' While the port is open, it is closed once Win32_SerialPort no longer lists it. While it is
    ''' closed, every tick tries to open it again, so the link returns when the device is plugged
    ''' back in.
    ''' </summary>
    Private Sub SurveillanceUSB()
        Dim SearchUSBPorts As ManagementObjectSearcher
        Dim WmiUSBDevice As ManagementObject
        Dim ComPortName As String
        Dim ComPortExist As Boolean
        Try
            If ComPort.IsOpen Then
                ComPortName = ComPort.PortName
                ComPortExist = False
                SearchUSBPorts = New ManagementObjectSearcher("root\cimv2", "SELECT * FROM Win32_SerialPort")
                For Each WmiUSBDevice In SearchUSBPorts.Get
                    ' Matching the quoted DeviceID keeps COM1 from matching COM10.
                    If InStr(WmiUSBDevice.ToString, "DeviceID=""" & ComPortName & """") <> 0 Then
                        ComPortExist = True
                        Exit For
                    End If
                Next
                If ComPortExist = False Then
                    Try
                        ComPort.Close()
                    Catch ex As Exception
                        Exit Sub
                    End Try
                    Exit Sub
                End If
            Else
                Try
                    ComPort.Open()
                Catch ex As Exception
                    MessageToLogFile("TimerSurveillanceUSB_Tick: Reopen failed (" & ex.Message & ")")
                End Try
            End If
        Catch ex As Exception
            MessageToLogFile("TimerSurveillanceUSB_Tick procedure failed (" & ex.Message & ")")
        End Try
    End Sub

    ''' <summary>
    ''' The watch is stopped before closing, or its next tick would reopen the port, also when the
    ''' watch had already closed it.
    ''' </summary>
    Public Sub USB_Disconnect()
        Try
            TimerSurveillanceUSB.Enabled = False
            If ComPort.IsOpen Then
                ComPort.Close()
            End If
        Catch ex As Exception
            TimerSurveillanceUSB.Enabled = False
            MessageToLogFile("Error in USB_DisconnectProcedure (" & ex.Message & ")")
        End Try
    End Sub

#End Region

#Region "Couche de lignaison (USB)"
    '.............................................................................................................
    '                                            Envoie d'une trame SDO  (USB)
    '.............................................................................................................
    'Purpose: Envoie d'une trame SDO 
    '------------------------------------------------------------------------------------------------
    'Inputs       : NodeId, Index, SousIndex
    'Inputs/Output: Donnees
    'Outputs      : Résultat de l'échange
    Public Function Send_USB_SDO(ByVal ClientNumber As Short, ByVal NodeId As Short, ByVal Index As UInt16, ByVal SousIndex As UInt16, ByVal NbOctets As Integer, ByRef Donnees() As Byte) As Boolean
        Dim nextRSsegment As Byte                       'Toggle bit pour la trame trasmise
        Dim PartialChecksum As Byte                     'Msg type
        Dim RSEndBit As Byte                            'Signalisation du toggle bit
        Dim i As Integer                                'Indexteur pour Lecture du buffer de message
        Dim LongueurTotale As Double                    'Longueur des messages à envoyer 
        Dim TimeSend As Double                          'Vérification si trame doit être envoyée
        Dim N As Byte                                   'Nb Octets inutilisés
        Dim LongueurEnvois As Integer                   'Index pour scanner le fichier 
        Dim LastNumOctets As Integer                    'Numéro du dernier octet a envoyer
        Dim Resultat As Boolean = True                  'Resultat de la fonction

        AbortCode = 0                                   'Init code erreur
        Array.Clear(RSSDOServeur, 0, RSSDOServeur.Length)  'Efface le buffer du message
        '-------------------
        ' Envoi de la trame
        '-------------------
        RSSDOClient(0) = c_RS_M_START_MARK              '(0x4D) représente l'envoie d'une requete par le ComPort vers le Drive
        RSSDOClient(1) = c_RS_M2SMSGTYPE
        RSSDOClient(2) = NodeId                         'Adressage du RS dans le réseau 
        Try
            ' A failed open is only logged; the first Write then throws and the exchange returns
            ' False.
            If Not ComPort.IsOpen Then ComPort.Open()
            ' For object 5F30 subindex 1 or 2, the port watch is stopped and the port is closed at
            ' the end, both on success and on the ERR_SEND path. For any other object the watch is
            ' started.
            If (Index = &H5F30S And SousIndex = &H2S) Or (Index = &H5F30S And SousIndex = &H1S) Then
                TimerSurveillanceUSB.Enabled = False
            Else
                TimerSurveillanceUSB.Enabled = True
            End If
        Catch ex As Exception
            MessageToLogFile("Send_USB_SDO_1 : " & ex.Message)
        End Try
        'Vide éventuellement le buffer de réception COM
        Try
            ' Stale bytes are dropped so that the first byte read belongs to the reply to this
            ' request.
            ComPort.DiscardInBuffer()
        Catch
        End Try

        '----------------------------
        ' Description des variables  
        '----------------------------
        'RSRTXIndex :       Index dans le buffer de réception
        'RSSDOClient(0) :   Toujours (0x4D) représente l'envoie d'une requete par le ComPort vers le Drive
        'RSSDOClient(1) :   Type de message
        'RSSDOClient(3) :   Flag pour identifier ou est le dernier message et si il est toggle

        '-----------------
        ' Ecriture ou Lecture SDO
        '-----------------
        If NbOctets <> 0 Then                                               'Ecriture de données
            Try
                If NbOctets <= 4 Then
                    N = (4 - NbOctets)                                  'Calcule les données non utilisées
                    ' Expedited write: byte 3 is 0x23 with the count of unused data bytes in bits
                    ' 2 and 3. Example: NbOctets = 2 gives N = 2 and byte 3 = 0x23 Or 8 = 0x2B;
                    ' bytes 9 and 10 are sent as zero.
                    RSSDOClient(3) = &H23S Or N * 4S                    'message complet
                    RSSDOClient(4) = Index And &HFFS                    'octet de poids faible de l'index
                    RSSDOClient(5) = (Index \ &H100S) And &HFFS         'octet de poids fort de l'index
                    RSSDOClient(6) = SousIndex And &HFFS                'sous-index
                    RSSDOClient(7) = Donnees(0)                         'octet 0
                    If NbOctets >= 2 Then
                        RSSDOClient(8) = Donnees(1)                     'octet 1
                    Else
                        RSSDOClient(8) = 0S                             'octet 1 non utilisé
                    End If
                    If NbOctets >= 3 Then
                        RSSDOClient(9) = Donnees(2)                     'octet 2
                    Else
                        RSSDOClient(9) = 0S                             'octet 2 non utilisé
                    End If
                    If NbOctets = 4 Then
                        RSSDOClient(10) = Donnees(3)                    'octet 3
                    Else
                        RSSDOClient(10) = 0S                            'octet 3 non utilisé
                    End If
                    RSSDOClient(11) = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(3) Xor RSSDOClient(4) Xor _
                        RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor _
                        RSSDOClient(9) Xor RSSDOClient(10)             'OU exclusif de contrôle de parité
                    ComPort.Write(RSSDOClient, 0S, 12S)
                    If Not LectureRSMessageQueue() Then GoTo ERR_SEND
                    If RSSDOServeur(3) = &H80S Then
                        ' The abort code is little-endian in bytes 7 to 10: bytes 01 02 03 04 give
                        ' &H04030201.
                        AbortCode = RSSDOServeur(7) + RSSDOServeur(8) * 256 + RSSDOServeur(9) * 65536 + RSSDOServeur(10) * 16777216
                        GoTo ERR_SEND
                    End If


                Else                                                    'Ecriture de N octets
                    ' A segmented write starts with 0x21 and the 16-bit total length in bytes 7
                    ' and 8. The drive must answer 0x60 before any segment is sent.
                    RSSDOClient(3) = &H21S                              'message initial
                    RSSDOClient(4) = Index And &HFFS                    'octet de poids faible de l'index
                    RSSDOClient(5) = (Index \ &H100S) And &HFFS         'octet de poids fort de l'index
                    RSSDOClient(6) = SousIndex And &HFFS                'sous-index
                    RSSDOClient(7) = NbOctets And &HFFS                 'Longueur totale du message (poids faible)
                    RSSDOClient(8) = (NbOctets \ &H100S) And &HFFS      'Longueur totale du message (poids fort)
                    RSSDOClient(9) = &H0S                               'octet non utilisé
                    RSSDOClient(10) = &H0S
                    RSSDOClient(11) = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(3) Xor RSSDOClient(4) Xor _
                        RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor _
                        RSSDOClient(9) Xor RSSDOClient(10)             'OU exclusif de contrôle de parité
                    ComPort.Write(RSSDOClient, 0S, 12S)
                    If Not LectureRSMessageQueue() Then GoTo ERR_SEND
                    If RSSDOServeur(3) = &H80S Then AbortCode = RSSDOServeur(7) + RSSDOServeur(8) * 256 + RSSDOServeur(9) * 65536 + RSSDOServeur(10) * 16777216 : GoTo ERR_SEND 'erreur 
                    If RSSDOServeur(3) <> &H60S Then GoTo ERR_SEND
                    'message intermédiaire
                    'THERE IS NO BREAK BETWEEN NOTIFICATION AND EOP
                    nextRSsegment = 1S                                  'Segment toggle d'où bit toggle
                    RSEndBit = 0S                                       'Défini l'index du buffer à transmettre
                    i = 0S
                    LongueurEnvois = 0S
                    LastNumOctets = NbOctets
                    ' Each segment carries up to 7 bytes. Byte 3 holds the end flag in bit 0, the
                    ' unused count in bits 1 to 3 and the toggle in bit 4; the toggle starts at 0
                    ' and alternates. Example with NbOctets = 10: the first segment sends bytes 0
                    ' to 6 with byte 3 = 0x00. The second sends bytes 7 to 9 with N = 4 and byte 3
                    ' = 1 + 8 + 0x10 = 0x19.
                    Do
                        ' DoEvents keeps the window responsive, but other UI events can run before
                        ' this exchange ends.
                        Application.DoEvents()
                        ' This branch is reached only with NbOctets from 5 to 7, which fit in one
                        ' final segment; for 5 bytes, byte 3 is 1 + 2*2 = 0x05.
                        If NbOctets <= 7 Then                               'Défini si c'est le dernier message
                            nextRSsegment = 0S                              'à transmettre
                            RSEndBit = 1S
                            N = (7S - NbOctets)
                        Else
                            If nextRSsegment = 0S Then
                                nextRSsegment = 1S
                            Else
                                nextRSsegment = 0S
                            End If
                            i = LongueurEnvois
                            If NbOctets - LongueurEnvois > 7 Then
                                N = 0S
                            Else
                                RSEndBit = 1S
                                N = 7S - ((NbOctets) - LongueurEnvois)
                            End If
                        End If
                        LongueurEnvois = LongueurEnvois + 7 - N
                        RSSDOClient(3) = (RSEndBit + N * 2S + nextRSsegment * &H10S)
                        If i <= (NbOctets - 1) Then
                            RSSDOClient(4) = Donnees(i)                    'octet 0
                        Else
                            RSSDOClient(4) = 0S                            'octet 1 non utilisé
                        End If
                        If i + 1 <= (NbOctets - 1) Then
                            RSSDOClient(5) = Donnees(i + 1)
                        Else
                            RSSDOClient(5) = 0S                            'octet 1 non utilisé
                        End If
                        If i + 2 <= (NbOctets - 1) Then
                            RSSDOClient(6) = Donnees(i + 2)
                        Else
                            RSSDOClient(6) = 0S                            'octet 1 non utilisé
                        End If
                        If i + 3 <= (NbOctets - 1) Then
                            RSSDOClient(7) = Donnees(i + 3)
                        Else
                            RSSDOClient(7) = 0S                            'octet 1 non utilisé
                        End If
                        If i + 4 <= (NbOctets - 1) Then
                            RSSDOClient(8) = Donnees(i + 4)
                        Else
                            RSSDOClient(8) = 0S                            'octet 1 non utilisé
                        End If
                        If i + 5 <= (NbOctets - 1) Then
                            RSSDOClient(9) = Donnees(i + 5)
                        Else
                            RSSDOClient(9) = 0S                            'octet 1 non utilisé
                        End If
                        If i + 6 <= (NbOctets - 1) Then
                            RSSDOClient(10) = Donnees(i + 6)
                        Else
                            RSSDOClient(10) = 0S                           'octet 1 non utilisé
                        End If
                        RSSDOClient(11) = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(3) Xor RSSDOClient(4) Xor _
                            RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor _
                            RSSDOClient(9) Xor RSSDOClient(10)             'OU exclusif de contrôle de parité
                        ComPort.Write(RSSDOClient, 0S, 12S)
                        ' Only an abort reply ends the transfer early; any other reply lets the
                        ' next segment go.
                        If Not LectureRSMessageQueue() Then GoTo ERR_SEND
                        If RSSDOServeur(3) = &H80S Then AbortCode = RSSDOServeur(7) + RSSDOServeur(8) * 256 + RSSDOServeur(9) * 65536 + RSSDOServeur(10) * 16777216 : GoTo ERR_SEND 'erreur 
                        ' Progress is reported only for transfers of 50 bytes or more, at most
                        ' once a second. LastNumOctets is the count still to send. TimeSend starts
                        ' at 0, so the first segment normally reports at once.
                        If NbOctets >= 50 Then
                            LastNumOctets = NbOctets - LongueurEnvois
                            If IdentClient(ClientNumber).WithNotification Then
                                If System.Math.Abs(TimeSend - Microsoft.VisualBasic.DateAndTime.Timer) > 1 Then ' On prévient le client toutes les secondes de l'avancée des transferts
                                    IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctets, LastNumOctets)
                                    TimeSend = Microsoft.VisualBasic.DateAndTime.Timer
                                End If
                            End If
                        End If
                    Loop While Not (RSEndBit = 1S)
                    ' The final report with 0 remaining is sent for any size when notifications
                    ' are on.
                    If IdentClient(ClientNumber).WithNotification Then
                        IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctets, 0)
                    End If
                End If

                Try
                    If (Index = &H5F30S And SousIndex = &H2S) Or (Index = &H5F30S And SousIndex = &H1S) Then 'Si flashage des données
                        ComPort.Close()
                    End If
                Catch ex As Exception
                    MessageToLogFile("Send_USB_SDO_2 : " & ex.Message)
                End Try


            Catch ex As Exception
                MessageToLogFile("Send_USB_SDO: Writing error!")
                Resultat = False
            End Try


        Else                                                                  'Lecture de données

            Try
                'message initial
                RSSDOClient(3) = &H40S                              'Lecture de N octets
                RSSDOClient(4) = Index And &HFFS                    'octet de poids faible de l'index
                RSSDOClient(5) = (Index \ &H100S) And &HFFS         'octet de poids fort de l'index
                RSSDOClient(6) = SousIndex And &HFFS                'sous-index
                RSSDOClient(7) = 0S                                 'octet 0
                RSSDOClient(8) = 0S                                 'octet 1
                RSSDOClient(9) = 0S                                 'octet 2
                RSSDOClient(10) = 0S                                'octet 3
                RSSDOClient(11) = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(3) Xor RSSDOClient(4) Xor _
                RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor _
                RSSDOClient(9) Xor RSSDOClient(10)    'OU exclusif de contrôle de parité
                ComPort.Write(RSSDOClient, 0S, 12S)
                If Not LectureRSMessageQueue() Then GoTo ERR_SEND
                If RSSDOServeur(3) = &H80S Then AbortCode = RSSDOServeur(7) + RSSDOServeur(8) * 256 + RSSDOServeur(9) * 65536 + RSSDOServeur(10) * 16777216 : GoTo ERR_SEND 'erreur 
                ' Expedited read reply: bits 2 and 3 of byte 3 hold the unused count. Example:
                ' byte 3 = 0x4B gives N = 2, so reply bytes 7 and 8 become Donnees(0) and
                ' Donnees(1), and IndexBufferLecture = 1.
                If ((RSSDOServeur(3) And &HF3S) = &H43S) Then
                    'cas d'un message comprenant une donnée unique
                    N = ((RSSDOServeur(3) \ 4S) And &H3S)
                    ReDim Donnees(4S - N - 1S)
                    For i = 4S To 7S - N
                        Donnees(i - 4S) = RSSDOServeur(i + 3S)
                    Next
                    IndexBufferLecture = 3S - N
                ElseIf ((RSSDOServeur(3) And &HF3S) = &H41S) Or ((RSSDOServeur(3) And &HF3S) = &H40S) Then
                    'cas d'un message comprenant plusieurs données
                    If (RSSDOServeur(3) And &HF3S) = &H41S Then
                        ' 0x41 gives the total size, little-endian in bytes 7 to 10. 0x40 gives
                        ' none, so LongueurTotale stays 0 and only the final progress report is
                        ' sent.
                        LongueurTotale = (CDbl(RSSDOServeur(10)) * 16777216 + CDbl(RSSDOServeur(9)) * 65536 + CDbl(RSSDOServeur(8)) * 256 + RSSDOServeur(7))
                    Else
                        LongueurTotale = 0
                    End If
                    nextRSsegment = 0S
                    RSSDOClient(4) = 0S
                    RSSDOClient(5) = 0S
                    RSSDOClient(6) = 0S
                    RSSDOClient(7) = 0S
                    RSSDOClient(8) = 0S
                    RSSDOClient(9) = 0S
                    RSSDOClient(10) = 0S
                    ' PartialChecksum holds the XOR of every request byte except byte 3, so each segment
                    ' check byte is PartialChecksum Xor byte 3.
                    PartialChecksum = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(4) Xor _
                        RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor _
                        RSSDOClient(9) Xor RSSDOClient(10)
                    ' IndexBufferLecture is the index of the last byte stored, so -1 means none
                    ' yet.
                    IndexBufferLecture = -1S
                    'messages intermédiaires 
                    Do
                        Application.DoEvents()
                        ' Upload segment requests alternate 0x60 and 0x70, starting with 0x60.
                        RSSDOClient(3) = &H60S + nextRSsegment * &H10S 'toggle bit idem + 5 unused + NoEndBit*1 ou EndBit*0
                        RSSDOClient(11) = PartialChecksum Xor RSSDOClient(3)       'OU exclusif de contrôle de parité
                        ComPort.Write(RSSDOClient, 0S, 12S)
                        If Not LectureRSMessageQueue() Then GoTo ERR_SEND
                        If RSSDOServeur(3) = &H80S Then AbortCode = RSSDOServeur(7) + RSSDOServeur(8) * 256 + RSSDOServeur(9) * 65536 + RSSDOServeur(10) * 16777216 : GoTo ERR_SEND 'erreur
                        ' A segment is kept only if its toggle bit (0x10) matches the request; a
                        ' mismatched reply adds no data.
                        If ((RSSDOServeur(3) And &H10S) = &H10S And nextRSsegment = 1S) Or ((RSSDOServeur(3) And &H10S) = 0S And nextRSsegment = 0S) Then
                            ' Example: byte 3 = 0x1B gives N = (0x1B \ 2) And 7 = 5, so reply
                            ' bytes 4 and 5 are appended; bit 0 also marks it as the last segment.
                            N = (RSSDOServeur(3) \ 2S) And &H7S
                            ReDim Preserve Donnees(IndexBufferLecture + 7S - N)
                            For i = 1S To 7S - N
                                Donnees(IndexBufferLecture + i) = RSSDOServeur(i + 3S)
                            Next
                            IndexBufferLecture = IndexBufferLecture + 7S - N
                        End If
                        If nextRSsegment = 0S Then nextRSsegment = 1S Else nextRSsegment = 0S
                        RSEndBit = (RSSDOServeur(3) And &H1S)
                        If LongueurTotale >= 50 Then
                            ' Bytes still to come are LongueurTotale minus the IndexBufferLecture
                            ' + 1 bytes already stored.
                            LastNumOctets = LongueurTotale - (IndexBufferLecture + 1)
                            If IdentClient(ClientNumber).WithNotification Then
                                If System.Math.Abs(TimeSend - Microsoft.VisualBasic.DateAndTime.Timer) > 1 Then
                                    IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(LongueurTotale, LastNumOctets)
                                    TimeSend = Microsoft.VisualBasic.DateAndTime.Timer
                                End If
                            End If
                        End If
                    Loop While RSEndBit <> 1S
                    If IdentClient(ClientNumber).WithNotification Then
                        IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(LongueurTotale, 0)
                    End If
                Else
                    ' Any other reply is treated as an abort, and bytes 7 to 10 are taken as the
                    ' code.
                    AbortCode = RSSDOServeur(7) + RSSDOServeur(8) * 256 + RSSDOServeur(9) * 65536 + RSSDOServeur(10) * 16777216
                    GoTo ERR_SEND
                End If
                Try
                    If (Index = &H5F30S And SousIndex = &H2S) Or (Index = &H5F30S And SousIndex = &H1S) Then
                        ComPort.Close()
                    End If
                Catch ex As Exception
                    MessageToLogFile("Send_USB_SDO_3 : " & ex.Message)
                End Try

            Catch ex As Exception
                MessageToLogFile("Send_USB_SDO: Reading error!")
                Resultat = False
            End Try

        End If

        Send_USB_SDO = Resultat
        Exit Function
' LongueurTotale is set only on the read path, so a failed write never sends the closing progress
' report from here.
ERR_SEND:
        Resultat = False
        'Message d'erreur
        MessageToLogFile("Send_USB_SDO: Error with object " & Hex(Index) & "/" & Hex(SousIndex))
        If LongueurTotale >= 50 And IdentClient(ClientNumber).WithNotification Then
            IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(LongueurTotale, 0)
        End If
        ' For object 5F30 subindex 1 or 2 the user also gets a message box, which blocks until
        ' closed.
        If (Index = &H5F30S And SousIndex = &H2S) Or (Index = &H5F30S And SousIndex = &H1S) Then
            MsgBox(Translate(LangueCourante, "ComConfig", "Messages", 2, "", "", "", ""), MsgBoxStyle.Exclamation)
        End If
        Try
            If (Index = &H5F30S And SousIndex = &H2S) Or (Index = &H5F30S And SousIndex = &H1S) Then 'Si flashage des données
                ComPort.Close()
            End If
        Catch ex As Exception
            MessageToLogFile("Send_USB_SDO_4 : " & ex.Message)
        End Try

        Send_USB_SDO = Resultat
    End Function

    '.............................................................................................................
    '                                        Retransmet la dernière trame   (USB)
    '.............................................................................................................
    'Purpose: Retransmet la dernière trame
    '.............................................................................................................
    Private Sub RetranstmitMsg()
        ' Resends the 12 bytes currently held in RSSDOClient after emptying the receive buffer.
        Try
            ComPort.DiscardInBuffer()
            'Retransmet la trame précédente
            ComPort.Write(RSSDOClient, 0S, 12S)             'retransmission de la requette
        Catch
            MessageToLogFile("RetransmitMsg: Error!")
        End Try
    End Sub

    '.............................................................................................................
    '                                        Transmet la trame d'erreur     (USB)
    '.............................................................................................................
    'Purpose: Transmet la trame d'erreur 
    '.............................................................................................................
    Private Sub TranstmitErrFrame()
        ' The receive buffer is emptied first so that leftover bytes of the rejected frame are not
        ' read as the start of the next one.
        Try
            ComPort.DiscardInBuffer()
            Dim ErrFrame() As Byte = {RSSDOClient(0), c_RS_ERRMSGTYPE, RSSDOClient(2), c_RS_ERRMSGTYPE Xor RSSDOClient(2)}
            ComPort.Write(ErrFrame, 0S, 4S)
        Catch
            MessageToLogFile("RetransmitMsg: Error!")
        End Try
    End Sub


    '..............................................................................................................
    '                                   Lecture de la file d'attente du port série  (USB)
    '..............................................................................................................
    'Purpose: Lecture de la file d'attente du port série
    '..............................................................................................................

    Private Function LectureRSMessageQueue() As Boolean
        ' Receives one drive reply into RSSDOServeur, byte by byte. Returns True only when a
        ' 12-byte frame with a valid XOR has arrived. Returns False once CommError is set or on
        ' any runtime error. ReqErrCpt and RspErrCpt are module fields, so their error history
        ' carries over from one exchange to the next.
        Dim blnError, blnExit, GetNewMsg As Boolean             'Boolean pour le traitement du buffer de réception
        Dim bytesTemp() As Byte                                 'Variable temporaire de lecture du port COM
        Dim LastCheckTime As Date                               '
        ReDim bytesTemp(1S)
        blnError = False
        On Error GoTo lineError
        RSRTXIndex = 0S                                         'Place dans le buffer à 0
        GetNewMsg = False
        CommError = False                                       'Initialisation du flag d'erreur de com
        'Make sure that the trame is received in a specific time
        LastCheckTime = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
        ' A counter at 65535 is reset, because adding to it would overflow UInt16 and land in
        ' lineError.
        If RspErrCpt = 65535US Then RspErrCpt = 0US
        If ReqErrCpt = 65535US Then ReqErrCpt = 0US
        Do
            'Lecture du port série en tenant compte de ce qui a déjà été lu 
            If ComPort.BytesToRead > 0 Then
                ComPort.Read(bytesTemp, 0S, 1S)
                ' While fewer than four bytes are held, any 0x53 byte restarts the frame at
                ' position 1. Bytes before the first 0x53 are dropped.
                If RSRTXIndex < 4S Then
                    If bytesTemp(0S) = c_RS_S_START_MARK Then   'recherche de la marque de début de message
                        RSSDOServeur(0S) = c_RS_S_START_MARK
                        RSRTXIndex = 1S
                    Else
                        'test des octets reçus
                        If (RSRTXIndex > 0) Then
                            RSSDOServeur(RSRTXIndex) = bytesTemp(0S)
                            RSRTXIndex = RSRTXIndex + 1S
                            ' The header is the start mark, type, node and one more byte. It is
                            ' accepted if the type is 0x86 or 0x0E and the node equals
                            ' RSSDOClient(2). For type 0x0E, byte 3 must also be the XOR of bytes
                            ' 1 and 2.
                            If RSRTXIndex = 4S Then
                                If Not (RSSDOServeur(1S) = c_RS_S2MMSGTYPE) And Not (RSSDOServeur(1S) = c_RS_ERRMSGTYPE) Or _
                                    Not (RSSDOServeur(2S) = RSSDOClient(2S)) Or _
                                    ((RSSDOServeur(1S) = c_RS_ERRMSGTYPE) And (Not RSSDOServeur(3S) = (RSSDOServeur(1S) Xor RSSDOServeur(2S)))) Then
                                    'Mauvais type de trame ou erreur de protocole ou erreur de parité
                                    'Un O signale la fin du cycle de lecture
                                    RspErrCpt = RspErrCpt + 10US
                                    ' Ten header errors in a row (10 each, limit 100) end the
                                    ' read. Before that, the drive is sent an error frame and the
                                    ' header search restarts with a fresh timeout.
                                    If RspErrCpt >= 0100US Then CommError = True Else TranstmitErrFrame() : RSRTXIndex = 0S : LastCheckTime = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
                                End If
                                ' A well-formed 0x0E frame means the drive rejected the last
                                ' request. It is counted in ReqErrCpt and the request is sent
                                ' again.
                                If RSSDOServeur(1S) = c_RS_ERRMSGTYPE AndAlso _
                                    RSSDOServeur(2S) = RSSDOClient(2S) And _
                                    RSSDOServeur(3S) = (RSSDOServeur(1S) Xor RSSDOServeur(2S)) Then
                                    ReqErrCpt = ReqErrCpt + 10US
                                    If ReqErrCpt >= 0100US Then CommError = True Else RetranstmitMsg() : RSRTXIndex = 0S : LastCheckTime = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
                                End If

                            End If
                        End If
                    End If
                ElseIf RSRTXIndex < 12S Then
                    RSSDOServeur(RSRTXIndex) = bytesTemp(0S)
                    RSRTXIndex = RSRTXIndex + 1S
                End If
            End If
            ' The check byte is the XOR of bytes 1 to 10; the start mark is not part of it. Every
            ' request built in Send_USB_SDO follows the same rule.
            If RSRTXIndex = 12S Then
                'Le message complet a été reçu 
                If RSSDOServeur(11S) = (RSSDOServeur(1S) Xor
                    RSSDOServeur(2S) Xor
                    RSSDOServeur(3S) Xor
                    RSSDOServeur(4S) Xor
                    RSSDOServeur(5S) Xor
                    RSSDOServeur(6S) Xor
                    RSSDOServeur(7S) Xor
                    RSSDOServeur(8S) Xor
                    RSSDOServeur(9S) Xor
                    RSSDOServeur(10S)) Then
                    ' Each valid frame takes one off both counters, so one error (+10) is forgiven
                    ' only after ten good frames.
                    If ReqErrCpt > 0US Then ReqErrCpt = ReqErrCpt - 1US
                    If RspErrCpt > 0US Then RspErrCpt = RspErrCpt - 1US
                    GetNewMsg = True
                Else
                    RspErrCpt = RspErrCpt + 10US
                    If RspErrCpt >= 0100US Then CommError = True Else TranstmitErrFrame() : RSRTXIndex = 0S : LastCheckTime = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
                End If
            ElseIf Date.UtcNow > LastCheckTime Then 'Lecture 
                ' A timeout adds 35 against a limit of 200. From zero, the counts 35, 70, 105, 140
                ' and 175 each cause a retransmit, and the sixth timeout (210) ends the read with
                ' CommError. The header and parity checks use the same counter with a limit of
                ' 100, so one bad frame after three timeouts already ends the read.
                RspErrCpt = RspErrCpt + 35US
                If RspErrCpt >= 0200US Then CommError = True Else RetranstmitMsg() : RSRTXIndex = 0S : LastCheckTime = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
            End If
        Loop While (Not GetNewMsg) And (Not CommError)

        LectureRSMessageQueue = GetNewMsg
        Exit Function

lineError:
        'Error Handle
        MessageToLogFile("LectureRSMessageQueue(USB): Error!")
        ' blnError is never set, so a runtime error always returns False.
        LectureRSMessageQueue = blnError

    End Function
#End Region

End Module
