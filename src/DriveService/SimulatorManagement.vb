' Drives a simulated device through a Commands object, giving the rest of the program connect,
' disconnect and SDO read/write calls. Simulator_Connect opens the simulator, records it in
' CommunicationConfig and sets the base COB-IDs. Send_SIMULATOR_SDO then builds each 8-byte
' request in SDOClient, sends it through SendMessage, and takes the reply into SDOServeur through
' LectureMessageQueue. Writes of 1 to 4 bytes and reads answered with a 0x43-type reply finish in
' one exchange, while longer ones loop segment by segment with an alternating toggle bit. Both
' buffers and IndexBufferLecture are module-level, so every call shares them.
Option Strict Off
Option Explicit On

Imports DriveSimul
Imports System.Windows.Forms

Module SimulatorManagement

    ''' <summary>
    ''' Single simulator instance used by connect, disconnect and both message helpers.
    ''' </summary>
    Dim Simulateur As New Commands

    ''' <summary>
    ''' During a read, index of the last byte stored in Donnees; -1 before the first segment
    ''' arrives.
    ''' </summary>
    Dim IndexBufferLecture As Integer
    ''' <summary>
    ''' Outgoing 8-byte request: byte 0 is the command byte, and bytes 1-7 carry index, subindex and
    ''' data, or segment payload.
    ''' </summary>
    Dim SDOClient(7) As Byte
    ''' <summary>
    ''' Incoming 8-byte reply; a first byte of 0x80 means an abort, with the code in bytes 4-7.
    ''' </summary>
    Dim SDOServeur(7) As Byte

    Public Sub InitComConfigInterface()

    End Sub

    ''' <summary>
    ''' Returns False instead of throwing when Open fails; the exception message only goes to the
    ''' log file.
    ''' </summary>
    Public Function Simulator_Connect() As Boolean

        Dim ex As Exception

        Try

            Simulateur.Open()

            CommunicationConfig.PeripheralType = 3
            CommunicationConfig.PeripheralState = 1
            CommunicationConfig.PeripheralInfos = "Simulator"

            Simulator_Connect = True

            ' v 2.12.2
            SDO_RX = 1536
            ' Base COB-IDs 0x600 and 0x580; Send_SIMULATOR_SDO adds the node ID to each, so they
            ' must be set before any transfer.
            SDO_TX = 1408

        ' en cas d'erreur
        Catch ex

            ' On failure the peripheral is marked absent, with -1 in type and state and empty
            ' info.
            CommunicationConfig.PeripheralType = -1
            CommunicationConfig.PeripheralInfos = ""
            CommunicationConfig.PeripheralState = -1
            Simulator_Connect = False

            MessageToLogFile("Simulator_Connect procedure failed (" + ex.Message + ")")

        End Try

    End Function

    Public Sub Simulator_Disconnect()
        Simulateur.Close()
    End Sub

    ''' <summary>
    ''' Writes NbOctets bytes from Donnees to Index/SousIndex of node NodeID, or reads that object
    ''' into Donnees when NbOctets is 0. Returns False on a transport error, an abort (AbortCode
    ''' set) or an unexpected reply. A read replaces Donnees with a new array sized to the data
    ''' received, and a write reads Donnees up to element NbOctets-1.
    ''' </summary>
    Public Function Send_SIMULATOR_SDO(ByVal ClientNumber As Short, ByVal NodeID As Short,
                                       ByVal Index As UShort, ByVal SousIndex As UShort,
                                       ByVal NbOctets As Integer, ByRef Donnees As Byte()) As Boolean

        ' compteur/ nb octets à transférer
        Dim CounterQtteTrans As Integer
        ' nb octets déjà transférés
        Dim QtteRestante As Integer
        ' index du nb octet déjà transféré
        Dim IndexTrans As Integer
        ' toggle bit
        Dim ToggleBit As Byte
        ' end of transfert
        Dim FinTransfert As Byte
        ' bits nb réel octets non signifacatif
        Dim NbOctetsDontTrans As Byte

        Dim TailleTotale As Double
        Dim TimerProgressClient As Double
        Dim IndexOctet As Integer

        ' Success is assumed; every failure path jumps to End_Function, which turns the result to
        ' False.
        Send_SIMULATOR_SDO = True
        SDO_RX_COB_ID = SDO_RX + NodeID : SDO_TX_COB_ID = SDO_TX + NodeID

        ' A False result with AbortCode still 0 means the failure came from the transport or an
        ' unexpected reply, not a server abort.
        AbortCode = 0

        ' The reply buffer starts each call zeroed, so no byte from an earlier transfer remains in
        ' it.
        Array.Clear(SDOServeur, 0, SDOServeur.Length)

        If NbOctets <> 0 Then

            ' si message expedie "Write"
            If NbOctets <= 4 Then

                ' s'il y a moins de 4 octets à transporter
                NbOctetsDontTrans = 4 - NbOctets

                ' si taille de l'objet inférieur à 4 octets

                SDOClient(0) = 35 Or NbOctetsDontTrans * 4
                ' The command byte is 0x23 with the count of unused bytes in bits 2-3: for 2
                ' bytes, 4 - 2 = 2 and 2 * 4 = 8, so 0x23 Or 8 = 0x2B. The index goes low byte
                ' first, so 0x1018 gives 0x18 then 0x10.
                SDOClient(1) = Index And &HFF
                SDOClient(2) = (Index \ 256) And &HFF

                SDOClient(3) = SousIndex And &HFF
                ' Data bytes beyond NbOctets are sent as 0; Donnees(0) is always read here.
                SDOClient(4) = Donnees(0)
                If NbOctets >= 2 Then SDOClient(5) = Donnees(1) Else SDOClient(5) = 0
                If NbOctets >= 3 Then SDOClient(6) = Donnees(2) Else SDOClient(6) = 0
                If NbOctets = 4 Then SDOClient(7) = Donnees(3) Else SDOClient(7) = 0

                ' One request and one reply; any reply other than 0x80 counts as success.
                If SendMessage() = False Then GoTo End_Function
                If LectureMessageQueue() = False Then GoTo End_Function

                ' analyse message retourné
                If SDOServeur(0) = &H80 Then

                    ' The abort code is little-endian, with byte 4 lowest and byte 7 highest.
                    AbortCode = SDOServeur(4) * 2 ^ 0 + SDOServeur(5) * 2 ^ 8 + SDOServeur(6) * 2 ^ 16 + SDOServeur(7) * 2 ^ 24
                    GoTo End_Function

                End If

            Else

                ' si superieur à 4 octet
                ' reservation de l'espace mémoire dans le serveur
                SDOClient(0) = &H21
                SDOClient(1) = Index And &HFF
                SDOClient(2) = (Index \ 256) And &HFF

                SDOClient(3) = SousIndex And &HFF
                ' The 0x21 initiate frame announces the size in bytes 4-5, low byte first, so only
                ' the low 16 bits of NbOctets are sent.
                SDOClient(4) = NbOctets And &HFF
                SDOClient(5) = (NbOctets \ 256) And &HFF
                SDOClient(6) = 0
                SDOClient(7) = 0

                If SendMessage() = False Then GoTo End_Function
                If LectureMessageQueue() = False Then GoTo End_Function

                ' analyse message retourné
                If SDOServeur(0) = &H80 Then

                    AbortCode = SDOServeur(4) * 2 ^ 0 + SDOServeur(5) * 2 ^ 8 + SDOServeur(6) * 2 ^ 16 + SDOServeur(7) * 2 ^ 24
                    GoTo End_Function

                ElseIf SDOServeur(0) = &H60 Then

                    ' Segments start only after a 0x60 reply; any other reply fails with AbortCode
                    ' left at 0.
                    ToggleBit = 1

                    FinTransfert = 0

                    IndexTrans = 0
                    CounterQtteTrans = 0
                    QtteRestante = NbOctets

                    Do

                        ' Keeps the window message loop running between segments; any handler run
                        ' here shares SDOClient and SDOServeur with this transfer.
                        Application.DoEvents()

                        ' Totals of 5 to 7 bytes fit in one segment, sent with toggle 0 and the
                        ' end flag: 6 bytes gives 7 - 6 = 1 unused and a command byte of 1 + 1 * 2
                        ' = 3.
                        If NbOctets <= 7 Then

                            ToggleBit = 0
                            FinTransfert = 1
                            NbOctetsDontTrans = 7 - NbOctets

                        Else

                            ' The toggle alternates on every segment. ToggleBit starts at 1, so
                            ' the first segment goes out with toggle 0.
                            If ToggleBit = 0 Then ToggleBit = 1 Else ToggleBit = 0

                            IndexTrans = CounterQtteTrans

                            ' Example for 10 bytes: the first pass has toggle 0, carries bytes 0-6
                            ' and uses command 0x00. The second has toggle 1 and 10 - 7 = 3 bytes
                            ' left, so 4 are unused, the end flag is set, the command is 1 + 8 +
                            ' 16 = 0x19, and bytes 7-9 are followed by zeros.
                            If NbOctets - CounterQtteTrans > 7 Then

                                NbOctetsDontTrans = 0

                            Else

                                FinTransfert = 1
                                NbOctetsDontTrans = 7 - (NbOctets - CounterQtteTrans)

                            End If

                        End If

                        ' Advances by the bytes this segment actually carries, 7 minus the unused
                        ' ones.
                        CounterQtteTrans = CounterQtteTrans + 7 - NbOctetsDontTrans

                        SDOClient(0) = FinTransfert + NbOctetsDontTrans * 2 + ToggleBit * 16

                        ' Positions past the end of the data are padded with 0.
                        If IndexTrans <= NbOctets - 1 Then SDOClient(1) = Donnees(IndexTrans) Else SDOClient(1) = 0
                        If IndexTrans + 1 <= NbOctets - 1 Then SDOClient(2) = Donnees(IndexTrans + 1) Else SDOClient(2) = 0
                        If IndexTrans + 2 <= NbOctets - 1 Then SDOClient(3) = Donnees(IndexTrans + 2) Else SDOClient(3) = 0
                        If IndexTrans + 3 <= NbOctets - 1 Then SDOClient(4) = Donnees(IndexTrans + 3) Else SDOClient(4) = 0
                        If IndexTrans + 4 <= NbOctets - 1 Then SDOClient(5) = Donnees(IndexTrans + 4) Else SDOClient(5) = 0
                        If IndexTrans + 5 <= NbOctets - 1 Then SDOClient(6) = Donnees(IndexTrans + 5) Else SDOClient(6) = 0
                        If IndexTrans + 6 <= NbOctets - 1 Then SDOClient(7) = Donnees(IndexTrans + 6) Else SDOClient(7) = 0

                        ' envoi de la trame
                        If SendMessage() = False Then GoTo End_Function
                        ' Per segment only an abort reply is checked; the other reply bytes are
                        ' not compared.
                        If LectureMessageQueue() = False Then GoTo End_Function

                        ' analyse 
                        If SDOServeur(0) = &H80 Then
                            AbortCode = SDOServeur(4) * 2 ^ 0 + SDOServeur(5) * 2 ^ 8 + SDOServeur(6) * 2 ^ 16 + SDOServeur(7) * 2 ^ 24
                            GoTo End_Function
                        End If

                        ' Reports go only for 50 bytes or more, to clients that asked for
                        ' notification, and at most once per second of DateAndTime.Timer.
                        ' TimerProgressClient starts at 0, so the first check passes once Timer
                        ' exceeds 1.
                        If NbOctets >= 50 Then

                            QtteRestante = NbOctets - CounterQtteTrans

                            If IdentClient(ClientNumber).WithNotification Then
                                If Math.Abs(TimerProgressClient - DateAndTime.Timer) > 1 Then
                                    IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctets, QtteRestante)
                                    TimerProgressClient = DateAndTime.Timer
                                End If
                            End If

                        End If

                    Loop Until FinTransfert = 1

                    ' A final report with 0 remaining is sent whenever notification is on, even
                    ' for transfers under 50 bytes.
                    If IdentClient(ClientNumber).WithNotification Then
                        IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(NbOctets, 0)
                    End If

                Else

                    GoTo End_Function

                End If

            End If

        Else

            ' si message expedie "Read"
            SDOClient(0) = &H40
            ' Upload request 0x40 with the index low byte first and the data bytes all 0.
            SDOClient(1) = Index And &HFF
            SDOClient(2) = (Index \ 256) And &HFF

            SDOClient(3) = SousIndex And &HFF
            SDOClient(4) = 0
            SDOClient(5) = 0
            SDOClient(6) = 0
            SDOClient(7) = 0
            If SendMessage() = False Then
                GoTo End_Function
            End If
            If LectureMessageQueue() = False Then GoTo End_Function

            If SDOServeur(0) = &H80 Then

                AbortCode = SDOServeur(4) * 2 ^ 0 + SDOServeur(5) * 2 ^ 8 + SDOServeur(6) * 2 ^ 16 + SDOServeur(7) * 2 ^ 24
                GoTo End_Function

            ElseIf (SDOServeur(0) And &HF3) = &H43 Then

                ' si retour de 4 octets au plus, ie le serveur utilise l'option (e) = 1

                ' recuperer la taille de la trame
                NbOctetsDontTrans = (SDOServeur(0) \ 4) And 3

                ' Example: first byte 0x4B gives (75 \ 4) And 3 = 2 unused, so Donnees becomes 2
                ' bytes copied from reply bytes 4-5, and IndexBufferLecture becomes 1.
                ReDim Donnees(0 To 4 - NbOctetsDontTrans - 1)

                For IndexOctet = 4 To 7 - (NbOctetsDontTrans)
                    Donnees(IndexOctet - 4) = SDOServeur(IndexOctet)
                Next

                ' enregistre l'index dans le buffer
                IndexBufferLecture = 3 - NbOctetsDontTrans

            ElseIf (SDOServeur(0) And &HF3) = &H41 Or (SDOServeur(0) And &HF3) = &H40 Then

                ' si retour avec plus de 4 octets | taille toujours spécifiée
                ' s = &h41
                ' dans le premier SDO uniquement
                ' e reste à 0 si la taille d'un SDO=7
                If (SDOServeur(0) And &HF3) = &H41 Then
                    ' The 0x41 form carries the total size in bytes 4-7. Without it the total is
                    ' 0, which turns off progress reports. TailleTotale holds a byte count here,
                    ' not a time.
                    TailleTotale = SDOServeur(7) * 2 ^ 24 + SDOServeur(6) * 2 ^ 16 + SDOServeur(5) * 2 ^ 8 + SDOServeur(4)
                Else
                    TailleTotale = 0.0#
                End If

                ' Each segment request is 0x60, plus 0x10 when the toggle is 1; the first request
                ' uses toggle 0.
                ToggleBit = 0

                SDOClient(1) = 0
                SDOClient(2) = 0
                SDOClient(3) = 0
                SDOClient(4) = 0
                SDOClient(5) = 0
                SDOClient(6) = 0
                SDOClient(7) = 0

                ' -1 so the first segment lands at Donnees(0).
                IndexBufferLecture = -1

                Do

                    Application.DoEvents()

                    ' flag toggle bit
                    SDOClient(0) = &H60 + ToggleBit * &H10

                    ' envoi du message
                    If SendMessage() = False Then GoTo End_Function

                    ' lecture du buffer de sortie
                    If LectureMessageQueue() = False Then GoTo End_Function

                    ' analyse du code de retour
                    If SDOServeur(0) = &H80 Then
                        AbortCode = SDOServeur(4) * 2 ^ 0 + SDOServeur(5) * 2 ^ 8 + SDOServeur(6) * 2 ^ 16 + SDOServeur(7) * 2 ^ 24
                        GoTo End_Function
                    End If

                    ' calcul de la taille du bloc de retour
                    If (SDOServeur(0) And &H10) = &H10 And ToggleBit = 1 Or (SDOServeur(0) And &H10) = 0 And ToggleBit = 0 Then

                        ' A segment is stored only if its toggle bit matches the one requested;
                        ' otherwise its data is dropped, but the toggle still flips and the end
                        ' flag is still read. Example: reply 0x1B to toggle 1 gives (27 \ 2) And 7
                        ' = 5 unused, so 2 bytes are appended and bit 0 ends the loop.
                        NbOctetsDontTrans = (SDOServeur(0) \ 2) And 7

                        ' ReDim Preserve grows Donnees and keeps earlier segments; after a first
                        ' full segment it spans 0-6 and IndexBufferLecture is 6.
                        ReDim Preserve Donnees(0 To IndexBufferLecture + (7 - NbOctetsDontTrans))

                        For IndexOctet = 1 To (7 - NbOctetsDontTrans)
                            Donnees(IndexBufferLecture + IndexOctet) = SDOServeur(IndexOctet)
                        Next

                        ' set index
                        IndexBufferLecture = IndexBufferLecture + (7 - NbOctetsDontTrans)

                    End If

                    If ToggleBit = 0 Then
                        ToggleBit = 1
                    Else
                        ToggleBit = 0
                    End If

                    ' lecture du flag end of transfert
                    FinTransfert = SDOServeur(0) And 1

                    If TailleTotale >= 50 Then

                        ' Remaining bytes are the announced total minus the count stored so far,
                        ' IndexBufferLecture + 1.
                        QtteRestante = TailleTotale - (IndexBufferLecture + 1)

                        If IdentClient(ClientNumber).WithNotification Then

                            If Math.Abs(TimerProgressClient - DateAndTime.Timer) > 1 Then
                                IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(TailleTotale, QtteRestante)
                                TimerProgressClient = DateAndTime.Timer
                            End If

                        End If

                    End If

                Loop Until FinTransfert = 1

                ' Closing report with 0 remaining, sent to any notified client whatever the size.
                If IdentClient(ClientNumber).WithNotification Then
                    IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(TailleTotale, 0)
                End If

            Else

                ' Any other first byte ends the read as a failure, with reply bytes 4-7 stored as
                ' AbortCode.
                AbortCode = SDOServeur(4) * 2 ^ 0 + SDOServeur(5) * 2 ^ 8 + SDOServeur(6) * 2 ^ 16 + SDOServeur(7) * 2 ^ 24

                GoTo End_Function

            End If

        End If

        ' The success path leaves here and skips the failure block below.
        Exit Function

End_Function:

        ' Every failure path ends here with False; a large read also sends a notified client a
        ' closing report with 0 remaining.
        Send_SIMULATOR_SDO = False

        ' TailleTotale is set only on the read path, so a failed write gets no final report here.
        If TailleTotale >= 50 And IdentClient(ClientNumber).WithNotification = True Then
            IdentClient(ClientNumber).Callback.Sub_ServerCommandProgress(TailleTotale, 0)
        End If

    End Function

    ''' <summary>
    ''' Sends SDOClient to the request COB-ID set at the start of Send_SIMULATOR_SDO; any exception
    ''' becomes False without logging.
    ''' </summary>
    Private Function SendMessage() As Boolean

        Try
            Simulateur.SendMessage(SDO_RX_COB_ID, SDOClient)
            SendMessage = True
        Catch
            SendMessage = False
        End Try

    End Function

    ''' <summary>
    ''' Fills SDOServeur from the reply COB-ID; any exception becomes False, which stops the
    ''' transfer.
    ''' </summary>
    Private Function LectureMessageQueue() As Boolean

        Try
            Simulateur.ReadMessage(SDO_TX_COB_ID, SDOServeur)
            LectureMessageQueue = True
        Catch
            LectureMessageQueue = False
        End Try

    End Function

End Module
