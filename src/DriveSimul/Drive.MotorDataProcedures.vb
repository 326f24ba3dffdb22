' Each function serves one subindex of object 0x6410 and switches on the Reading flag. When
' Reading is True, it turns the text DefaultValue of the entry at IndexInObjectList into
' little-endian bytes in BufferToRead and sets NbrBytesToRead. When Reading is False, it rebuilds
' a number from the low bytes of BufferToWrite and stores it as hex text in two ObjectList
' entries: the 0x6410 subindex and a second entry under 0x340F, 0x3410 or 0x3420. So
' IndexInObjectList must be set before a read and BufferToWrite filled before a write, and the
' caller learns the outcome only from the Boolean result. Subindexes 0x15 and 0x17 size their
' reads by DataType and write four bytes, while the others move two bytes in both directions.
Partial Public Class Drive

    ''' <summary>
    ''' Handles subindex 0x0D; a write also goes to 0x340F subindex 0.
    ''' </summary>
    Private Function DriveFct_6410_D(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        ' Int64 keeps the shifted sum of up to four bytes positive, so Hex prints at most eight
        ' digits and never a sign-extended value.
        Dim ReadULong As Int64 = 0

        If Reading Then
            ' The size is fixed at two bytes whatever DataType says, so any higher bytes of a
            ' larger stored value are not sent.
            NbrBytesToRead = 2
            ' ReDim without Preserve gives a fresh array with indices 0 and 1, and the previous
            ' contents are discarded.
            ReDim BufferToRead(1)
            Try
                ' InStr returns a 1-based position or 0, so the prefix in either case anywhere in
                ' the text selects the hex branch.
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    ' Mid from position 3 drops the first two characters, so the digits are taken
                    ' to follow a leading prefix; "0x1F4" gives "1F4", which is 500. If the text
                    ' after that cut is not hex, or has more than eight digits, Convert.ToInt32
                    ' throws and False is returned.
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    ' Decimal text makes a round trip through Hex and back to reach the same
                    ' Integer: "500" becomes "1F4", then 500. Empty text or text that is neither
                    ' prefixed nor numeric leaves TemporaryValue at 0, so the read still succeeds
                    ' with zero bytes.
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    ' Byte i is the value shifted right by 8*i and masked, and shift binds tighter
                    ' than And. So 500 (0x01F4) gives {&HF4, &H01}.
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                ' FindObjectInList reports a missing entry as -1; in that case nothing is written.
                i = FindObjectInList(&H6410, &HD)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ' BufferToWrite(1) is the high byte and BufferToWrite(0) the low one, which
                    ' undoes the read encoding: {&H34, &H12} gives 0x1234.
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ' Hex prints uppercase without leading zeros, so bytes {&H05, &H00} store
                    ' "0x5". The read branch parses this form back.
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                ' The same value goes into the second entry, so both hold matching text after a
                ' successful write.
                i = FindObjectInList(&H340F, &H0)

                If i = -1 Then
                    ' By now the 0x6410 entry above has already been changed, and it keeps the new
                    ' text even though False is returned.
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                ' An exception here, such as BufferToWrite having fewer than two elements, returns
                ' False, and any entry already updated stays updated.
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Subindex 0x0E, using the same two-byte scheme, with the second copy at 0x3410 subindex 1.
    ''' </summary>
    Private Function DriveFct_6410_E(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        Dim ReadULong As Int64 = 0

        If Reading Then
            NbrBytesToRead = 2
            ReDim BufferToRead(1)
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    ' Base-16 parsing accepts up to eight digits and reads the top bit as the
                    ' sign, so "0xFFFFFFFF" yields -1.
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    ' For -1 the arithmetic shift keeps ones in the high bits, but the mask still
                    ' yields 0xFF for each byte, giving {&HFF, &HFF}.
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                ' The 0x6410 subindex is looked up and written before the second entry at 0x3410
                ' subindex 1.
                i = FindObjectInList(&H6410, &HE)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                i = FindObjectInList(&H3410, &H1)

                If i = -1 Then
                    ' The 0x6410 entry written just above stays changed when this lookup fails.
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Subindex 0x0F, with writes also stored in 0x3410 subindex 2.
    ''' </summary>
    Private Function DriveFct_6410_F(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        Dim ReadULong As Int64 = 0

        If Reading Then
            NbrBytesToRead = 2
            ReDim BufferToRead(1)
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    ' With only two bytes taken, a stored 0x12345 loses its third byte and the
                    ' buffer holds {&H45, &H23}.
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                i = FindObjectInList(&H6410, &HF)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ' Example: {&HE8, &H03} rebuilds 0x03E8, which is 1000, stored as "0x3E8".
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                ' The second copy goes to 0x3410 subindex 2.
                i = FindObjectInList(&H3410, &H2)

                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Subindex 0x10, with the same two-byte handling and the second copy at 0x3410 subindex 3.
    ''' </summary>
    Private Function DriveFct_6410_10(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        Dim ReadULong As Int64 = 0

        If Reading Then
            NbrBytesToRead = 2
            ReDim BufferToRead(1)
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    ' Text "0" takes the numeric branch, and Hex gives "0", so the buffer is {0,
                    ' 0}.
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                i = FindObjectInList(&H6410, &H10)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                ' The second copy goes to 0x3410 subindex 3.
                i = FindObjectInList(&H3410, &H3)

                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                Return False
            End Try
            Return True
        End If
    End Function
 
    ''' <summary>
    ''' Subindex 0x15: the read size follows the entry's DataType, the write always takes four
    ''' bytes, and the second copy goes to 0x3420 subindex 1.
    ''' </summary>
    Private Function DriveFct_6410_15(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        Dim ReadULong As Int64 = 0

        If Reading Then
            ' DataType is compared as whole text, so a shorter form such as "0x2" falls to Case
            ' Else.
            Select Case ObjectList(IndexInObjectList).DataType
                Case "0x0002"
                    ' Codes 0x0002 and 0x0005 take one byte, 0x0003 and 0x0006 two, and 0x0004 and
                    ' 0x0007 four.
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
                    ' An unknown type returns before any resize, so BufferToRead and
                    ' NbrBytesToRead keep their previous values.
                    Return False
            End Select

            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    ' With four bytes, "0x12345678" becomes {&H78, &H56, &H34, &H12}; with a
                    ' one-byte type only &H78 is kept.
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                i = FindObjectInList(&H6410, &H15)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(4 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(3 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(2 - 1)
                    ' Bytes are taken highest index first, so {&H78, &H56, &H34, &H12} gives
                    ' 0x12345678. Elements 0 to 3 must all exist whatever DataType the entry has.
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                ' The second copy goes to 0x3420 subindex 1 with the same four-byte value.
                i = FindObjectInList(&H3420, &H1)

                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(4 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(3 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Subindex 0x16, using a fixed two bytes in both directions, with the second copy at 0x3420
    ''' subindex 2.
    ''' </summary>
    Private Function DriveFct_6410_16(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        Dim ReadULong As Int64 = 0

        If Reading Then
            NbrBytesToRead = 2
            ReDim BufferToRead(1)
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                i = FindObjectInList(&H6410, &H16)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ' Example: {&H00, &H80} gives 0x8000, stored as "0x8000", which reads back as
                    ' {&H00, &H80}.
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                ' The second copy goes to 0x3420 subindex 2.
                i = FindObjectInList(&H3420, &H2)

                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                Return False
            End Try
            Return True
        End If
    End Function 

    ''' <summary>
    ''' Subindex 0x17 uses the same DataType-sized read and four-byte write as 0x15, with the second
    ''' copy at 0x3420 subindex 3.
    ''' </summary>
    Private Function DriveFct_6410_17(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        Dim ReadULong As Int64 = 0

        If Reading Then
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
                    ' This returns False without touching the buffers, as in the 0x15 handler.
                    Return False
            End Select

            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                i = FindObjectInList(&H6410, &H17)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(4 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(3 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(2 - 1)
                    ' Even for a one- or two-byte DataType, all four bytes are combined here, so
                    ' whatever sits in BufferToWrite(1) to (3) becomes part of the stored value.
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                ' The second copy goes to 0x3420 subindex 3.
                i = FindObjectInList(&H3420, &H3)

                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(4 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(3 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                Return False
            End Try
            Return True
        End If
    End Function

   
    ''' <summary>
    ''' Subindex 0x18, using two bytes in both directions, with the second copy at 0x3420 subindex
    ''' 4.
    ''' </summary>
    Private Function DriveFct_6410_18(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        Dim ReadULong As Int64 = 0

        If Reading Then
            NbrBytesToRead = 2
            ReDim BufferToRead(1)
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    ' A value of 0x7FFF gives {&HFF, &H7F}.
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                i = FindObjectInList(&H6410, &H18)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                ' The second copy goes to 0x3420 subindex 4.
                i = FindObjectInList(&H3420, &H4)

                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Subindex 0x19, using two bytes in both directions, with the second copy at 0x3420 subindex
    ''' 5.
    ''' </summary>
    Private Function DriveFct_6410_19(ByVal Reading As Boolean) As Boolean
        Dim i As Integer
        Dim TemporaryValue As Integer = 0
        Dim ReadULong As Int64 = 0

        If Reading Then
            NbrBytesToRead = 2
            ReDim BufferToRead(1)
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    TemporaryValue = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                ElseIf IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                    TemporaryValue = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                End If
                For i = 0 To NbrBytesToRead - 1
                    ' Any value above 0xFFFF loses its upper bytes here, as in the other two-byte
                    ' handlers.
                    BufferToRead(i) = TemporaryValue >> (8 * i) And &HFF
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            'writing Complete Schedule SubIndexes check if it present into ODList
            Try
                i = FindObjectInList(&H6410, &H19)
                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

                ' The second copy goes to 0x3420 subindex 5.
                i = FindObjectInList(&H3420, &H5)

                If i = -1 Then
                    Return False
                Else
                    ReadULong = BufferToWrite(2 - 1)
                    ReadULong = (ReadULong << 8) + BufferToWrite(1 - 1)
                    ObjectList(i).DefaultValue = "0x" & Hex(ReadULong)
                End If

            Catch
                Return False
            End Try
            ' True is reached only when both entries were found and written.
            Return True
        End If
    End Function 
End Class
