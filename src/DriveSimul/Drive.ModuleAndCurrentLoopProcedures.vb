' Implements object-dictionary handlers for a simulated drive that move data between the node
' folder SimulPath\DriveSimul\<NodeID> and the shared buffers. Read handlers fill BufferToRead and
' set NbrBytesToRead. Write handlers decode BufferToWrite, which the caller must fill beforehand.
' Module file transfer takes its file name from object 5F40:00 and passes the path through
' IsInsideFolder before touching the disk. The 1011:01, 1010:01 and 3411:00 handlers act on a
' write only when a 32-bit little-endian signature matches, and then reload parameter files, save
' DRIVEPAR, or compute current-loop gains stored back into ObjectList. Each DriveFct handler
' catches exceptions and returns False instead of throwing.
Imports DriveSimul.Drive

Partial Public Class Drive


#Region "DRIVE PROCEDURES"


#Region "Com module"

    ''' <summary>
    ''' Returns the whole module file named by 5F40:00 as BufferToRead, with NbrBytesToRead set to
    ''' the file length in bytes. Returns False if 5F40:00 is missing, the name resolves outside the
    ''' node folder, the file does not exist, or any file access throws.
    ''' </summary>
    Private Function DriveFct_5F48_0(ByVal Reading As Boolean) As Boolean
        'Read module data object $$
        '----------------------------------
        Try
            Dim index As Integer
            Dim FileName As String

            ' 5F40:00 is shared with the write handler, so setting its value selects which file
            ' both handlers act on.
            index = FindObjectInList(&H5F40, 0)
            If index = -1 Then
                Return False
            End If

            FileName = ObjectList(index).DefaultValue

            ' The check runs before FileExists, so a name containing ".." or an absolute path is
            ' rejected even when the target file exists.
            If IsInsideFolder(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString, GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName) = False Then Return False

            If My.Computer.FileSystem.FileExists(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName) = False Then Return False

            ' NbrBytesToRead and the buffer size both come from the on-disk length, so an empty
            ' file gives a count of 0 and an empty buffer.
            NbrBytesToRead = My.Computer.FileSystem.GetFileInfo(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName).Length
            ReDim BufferToRead((NbrBytesToRead) - 1)

            BufferToRead = My.Computer.FileSystem.ReadAllBytes(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName)

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes BufferToWrite to the file named by 5F40:00, both in the node folder and in the
    ''' Save\&lt;NodeID&gt; copy, replacing any existing content.
    ''' </summary>
    Private Function DriveFct_5F49_0(ByVal Reading As Boolean) As Boolean
        'Write module data object $$
        '----------------------------------

        Try
            Dim index As Integer
            Dim FileName As String

            index = FindObjectInList(&H5F40, 0)
            If index = -1 Then
                Return False
            End If

            FileName = ObjectList(index).DefaultValue

            ' Both destination paths are checked before either write, so a rejected name leaves
            ' both folders untouched.
            If IsInsideFolder(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString, GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName) = False Then Return False
            If IsInsideFolder(GlobalDeclarations.SimulPath & "DriveSimul\Save\" & NodeID.ToString, GlobalDeclarations.SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\" & FileName) = False Then Return False

            ' Append is False, so the file is truncated to exactly BufferToWrite. If the second
            ' write throws, the first file keeps the new content and the function still returns
            ' False.
            My.Computer.FileSystem.WriteAllBytes(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\" & FileName, BufferToWrite, False)
            My.Computer.FileSystem.WriteAllBytes(GlobalDeclarations.SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\" & FileName, BufferToWrite, False)

            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Resolves both paths with GetFullPath so ".." segments are applied before comparing. The path
    ''' must lie strictly below BaseFolder, compared case-insensitively. Example: with base
    ''' ...\DriveSimul\5, the name "..\6\a.bin" resolves to ...\DriveSimul\6\a.bin, which does not
    ''' start with ...\DriveSimul\5\, so the result is False.
    ''' </summary>
    Private Function IsInsideFolder(ByVal BaseFolder As String, ByVal FilePath As String) As Boolean
        Dim FullBase As String = System.IO.Path.GetFullPath(BaseFolder)
        ' The trailing separator stops a sibling folder such as ...\DriveSimul\51 from matching
        ' the base ...\DriveSimul\5 as a plain prefix.
        If Not FullBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then
            FullBase = FullBase & System.IO.Path.DirectorySeparatorChar
        End If
        Dim FullPath As String = System.IO.Path.GetFullPath(FilePath)
        ' The length condition rejects a path that resolves to the base folder itself, for example
        ' an empty file name.
        Return FullPath.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase) AndAlso FullPath.Length > FullBase.Length
    End Function

    ''' <summary>
    ''' Builds a text listing of the files directly in the node folder and returns it as one byte
    ''' per character. Subfolders such as Save are not listed.
    ''' </summary>
    Private Function DriveFct_5F4A_0(ByVal Reading As Boolean) As Boolean
        'Read module directory $$
        '-----------------------------
        Dim Dir As String

        Try
            Dim FileName As String
            Dim FileSize As UInt32
            Dim Nbr As UInt16

            Dir = ""
            Nbr = 0

            ' Each file adds a line "<name> <size>" ending in CR LF. Example: a.txt of 10 bytes
            ' and b.txt of 200 bytes give "a.txt 10\r\nb.txt 200\r\n 2 file(s).\r\n".
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly)
                FileName = My.Computer.FileSystem.GetName(foundFile)
                FileSize = My.Computer.FileSystem.GetFileInfo(foundFile).Length
                Dir = Dir & FileName & " " & FileSize.ToString & vbCrLf
                Nbr = Nbr + 1
            Next

            ' The summary line begins with a space and is appended even when the folder is empty,
            ' giving " 0 file(s).".
            Dir = Dir & " " & Nbr.ToString & " file(s)." & vbCrLf

            NbrBytesToRead = Len(Dir)
            ReDim BufferToRead(NbrBytesToRead - 1)

            ' Asc maps each character to its code in the current ANSI code page, so the buffer
            ' holds exactly Len(Dir) bytes.
            For i As UInt32 = 0 To Len(Dir) - 1 Step 1
                BufferToRead(i) = Asc(Mid(Dir, i + 1, 1))
            Next

            Return True
        Catch

            Dir = ""
            Return False
        End Try

    End Function

    ''' <summary>
    ''' On read, returns the 32-bit value of this object from its DefaultValue. On write, matches
    ''' the 4 written bytes against the signature table and reloads the matching parameter file
    ''' before refreshing the supported functions and modes.
    ''' </summary>
    Private Function DriveFct_1011_1(ByVal Reading As Boolean) As Boolean
        'Module loading and initialization
        '-----------------------------------------
        Dim i As UInt32
        Dim Value As UInt32
        Dim found As Boolean
        ' Five slots are declared but only indexes 0 to 3 are filled, and the search loop below
        ' covers only those four.
        Dim Signatures(4) As SignatureType

        Signatures(0).FileName = "DRIVEPAR.TXT"
        Signatures(0).Signature = &H64616F6C
        Signatures(1).FileName = "TEMPLATE.TXT"
        Signatures(1).Signature = &H6C74706C
        Signatures(2).FileName = "USER_PAR.TXT"
        Signatures(2).Signature = &H7273756C
        Signatures(3).FileName = "SEQUENCE.TXT"
        Signatures(3).Signature = &H7165736C

        If Reading = True Then
            'Read supported loading and initialization modes.
            '-----------------------------------------------
            NbrBytesToRead = 4
            ReDim BufferToRead(3)

            Try
                ' A value containing "0x" or "0X" is parsed as hex from the third character, and
                ' any other numeric text as decimal. If it is neither, Value stays 0 and four zero
                ' bytes are returned.
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    Value = CUInt("&h" & Mid(ObjectList(IndexInObjectList).DefaultValue, 3))
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                    Value = CUInt(ObjectList(IndexInObjectList).DefaultValue)
                End If

                ' Bytes are emitted least significant first. Example: "0x1" gives {1, 0, 0, 0}.
                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = (Value >> 8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'Channel new value
            '-----------------

            Try
                'usually : 0x6C 0x6F 0x61 0x64 = load

                Value = BufferToWrite(3)
                ' Rebuilds the value little-endian, byte 0 lowest. The bytes 0x6C 0x6F 0x61 0x64
                ' therefore give &H64616F6C, which matches Signatures(0).
                Value = (Value << 8) + BufferToWrite(2)
                Value = (Value << 8) + BufferToWrite(1)
                Value = (Value << 8) + BufferToWrite(0)

                found = False
                ' When a match is found, Exit For leaves i on the matching entry, which the
                ' branches below rely on.
                For i = 0 To 3
                    If Signatures(i).Signature = Value Then
                        found = True
                        Exit For
                    End If
                Next

                ' SetDriveBusy is called only for a recognised signature. An unmatched value
                ' returns False without changing any state.
                If found = True Then
                    SetDriveBusy(&H1S)

                    ' For DRIVEPAR, the dictionary paths are read from the file first, then the
                    ' object list is rebuilt from defaults and the dictionary, 51E0:08 is adjusted
                    ' on that fresh list, and finally the file's own values are applied.
                    If Signatures(i).FileName = "DRIVEPAR.TXT" Then
                        EEDSfilePath = ExtractDicoPathFromDrivePar()
                        EEDSpluginFilePath = ExtractPluginDicoPathFromDrivePar()
                        InitDefaultObjectList()
                        InitObjectListFromDico()
                        Check_51E0_08_From_DRIVEPAR()
                        InitObjectValueFromParamFile(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\DRIVEPAR.TXT")
                    ElseIf Signatures(i).FileName = "USER_PAR.TXT" Then
                        InitObjectValueFromParamFile(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\USER_PAR.TXT")
                    ElseIf Signatures(i).FileName = "TEMPLATE.TXT" Then
                        InitObjectValueFromParamFile(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\TEMPLATE.TXT")
                    End If

                    ' SEQUENCE.TXT matches a signature but loads no file, so for it this refresh
                    ' is the only effect.
                    InitSupportedFunctionsAndModes()
                    Return True
                Else
                    Return False
                End If
            Catch
                Return False
            End Try

            Return True
        End If

    End Function

    ''' <summary>
    ''' Scans DRIVEPAR.TXT for the 5F80,1 parameter set and the 5F80,4 motor identifier, and sets
    ''' bit SelectedPower of 51E0:08 when both meet the thresholds below. Exceptions are swallowed,
    ''' so a failure leaves 51E0:08 unchanged.
    ''' </summary>
    Private Sub Check_51E0_08_From_DRIVEPAR()

        Dim Power2Present As Boolean
        Dim Power4Present As Boolean
        Dim SelectedMotor As Boolean

        Dim SelectedPower As Int32
        Dim SelectedParameters As String
        Dim SelectedMotorName As String = ""

        Dim DriveFile As System.IO.StreamReader
        Dim line As String

        Dim FirstIndexOfEqual As Integer
        Dim Index As Integer

        Dim Value As Int64

        Try
            DriveFile = My.Computer.FileSystem.OpenTextFileReader(GlobalDeclarations.SimulPath & "DriveSimul\" & NodeID.ToString & "\DRIVEPAR.TXT")
            ' A line matches if it contains the key anywhere. The text after the first "=" is
            ' kept, and a later matching line overrides an earlier one.
            Do While DriveFile.EndOfStream = False
                line = DriveFile.ReadLine()

                If InStr(line, "5F80,1") <> 0 Then
                    FirstIndexOfEqual = InStr(line, "=")
                    SelectedParameters = Mid(line, FirstIndexOfEqual + 1)
                ElseIf InStr(line, "5F80,4") <> 0 Then
                    FirstIndexOfEqual = InStr(line, "=")
                    SelectedMotorName = Mid(line, FirstIndexOfEqual + 1)
                End If

            Loop
            DriveFile.Close()

            ' Anything from the first ";" onward is treated as a trailing comment and dropped.
            If InStr(SelectedParameters, ";") <> 0 Then
                SelectedParameters = Mid(SelectedParameters, 1, InStr(SelectedParameters, ";") - 1)
            End If

            If InStr(SelectedMotorName, ";") <> 0 Then
                SelectedMotorName = Mid(SelectedMotorName, 1, InStr(SelectedMotorName, ";") - 1)
            End If

            ' Characters 3 to 8, after a two-character prefix, select the group. Example:
            ' "0x01020164" gives "010201", so Power2Present is set.
            If Mid(SelectedParameters, 3, 6) = "010201" Then
                'Group1
                Power2Present = True
            ElseIf Mid(SelectedParameters, 3, 6) = "010202" Then
                'Group2
                Power4Present = True
            End If

            ' The motor identifier is read as hex from character 3. "0x0206" gives &H206, which
            ' passes. The parameter threshold then reads from character 9, so "0x01020164" gives
            ' &H64 and selects the motor.
            If Val("&h" & Mid(SelectedMotorName, 3)) >= &H206 Then 'Common types have been identified
                If Power2Present = True And Val("&h" & Mid(SelectedParameters, 9)) >= &H64 Then
                    SelectedMotor = True
                    SelectedPower = 4
                ElseIf Power4Present = True And Val("&h" & Mid(SelectedParameters, 9)) >= &H5C Then
                    SelectedMotor = True
                    SelectedPower = 4
                Else
                    SelectedMotor = False
                End If
            End If

            ' Nothing is written unless a motor was selected. Without a match on both the group
            ' and the identifier, 51E0:08 keeps its value.
            If SelectedMotor = True Then
                'Update Bit n of 51E0-08
                '-----------------------

                Index = FindObjectInList(&H51E0, &H8)

                If Index = -1 Then

                Else
                    Value = 0

                    ' Parses the current value with the same hex or decimal rule as the handlers,
                    ' starting from 0 when the text is neither.
                    If InStr(ObjectList(Index).DefaultValue, "0x") <> 0 Or InStr(ObjectList(Index).DefaultValue, "0X") <> 0 Then
                        Value = CLng("&h" & Mid(ObjectList(Index).DefaultValue, 3))
                    ElseIf IsNumeric(ObjectList(Index).DefaultValue) = True Then
                        Value = CLng(ObjectList(Index).DefaultValue)
                    End If

                    ' Bit 31 is set with the literal mask, and lower bits with 2 ^ SelectedPower.
                    ' SelectedPower 4 ORs in 16, so "0x3" becomes 19.
                    If SelectedPower = 31 Then
                        Value = Value Or &H80000000
                    Else
                        Value = Value Or (2 ^ SelectedPower)
                    End If

                End If

                ' The result is stored as decimal text, so a value read as "0x3" comes back as
                ' "19".
                ObjectList(Index).DefaultValue = CStr(Value)
            End If


        Catch

        End Try

    End Sub

#End Region

#Region "Manufacturer parameters"

    ''' <summary>
    ''' Read returns this object's value as 4 little-endian bytes, parsed the same way as in
    ''' 1011:01. Write acts only on the signature given in the comment below and then rewrites
    ''' DRIVEPAR through UpdateDriveParFile.
    ''' </summary>
    Private Function DriveFct_1010_1(ByVal Reading As Boolean) As Boolean
        'Save manufacturer parameters
        '-----------------------------
        Dim i As UInt32
        Dim Value As UInt32

        If Reading = True Then
            'Read p1 supported loading and initialization modes.
            '-----------------------------------------------
            NbrBytesToRead = 4
            ReDim BufferToRead(3)

            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    Value = CUInt("&h" & Mid(ObjectList(IndexInObjectList).DefaultValue, 3))
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                    Value = CUInt(ObjectList(IndexInObjectList).DefaultValue)
                End If

                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = (Value >> 8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'Channel new value
            '-----------------

            Try
                'usually : 0x65 0x76 0x61 0x73 = save

                Value = BufferToWrite(3)
                Value = (Value << 8) + BufferToWrite(2)
                Value = (Value << 8) + BufferToWrite(1)
                Value = (Value << 8) + BufferToWrite(0)

                ' Compares against the little-endian word built from the bytes 0x73 0x61 0x76
                ' 0x65. Any other value returns False without marking the drive busy.
                If Value = &H65766173 Then
                    'Save drivepar
                    SetDriveBusy(&H1S)
                    UpdateDriveParFile()
                    Return True
                Else
                    Return False
                End If
            Catch
                Return False
            End Try

            Return True
        End If

    End Function


#End Region


#Region "Com"

    '3411h Remote Error Response
    ''' <summary>
    ''' Handling of Remote Error Response
    ''' </summary>
    Private Function DriveFct_3411_0(ByVal Reading As Boolean) As Boolean


        'Remote Error Response Control
        '3411h Remote Error Response
        Dim i As UInt32
        Dim Value As Integer
        Dim Index As Integer

        Dim KP_Q As UInt16
        Dim KI_Q As UInt16
        Dim KP_D As UInt16

        Dim DriveVoltage As UInt16
        Dim Inductance As UInt16
        Dim CurrentBandwidth As UInt16
        Dim CurrentFilter As UInt16
        Dim KI_D As UInt16
        Dim DriveMaxCurrent As UInt32


        ' Read returns this object's value as 4 little-endian bytes. Write accepts only the
        ' signature &H636C6163 and then recomputes the current-loop gains from dictionary values.
        If Reading = True Then
            'Read Remote Error Response Request

            NbrBytesToRead = 4
            ReDim BufferToRead(3)

            Try

                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    Value = CUInt("&h" & Mid(ObjectList(IndexInObjectList).DefaultValue, 3))
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                    Value = CUInt(ObjectList(IndexInObjectList).DefaultValue)
                End If

                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = (Value >> 8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try



        Else
            'Channel a new Remote Error Response Request
            '------------------------------

            Dim DataError As UInt32

            Try

                DataError = BufferToWrite(3)
                DataError = (DataError << 8) + BufferToWrite(2)
                DataError = (DataError << 8) + BufferToWrite(1)
                DataError = (DataError << 8) + BufferToWrite(0)

                ' Any other 32-bit value is rejected with False, and no object is changed.
                If DataError = &H636C6163 Then

                    ' The outputs are zeroed first so that any not set by Proc_3411_0 store as 0.
                    ' CurrentFilter stays 0 when the filter is unsupported.
                    KI_Q = 0
                    KP_D = 0
                    KP_Q = 0
                    KI_D = 0
                    CurrentFilter = 0

                    'Read the DriveVoltage variables
                    Index = FindObjectInList(&H6510, &H4)

                    ' Inputs are read in order: voltage 6510:04, inductance 340F:00, bandwidth
                    ' 341C:01 when the filter is supported, then maximum current 6510:01. A
                    ' missing object or a value that does not fit the target type returns False
                    ' before any gain is stored.
                    If Index = -1 Then
                        Return False
                    End If

                    Try

                        If InStr(ObjectList(Index).DefaultValue, "0x") <> 0 Or InStr(ObjectList(Index).DefaultValue, "0X") <> 0 Then
                            DriveVoltage = CUShort("&h" & Mid(ObjectList(Index).DefaultValue, 3))
                        ElseIf IsNumeric(ObjectList(Index).DefaultValue) = True Then
                            DriveVoltage = CUShort(ObjectList(Index).DefaultValue)
                        End If

                    Catch
                        Return False
                    End Try

                    'Read the Inductance variables
                    Index = FindObjectInList(&H340F, &H0)

                    If Index = -1 Then
                        Return False
                    End If

                    Try

                        If InStr(ObjectList(Index).DefaultValue, "0x") <> 0 Or InStr(ObjectList(Index).DefaultValue, "0X") <> 0 Then
                            Inductance = CUShort("&h" & Mid(ObjectList(Index).DefaultValue, 3))
                        ElseIf IsNumeric(ObjectList(Index).DefaultValue) = True Then
                            Inductance = CUShort(ObjectList(Index).DefaultValue)
                        End If

                    Catch
                        Return False
                    End Try

                    ' When CurrentLoopFilter is off, 341C:01 is not read, so
                    ' CurrentBandwidth is passed as 0.
                    If SupportedFunctions.CurrentLoopFilter Then
                        'Read the CurrentBandwidth variables
                        Index = FindObjectInList(&H341C, &H1)

                        If Index = -1 Then
                            Return False
                        End If

                        Try

                            If InStr(ObjectList(Index).DefaultValue, "0x") <> 0 Or InStr(ObjectList(Index).DefaultValue, "0X") <> 0 Then
                                CurrentBandwidth = CUShort("&h" & Mid(ObjectList(Index).DefaultValue, 3))
                            ElseIf IsNumeric(ObjectList(Index).DefaultValue) = True Then
                                CurrentBandwidth = CUShort(ObjectList(Index).DefaultValue)
                            End If

                        Catch
                            Return False
                        End Try

                    End If

                    ' Unlike the three inputs above, which CUShort limits to 0 to 65535, the
                    ' maximum current is parsed as a 32-bit unsigned value.
                    Index = FindObjectInList(&H6510, &H1)

                    If Index = -1 Then
                        Return False
                    End If

                    Try

                        If InStr(ObjectList(Index).DefaultValue, "0x") <> 0 Or InStr(ObjectList(Index).DefaultValue, "0X") <> 0 Then
                            DriveMaxCurrent = CUInt("&h" & Mid(ObjectList(Index).DefaultValue, 3))
                        ElseIf IsNumeric(ObjectList(Index).DefaultValue) = True Then
                            DriveMaxCurrent = CUInt(ObjectList(Index).DefaultValue)
                        End If

                    Catch
                        Return False
                    End Try

                    ' The variables after DriveMaxCurrent are the ones written back to 60F6:02 to 60F6:05
                    ' and 341C:02 below.
                    DriveProcedures.Proc_3411_0(SupportedFunctions.CurrentLoopFilter, DriveVoltage, Inductance, CurrentBandwidth, DriveMaxCurrent, _
                                                KP_Q, KI_Q, KP_D, KI_D, CurrentFilter)


                    'Store the result in the Object dictionary
                    '------------------------------------------------    

                    'Load the KP_Q in the 60F6:02h
                    Index = FindObjectInList(&H60F6, &H2)

                    If Index = -1 Then
                        Return False
                    End If

                    ' The gains are stored in order 60F6:02 to 60F6:05. If a later index is
                    ' missing, the function returns False but the gains already written stay in
                    ' ObjectList.
                    ObjectList(Index).DefaultValue = KP_Q

                    Index = FindObjectInList(&H60F6, &H3)

                    If Index = -1 Then
                        Return False
                    End If

                    ObjectList(Index).DefaultValue = KI_Q

                    ' Load the KP_D in the 60F6:04h
                    Index = FindObjectInList(&H60F6, &H4)

                    If Index = -1 Then
                        Return False
                    End If

                    ObjectList(Index).DefaultValue = KP_D

                    Index = FindObjectInList(&H60F6, &H5)

                    If Index = -1 Then
                        Return False
                    End If

                    ObjectList(Index).DefaultValue = KI_D

                    ' 341C:02 is written only when the filter is supported, which matches the
                    ' condition under which its input 341C:01 was read.
                    If SupportedFunctions.CurrentLoopFilter Then
                        'Load the CurrentFilter in the 341C:02h
                        Index = FindObjectInList(&H341C, &H2)

                        If Index = -1 Then
                            Return False
                        End If

                        ObjectList(Index).DefaultValue = CurrentFilter
                    End If
                    Return True

                Else

                    Return False
                End If
            Catch
                Return False
            End Try

            Return True

        End If

    End Function

#End Region

#End Region

End Class
