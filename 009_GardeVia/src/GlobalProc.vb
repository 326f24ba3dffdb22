''' <summary>
''' CleanAllProcess runs on new threads started by every wrapper call that fails.
''' </summary>
Module GlobalProc

    Sub CleanAllProcess()
        Try
            TimerStopWrapper = New Timer
            AddHandler TimerStopWrapper.Tick, AddressOf CbWrapperClass.TacheArretWrapper
            ' The process ends 10000 ms (10 s) after the failure, through TacheArretWrapper.
            TimerStopWrapper.Interval = 10000
            TimerStopWrapper.Start()
        Catch
        End Try
    End Sub

End Module
