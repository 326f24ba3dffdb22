Imports System.ComponentModel

Partial Public Class Drive

#Region "Declaration of the variables"
    Public SupportedFunctions As SupportedFunctionsType
    Public SupportedFeedbacks As SupportedFeedbackType
    Public SupportedModes As SupportedModesType

    Private ObjectList() As ObjectListType
    Private EEDSfilePath As String
    Private EEDSpluginFilePath As String

    Private NodeID As Short
    Private SDOclient(7) As Byte 'buffer Tx
    'Expediteur SDO (Client)
    Private CCS As Byte '3 bits - Specifier indiquant quel action le client demande
    '1-Toggle bit
    Private n As Byte '3 bits - nombre of octets dans Data[4-7] qui ne contient pas de données à lire ou à écrire
    Private e As Byte '1 bit - Flag indiquant le protocol d'échange (0=segmented transfert)
    Private s As Byte '1 bit - Flag indiquant si le champs "nombre d'octets à écrire" a été remplit
    Private toggleBit As Byte '1 bit - Flag indiquant le contenu courant du message. Il doit être égal au flag du message avant le transfert du message suivant.
    Private toggleBitAttendu As Byte
    Private NbrBytesToWrite As UInt32
    Private NbrBytesWritten As UInt32
    Private NbrBytesToRead As UInt32
    Private NbrBytesRead As UInt32

    Private BufferToRead() As Byte
    Private BufferToWrite() As Byte

    Private SDOIndex As UInt16
    Private SDOSubIndex As Byte

    Private IndexInObjectList As Integer
    Private NbrOfDefaultParameters As Byte
    Private WithEvents DriveBusyTask As BackgroundWorker
    Private DriveProcedures As New DriveProcedures.Procedure

#End Region


#Region "Object initialization"
    Public Sub CreateNewDrive(ByVal DeviceAddress As Short)

        NodeID = DeviceAddress
        Dialogue.Tr_Navig.nodes.Add("Axis_" & NodeID.ToString)
       
        ' Init de la table des objects
        ReDim ObjectList(0)
        InitDefaultObjectList()

        InitSDOTransmission()

        'create directory
        If My.Computer.FileSystem.DirectoryExists(SimulPath & "DriveSimul\" & NodeID.ToString) Then
            ' Deletes the drive's working folder with all its contents. The Save folder is left as
            ' it is, and CreateDirectory does nothing when it already exists.
            My.Computer.FileSystem.DeleteDirectory(SimulPath & "DriveSimul\" & NodeID.ToString, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If

        My.Computer.FileSystem.CreateDirectory(SimulPath & "DriveSimul\" & NodeID.ToString)
        My.Computer.FileSystem.CreateDirectory(SimulPath & "DriveSimul\Save\" & NodeID.ToString)
    End Sub

    ''' <summary>
    ''' Called on every initiate download and initiate upload, so a new request discards any
    ''' transfer still in progress.
    ''' </summary>
    Private Sub InitSDOTransmission()
        CCS = 0
        n = 0
        e = 0
        s = 0
        toggleBit = 0
        toggleBitAttendu = 0
        NbrBytesToWrite = 0
        NbrBytesWritten = 0
        NbrBytesToRead = 0
        NbrBytesRead = 0
        SDOIndex = 0
        SDOSubIndex = 0
        ReDim BufferToRead(0)
        ReDim BufferToWrite(0)
    End Sub

#End Region

#Region "Transmission Rx Tx"

    Sub ReceiveMessage(ByVal CanMessage() As Byte)

        ' Clearing first leaves unused reply bytes at zero.
        Array.Clear(SDOclient, 0, SDOclient.Length)

        ' The command specifier is taken from bits 5-7. Case 1 leaves the Select and continues
        ' into the download-initiate code below it.
        CCS = (CanMessage(0) >> 5) And &H7
        Select Case CCS
            Case 0
                GoTo BlockSegmentTx
            Case 1
                InitSDOTransmission()
            Case 2
                InitSDOTransmission()
                GoTo InitUpload
            Case 3
                GoTo SegmentUpload
            Case Else
                Abort(2)
                Exit Sub 'si pas recconnu SDO Abort
        End Select

        Dim i As Integer
        Dim Result As Boolean

        Try
            'Recup de l'Index et SubIndex du message recu
            SDOIndex = CanMessage(1) + CanMessage(2) * 256
            SDOSubIndex = CanMessage(3)

            e = (CanMessage(0) >> 1) And &H1
            s = CanMessage(0) And &H1

            If e = 1 And s = 1 Then
                'mode expedited
                '--------------

                'Pas d'info sur le nombre de données à ecrire dans le sub-Index
                'c'est l'expediteur qui le remplit
                NbrBytesToWrite = 4 - ((CanMessage(0) >> 2) And &H3)
                ReDim BufferToWrite(NbrBytesToWrite - 1)
                For i = 0 To NbrBytesToWrite - 1
                    BufferToWrite(i) = CanMessage(i + 4)
                Next

                'Ecriture dans la table de dico
                Result = WriteObjectValue()
                If Not Result Then GoTo Failed 'Message SDO Abort a effectuer
            ElseIf e = 0 And s = 1 Then
                'Mode normal
                '-----------
                'Le nombre de données à ecrire est dans les 4 octets suivant
                'Data[4-7]
                toggleBitAttendu = 0
                NbrBytesWritten = 0
                NbrBytesToWrite = 0
                ' The segmented size is a 32-bit value, least significant byte first. Example: 10
                ' 00 00 00 gives 16. It also caps how far the write buffer can grow.
                NbrBytesToWrite = CanMessage(7)
                NbrBytesToWrite = (NbrBytesToWrite << 8) + CanMessage(6)
                NbrBytesToWrite = (NbrBytesToWrite << 8) + CanMessage(5)
                NbrBytesToWrite = (NbrBytesToWrite << 8) + CanMessage(4)

                'creation du buffer, agrandi au fil des segments recus jusqu'au N° d'octets à écrire
                toggleBit = 0
                toggleBitAttendu = 0
                NbrBytesWritten = 0
                ' An empty array with Length 0; EnsureWriteCapacity grows it as segments arrive.
                ReDim BufferToWrite(-1)
            Else
                Abort(2)
                Exit Sub 'si pas recconnu SDO Abort
            End If

            ' Initiate download response, with index and subindex sent as zero.
            SDOclient(0) = &H60 'Confirmation reception SDO
            SDOclient(1) = 0 'Index
            SDOclient(2) = 0 'Index
            SDOclient(3) = 0 'SubIndex
            SDOclient(4) = 0
            SDOclient(5) = 0
            SDOclient(6) = 0
            SDOclient(7) = 0

        Catch
            Abort(2)
        End Try

        Exit Sub

BlockSegmentTx:

        'Récéption SDO segmented Rx
        Try
            ' The toggle bit is bit 4 and must alternate, starting at 0 after the initiate
            ' request. On a mismatch, Abort(0) is sent and the expected value stays unchanged.
            toggleBit = (CanMessage(0) >> 4) And &H1
            If toggleBit <> toggleBitAttendu Then
                Abort(0)
                Exit Sub
            End If

            ' Bit 0 marks the last segment, and bits 1-3 (n) count the unused trailing bytes.
            ' Example: n = 3 copies 4 bytes from CanMessage(1..4).
            If (CanMessage(0) And &H1) = 1 Then
                n = (CanMessage(0) >> 1) And &H7

                'ecriture de la fin du buffer
                EnsureWriteCapacity(NbrBytesWritten + (7 - n))
                For i = 1 To 7 - n
                    BufferToWrite(NbrBytesWritten + (i - 1)) = CanMessage(i)
                Next

                NbrBytesWritten += 7 - n
                'Ecriture dans la table de dico
                Result = WriteObjectValue()
                If Not Result Then GoTo Failed 'Message SDO Abort a effectuer
            Else
                'ecriture (fin du buffer NbrBytesToWrite - (NbrBytesWritten-1) ou 7)
                'ne gère pas l'écriture quand le buffer excede le nombre de données récu
                'c'est le client qui le gère (nombre d'octets écrits <> nombre d'octets remplit d'un index)
                EnsureWriteCapacity(NbrBytesWritten + 7)
                For i = 1 To 7
                    'message complet chaque octets contiennt une donnée 
                    'n <> dans ce cas
                    BufferToWrite(NbrBytesWritten + (i - 1)) = CanMessage(i)
                Next
                NbrBytesWritten += 7
                'c'est l'expediteur qui gere la fin du buffer
            End If

            'Confirmation reception du message à l'expéditeur
            SDOclient(0) = (toggleBit << 4) + &H20  '3 bits reserved toggle bit
            SDOclient(1) = 0 'Index
            SDOclient(2) = 0 'Index
            SDOclient(3) = 0 'SubIndex
            SDOclient(4) = 0
            SDOclient(5) = 0
            SDOclient(6) = 0
            SDOclient(7) = 0

            ' The expected toggle flips only after a segment has been accepted.
            If toggleBit = 0 Then
                toggleBit = 1
            Else : toggleBit = 0
            End If
            toggleBitAttendu = toggleBit
        Catch
            Abort(2)
        End Try

        Exit Sub

InitUpload:

        'init Upload du SDO
        'lecture de l'index
        Try
            'Recup de l'Index et SubIndex du message recu
            SDOIndex = CanMessage(1) + CanMessage(2) * 256
            SDOSubIndex = CanMessage(3)
            'test si l'index et le sub-Index sont conu
            Result = ReadObjectValue()
            If Result Then
                ' Values of 1-4 bytes are answered expedited: 0x40 plus n << 2 plus e and s.
                ' Example: 2 bytes gives n = 2 and command 0x4B.
                If NbrBytesToRead > 0 And NbrBytesToRead <= 4 Then
                    n = 4 - NbrBytesToRead
                    SDOclient(0) = &H40 + (n << 2) + 3 '2=n 3=s=taille definie
                    SDOclient(1) = SDOIndex And &HFF
                    SDOclient(2) = (SDOIndex \ &H100) And &HFF
                    SDOclient(3) = SDOSubIndex And &HFF
                    SDOclient(4) = BufferToRead(0)
                    If NbrBytesToRead > 1 Then SDOclient(5) = BufferToRead(1) Else SDOclient(5) = 0
                    If NbrBytesToRead > 2 Then SDOclient(6) = BufferToRead(2) Else SDOclient(6) = 0
                    If NbrBytesToRead > 3 Then SDOclient(7) = BufferToRead(3) Else SDOclient(7) = 0
                ElseIf NbrBytesToRead <= 0 Then
                    Abort(18)
                    Exit Sub
                Else
                    n = 0
                    ' Values longer than 4 bytes use a segmented upload. The size goes in bytes
                    ' 4-7, least significant byte first, and the read position and toggle are
                    ' reset for the following segments.
                    SDOclient(0) = &H41 '4 1=s=taille definie
                    SDOclient(1) = SDOIndex And &HFF
                    SDOclient(2) = (SDOIndex \ &H100) And &HFF
                    SDOclient(3) = SDOSubIndex And &HFF
                    SDOclient(4) = NbrBytesToRead And &HFF
                    SDOclient(5) = (NbrBytesToRead >> 8) And &HFF
                    SDOclient(6) = (NbrBytesToRead >> 16) And &HFF
                    SDOclient(7) = (NbrBytesToRead >> 24) And &HFF
                    toggleBitAttendu = 0
                    NbrBytesRead = 0

                End If
            Else : GoTo Failed
            End If

        Catch
            Abort(2)
        End Try

        Exit Sub

SegmentUpload:

        'reponse SDO Segmented Tx
        Try
            toggleBit = (CanMessage(0) >> 4) And &H1
            If toggleBit <> toggleBitAttendu Then
                Abort(0)
                Exit Sub
            End If

            ' The last upload segment sets bit 0 and reports the unused bytes in n. Example with
            ' 10 bytes: the first segment carries 7 bytes with toggle 0, and the second carries 3
            ' bytes with n = 4 and toggle 1, giving 0x19.
            If (NbrBytesToRead - NbrBytesRead) <= 7 Then
                n = 7 - (NbrBytesToRead - NbrBytesRead)

                SDOclient(0) = (toggleBit << 4) + (n << 1) + 1
                For i = 1 To (NbrBytesToRead - NbrBytesRead)
                    SDOclient(i) = BufferToRead(NbrBytesRead)
                    NbrBytesRead += 1
                Next
            Else
                SDOclient(0) = toggleBit << 4 ' m les octets n = 0 car 7 octets remplit
                For i = 1 To 7
                    SDOclient(i) = BufferToRead(NbrBytesRead)
                    NbrBytesRead += 1
                Next
            End If

            ' Flips the toggle expected on the next upload segment request.
            If toggleBit = 0 Then toggleBit = 1 Else toggleBit = 0
            toggleBitAttendu = toggleBit

        Catch
            Abort(2)
        End Try
        Exit Sub

Failed:
        ' A refused read or write that sent no abort of its own answers 0x06040043.
        If SDOclient(0) <> &H80 Then Abort(13)
    End Sub

    Sub TransmitMessage(ByRef CanMessage() As Byte)

        ' Arrays are reference types, so the caller gets SDOclient itself, not a copy. The next
        ' ReceiveMessage clears and overwrites that same array.
        CanMessage = SDOclient

    End Sub

    ''' <summary>
    ''' Grows the write buffer before segment bytes are copied: at least the needed size, at least
    ''' double the current length and at least 8, but never above NbrBytesToWrite. Example with 20
    ''' announced bytes: 0 → 8, then 16, then 20. If the cap is below Needed, the copy loop runs
    ''' past the end and the caller's Catch sends Abort(2).
    ''' </summary>
    Private Sub EnsureWriteCapacity(ByVal Needed As Long)
        If Needed <= BufferToWrite.Length Then Exit Sub
        Dim NewLength As Long = Math.Min(Math.Max(Math.Max(Needed, 2L * BufferToWrite.Length), 8L), CLng(NbrBytesToWrite))
        If NewLength > BufferToWrite.Length Then ReDim Preserve BufferToWrite(CInt(NewLength) - 1)
    End Sub

#End Region

#Region "SDO Transfer routine using EEDS file, share by the Lecture trame and Ecriture trame"
    'Routine commune de transfert de données EEDS file

    'trouve l'objet demandé
    'verifie si c'est une lecture ou une écriture des données
    'verifie si c'est une lecture ou une écriture autorisée pur cet objet
    'verifie s'il y a une procedure reliée à cet objet
    '   si proc exécute la proc
    '   sinon Ecriture dans la table de dico 

    'Note: for each step a result is given and controlled if an abort is to be sent (sub_abort)

    Private Function ReadObjectValue() As Boolean
        Dim i As UInt16
        Dim resultLong As Long

        NbrBytesToRead = 0
        IndexInObjectList = 0

        'Recherche dans la table de dico de l'index et subindex
        IndexInObjectList = FindObjectInList(SDOIndex, SDOSubIndex)
        'Abort
        If IndexInObjectList = -1 Then
            ' Abort(10) is sent when the index and subindex pair is not in ObjectList.
            Abort(10)
            Return False
        End If

        'test if can be read
        If ObjectList(IndexInObjectList).AccessType = "wo" Then
            Abort(8)
            Return False
        End If

        'test if procedure exist
        If ObjectList(IndexInObjectList).Procedure <> Nothing Then
            ' InitUpload uses NbrBytesToRead and BufferToRead after a True result, so the
            ' procedure is the one that fills them.
            Return ObjectList(IndexInObjectList).Procedure.Invoke(True)
        Else
            'gestion of no procedure in list

            'test du type de données et recup du nbr d'octets totales
            ' Data type codes 0x0002-0x0007 map to fixed widths of 1, 2 or 4 bytes. The two string
            ' types take the length of DefaultValue, or 4 when it is empty.
            Select Case ObjectList(IndexInObjectList).DataType
                Case "0x0002"
                    NbrBytesToRead = 1
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0003"
                    NbrBytesToRead = 2
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0004"
                    NbrBytesToRead = 4
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0005"
                    NbrBytesToRead = 1
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0006"
                    NbrBytesToRead = 2
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0007"
                    NbrBytesToRead = 4
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0009"
                    If Len(ObjectList(IndexInObjectList).DefaultValue) > 0 Then
                        NbrBytesToRead = Len(ObjectList(IndexInObjectList).DefaultValue)
                    Else : NbrBytesToRead = 4
                    End If
                    ReDim BufferToRead(NbrBytesToRead - 1)
                    GoTo Ascii
                Case "0x000A"
                    If Len(ObjectList(IndexInObjectList).DefaultValue) > 0 Then
                        NbrBytesToRead = Len(ObjectList(IndexInObjectList).DefaultValue)
                    Else : NbrBytesToRead = 4
                    End If
                    ReDim BufferToRead(NbrBytesToRead - 1)
                    GoTo VisibleString
                Case Else
                    NbrBytesToRead = 0
                    ReDim BufferToRead(NbrBytesToRead - 1)
                    Return False
            End Select

            'lecture des données
            Try
                ' InStr returns 0 when the text is absent, so comparing with Nothing tests for 0.
                ' Text after the first two characters is parsed as hex. If the value is neither
                ' hex nor numeric, resultLong stays 0 and zero bytes are sent.
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> Nothing Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> Nothing Then
                    resultLong = CLng("&h" & Mid(ObjectList(IndexInObjectList).DefaultValue, 3))
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    resultLong = CLng(ObjectList(IndexInObjectList).DefaultValue)
                End If

                ' Splits the value least significant byte first and drops bytes above the type
                ' width. Example: "0x12345" read as 2 bytes gives 45 23.
                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = (resultLong >> (8 * i)) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
            GoTo universalEnd

Ascii:
            Try
                If Len(ObjectList(IndexInObjectList).DefaultValue) > 0 Then
                    For i = 0 To Len(ObjectList(IndexInObjectList).DefaultValue) - 1
                        BufferToRead(i) = AscW(Mid(ObjectList(IndexInObjectList).DefaultValue, i + 1, 1))
                    Next
                Else
                    ' An empty string is answered as four spaces, which matches NbrBytesToRead =
                    ' 4.
                    BufferToRead(0) = &H20
                    BufferToRead(1) = &H20
                    BufferToRead(2) = &H20
                    BufferToRead(3) = &H20
                End If

                Return True
            Catch
                Return False
            End Try
VisibleString:
            Try
                If Len(ObjectList(IndexInObjectList).DefaultValue) > 0 Then

                    For i = 0 To Len(ObjectList(IndexInObjectList).DefaultValue) - 1
                        BufferToRead(i) = AscW(Mid(ObjectList(IndexInObjectList).DefaultValue, i + 1, 1))
                    Next
                Else
                    BufferToRead(0) = &H20
                    BufferToRead(1) = &H20
                    BufferToRead(2) = &H20
                    BufferToRead(3) = &H20
                End If
                Return True
            Catch
                Return False
            End Try
universalEnd:
        End If

    End Function

    Private Function WriteObjectValue() As Boolean
        Dim i As Integer
        Dim resultInt As Long
        Dim resultstr As String

        'Recherche et combinaison de l'Index et SubIndex renvoyé par le master à l'index dans la table de dico
        IndexInObjectList = FindObjectInList(SDOIndex, SDOSubIndex)
        'Abort
        If IndexInObjectList = -1 Then
            Abort(10)
            Return False
        End If

        'Test des droit d'accès read only
        If ObjectList(IndexInObjectList).AccessType = "ro" Or ObjectList(IndexInObjectList).AccessType = "const" Then
            Abort(9)
            Return False
        End If

        'test si une procedure est a appeller
        If ObjectList(IndexInObjectList).Procedure <> Nothing Then
            Return ObjectList(IndexInObjectList).Procedure.Invoke(False)
        Else
            'gestion of no procedure in list

            'recup du nombre d'octets à lire
            'sélection de la lecture d'un octet ou de 2 octets ou de 4 octets

            Select Case ObjectList(IndexInObjectList).DataType
                Case "0x0002", "0x0005"
                    ' Written values are stored back as "0x" hex text, so later reads take the hex
                    ' path. Example: bytes 34 12 become "0x1234".
                    ObjectList(IndexInObjectList).DefaultValue = "0x" & Hex(BufferToWrite(0))
                Case "0x0003", "0x0006"
                    resultInt = BufferToWrite(1)
                    resultInt = (resultInt << 8) + BufferToWrite(0) 'bits de PI des 2 octets lu
                    ObjectList(IndexInObjectList).DefaultValue = "0x" & Hex(resultInt)
                Case "0x0004", "0x0007"
                    resultInt = BufferToWrite(3)
                    resultInt = (resultInt << 8) + BufferToWrite(2)
                    resultInt = (resultInt << 8) + BufferToWrite(1)
                    resultInt = (resultInt << 8) + BufferToWrite(0)
                    ObjectList(IndexInObjectList).DefaultValue = "0x" & Hex(resultInt)
                Case "0x0009", "0x000A"
                    resultstr = ""
                    ' The string length is the smaller of the announced size and the buffer
                    ' length, with one character per byte.
                    For i = 0 To Math.Min(CLng(NbrBytesToWrite), BufferToWrite.Length) - 1
                        resultstr &= ChrW(BufferToWrite(i))
                    Next
                    ObjectList(IndexInObjectList).DefaultValue = resultstr
                Case Else
                    Return False
            End Select
            Return True
        End If
    End Function


    ''' <summary>
    ''' Linear scan that returns the first match. Index and SubIndex are stored as "0x" text and
    ''' parsed from the third character. One unparsable entry makes the whole search return -1.
    ''' </summary>
    Private Function FindObjectInList(ByVal IndexToFind As UInt16, ByVal SubIndextoFind As Byte) As Integer
        'Recherche de l'index et du subindex dans la table de dico
        'retourne la position de l'objet ou -1 s'il n'est pas trouvé
        Dim i As Long
        Dim found As Boolean
        ' These locals hide the SDOIndex and SDOSubIndex fields inside this function.
        Dim SDOIndex As UInt16
        Dim SDOSubIndex As Byte

        With Me
            Try
                found = False
                For i = 0 To UBound(ObjectList)
                    SDOIndex = CUShort("&h" & Mid(ObjectList(i).Index, 3))
                    SDOSubIndex = CByte("&h" & Mid(ObjectList(i).SubIndex, 3))
                    If SDOIndex = IndexToFind And SDOSubIndex = SubIndextoFind Then
                        found = True
                        Exit For
                    End If
                Next

            Catch
                Return -1
            End Try

            If found Then Return i Else Return -1

        End With
    End Function

    ''' <summary>
    ''' Abort frame with command 0x80. It echoes the current index and subindex and sends the 32-bit
    ''' code least significant byte first.
    ''' </summary>
    Private Sub Abort(ByVal AbortIndex As Byte)
        SDOclient(0) = &H80
        SDOclient(1) = SDOIndex And &HFF
        SDOclient(2) = (SDOIndex \ &H100) And &HFF
        SDOclient(3) = SDOSubIndex And &HFF
        SDOclient(4) = AbortCode(AbortIndex) And &HFF
        SDOclient(5) = (AbortCode(AbortIndex) >> 8) And &HFF
        SDOclient(6) = (AbortCode(AbortIndex) >> 16) And &HFF
        SDOclient(7) = (AbortCode(AbortIndex) >> 24) And &HFF
    End Sub

#End Region
End Class
