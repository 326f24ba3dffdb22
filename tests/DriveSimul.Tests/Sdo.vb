Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Opens the simulator once, as 004 Simulator_Connect does, with Common AppData on a scratch folder
''' that holds the dictionaries of stubs/Installer/Dictionaries, as the installer lays them down.
''' </summary>
Public Class SimulatorFixture
    Implements IDisposable
    ''' <summary>
    ''' The dictionaries laid next to the test binaries; the constructor copies them into the
    ''' scratch data folder.
    ''' </summary>
    Public Shared ReadOnly Installed As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dictionaries")

    Public Sub New()
        Dim Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        ' Overwrite is on, so a rerun replaces the previous copy.
        My.Computer.FileSystem.CopyDirectory(Installed, Path.Combine(Data, "DriveStudio", "DriveServer", "Dictionaries"), True)
        ' Common AppData points at the scratch folder, which now holds the dictionaries under
        ' DriveStudio\DriveServer\Dictionaries, the path SerialDrive reads DRIVEPAR.TXT from.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").SetValue("Common AppData", Data)
        Simul.Open()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Simul.Close()
    End Sub
End Class

''' <summary>
''' xUnit creates one SimulatorFixture for all classes in the "Simulator" collection and disposes it
''' after the last of their tests.
''' </summary>
<CollectionDefinition("Simulator")>
Public Class SimulatorCollection
    Implements ICollectionFixture(Of SimulatorFixture)
End Class

''' <summary>SDO frames as 004 Send_SIMULATOR_SDO builds them: request on 0x600 + node, reply on 0x580 + node.</summary>
Public Module Sdo
    ''' <summary>
    ''' One simulator shared by every test in the collection.
    ''' </summary>
    Public ReadOnly Simul As New DriveSimul.Commands

    Public Function Exchange(ByVal Node As Byte, ByVal ParamArray Frame() As Byte) As Byte()
        Dim Reply(7) As Byte
        Simul.SendMessage(&H600UI + Node, Frame)
        Simul.ReadMessage(&H580UI + Node, Reply)
        ' The caller gets its own copy of the reply.
        Return CType(Reply.Clone(), Byte())
    End Function

    ''' <summary>Expedited up to 4 bytes, segmented above. Returns 0, the abort code, or &amp;HFFFFFFFF for a reply that is neither.</summary>
    Public Function Write(ByVal Node As Byte, ByVal Index As UShort, ByVal SubIndex As Byte, ByVal Data() As Byte) As UInteger
        Dim Reply() As Byte
        If Data.Length <= 4 Then
            Dim Frame(7) As Byte
            ' For example, 2 bytes give 0x23 Or (2 << 2) = 0x2B: the count of unused bytes goes in
            ' bits 2 and 3.
            Frame(0) = &H23 Or ((4 - Data.Length) << 2) : Frame(1) = Index And &HFF : Frame(2) = Index >> 8 : Frame(3) = SubIndex
            Array.Copy(Data, 0, Frame, 4, Data.Length)
            Reply = Exchange(Node, Frame)
        Else
            ' The size is sent least significant byte first, across three bytes, with the fourth
            ' byte 0.
            Reply = Exchange(Node, &H21, Index And &HFF, Index >> 8, SubIndex, Data.Length And &HFF, (Data.Length >> 8) And &HFF, Data.Length >> 16, 0)
            Dim Pos, Toggle As Integer
            ' Stops as soon as the drive aborts, leaving the remaining segments unsent.
            Do While Reply(0) <> &H80 AndAlso Pos < Data.Length
                Dim Size As Integer = Math.Min(7, Data.Length - Pos)
                Dim Frame(7) As Byte
                ' For 12 bytes, the first segment carries 7 with header 0x00; the second carries
                ' 5, with toggle 1, 2 unused and the last-segment bit set: 0x10 Or 0x04 Or 1 =
                ' 0x15.
                Frame(0) = (Toggle << 4) Or ((7 - Size) << 1) Or If(Pos + Size = Data.Length, 1, 0)
                Array.Copy(Data, Pos, Frame, 1, Size)
                Reply = Exchange(Node, Frame)
                Pos += Size : Toggle = 1 - Toggle
            Loop
        End If
        ' The abort code sits in bytes 4 to 7, little-endian.
        If Reply(0) = &H80 Then Return BitConverter.ToUInt32(Reply, 4)
        ' 0x60 confirms the single or initiating frame, and 0x20 and 0x30 confirm a segment with
        ' toggle 0 or 1; any other reply gives UInteger.MaxValue.
        Return If(Reply(0) = &H60 OrElse Reply(0) = &H20 OrElse Reply(0) = &H30, 0UI, UInteger.MaxValue)
    End Function

    ''' <summary>Expedited or segmented upload. Returns the bytes, or Nothing with Abort set.</summary>
    Public Function Read(ByVal Node As Byte, ByVal Index As UShort, ByVal SubIndex As Byte, Optional ByRef Abort As UInteger = 0) As Byte()
        Dim Reply() As Byte = Exchange(Node, &H40, Index And &HFF, Index >> 8, SubIndex, 0, 0, 0, 0)
        Dim Data As New List(Of Byte)
        Abort = 0
        If Reply(0) = &H80 Then Abort = BitConverter.ToUInt32(Reply, 4) : Return Nothing
        ' Bits 0 and 1 both set mean an expedited reply with its size: 0x4B has 2 unused bytes, so
        ' 2 bytes are returned.
        If (Reply(0) And &H3) = &H3 Then Return Reply.Skip(4).Take(4 - ((Reply(0) >> 2) And 3)).ToArray()
        Dim Toggle As Integer
        Do
            ' Each segment request is 0x60 with the toggle in bit 4, alternating from 0.
            Reply = Exchange(Node, &H60 Or (Toggle << 4), 0, 0, 0, 0, 0, 0, 0)
            If Reply(0) = &H80 Then Abort = BitConverter.ToUInt32(Reply, 4) : Return Nothing
            ' Each segment gives 7 bytes minus the unused count held in bits 1 to 3.
            Data.AddRange(Reply.Skip(1).Take(7 - ((Reply(0) >> 1) And 7)))
            Toggle = 1 - Toggle
        Loop Until (Reply(0) And 1) = 1
        Return Data.ToArray()
    End Function

    Public Function ReadNumber(ByVal Node As Byte, ByVal Index As UShort, ByVal SubIndex As Byte) As Long
        Dim Value As Long
        Dim Bytes() As Byte = Read(Node, Index, SubIndex)
        ' Little-endian: the bytes 00 E1 00 00 give 0xE100, which is 57600.
        For i As Integer = Bytes.Length - 1 To 0 Step -1
            Value = (Value << 8) Or Bytes(i)
        Next
        Return Value
    End Function

    Public Function Text(ByVal Value As String) As Byte()
        Return Encoding.ASCII.GetBytes(Value)
    End Function

    ''' <summary>Sends DRIVEPAR.TXT (5F40 = name, 5F49 = content) and writes "load" to 1011:01.</summary>
    Public Sub LoadDrive(ByVal Node As Byte)
        ' Each of the three writes must answer 0, or the calling test fails here.
        Assert.Equal(0UI, Write(Node, &H5F40, 0, Text("DRIVEPAR.TXT")))
        Assert.Equal(0UI, Write(Node, &H5F49, 0, File.ReadAllBytes(Path.Combine(SimulatorFixture.Installed, "DRIVEPAR.TXT"))))
        Assert.Equal(0UI, Write(Node, &H1011, 1, Text("load")))
    End Sub
End Module
