' Derives a simulated drive's capability flags from its object dictionary and finds the dictionary
' files that match it. InitSupportedFunctionsAndModes clears SupportedFunctions,
' SupportedFeedbacks and SupportedModes. It then sets flags from bit fields held as default values
' of entries reached through FindObjectInList and ObjectList, so that list must be filled before
' it runs. The two DrivePar functions scan the node's DRIVEPAR.TXT for the line keyed 0x5F80 with
' sub-index 5 or 7 and decode the value after '='. Sub-index 5 leads to a main dictionary path
' through SearchCompatibleDictionary, and sub-index 7 to an extension dictionary chosen by bus
' type. Both report their result through Dialogue.DisplayMessage and return an empty string when
' nothing matches.
Imports System.IO

Partial Public Class Drive

    ''' <summary>
    ''' Every flag is first forced to False, so an absent dictionary entry or an unparsable value
    ''' leaves that capability off rather than keeping an earlier result.
    ''' </summary>
    Private Sub InitSupportedFunctionsAndModes()
        Dim ObjIndex As Integer
        Dim ManufacturerDeviceName As UInt16
        Dim CiA402SupportedDriveModes As UInt32

        'Init SupportedFunctions
        SupportedFunctions.Capture = False
        SupportedFunctions.DigitalCam = False
        SupportedFunctions.FlashDisk = False
        SupportedFunctions.Oscilloscope = False
        SupportedFunctions.Programming = False
        SupportedFunctions.SDcard = False
        SupportedFunctions.DaughterBoardAnalogOutput = False
        SupportedFunctions.DirectFirmwareUpdate = False
        SupportedFunctions.EncoderOutput = False
        SupportedFunctions.AnalogOutput = False
        SupportedFunctions.Template = False
        SupportedFunctions.AsynchronousMotor = False
        SupportedFunctions.DCMotor = False
        SupportedFunctions.CANopenIOmodule = False
        SupportedFunctions.CurrentLoopFilter = False
        SupportedFunctions.SLib = False
        SupportedFunctions.Multiaxis = False
        SupportedFunctions.PIDPositionRegulator = False
        SupportedFunctions.UnwindRewind = False
        SupportedFunctions.TheoreticalAutotuning = False
        SupportedFunctions.AbsoluteEncoderInit = False

        'Init SupportedFeedbacks
        SupportedFeedbacks.ResolverInput = False
        SupportedFeedbacks.Encoder1Input = False
        SupportedFeedbacks.Encoder2Input = False
        SupportedFeedbacks.SensorlessInput = False
        SupportedFeedbacks.AnalogPositionFeedback = False
        SupportedFeedbacks.HesOnlyFeedback = False

        ' The encoder sub-type flags are only reset here; nothing later in this method sets them.
        SupportedFeedbacks.Encoder1.Hiperface = False
        SupportedFeedbacks.Encoder1.SinCosCDtrack = False
        SupportedFeedbacks.Encoder1.SinCosIncremental = False
        SupportedFeedbacks.Encoder1.SinCosIncrementalHES = False
        SupportedFeedbacks.Encoder1.TTLIncremental = False
        SupportedFeedbacks.Encoder1.TTLIncrementalHES = False

        SupportedFeedbacks.Encoder2.HiperfaceDSL = False
        SupportedFeedbacks.Encoder2.Tamagawa = False


        'Init SupportedModes
        SupportedModes.Homing = False
        SupportedModes.InterpolatedPosition = False
        SupportedModes.ProfilePosition = False
        SupportedModes.ProfileTorque = False
        SupportedModes.ProfileVelocity = False
        SupportedModes.CyclicSynchronousPosition = False
        SupportedModes.CyclicSynchronousVelocity = False
        SupportedModes.CyclicSynchronousTorque = False
        SupportedModes.AnalogSpeed = False
        SupportedModes.AnalogTorque = False
        SupportedModes.StepperEmulation = False
        SupportedModes.Sequence = False
        SupportedModes.Servo = False
        SupportedModes.Velocity = False
        SupportedModes.GearBox = False
        SupportedModes.Cam = False

        'Extact informations about functions and modes from the dictionary

        'Supported functions
        ObjIndex = FindObjectInList(&H51E0, 9)     'Manufacturer device name
        ' An index of -1 is treated as a missing entry and skips decoding, leaving every flag from
        ' this entry False.
        If ObjIndex <> (-1) Then
            Try
                ' The 0x test looks anywhere in the string, but Mid always drops the first two
                ' characters, so the prefix is expected at the start. A value above 0xFFFF makes
                ' CUShort throw, and because the conversion comes before any bit test, the empty
                ' Catch leaves every flag from this entry False.
                If InStr(ObjectList(ObjIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ObjIndex).DefaultValue, "0X") <> 0 Then
                    ManufacturerDeviceName = CUShort("&h" & Mid(ObjectList(ObjIndex).DefaultValue, 3))
                Else
                    ' A value that is neither 0x-prefixed nor numeric skips every bit test as well.
                    If IsNumeric(ObjectList(ObjIndex).DefaultValue) Then
                        ManufacturerDeviceName = CUShort(ObjectList(ObjIndex).DefaultValue)
                    Else : Exit Try
                    End If
                End If

                'Resolver
                If (ManufacturerDeviceName And &H1) = 0 Then
                    ' Bits 0 to 8 of this word are active-low: a capability is enabled when its
                    ' bit is clear. For example, 0x0200 has all nine clear, so resolver, Encoder1,
                    ' FlashDisk, SDcard, Oscilloscope, DigitalCam, Capture, Programming and
                    ' DaughterBoardAnalogOutput are all enabled.
                    SupportedFeedbacks.ResolverInput = True
                End If

                'Encoder1
                If (ManufacturerDeviceName And &H2) = 0 Then
                    SupportedFeedbacks.Encoder1Input = True
                End If

                'FlashDisk
                If (ManufacturerDeviceName And &H4) = 0 Then
                    SupportedFunctions.FlashDisk = True
                End If

                'SD Card
                If (ManufacturerDeviceName And &H8) = 0 Then
                    SupportedFunctions.SDcard = True
                End If

                'Oscilloscope
                If (ManufacturerDeviceName And &H10) = 0 Then
                    SupportedFunctions.Oscilloscope = True
                End If

                'DigitalCam
                If (ManufacturerDeviceName And &H20) = 0 Then
                    SupportedFunctions.DigitalCam = True
                End If

                'Capture
                If (ManufacturerDeviceName And &H40) = 0 Then
                    SupportedFunctions.Capture = True
                End If

                'Programming
                If (ManufacturerDeviceName And &H80) = 0 Then
                    SupportedFunctions.Programming = True
                End If

                'DaughterBoardAnalogOutput
                If (ManufacturerDeviceName And &H100) = 0 Then
                    SupportedFunctions.DaughterBoardAnalogOutput = True
                End If

                'DirectFirmwareUpdate
                If (ManufacturerDeviceName And &H200) = &H200 Then
                    ' From bit 9 upward the sense flips to active-high, so in the 0x0200 example
                    ' only DirectFirmwareUpdate is set among these. Bit 12 (0x1000) of this word
                    ' is not tested.
                    SupportedFunctions.DirectFirmwareUpdate = True
                End If

                'EncoderOutput
                If (ManufacturerDeviceName And &H400) = &H400 Then
                    SupportedFunctions.EncoderOutput = True
                End If

                'AnalogOutput
                If (ManufacturerDeviceName And &H800) = &H800 Then
                    SupportedFunctions.AnalogOutput = True
                End If

                'Template
                If (ManufacturerDeviceName And &H2000) = &H2000 Then
                    SupportedFunctions.Template = True
                End If

                'CANopenIOmodule
                If (ManufacturerDeviceName And &H4000) = &H4000 Then
                    SupportedFunctions.CANopenIOmodule = True
                End If

                'SLib
                If (ManufacturerDeviceName And &H8000) = &H8000 Then
                    SupportedFunctions.SLib = True
                End If

            Catch
            End Try
        End If

        ' All bits of sub-index 8 are active-high. This reuses ManufacturerDeviceName; if
        ' sub-index 8 is neither hex nor numeric, its flags stay False.
        ObjIndex = FindObjectInList(&H51E0, 8)     'Manufacturer product options
        If ObjIndex <> (-1) Then
            Try
                If InStr(ObjectList(ObjIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ObjIndex).DefaultValue, "0X") <> 0 Then
                    ManufacturerDeviceName = CUShort("&h" & Mid(ObjectList(ObjIndex).DefaultValue, 3))
                Else
                    If IsNumeric(ObjectList(ObjIndex).DefaultValue) Then
                        ManufacturerDeviceName = CUShort(ObjectList(ObjIndex).DefaultValue)
                    Else : Exit Try
                    End If
                End If

                'AsynchronousMotor
                If (ManufacturerDeviceName And &H2) = 2 Then
                    ' For example, 0x0412 sets AsynchronousMotor (0x2), CurrentLoopFilter (0x10)
                    ' and Encoder2Input (0x400), and leaves all other flags from this entry False.
                    SupportedFunctions.AsynchronousMotor = True
                End If

                'DCMotor
                If (ManufacturerDeviceName And &H4) = 4 Then
                    SupportedFunctions.DCMotor = True
                End If

                'CurrentLoopFilter
                If (ManufacturerDeviceName And &H10) = &H10 Then
                    SupportedFunctions.CurrentLoopFilter = True
                End If

                'Multiaxis
                If (ManufacturerDeviceName And &H8000) = &H8000 Then
                    SupportedFunctions.Multiaxis = True
                End If

                'AnalogPositionFeedback
                If (ManufacturerDeviceName And &H20) = &H20 Then
                    SupportedFeedbacks.AnalogPositionFeedback = True
                End If

                'PIDPositionRegulator
                If (ManufacturerDeviceName And &H40) = &H40 Then
                    SupportedFunctions.PIDPositionRegulator = True
                End If

                'HesOnlyFeedback
                If (ManufacturerDeviceName And &H80) = &H80 Then
                    SupportedFeedbacks.HesOnlyFeedback = True
                End If

                'AbsoluteEncoderInit
                If (ManufacturerDeviceName And &H100) = &H100 Then
                    SupportedFunctions.AbsoluteEncoderInit = True
                End If

                'UnwindRewind
                If (ManufacturerDeviceName And &H200) = &H200 Then
                    SupportedFunctions.UnwindRewind = True
                End If

                'Encoder2
                If (ManufacturerDeviceName And &H400) = &H400 Then
                    SupportedFeedbacks.Encoder2Input = True
                End If

                'SensorlessInput
                If (ManufacturerDeviceName And &H800) = &H800 Then
                    SupportedFeedbacks.SensorlessInput = True
                End If

                'TheoreticalAutotuning
                If (ManufacturerDeviceName And &H1000) = &H1000 Then
                    SupportedFunctions.TheoreticalAutotuning = True
                End If

                'Multiaxis
                If (ManufacturerDeviceName And &H8000) = &H8000 Then
                    SupportedFunctions.Multiaxis = True
                End If

            Catch
            End Try
        End If


        'Supported Modes
        ObjIndex = FindObjectInList(&H6502, 0)     'CiA402 supported drive modes
        ' The value is read as a UInt32 rather than a 16-bit word because the upper modes sit in
        ' bits 16 to 22.
        If ObjIndex <> (-1) Then
            Try
                If InStr(ObjectList(ObjIndex).DefaultValue, "0x") <> 0 Or InStr(ObjectList(ObjIndex).DefaultValue, "0X") <> 0 Then
                    CiA402SupportedDriveModes = CUInt("&h" & Mid(ObjectList(ObjIndex).DefaultValue, 3))
                Else
                    ' A non-numeric value does not leave the Try here. The local keeps its initial
                    ' 0, so every test below fails and all modes stay False.
                    If IsNumeric(ObjectList(ObjIndex).DefaultValue) Then
                        CiA402SupportedDriveModes = CUInt(ObjectList(ObjIndex).DefaultValue)
                    End If
                End If

                'ProfilePosition
                If (CiA402SupportedDriveModes And &H1) = &H1 Then
                    ' For example, 0xA1 enables ProfilePosition (0x1), Homing (0x20) and
                    ' CyclicSynchronousPosition (0x80). Bit 4 (0x10) is not tested.
                    SupportedModes.ProfilePosition = True
                End If

                'Velocity
                If (CiA402SupportedDriveModes And &H2) = &H2 Then
                    SupportedModes.Velocity = True
                End If

                'ProfileVelocity
                If (CiA402SupportedDriveModes And &H4) = &H4 Then
                    SupportedModes.ProfileVelocity = True
                End If

                'ProfileTorque
                If (CiA402SupportedDriveModes And &H8) = &H8 Then
                    SupportedModes.ProfileTorque = True
                End If

                'Homing
                If (CiA402SupportedDriveModes And &H20) = &H20 Then
                    SupportedModes.Homing = True
                End If

                'InterpolatedPosition
                If (CiA402SupportedDriveModes And &H40) = &H40 Then
                    SupportedModes.InterpolatedPosition = True
                End If

                'CyclicSynchronousPosition
                If (CiA402SupportedDriveModes And &H80) = &H80 Then
                    SupportedModes.CyclicSynchronousPosition = True
                End If

                'CyclicSynchronousVelocity
                If (CiA402SupportedDriveModes And &H100) = &H100 Then
                    SupportedModes.CyclicSynchronousVelocity = True
                End If

                'CyclicSynchronousTorque
                If (CiA402SupportedDriveModes And &H200) = &H200 Then
                    SupportedModes.CyclicSynchronousTorque = True
                End If

                'AnalogSpeed
                If (CiA402SupportedDriveModes And &H10000) = &H10000 Then
                    ' The upper modes are tested out of numeric order: bit 20 (0x100000) is
                    ' AnalogTorque and bit 21 (0x200000) is GearBox. For example, 0x00210000
                    ' enables AnalogSpeed and GearBox.
                    SupportedModes.AnalogSpeed = True
                End If

                'AnalogTorque
                If (CiA402SupportedDriveModes And &H100000) = &H100000 Then
                    SupportedModes.AnalogTorque = True
                End If

                'StepperEmulation
                If (CiA402SupportedDriveModes And &H20000) = &H20000 Then
                    SupportedModes.StepperEmulation = True
                End If

                'Sequence
                If (CiA402SupportedDriveModes And &H40000) = &H40000 Then
                    SupportedModes.Sequence = True
                End If

                'Servo
                If (CiA402SupportedDriveModes And &H80000) = &H80000 Then
                    SupportedModes.Servo = True
                End If

                'GearBox
                If (CiA402SupportedDriveModes And &H200000) = &H200000 Then
                    SupportedModes.GearBox = True
                End If

                'Cam
                If (CiA402SupportedDriveModes And &H400000) = &H400000 Then
                    SupportedModes.Cam = True
                End If

            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Finds the DRIVEPAR.TXT line whose first field is 0x5F80 and whose second field is 5. It
    ''' turns that line's value into an eight-digit hex version string and passes it to
    ''' SearchCompatibleDictionary. Every failure path returns an empty string after the message is
    ''' shown.
    ''' </summary>
    Private Function ExtractDicoPathFromDrivePar() As String
        Dim DrivePar As StreamReader
        Dim i As Integer
        Dim equalIndex, commaIndex As Integer
        Dim FileName As String
        Dim Line1 As String
        Dim ManufacturerProductNameReversed As String = ""
        Dim ManufacturerProductName As String = ""
        Dim ManufacturerSoftwareVersionReversed As String = ""
        Dim ManufacturerSoftwareVersion As String = ""
        Dim StringLength As Integer
        Dim StringData As String = ""
        Dim StringDataTemp As String = ""
        Dim PathFile As String = ""

        Line1 = ""
        PathFile = ""

        ' Extract drivepar.txt file path
        If My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\" & NodeID.ToString & "\DRIVEPAR.TXT") Then
            ' The node's own folder is preferred over its Save copy. SimulPath is joined without a
            ' separator, so it has to end with a backslash.
            FileName = SimulPath & "DriveSimul\" & NodeID.ToString & "\DRIVEPAR.TXT"
        ElseIf My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\DRIVEPAR.TXT") Then
            FileName = SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\DRIVEPAR.TXT"
        Else
            PathFile = ""
            ' Jumping to ShowResult still reports the empty path to the user before returning.
            GoTo ShowResult
        End If

        Try
            'Open DRIVEPAR.TXT
            DrivePar = My.Computer.FileSystem.OpenTextFileReader(FileName)

            'Read DRIVEPAR.TXT
            Dim found As Boolean
            found = False
            ' The loop stops on the first matching line, so Line1 and equalIndex still describe
            ' that line when its value is decoded after the loop.
            Do Until DrivePar.EndOfStream = True Or found = True

                'Get line to be parsed
                Line1 = DrivePar.ReadLine()

                'Remove comment
                If InStr(1, Line1, ";") <> 0 Then
                    i = InStr(1, Line1, ";")
                    ' A line that starts with ';' loses only that character, and the rest is still
                    ' parsed. Otherwise everything from the first ';' onward is dropped.
                    If i = 1 Then
                        Line1 = Mid(Line1, i + 1)
                    Else
                        Line1 = Mid(Line1, 1, i - 1)
                    End If
                End If

                'Retrieve Manufacturer Product Name and Manufacturer Software Version
                If InStr(1, Line1, ",") <> 0 And InStr(1, Line1, "=") <> 0 Then
                    ' Lines are read as Key,SubIndex=Value. The product name and version variables
                    ' carry over between lines and are overwritten only when their field is
                    ' 0x-prefixed or numeric.
                    commaIndex = InStr(1, Line1, ",")
                    equalIndex = InStr(1, Line1, "=")
                    ManufacturerProductNameReversed = Mid(Line1, 1, commaIndex - 1)
                    If InStr(1, ManufacturerProductNameReversed, "0x") <> 0 Then
                        ' Four hex digits are taken after the 0x. A decimal key is converted with
                        ' Hex instead, so 24448 becomes 5F80.
                        ManufacturerProductName = Mid(ManufacturerProductNameReversed, InStr(1, ManufacturerProductNameReversed, "0x") + 2, 4)
                    Else
                        If InStr(1, ManufacturerProductNameReversed, "0X") <> 0 Then
                            ManufacturerProductName = Mid(ManufacturerProductNameReversed, InStr(1, ManufacturerProductNameReversed, "0X") + 2, 4)
                        Else
                            If IsNumeric(Replace(ManufacturerProductNameReversed, " ", "")) = True Then
                                ManufacturerProductName = Hex(Mid(ManufacturerProductNameReversed, 1))
                            End If
                        End If
                    End If
                    ' The sub-index is the text between the first comma and the first '='. For
                    ' '0x5F80,0x05=...' that is '0x05', which gives '05'.
                    ManufacturerSoftwareVersionReversed = Mid(Line1, commaIndex + 1, equalIndex - (commaIndex + 1))
                    If InStr(1, ManufacturerSoftwareVersionReversed, "0x") <> 0 Then                                    'case string format is: 0x.... or 0X....
                        ManufacturerSoftwareVersion = Mid(ManufacturerSoftwareVersionReversed, InStr(1, ManufacturerSoftwareVersionReversed, "0x") + 2, 4)
                    Else
                        If InStr(1, ManufacturerSoftwareVersionReversed, "0X") <> 0 Then
                            ManufacturerSoftwareVersion = Mid(ManufacturerSoftwareVersionReversed, InStr(1, ManufacturerSoftwareVersionReversed, "0X") + 2, 4)
                        Else
                            If IsNumeric(Replace(ManufacturerSoftwareVersionReversed, " ", "")) = True Then         'otherwise string format is: No No No or Yes Yes Yes
                                ManufacturerSoftwareVersion = Hex(Mid(ManufacturerSoftwareVersionReversed, 1))
                            End If
                        End If
                    End If

                    ManufacturerProductName = UCase(ManufacturerProductName)
                    ManufacturerSoftwareVersion = UCase(ManufacturerSoftwareVersion)

                    ' Prefixing &h makes Val compare the fields as numbers, so '05' and '5' both
                    ' match. An empty field evaluates to 0 and never matches.
                    If Val("&h" & ManufacturerProductName) = Val("&h5F80") And Val("&h" & ManufacturerSoftwareVersion) = Val("&h5") Then
                        found = True
                    End If

                End If
            Loop

            'Close DRIVEPAR.TXT
            DrivePar.Close()

            ' Everything after '=' is the dictionary version. A hex value has its spaces removed
            ' and its first two characters dropped, then is left-padded with zeros to eight
            ' digits, so 0x2010203 becomes 02010203.
            If found Then
                'analyze 3rd parameter of manufacturer product name line to extract information concerning CAN dicionnary
                StringDataTemp = Mid(Line1, equalIndex + 1)
                If InStr(1, StringDataTemp, "0x") <> 0 Or InStr(1, StringDataTemp, "0X") <> 0 Then                      'case string format is: 0x....
                    StringData = Replace(StringDataTemp, " ", "")
                    StringData = Mid(StringData, 3)
                    For i = 1 To 8 - Len(StringData)
                        StringData = "0" & StringData
                    Next
                Else
                    ' A decimal value is converted with Hex and padded the same way, so 33620483
                    ' also gives 02010203. A non-numeric value such as 'No No No' becomes
                    ' 00000000. A result longer than eight digits is neither padded nor cut.
                    StringData = Replace(StringDataTemp, " ", "")
                    If IsNumeric(StringDataTemp) Then
                        StringData = StringDataTemp
                    Else                                                                                                'case string format is: No No No
                        StringData = 0
                    End If
                    StringData = Hex(StringData)
                    StringLength = Len(StringData)
                    For i = 1 To 8 - StringLength
                        StringData = "0" & StringData
                    Next
                End If
                'search for the dictionnary file compatible with the drive
                If StringData <> "" Then
                    ' SearchCompatibleDictionary decides which existing XML file, if any, fits
                    ' this version string.
                    PathFile = SearchCompatibleDictionary(StringData)
                Else
                    PathFile = ""
                End If
            Else
                PathFile = ""
            End If
        Catch
            ' Any read or conversion error closes the reader if it was opened and yields an empty
            ' path.
            If DrivePar IsNot Nothing Then DrivePar.Close()
            PathFile = ""
        End Try

ShowResult:
        ' The path is reported on every exit, including the empty-string cases.
        Dialogue.DisplayMessage("Dictionary path for NodeID_" & NodeID.ToString & ": " & PathFile)

        Return PathFile

    End Function

    ''' <summary>
    ''' Runs the same DRIVEPAR.TXT scan as ExtractDicoPathFromDrivePar, but matches sub-index 7. It
    ''' decodes that value as a bus word and returns an extension dictionary path only for the two
    ''' bus types handled below.
    ''' </summary>
    Private Function ExtractPluginDicoPathFromDrivePar() As String
        Dim DrivePar As StreamReader
        Dim Index1, Index2 As Integer
        Dim FileName As String
        Dim Line1 As String
        Dim ManufacturerProductNameReversed As String = ""
        Dim ManufacturerProductName As String = ""
        Dim ManufacturerSoftwareVersionReversed As String = ""
        Dim ManufacturerSoftwareVersion As String = ""
        Dim StringData As String = ""
        Dim StringDataTemp As String = ""
        Dim PathPluginFile As String = ""
        Dim bus As Int32
        Dim bustype As Integer

        Line1 = ""
        PathPluginFile = ""

        ' Extract drivepar.txt file path
        If My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\" & NodeID.ToString & "\DRIVEPAR.TXT") Then
            FileName = SimulPath & "DriveSimul\" & NodeID.ToString & "\DRIVEPAR.TXT"
        ElseIf My.Computer.FileSystem.FileExists(SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\DRIVEPAR.TXT") Then
            FileName = SimulPath & "DriveSimul\Save\" & NodeID.ToString & "\DRIVEPAR.TXT"
        Else
            PathPluginFile = ""
            GoTo ShowResult
        End If

        Try
            'Open DRIVEPAR.TXT
            DrivePar = My.Computer.FileSystem.OpenTextFileReader(FileName)

            'Read DRIVEPAR.TXT
            Dim found As Boolean
            found = False
            ' As in the main scan, Line1 and Index2 still hold the matching line when the loop
            ' ends, and they are used after the loop.
            Do Until DrivePar.EndOfStream = True Or found = True

                'Get line to be parsed
                Line1 = DrivePar.ReadLine()

                'Remove comment
                If InStr(1, Line1, ";") <> 0 Then
                    Index1 = InStr(1, Line1, ";")
                    If Index1 = 1 Then
                        Line1 = Mid(Line1, Index1 + 1)
                    Else
                        Line1 = Mid(Line1, 1, Index1 - 1)
                    End If
                End If

                'Retrieve Manufacturer Product Name and Manufacturer Software Version
                If InStr(1, Line1, ",") <> 0 And InStr(1, Line1, "=") <> 0 Then
                    Index1 = InStr(1, Line1, ",")
                    Index2 = InStr(1, Line1, "=")
                    ManufacturerProductNameReversed = Mid(Line1, 1, Index1 - 1)
                    If InStr(1, ManufacturerProductNameReversed, "0x") <> 0 Then
                        ManufacturerProductName = Mid(ManufacturerProductNameReversed, InStr(1, ManufacturerProductNameReversed, "0x") + 2, 4)
                    Else
                        If InStr(1, ManufacturerProductNameReversed, "0X") <> 0 Then
                            ManufacturerProductName = Mid(ManufacturerProductNameReversed, InStr(1, ManufacturerProductNameReversed, "0X") + 2, 4)
                        Else
                            If IsNumeric(Replace(ManufacturerProductNameReversed, " ", "")) = True Then
                                ManufacturerProductName = Hex(Mid(ManufacturerProductNameReversed, 1))
                            End If
                        End If
                    End If
                    ManufacturerSoftwareVersionReversed = Mid(Line1, Index1 + 1, Index2 - (Index1 + 1))
                    If InStr(1, ManufacturerSoftwareVersionReversed, "0x") <> 0 Then                                    'case string format is: 0x.... or 0X....
                        ManufacturerSoftwareVersion = Mid(ManufacturerSoftwareVersionReversed, InStr(1, ManufacturerSoftwareVersionReversed, "0x") + 2, 4)
                    Else
                        If InStr(1, ManufacturerSoftwareVersionReversed, "0X") <> 0 Then
                            ManufacturerSoftwareVersion = Mid(ManufacturerSoftwareVersionReversed, InStr(1, ManufacturerSoftwareVersionReversed, "0X") + 2, 4)
                        Else
                            If IsNumeric(Replace(ManufacturerSoftwareVersionReversed, " ", "")) = True Then         'otherwise string format is: No No No or Yes Yes Yes
                                ManufacturerSoftwareVersion = Hex(Mid(ManufacturerSoftwareVersionReversed, 1))
                            End If
                        End If
                    End If

                    ManufacturerProductName = UCase(ManufacturerProductName)
                    ManufacturerSoftwareVersion = UCase(ManufacturerSoftwareVersion)

                    If Val("&h" & ManufacturerProductName) = Val("&h5F80") And Val("&h" & ManufacturerSoftwareVersion) = Val("&h7") Then
                        found = True
                    End If

                End If
            Loop

            'Close DRIVEPAR.TXT
            DrivePar.Close()

            If found Then
                'analyze 3rd parameter of manufacturer product name line to extract informations concerning CAN dicionnary
                StringDataTemp = Mid(Line1, Index2 + 1)
                If InStr(1, StringDataTemp, "0x") <> 0 Or InStr(1, StringDataTemp, "0X") <> 0 Then                      'case string format is: 0x....
                    StringData = Replace(StringDataTemp, " ", "")
                    StringData = Mid(StringData, 3)
                    ' In the hex branch Val reads the digits after the first two characters. In
                    ' the decimal branch CInt throws on a value outside Int32, and the Catch turns
                    ' that into an empty path.
                    bus = CInt(Val("&h" & StringData))
                Else
                    StringData = Replace(StringDataTemp, " ", "")
                    If IsNumeric(StringDataTemp) Then
                        StringData = StringDataTemp
                    Else                                                                                                'case string format is: No No No
                        StringData = 0
                    End If
                    bus = CInt(StringData)
                End If

                ' A value whose low 12 bits are all zero is treated as the onboard bus and gets no
                ' extension file. Otherwise bits 12 to 15 give the type: 0 selects EtherCAT.xml,
                ' 0x1000 selects Profibus.xml, and any other type gives an empty path. For
                ' example, 0x0001 picks EtherCAT.xml, 0x1001 picks Profibus.xml, and 0x1000 picks
                ' nothing.
                If (bus And &HFFF) <> 0 Then
                    bustype = (bus And &HF000)
                    If bustype = 0 Then
                        ' The extension file is returned only if it exists in the
                        ' Dictionaries\Extension folder under AllUsersDataPath.
                        If My.Computer.FileSystem.FileExists(AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\Extension\EtherCAT.xml") Then
                            PathPluginFile = AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\Extension\EtherCAT.xml"
                        Else
                            PathPluginFile = ""
                        End If
                    ElseIf bustype = (1 << 12) Then                                                                     'profibus
                        If My.Computer.FileSystem.FileExists(AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\Extension\Profibus.xml") Then
                            PathPluginFile = AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\Extension\Profibus.xml"
                        Else
                            PathPluginFile = ""
                        End If
                    Else
                        PathPluginFile = ""
                    End If
                Else                                                                                                    ' Onboard Bus
                    PathPluginFile = ""
                End If

            Else
                PathPluginFile = ""
            End If
        Catch
            If DrivePar IsNot Nothing Then DrivePar.Close()
            PathPluginFile = ""
        End Try

ShowResult:
        Dialogue.DisplayMessage("Additional dictionary path for NodeID_" & NodeID.ToString & ": " & PathPluginFile)

        Return PathPluginFile

    End Function

    ''' <summary>
    ''' Maps an eight-digit hex version string to an existing dictionary XML under AllUsersDataPath.
    ''' The first four digits form the series. Series 0x0200, or any series up to 0x0102, needs an
    ''' exact file match. Otherwise the search walks the trailing revision digits downward and
    ''' returns the first existing file at or below the requested revision.
    ''' </summary>
    Private Function SearchCompatibleDictionary(ByVal DictionnaryVersion As String) As String
        On Error GoTo handler
        Dim FileExt, PathFile, FileName As String
        Dim Version_Int, Version_Fin, Version_Deb As Integer
        Dim Serie As String = ""
        Dim Ver As String
        Dim SecRev As String

        Serie = Mid(DictionnaryVersion, 1, 4)

        Version_Deb = Convert.ToInt32(Serie, 16)

        ' Ver is the second byte of the series; the value 80 switches to a search that keeps
        ' digits 5 and 6 fixed.
        Ver = Mid(DictionnaryVersion, 3, 2)

        ' Example: 01020304 has series 0x0102 = 258, so only 0x01020304.xml is accepted, and its
        ' absence gives an empty string.
        If Version_Deb = 512 Or Version_Deb <= 258 Then
            SearchCompatibleDictionary = ""
            If My.Computer.FileSystem.FileExists(GlobalDeclarations.AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\0x" & DictionnaryVersion & ".xml") Then
                SearchCompatibleDictionary = GlobalDeclarations.AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\0x" & DictionnaryVersion & ".xml"
            End If
            Exit Function

        Else
            If Ver = "80" Then
                SearchCompatibleDictionary = ""
                ' For 02800305 the series is 0x0280, SecRev is 03 and the last byte 05 counts
                ' down: 0x02800305.xml, then 0x02800304.xml, and so on to 0x02800300.xml.
                SecRev = Mid(DictionnaryVersion, 5, 2)

                Version_Fin = Convert.ToInt32(Mid(DictionnaryVersion, 7, 2), 16)
                For Version_Int = Version_Fin To 0 Step -1
                    If Version_Int < 0 Then
                        SearchCompatibleDictionary = ""
                        Exit Function
                    End If

                    ' Hex gives a single digit for values below 16, so StrDup pads it to two.
                    FileExt = Hex(Version_Int)
                    PathFile = "0x" & Serie & SecRev & StrDup(2 - Len(FileExt), "0") & FileExt & ".xml"
                    If My.Computer.FileSystem.FileExists(GlobalDeclarations.AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\" & PathFile) Then
                        SearchCompatibleDictionary = GlobalDeclarations.AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\" & PathFile
                        Exit Function
                    End If
                Next
            Else
                ' Here all of the low 16 bits are the revision. For 02010203 the search tries
                ' 0x02010203.xml, then 0x02010202.xml, down to 0x02010000.xml, each revision
                ' padded to four hex digits.
                Version_Fin = Convert.ToInt32(Mid(DictionnaryVersion, 5, 4), 16)
                For Version_Int = Version_Fin To 0 Step -1
                    If Version_Int < 0 Then
                        SearchCompatibleDictionary = ""
                        Exit Function
                    End If

                    FileExt = StrDup(4 - Len(Hex(Version_Int)), "0") & Hex(Version_Int)
                    PathFile = "0x" & Serie & FileExt & ".xml"

                    If My.Computer.FileSystem.FileExists(GlobalDeclarations.AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\" & PathFile) Then
                        SearchCompatibleDictionary = GlobalDeclarations.AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries\" & PathFile
                        Exit Function
                    End If
                Next
            End If
        End If


        ' Reached when no candidate file exists for any revision in the walk.
        SearchCompatibleDictionary = ""
        Exit Function

' Reached on any runtime error, such as non-hex characters in the version string, and returns an
' empty path.
handler:
        SearchCompatibleDictionary = ""
        Exit Function
    End Function

End Class
