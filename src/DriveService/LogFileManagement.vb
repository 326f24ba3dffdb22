'Journal du serveur : DriveServer.log à côté de DriveServer.ini, écrit seulement si Logfile ([Options] Option2=LogFile=1)
Module LogFileManagement
    Public Sub MessageToLogFile(ByVal Message As String)
        If Not Logfile Then Exit Sub
        Try
            ' Le premier message d'une exécution recrée le fichier (InitLogFile encore False)
            My.Computer.FileSystem.WriteAllText(AllUsersDataPath & "\DriveStudio\DriveServer\DriveServer.log", Date.Now.ToString("dd/MM/yy à HH:mm::ss,fff") & " " & Message & vbCrLf, InitLogFile)
            InitLogFile = True
        Catch
        End Try
    End Sub
End Module
