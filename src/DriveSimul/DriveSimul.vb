Partial Public Class Drive

    '==================================================================
    '   Name : UpdateDriveParFile
    '   Descr : Met à jour le fichier de paramètres DRIVEPAR.TXT
    '   Parameters : 
    '   Return : 
    '   Remarque : On boucle sur toutes les lignes du fichier, si on
    '   trouve un param "normal" (adressable en mémoire DS) on l'update
    '   pour refléter la mémoire DS courante, sinon on le laisse, mais 
    '   on le copie dans le nouveau fichier.
    '___________________________________________________________________
    Private Sub UpdateDriveParFile()
        Dim Path As String
        Dim SrcFiles As System.IO.StreamReader
        Dim Datas As System.IO.StreamWriter
        Dim strLine As String
        Dim strResult As String
        Dim strIndex As String
        Dim strSubIndex As String
        Dim strValue As String
        Dim intPos1 As Integer
        Dim intPos2 As Integer
        Dim strExtract As String
        Dim PosInObjectList As Integer

        strIndex = ""
        strSubIndex = ""
        strValue = ""
        strLine = ""
        strResult = ""

        ' The node folder takes precedence over the Save folder. If neither holds DRIVEPAR.TXT,
        ' nothing is written.
        If My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\" & NodeID.ToString & "\" & "DRIVEPAR.TXT") Then
            Path = SimulPath & "DriveSimul\" & NodeID.ToString & "\" & "DRIVEPAR.TXT"
        ElseIf My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\" & "DRIVEPAR.TXT") Then
            Path = SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\" & "DRIVEPAR.TXT"
        Else
            Exit Sub
        End If

        Try
            'Ouverture du fichier source et du fichier de sortie
            Datas = My.Computer.FileSystem.OpenTextFileWriter(SimulPath & "DriveSimul\" & NodeID.ToString & "\" & "NEW_DRIVEPAR.TXT", False)
            SrcFiles = My.Computer.FileSystem.OpenTextFileReader(Path)

            'Boucle sur toutes les entrées valides du fichier de paramètres
            Do While Not SrcFiles.EndOfStream
                strLine = SrcFiles.ReadLine
                ' Only lines holding both "," and "=" are parsed. All other lines, and entries not
                ' found in ObjectList, are copied unchanged, so the output keeps every line of the
                ' source.
                If InStr(1, strLine, ",") <> 0 And InStr(1, strLine, "=") <> 0 Then
                    'Si la ligne lue est valide
                    intPos2 = InStr(1, strLine, ",")       'Position de la virgule
                    intPos1 = InStr(1, strLine, "=")       'Position de l'égal
                    ' The index is the text before the first comma. A 0x/0X prefix keeps up to 4
                    ' hex digits after it. A decimal number is turned into hex, so "24672" gives
                    ' "6060".
                    strExtract = Mid(strLine, 1, intPos2 - 1)       'Index que l'on extrait
                    strIndex = "" : strSubIndex = ""
                    If InStr(1, strExtract, "0x") <> 0 Then
                        strIndex = Mid(strExtract, InStr(1, strExtract, "0x") + 2, 4)
                    ElseIf InStr(1, strExtract, "0X") <> 0 Then
                        strIndex = Mid(strExtract, InStr(1, strExtract, "0X") + 2, 4)
                    ElseIf IsNumeric(Replace(strExtract, " ", "")) Then
                        strIndex = Hex(Mid(strExtract, 1))
                    End If

                    ' The sub-index is the text between the comma and the "=". The comma must come
                    ' before the "=" for this length to be positive.
                    strExtract = Mid(strLine, intPos2 + 1, intPos1 - (intPos2 + 1))
                    If InStr(1, strExtract, "0x") <> 0 Then
                        strSubIndex = Mid(strExtract, InStr(1, strExtract, "0x") + 2, 4)
                    ElseIf InStr(1, strExtract, "0X") <> 0 Then
                        strSubIndex = Mid(strExtract, InStr(1, strExtract, "0X") + 2, 4)
                    ElseIf IsNumeric(Replace(strExtract, " ", "")) Then
                        strSubIndex = Hex(Mid(strExtract, 1))
                    End If
                    'On est sûr d'avoir la ligne avec l'index dans le format UInt16 le sub-index sur un UInt8
                    strIndex = UCase(strIndex)
                    strSubIndex = UCase(strSubIndex)
                    ' Index must fit 16 bits and sub-index 8 bits. A conversion error jumps to the
                    ' Catch and ends the whole update, leaving DRIVEPAR.TXT as it was. A key that is
                    ' neither hex nor numeric leaves the line as it is.
                    PosInObjectList = If(strIndex = "" Or strSubIndex = "", -1, FindObjectInList(CUShort("&H" & strIndex), CByte("&H" & strSubIndex)))
                    If PosInObjectList <> -1 Then
                        'Si la ligne lue est enregistrée dans la liste des paramètres par défaut
                        strValue = ObjectList(PosInObjectList).DefaultValue        'On update la valeur par celle trouvée dans la mémoire DS
                        ' Values of data type 0x0009 or 0x000A are written inside double quotes.
                        If ObjectList(PosInObjectList).DataType = "0x0009" Or ObjectList(PosInObjectList).DataType = "0x000A" Then
                            'Si le type de la valeur est string
                            strValue = Chr(34) & strValue & Chr(34)     'On rajoute des guillemets de part et d'autre de la valeur de la chaine
                        End If
                        ' Everything up to and including "=" is kept and the rest of the line is
                        ' replaced. "0x6060,0x00=5 ; mode" becomes "0x6060,0x00=" followed by the
                        ' stored value, so any trailing text is dropped.
                        strResult = Mid(strLine, 1, intPos1) & strValue   'On en déduit la nouvelle ligne à enregistrer dans le fichier de sortie
                        Datas.WriteLine(strResult)
                    Else
                        Datas.WriteLine(strLine)
                    End If
                Else
                    Datas.WriteLine(strLine)
                End If
            Loop
            ' Both streams must be closed before the delete and move below, or Windows refuses to
            ' touch files that are still open.
            SrcFiles.Close()
            Datas.Close()
            ' When Path is the Save copy, this deletes it, and the test below then finds nothing
            ' to delete.
            My.Computer.FileSystem.DeleteFile(Path)         'On efface le fichier DRIVEPAR.TXT
            If My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\" & "DRIVEPAR.TXT") Then
                My.Computer.FileSystem.DeleteFile(SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\" & "DRIVEPAR.TXT")
            End If
            ' The finished output becomes DRIVEPAR.TXT in the node folder. The copy below makes
            ' the Save folder hold an identical file.
            My.Computer.FileSystem.MoveFile(SimulPath & "DriveSimul\" & NodeID.ToString & "\" & "NEW_DRIVEPAR.TXT", SimulPath & "DriveSimul\" & NodeID.ToString & "\" & "DRIVEPAR.TXT")    'On renomme le fichier de sortie en DRIVEPAR.TXT ancien
            My.Computer.FileSystem.CopyFile(SimulPath & "DriveSimul\" & NodeID.ToString & "\" & "DRIVEPAR.TXT", SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\" & "DRIVEPAR.TXT")       'On fait une copie pour garder intouchées les valeurs par défaut

        Catch
            If SrcFiles IsNot Nothing Then SrcFiles.Close()
            If Datas IsNot Nothing Then Datas.Close()
        End Try
    End Sub

    '===============================================================================
    '   Name : InitObjectProcedures
    '   Descr : Associe une délégate aux objets standards
    '   Parameters : 
    '   Return : 
    '_______________________________________________________________________________


    Private Sub InitObjectProcedures()
        Dim Index As Integer

        ' A handler is attached only when the object is present in ObjectList. Absent objects are
        ' skipped without error.
        Index = FindObjectInList(&H1010US, &H1S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_1010_1
        End If

        Index = FindObjectInList(&H3411S, &H0S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_3411_0
        End If

        Index = FindObjectInList(&H3412S, &H0S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_3412_0
        End If

        Index = FindObjectInList(&H6060S, &H0S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6060_0
        End If

        Index = FindObjectInList(&H6080S, &H0S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6080_0
        End If

        Index = FindObjectInList(&H6093S, &H2S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6093_2
        End If

        Index = FindObjectInList(&H3426S, &H0S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_3426_0
        End If

        Index = FindObjectInList(&H6410S, &H6S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_6
        End If

        Index = FindObjectInList(&H6410S, &H7S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_7
        End If

        Index = FindObjectInList(&H6410S, &HDS)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_D
        End If

        Index = FindObjectInList(&H6410S, &HES)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_E
        End If

        Index = FindObjectInList(&H6410S, &HFS)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_F
        End If

        Index = FindObjectInList(&H6410S, &H10S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_10
        End If

        Index = FindObjectInList(&H6410S, &H15S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_15
        End If

        Index = FindObjectInList(&H6410S, &H16S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_16
        End If

        Index = FindObjectInList(&H6410S, &H17S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_17
        End If

        Index = FindObjectInList(&H6410S, &H18S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_18
        End If

        Index = FindObjectInList(&H6410S, &H19S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6410_19
        End If

        Index = FindObjectInList(&H6510S, &H4S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6510_4
        End If

        Index = FindObjectInList(&H6510S, &H5S)
        If Index <> -1 Then
            ObjectList(Index).Procedure = AddressOf DriveFct_6510_5
        End If

        For Channel As Byte = 1 To 4
            Index = FindObjectInList(&H5803S, Channel)
            If Index <> -1 Then
                ObjectList(Index).Procedure = AddressOf DriveFct_5803
            End If
        Next

    End Sub

    '===============================================================================
    '   Name : SetDriveBusy
    '   Descr : Lance la tache correspondant à la mise à ON du RW 0x6410.0A
    '   Parameters : Nombre de secondes pendant lesquelles le Drive restera busy
    '   Return : 
    '   Creation : 10.04.08
    '   Update : 20.08.10: Adaptation au BGW
    '___________________________________________________________________________________


    Private Sub SetDriveBusy(ByVal NbSecondes As UInt16)
        ' Each call creates a new worker and nothing cancels the previous one. Overlapping calls
        ' each clear bit 15 when their own delay ends.
        DriveBusyTask = New System.ComponentModel.BackgroundWorker()
        DriveBusyTask.RunWorkerAsync(NbSecondes)
    End Sub

    '=============================================================================
    '   Name : DriveBusyTask_DoWork
    '   Descr : Tâche de fond qui gère le passage à OFF du RW 0x6410.0A
    '   Parameters : 
    '   Return : 
    '   Remarque :
    '   Creation : 20.08.10
    '   Update : 
    '_____________________________________________________________________________

    Private Sub DriveBusyTask_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles DriveBusyTask.DoWork
        Dim Worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        'Do the background task.
        e.Result = DriveBusyTaskTraitment(CInt(e.Argument), Worker, e)
    End Sub

    '==============================================================================
    '   Name : DriveBusyTaskTraitment
    '   Descr : Traitement de la tâche de fond
    '   Parameters : 
    '   Return : None
    '   Remarque :
    '   Creation : 20.08.10
    '   Update : 
    '_______________________________________________________________________________

    Private Function DriveBusyTaskTraitment(ByVal Duree As UInt16, ByVal worker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs) As Int64
        Dim PosInObjectList As Integer
        Dim temp As UInt16


        ' Cancellation is checked only here, before the bit is set. Once the wait has started, it
        ' always runs to the end.
        If worker.CancellationPending = True Then
            e.Cancel = True
        Else

            'Cherche l'index de l'objet 0x6041.0 
            PosInObjectList = FindObjectInList(&H6041US, &H0US)

            ' If 0x6041.0 is absent, the worker ends at once without waiting.
            If PosInObjectList <> -1 Then
                Try
                    'Initialise le Drive en Op
                    If InStr(ObjectList(PosInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(PosInObjectList).DefaultValue, "0X") <> 0 Then
                        '================================================================
                        '   Branchement s'il s'agit d'une valeur hexa
                        '________________________________________________________________
                        temp = CUShort("&h" & Mid(ObjectList(PosInObjectList).DefaultValue, 3))
                        ' Sets bit 15 of 0x6041.0 for the busy period. A hex value is rewritten by
                        ' Hex() without leading zeros, so "0x0037" becomes "0x8037" and later
                        ' "0x37".
                        temp = temp Or &H8000US
                        ObjectList(PosInObjectList).DefaultValue = "0x" & Hex(temp)
                        '================================================================
                        '   Branchement s'il s'agit d'une valeur décimale
                        '________________________________________________________________
                    ElseIf IsNumeric(ObjectList(PosInObjectList).DefaultValue) Then
                        temp = CUShort(ObjectList(PosInObjectList).DefaultValue)
                        temp = temp Or &H8000US
                        ' A decimal value stays decimal: 567 becomes 33335 and returns to 567 when
                        ' the bit is cleared.
                        ObjectList(PosInObjectList).DefaultValue = temp
                    End If
                Catch
                End Try

                'Attend la durée précisée en paramètre
                System.Threading.Thread.Sleep(Duree * 1000)

                Try
                    'Passage à Quick Stop du Drive
                    If InStr(ObjectList(PosInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(PosInObjectList).DefaultValue, "0X") <> 0 Then
                        '================================================================
                        '   Branchement s'il s'agit d'une valeur hexa
                        '________________________________________________________________
                        temp = CUShort("&h" & Mid(ObjectList(PosInObjectList).DefaultValue, 3))
                        ' Clears bit 15 again and leaves the other 15 bits as they were. A value
                        ' that is neither hex nor numeric is left untouched by both steps.
                        temp = temp And &H7FFFUS
                        ObjectList(PosInObjectList).DefaultValue = "0x" & Hex(temp)
                        '================================================================
                        '   Branchement s'il s'agit d'une valeur décimale
                        '________________________________________________________________
                    ElseIf IsNumeric(ObjectList(PosInObjectList).DefaultValue) Then
                        temp = CUShort(ObjectList(PosInObjectList).DefaultValue)
                        temp = temp And &H7FFFUS
                        ObjectList(PosInObjectList).DefaultValue = temp

                    End If
                Catch
                End Try
            End If
        End If

    End Function

    '===============================================================================
    '   Name : InitDefaultObjectList
    '   Descr : Créer la liste des objets par défaut
    '   Parameters : -
    '   Return : -
    '   Remarque :
    '_______________________________________________________________________________

    Private Sub InitDefaultObjectList()

        ' Must equal the number of entries filled below. The list is sized from it, so an added
        ' entry needs this count raised.
        NbrOfDefaultParameters = 11            'Nombre d'items dans la liste
        ReDim ObjectList(0 To NbrOfDefaultParameters - 1)     'Redim la liste des objets selon le nombre de paramètres

        'Index 0x5F40 = Fichier de paramètres
        ObjectList(0).Index = "0x5F40"                              'Entrée valide
        ObjectList(0).SubIndex = "0x00"
        ObjectList(0).DataType = "0x000A"
        ObjectList(0).AccessType = "rw"
        ObjectList(0).DefaultValue = "DRIVEPAR.TXT"
        ObjectList(0).Procedure = AddressOf DriveFct_5F40_0

        'Index 0x5F42 = Numéro des blocs
        ObjectList(1).Index = "0x5F42"                              'Entrée valide
        ObjectList(1).SubIndex = "0x00"
        ObjectList(1).DataType = "0x0005"
        ObjectList(1).AccessType = "const"
        ObjectList(1).DefaultValue = "0x05"
        ' No handler is attached to this constant entry.
        ObjectList(1).Procedure = Nothing

        ObjectList(2).Index = "0x5F42"                              'Entrée valide
        ObjectList(2).SubIndex = "0x01"
        ObjectList(2).DataType = "0x0004"
        ObjectList(2).AccessType = "rw"
        ObjectList(2).DefaultValue = "0x00000000"
        ObjectList(2).Procedure = AddressOf DriveFct_5F42_1

        ObjectList(3).Index = "0x5F42"                              'Entrée valide
        ObjectList(3).SubIndex = "0x02"
        ObjectList(3).DataType = "0x0004"
        ObjectList(3).AccessType = "rw"
        ObjectList(3).DefaultValue = "0x00000000"
        ObjectList(3).Procedure = AddressOf DriveFct_5F42_2

        ObjectList(4).Index = "0x5F42"                              'Entrée valide
        ObjectList(4).SubIndex = "0x03"
        ObjectList(4).DataType = "0x0004"
        ObjectList(4).AccessType = "rw"
        ObjectList(4).DefaultValue = "0x00000000"
        ObjectList(4).Procedure = AddressOf DriveFct_5F42_3

        ObjectList(5).Index = "0x5F42"                              'Entrée valide
        ObjectList(5).SubIndex = "0x04"
        ObjectList(5).DataType = "0x0003"
        ObjectList(5).AccessType = "rw"
        ObjectList(5).DefaultValue = "0x0000"
        ObjectList(5).Procedure = AddressOf DriveFct_5F42_4

        ObjectList(6).Index = "0x5F42"                              'Entrée valide
        ObjectList(6).SubIndex = "0x05"
        ObjectList(6).DataType = "0x0003"
        ObjectList(6).AccessType = "ro"
        ObjectList(6).DefaultValue = "0x0000"
        ObjectList(6).Procedure = AddressOf DriveFct_5F42_5

        'Index 0x5F48 = Navigation dans l'arboréscence
        ObjectList(7).Index = "0x5F48"                              'Entrée valide
        ObjectList(7).SubIndex = "0x00"
        ObjectList(7).DataType = "0x000A"
        ObjectList(7).AccessType = "ro"
        ObjectList(7).DefaultValue = "0x00"
        ObjectList(7).Procedure = AddressOf DriveFct_5F48_0

        'Index 0x5F49 = Création d'un répertoire
        ObjectList(8).Index = "0x5F49"                              'Entrée valide
        ObjectList(8).SubIndex = "0x00"
        ObjectList(8).DataType = "0x000A"
        ObjectList(8).AccessType = "wo"
        ObjectList(8).DefaultValue = "0x00"
        ObjectList(8).Procedure = AddressOf DriveFct_5F49_0

        'Index 0x5F4A = Dimension des fichiers
        ObjectList(9).Index = "0x5F4A"                              'Entrée valide
        ObjectList(9).SubIndex = "0x00"
        ObjectList(9).DataType = "0x000A"
        ObjectList(9).AccessType = "ro"
        ObjectList(9).DefaultValue = ""
        ObjectList(9).Procedure = AddressOf DriveFct_5F4A_0

        'Objets DS301
        'Index 1011 = Réinitialisation des paramètres
        ObjectList(10).Index = "0x1011"                                 'Entrée valide
        ObjectList(10).SubIndex = "0x01"
        ObjectList(10).DataType = "0x0007"
        ObjectList(10).AccessType = "rw"
        ObjectList(10).DefaultValue = "0x00000000"
        ObjectList(10).Procedure = AddressOf DriveFct_1011_1
    End Sub

    '************************************************************************************
    '   Procédures de lecture/écriture des codes standards 
    '************************************************************************************

    '==================================================================================
    '   Name : DriveFct_5F40_0
    '   Descr : 5F40.0 Fichier de paramètres lecture/écriture 
    '   Parameters : 
    '   Return : -
    '   Remarque : 
    '   Update : 
    '________________________________________________________________________________

    Private Function DriveFct_5F40_0(ByVal Reading As Boolean) As Boolean
        Dim i As Integer

        If Reading = True Then
            '===============================================
            ' Lecture du paramètre
            '-----------------------------------------------
            Try
                ' This handler uses the class field IndexInObjectList and so depends on the caller
                ' having set it to this entry. The 0x5F42 handlers declare a local of the same
                ' name that hides the field.
                NbrBytesToRead = CUInt(Len((ObjectList(IndexInObjectList).DefaultValue)))
                ReDim BufferToRead(0 To NbrBytesToRead - 1)
                For i = 0 To Len((ObjectList(IndexInObjectList).DefaultValue)) - 1
                    ' Asc turns each character into one byte, so the answer is exactly Len(value)
                    ' bytes with no terminator.
                    BufferToRead(i) = Asc(Mid((ObjectList(IndexInObjectList).DefaultValue), i + 1, 1))
                Next
                DriveFct_5F40_0 = True
            Catch
                DriveFct_5F40_0 = False
            End Try
        Else
            '===============================================
            ' Ecriture du paramètre
            '-----------------------------------------------
            ' Libération de la mémoire
            ObjectList(IndexInObjectList).DefaultValue = ""
            For i = 0 To NbrBytesToWrite - 1
                ' Each received byte becomes the character with the same code (0–255). With
                ' NbrBytesToWrite = 0 the loop does not run and the value stays empty.
                ObjectList(IndexInObjectList).DefaultValue = ObjectList(IndexInObjectList).DefaultValue & ChrW(BufferToWrite(i))
            Next
            DriveFct_5F40_0 = True
        End If
    End Function


    '===============================================================================
    '   Name : DriveFct_5F42_1
    '   Descr : 5F42.1 Numéro des blocs St. dévice lecture seule
    '   Parameters : 
    '   Return : If OK then TRUE else FALSE
    '   Remarque :
    '   Creation : 07.10.09
    '   Update : 
    '_______________________________________________________________________________

    Private Function DriveFct_5F42_1(ByVal Reading As Boolean) As Boolean
        Dim i As UInt16
        Dim Val As Integer
        Dim IndexInObjectList As Integer

        If Reading = True Then
            ' The value parsed is the one held in 0x5F40.0, not in this entry. A missing 0x5F40.0
            ' makes the read fail.
            IndexInObjectList = FindObjectInList(&H5F40US, &H00US)
            If IndexInObjectList = -1 Then
                DriveFct_5F42_1 = False
                Exit Function
            End If

            ReDim BufferToRead(0 To 3)
            NbrBytesToRead = 4
            Try
                'Convertit l'index en hexadécimal si sous forme de texte (0x)
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    ' Mid from position 3 expects the "0x" prefix at the very start of the value.
                    Val = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    ' A decimal value goes through Hex and back, which gives the same number:
                    ' "300" becomes "12C" and then 300.
                    Val = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If

                For i = 0 To NbrBytesToRead - 1
                    ' Little-endian: Val = 0x12345678 fills the buffer with 78 56 34 12. If the
                    ' value is neither hex nor numeric, Val stays 0 and four zero bytes are
                    ' returned.
                    BufferToRead(i) = CByte((Val >> (8 * i)) And &HFF)
                Next

                DriveFct_5F42_1 = True
            Catch
                DriveFct_5F42_1 = False
            End Try
        Else
            ' Writes are accepted and change nothing.
            DriveFct_5F42_1 = True
        End If
    End Function

    '===============================================================================
    '   Name : DriveFct_5F42_2
    '   Descr : 5F42.2 Numéro des blocs St. dévice lecture/écriture
    '   Parameters : 
    '   Return : If OK then TRUE else FALSE
    '   Remarque :
    '   Creation : 07.10.09
    '   Update : 
    '_______________________________________________________________________________

    Private Function DriveFct_5F42_2(ByVal Reading As Boolean) As Boolean
        Dim i As UInt16
        Dim Val As Integer
        Dim IndexInObjectList As Integer

        If Reading = True Then
            IndexInObjectList = FindObjectInList(&H5F40US, &H00US)
            If IndexInObjectList = -1 Then
                DriveFct_5F42_2 = False
                Exit Function
            End If

            ReDim BufferToRead(0 To 3)
            NbrBytesToRead = 4
            Try
                'Convertit l'index en hexadécimal si sous forme de texte (0x)
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    Val = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    Val = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If

                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = CByte((Val >> (8 * i)) And &HFF)
                Next

                DriveFct_5F42_2 = True
            Catch
                DriveFct_5F42_2 = False
            End Try
        Else
            DriveFct_5F42_2 = True
        End If
    End Function

    '===============================================================================
    '   Name : DriveFct_5F42_3
    '   Descr : 5F42.3 Numéro des blocs St. dévice lecture/écriture
    '   Parameters : 
    '   Return : If OK then TRUE else FALSE
    '   Remarque :
    '   Creation : 07.10.09
    '   Update : 
    '_______________________________________________________________________________

    Private Function DriveFct_5F42_3(ByVal Reading As Boolean) As Boolean
        Dim i As UInt16
        Dim Val As Integer
        Dim IndexInObjectList As Integer

        If Reading = True Then
            IndexInObjectList = FindObjectInList(&H5F40US, &H00US)
            If IndexInObjectList = -1 Then
                DriveFct_5F42_3 = False
                Exit Function
            End If

            ReDim BufferToRead(0 To 3)
            NbrBytesToRead = 4
            Try
                'Convertit l'index en hexadécimal si sous forme de texte (0x)
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    Val = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    Val = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If

                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = CByte((Val >> (8 * i)) And &HFF)
                Next

                DriveFct_5F42_3 = True
            Catch
                DriveFct_5F42_3 = False
            End Try
        Else
            DriveFct_5F42_3 = True
        End If
    End Function

    '===============================================================================
    '   Name : DriveFct_5F42_4
    '   Descr : 5F42.4 Numéro des blocs St. dévice lecture/écriture
    '   Parameters : 
    '   Return : If OK then TRUE else FALSE
    '   Remarque :
    '   Creation : 07.10.09
    '   Update : 
    '_______________________________________________________________________________

    Private Function DriveFct_5F42_4(ByVal Reading As Boolean) As Boolean
        Dim i As UInt16
        Dim Val As Integer
        Dim IndexInObjectList As Integer
        Dim FileName As String

        ' The lookup comes before the branch, so a missing 0x5F40.0 makes reads and writes fail
        ' alike.
        IndexInObjectList = FindObjectInList(&H5F40US, &H00US)

        If IndexInObjectList = -1 Then
            DriveFct_5F42_4 = False
            Exit Function
        End If

        If Reading = True Then
            ReDim BufferToRead(0 To 1)
            NbrBytesToRead = 2
            Try
                'Convertit l'index en hexadécimal si sous forme de texte (0x)
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    Val = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    Val = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If

                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = CByte((Val >> (8 * i)) And &HFF)
                Next

                DriveFct_5F42_4 = True
            Catch
                DriveFct_5F42_4 = False
            End Try
        Else
            Dim Statut As Int16
            ' A write to this entry deletes the file named in 0x5F40.0, and only inside this
            ' node's folder. The status is returned through BufferToRead.
            FileName = ObjectList(IndexInObjectList).DefaultValue
            If IsInsideNodeFolder(FileName) AndAlso My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName) Then
                My.Computer.FileSystem.DeleteFile(SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName)
                Statut = 0
            Else
                ' -4 is sent as FC FF, low byte first.
                Statut = -4
            End If
            Try
                NbrBytesToRead = 2
                ReDim BufferToRead(0 To NbrBytesToRead - 1)
                BufferToRead(0) = CByte(Statut And &HFF)
                BufferToRead(1) = CByte((Statut >> 8) And &HFF)
                DriveFct_5F42_4 = True
            Catch
                DriveFct_5F42_4 = False
            End Try
        End If
    End Function

    '===============================================================================
    '   Name : DriveFct_5F42_5
    '   Descr : 5F42.5 Numéro des blocs St. dévice lecture seule
    '   Parameters : 
    '   Return : If OK then TRUE else FALSE
    '   Remarque :
    '   Creation : 07.10.09
    '   Update : 
    '_______________________________________________________________________________

    Private Function DriveFct_5F42_5(ByVal Reading As Boolean) As Boolean
        Dim Statut As Int16
        Dim FileName As String
        Dim IndexInObjectList As Integer

        IndexInObjectList = FindObjectInList(&H5F40US, &H00US)

        If IndexInObjectList = -1 Then
            DriveFct_5F42_5 = False
            Exit Function
        End If

        'Test si le fichier est présent dans le répertoire du DriveSimul
        FileName = ObjectList(IndexInObjectList).DefaultValue
        ' The answer is the same for reads and writes: 1 if the named file exists in the node
        ' folder, 0 otherwise.
        If IsInsideNodeFolder(FileName) AndAlso My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName) Then
            Statut = 1
        Else
            Statut = 0
        End If

        'Retourne le statut de l'existence du fichier (0 = n'existe pas 1 = existe)
        Try
            NbrBytesToRead = 2
            ReDim BufferToRead(0 To NbrBytesToRead - 1)
            BufferToRead(0) = CByte(Statut And &HFF)
            BufferToRead(1) = CByte((Statut >> 8) And &HFF)
            DriveFct_5F42_5 = True
        Catch
            DriveFct_5F42_5 = False
        End Try
    End Function

    ''' <summary>
    ''' Guards every file action taken on the name held in 0x5F40.0. GetFullPath resolves ".."
    ''' segments, so a name that climbs out of the node folder fails the prefix test. A path it
    ''' cannot parse throws and yields False.
    ''' </summary>
    Private Function IsInsideNodeFolder(ByVal FileName As String) As Boolean
        Dim BaseDir As String
        Dim FullName As String
        Try
            BaseDir = System.IO.Path.GetFullPath(SimulPath & "DriveSimul\" & NodeID.ToString & "\")
            FullName = System.IO.Path.GetFullPath(SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName)
        Catch
            Return False
        End Try
        ' BaseDir keeps its trailing backslash, so a sibling folder does not pass. With NodeID 12,
        ' "..\123\a.txt" resolves under "DriveSimul\123\", which does not start with
        ' "DriveSimul\12\". The comparison ignores case, as Windows paths do.
        Return FullName.StartsWith(BaseDir, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
