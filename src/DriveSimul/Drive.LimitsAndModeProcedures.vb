' Simulated drive handlers that serve reads and writes of object-dictionary entries, using the
' shared members ObjectList, IndexInObjectList, BufferToRead, NbrBytesToRead and BufferToWrite. A
' read (Reading = True) parses the current entry's DefaultValue string and returns it as
' little-endian bytes in BufferToRead, with NbrBytesToRead set to the byte count. A write decodes
' BufferToWrite and then updates the DefaultValue strings of related entries that it locates with
' FindObjectInList. Writes set off dependent updates: 0x3412 sub 0 derives 0x6058 and 0x6060 from
' four current entries, 0x6060 is copied into 0x6061, and both 0x6080 and 0x6093 sub 2 recompute
' 0x607F. Each handler returns False when an entry is missing or a conversion throws, and entries
' already updated earlier in the same call keep their new values.
Partial Public Class Drive

    ''' <summary>
    ''' A read always returns four bytes, whatever the entry's DataType. A write acts as a command:
    ''' it runs only for one exact 32-bit payload and then stores the limited currents that
    ''' Proc_3412_0 leaves in its last two arguments.
    ''' </summary>
    Private Function DriveFct_3412_0(ByVal Reading As Boolean) As Boolean
        Dim i As UInt32
        Dim FieldToReturn As Integer
        Dim NV As UInt32
        Dim DriveRatedCurrent As UInt32
        Dim MotorPeakCurrent As UInt32
        Dim MotorStallCurrent As UInt32
        Dim DriveMaxCurrent As UInt32
        Dim DriveRatedCurrentLimited As UInt32
        Dim DriveMaxCurrentLimited As UInt16

        If Reading = True Then
            NbrBytesToRead = 4
            ReDim BufferToRead(NbrBytesToRead - 1)

            Try
                ' A value containing "0x" or "0X" has its first two characters dropped and the
                ' rest is parsed as hex. Otherwise it is parsed as decimal if IsNumeric accepts
                ' it. Any other text leaves FieldToReturn at 0, so the read still succeeds and
                ' returns four zero bytes.
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    FieldToReturn = CUInt("&h" & Mid(ObjectList(IndexInObjectList).DefaultValue, 3))
                Else
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                        FieldToReturn = CUInt(ObjectList(IndexInObjectList).DefaultValue)
                    End If
                End If
                ' Lowest byte comes first: a value of 0x12345678 fills BufferToRead with 78, 56,
                ' 34, 12.
                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = CByte((FieldToReturn >> (8 * i)) And &HFF)
                Next
                DriveFct_3412_0 = True
            Catch
                DriveFct_3412_0 = False
            End Try
        Else
            Try
                ' The bytes are assembled little-endian, with BufferToWrite(3) as the most
                ' significant. For example, bytes 01 02 03 04 give NV = 0x04030201.
                NV = BufferToWrite(3)
                NV = (NV << 8) + BufferToWrite(2)
                NV = (NV << 8) + BufferToWrite(1)
                NV = (NV << 8) + BufferToWrite(0)
                ' Any payload other than this exact value returns False before any entry is read
                ' or changed.
                If NV <> 1668047203 Then
                    DriveFct_3412_0 = False
                    Exit Function
                End If

                DriveRatedCurrentLimited = 0
                DriveMaxCurrentLimited = 0
                ' Each of the four inputs must exist and convert with CUInt. A missing entry or a
                ' conversion that throws ends the call with False before 0x6058 or 0x6060 is
                ' touched. A value that is neither hex nor numeric leaves its variable at 0.
                FieldToReturn = FindObjectInList(&H6410, 9)
                If FieldToReturn = -1 Then
                    DriveFct_3412_0 = False
                    Exit Function
                End If
                Try
                    If InStr(ObjectList(FieldToReturn).DefaultValue, "0x") <> 0 Or InStr(ObjectList(FieldToReturn).DefaultValue, "0X") <> 0 Then
                        MotorPeakCurrent = CUInt("&h" & Mid(ObjectList(FieldToReturn).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(FieldToReturn).DefaultValue) = True Then
                            MotorPeakCurrent = CUInt(ObjectList(FieldToReturn).DefaultValue)
                        End If
                    End If
                Catch
                    DriveFct_3412_0 = False
                    Exit Function
                End Try
        
                FieldToReturn = FindObjectInList(&H6410, 10)
                If FieldToReturn = -1 Then
                    DriveFct_3412_0 = False
                    Exit Function
                End If
                Try
                    If InStr(ObjectList(FieldToReturn).DefaultValue, "0x") <> 0 Or InStr(ObjectList(FieldToReturn).DefaultValue, "0X") <> 0 Then
                        MotorStallCurrent = CUInt("&h" & Mid(ObjectList(FieldToReturn).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(FieldToReturn).DefaultValue) = True Then
                            MotorStallCurrent = CUInt(ObjectList(FieldToReturn).DefaultValue)
                        End If
                    End If
                Catch
                    DriveFct_3412_0 = False
                    Exit Function
                End Try
        
                FieldToReturn = FindObjectInList(&H6510, 1)
                If FieldToReturn = -1 Then
                    DriveFct_3412_0 = False
                    Exit Function
                End If
                Try
                    If InStr(ObjectList(FieldToReturn).DefaultValue, "0x") <> 0 Or InStr(ObjectList(FieldToReturn).DefaultValue, "0X") <> 0 Then
                        DriveRatedCurrent = CUInt("&h" & Mid(ObjectList(FieldToReturn).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(FieldToReturn).DefaultValue) = True Then
                            DriveRatedCurrent = CUInt(ObjectList(FieldToReturn).DefaultValue)
                        End If
                    End If
                Catch
                    DriveFct_3412_0 = False
                    Exit Function
                End Try
        
                FieldToReturn = FindObjectInList(&H6510, 2)
                If FieldToReturn = -1 Then
                    DriveFct_3412_0 = False
                    Exit Function
                End If
                Try
                    If InStr(ObjectList(FieldToReturn).DefaultValue, "0x") <> 0 Or InStr(ObjectList(FieldToReturn).DefaultValue, "0X") <> 0 Then
                        DriveMaxCurrent = CUInt("&h" & Mid(ObjectList(FieldToReturn).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(FieldToReturn).DefaultValue) = True Then
                            DriveMaxCurrent = CUInt(ObjectList(FieldToReturn).DefaultValue)
                        End If
                    End If
                Catch
                    DriveFct_3412_0 = False
                    Exit Function
                End Try

                ' The inputs come from 0x6410 sub 9 (MotorPeakCurrent), 0x6410 sub 10 (MotorStallCurrent),
                ' 0x6510 sub 1 (DriveRatedCurrent) and 0x6510 sub 2 (DriveMaxCurrent). DriveRatedCurrentLimited
                ' and DriveMaxCurrentLimited were zeroed just above.
                DriveProcedures.Proc_3412_0(MotorStallCurrent, MotorPeakCurrent, DriveRatedCurrent, DriveMaxCurrent, DriveRatedCurrentLimited, DriveMaxCurrentLimited)

                FieldToReturn = FindObjectInList(&H6058, 0)
                If FieldToReturn = -1 Then
                    DriveFct_3412_0 = False
                    Exit Function
                End If
                ' DriveMaxCurrentLimited is written into 0x6058 sub 0 before 0x6060 is looked up. If 0x6060 is
                ' missing, 0x6058 keeps the new value even though the function returns False.
                ObjectList(FieldToReturn).DefaultValue = CStr(DriveMaxCurrentLimited)

                FieldToReturn = FindObjectInList(&H6060, 0)
                If FieldToReturn = -1 Then
                    DriveFct_3412_0 = False
                    Exit Function
                End If
                ' Both limits are stored as decimal strings, so later reads of these entries take
                ' the IsNumeric path.
                ObjectList(FieldToReturn).DefaultValue = CStr(DriveRatedCurrentLimited)

                DriveFct_3412_0 = True
            Catch
                DriveFct_3412_0 = False
            End Try
        End If
    End Function
    
    ''' <summary>
    ''' A read returns a single byte. A write stores the written byte in 0x6060 sub 0 and copies it
    ''' into 0x6061 sub 0.
    ''' </summary>
    Private Function DriveFct_6060_0(ByVal Reading As Boolean) As Boolean
        Dim FieldToReturn As Integer
        Dim NumVal As Integer

        If Reading = True Then
            NbrBytesToRead = 1
            ReDim BufferToRead(NbrBytesToRead - 1)
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    ' In base 16, ToSByte treats two hex digits as two's complement, so "0xFF"
                    ' becomes -1 and masking with &HFF restores 255. Text needing more than two
                    ' hex digits overflows and the read returns False.
                    NumVal = Convert.ToSByte(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                    BufferToRead(0) = CByte(NumVal And &HFF)
                Else
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                        ' A decimal value is first turned into hex text so it goes through the
                        ' same signed parse. For example, "200" becomes "C8", which parses to -56
                        ' and masks back to 200. Values above 255 throw and the read returns
                        ' False.
                        NumVal = Convert.ToSByte(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                        BufferToRead(0) = CByte(NumVal And &HFF)
                    End If
                End If

                DriveFct_6060_0 = True
            Catch
                DriveFct_6060_0 = False
            End Try
        Else
            Try
                FieldToReturn = FindObjectInList(&H6060, 0)
                If FieldToReturn = -1 Then
                    DriveFct_6060_0 = False
                    Exit Function
                End If
                ' Only BufferToWrite(0) is used, so the stored text is a decimal from 0 to 255.
                ObjectList(FieldToReturn).DefaultValue = CStr(BufferToWrite(0))
        
                ' 0x6060 is already updated at this point. If 0x6061 is missing, the call returns
                ' False with only the first entry changed.
                FieldToReturn = FindObjectInList(&H6061, 0)
                If FieldToReturn = -1 Then
                    DriveFct_6060_0 = False
                    Exit Function
                End If
                ObjectList(FieldToReturn).DefaultValue = CStr(BufferToWrite(0))

                DriveFct_6060_0 = True
            Catch
                DriveFct_6060_0 = False
            End Try
        End If
    End Function
    
    ''' <summary>
    ''' A read sizes its reply from the entry's DataType. A write stores the 32-bit value in 0x6080
    ''' and recomputes 0x607F from 0x6080 and 0x6093 sub 2.
    ''' </summary>
    Private Function DriveFct_6080_0(ByVal Reading As Boolean) As Boolean
        Dim NumVal As Integer
        Dim NumVal2 As UInt16
        Dim FieldToReturn As Integer = 0
        Dim Result As UInt32
        Dim i As Int64

        If Reading = True Then
            ' Codes 0x0002 and 0x0005 give 1 byte, 0x0003 and 0x0006 give 2, and 0x0004 and 0x0007
            ' give 4. Any other code returns False before BufferToRead is resized, so the buffer
            ' keeps its previous contents.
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
            Case Else
                DriveFct_6080_0 = False
                Exit Function
            End Select

            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    NumVal = CUInt("&h" & Mid(ObjectList(IndexInObjectList).DefaultValue, 3))
                Else
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                        NumVal = CUInt(ObjectList(IndexInObjectList).DefaultValue)
                    End If
                End If
                For i = 0 To NbrBytesToRead - 1
                    ' Only the low NbrBytesToRead bytes are sent, so a 1-byte type holding 0x1234
                    ' returns just 34.
                    BufferToRead(i) = CByte((NumVal >> (8 * i)) And &HFF)
                Next

                DriveFct_6080_0 = True
            Catch
                DriveFct_6080_0 = False
            End Try
        Else
            Try
                FieldToReturn = FindObjectInList(&H6080, 0)
                If FieldToReturn = -1 Then
                    DriveFct_6080_0 = False
                    Exit Function
                End If
                ' The little-endian assembly matches the other handlers. The result is stored as
                ' "0x" plus hex text, so a later read of 0x6080 takes the hex path.
                NumVal = BufferToWrite(3)
                NumVal = (NumVal << 8) + BufferToWrite(2)
                NumVal = (NumVal << 8) + BufferToWrite(1)
                NumVal = (NumVal << 8) + BufferToWrite(0)
                ObjectList(FieldToReturn).DefaultValue = "0x" & Hex(NumVal)

                ' From here on, a failure returns False with 0x6080 already holding the new value
                ' and 0x607F not recomputed.
                FieldToReturn = FindObjectInList(&H6093, 2)
                If FieldToReturn = -1 Then
                    DriveFct_6080_0 = False
                    Exit Function
                End If
                Try
                    If InStr(ObjectList(FieldToReturn).DefaultValue, "0x") <> 0 Or InStr(ObjectList(FieldToReturn).DefaultValue, "0X") <> 0 Then
                        ' 0x6093 sub 2 is read as a 16-bit value, so anything above 65535 throws
                        ' and ends the call with False.
                        NumVal2 = CUShort("&h" & Mid(ObjectList(FieldToReturn).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(FieldToReturn).DefaultValue) = True Then
                            NumVal2 = CUShort(ObjectList(FieldToReturn).DefaultValue)
                        End If
                    End If
                Catch
                    DriveFct_6080_0 = False
                    Exit Function
                End Try

                ' Example: with 0x6093 sub 2 = 4096 and the new 0x6080 = 3000, 4096 / 60 * 3000 =
                ' 204800 is stored. Math.Round rounds exact halves to the even neighbour. A
                ' negative or oversized product makes CUInt throw, which the outer Catch turns
                ' into False.
                Result = CUInt(System.Math.Round(NumVal2 / 60 * NumVal))
                FieldToReturn = FindObjectInList(&H607F, 0)
                If FieldToReturn = -1 Then
                    DriveFct_6080_0 = False
                    Exit Function
                End If
                ObjectList(FieldToReturn).DefaultValue = CStr(Result)

                DriveFct_6080_0 = True
            Catch
                DriveFct_6080_0 = False
            End Try
        End If
    End Function
    
    ''' <summary>
    ''' Counterpart of DriveFct_6080_0 with the roles swapped: a write stores 0x6093 sub 2 and
    ''' recomputes 0x607F from it and 0x6080 using the same formula. A read follows the same
    ''' DataType-to-size mapping.
    ''' </summary>
    Private Function DriveFct_6093_2(ByVal Reading As Boolean) As Boolean
        Dim NumVal As UInt32
        Dim NumVal2 As UInt16
        Dim FieldToReturn As Integer
        Dim Result As UInt32
        Dim i As Int64

        If Reading = True Then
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
            Case Else
                DriveFct_6093_2 = False
                Exit Function
            End Select

            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    ' On the read path, FieldToReturn holds the parsed value rather than a list
                    ' index.
                    FieldToReturn = CUInt("&h" & Mid(ObjectList(IndexInObjectList).DefaultValue, 3))
                Else
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                        FieldToReturn = CUInt(ObjectList(IndexInObjectList).DefaultValue)
                    End If
                End If
                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = CByte((FieldToReturn >> (8 * i)) And &HFF)
                Next

                DriveFct_6093_2 = True
            Catch
                DriveFct_6093_2 = False
            End Try
        Else
            Try
                FieldToReturn = FindObjectInList(&H6093, 2)
                If FieldToReturn = -1 Then
                    DriveFct_6093_2 = False
                    Exit Function
                End If
                NumVal = BufferToWrite(3)
                NumVal = (NumVal << 8) + BufferToWrite(2)
                NumVal = (NumVal << 8) + BufferToWrite(1)
                NumVal = (NumVal << 8) + BufferToWrite(0)
                ' As in the 0x6080 handler, the new value is saved as "0x" hex text before the
                ' partner entry is looked up. It stays saved even if a later step fails.
                ObjectList(FieldToReturn).DefaultValue = "0x" & Hex(NumVal)

                ' NumVal2 is zeroed so that an 0x6080 value that is neither hex nor numeric yields
                ' a 0x607F of 0.
                NumVal2 = 0
                FieldToReturn = FindObjectInList(&H6080, 0)
                If FieldToReturn = -1 Then
                    DriveFct_6093_2 = False
                    Exit Function
                End If
                Try
                    If InStr(ObjectList(FieldToReturn).DefaultValue, "0x") <> 0 Or InStr(ObjectList(FieldToReturn).DefaultValue, "0X") <> 0 Then
                        ' 0x6080 is read with CUShort here, so a stored value above 65535 throws
                        ' and the call returns False after 0x6093 sub 2 has already changed.
                        NumVal2 = CUShort("&h" & Mid(ObjectList(FieldToReturn).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(FieldToReturn).DefaultValue) = True Then
                            NumVal2 = CUShort(ObjectList(FieldToReturn).DefaultValue)
                        End If
                    End If
                Catch
                    DriveFct_6093_2 = False
                    Exit Function
                End Try

                ' NumVal / 60 * NumVal2 is the same product used by the 0x6080 handler. 0x607F
                ' therefore gets the same result whichever of the two entries was written last:
                ' 4096 and 3000 give 204800 in both handlers.
                Result = CUInt(System.Math.Round(NumVal / 60 * NumVal2))
                FieldToReturn = FindObjectInList(&H607F, 0)
                If FieldToReturn = -1 Then
                    DriveFct_6093_2 = False
                    Exit Function
                End If
                ObjectList(FieldToReturn).DefaultValue = CStr(Result)

                DriveFct_6093_2 = True
            Catch
                DriveFct_6093_2 = False
            End Try
        End If
    End Function
    
End Class
