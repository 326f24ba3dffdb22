' Stands in for the drive's scope sampling, which a simulated drive does not have: 5803:01-04 answer BufferLen (5801:02)
' samples of the current value of the object mapped in 5802:01-04. No trigger, pretrigger or time base: the simulated
' values don't move, so a capture shows each signal as a flat trace.
Partial Public Class Drive

    ''' <summary>
    ''' Reads another object as the master would (its procedure included): its bytes in BufferToRead. A refused read
    ''' leaves no abort of its own, so the one sent names the object first asked for.
    ''' </summary>
    Private Function ReadOtherObject(ByVal Index As UInt16, ByVal SubIndex As Byte) As Boolean
        Dim AskedIndex As UInt16 = SDOIndex, AskedSubIndex As Byte = SDOSubIndex
        SDOIndex = Index
        SDOSubIndex = SubIndex
        ReadOtherObject = ReadObjectValue()
        SDOIndex = AskedIndex
        SDOSubIndex = AskedSubIndex
        If Not ReadOtherObject Then SDOclient(0) = 0
    End Function

    ''' <summary>
    ''' 5803:0n, scope buffer of channel n: BufferLen samples of 4 bytes, little-endian, each the value of the object
    ''' that 5802:0n maps (index &lt;&lt; 16 Or sub-index &lt;&lt; 8 Or bits). A mapping of 0, or of an object the drive
    ''' lacks, is refused.
    ''' </summary>
    Private Function DriveFct_5803(ByVal Reading As Boolean) As Boolean
        Dim Mapping As UInt32, Samples As Integer, Sample(3) As Byte

        If Not Reading Then Return False
        If Not ReadOtherObject(&H5802US, SDOSubIndex) Then Return False
        Mapping = BitConverter.ToUInt32(BufferToRead, 0)
        If Not ReadOtherObject(&H5801US, 2) Then Return False
        Samples = BitConverter.ToUInt16(BufferToRead, 0)
        If Not ReadOtherObject(CUShort(Mapping >> 16), CByte((Mapping >> 8) And &HFF)) Then Return False
        Array.Copy(BufferToRead, Sample, Math.Min(4, NbrBytesToRead))

        NbrBytesToRead = 4 * Samples
        ReDim BufferToRead(NbrBytesToRead - 1)
        For K As Integer = 0 To Samples - 1
            Array.Copy(Sample, 0, BufferToRead, 4 * K, 4)
        Next
        Return True
    End Function

End Class
