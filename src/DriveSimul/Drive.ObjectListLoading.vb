' Builds the drive's object dictionary from XML description files, then overwrites entry values
' from a text parameter file. InitObjectListFromDico appends ObjectList entries from EEDSfilePath
' after the NbrOfDefaultParameters leading entries. It then appends entries from
' EEDSpluginFilePath after those, and only then calls InitObjectProcedures.
' InitObjectValueFromParamFile finds each parameter line's entry with FindObjectInList. It either
' replaces the entry's DefaultValue and runs its Procedure, or sets or clears one bit of that
' value. InitBufferToWrite turns DefaultValue into bytes in the shared BufferToWrite array, so the
' array holds that entry's bytes when its Procedure(False) is called.
Imports System.Xml
Imports System.Security.Permissions

Imports CAL.CiA402
Imports CAL.CiA406
Imports CAL.DS402_DS406
Imports DriveProcedures.DriveProcedures.DS_406.DS_406
Imports DriveProcedures.DriveProcedures.DS_406_2.DS_406_2
Imports DriveProcedures.DriveProcedures.DS_302_3.DS_302_3


Partial Public Class Drive

#Region "Variable"
#End Region

#Region "Private sub"

    ''' <summary>
    ''' Empty Catch blocks swallow errors in either XML file. A missing or malformed file leaves
    ''' ObjectList as it was, possibly with reserved but unfilled trailing slots.
    ''' </summary>
    Private Sub InitObjectListFromDico()
        Dim XmlDom As New XmlDocument
        Dim tempInteger As Integer
        Tempinteger = 0
        If My.Computer.FileSystem.FileExists(EEDSfilePath) Then
            Try
                Dim index As XmlNodeList
                Dim subindex As XmlNodeList
                Dim TempItem As XmlNode
                Dim TempEnableNode As XmlNode
                Dim TempIndex As String
                Dim TempSubIndex As String
                Dim val As String
                Dim tempitem1 As XmlNode

                XmlDom.Load(EEDSfilePath)

                ' Slots are counted from all SubIndex elements in the document, but entries are
                ' written per child of each Index that has children. If more entries are written
                ' than slots exist, the index error lands in the Catch and ends loading of this
                ' file.
                index = XmlDom.DocumentElement.GetElementsByTagName("Index")
                subindex = XmlDom.DocumentElement.GetElementsByTagName("SubIndex")

                ' ReDim Preserve keeps the default parameters at positions 0 to
                ' NbrOfDefaultParameters - 1. For example, 10 defaults and 25 SubIndex elements
                ' give 35 slots, filled from position 10.
                ReDim Preserve ObjectList(NbrOfDefaultParameters + subindex.Count - 1)

                Tempinteger = NbrOfDefaultParameters

                For Each TempItem In index

                    TempIndex = TempItem.FirstChild.InnerText

                    ' Every child of the Index element that itself has child nodes becomes one
                    ' entry, with its subindex text taken from that child's first child.
                    For Each TempEnableNode In TempItem
                        If TempEnableNode.HasChildNodes() = True Then

                            TempSubIndex = TempEnableNode.FirstChild.InnerText

                            ' Spaces, CR LF and LF are stripped, so the stored Index and SubIndex
                            ' text carries no layout whitespace from the XML.
                            val = Replace(TempIndex, Chr(32), "")
                            val = Replace(val, vbCrLf, "")
                            val = Replace(val, vbLf, "")
                            ObjectList(Tempinteger).Index = val

                            val = Replace(TempSubIndex, Chr(32), "")
                            val = Replace(val, vbCrLf, "")
                            val = Replace(val, vbLf, "")
                            ObjectList(Tempinteger).SubIndex = val
                            ' Fields are matched by element local name, so their order inside the
                            ' node does not matter. A missing field keeps whatever the slot
                            ' already held.
                            For Each TempItem1 In TempEnableNode.ChildNodes
                                Select Case TempItem1.LocalName
                                    Case "DataType"
                                        ObjectList(Tempinteger).DataType = TempItem1.InnerText
                                    Case "AccessType"
                                        ObjectList(Tempinteger).AccessType = TempItem1.InnerText
                                    Case "DefaultValue"
                                        ObjectList(Tempinteger).DefaultValue = TempItem1.InnerText
                                End Select

                            Next

                            Tempinteger = Tempinteger + 1

                        End If
                    Next
                Next

            Catch
            End Try
        End If


        Dim NbrobjectsFromEEDS As UInt32
        ' Taken from the array length after the first file, so plugin entries follow whatever is
        ' there, whether or not EEDSfilePath existed or loaded.
        NbrobjectsFromEEDS = UBound(ObjectList) + 1

        If My.Computer.FileSystem.FileExists(EEDSpluginFilePath) Then
            Try
                Dim index As XmlNodeList
                Dim subindex As XmlNodeList
                Dim TempItem As XmlNode
                Dim TempEnableNode As XmlNode
                Dim TempIndex As String
                Dim TempSubIndex As String
                Dim val As String
                Dim tempitem1 As XmlNode

                ' XmlDom is reused; Load replaces the first document's content.
                XmlDom.Load(EEDSpluginFilePath)

                index = XmlDom.DocumentElement.GetElementsByTagName("Index")
                subindex = XmlDom.DocumentElement.GetElementsByTagName("SubIndex")

                ' Same scheme as above: 35 existing entries and 5 SubIndex elements in the plugin
                ' file grow the array to 40, filled from position 35.
                ReDim Preserve ObjectList(NbrobjectsFromEEDS + subindex.Count - 1)

                Tempinteger = NbrobjectsFromEEDS

                For Each TempItem In index
                    TempIndex = TempItem.FirstChild.InnerText
                    For Each TempEnableNode In TempItem
                        If TempEnableNode.HasChildNodes() = True Then

                            TempSubIndex = TempEnableNode.FirstChild.InnerText

                            val = Replace(TempIndex, Chr(32), "")
                            val = Replace(val, vbCrLf, "")
                            val = Replace(val, vbLf, "")
                            ObjectList(Tempinteger).Index = val

                            val = Replace(TempSubIndex, Chr(32), "")
                            val = Replace(val, vbCrLf, "")
                            val = Replace(val, vbLf, "")
                            ObjectList(Tempinteger).SubIndex = val

                            For Each TempItem1 In TempEnableNode.ChildNodes
                                Select Case TempItem1.LocalName
                                    Case "DataType"
                                        ObjectList(Tempinteger).DataType = TempItem1.InnerText
                                    Case "AccessType"
                                        ObjectList(Tempinteger).AccessType = TempItem1.InnerText
                                    Case "DefaultValue"
                                        ObjectList(Tempinteger).DefaultValue = TempItem1.InnerText
                                End Select
                            Next

                            Tempinteger = Tempinteger + 1

                        End If
                    Next
                Next

            Catch
            End Try
        End If
        ' Runs only after both files have been merged, so it sees the complete ObjectList.
        InitObjectProcedures()
    End Sub

    ''' <summary>
    ''' Parses lines of the form index,subindex=value. Compared with InitObjectValueFromParamFile it
    ''' has no bit form and no '#' filter, and a line starting with ';' is always kept with that ';'
    ''' removed.
    ''' </summary>
    Private Sub InitObjectValueFromParamFile_old(ByVal ParamFilePath As String)
        Dim FileReader As System.IO.StreamReader
        Dim CurrentIndex As String = ""
        Dim CurrentSubIndex As String = ""
        Dim TempValue As String = ""
        Dim LineToProceed As String = ""
        Dim TempString As String = ""
        Dim idxEqualFound As Integer
        Dim idxCommaFound As Integer
        Dim TempInteger As Integer
        Dim ReturnCode As Boolean

        If My.Computer.FileSystem.FileExists(ParamFilePath) Then

            Try

                FileReader = My.Computer.FileSystem.OpenTextFileReader(ParamFilePath)
                Do While Not (FileReader.EndOfStream)
                    TempValue = FileReader.ReadLine()

                    ' Text from the first ';' on is dropped, except that a leading ';' is only
                    ' removed and the rest of the line is parsed.
                    If InStr(1, TempValue, ";") Then
                        idxEqualFound = InStr(1, TempValue, ";")
                        If idxEqualFound = 1 Then
                            TempValue = Mid(TempValue, idxEqualFound + 1)
                        Else
                            TempValue = Mid(TempValue, 1, idxEqualFound - 1)
                        End If
                    End If

                    If InStr(1, TempValue, ",") <> 0 And InStr(1, TempValue, "=") <> 0 Then
                        idxCommaFound = InStr(1, TempValue, ",")
                        idxEqualFound = InStr(1, TempValue, "=")
                        LineToProceed = Mid(TempValue, 1, idxCommaFound - 1)

                        ' A 0x or 0X prefix selects the four characters after it as hex. A plain
                        ' decimal is converted with Hex, so 24672 becomes 6060.
                        If InStr(1, LineToProceed, "0x") Then
                            CurrentIndex = Mid(LineToProceed, InStr(1, LineToProceed, "0x") + 2, 4)
                        ElseIf InStr(1, LineToProceed, "0X") Then
                            CurrentIndex = Mid(LineToProceed, InStr(1, LineToProceed, "0X") + 2, 4)
                        ElseIf IsNumeric(Replace(LineToProceed, " ", "")) Then
                            CurrentIndex = Hex(Mid(LineToProceed, 1))
                        End If

                        LineToProceed = Mid(TempValue, idxCommaFound + 1, idxEqualFound - (idxCommaFound + 1))

                        If InStr(1, LineToProceed, "0x") Then
                            CurrentSubIndex = Mid(LineToProceed, InStr(1, LineToProceed, "0x") + 2, 4)
                        ElseIf InStr(1, LineToProceed, "0X") Then
                            CurrentSubIndex = Mid(LineToProceed, InStr(1, LineToProceed, "0X") + 2, 4)
                        ElseIf IsNumeric(Replace(LineToProceed, " ", "")) Then
                            CurrentSubIndex = Hex(Mid(LineToProceed, 1))
                        End If

                        CurrentIndex = UCase(CurrentIndex)
                        CurrentSubIndex = UCase(CurrentSubIndex)

                        TempString = Mid(TempValue, idxEqualFound + 1)

                        ' A key that is neither hex nor numeric keeps its value from the previous
                        ' line. A subindex above FF makes CByte throw, which stops reading the
                        ' file.
                        TempInteger = FindObjectInList(CUShort("&H" & CurrentIndex), CByte("&H" & CurrentSubIndex))

                        If TempInteger <> -1 Then

                            ' Double quotes are removed from the value. InitBufferToWrite runs
                            ' first so BufferToWrite holds the new value when the procedure is
                            ' called with False.
                            ObjectList(TempInteger).DefaultValue = Replace(TempString, Chr(34), "")
                            If ObjectList(TempInteger).Procedure IsNot Nothing Then
                                InitBufferToWrite(TempInteger)
                                ReturnCode = ObjectList(TempInteger).Procedure(False)
                            End If

                        End If
                    End If
                Loop
                FileReader.Close()

            Catch
                ' Any parse error closes the reader and skips all remaining lines.
                If FileReader IsNot Nothing Then FileReader.Close()
            End Try
        End If

    End Sub
    ''' <summary>
    ''' A line index,subindex=value replaces DefaultValue and runs the entry's Procedure. A line
    ''' index,subindex,bit=value only sets (any value but 0) or clears (0) one bit of DefaultValue
    ''' and runs nothing. The file is not checked for existence, so a missing file lands in the
    ''' Catch.
    ''' </summary>
    Public Sub InitObjectValueFromParamFile(ByVal ParamFilePath As String)

        Dim FileReader As System.IO.StreamReader
        Dim CurrentIndex As String = ""
        Dim CurrentSubIndex As String = ""
        Dim CurrentBit As String = ""
        Dim TempValue As String = ""
        Dim LineToProceed As String = ""
        Dim TempString As String = ""
        Dim idxEqualFound As Integer
        Dim idxCommaFound As Integer
        Dim idx1stCommaFound As Integer
        Dim idx2ndCommaFound As Integer
        Dim TempInteger As Integer
        Dim TempBit As Integer
        Dim ReturnCode As Boolean
        Dim ReturnLong As Long

        Dim TempString1 As String = ""

        Dim USBCheetah As Boolean

        ' USBCheetah tracks, for DRIVEPAR.TXT only, whether the leading block of ';'-prefixed
        ' lines has ended.
        USBCheetah = False
        Try

            FileReader = My.Computer.FileSystem.OpenTextFileReader(ParamFilePath)
            Do While Not (FileReader.EndOfStream)
                TempValue = FileReader.ReadLine()

                If InStr(1, TempValue, ";") Then
                    idxEqualFound = InStr(1, TempValue, ";")
                    ' For files other than DRIVEPAR.TXT (compared in upper case), ';' always
                    ' starts a comment, so a line beginning with ';' becomes empty and is ignored.
                    If InStr(UCase(ParamFilePath), "DRIVEPAR.TXT") = 0 Then
                        TempValue = Mid(TempValue, 1, idxEqualFound - 1)
                    Else
                        If USBCheetah Then
                            TempValue = Mid(TempValue, 1, idxEqualFound - 1)
                        Else
                            ' While USBCheetah is False, a leading ';' is just removed and the
                            ' line is parsed. The first line with ';' later in the text, or with
                            ' no ';' at all, sets USBCheetah; after that, even a leading ';'
                            ' comments out the whole line.
                            If idxEqualFound = 1 Then
                                TempValue = Mid(TempValue, idxEqualFound + 1)
                            Else
                                TempValue = Mid(TempValue, 1, idxEqualFound - 1)
                                USBCheetah = True
                            End If
                        End If

                    End If

                Else
                    ' Set for every file, but read only on the DRIVEPAR.TXT branch.
                    USBCheetah = True
                End If


                ' Lines containing '#' anywhere are skipped entirely.
                If InStr(1, TempValue, ",") <> 0 And InStr(1, TempValue, "=") <> 0 And InStr(1, TempValue, "#") = 0 Then
                    idxCommaFound = InStr(1, TempValue, ",")
                    idx2ndCommaFound = InStr(idxCommaFound + 1, TempValue, ",")
                    idxEqualFound = InStr(1, TempValue, "=")
                    ' A second comma after '=' belongs to the value, not a bit field, so
                    ' 0x2000,0x01=1,2 has no bit.
                    If idx2ndCommaFound > idxEqualFound Then idx2ndCommaFound = 0

                    If idx2ndCommaFound <> 0 Then
                        ' The bit number lies between the second comma and '=', so 0x6040,0x00,3=1
                        ' gives bit 3. A number outside 0 to 31 falls back to a whole-value write,
                        ' and non-numeric text makes CInt throw, ending reading of the file.
                        TempBit = CInt(Mid(TempValue, idx2ndCommaFound + 1, idxEqualFound - (idx2ndCommaFound + 1)))
                        If ((TempBit < 0) Or (TempBit > 31)) Then
                            TempBit = -1
                        End If
                    Else
                        TempBit = -1
                    End If



                    LineToProceed = Mid(TempValue, 1, idxCommaFound - 1)
                    CurrentIndex = "" : CurrentSubIndex = ""

                    ' Same key parsing as in InitObjectValueFromParamFile_old. The keys are reset
                    ' just above, so a line with an unparseable key cannot reuse the previous
                    ' line's key.
                    If InStr(1, LineToProceed, "0x") Then
                        CurrentIndex = Mid(LineToProceed, InStr(1, LineToProceed, "0x") + 2, 4)
                    ElseIf InStr(1, LineToProceed, "0X") Then
                        CurrentIndex = Mid(LineToProceed, InStr(1, LineToProceed, "0X") + 2, 4)
                    ElseIf IsNumeric(Replace(LineToProceed, " ", "")) Then
                        CurrentIndex = Hex(Mid(LineToProceed, 1))
                    End If

                    ' With a bit field the subindex ends at the second comma instead of at '='.
                    If idx2ndCommaFound <> 0 Then
                        LineToProceed = Mid(TempValue, idxCommaFound + 1, idx2ndCommaFound - idxCommaFound - 1)
                    Else
                        LineToProceed = Mid(TempValue, idxCommaFound + 1, idxEqualFound - (idxCommaFound + 1))
                    End If

                    If InStr(1, LineToProceed, "0x") Then
                        CurrentSubIndex = Mid(LineToProceed, InStr(1, LineToProceed, "0x") + 2, 4)
                    ElseIf InStr(1, LineToProceed, "0X") Then
                        CurrentSubIndex = Mid(LineToProceed, InStr(1, LineToProceed, "0X") + 2, 4)
                    ElseIf IsNumeric(Replace(LineToProceed, " ", "")) Then
                        CurrentSubIndex = Hex(Mid(LineToProceed, 1))
                    End If

                    CurrentIndex = UCase(CurrentIndex)
                    CurrentSubIndex = UCase(CurrentSubIndex)

                    ' The value is everything after the first '=', including any spaces.
                    TempString = Mid(TempValue, idxEqualFound + 1)

                    ' -1 means no entry matches or a key is neither hex nor numeric, and the line is
                    ' ignored. A subindex above FF makes CByte throw, which ends reading of the whole file.
                    TempInteger = If(CurrentIndex = "" Or CurrentSubIndex = "", -1, FindObjectInList(CUShort("&H" & CurrentIndex), CByte("&H" & CurrentSubIndex)))

                    If TempInteger <> -1 Then

                        If TempBit = -1 Then
                            ObjectList(TempInteger).DefaultValue = Replace(TempString, Chr(34), "")
                            If ObjectList(TempInteger).Procedure IsNot Nothing Then
                                InitBufferToWrite(TempInteger)
                                ReturnCode = ObjectList(TempInteger).Procedure(False)
                            End If
                        Else
                            ReturnLong = 0
                            ' The current DefaultValue must be numeric. Hex is read from the third
                            ' character on, which assumes the prefix opens the text; otherwise
                            ' decimal is tried. If neither applies, Continue Do skips the line.
                            If Not (InStr(ObjectList(TempInteger).DefaultValue, "0x") = 0) Or Not (InStr(ObjectList(TempInteger).DefaultValue, "0X") = 0) Then
                                ReturnLong = CLng("&h" & Mid(ObjectList(TempInteger).DefaultValue, 3))
                            ElseIf IsNumeric(ObjectList(TempInteger).DefaultValue) Then
                                ReturnLong = CLng(ObjectList(TempInteger).DefaultValue)
                            Else
                                Continue Do
                            End If
                            ' Only the exact text 0 clears the bit; any other text, such as 1, 0x0
                            ' or " 0", sets it.
                            If TempString = "0" Then
                                ' Bit 31 uses fixed masks. And &H7FFFFFFF also clears every bit
                                ' above 31 of the Long. The L suffix keeps &H80000000L a positive
                                ' Long, so Or sets only bit 31.
                                If TempBit = 31 Then
                                    ReturnLong = ReturnLong And &H7FFFFFFF
                                Else
                                    ' 2 ^ TempBit is a Double converted to Long for the bit
                                    ' operation. For example, DefaultValue 15 with bit 2 and value
                                    ' 0 gives 15 And Not 4 = 11.
                                    ReturnLong = ReturnLong And Not (2 ^ TempBit)
                                End If
                            Else
                                If TempBit = 31 Then
                                    ReturnLong = ReturnLong Or &H80000000L
                                Else
                                    ReturnLong = ReturnLong Or 2 ^ TempBit
                                End If
                            End If
                            ' The result is stored back in decimal, so a hex DefaultValue such as
                            ' 0x0F becomes 15 after its first bit update. BufferToWrite and
                            ' Procedure are not touched on this path.
                            ObjectList(TempInteger).DefaultValue = CStr(ReturnLong)

                        End If

                    End If
                Else
                End If
            Loop
            FileReader.Close()

        Catch
            If FileReader IsNot Nothing Then FileReader.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Fills BufferToWrite with the bytes of entry PtrObjet's DefaultValue, sized by its DataType
    ''' code. Entries whose AccessType is ro leave BufferToWrite as it was.
    ''' </summary>
    Private Sub InitBufferToWrite(ByVal PtrObjet As Integer)

        Dim Count As UInt16
        Dim NbrOfbyte As UInt16
        Dim LenOfString As UInt16
        Dim MaxBytes As UInt16
        Dim DefaultValueAsLong As Int64

        If ObjectList(PtrObjet).AccessType = "ro" Then
        Else

            ' DataType is compared as exact text, so only these spellings are recognized. Codes
            ' 0x0002 to 0x0004 and 0x0005 to 0x0007 each give 1, 2 and 4 bytes.
            Select Case ObjectList(PtrObjet).DataType
                Case "0x0002"
                    NbrOfbyte = 1
                    ReDim BufferToWrite(0)
                Case "0x0003"
                    NbrOfbyte = 2
                    ReDim BufferToWrite(1)
                Case "0x0004"
                    NbrOfbyte = 4
                    ReDim BufferToWrite(3)
                Case "0x0005"
                    NbrOfbyte = 1
                    ReDim BufferToWrite(0)
                Case "0x0006"
                    NbrOfbyte = 2
                    ReDim BufferToWrite(1)
                Case "0x0007"
                    NbrOfbyte = 4
                    ReDim BufferToWrite(3)
                ' String types get one buffer element per character, or four when DefaultValue is
                ' empty.
                Case "0x0009"
                    If Len(ObjectList(PtrObjet).DefaultValue) > 0 Then
                        NbrOfbyte = Len(ObjectList(PtrObjet).DefaultValue)
                    Else
                        NbrOfbyte = 4
                    End If
                    ReDim BufferToWrite(0 To NbrOfbyte - 1)
                    GoTo DoVisibleString
                Case "0x000A"
                    If Len(ObjectList(PtrObjet).DefaultValue) > 0 Then
                        NbrOfbyte = Len(ObjectList(PtrObjet).DefaultValue)
                    Else
                        NbrOfbyte = 4
                    End If
                    ReDim BufferToWrite(0 To NbrOfbyte - 1)
                    GoTo DoVisibleString
                ' Unknown types get an empty buffer: NbrOfbyte - 1 is evaluated as Integer -1, so
                ' the bounds 0 To -1 give zero elements.
                Case Else
                    NbrOfbyte = 0
                    ReDim BufferToWrite(0 To NbrOfbyte - 1)
                    GoTo WriteDefaultValue
            End Select

            Try

                ' A value that is neither hex nor numeric leaves DefaultValueAsLong at 0. A
                ' conversion error jumps to the Catch, leaving the buffer at the zeros from the
                ' ReDim above.
                If Not (InStr(ObjectList(PtrObjet).DefaultValue, "0x") = 0) Or Not (InStr(ObjectList(PtrObjet).DefaultValue, "0X") = 0) Then
                    DefaultValueAsLong = CLng("&h" & Mid(ObjectList(PtrObjet).DefaultValue, 3))
                ElseIf IsNumeric(ObjectList(PtrObjet).DefaultValue) Then
                    DefaultValueAsLong = CLng(ObjectList(PtrObjet).DefaultValue)
                End If
                ' Bytes are written least significant first: 0x1234 in a 2-byte type gives 34 then
                ' 12. A value of -1 gives FF FF because >> on Int64 keeps the sign.
                For Count = 0 To NbrOfbyte - 1
                    BufferToWrite(Count) = (DefaultValueAsLong >> (8 * Count)) And 255
                Next


            Catch

            End Try

            ' Keeps the numeric path from falling through into the string code below.
            Exit Sub
DoVisibleString:

            Try
                ' Each character's AscW code goes into one element, in order.
                If Len(ObjectList(PtrObjet).DefaultValue) > 0 Then
                    For Count = 0 To Len(ObjectList(PtrObjet).DefaultValue) - 1
                        BufferToWrite(Count) = AscW(Mid(ObjectList(PtrObjet).DefaultValue, Count + 1, 1))
                    Next
                Else
                    ' An empty string is sent as four spaces, matching the four elements reserved
                    ' for it above.
                    BufferToWrite(0) = 32
                    BufferToWrite(1) = 32
                    BufferToWrite(2) = 32
                    BufferToWrite(3) = 32
                End If
            Catch

            End Try

' Reached from Case Else, so unknown types end with the empty buffer.
WriteDefaultValue:
            Exit Sub
        End If

    End Sub


#End Region

End Class
