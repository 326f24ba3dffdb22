''' <summary>
''' Receives the drive service's duplex callbacks on service threads, possibly concurrently, without
''' marshalling them to a UI context. Notifications are forwarded to GlobalVars.ObjVB6Module, and
''' progress reports are ignored.
''' </summary>
<System.ServiceModel.CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ServiceModel.ConcurrencyMode.Multiple)> _
Public Class CbCallbackClass
    Implements DriveInterface.IDriveCallbackService

    Public Sub Sub_ServerNotification(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String) Implements DriveInterface.IDriveCallbackService.Sub_ServerNotification
        Try
            ' Any exception from the handler is discarded, so it never reaches the service call.
            GlobalVars.ObjVB6Module.ServerNotification(NotificationType, Param1, Param2)
        Catch
        End Try
    End Sub
    Public Sub Sub_ServerCommandProgress(ByVal TotalByteNbr As Integer, ByVal RemainingByteNbr As Integer) Implements DriveInterface.IDriveCallbackService.Sub_ServerCommandProgress

    End Sub
End Class
