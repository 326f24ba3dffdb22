' Simulates how the drive handles three object-dictionary entries, each through a handler that
' takes a Reading flag. A read turns the entry's stored DefaultValue text into little-endian bytes
' in BufferToRead. A write decodes the little-endian bytes in BufferToWrite. All state lives in
' ObjectList, found through FindObjectInList, and its DefaultValue text is both the store and the
' way entries pass values to each other. Writing 0x3426/0 checks a model value, gathers
' power-stage, motor and tuning entries, calls DriveProcedures.Proc_3426_0, writes the tuning
' results back and leaves a status code in 0x3426/0 itself. Writing 0x6410/6 or 0x6410/7 also
' copies the value into a second entry.
Imports System.IO.Ports
Imports System.ComponentModel
Imports DriveProcedures
Partial Public Class Drive

#Region "Object (index, subindex) = (0x3426, 0) Power Stage Parameters"

    ''' <summary>
    ''' Handles object 0x3426/0. A read returns the entry's stored value as 4 bytes. A write does
    ''' not store its payload: it uses it only as a model check, then runs the tuning procedure, and
    ''' 0x3426/0 is overwritten with a status code (0 bad model, 2 in progress, 3 mode rejected, 4
    ''' exception, 5 success). The Boolean result reports whether the access succeeded.
    ''' </summary>
    Private Function DriveFct_3426_0(ByVal Reading As Boolean) As Boolean
        Dim LoopIndex As UInt32
        Dim ReturnValue As Boolean
        ' Both flags start False on every call and are only set by the power-stage mode checks on
        ' the write path.
        Dim Sensorless, HESonly As Boolean
        Dim OpMode As UInt16

        'Local declaration for calling the Device Procedure 3426 0
        Dim DriveMaxCurrent As UInt32
        Dim Bandwidth As UInt16
        Dim FilterType As UInt16
        Dim SpeedMeasurementSelect As UInt16
        Dim PositionLoopRequirement As UInt16
        Dim ErrLowPassFilt As UInt16
        Dim Gain_Kiv As UInt16
        Dim Load_Inertia As UInt16
        Dim ModeOfOperation As SByte
        Dim Motor_kt, Motor_Inertia, Gain_Kpp, Gain_Kdp, Gain_Kav, Gain_Kbv As UInt16
        Dim Gain_Kpv, Filt_Fci1 As UInt16
        Dim Filt_Fci2, Filt_Fci3 As UInt16
        Dim Gain_Kcv, Gain_Kdv As UInt16
        Dim SpeedFilter, Gain_Kjv, Filt_Kivf, Filt_Kdvf As UInt16

        Dim ListIndex As Integer


        Sensorless = False
        HESonly = False

        '-------------------------------------------------------------------------------------

        If Reading = True Then

            '************************************************
            '***   Code for a read access (upload) on Object
            '************************************************

            'Set increase/decrease operator according to the CANopen Little indian principle
            ' The first byte is the LSB, the last byte is the MSB

            NbrBytesToRead = 4
            ' Always 4 bytes, whatever DataType the entry declares.
            ReDim BufferToRead(3)


            ' Read-Only Entries need to be initialized in file Dictionary_OD.txt
            Dim Tmp32 As Int32
            Try
                ' InStr finds "0x" or "0X" anywhere in the text, but Mid$ from position 3 drops
                ' only the first two characters, so the prefix must lead the text. For example,
                ' "0x1A" becomes "&h1A".
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    ' Tmp32 is an Int32, so stored values above 2147483647 make this assignment
                    ' throw, and the read then returns False.
                    Tmp32 = CUInt("&h" & Mid$(ObjectList(IndexInObjectList).DefaultValue, 3))
                Else
                    ' Text that is neither hex nor numeric leaves Tmp32 at 0, so the read still
                    ' succeeds and sends four zero bytes.
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                        Tmp32 = CUInt(ObjectList(IndexInObjectList).DefaultValue)
                    End If
                End If
                For LoopIndex = 0 To NbrBytesToRead - 1
                    ' Least significant byte first. For example, 0x12345678 gives 78, 56, 34, 12.
                    BufferToRead(LoopIndex) = (Tmp32 >> (LoopIndex * 8)) And 255
                Next
                ReturnValue = True
            Catch
                ReturnValue = False
            End Try

            Return ReturnValue

            '************************************************
        Else


            '************************************************
            '***   Code for a Write access (download) on Object
            '************************************************
            ' NO SECURITY LEVEL NO RANGE LIMIT CHECK ARE PERFORMED HERE


            '------------------------+
            ' Check Drive Model
            '------------------------+
            Try
                Dim ModelNumber As UInt32
                ' Rebuilds a UInt32 from little-endian bytes. For example, bytes 01 02 03 04 give
                ' 0x04030201. BufferToWrite needs at least 4 elements, or the Catch below runs.
                ModelNumber = BufferToWrite(3)
                ModelNumber = (ModelNumber << 8) + BufferToWrite(2)
                ModelNumber = (ModelNumber << 8) + BufferToWrite(1)
                ModelNumber = (ModelNumber << 8) + BufferToWrite(0)
                ' Only these two exact values are accepted. They select OpMode 0 or 1. Any other
                ' payload sets the status to 0 and fails the write.
                If ModelNumber = &H6E757461 Then
                    OpMode = 0
                ElseIf ModelNumber = &H636C6163 Then
                    OpMode = 1
                Else
                    ReturnValue = False
                    ListIndex = FindObjectInList(&H3426, 0) ' 13350, 0 Error Register
                    If ListIndex = -1 Then Return ReturnValue
                    ObjectList(ListIndex).DefaultValue = 0
                    Return ReturnValue
                End If

                ' Reads the power-stage mode from 0x3070/0. A missing entry or unparseable text
                ' returns False without updating the status in 0x3426/0.
                ListIndex = FindObjectInList(&H3070, 0) ' 12400, 0 Power Stage Mode settings
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Dim Tmp16 As UInt16
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        Tmp16 = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            Tmp16 = CUShort(ObjectList(ListIndex).DefaultValue)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try

                ' Mode 5 marks the run as sensorless. Mode 1 goes on to check the motor
                ' configuration in 0x3121/1. Any other mode leaves both flags False.
                If Tmp16 = &H5 Then ' Power Mode PWM_SINUS
                    Sensorless = True
                ElseIf Tmp16 = &H1 Then 'Block
                    ListIndex = FindObjectInList(&H3121, 1) ' 12577, 1 Electrical Motor Status and Config
                    If ListIndex = -1 Then
                        ReturnValue = False
                        Return ReturnValue
                    End If
                    Dim ElectricMotorStatusAndConfig As UInt16
                    Try
                        If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                            ElectricMotorStatusAndConfig = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                        Else
                            If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                                ElectricMotorStatusAndConfig = CUShort(ObjectList(ListIndex).DefaultValue)
                            End If
                        End If
                    Catch
                        ReturnValue = False
                        Return ReturnValue
                    End Try

                    ' Mask &HDE ignores bits 0 and 5. For example, &H10, &H11, &H30 and &H31 all
                    ' set HESonly.
                    If (ElectricMotorStatusAndConfig And &HDE) = &H10 Then 'SYNCHRONOUS EXTERNAL PERMANENT MAGNET MOTOR
                        HESonly = True
                    End If

                End If

                '-----+
                'Set the operating mode of the DS402Power Stage
                If OpMode = 0 Then
                    ' OpMode 0 refuses both sensorless and HES-only setups, sets status 3 and
                    ' stops before any parameter is touched.
                    If Sensorless Or HESonly Then
                        ReturnValue = False
                        ListIndex = FindObjectInList(&H3426, 0) ' 13350, 0 Error Register
                        If ListIndex = -1 Then Return ReturnValue
                        ObjectList(ListIndex).DefaultValue = &H3
                        Return ReturnValue
                    End If

                End If

                'Declaration of the primitives used to call the device control function
                Gain_Kpp = 0
                ' All tuning outputs start at 0, so an output the procedure leaves unchanged is
                ' written back as 0.
                Gain_Kdp = 0
                Gain_Kav = 0
                Gain_Kbv = 0
                Gain_Kpv = 0
                Gain_Kiv = 0
                Gain_Kcv = 0
                Gain_Kdv = 0
                Gain_Kjv = 0
                Filt_Fci1 = 0
                Filt_Fci2 = 0
                Filt_Fci3 = 0
                SpeedFilter = 0
                Filt_Kivf = 0
                Filt_Kdvf = 0
                ErrLowPassFilt = 0
                ListIndex = FindObjectInList(&H3426, 0) ' 13350, 0 Error Register
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If

                ' Status 2 is set before the input reads below. Any of them that returns early
                ' leaves the status at 2.
                ObjectList(ListIndex).DefaultValue = 2 ' 2 = Drive parameter set

                ' Only OpMode 1 reads load inertia from 0x3437/0. OpMode 0 always passes 0.
                If OpMode = 1 Then ' only for DSP drive
                    ListIndex = FindObjectInList(&H3437, 0) ' 13367, 0
                    If ListIndex = -1 Then
                        ReturnValue = False
                        Return ReturnValue
                    End If
                    Try
                        If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                            Load_Inertia = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                        Else
                            If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                                Load_Inertia = CUShort(ObjectList(ListIndex).DefaultValue)
                            End If
                        End If
                    Catch
                        ReturnValue = False
                        Return ReturnValue
                    End Try


                Else
                    Load_Inertia = 0
                End If

                ListIndex = FindObjectInList(&H6061, 0) ' 24673, 0
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        ' Convert.ToSByte with base 16 reads two's complement, so "0xFF" gives -1,
                        ' and values over two hex digits overflow into the Catch.
                        ModeOfOperation = Convert.ToSByte(Mid$(ObjectList(ListIndex).DefaultValue, 3), 16)
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            ' Decimal text is turned into hex text and read back in base 16,
                            ' giving the same number. For example, "10" becomes "A", which becomes
                            ' 10.
                            ModeOfOperation = Convert.ToSByte(Hex(ObjectList(ListIndex).DefaultValue), 16)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try


                ListIndex = FindObjectInList(&H6510, 1) ' 25872, 1
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        ' Maximum current is a UInt32 from 0x6510/1. Every other input here is
                        ' read as a UInt16.
                        DriveMaxCurrent = CUInt("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            DriveMaxCurrent = CUInt(ObjectList(ListIndex).DefaultValue)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try

                ' Motor_kt and Motor_Inertia are passed to Proc_3426_0 as UInt16 values read as text. Hex
                ' text needs the "0x" prefix, otherwise it goes through IsNumeric as decimal.
                ListIndex = FindObjectInList(&H6410, 11) ' 25616, 11
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        Motor_kt = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            Motor_kt = CUShort(ObjectList(ListIndex).DefaultValue)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try

                ListIndex = FindObjectInList(&H6410, 12) ' 25616, 12
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        Motor_Inertia = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            Motor_Inertia = CUShort(ObjectList(ListIndex).DefaultValue)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try

                ' Entries 0x3425/1 to 0x3425/4 are both inputs to the procedure and, after the
                ' call, targets of the write-back.
                ListIndex = FindObjectInList(&H3425, 1) ' 13349, 1
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        Bandwidth = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            Bandwidth = CUShort(ObjectList(ListIndex).DefaultValue)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try

                ListIndex = FindObjectInList(&H3425, 2) ' 13349, 2
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        FilterType = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            FilterType = CUShort(ObjectList(ListIndex).DefaultValue)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try

                ListIndex = FindObjectInList(&H3425, 3) ' 13349, 3
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        SpeedMeasurementSelect = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            SpeedMeasurementSelect = CUShort(ObjectList(ListIndex).DefaultValue)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try

                ListIndex = FindObjectInList(&H3425, 4) ' 13349, 4
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Try
                    If InStr(ObjectList(ListIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ListIndex).DefaultValue, "0X") <> 0 Then
                        PositionLoopRequirement = CUShort("&h" & Mid$(ObjectList(ListIndex).DefaultValue, 3))
                    Else
                        If IsNumeric(ObjectList(ListIndex).DefaultValue) = True Then
                            PositionLoopRequirement = CUShort(ObjectList(ListIndex).DefaultValue)
                        End If
                    End If
                Catch
                    ReturnValue = False
                    Return ReturnValue
                End Try

                '---------------------------------------------------------------------
                'Set internal divider for the 402 Power Stage & bridge operating mode
                SetDriveBusy(1)

                ' Receives mode, flags, motor and load data and the four 0x3425 settings, followed
                ' by the zeroed gain and filter locals. The values these locals hold after the
                ' call are what the lines below store.
                Call DriveProcedures.Proc_3426_0(OpMode, HESonly, Sensorless, ModeOfOperation, DriveMaxCurrent, Motor_kt, Motor_Inertia, Load_Inertia, Bandwidth, FilterType, SpeedMeasurementSelect, PositionLoopRequirement, Gain_Kpp, Gain_Kdp, Gain_Kav, Gain_Kbv, Gain_Kpv, Gain_Kiv, Gain_Kcv, Gain_Kdv, Filt_Fci1, Filt_Fci2, Filt_Fci3, SpeedFilter, Gain_Kjv, Filt_Kivf, Filt_Kdvf, ErrLowPassFilt)

                ' Write-back stores decimal text through CStr, not "0x" text. The read paths
                ' accept both forms. Unlike the reads above, a missing entry here is skipped
                ' silently.
                ListIndex = FindObjectInList(&H3425, 1) ' 13349, 1
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Bandwidth)

                ListIndex = FindObjectInList(&H3425, 2) ' 13349, 2
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(FilterType)

                ListIndex = FindObjectInList(&H3425, 3) ' 13349, 3
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(SpeedMeasurementSelect)

                ListIndex = FindObjectInList(&H3425, 4) ' 13349, 4
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(PositionLoopRequirement)

                ' Position and acceleration gains go to 0x60FB subindexes 2 to 5.
                ListIndex = FindObjectInList(&H60FB, 2) ' 24827, 2
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kpp)

                ListIndex = FindObjectInList(&H60FB, 3) ' 24827, 3
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kdp)

                ListIndex = FindObjectInList(&H60FB, 4) ' 24827, 4
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kav)

                ListIndex = FindObjectInList(&H60FB, 5) ' 24827, 5
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kbv)

                ' Speed-loop gains go to 0x60F9 subindexes 2, 3, 5 and 6. Subindexes 4, 7 and 8
                ' receive the filter and Kjv values further down.
                ListIndex = FindObjectInList(&H60F9, 2) ' 24825, 2
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kpv)

                ListIndex = FindObjectInList(&H60F9, 3) ' 24825, 3
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kiv)

                ListIndex = FindObjectInList(&H60F9, 5) ' 24825, 5
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kcv)

                ListIndex = FindObjectInList(&H60F9, 6) ' 24825, 6
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kdv)

                ' Filter cut-offs go to 0x30F9/1 to 0x30F9/3, and the speed filter goes to
                ' 0x30FA/0.
                ListIndex = FindObjectInList(&H30F9, 1) ' 12537, 1
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Filt_Fci1)

                ListIndex = FindObjectInList(&H30F9, 2) ' 12537, 2
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Filt_Fci2)

                ListIndex = FindObjectInList(&H30F9, 3) ' 12537, 3
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Filt_Fci3)

                ListIndex = FindObjectInList(&H30FA, 0) ' 12538, 0
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(SpeedFilter)

                ListIndex = FindObjectInList(&H60F9, 8) ' 24825, 8
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Gain_Kjv)

                ListIndex = FindObjectInList(&H60F9, 4) ' 24825, 4
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Filt_Kivf)

                ListIndex = FindObjectInList(&H60F9, 7) ' 24825, 7
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(Filt_Kdvf)

                ListIndex = FindObjectInList(&H3426, 0) ' 13350, 0 Error Register
                ' Success code 5 is stored before the last output, ErrLowPassFilt, whose
                ' write-back cannot change it.
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(5)

                ListIndex = FindObjectInList(&H60FB, 9) ' 24827, 9
                If ListIndex <> -1 Then ObjectList(ListIndex).DefaultValue = CStr(ErrLowPassFilt)
                ' True is reached only when no exception occurred in the whole write sequence.
                ReturnValue = True

            Catch
                ' Any exception in the write path lands here, including one from Proc_3426_0 or
                ' from a short BufferToWrite, and sets status 4. Write-backs already done stay in
                ' place.
                ReturnValue = False

                ListIndex = FindObjectInList(&H3426, 0) ' 13350 0 Error register
                If ListIndex = -1 Then Return ReturnValue

                ObjectList(ListIndex).DefaultValue = 4 ' Motor Initialisation Failure
                Return ReturnValue
            End Try

            '*************************************************
        End If

        ' Reached only by a write that completed without an early return.
        Return ReturnValue

    End Function

#End Region
#Region "Object (index, subindex) = (0x6410, 6) User Motor Pole Pair Number"

    ''' <summary>
    ''' Handles object 0x6410/6. A read returns the stored value as 2 bytes. A write stores the
    ''' 16-bit value as "0x" hex text and also stores a mapped copy in 0x6402/0.
    ''' </summary>
    Private Function DriveFct_6410_6(ByVal Reading As Boolean) As Boolean
        Dim LoopIndex As Int64
        Dim ReturnValue As Boolean

        Dim ListIndex As Integer

        Dim Tmp32 As Int32 = 0
        Dim Tmp64 As Int64 = 0

        '-------------------------------------------------------------------------------------
        If Reading = True Then

            '************************************************
            '***   Code for a read access (upload) on Object
            '************************************************

            NbrBytesToRead = 2
            ' Always 2 bytes, so only the low 16 bits of the stored value are sent.
            ReDim BufferToRead(1)

            ' Read-Only Entries need to be initialized in file Dictionary_OD.txt
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    ' Convert.ToInt32 in base 16 reads up to eight hex digits as two's complement,
                    ' so "0xFFFFFFFF" gives -1 and sends FF FF.
                    Tmp32 = Convert.ToInt32(Mid$(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                Else
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                        ' Decimal text goes to Hex and back in base 16, giving the same number.
                        ' For example, "500" becomes "1F4", which becomes 500, sent as F4 01.
                        Tmp32 = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                    End If
                End If
                For LoopIndex = 0 To NbrBytesToRead - 1
                    BufferToRead(LoopIndex) = (Tmp32 >> (LoopIndex * 8)) And 255
                Next
                ReturnValue = True
            Catch
                ReturnValue = False
            End Try

            Return ReturnValue

            '************************************************
        Else


            '************************************************
            '***   Code for a Write access (download) on Object
            '************************************************

            Try
                ListIndex = FindObjectInList(&H6410, 6) ' 25616, 6
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                ' Only the first two bytes are used, little-endian. For example, 03 00 gives 3,
                ' which is stored as "0x3".
                Tmp64 = BufferToWrite(1)
                Tmp64 = (Tmp64 << 8) + BufferToWrite(0)
                ObjectList(ListIndex).DefaultValue = ("0x" & Hex(Tmp64))

                ListIndex = FindObjectInList(&H6402, 0) ' 25602, 0
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                ' The same two bytes are decoded again for the second entry.
                Tmp64 = BufferToWrite(1)
                Tmp64 = (Tmp64 << 8) + BufferToWrite(0)
                ' Value 0 becomes 0xA and value 4 becomes 0x7 in 0x6402/0. Every other value is
                ' copied unchanged.
                If Tmp64 = 0 Then
                    Tmp64 = &HA
                ElseIf Tmp64 = 4 Then
                    Tmp64 = &H7
                End If

                ObjectList(ListIndex).DefaultValue = ("0x" & Hex(Tmp64))
            Catch
                ' If 0x6402/0 fails after 0x6410/6 was already written, the first entry keeps its
                ' new value while the call returns False.
                Return False
            End Try
            ReturnValue = True

            '*************************************************
        End If

        Return ReturnValue

    End Function
#End Region
#Region "Object (index, subindex) = (0x6410, 7) User Closed Loop Phase Multiplier"

    ''' <summary>
    ''' Handles object 0x6410/7. The read length follows the entry's DataType. A write stores a
    ''' 32-bit value in both 0x6410/7 and 0x6080/0.
    ''' </summary>
    Private Function DriveFct_6410_7(ByVal Reading As Boolean) As Boolean
        Dim LoopIndex As Int64
        Dim ReturnValue As Boolean

        Dim ListIndex As Integer

        ' Really used for the conversion procedure
        Dim Tmp32 As Int32 = 0
        Dim Tmp64 As Int64 = 0

        '-------------------------------------------------------------------------------------
        If Reading = True Then

            '************************************************
            '***   Code for a read access (upload) on Object
            '************************************************

            ' Set increase/decrease operator according to the CANopen Little indian principle
            ' The first byte is the LSB, the last byte is the MSB

            Select Case ObjectList(IndexInObjectList).DataType
                ' Signed and unsigned types of the same width get the same byte count. Any other
                ' DataType text fails the read before parsing.
                Case "0x0002" ' Interger8
                    NbrBytesToRead = 1
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0003" ' Interger16
                    NbrBytesToRead = 2
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0004" ' Interger32
                    NbrBytesToRead = 4
                    ReDim BufferToRead(NbrBytesToRead - 1)

                Case "0x0005" ' Unsigned8
                    NbrBytesToRead = 1
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0006" ' Unsigned16
                    NbrBytesToRead = 2
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case "0x0007" ' Unsigned32
                    NbrBytesToRead = 4
                    ReDim BufferToRead(NbrBytesToRead - 1)
                Case Else ' Normally never reached
                    ReturnValue = False
                    Return ReturnValue
            End Select

            ' Read-Only Entries need to be initialized in file Dictionary_OD.txt
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    ' Hex text is read as a 32-bit two's complement value before being cut down to
                    ' NbrBytesToRead bytes.
                    Tmp32 = Convert.ToInt32(Mid$(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                Else
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) = True Then
                        ' Decimal text makes the same Hex round trip as in the other handlers, so
                        ' "300" stays 300. If NbrBytesToRead is 1, only the low byte 0x2C is sent.
                        Tmp32 = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                    End If
                End If
                ' Sends only the low NbrBytesToRead bytes, least significant first. Higher bytes
                ' of Tmp32 are dropped.
                For LoopIndex = 0 To NbrBytesToRead - 1
                    BufferToRead(LoopIndex) = (Tmp32 >> (LoopIndex * 8)) And 255
                Next
                ReturnValue = True
            Catch
                ReturnValue = False
            End Try

            Return ReturnValue

            '************************************************
        Else


            '************************************************
            '***   Code for a Write access (download) on Object
            '************************************************

            Try
                ListIndex = FindObjectInList(&H6410, 7) ' 25616, 7
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                ' A write always takes 4 bytes, whatever DataType says, so BufferToWrite needs at
                ' least 4 elements or the Catch returns False.
                Tmp64 = BufferToWrite(3)
                Tmp64 = (Tmp64 << 8) + BufferToWrite(2)
                Tmp64 = (Tmp64 << 8) + BufferToWrite(1)
                Tmp64 = (Tmp64 << 8) + BufferToWrite(0)
                ' Stored as "0x" hex text. For example, bytes 10 00 00 00 give "0x10".
                ObjectList(ListIndex).DefaultValue = ("0x" & Hex(Tmp64))

                ' 0x6080/0 receives the same decoded value, with no mapping, unlike the 0x6402/0
                ' copy in the pole pair handler.
                ListIndex = FindObjectInList(&H6080, 0) ' 24704, 0
                If ListIndex = -1 Then
                    ReturnValue = False
                    Return ReturnValue
                End If
                Tmp64 = BufferToWrite(3)
                Tmp64 = (Tmp64 << 8) + BufferToWrite(2)
                Tmp64 = (Tmp64 << 8) + BufferToWrite(1)
                Tmp64 = (Tmp64 << 8) + BufferToWrite(0)
                ObjectList(ListIndex).DefaultValue = ("0x" & Hex(Tmp64))


            Catch
                ' An exception after the first store leaves 0x6410/7 updated while the call
                ' returns False.
                Return False
            End Try

            ReturnValue = True
            '*************************************************
        End If

        ' Reached by the write path after both entries were stored.
        Return ReturnValue

    End Function
#End Region

End Class
