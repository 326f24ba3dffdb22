'Communication control variables
Public Structure CommConfig
    ''' <summary>
    ''' Same three values and types that ScriptCalls passes to ReadCommConfiguration and logs
    ''' afterwards.
    ''' </summary>
    Dim PeripheralType As SByte
    Dim PeripheralInfos As String
    Dim PeripheralState As SByte
End Structure

Public Enum DataTypes As Integer
    Integer8 = 2
    Integer16 = 3
    Integer32 = 4
    Unsigned8 = &H5
    Unsigned16 = &H6
    Unsigned32 = &H7
    VisibleString = &H9
    OctetString = &HA
End Enum
