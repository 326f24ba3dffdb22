''' <summary>
''' CleanAllProcess runs on new threads started by every wrapper call that fails.
''' </summary>
Module GlobalProc

    Sub CleanAllProcess()
        Try
            TimerStopWrapper = New System.Timers.Timer
            AddHandler TimerStopWrapper.Elapsed, AddressOf CbWrapperClass.TacheArretWrapper
            ' The process ends 10000 ms (10 s) after the failure, through TacheArretWrapper.
            TimerStopWrapper.Interval = 10000
            TimerStopWrapper.Start()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens myService on myChannelFactory and registers it with notifications in MyClientNumber. A server just
    ''' started listens only once its window has loaded: the connection is tried again each second, 30 times at most.
    ''' </summary>
    Sub RegisterOnServer()
        For Essai As Integer = 1 To 30
            Try
                myService = myChannelFactory.CreateChannel
                MyClientNumber = myService.Fct_AddClientReference(True)
                Exit For
            Catch ex As Exception When Essai < 30 And (TypeOf ex Is ServiceModel.EndpointNotFoundException Or TypeOf ex Is Net.Sockets.SocketException)
                Threading.Thread.Sleep(1000)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Sets LangueCourante from the line "Langue=N" of the configuration file.
    ''' </summary>
    Sub AnalyserConfig(ByVal FileName As String)
        For Each Ligne As String In System.IO.File.ReadAllLines(FileName)
            If Ligne.StartsWith("Langue=") Then LangueCourante = CInt(Val(Mid(Ligne, 8)))
        Next
    End Sub

End Module
