' Stands in for the Ixxat.Vci3.Bal.Can namespace of the IXXAT VCI3 .NET API (vcinet2.dll): CAN channel, reader, writer, control and frames.
Imports System.Threading

Namespace Bal.Can

    Public Enum CanMsgFrameType As Byte
        Data = 0
        Info = 1
        [Error] = 2
        Status = 3
        WakeUp = 4
        TimeOverrun = 5
        TimeReset = 6
    End Enum

    Public Enum CanMsgError As Byte
        Stuff = 1
        Form = 2
        Acknowledge = 3
        Bit = 4
        Crc = 6
        Other = 7
    End Enum

    <Flags>
    Public Enum CanOperatingModes As Byte
        Standard = 1
        Extended = 2
        ErrFrame = 4
    End Enum

    Public Enum CanFilter As Byte
        Std = 1
    End Enum

    Public Structure CanBitrate
        Public ReadOnly KBit As Integer

        Private Sub New(ByVal KBit As Integer)
            Me.KBit = KBit
        End Sub

        Public Shared ReadOnly Property Cia125KBit As New CanBitrate(125)
        Public Shared ReadOnly Property Cia250KBit As New CanBitrate(250)
        Public Shared ReadOnly Property Cia500KBit As New CanBitrate(500)
        Public Shared ReadOnly Property Cia1000KBit As New CanBitrate(1000)
    End Structure

    Public Structure CanMessage
        Public TimeStamp As UInteger
        Public Identifier As UInteger
        Public FrameType As CanMsgFrameType
        Public DataLength As Byte
        Public SelfReceptionRequest As Boolean
        Public RemoteTransmissionRequest As Boolean
        Private mData As Byte()

        ' The 8 data bytes, created on the first write so that a default structure can be filled.
        Public Property Data(ByVal Index As Integer) As Byte
            Get
                If mData Is Nothing Then Return 0
                Return mData(Index)
            End Get
            Set(ByVal Value As Byte)
                If mData Is Nothing Then mData = New Byte(7) {}
                mData(Index) = Value
            End Set
        End Property

        Friend Function Copy() As CanMessage
            Dim Result = Me
            If mData IsNot Nothing Then Result.mData = CType(mData.Clone(), Byte())
            Return Result
        End Function
    End Structure

    Public Interface ICanChannel
        Inherits IDisposable
        Sub Initialize(ByVal receiveFifoSize As UShort, ByVal transmitFifoSize As UShort, ByVal exclusive As Boolean)
        Function GetMessageReader() As ICanMessageReader
        Function GetMessageWriter() As ICanMessageWriter
        Sub Activate()
    End Interface

    Public Interface ICanMessageReader
        Inherits IDisposable
        Property Threshold As UShort
        Sub AssignEvent(ByVal Evt As AutoResetEvent)
        ReadOnly Property FillCount As UShort
        Function ReadMessage(ByRef Message As CanMessage) As Boolean
    End Interface

    Public Interface ICanMessageWriter
        Inherits IDisposable
        Property Threshold As UShort
        ReadOnly Property Capacity As UShort
        Function SendMessage(ByVal Message As CanMessage) As Boolean
    End Interface

    Public Interface ICanControl
        Inherits IDisposable
        Sub InitLine(ByVal operatingMode As CanOperatingModes, ByVal bitrate As CanBitrate)
        Sub SetAccFilter(ByVal select_ As CanFilter, ByVal code As UInteger, ByVal mask As UInteger)
        Sub StartLine()
        Sub StopLine()
    End Interface

    Friend Class CanChannel
        Implements ICanChannel

        Private ReadOnly Line As BalObject
        Friend Reader As CanMessageReader
        Friend Writer As CanMessageWriter
        Friend Active As Boolean

        Friend Sub New(ByVal Line As BalObject)
            Me.Line = Line
        End Sub

        ''' <summary>
        ''' The exclusive flag is ignored, so any number of channels can share the line. In the real
        ''' API an exclusive channel stops other channels from opening on it.
        ''' </summary>
        Public Sub Initialize(ByVal receiveFifoSize As UShort, ByVal transmitFifoSize As UShort, ByVal exclusive As Boolean) Implements ICanChannel.Initialize
            Reader = New CanMessageReader(receiveFifoSize)
            Writer = New CanMessageWriter(Line, transmitFifoSize)
        End Sub

        Public Function GetMessageReader() As ICanMessageReader Implements ICanChannel.GetMessageReader
            Return Reader
        End Function

        Public Function GetMessageWriter() As ICanMessageWriter Implements ICanChannel.GetMessageWriter
            Return Writer
        End Function

        Public Sub Activate() Implements ICanChannel.Activate
            Active = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Active = False
            SyncLock Line.Channels
                Line.Channels.Remove(Me)
            End SyncLock
        End Sub
    End Class

    ' Receive queue of a channel: frames beyond the fifo size are lost; the assigned event is set
    ' once Threshold frames are waiting.
    Friend Class CanMessageReader
        Implements ICanMessageReader

        Private ReadOnly Fifo As New Queue(Of CanMessage)
        Private ReadOnly FifoSize As Integer
        Private RxEvent As AutoResetEvent

        Friend Sub New(ByVal FifoSize As Integer)
            Me.FifoSize = FifoSize
        End Sub

        Public Property Threshold As UShort = 1 Implements ICanMessageReader.Threshold

        Public Sub AssignEvent(ByVal Evt As AutoResetEvent) Implements ICanMessageReader.AssignEvent
            RxEvent = Evt
        End Sub

        Public ReadOnly Property FillCount As UShort Implements ICanMessageReader.FillCount
            Get
                SyncLock Fifo
                    Return CUShort(Fifo.Count)
                End SyncLock
            End Get
        End Property

        Public Function ReadMessage(ByRef Message As CanMessage) As Boolean Implements ICanMessageReader.ReadMessage
            SyncLock Fifo
                If Fifo.Count = 0 Then Return False
                Message = Fifo.Dequeue()
                Return True
            End SyncLock
        End Function

        Friend Sub Receive(ByVal Message As CanMessage)
            SyncLock Fifo
                If Fifo.Count >= FifoSize Then Return
                Message.TimeStamp = CUInt(Environment.TickCount And Integer.MaxValue)
                Fifo.Enqueue(Message)
                If Fifo.Count >= Threshold AndAlso RxEvent IsNot Nothing Then RxEvent.Set()
            End SyncLock
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            RxEvent = Nothing
        End Sub
    End Class

    ' Frames are passed on to the line at once, so the whole transmit fifo is always free.
    Friend Class CanMessageWriter
        Implements ICanMessageWriter

        Private ReadOnly Line As BalObject
        Private ReadOnly FifoSize As UShort

        Friend Sub New(ByVal Line As BalObject, ByVal FifoSize As UShort)
            Me.Line = Line
            Me.FifoSize = FifoSize
        End Sub

        Public Property Threshold As UShort = 1 Implements ICanMessageWriter.Threshold

        Public ReadOnly Property Capacity As UShort Implements ICanMessageWriter.Capacity
            Get
                Return FifoSize
            End Get
        End Property

        Public Function SendMessage(ByVal Message As CanMessage) As Boolean Implements ICanMessageWriter.SendMessage
            Return Line.Transmit(Message)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Class CanControl
        Implements ICanControl

        Private ReadOnly Line As BalObject
        Friend Mode As CanOperatingModes
        Friend Bitrate As CanBitrate

        Friend Sub New(ByVal Line As BalObject)
            Me.Line = Line
        End Sub

        ''' <summary>
        ''' The stub only stores the mode and bitrate, and nothing else here reads them, so frames
        ''' pass whatever is chosen. The real control programs the CAN controller with these
        ''' settings.
        ''' </summary>
        Public Sub InitLine(ByVal operatingMode As CanOperatingModes, ByVal bitrate As CanBitrate) Implements ICanControl.InitLine
            Mode = operatingMode
            Me.Bitrate = bitrate
        End Sub

        ''' <summary>
        ''' The filter selector is ignored: code and mask always replace the line's one filter. The
        ''' real API keeps separate standard and extended filters chosen by this argument.
        ''' </summary>
        Public Sub SetAccFilter(ByVal select_ As CanFilter, ByVal code As UInteger, ByVal mask As UInteger) Implements ICanControl.SetAccFilter
            Line.AccCode = code
            Line.AccMask = mask
        End Sub

        Public Sub StartLine() Implements ICanControl.StartLine
            Line.StartLine()
        End Sub

        Public Sub StopLine() Implements ICanControl.StopLine
            Line.StopLine()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Line.StopLine()
        End Sub
    End Class

End Namespace
