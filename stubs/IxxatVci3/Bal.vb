' Stands in for the Ixxat.Vci3.Bal namespace of the IXXAT VCI3 .NET API (vcinet2.dll): the bus access layer of the adapter.
Imports DriveSimul
Imports Ixxat.Vci3.Bal.Can

Namespace Bal

    Public Interface IBalObject
        Function OpenSocket(ByVal portNo As Byte, ByVal socketType As Type) As Object
    End Interface

    ''' <summary>
    ''' The one CAN line of the adapter, shared by the channels and the control opened on it. While
    ''' the line is started, the simulated drive is open and answers the SDO frames written to it.
    ''' </summary>
    Friend Class BalObject
        Implements IBalObject

        Friend ReadOnly Channels As New List(Of CanChannel)
        Friend Simulateur As Commands
        Friend AccCode As UInteger = 0
        Friend AccMask As UInteger = 0

        Public Function OpenSocket(ByVal portNo As Byte, ByVal socketType As Type) As Object Implements IBalObject.OpenSocket
            If portNo <> 0 Then Throw New ArgumentOutOfRangeException("portNo")
            If socketType Is GetType(ICanChannel) Then
                Dim Channel As New CanChannel(Me)
                SyncLock Channels
                    Channels.Add(Channel)
                End SyncLock
                Return Channel
            ElseIf socketType Is GetType(ICanControl) Then
                Return New CanControl(Me)
            End If
            Throw New NotSupportedException(socketType.FullName)
        End Function

        ' Std filter: bit 0 is the RTR bit, bits 1-11 the identifier; bits set in the mask must match the code.
        Friend Function Accepts(ByVal Message As CanMessage) As Boolean
            Dim Value As UInteger = (Message.Identifier << 1) Or If(Message.RemoteTransmissionRequest, 1UI, 0UI)
            Return (Value And AccMask And &HFFFUI) = (AccCode And AccMask And &HFFFUI)
        End Function

        ' Puts the frame in the receive queue of every active channel whose filter lets it through.
        Friend Sub Deliver(ByVal Message As CanMessage)
            If Not Accepts(Message) Then Return
            SyncLock Channels
                For Each Channel In Channels
                    If Channel.Active Then Channel.Reader.Receive(Message)
                Next
            End SyncLock
        End Sub

        ''' <summary>
        ''' A data frame on 0x600 + node goes to the simulated drive, whose answer comes back on
        ''' 0x580 + node. Returns False while the line is stopped.
        ''' </summary>
        Friend Function Transmit(ByVal Message As CanMessage) As Boolean
            Dim Drive = Simulateur
            If Drive Is Nothing Then Return False
            If Message.SelfReceptionRequest Then Deliver(Message.Copy())
            If Message.FrameType = CanMsgFrameType.Data AndAlso Not Message.RemoteTransmissionRequest AndAlso
               Message.Identifier > &H600UI AndAlso Message.Identifier < &H680UI Then
                Dim Request(7) As Byte
                For i As Integer = 0 To Math.Min(CInt(Message.DataLength), 8) - 1
                    Request(i) = Message.Data(i)
                Next
                Dim Reply(7) As Byte
                SyncLock Drive
                    Drive.SendMessage(Message.Identifier, Request)
                    Drive.ReadMessage(Message.Identifier - &H80UI, Reply)
                End SyncLock
                Dim Answer As CanMessage
                Answer.Identifier = Message.Identifier - &H80UI
                Answer.FrameType = CanMsgFrameType.Data
                Answer.DataLength = 8
                For i As Integer = 0 To 7
                    Answer.Data(i) = Reply(i)
                Next
                Deliver(Answer)
            End If
            Return True
        End Function

        Friend Sub StartLine()
            If Simulateur IsNot Nothing Then Return
            Dim Drive As New Commands
            Drive.Open()
            Simulateur = Drive
        End Sub

        Friend Sub StopLine()
            If Simulateur Is Nothing Then Return
            Dim Drive = Simulateur
            Simulateur = Nothing
            Drive.Close()
        End Sub

    End Class

End Namespace
