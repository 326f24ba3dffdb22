' Simulates how the drive handles object 6510 sub-indices 4 and 5, and declares the types the
' Drive class uses for its object list and its capability flags. Each handler matches
' DelegateFunction. With Reading True, it turns the DefaultValue string of the entry at
' IndexInObjectList into two little-endian bytes in BufferToRead. With Reading False, it builds a
' 16-bit value from BufferToWrite and rewrites the DefaultValue strings of related entries found
' through FindObjectInList. Sub-index 5 reads sub-index 4, so writing 4 first changes the limits
' that 5 applies.
Imports System.Timers
Imports System.data
Imports System.runtime.InteropServices
Imports System.text
Imports Microsoft.Win32
Imports DriveProcedures
Imports DriveSetupProcedures

Partial Public Class Drive

#Region "6510-04 dispatch"

    ''' <summary>
    ''' With Reading False, stores the written supply voltage in 0x6510/4 and derives the three
    ''' 0x51F4 margins from it. Returns False on any exception or when a needed object is missing,
    ''' and writes made before that point are kept.
    ''' </summary>
    Private Function DriveFct_6510_4(ByVal Reading As Boolean) As Boolean

        Dim VoltageHigh, VoltageLow As UShort
        Dim Idx As Integer
        Dim Temp As Integer = 0

        If Reading = True Then
            NbrBytesToRead = 2
            ' The read reply is always two bytes, so only the low 16 bits of the parsed value are
            ' sent.
            ReDim BufferToRead(NbrBytesToRead - 1)
            Try
                ' A value containing 0x or 0X is parsed as hex from the third character on, so
                ' "0x190" gives 400. A decimal string such as "400" is converted to hex text by
                ' Hex and parsed back, which also gives 400. Any other string leaves Temp at 0,
                ' and a string Convert cannot parse goes to Catch and returns False.
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                    Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    Temp = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                Else
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                        Temp = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                    End If
                End If
                ' The bytes are little-endian: byte 0 holds bits 0-7 and byte 1 holds bits 8-15,
                ' so 400 (0x190) becomes 0x90, 0x01.
                For ByteIndex As Long = 0 To NbrBytesToRead - 1
                    BufferToRead(ByteIndex) = (Temp >> (8 * ByteIndex)) And 255
                Next
                Return True
            Catch
                Return False
            End Try
        Else

            'read voltage value
            Try
                ' BufferToWrite(0) is the low byte and BufferToWrite(1) the high byte, so 0x90,
                ' 0x01 gives 0x190 = 400. If fewer than two bytes were written, the index throws
                ' and the function returns False.
                VoltageHigh = BufferToWrite(1)
                VoltageLow = BufferToWrite(0)

                VoltageHigh <<= 8
                VoltageHigh += VoltageLow

                'Write in object register
                Idx = FindObjectInList(&H6510, 4)
                If Idx = -1 Then Return False
                ' The value is stored as uppercase hex without leading zeros, such as "0x190",
                ' which the read branch and DriveFct_6510_5 parse back.
                ObjectList(Idx).DefaultValue = "0x" & Hex(VoltageHigh)

                Dim VoltageLowMarginTriger As UInt16
                Dim VoltageHighMarginTriger As UInt16
                Dim VoltageHighMarginRelease As UInt16

                ' Sub-index 3 holds the low-voltage trigger and is parsed like the read branch; it
                ' stays 0 when the string is neither hex nor numeric.
                Idx = FindObjectInList(&H6510, 3)
                If Idx = -1 Then Return False
                If InStr(ObjectList(Idx).DefaultValue, "0x") <> 0 Or InStr(ObjectList(Idx).DefaultValue, "0X") <> 0 Then
                    VoltageLowMarginTriger = Convert.ToUInt16(Mid(ObjectList(Idx).DefaultValue, 3), 16)
                Else
                    If IsNumeric(ObjectList(Idx).DefaultValue) Then
                        VoltageLowMarginTriger = Convert.ToUInt16(Hex(ObjectList(Idx).DefaultValue), 16)
                    End If
                End If

                ' The high-margin pair is set only when the written value is at or below that
                ' trigger: 790/910 for exactly 400 and 390/430 otherwise. If the test fails, both
                ' stay 0 and are written as "0x0".
                If VoltageHigh <= VoltageLowMarginTriger Then
                    If VoltageHigh = 400 Then
                        VoltageHighMarginTriger = 790
                        VoltageHighMarginRelease = 910
                    Else
                        VoltageHighMarginTriger = 390
                        VoltageHighMarginRelease = 430
                    End If
                End If

                ' This threshold depends only on whether the written value equals 400, not on the
                ' trigger test above.
                Dim VoltageLowMarginThreshold As UInt16

                If VoltageHigh = 400 Then
                    'Low voltage limit for 400V
                    VoltageLowMarginThreshold = 210
                Else
                    'Low voltage limit for 200V
                    VoltageLowMarginThreshold = 100
                End If

                ' The results go to 0x51F4 sub-indices 1 to 3 in that order, and a missing
                ' sub-index stops the sequence with the earlier ones already updated.
                Idx = FindObjectInList(&H51F4, 1)
                If Idx = -1 Then Return False
                ObjectList(Idx).DefaultValue = "0x" & Hex(VoltageLowMarginThreshold)
                Idx = FindObjectInList(&H51F4, 2)
                If Idx = -1 Then Return False
                ObjectList(Idx).DefaultValue = "0x" & Hex(VoltageHighMarginTriger)
                Idx = FindObjectInList(&H51F4, 3)
                If Idx = -1 Then Return False
                ObjectList(Idx).DefaultValue = "0x" & Hex(VoltageHighMarginRelease)
            Catch
                Return False
            End Try
            Return True
        End If
    End Function

#End Region

#Region "6510-05 dispatch"

    ''' <summary>
    ''' The write branch clamps the written DC bus value between limits picked from the nominal
    ''' voltage (0x6510/3) and the supply voltage (0x6510/4). It then stores the result in 0x6510/5
    ''' and 0x51F4/1. The read branch works as in DriveFct_6510_4.
    ''' </summary>
    Private Function DriveFct_6510_5(ByVal Reading As Boolean) As Boolean

        Dim VoltageHigh, VoltageLow As UShort
        Dim Idx As Integer
        Dim Temp As Integer = 0

        If Reading = True Then
            NbrBytesToRead = 2
            ReDim BufferToRead(NbrBytesToRead - 1)
            Try
                If InStr(ObjectList(IndexInObjectList).DefaultValue, "0x") <> 0 _
                    Or InStr(ObjectList(IndexInObjectList).DefaultValue, "0X") <> 0 Then
                    Temp = Convert.ToInt32(Mid(ObjectList(IndexInObjectList).DefaultValue, 3), 16)
                Else
                    If IsNumeric(ObjectList(IndexInObjectList).DefaultValue) Then
                        Temp = Convert.ToInt32(Hex(ObjectList(IndexInObjectList).DefaultValue), 16)
                    End If
                End If
                For ByteIndex As Long = 0 To NbrBytesToRead - 1
                    BufferToRead(ByteIndex) = (Temp >> (8 * ByteIndex)) And 255
                Next
                Return True
            Catch
                Return False
            End Try
        Else
            Dim VoltageRef As UInt16 'voltage parameters
            Dim VoltageSupply As UInt16
            'read voltage value
            Try
                VoltageHigh = BufferToWrite(1)
                VoltageLow = BufferToWrite(0)

                VoltageHigh <<= 8
                VoltageHigh += VoltageLow

                'read nominal voltage
                Idx = FindObjectInList(&H6510, 3)
                If Idx = -1 Then Return False
                If InStr(ObjectList(Idx).DefaultValue, "0x") <> 0 Or InStr(ObjectList(Idx).DefaultValue, "0X") <> 0 Then
                    VoltageRef = Convert.ToUInt16(Mid(ObjectList(Idx).DefaultValue, 3), 16)
                Else
                    If IsNumeric(ObjectList(Idx).DefaultValue) Then
                        VoltageRef = Convert.ToUInt16(Hex(ObjectList(Idx).DefaultValue), 16)
                    End If
                End If

                Idx = FindObjectInList(&H6510, 4)
                If Idx = -1 Then Return False
                If InStr(ObjectList(Idx).DefaultValue, "0x") <> 0 Or InStr(ObjectList(Idx).DefaultValue, "0X") <> 0 Then
                    VoltageSupply = Convert.ToUInt16(Mid(ObjectList(Idx).DefaultValue, 3), 16)
                Else
                    If IsNumeric(ObjectList(Idx).DefaultValue) Then
                        VoltageSupply = Convert.ToUInt16(Hex(ObjectList(Idx).DefaultValue), 16)
                    End If
                End If

                Dim VoltageHighThreshold As UInt16
                ' The upper limit follows the supply (210 or 100) and the lower limit follows the
                ' nominal value (40 or 20), so the lower limit is always below the upper one.
                If VoltageSupply = 400 Then
                    'high voltage limit for 400V
                    VoltageHighThreshold = 210
                Else
                    'high voltage limit for 200V
                    VoltageHighThreshold = 100
                End If
                Dim VoltageLowThreshold As UInt16
                If VoltageRef = 400 Then
                    'low voltage limit for 400V
                    VoltageLowThreshold = 40
                Else
                    'low voltage limit  for 200V
                    VoltageLowThreshold = 20
                End If
                Dim DCBusVoltage As UInt16
                ' With supply and nominal both 400, a written 250 becomes 210, a written 30
                ' becomes 40, and 150 is kept.
                If VoltageHigh >= VoltageLowThreshold And VoltageHigh <= VoltageHighThreshold Then
                    DCBusVoltage = VoltageHigh
                Else
                    If VoltageHigh < VoltageLowThreshold Then
                        DCBusVoltage = VoltageLowThreshold
                    End If
                    If VoltageHigh > VoltageHighThreshold Then
                        DCBusVoltage = VoltageHighThreshold
                    End If
                End If

                Idx = FindObjectInList(&H6510, 5)
                If Idx = -1 Then Return False
                ObjectList(Idx).DefaultValue = "0x" & Hex(DCBusVoltage)

                'also write in 0x51F4 sub-index 1

                Idx = FindObjectInList(&H51F4, 1)
                If Idx = -1 Then Return False
                ' This overwrites the value DriveFct_6510_4 puts in 0x51F4/1, so whichever handler
                ' runs last decides it.
                ObjectList(Idx).DefaultValue = "0x" & Hex(DCBusVoltage)
            Catch
                Return False
            End Try
            Return True
        End If
    End Function

#End Region

    ''' <summary>
    ''' Each object list entry stores a handler with this signature: True asks it to fill
    ''' BufferToRead and False asks it to apply BufferToWrite. The Boolean result reports success.
    ''' </summary>
    Delegate Function DelegateFunction(ByVal Reading As Boolean) As Boolean

    ''' <summary>
    ''' DefaultValue holds the live value as "0x" hex or as decimal text, and the handlers read and
    ''' rewrite it.
    ''' </summary>
    Structure ObjectListType
        Dim Index As String
        Dim SubIndex As String
        Dim DataType As String
        Dim AccessType As String
        Dim DefaultValue As String

        Dim Procedure As DelegateFunction

    End Structure

    Structure SignatureType
        Dim FileName As String
        Dim Signature As UInteger
    End Structure

#Region "Structure drive capabilitues"

    ''' <summary>
    ''' Each Boolean marks whether the simulated drive supports that encoder, feedback type,
    ''' function or mode.
    ''' </summary>
    Structure SupportedEncoder1Type
        Dim TTLIncremental As Boolean
        Dim TTLIncrementalHES As Boolean
        Dim SinCosIncremental As Boolean
        Dim SinCosIncrementalHES As Boolean
        Dim SinCosCDtrack As Boolean
        Dim Hiperface As Boolean
    End Structure

    Structure SupportedEncoder2Type
        Dim HiperfaceDSL As Boolean
        Dim Tamagawa As Boolean
    End Structure

    ''' <summary>
    ''' The encoder sub-type flags are nested under their own encoder input.
    ''' </summary>
    Structure SupportedFeedbackType
        Dim ResolverInput As Boolean
        Dim Encoder1Input As Boolean
        Dim Encoder2Input As Boolean
        Dim AnalogPositionFeedback As Boolean
        Dim SensorlessInput As Boolean
        Dim HesOnlyFeedback As Boolean
        Dim Encoder1 As SupportedEncoder1Type
        Dim Encoder2 As SupportedEncoder2Type
    End Structure

    Structure SupportedFunctionsType
        Dim FlashDisk As Boolean
        Dim SDcard As Boolean
        Dim Oscilloscope As Boolean
        Dim DigitalCam As Boolean
        Dim Capture As Boolean
        Dim Programming As Boolean
        Dim DaughterBoardAnalogOutput As Boolean
        Dim DirectFirmwareUpdate As Boolean
        Dim EncoderOutput As Boolean
        Dim AnalogOutput As Boolean
        Dim Template As Boolean
        Dim AsynchronousMotor As Boolean
        Dim DCMotor As Boolean
        Dim CANopenIOmodule As Boolean
        Dim CurrentLoopFilter As Boolean
        Dim SLib As Boolean
        Dim Multiaxis As Boolean
        Dim PIDPositionRegulator As Boolean
        Dim UnwindRewind As Boolean
        Dim TheoreticalAutotuning As Boolean
        Dim AbsoluteEncoderInit As Boolean
    End Structure

    Structure SupportedModesType
        Dim Homing As Boolean
        Dim InterpolatedPosition As Boolean
        Dim ProfilePosition As Boolean
        Dim ProfileTorque As Boolean
        Dim ProfileVelocity As Boolean
        Dim CyclicSynchronousPosition As Boolean
        Dim CyclicSynchronousVelocity As Boolean
        Dim CyclicSynchronousTorque As Boolean
        Dim AnalogSpeed As Boolean
        Dim AnalogTorque As Boolean
        Dim StepperEmulation As Boolean
        Dim Sequence As Boolean
        Dim Servo As Boolean
        Dim Velocity As Boolean
        Dim GearBox As Boolean
        Dim Cam As Boolean
    End Structure
#End Region

End Class
