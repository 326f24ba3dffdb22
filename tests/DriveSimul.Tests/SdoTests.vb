Imports Xunit

' Each test talks to its own node, so each starts with a fresh drive.
<Collection("Simulator")>
Public Class SdoTests

    <Fact>
    Public Sub ExpeditedDownloadThenUpload()
        Assert.Equal(0UI, Write(1, &H5F40, 0, Text("A.BI")))
        Assert.Equal(New Byte() {&H43, &H40, &H5F, 0, &H41, &H2E, &H42, &H49}, Exchange(1, &H40, &H40, &H5F, 0, 0, 0, 0, 0))
    End Sub

    <Fact>
    Public Sub SegmentedDownloadThenUpload()
        Assert.Equal(0UI, Write(2, &H5F40, 0, Text("DRIVEPAR.TXT")))
        Assert.Equal(New Byte() {&H41, &H40, &H5F, 0, 12, 0, 0, 0}, Exchange(2, &H40, &H40, &H5F, 0, 0, 0, 0, 0))
        Assert.Equal(New Byte() {0, &H44, &H52, &H49, &H56, &H45, &H50, &H41}, Exchange(2, &H60, 0, 0, 0, 0, 0, 0, 0))
        Assert.Equal(New Byte() {&H15, &H52, &H2E, &H54, &H58, &H54, 0, 0}, Exchange(2, &H70, 0, 0, 0, 0, 0, 0, 0))
        ' A toggle bit that does not alternate is refused.
        Exchange(2, &H40, &H40, &H5F, 0, 0, 0, 0, 0)
        Assert.Equal(&H5030000UI, BitConverter.ToUInt32(Exchange(2, &H70, 0, 0, 0, 0, 0, 0, 0), 4))
    End Sub

    <Fact>
    Public Sub AbortAndBlockRequestsAreRefused()
        ' A client abort (0x80) inside a segmented download is no segment, a block download (0xC0) no upload.
        Assert.Equal(&H60, Exchange(5, &H21, &H40, &H5F, 0, 12, 0, 0, 0)(0))
        Assert.Equal(&H5040001UI, BitConverter.ToUInt32(Exchange(5, &H80, &H40, &H5F, 0, 0, 0, 4, 5), 4))
        Assert.Equal(&H5040001UI, BitConverter.ToUInt32(Exchange(5, &HC0, &H40, &H5F, 0, 0, 0, 0, 0), 4))
    End Sub

    <Fact>
    Public Sub MissingObjectAborts()
        ' Before a dictionary is loaded only the file objects and 1011:01 exist.
        Assert.Equal(New Byte() {&H80, 0, &H10, 0, 0, 0, 2, 6}, Exchange(3, &H40, 0, &H10, 0, 0, 0, 0, 0))
        Assert.Equal(&H6020000UI, Write(3, &H6060, 0, {6}))
        ' 5F49 is write-only, 5F48 read-only.
        Dim Abort As UInteger
        Read(3, &H5F49, 0, Abort)
        Assert.Equal(&H6010001UI, Abort)
        Assert.Equal(&H6010002UI, Write(3, &H5F48, 0, {1}))
    End Sub

    <Fact>
    Public Sub FileObjectsWriteAndReadBack()
        Dim Content() As Byte = Text("0x6060,0x00=6" & vbCrLf & "0x6510,0x01=10000" & vbCrLf)
        Assert.Equal(0UI, Write(4, &H5F40, 0, Text("USER_PAR.TXT")))
        Assert.Equal(0UI, Write(4, &H5F49, 0, Content))
        Assert.Equal(Content, Read(4, &H5F48, 0))
        ' A name outside the node's folder is refused, and a missing file cannot be read.
        Assert.Equal(0UI, Write(4, &H5F40, 0, Text("..\1\X.TXT")))
        Assert.Equal(&H6040043UI, Write(4, &H5F49, 0, Content))
        Assert.Equal(0UI, Write(4, &H5F40, 0, Text("NONE.TXT")))
        Dim Abort As UInteger
        Assert.Null(Read(4, &H5F48, 0, Abort))
        Assert.Equal(&H6040043UI, Abort)
    End Sub

End Class
