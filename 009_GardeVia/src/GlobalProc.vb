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
    ''' Sets LangueCourante from the line "Langue=N" of the configuration file.
    ''' </summary>
    Sub AnalyserConfig(ByVal FileName As String)
        For Each Ligne As String In System.IO.File.ReadAllLines(FileName)
            If Ligne.StartsWith("Langue=") Then LangueCourante = CInt(Val(Mid(Ligne, 8)))
        Next
    End Sub

End Module
