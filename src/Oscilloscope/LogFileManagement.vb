Imports System.IO

' Journal de l'oscilloscope : Oscilloscope.log dans le dossier V2 (ouvert par Btn_FichierLog)
Module LogFileManagement

    Public Sub MessageToLogFile(ByVal Message As String)
        Try
            Dim Dossier As String = AllUsersDataPath & "\DriveStudio\Oscilloscope\V2"
            Directory.CreateDirectory(Dossier)
            File.AppendAllText(Dossier & "\Oscilloscope.log", Now.ToString("yyyy-MM-dd HH:mm:ss") & " : " & Message & vbCrLf)
        Catch ex As Exception
            'Le journal ne doit jamais bloquer le programme
        End Try
    End Sub

End Module
