' Lists serial ports, connects to a drive on one of them and reads or writes indexed parameters
' with it as fixed 12-byte frames. InitComConfigInterface fills the configuration window's port
' and speed lists and keeps each port's number in the port list's Tag. RS232_Connect reads those,
' probes the drive at several baud rates with a read of index &H2300 sub-index 1, and may write a
' new rate there before reopening the port. Parameter exchanges go through Send_RS_SDO, which
' builds each request in the shared RSSDOClient buffer and calls LectureRSMessageQueue to collect
' the reply into RSSDOServeur, with resends and error frames driven by module-level error
' counters. Those counters also give a quality percentage that a tray balloon shows when
' monitoring is on, and RS232_Connect resets them at its end.
Imports System        ' utilise pour Exception
Imports System.IO.Ports
Imports System.Math
Imports System.Threading
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Module ComPortManagement

    '==============================================================================
    ' Gestion des ports de com
    '==============================================================================

    Private AvailableComPortList() As String
    ''' <summary>
    ''' Ports reported by USBComPortAvailable; InitComConfigInterface removes them from the offered
    ''' list.
    ''' </summary>
    Private AvailableUSBComPortList() As String
    ''' <summary>
    ''' Ports that ComPortAvailable could open and close: Nothing when none could, a zero-length
    ''' array if enumeration threw.
    ''' </summary>
    Private TempoComPortList() As String

    ''' <summary>
    ''' Builds AvailableComPortList from the openable ports minus the USB ports, puts the names in
    ''' CboSelectComPort and their numbers in its Tag, fills the speed list, then tries to reselect
    ''' the last used serial port and speed. The two Try blocks are separate, so a failure while
    ''' filling the lists still lets the reselection run on whatever got in.
    ''' </summary>
    Public Sub InitComConfigInterface()

        Dim i As Short, NbAvailable As Integer
        Dim J As Short
        Dim NotInUSBList As Boolean = False
        Dim ComName As String
        Dim ComItemIndex As Long
        Dim ComPortNumber As Byte
        ' traitement des erreurs
        Try

            ' enumeration des ports com physiques disponibles
            AvailableComPortList = Nothing
            AvailableUSBComPortList = USBComPortAvailable()
            TempoComPortList = ComPortAvailable()
            ' construction de la liste finale des com disponibles
            If Not IsNothing(AvailableUSBComPortList) Then
                ' When a USB list exists but no port could be opened, AvailableComPortList stays
                ' Nothing, so the port combo ends up empty and the speed combo is left as it was.
                If Not IsNothing(TempoComPortList) Then
                    ' on supprime les port USB dans la liste des com dispo
                    NbAvailable = 0
                    ' Keeps each openable port whose name has no exact, case-sensitive match in
                    ' the USB list. For example, openable COM1 and COM3 with USB COM3 leaves only
                    ' COM1.
                    For i = LBound(TempoComPortList) To UBound(TempoComPortList)
                        NotInUSBList = True
                        ComName = TempoComPortList(i)
                        For J = LBound(AvailableUSBComPortList) To UBound(AvailableUSBComPortList)
                            If AvailableUSBComPortList(J) = ComName Then
                                NotInUSBList = False
                                Exit For
                            End If
                        Next
                        If NotInUSBList Then
                            ' The list grows by one slot per kept port, so if every port is a USB
                            ' port it stays Nothing rather than empty.
                            ReDim Preserve AvailableComPortList(NbAvailable)
                            AvailableComPortList(NbAvailable) = ComName
                            NbAvailable += 1
                        End If
                    Next
                End If
            Else
                ' With no USB list, every openable port is offered, and Nothing or an empty array
                ' from ComPortAvailable passes straight through.
                AvailableComPortList = TempoComPortList
            End If

            ' affichage dans la combo
            FenetreComConfig.CboSelectComPort.Items.Clear()
            ' The speed list below is only refilled when at least one port is offered.
            If Not IsNothing(AvailableComPortList) Then

                ' on memorise dans le Tag les port com disponibles (n° de com)
                ReDim FenetreComConfig.CboSelectComPort.Tag(UBound(AvailableComPortList) + 1)
                ' remplissage de la combo (visible dans la liste)
                For i = LBound(AvailableComPortList) To UBound(AvailableComPortList)
                    ' recuperation du n° de com
                    ComItemIndex = FenetreComConfig.CboSelectComPort.Items.Add(UCase(AvailableComPortList(i)))
                    ' Strips COM after upper-casing and converts the rest to Byte, so "com5" gives
                    ' 5. A remainder that does not convert to a Byte raises and ends this block in
                    ' the Catch.
                    ComPortNumber = Replace(UCase(AvailableComPortList(i)), "COM", "")
                    ' Tag was sized one past the last port. It is indexed by the position Add
                    ' returns rather than by i, so each number stays paired with its item.
                    FenetreComConfig.CboSelectComPort.Tag(ComItemIndex) = ComPortNumber
                Next

                ' init speed in combo list
                FenetreComConfig.CboSelectComSpeed.Items.Clear()
                FenetreComConfig.CboSelectComSpeed.Items.Add("9600")
                FenetreComConfig.CboSelectComSpeed.Items.Add("19200")
                FenetreComConfig.CboSelectComSpeed.Items.Add("57600")
                FenetreComConfig.CboSelectComSpeed.Items.Add("115200")
                ' Index 1 is 19200. The second Try may replace it with the last used speed.
                FenetreComConfig.CboSelectComSpeed.SelectedIndex = 1

                ' selection des param de la com par defaut (derniere utilisee)
                If FenetreComConfig.CboSelectComPort.Items.Count >= 1 Then
                    ' The first port is the default until the last used one is found below.
                    FenetreComConfig.CboSelectComPort.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            LogFileManagement.MessageToLogFile("ComportManagement.InitComConfigInterface procedure failed (" & ex.Message & ")")
        End Try

        ' selection du port com par default quand on affiche la fenetre de config
        Try
            ' LastPeripheralParam(0) is matched by port number against the Tag entries, so "com3"
            ' selects the item COM3. LastPeripheralParam(1) becomes the speed text even when no
            ' port matches.
            If LastPeripheralType = "0" Then
                ' port COM serie
                If FenetreComConfig.CboSelectComPort.Items.Count > 0 Then
                    ' recuperation du n° de port com
                    ComPortNumber = Replace(UCase(LastPeripheralParam(0)), "COM", "")
                    ' Cleared first so that, if no Tag number matches, no port is selected instead
                    ' of the first one chosen above.
                    FenetreComConfig.CboSelectComPort.SelectedIndex = -1

                    For i = 0 To FenetreComConfig.CboSelectComPort.Items.Count - 1
                        ' on compare le n° de port
                        If FenetreComConfig.CboSelectComPort.Tag(i) = ComPortNumber Then
                            FenetreComConfig.CboSelectComPort.SelectedIndex = i
                            Exit For
                        End If
                    Next
                    ' on selectionne la vitesse du port com serie
                    FenetreComConfig.CboSelectComSpeed.Text = LastPeripheralParam(1)
                End If
            End If
        Catch
            ' This Catch also takes a LastPeripheralParam(0) that does not convert to a Byte.
            LogFileManagement.MessageToLogFile("ComportManagement.InitComConfigInterface procedure failed")
        End Try
    End Sub

    ' Return AvailableGCComPortList array
    Private Function ComPortAvailable() As String()
        ' Starts as Nothing and gains one slot per port that opens, so the function returns
        ' Nothing, not an empty array, when no port could be opened.
        Dim RecupComPortList() As String = Nothing
        Dim AvailablePortList() As String
        Dim NumComPort As Integer
        Dim port As String

        ' Dim as New serial port
        Dim currentCOMPort As New SerialPort

        Try

            ' load com port str array
            AvailablePortList = SerialPort.GetPortNames

            ' get nb com port
            NumComPort = 0
            ' A port counts as available only if it can be opened and closed at this moment. One
            ' held open elsewhere fails Open and is skipped without a log entry.
            For Each port In AvailablePortList
                'Test if comPort avalable 
                currentCOMPort.PortName = port
                Try
                    ' The same SerialPort object, with its default settings, is reused for every
                    ' name; only PortName changes.
                    currentCOMPort.Open()
                    currentCOMPort.Close()
                    ' add COM port on list
                    ReDim Preserve RecupComPortList(NumComPort)
                    RecupComPortList(NumComPort) = port
                    NumComPort = NumComPort + 1
                Catch
                End Try
            Next

            currentCOMPort = Nothing

            ' enumeration ok
            Return RecupComPortList

        Catch ex As Exception
            currentCOMPort = Nothing
            ' on retourne un tableau vide
            ReDim RecupComPortList(-1)
            ' The Catch returns a zero-length array (ReDim to -1). Callers see it as not Nothing,
            ' with UBound -1, so their loops over it do not run.
            LogFileManagement.MessageToLogFile("Error during Com Port enumeration")
            Return RecupComPortList
        End Try

    End Function

    ''' <summary>
    ''' Closes ComPort if it is open and disposes the tray icon. Disposal errors, such as no icon
    ''' having been created because monitoring was off, are ignored.
    ''' </summary>
    Public Sub RS232_Disconnect()

        Try

            ' disabled icon 
            ' deconnection
            If ComPort.IsOpen Then
                ComPort.Close()
                Try
                    notifyIcon1.Dispose()
                Catch
                End Try
            End If

        Catch ex As Exception
            LogFileManagement.MessageToLogFile("Error during RS232_Disconnect")
        End Try

    End Sub


    ''' <summary>
    ''' Opens the port chosen in CboSelectComPort with 8 data bits, no parity and one stop bit,
    ''' finds a baud rate the drive answers at, sets drive and port to the chosen speed and records
    ''' the link in CommunicationConfig. It returns True only on that path. With no answer, no
    ''' offered port or an exception, it closes the port, sets PeripheralType and PeripheralState to
    ''' -1 and returns False. At its end it restores Var_COM_TIMEOUT and resets the error counters
    ''' and the remembered quality.
    ''' </summary>
    Public Function RS232_Connect() As Boolean

        Dim BaudRate As Long
        Dim ComSlaveAdress As Short
        Dim ComPortNumber As Short
        Dim i As Byte
        Dim ComSpeed As Long
        Dim DriveBaudRate As Long
        Dim ConnectionResult As Boolean = False
        Dim BaudList() As Integer
        Dim ReturnedValues() As Byte = Nothing

        ' divise var_com_timeout par 10 car timer enclanche sur no secondes
        Var_COM_TIMEOUT = Var_COM_TIMEOUT / 10

        ' The division above cuts each reply timeout in LectureRSMessageQueue to a tenth while
        ' probing, so a wrong baud rate fails sooner; for example, 30 becomes 3 seconds. The
        ' multiplication at the end restores it.
        If FenetreComConfig.CboSelectComPort.Items.Count >= 1 Then
            Try
                ' get selected com port
                ComPortNumber = FenetreComConfig.CboSelectComPort.Tag(FenetreComConfig.CboSelectComPort.SelectedIndex)

                If ComPort.IsOpen Then
                    ComPort.Close()
                End If
                ' port com sel
                ComPort.PortName = "COM" & ComPortNumber
                ' force parity to none
                ComPort.Parity = IO.Ports.Parity.None
                ' force bits data number to 8
                ComPort.DataBits = 8
                ' force bits stop number to 1
                ComPort.StopBits = IO.Ports.StopBits.One
                ' Set while the port is closed, since SerialPort refuses a new buffer size on an
                ' open port.
                ComPort.ReadBufferSize = 16
                ' ouverture port com
                ' init baud rate possible list
                ReDim BaudList(4)
                ' Entry 0 is the user's chosen speed and is tried first. Entries 1 to 4 repeat the
                ' offered list, so a listed speed is tried twice. A Text that is not a number
                ' raises and ends in the Catch.
                BaudList(0) = CType(FenetreComConfig.CboSelectComSpeed.Text, Integer)
                BaudList(1) = 9600
                BaudList(2) = 19200
                BaudList(3) = 57600
                BaudList(4) = 115200

                ' lock windows
                FenetreComConfig.VerrouillerFenetre()

                ' first connection at a defined baud rates to get current one set
                i = 0
                ' Tries the five rates in order. On success, i stays at the index of the rate that
                ' answered; after five failures it is 5 and ConnectionResult stays False.
                Do
                    If ComPort.IsOpen Then ComPort.Close()
                    ComPort.BaudRate = BaudList(i)
                    ' open com port
                    ComPort.Open()

                    ' Probe: a read (size 0) of index &H2300 sub-index 1 from node 0 for client 0,
                    ' whose reply bytes land in ReturnedValues. With counters at 0 and no answer,
                    ' the first rate takes six timeouts (RspErrCpt 35, 70 … 210) before failing.
                    ' The counters are not reset between rates, so each later rate ends at its
                    ' first timeout or first bad frame.
                    If Send_RS_SDO(0, 0, &H2300, &H1, 0, ReturnedValues) Then
                        ' get connection result
                        ConnectionResult = True
                        Exit Do
                    End If
                    i += 1
                    If i > 4 Then Exit Do
                Loop

                If ConnectionResult Then

                    ' get serial port current speed 
                    If UBound(ReturnedValues) = 3 Then
                        ' Little-endian 32-bit value of the four reply bytes: 00 4B 00 00 gives
                        ' 19200. A reply of any other length gives 0.
                        DriveBaudRate = ReturnedValues(0) * 1 + ReturnedValues(1) * CType(256, Long) + ReturnedValues(2) * CType(65536, Long) + ReturnedValues(3) * CType(16777216, Long)
                    Else
                        DriveBaudRate = 0
                    End If
                    ' set baud speed in registre
                    ComSpeed = CType(FenetreComConfig.CboSelectComSpeed.Text, Integer)
                    ' The new rate is written at the old speed, and only after that is the local
                    ' port switched. In the other order, the two ends would be at different speeds
                    ' when the write goes out. If the drive refuses the write, the port keeps the
                    ' speed the drive answered at.
                    If ComSpeed <> DriveBaudRate Then
                        ' set new baud speed
                        ReturnedValues(0) = ComSpeed And &HFF
                        ' Puts ComSpeed into bytes 0 to 3, least significant first, reusing the
                        ' probe's reply array as the write buffer. For example, 57600 = &HE100
                        ' gives 00 E1 00 00.
                        ReturnedValues(1) = (ComSpeed >> 8) And &HFF
                        ReturnedValues(2) = (ComSpeed >> 16) And &HFF
                        ReturnedValues(3) = (ComSpeed >> 24) And &HFF
                        ' on change la vitesse courante du serveur
                        If Not Send_RS_SDO(0, 0, &H2300, &H1, 4, ReturnedValues) Then ComSpeed = BaudList(i)
                    End If

                    ' set baud speed in serial com
                    ComPort.Close()
                    ' The port is reopened at the final rate: the chosen speed, or BaudList(i) if
                    ' the drive refused it.
                    ComPort.BaudRate = ComSpeed
                    ComPort.Open()

                    ' get connexion state
                    CommunicationConfig.PeripheralType = 0
                    CommunicationConfig.PeripheralState = 1
                    ' For example, "COM3, 19200 baud".
                    CommunicationConfig.PeripheralInfos = "COM" & ComPortNumber & ", " & ComSpeed.ToString & " baud"
                    RS232_Connect = True

                    ' Builds the tray icon only when RSmonitoring is set. The icon stays hidden
                    ' until a balloon is shown.
                    CreateNotifyIcon()

                Else
                    MsgBox(Translate(LangueCourante, "ComConfig", "Messages", 1, "", "", "", ""), MsgBoxStyle.Exclamation)

                    If ComPort.IsOpen Then
                        ComPort.Close()
                    End If
                    ' reset com port state
                    CommunicationConfig.PeripheralType = -1
                    CommunicationConfig.PeripheralInfos = ""
                    CommunicationConfig.PeripheralState = -1
                    RS232_Connect = False
                    ' deverrouille boutton de config (si un pilote est affecte)
                    ' IHM bloquee durant recherche du nom du serveur
                    FenetreComConfig.DeverrouillerFenetre()
                End If

                ' deverrouille boutton de config (si un pilote est affecte)
                ' IHM bloquee durant recherche du nom du serveur
                FenetreComConfig.DeverrouillerFenetre()


            Catch ex As Exception
                ' Exceptions from Open, a non-numeric speed text, or a Tag lookup with no port
                ' selected (SelectedIndex -1) all land here.
                If ComPort.IsOpen Then
                    ComPort.Close()
                End If
                ' on modifie l'etat de la com
                CommunicationConfig.PeripheralType = -1
                CommunicationConfig.PeripheralInfos = ""
                CommunicationConfig.PeripheralState = -1
                RS232_Connect = False
                ' deverrouille boutton de config (si un pilote est affecte)
                ' IHM bloquee durant recherche du nom du serveur
                FenetreComConfig.DeverrouillerFenetre()
                LogFileManagement.MessageToLogFile("RS232_Connect procedure failed (" & ex.Message & ")")
            End Try
        Else
            ' on modifie l'etat de la com
            Try
                ' No port is offered, so nothing is probed; the port is closed and the state
                ' cleared.
                If ComPort.IsOpen Then
                    ComPort.Close()
                End If
                CommunicationConfig.PeripheralType = -1
                CommunicationConfig.PeripheralInfos = ""
                CommunicationConfig.PeripheralState = -1
                RS232_Connect = False
                ' deverrouille boutton de config (si un pilote est affecte)
                ' IHM bloquee durant recherche du nom du serveur
                FenetreComConfig.DeverrouillerFenetre()
            Catch ex As Exception
                ' on modifie l'etat de la com
                CommunicationConfig.PeripheralType = -1
                CommunicationConfig.PeripheralInfos = ""
                CommunicationConfig.PeripheralState = -1
                RS232_Connect = False
                ' deverrouille boutton de config (si un pilote est affecte)
                ' IHM bloquee durant recherche du nom du serveur
                FenetreComConfig.DeverrouillerFenetre()
                LogFileManagement.MessageToLogFile("RS232_Connect procedure failed (" & ex.Message & ")")
            End Try
        End If

        ' remultiplie le TIMEOUT par 10 pour les procedures de com
        Var_COM_TIMEOUT = Var_COM_TIMEOUT * 10
        ' Counters are zeroed after the probe, so errors at wrong baud rates do not weigh on the
        ' quality of the connected link. With MemorizedQualityLevel at 100, the first balloon
        ' appears only if quality drops.
        CommError = False
        ReqErrCpt = 0
        RspErrCpt = 0
        ErrCpt = 0
        MemorizedQualityLevel = 100

    End Function

    '==============================================================================
    ' Ecriture de donnees en SDO
    '==============================================================================
    Dim RSSDOClient(11) As Byte
    ''' <summary>
    ''' Reply buffer: the receiver stores the 12 frame bytes at 0 to 11 and never fills index 12.
    ''' </summary>
    Dim RSSDOServeur(12) As Byte
    ''' <summary>
    ''' The single port used by every send and receive. RS232_Connect configures and opens it;
    ''' RS232_Disconnect closes it.
    ''' </summary>
    Private ComPort As New SerialPort
    ''' <summary>
    ''' Frame layout in both directions: byte 0 start mark (this value from the master, the next
    ''' from the drive), 1 message type, 2 node id, 3 command, 4 to 10 index, sub-index or data, and
    ''' 11 the Xor of bytes 1 to 10, with the start mark left out.
    ''' </summary>
    Private Const c_RS_M_START_MARK As Short = 77
    Private Const c_RS_S_START_MARK As Short = 83
    ''' <summary>
    ''' The receiver compares the reply type with this value. The request type below has the same
    ''' value.
    ''' </summary>
    Private Const c_RS_S2MMSGTYPE As Short = 134     ' Server to master message type
    Private Const c_RS_M2SMSGTYPE As Short = 134     ' Master to server message type
    ''' <summary>
    ''' Type of the 4-byte error frame that either side sends when it rejects a frame. Its fourth
    ''' byte is type Xor node id.
    ''' </summary>
    Const c_RS_ERRMSGTYPE As Short = 14
    ''' <summary>
    ''' Number of reply bytes stored so far in RSSDOServeur; 0 means it is waiting for a start mark.
    ''' </summary>
    Private RSRTXIndex As Short
    ''' <summary>
    ''' Set when a counter reaches its limit in LectureRSMessageQueue, which ends the wait with
    ''' failure.
    ''' </summary>
    Private CommError As Boolean
    ''' <summary>
    ''' Rises by 10 for each error frame from the drive (it rejected our request); at 100 the wait
    ''' stops. It falls by 1 for each good reply.
    ''' </summary>
    Private ReqErrCpt As UShort
    ''' <summary>
    ''' Rises by 10 for each bad header or checksum and by 35 for each timeout. A bad frame stops
    ''' the wait from 100, a timeout from 200. It falls by 1 for each good reply.
    ''' </summary>
    Private RspErrCpt As UShort
    ''' <summary>
    ''' Error weight behind the quality figure: +5 for a bad header, +10 for a bad checksum or a
    ''' timeout, -1 for a good reply. Quality is 100 minus this.
    ''' </summary>
    Private ErrCpt As UShort

    ''' <summary>
    ''' Tray icon made by CreateNotifyIcon. WithEvents keeps the MouseClick handler attached when
    ''' the icon is replaced.
    ''' </summary>
    Private WithEvents notifyIcon1 As NotifyIcon
    ''' <summary>
    ''' Latest quality text, shown again on a click.
    ''' </summary>
    Private MsgForNotifyIcon As String
    ''' <summary>
    ''' Quality of the previous exchange, used to show a balloon when the level climbs back to 100.
    ''' </summary>
    Private MemorizedQualityLevel As Short

    ''' <summary>
    ''' Reads (NbOctets = 0) or writes NbOctets bytes of Donnees at Index and SousIndex on NodeId,
    ''' one 12-byte request and one reply at a time. Writes of 1 to 4 bytes fit one frame; longer
    ''' writes send a size frame and then 7-byte segments. A read takes its data from one reply or
    ''' from segments and replaces Donnees with exactly the bytes received. It returns False on a
    ''' lost link, a drive abort (AbortCode from reply bytes 7 to 10), an unexpected reply or an
    ''' exception. ClientNumber only chooses who gets progress callbacks.
    ''' </summary>
    Public Function Send_RS_SDO(ByVal ClientNumber As Short, ByVal NodeId As Short, ByVal Index As UShort, ByVal SousIndex As UShort, ByVal NbOctets As Integer, ByRef Donnees() As Byte) As Boolean
        ' Procedure de transmission d'une SDO

        Dim Taille As Double
        Dim NbOctetsTotal As Double
        Dim NbOctetsEcrits As Integer
        Dim PartialChecksum As Byte
        Dim ChaineRei As Byte
        Dim ChaineEmi As Byte
        Dim RetourFonction As Boolean
        Dim LastTime As Double
        Dim i, p As Integer
        Dim j As Byte
        Dim DebutTampon As Integer
        Dim compt, NbOctetsSDO As Integer

        'updated on 21/06/08

        RetourFonction = True

        ' AbortCode stays Nothing unless this call gets an abort or an unexpected reply to a read.
        AbortCode = Nothing

        Array.Clear(RSSDOServeur, 0, RSSDOServeur.Length)
        'Envoie de la commande 

        RSSDOClient(0) = c_RS_M_START_MARK
        RSSDOClient(1) = c_RS_M2SMSGTYPE
        RSSDOClient(2) = NodeId

        ' Unread input is dropped so a late reply to an earlier request is not taken as the answer
        ' to this one.
        ComPort.DiscardInBuffer()
        If Not NbOctets = 0 Then

            ' ecriture
            Try
                '£££££ bloc de donnees < 4 octets £££££
                If NbOctets <= 4 Then
                    ' The unused byte count n = 4 - NbOctets goes in bits 2-3 of the command. For
                    ' example, 2 bytes give &H23 Or 8 = &H2B, and 4 bytes give &H23.
                    ChaineEmi = 4 - NbOctets
                    RSSDOClient(3) = &H23 Or (ChaineEmi * 4)                 ' Cmd = Ecriture
                    ' Index goes low byte first, then the sub-index. Every request type opens with
                    ' these three bytes.
                    RSSDOClient(4) = Index And &HFF
                    RSSDOClient(5) = (Index >> 8) And &HFF
                    RSSDOClient(6) = SousIndex And &HFF
                    ' Donnees(0) is read for any size, so Donnees needs at least one element.
                    ' Positions past NbOctets are sent as 0.
                    RSSDOClient(7) = Donnees(0)
                    If NbOctets >= 2 Then RSSDOClient(8) = Donnees(1) Else RSSDOClient(8) = &H0
                    If NbOctets >= 3 Then RSSDOClient(9) = Donnees(2) Else RSSDOClient(9) = &H0
                    If NbOctets = 4 Then RSSDOClient(10) = Donnees(3) Else RSSDOClient(10) = &H0
                    RSSDOClient(11) = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(3) Xor RSSDOClient(4) Xor RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor RSSDOClient(9) Xor RSSDOClient(10)
                    ComPort.Write(RSSDOClient, 0, 12)

                    ' On attent la réponse
                    If Not LectureRSMessageQueue() Then GoTo ExitRS
                    ' Only an abort (&H80) counts as failure here; any other command byte in the
                    ' reply means success.
                    If RSSDOServeur(3) = &H80 Then
                        ' Abort code from reply bytes 7 to 10, least significant first.
                        AbortCode = RSSDOServeur(7) * CType(1, Double) + RSSDOServeur(8) * CType(256, Double) + RSSDOServeur(9) * CType(65536, Double) + RSSDOServeur(10) * CType(16777216, Double)
                        GoTo ExitRS
                    End If
                    ' Fin de l'ecriture
                Else
                    '£££££ bloc de donnees > 4 octets £££££
                    RSSDOClient(3) = &H21 '33      ' Command ecriture données envoyées > 4
                    RSSDOClient(4) = Index And &HFF
                    RSSDOClient(5) = (Index >> 8) And &HFF
                    RSSDOClient(6) = SousIndex And &HFF
                    ' Only bytes 7 and 8 carry the total size, low byte first; bytes 9 and 10 go
                    ' as 0.
                    RSSDOClient(7) = NbOctets And &HFF
                    RSSDOClient(8) = (NbOctets >> 8) And &HFF
                    RSSDOClient(9) = 0
                    RSSDOClient(10) = 0
                    RSSDOClient(11) = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(3) Xor RSSDOClient(4) Xor RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor RSSDOClient(9) Xor RSSDOClient(10)
                    ComPort.Write(RSSDOClient, 0, 12)

                    If Not LectureRSMessageQueue() Then GoTo ExitRS
                    'Test du Acknowledge
                    If RSSDOServeur(3) = &H80 Then
                        AbortCode = RSSDOServeur(7) * CType(1, Double) + RSSDOServeur(8) * CType(256, Double) + RSSDOServeur(9) * CType(65536, Double) + RSSDOServeur(10) * CType(16777216, Double)
                        GoTo ExitRS
                    ElseIf Not RSSDOServeur(3) = (&H60) Then
                        ' Any reply other than the &H60 acknowledgement ends the write without
                        ' setting AbortCode.
                        GoTo ExitRS
                    End If

                    ' compt starts at 1, so the toggle below gives the first segment toggle bit 0.
                    compt = 1
                    ChaineEmi = &H0
                    DebutTampon = 0
                    NbOctetsEcrits = 0
                    NbOctetsSDO = NbOctets
                    LastTime = 0
                    Do
                        Application.DoEvents()

                        ' This branch holds 5 to 7 bytes, so they all go in one last segment with
                        ' toggle 0 and 7 - NbOctets unused bytes.
                        If NbOctets <= 7 Then
                            compt = 0
                            ChaineEmi = &H1
                            ChaineRei = 7 - NbOctets
                        Else
                            ' The toggle flips for every segment (0, 1, 0 …), and DebutTampon
                            ' moves to the first byte not yet sent.
                            If compt = 0 Then compt = 1 Else compt = 0
                            DebutTampon = NbOctetsEcrits

                            ' A segment with more than 7 bytes left is full. Otherwise it is the
                            ' last one, with 7 minus the remainder unused.
                            If NbOctets - NbOctetsEcrits > 7 Then
                                ChaineRei = 0
                            Else
                                ChaineEmi = &H1
                                ChaineRei = 7 - (NbOctets - NbOctetsEcrits)
                            End If
                        End If

                        NbOctetsEcrits = NbOctetsEcrits + 7 - ChaineRei
                        ' Command bits: bit 0 last segment, bits 1-3 unused bytes, bit 4 toggle.
                        ' For NbOctets = 10, the first segment sends bytes 0-6 with command &H00.
                        ' The second sends bytes 7-9 plus four zeros with 1 + 4*2 + &H10 = &H19,
                        ' and the loop ends.
                        RSSDOClient(3) = ChaineEmi + ChaineRei * 2 + compt * &H10
                        ' Positions past the end of the data are padded with 0.
                        If DebutTampon <= NbOctets - 1 Then
                            RSSDOClient(4) = Donnees(DebutTampon)
                        Else
                            RSSDOClient(4) = 0
                        End If

                        If DebutTampon + 1 <= NbOctets - 1 Then
                            RSSDOClient(5) = Donnees(DebutTampon + 1)
                        Else
                            RSSDOClient(5) = 0
                        End If

                        If DebutTampon + 2 <= NbOctets - 1 Then
                            RSSDOClient(6) = Donnees(DebutTampon + 2)
                        Else
                            RSSDOClient(6) = 0
                        End If

                        If DebutTampon + 3 <= NbOctets - 1 Then
                            RSSDOClient(7) = Donnees(DebutTampon + 3)
                        Else
                            RSSDOClient(7) = 0
                        End If

                        If DebutTampon + 4 <= NbOctets - 1 Then
                            RSSDOClient(8) = Donnees(DebutTampon + 4)
                        Else
                            RSSDOClient(8) = 0
                        End If

                        If DebutTampon + 5 <= NbOctets - 1 Then
                            RSSDOClient(9) = Donnees(DebutTampon + 5)
                        Else
                            RSSDOClient(9) = 0
                        End If

                        If DebutTampon + 6 <= NbOctets - 1 Then
                            RSSDOClient(10) = Donnees(DebutTampon + 6)
                        Else
                            RSSDOClient(10) = 0
                        End If

                        RSSDOClient(11) = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(3) Xor RSSDOClient(4) Xor RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor RSSDOClient(9) Xor RSSDOClient(10)

                        ' Each segment waits for its own reply before the next one is built.
                        ComPort.Write(RSSDOClient, 0, 12)

                        If Not LectureRSMessageQueue() Then GoTo ExitRS

                        'Test du Acknowledge
                        If RSSDOServeur(3) = &H80 Then
                            AbortCode = RSSDOServeur(7) * CType(1, Double) + RSSDOServeur(8) * CType(256, Double) + RSSDOServeur(9) * CType(65536, Double) + RSSDOServeur(10) * CType(16777216, Double)
                            GoTo ExitRS
                        End If

                        ' Progress is reported only for writes of 50 bytes or more, at most once a
                        ' second; Timer counts seconds since midnight. LastTime starts at 0, so
                        ' the first check usually reports at once. After the loop, a final
                        ' (NbOctets, 0) goes to any client with WithNotification, whatever the
                        ' size.
                        If NbOctets >= 50 Then
                            ' Bytes still to send, passed as the remaining count.
                            NbOctetsSDO = NbOctets - NbOctetsEcrits
                            ' test if data sended 
                            If (IdentClient(ClientNumber).WithNotification AndAlso Math.Abs(LastTime - DateAndTime.Timer) > 1.0) Then
                                IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctets, NbOctetsSDO)
                                LastTime = DateAndTime.Timer
                            End If
                        End If

                    Loop While Not ChaineEmi = 1

                    ' test if data sended
                    If IdentClient(ClientNumber).WithNotification Then _
                        IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctets, 0)

                End If
            Catch
                ' Any exception while writing lands here and makes the call return False,
                ' including a Donnees shorter than NbOctets claims.
                LogFileManagement.MessageToLogFile("Send_RS_SDO: Writing error!")
                RetourFonction = False
            End Try
        Else
            Try
                ' Read request: command &H40 with index and sub-index, and all data bytes zero.
                RSSDOClient(3) = &H40
                RSSDOClient(4) = Index And &HFF
                RSSDOClient(5) = (Index >> 8) And &HFF
                RSSDOClient(6) = SousIndex And &HFF 'st.SousIndex
                RSSDOClient(7) = 0
                RSSDOClient(8) = 0
                RSSDOClient(9) = 0
                RSSDOClient(10) = 0
                RSSDOClient(11) = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(3) Xor RSSDOClient(4) Xor RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor RSSDOClient(9) Xor RSSDOClient(10)

                ComPort.Write(RSSDOClient, 0, 12)

                If Not LectureRSMessageQueue() Then GoTo ExitRS
                If RSSDOServeur(3) = &H80 Then
                    AbortCode = RSSDOServeur(7) * CType(1, Double) + RSSDOServeur(8) * CType(256, Double) + RSSDOServeur(9) * CType(65536, Double) + RSSDOServeur(10) * CType(16777216, Double)
                    GoTo ExitRS
                End If

                ' If expedited mode 
                If (RSSDOServeur(3) And &HF3) = &H43 Then
                    ' Expedited
                    ' Lecture SDO
                    'Lecture du Nombre d'octets a lire (DATA2)
                    'Lecture d'octets=RSSDOServeur(7...10)
                    ChaineRei = RSSDOServeur(3) \ &H4 And 3
                    ' Expedited reply (&H43 once bits 2-3 are masked off): n is bits 2-3, the
                    ' unused bytes, and the data is reply bytes 7 to 10 - n. For example, command
                    ' &H4B gives n = 2, so Donnees becomes reply bytes 7 and 8.
                    ReDim Donnees(4 - ChaineRei - 1)
                    For i = 4 To 7 - ChaineRei
                        Donnees(i - 4) = RSSDOServeur(i + 3)
                    Next
                    ' Left as the index of the last byte in Donnees, as on the segmented path.
                    IndexBufferLecture = 3 - ChaineRei
                    ' If Segmented mode 
                ElseIf ((RSSDOServeur(3) And &HF3) = &H41) Or ((RSSDOServeur(3) And &HF3) = &H40) Then
                    '   010000x0b
                    ' Segmente
                    'If Lecture Segmentee
                    If (RSSDOServeur(3) And &HF3) = &H41 Then
                        ' &H41 gives the total size in bytes 7 to 10, least significant first.
                        ' &H40 gives no size, so NbOctetsTotal stays 0 and no progress is reported
                        ' inside the loop.
                        NbOctetsTotal = (RSSDOServeur(10) * CType(16777216, Double) + RSSDOServeur(9) * CType(65536, Double) + RSSDOServeur(8) * CType(256, Double) + RSSDOServeur(7))
                        NbOctetsSDO = 0
                    Else
                        NbOctetsTotal = 0
                        NbOctetsSDO = 0
                    End If
                    compt = 0

                    RSSDOClient(4) = 0
                    RSSDOClient(5) = 0
                    RSSDOClient(6) = 0
                    RSSDOClient(7) = 0
                    RSSDOClient(8) = 0
                    RSSDOClient(9) = 0
                    RSSDOClient(10) = 0

                    ' Xor of every request byte except the command. Only byte 3 changes between
                    ' segment requests, so each checksum is this value Xor the new command.
                    PartialChecksum = RSSDOClient(1) Xor RSSDOClient(2) Xor RSSDOClient(4) Xor RSSDOClient(5) Xor RSSDOClient(6) Xor RSSDOClient(7) Xor RSSDOClient(8) Xor RSSDOClient(9) Xor RSSDOClient(10)
                    ' Set to -1 so the first segment's bytes land from index 0.
                    IndexBufferLecture = -1
                    Do
                        Application.DoEvents()

                        ' Segment request: &H60 with the toggle in bit 4, starting at 0.
                        RSSDOClient(3) = &H60 + compt * &H10
                        RSSDOClient(11) = PartialChecksum Xor RSSDOClient(3)

                        ComPort.Write(RSSDOClient, 0, 12)

                        If Not LectureRSMessageQueue() Then GoTo ExitRS

                        'Test du Acknowledge
                        If RSSDOServeur(3) = &H80 Then
                            AbortCode = RSSDOServeur(7) * CType(1, Double) + RSSDOServeur(8) * CType(256, Double) + RSSDOServeur(9) * CType(65536, Double) + RSSDOServeur(10) * CType(16777216, Double)
                            GoTo ExitRS
                        End If

                        ' Data is kept only when the reply's toggle bit equals the requested one.
                        ' A reply with the other toggle adds nothing, but the toggle still flips
                        ' and its last-segment bit is still read below.
                        If (RSSDOServeur(3) And &H10) = &H10 And compt = 1 Or (RSSDOServeur(3) And &H10) = &H0 And compt = 0 Then
                            ' n is bits 1-3, the unused bytes, and the 7 - n data bytes are reply
                            ' bytes 4 to 10 - n. For example, a first reply &H00 fills
                            ' Donnees(0..6), and a second reply &H15 (toggle 1, n = 2, last) adds
                            ' 5 bytes, leaving IndexBufferLecture at 11.
                            ChaineRei = RSSDOServeur(3) \ 2 And 7
                            ReDim Preserve Donnees(IndexBufferLecture + 7 - ChaineRei)
                            For i = 1 To 7 - ChaineRei
                                Donnees(IndexBufferLecture + i) = RSSDOServeur(i + 3)
                            Next
                            IndexBufferLecture = IndexBufferLecture + 7 - ChaineRei
                        End If

                        If compt = 0 Then
                            compt = 1
                        Else
                            compt = 0
                        End If
                        ' Bit 0 of the reply marks the last segment and ends the loop.
                        ChaineEmi = RSSDOServeur(3) And 1

                        If NbOctetsTotal >= 50 Then
                            ' Remaining bytes: the announced total minus the bytes held so far.
                            NbOctetsSDO = NbOctetsTotal - (IndexBufferLecture + 1)
                            ' test if data read
                            If IdentClient(ClientNumber).WithNotification AndAlso Math.Abs(LastTime - DateAndTime.Timer) > 1.0 Then
                                IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctetsTotal, NbOctetsSDO)
                                LastTime = DateAndTime.Timer
                            End If
                        End If
                    Loop While Not ChaineEmi = 1

                    ' test if data read
                    If IdentClient(ClientNumber).WithNotification Then _
                        IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctetsTotal, 0)

                Else
                    ' Any other reply to a read is a failure, including an expedited one without
                    ' the size bit (&H42). AbortCode is still taken from bytes 7 to 10.
                    AbortCode = RSSDOServeur(7) * CType(1, Double) + RSSDOServeur(8) * CType(256, Double) + RSSDOServeur(9) * CType(65536, Double) + RSSDOServeur(10) * CType(16777216, Double)
                    GoTo ExitRS
                End If

            Catch
                ' Any exception while reading lands here and makes the call return False.
                LogFileManagement.MessageToLogFile("Send_RS_SDO: Reading error!")
                RetourFonction = False
            End Try
        End If
        Send_RS_SDO = RetourFonction
        Exit Function

' Reached from every GoTo: a lost link, an abort or an unexpected reply.
ExitRS:
        RetourFonction = False
        ' Only a read with a known size of 50 bytes or more gets the closing 0 progress here.
        ' NbOctetsTotal stays 0 on writes.
        If NbOctetsTotal >= 50 And IdentClient(ClientNumber).WithNotification Then _
            IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctetsTotal, 0)

        Send_RS_SDO = RetourFonction

    End Function


    ''' <summary>
    ''' Resends RSSDOClient unchanged. This works because Send_RS_SDO keeps each request there until
    ''' its reply is in. Unread input is dropped first so pieces of the rejected reply do not mix
    ''' into the next one.
    ''' </summary>
    Private Sub RetranstmitMsg()

        Try
            ComPort.DiscardInBuffer()
            ComPort.Write(RSSDOClient, 0, 12)
        Catch
            LogFileManagement.MessageToLogFile("RetransmitMsg: error!")
        End Try

    End Sub

    ''' <summary>
    ''' Sends 4 bytes: the start mark, the error type, the node id and their Xor. The request
    ''' buffer RSSDOClient is left as it is, for a later retransmit.
    ''' </summary>
    Private Sub TranstmitErrFrame()

        Try
            ComPort.DiscardInBuffer()
            ' The fourth byte follows the same type Xor node id rule that LectureRSMessageQueue
            ' checks on error frames from the drive. Byte 0 reuses the master start mark from the
            ' request.
            Dim ErrFrame() As Byte = {RSSDOClient(0), c_RS_ERRMSGTYPE, RSSDOClient(2), c_RS_ERRMSGTYPE Xor RSSDOClient(2)}

            ComPort.Write(ErrFrame, 0, 4)

        Catch
            LogFileManagement.MessageToLogFile("Send_RS_SDO: Writing error!")
        End Try

    End Sub


    ''' <summary>
    ''' Waits for one 12-byte reply to the request in RSSDOClient, reading ComPort one byte at a
    ''' time into RSSDOServeur until a frame passes its checks or a counter reaches its limit. A
    ''' rejected header or checksum makes it send an error frame; an error frame from the drive, or
    ''' a timeout, makes it resend the request. Each of these restarts the frame and the timeout. On
    ''' the way out it turns the counters into a quality level for the tray balloon, and it returns
    ''' True only when a valid frame arrived.
    ''' </summary>
    Private Function LectureRSMessageQueue() As Boolean
        ' Retourne faux en cas de suspicion sur la fiabilité de la connexion
        Dim RetourFonction, QueueEmpty, MsgingData As Boolean
        ' Only RSData(0) is used, one byte per read.
        Dim RSData(1) As Byte
        Dim AckTimeOut As Date
        Dim MsgReceived As Boolean
        Dim QualityLevel As Short

        RetourFonction = False
        ' Runtime errors jump to GestionErreur, which returns False and skips the quality update.
        On Error GoTo GestionErreur

        ' Each call starts a new frame and clears CommError. The error counters carry over from
        ' earlier calls.
        RSRTXIndex = 0      ' Ces conditions initiales peuvent être modifiées après tests
        MsgReceived = False
        CommError = False
        ' Var_COM_TIMEOUT is in seconds; the deadline is a date, so it passes across midnight too.
        ' Every retry gets a new full timeout.
        AckTimeOut = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
        ' A counter at exactly &HFFFF starts again from 0.
        If RspErrCpt = &HFFFFUS Then RspErrCpt = 0
        If ReqErrCpt = &HFFFFUS Then ReqErrCpt = 0
        If ErrCpt = &HFFFFUS Then ErrCpt = 0

        Do
            'If the queue isn't empty then read a data from the queue
            If ComPort.BytesToRead > 0 Then   'Check if a message is received
                ComPort.Read(RSData, 0, 1)
                ' Header phase, bytes 0 to 3. A start mark byte restarts the frame at any point in
                ' the header, and bytes before the first one are ignored.
                If RSRTXIndex < 4 Then
                    If RSData(0) = c_RS_S_START_MARK Then
                        RSSDOServeur(0) = c_RS_S_START_MARK
                        RSRTXIndex = 1
                    Else
                        If RSRTXIndex > 0 Then
                            RSSDOServeur(RSRTXIndex) = RSData(0)
                            RSRTXIndex += 1
                            ' The header is complete and is checked before the rest is read.
                            If RSRTXIndex = 4 Then
                                ' The header is rejected when the type is neither the reply type
                                ' nor the error type, when the node id differs from the request's,
                                ' or when an error frame's fourth byte is not type Xor node id. In
                                ' VB, = binds tighter than Not, Not tighter than And, and And
                                ' tighter than Or.
                                If Not RSSDOServeur(1) = c_RS_S2MMSGTYPE And Not RSSDOServeur(1) = c_RS_ERRMSGTYPE Or Not RSSDOServeur(2) = RSSDOClient(2) Or (RSSDOServeur(1) = c_RS_ERRMSGTYPE And Not RSSDOServeur(3) = (RSSDOServeur(1) Xor (RSSDOServeur(2)))) Then
                                    ' A good reply takes off only 1, so from 0 the tenth bad
                                    ' header in a row reaches 100 and ends the wait.
                                    RspErrCpt += 10
                                    ErrCpt += 5
                                    If RspErrCpt >= 100 Then
                                        CommError = True
                                    Else
                                        ' Asks the drive to send its reply again, then restarts
                                        ' the frame and the timeout.
                                        TranstmitErrFrame()
                                        RSRTXIndex = 0
                                        AckTimeOut = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
                                    End If
                                End If

                                ' A well-formed error frame from the drive means it rejected our
                                ' request, so the request is resent and the wait restarts. From 0,
                                ' the tenth such frame in a row ends the wait instead.
                                If RSSDOServeur(1) = c_RS_ERRMSGTYPE AndAlso RSSDOServeur(2) = RSSDOClient(2) And RSSDOServeur(3) = (RSSDOServeur(1) Xor RSSDOServeur(2)) Then
                                    ReqErrCpt += 10
                                    If ReqErrCpt >= 100 Then
                                        CommError = True
                                    Else
                                        RetranstmitMsg()
                                        RSRTXIndex = 0
                                        AckTimeOut = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
                                    End If
                                End If

                            End If
                        End If
                    End If
                ElseIf RSRTXIndex < 12 Then
                    ' Body bytes 4 to 11 are stored without checks until the checksum below.
                    RSSDOServeur(RSRTXIndex) = RSData(0)
                    RSRTXIndex += 1
                End If
            End If

            If RSRTXIndex = 12 Then
                ' Same checksum rule as the request: Xor of bytes 1 to 10, start mark left out.
                If RSSDOServeur(11) = (RSSDOServeur(1) Xor RSSDOServeur(2) Xor RSSDOServeur(3) Xor RSSDOServeur(4) Xor RSSDOServeur(5) Xor RSSDOServeur(6) Xor RSSDOServeur(7) Xor RSSDOServeur(8) Xor RSSDOServeur(9) Xor RSSDOServeur(10)) Then
                    ' A good frame lowers each counter by 1, never below 0.
                    If ReqErrCpt > 0 Then ReqErrCpt -= 1
                    If RspErrCpt > 0 Then RspErrCpt -= 1
                    If ErrCpt > 0 Then ErrCpt -= 1
                    MsgReceived = True
                Else
                    ' A bad checksum counts like a bad header on RspErrCpt but twice as much on
                    ' ErrCpt.
                    RspErrCpt += 10
                    ErrCpt += 10
                    If RspErrCpt >= 100 Then
                        CommError = True
                    Else
                        TranstmitErrFrame()
                        RSRTXIndex = 0
                        AckTimeOut = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
                    End If
                End If
            Else
                ' Checked on every pass while a frame is incomplete, including a frame cut off
                ' midway.
                If Date.UtcNow > AckTimeOut Then
                    ' A timeout adds 35 against a limit of 200, so from 0 the sixth timeout in a
                    ' row (35, 70, 105, 140, 175, 210) ends the wait after five resends.
                    RspErrCpt += 35
                    ErrCpt += 10
                    If RspErrCpt >= 200 Then
                        CommError = True
                    Else
                        RetranstmitMsg()
                        RSRTXIndex = 0
                        AckTimeOut = Date.UtcNow.AddSeconds(Var_COM_TIMEOUT)
                    End If
                End If
            End If
        Loop Until MsgReceived Or CommError
        LectureRSMessageQueue = MsgReceived

        If CommError Then
            QualityLevel = 0
        Else
            ' For example, ErrCpt = 15 gives 85%. The clamps below keep the figure between 0 and
            ' 100 when ErrCpt passes 100.
            QualityLevel = 100 - ErrCpt
        End If
        If QualityLevel < 0 Then QualityLevel = 0
        If QualityLevel > 100 Then QualityLevel = 100
        MsgForNotifyIcon = "Quality level: " & Replace(QualityLevel.ToString, ",", ".") & "%"
        ' afficher une erreur si monitoring activé
        If RSmonitoring And Not RSSDOClient(2) = 0 Then
            ' Needs monitoring on and a non-zero node id, so the node 0 probe of RS232_Connect
            ' never shows a balloon. A balloon shows whenever quality is under 100, and once when
            ' it climbs back to 100 from below.
            If QualityLevel = 100 And QualityLevel > MemorizedQualityLevel Then
                AfficheError()
            ElseIf QualityLevel < 100 Then
                AfficheError()
            End If
        End If
        ' memorise quality level
        MemorizedQualityLevel = QualityLevel
        Exit Function

GestionErreur:
        ' Reached after any runtime error: the result is False, and MemorizedQualityLevel keeps
        ' its previous value.
        LectureRSMessageQueue = False
        LogFileManagement.MessageToLogFile("Error in LectureRSMessageQueue!")
    End Function

    ''' <summary>
    ''' Shows the latest quality text as a balloon with a 1000 ms timeout and makes the icon visible
    ''' until it is disposed. With no icon created (monitoring off at connect time), the call fails
    ''' and the failure is only logged.
    ''' </summary>
    Private Sub AfficheError()
        Try
            notifyIcon1.BalloonTipText = MsgForNotifyIcon
            notifyIcon1.Visible = True
            notifyIcon1.ShowBalloonTip(1000)
        Catch ex As Exception
            LogFileManagement.MessageToLogFile("Error in AfficheError!")
        End Try
    End Sub

    ''' <summary>
    ''' When RSmonitoring is set, replaces any earlier icon with a new, hidden warning icon and
    ''' clears the message. When it is not set, an existing icon is kept.
    ''' </summary>
    Private Sub CreateNotifyIcon()

        Try
            If RSmonitoring Then
                ' add notify icon
                If notifyIcon1 IsNot Nothing Then notifyIcon1.Dispose()
                notifyIcon1 = New NotifyIcon
                notifyIcon1.Icon = SystemIcons.Warning
                notifyIcon1.BalloonTipIcon = ToolTipIcon.Warning
                notifyIcon1.BalloonTipTitle = "Quality of the serial bus communication"
                MsgForNotifyIcon = ""
            End If

        Catch ex As Exception
            LogFileManagement.MessageToLogFile("Error in CreateNotifyIcon!")
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the tray icon shows the last quality message again.
    ''' </summary>
    Private Sub NotifyIcon1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles notifyIcon1.MouseClick
        AfficheError()
    End Sub

End Module
