Imports System.ServiceModel
Imports System.Text
Imports DriveInterface

''' <summary>
''' Issue 6 : le vrai ServiceHost(AllDriveServices) avec la configuration de l'hôte, et deux clients
''' DuplexChannelFactory comme 007/009.
''' </summary>
Public Class ServerTests
    ''' <summary>
    ''' Records each server callback as a comma-joined string in a concurrent queue, because
    ''' callbacks arrive on service threads while the test thread polls the queues.
    ''' </summary>
    Private Class Rappels
        Implements IDriveCallbackService
        Public ReadOnly Notifications As New Concurrent.ConcurrentQueue(Of String)
        Public ReadOnly Progressions As New Concurrent.ConcurrentQueue(Of String)

        Public Sub Sub_ServerNotification(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String) Implements IDriveCallbackService.Sub_ServerNotification
            Notifications.Enqueue(NotificationType & "," & Param1 & "," & Param2)
        End Sub

        Public Sub Sub_ServerCommandProgress(ByVal TotalBytesNbr As Integer, ByVal RemainingBytesNbr As Integer) Implements IDriveCallbackService.Sub_ServerCommandProgress
            Progressions.Enqueue(TotalBytesNbr & "," & RemainingBytesNbr)
        End Sub
    End Class

    Private Shared Function Client(ByVal R As Rappels) As IDriveService
        ' The endpoint is taken from the configuration by name; the InstanceContext sends this
        ' channel's server callbacks to R.
        Return New DuplexChannelFactory(Of IDriveService)(New InstanceContext(R), "NetTcpBinding_IDriveService").CreateChannel()
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to 10 s; the final check lets a condition that became true at the
    ''' deadline still count.
    ''' </summary>
    Private Shared Function Attendre(ByVal Condition As Func(Of Boolean)) As Boolean
        Dim Fin As Date = Now.AddSeconds(10)
        Do Until Condition() OrElse Now > Fin
            Threading.Thread.Sleep(50)
        Loop
        Return Condition()
    End Function

    <Fact>
    Public Sub Service_SimulateurDeBoutEnBout()
        SurUI(Sub() AllUsersDataPath = Dossier)
        ' The real host is used, with the endpoints from the host's configuration.
        Dim Hote As New ServiceHost(GetType(AllDriveServices))
        Hote.Open()
        Try
            Dim R1 As New Rappels, R2 As New Rappels
            Dim C1 As IDriveService = Client(R1), C2 As IDriveService = Client(R2)
            Dim N1 As Short = C1.Fct_AddClientReference(True), N2 As Short = C2.Fct_AddClientReference(True)
            ' Each client must get its own positive number.
            Assert.True(N1 > 0 AndAlso N2 > 0 AndAlso N1 <> N2)

            Dim Type As SByte, Infos As String = Nothing
            ' Fct_CommConfig is started in a Task because it answers only once Start is pressed;
            ' Type and Infos, captured by the lambda, receive its ByRef results.
            Dim Choix = Task.Run(Function() C1.Fct_CommConfig(N1, Type, Infos, 3))
            AppuyerStart(Function() FenetreComConfig.Opt_Simulator)
            Assert.Equal(CSByte(1), Choix.Result)
            Assert.Equal(CSByte(3), Type)
            Assert.Equal("Simulator", Infos)

            Dim Lu() As Byte = Nothing
            ' 1 is the success code here; the index and subindex go as hex strings.
            Assert.Equal(1, C1.Fct_ReadPort(N1, 1, "5F40", "0", Lu))
            Assert.Equal("DRIVEPAR.TXT", Encoding.ASCII.GetString(Lu))
            Dim Fichier() As Byte = Encoding.ASCII.GetBytes(New String("P"c, 100))
            ' 100 bytes are written to 5F49 and must come back identical from 5F48; the progress
            ' callback must report 100 in total and 0 remaining.
            Assert.Equal(1, C1.Fct_WritePort(N1, 1, "5F49", "0", Fichier))
            Assert.Equal(1, C1.Fct_ReadPort(N1, 1, "5F48", "0", Lu))
            Assert.Equal(Fichier, Lu)
            Assert.True(Attendre(Function() R1.Progressions.Contains("100,0")))

            ' A notification sent by C1 must reach the other client, C2.
            C1.Sub_NotifyAllClients(1, "A", "B")
            Assert.True(Attendre(Function() R2.Notifications.Contains("1,A,B")))

            C2.Sub_StopPeripheral()
            ' While C2 holds the peripheral stopped, C1's read must return 3 and still set Lu.
            Assert.Equal(3, C1.Fct_ReadPort(N1, 1, "5F40", "0", Lu))
            Assert.NotNull(Lu)
            C2.Sub_RestartPeripheral()
            Assert.Equal(1, C1.Fct_ReadPort(N1, 1, "5F40", "0", Lu))

            ' The test expects 1 while C1 is still registered and 0 once the last client is
            ' removed.
            Assert.Equal(CByte(1), C2.Fct_RemoveClientReference(N2))
            Assert.Equal(CByte(0), C1.Fct_RemoveClientReference(N1))
        Finally
            SurUI(Sub()
                      ' Cleanup on the UI thread: disconnect only if the peripheral is still in
                      ' state 1, then reset the configuration and unlock the dialog.
                      If CommunicationConfig.PeripheralState = 1 Then Simulator_Disconnect()
                      CommunicationConfig = New CommConfig
                      FenetreComConfig.DeverrouillerInterface()
                  End Sub)
            ' Abort rather than Close, so the host shuts down at once even if channels are still
            ' open.
            Hote.Abort()
        End Try
    End Sub
End Class
