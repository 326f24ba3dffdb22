' Receives the drive service's callbacks. Server notifications are ignored, and progress reports
' are passed to the late-bound ObjVB6Module.
Imports System.Net.Sockets
Imports System.ServiceModel

''' <summary>
''' Reentrant lets progress callbacks arrive while this client is inside its own outgoing service
''' call. Without a synchronization context, they run on WCF threads.
''' </summary>
<CallbackBehavior(ConcurrencyMode:=ConcurrencyMode.Reentrant, UseSynchronizationContext:=False)> _
Public Class CbCallbackClass
    Implements DriveInterface.IDriveCallbackService

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Sub Sub_ServerNotification(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String) Implements DriveInterface.IDriveCallbackService.Sub_ServerNotification

    End Sub
    Sub Sub_ServerCommandProgress(ByVal TotalByteNbr As Integer, ByVal RemainingByteNbr As Integer) Implements DriveInterface.IDriveCallbackService.Sub_ServerCommandProgress
        Try
            ' If ObjVB6Module is Nothing or the late-bound call throws, the error is swallowed so
            ' it does not propagate back into the callback dispatch.
            ObjVB6Module.ServerCommandProgress(TotalByteNbr, RemainingByteNbr)
        Catch
        End Try
    End Sub
End Class
