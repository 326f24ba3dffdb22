' Callback contract the service uses to push notifications and byte-count progress to clients.
Imports System.ServiceModel

Public Interface IDriveCallbackService

    <OperationContract(isOneWay:=True)> _
    Sub Sub_ServerNotification(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String)

    ''' <summary>
    ''' One-way, so the sender does not wait for the client to handle it.
    ''' </summary>
    <OperationContract(isOneWay:=True)> _
    Sub Sub_ServerCommandProgress(ByVal TotalBytesNbr As Integer, ByVal RemainingBytesNbr As Integer)
End Interface
