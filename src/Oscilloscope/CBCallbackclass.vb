Imports DriveInterface
Imports System.ServiceModel

''' <summary>
''' Reentrant with no synchronization context, so WCF runs these callbacks on its own threads rather
''' than marshaling them onto the form's UI thread.
''' </summary>
<CallbackBehavior(ConcurrencyMode:=ConcurrencyMode.Reentrant, UseSynchronizationContext:=False)> _
Public Class CbCallbackClass
    Implements IDriveCallbackService

    Public Sub Sub_ServerNotification(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String) Implements IDriveCallbackService.Sub_ServerNotification

        ' Enqueue OnServerNotification command to be treated
        Dim I As Integer
        ' Bound 10 gives 11 elements, but both loops only use indices 0 to 9.
        Dim MemoTabNotif(10) As MemoNotificationType
        Dim J As Integer
        J = 0
        ' Copies busy entries into the new array, in their original order, so free slots end up
        ' after them.
        For I = 0 To 9
            If TabNotification(I).InProgress = True Then
                MemoTabNotif(J).NotificationType = TabNotification(I).NotificationType
                MemoTabNotif(J).Param1 = TabNotification(I).Param1
                MemoTabNotif(J).Param2 = TabNotification(I).Param2
                MemoTabNotif(J).InProgress = True
                J += 1
            End If
        Next
        TabNotification = MemoTabNotif
        ' The notification takes the first free slot; if all ten are in progress, it is not
        ' stored.
        For I = 0 To 9
            If TabNotification(I).InProgress = False Then
                TabNotification(I).NotificationType = NotificationType
                TabNotification(I).Param1 = Param1
                TabNotification(I).Param2 = Param2
                TabNotification(I).InProgress = True
                Exit For
            End If
        Next

    End Sub

    Public Sub Sub_ServerCommandProgress(ByVal Value1 As Integer, ByVal value2 As Integer) Implements IDriveCallbackService.Sub_ServerCommandProgress

        ' Example: (30, 70) differ by 40 and give (30, 0), while (10, 90) differ by 80 and give
        ' (0, 0).
        If Value1 > 50 Then
            MyFrmOscillo.UpdateProgressBar(Value1, value2)
        Else
            If value2 - Value1 <= 50 Then
                MyFrmOscillo.UpdateProgressBar(Value1, 0)
            Else
                MyFrmOscillo.UpdateProgressBar(0, 0)
            End If

        End If

    End Sub
End Class
