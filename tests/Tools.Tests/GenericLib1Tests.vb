Imports System.IO
Imports GenericLib1
Imports Xunit

''' <summary>
''' Each test writes its input to a new temporary file and passes the path to a Lib1 reader. The
''' reader reports through its return value and through Err and ErrStr, which are passed by
''' reference.
''' </summary>
Public Class GenericLib1Tests

    ''' <summary>
    ''' GetTempFileName creates an empty file with a unique name, and WriteAllLines then fills it.
    ''' The files are left in the temp folder.
    ''' </summary>
    Private Function WriteFile(ByVal ParamArray Lines() As String) As String
        Dim Path As String = IO.Path.GetTempFileName()
        File.WriteAllLines(Path, Lines)
        Return Path
    End Function

    <Fact>
    Public Sub KeywordReaders_TakeValuesByPrefix_AndRefuseBadLines()
        Dim Reader As New Lib1, Err As Boolean, ErrStr As String = ""
        Dim Values As New List(Of UInt32)
        ' "Speed" also matches "SpeedMax", so both values come back in file order: 0x1A gives 26,
        ' then 300. The ";" comment line is skipped.
        Assert.True(Reader.ReadTXTkeyword_retValues("Speed", Values, WriteFile("; comment", "Speed=0x1A", "SpeedMax=300"), Err, ErrStr))
        Assert.Equal(New UInt32() {26, 300}, Values.ToArray())
        Dim Texts As New List(Of String)
        ' The "//" comment form is skipped like ";".
        Dim Path As String = WriteFile("// comment", "Speed=0x1A", "Name=""Drive A-1""")
        Assert.True(Reader.ReadTXTkeyword_retStrings("Name", Texts, Path, Err, ErrStr))
        ' The quotes around the value are removed.
        Assert.Equal("Drive A-1", Texts(0))
        Assert.False(Err)

        ' A quoted value may not hold "=": the line is refused, not cut at the "=".
        Path = WriteFile("Name=""a=b""")
        Assert.False(Reader.ReadTXTkeyword_retStrings("Name", Texts, Path, Err, ErrStr))
        Assert.True(Err)
        ' Uppercase 0X is refused.
        Err = False
        Assert.False(Reader.ReadTXTkeyword_retValues("Speed", Values, WriteFile("Speed=0X1A"), Err, ErrStr))
        Assert.True(Err)
    End Sub

    <Fact>
    Public Sub BlockReaders_FillOneListPerKeyword_OrderedReaderStopsAfterLast()
        Dim Reader As New Lib1, Err As Boolean, ErrStr As String = ""
        Dim Keys As New List(Of String) From {"A", "B"}
        Dim Lists(1) As List(Of UInt32)
        Lists(0) = New List(Of UInt32) : Lists(1) = New List(Of UInt32)
        Dim Path As String = WriteFile("A=1", "B=2", "C=3")
        Assert.True(Reader.ReadBlockTXTkeywords_retValues(Keys, Lists, Path, Err, ErrStr))
        ' Each list follows the index of its keyword in Keys, so B goes into Lists(1).
        Assert.Equal(2UI, Lists(1)(0))
        ' A line after the last expected keyword no longer fails the ordered read.
        Assert.True(Reader.ReadBlockTXT_Order_keywords_retValue(Keys, Lists, WriteFile("B=9", "A=1", "B=2", "C=3"), Err, ErrStr, True))
        Assert.False(Err)
        Assert.Equal(New UInt32() {1}, Lists(0).ToArray())
        Assert.Equal(New UInt32() {2}, Lists(1).ToArray())
    End Sub

    <Fact>
    Public Sub ObjectFiles_ReadIndexSubIndexData_AndTestObjects()
        Dim Reader As New Lib1, Err As Boolean, ErrStr As String = ""
        Dim Objects As New Lib1.ObjectFile
        ' The index can be hex or decimal (4096). "0x06" has two hex digits and is read as
        ' Unsigned8.
        Reader.ReadDriveObjectFileBis2(WriteFile("; header", "0x6060,0=0x06", "4096,1=0x12345678"), Objects, Err, ErrStr)
        Assert.False(Err)
        Assert.Equal(2, Objects.ListObject.Count)
        Assert.Equal(&H6060US, Objects.ListObject(0).Index)
        Assert.Equal(Lib1.DataTypes.Unsigned8, Objects.ListObject(0).Size)
        Assert.Equal(&H12345678UI, Objects.ListObject(1).Data)

        Dim Tests As New Lib1.TestObjectFile
        ' A test-object line uses "?" to split index and subindex, wait time in ms, and data.
        Reader.ReadDriveObject_TestObjectFileBis2(WriteFile("0x6040,0?1000?0x000F"), Tests, Err, ErrStr)
        Assert.False(Err)
        Assert.Equal(1000UI, Tests.ListObject(0).WaitTime_ms)
        Assert.True(Tests.ListObject(0).IsTestObject)

        ' A data value of 3 hex digits has no size and fails the read.
        Reader.ReadDriveObjectFileBis2(WriteFile("0x6060,0=0x123"), Objects, Err, ErrStr)
        Assert.True(Err)
    End Sub

End Class
