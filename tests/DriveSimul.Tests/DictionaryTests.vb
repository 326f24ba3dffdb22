Imports System.Text
Imports Xunit

' The drive's jobs on the dictionary of stubs/Installer/Dictionaries, after DRIVEPAR.TXT and "load".
' Expected results come from DriveProcedures.Procedure fed with the inputs read back from the drive.
<Collection("Simulator")>
Public Class DictionaryTests

    <Fact>
    Public Sub LoadGivesTheDictionaryWithTheFileValues()
        ' Each test uses its own node (10 to 20) on the one simulator that the collection shares.
        LoadDrive(10)
        Assert.Equal(&H20192L, ReadNumber(10, &H1000, 0))
        ' SerialDrive also reads 2300:01 back, as the drive's line speed.
        Assert.Equal(57600L, ReadNumber(10, &H2300, 1))
        Assert.Equal("DriveSimul axis", Encoding.ASCII.GetString(Read(10, &H1008, 0)))
        ' The oscilloscope's objects close the file, so every entry before them was read.
        Assert.Equal(0L, ReadNumber(10, &H5829, 0))
    End Sub

    <Fact>
    Public Sub LoadAgainRewritesDrivePar()
        LoadDrive(17)
        LoadDrive(17)
    End Sub

    <Fact>
    Public Sub CommaInAStringValueLeavesTheNextLinesRead()
        Assert.Equal(0UI, Write(18, &H5F40, 0, Text("DRIVEPAR.TXT")))
        ' A comma is put inside the 1008 text, and 2300:01 is then checked to show that the lines
        ' after it were still read.
        Assert.Equal(0UI, Write(18, &H5F49, 0, Text(IO.File.ReadAllText(IO.Path.Combine(SimulatorFixture.Installed, "DRIVEPAR.TXT")).Replace("DriveSimul axis", "DriveSimul, axis 1"))))
        Assert.Equal(0UI, Write(18, &H1011, 1, Text("load")))
        Assert.Equal("DriveSimul, axis 1", Encoding.ASCII.GetString(Read(18, &H1008, 0)))
        Assert.Equal(57600L, ReadNumber(18, &H2300, 1))
    End Sub

    <Fact>
    Public Sub LineWithoutNumericKeysTouchesNoObject()
        ' Adds a line whose keys are not numbers right after the 340F entry; after "save", the
        ' line must still be in the file read back from 5F48.
        Dim DrivePar As String = IO.File.ReadAllText(IO.Path.Combine(SimulatorFixture.Installed, "DRIVEPAR.TXT")).Replace("0x340F,0x00=50", "0x340F,0x00=50" & vbCrLf & "Motor,Name=BLM 40")
        Assert.Equal(0UI, Write(19, &H5F40, 0, Text("DRIVEPAR.TXT")))
        Assert.Equal(0UI, Write(19, &H5F49, 0, Text(DrivePar)))
        Assert.Equal(0UI, Write(19, &H1011, 1, Text("load")))
        Assert.Equal(50L, ReadNumber(19, &H340F, 0))
        Assert.Equal(0UI, Write(19, &H1010, 1, Text("save")))
        Assert.Contains("Motor,Name=BLM 40", Encoding.ASCII.GetString(Read(19, &H5F48, 0)))
    End Sub

    <Fact>
    Public Sub Calc3411GivesTheCurrentLoopGains()
        LoadDrive(11)
        Dim KP_Q, KI_Q, KP_D, KI_D, Filter As UShort
        ' 51E0:08 bit 4 (current loop filter) is set in the dictionary.
        Call New DriveProcedures.Procedure().Proc_3411_0(True, ReadNumber(11, &H6510, 4), ReadNumber(11, &H340F, 0), ReadNumber(11, &H341C, 1), ReadNumber(11, &H6510, 1), KP_Q, KI_Q, KP_D, KI_D, Filter)
        Assert.Equal(0UI, Write(11, &H3411, 0, Text("calc")))
        ' CLng on the first element makes the whole array Long, so the UShort results compare
        ' element by element with ReadNumber's Long values.
        Assert.Equal({CLng(KP_Q), KI_Q, KP_D, KI_D, Filter}, {ReadNumber(11, &H60F6, 2), ReadNumber(11, &H60F6, 3), ReadNumber(11, &H60F6, 4), ReadNumber(11, &H60F6, 5), ReadNumber(11, &H341C, 2)})
        ' Fixes the filter value for this dictionary, so a change made to both the drive and the
        ' procedure is still caught.
        Assert.Equal(1300L, ReadNumber(11, &H341C, 2))
    End Sub

    <Fact>
    Public Sub Calc3412GivesTheCurrentLimit()
        LoadDrive(12)
        Dim Rated As UInteger, Max As UShort
        Call New DriveProcedures.Procedure().Proc_3412_0(ReadNumber(12, &H6410, 10), ReadNumber(12, &H6410, 9), ReadNumber(12, &H6510, 1), ReadNumber(12, &H6510, 2), Rated, Max)
        Assert.Equal(0UI, Write(12, &H3412, 0, Text("calc")))
        Assert.Equal(CLng(Max), ReadNumber(12, &H6058, 0))
        ' The same check, fixing the current limit at 2000 for this dictionary.
        Assert.Equal(2000L, ReadNumber(12, &H6058, 0))
    End Sub

    <Fact>
    Public Sub Atun3426GivesTheAutotuningGains()
        LoadDrive(13)
        Dim Bw As UShort = ReadNumber(13, &H3425, 1), Ft As UShort = ReadNumber(13, &H3425, 2), Sms As UShort = ReadNumber(13, &H3425, 3), Plr As UShort = ReadNumber(13, &H3425, 4)
        Dim Kpp, Kdp, Kav, Kbv, Kpv, Kiv, Kcv, Kdv, Fci1, Fci2, Fci3, SpeedFilter, Kjv, Kivf, Kdvf, ErrFilt As UShort
        Call New DriveProcedures.Procedure().Proc_3426_0(0, False, False, ReadNumber(13, &H6061, 0), ReadNumber(13, &H6510, 1), ReadNumber(13, &H6410, 11), ReadNumber(13, &H6410, 12), 0,
                                                        Bw, Ft, Sms, Plr, Kpp, Kdp, Kav, Kbv, Kpv, Kiv, Kcv, Kdv, Fci1, Fci2, Fci3, SpeedFilter, Kjv, Kivf, Kdvf, ErrFilt)
        Assert.Equal(0UI, Write(13, &H3426, 0, Text("atun")))
        ' After "atun", 3426:00 is expected to read back 5, followed by the gains in the order the
        ' procedure returns them.
        Assert.Equal({5L, Kpp, Kdp, Kav, Kpv, Kiv, Fci1, Fci3, SpeedFilter, Kjv},
                     {ReadNumber(13, &H3426, 0), ReadNumber(13, &H60FB, 2), ReadNumber(13, &H60FB, 3), ReadNumber(13, &H60FB, 4), ReadNumber(13, &H60F9, 2),
                      ReadNumber(13, &H60F9, 3), ReadNumber(13, &H30F9, 1), ReadNumber(13, &H30F9, 3), ReadNumber(13, &H30FA, 0), ReadNumber(13, &H60F9, 8)})
    End Sub

    <Fact>
    Public Sub SaveRewritesDriveParAndShowsBusyUntilDone()
        LoadDrive(14)
        ' 60 is 0x3C, the form in which the saved file must show 340F.
        Assert.Equal(0UI, Write(14, &H340F, 0, {60, 0}))
        Dim Started As Date = Now
        Assert.Equal(0UI, Write(14, &H1010, 1, Text("save")))
        Dim Busy As Boolean
        ' Leaves the loop only after bit 15 of 6041 has been seen set and then clear, so a drive
        ' that never shows busy runs into the 1.7 s assertion.
        Do Until (ReadNumber(14, &H6041, 0) And &H8000) = 0 AndAlso Busy
            Busy = Busy OrElse (ReadNumber(14, &H6041, 0) And &H8000) <> 0
            Assert.True((Now - Started).TotalSeconds < 1.7, "6041 busy for longer than the 1 s asked")
            Threading.Thread.Sleep(20)
        Loop
        ' The name is written to 5F40 again before 5F48 is read, so the read returns DRIVEPAR.TXT.
        Assert.Equal(0UI, Write(14, &H5F40, 0, Text("DRIVEPAR.TXT")))
        Dim DrivePar As String = Encoding.ASCII.GetString(Read(14, &H5F48, 0))
        Assert.Contains("0x340F,0x00=0x3C", DrivePar)
        Assert.Contains("0x5F80,0x05=0x01020100", DrivePar)
    End Sub

    <Fact>
    Public Sub FailingProcedureAnswersAnAbort()
        LoadDrive(15)
        ' Unknown signatures: the procedures return False.
        Assert.Equal(&H6040043UI, Write(15, &H3426, 0, Text("zzzz")))
        Assert.Equal(&H6040043UI, Write(15, &H1011, 1, Text("xxxx")))
        Assert.Equal(&H6040043UI, Write(15, &H1010, 1, Text("evas")))
    End Sub

    <Fact>
    Public Sub ShortWriteToPolePairsOrPhaseMultiplierAborts()
        LoadDrive(20)
        ' One byte to 6410:06 and two bytes to 6410:07 must both abort.
        Assert.Equal(&H6040043UI, Write(20, &H6410, 6, {3}))
        Assert.Equal(&H6040043UI, Write(20, &H6410, 7, {1, 0}))
    End Sub

    <Fact>
    Public Sub ScopeBufferHoldsTheMappedObjectsValue()
        LoadDrive(16)
        Dim Abort As UInteger
        ' 5802:01 maps nothing yet: its buffer is refused.
        Assert.Null(Read(16, &H5803, 1, Abort))
        Assert.Equal(&H6040043UI, Abort)
        Assert.Equal(0UI, Write(16, &H6510, 1, BitConverter.GetBytes(12345)))
        ' In the CANopen mapping layout (index, subindex, bit length), this entry maps 6510:01
        ' with 32 bits, the object just set to 12345.
        Assert.Equal(0UI, Write(16, &H5802, 1, BitConverter.GetBytes(&H65100120)))
        Dim Buffer() As Byte = Read(16, &H5803, 1)
        ' 4 bytes for each sample, and 5801:02 samples.
        Assert.Equal(4 * ReadNumber(16, &H5801, 2), Buffer.Length)
        Assert.All(Enumerable.Range(0, Buffer.Length \ 4), Sub(K) Assert.Equal(12345, BitConverter.ToInt32(Buffer, 4 * K)))
    End Sub

End Class
