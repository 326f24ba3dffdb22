Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A pseudo-terminal pair made by socat: "COMn" in the current folder for the server, the other end held by the
''' stand-in drive (stubs/SerialDrive), installed by the installer stand-in in a registry and data folder of its own.
''' </summary>
Public Class Paire
    Implements IDisposable
    Private ReadOnly Socat As Process, Drive As Process

    Protected Sub New(ByVal Numero As Byte, ByVal AvecVitesse As Boolean)
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Dim Nom As String = "COM" & Numero
        Socat = Process.Start("socat", "pty,raw,echo=0,link=" & Nom & " pty,raw,echo=0,link=" & Nom & ".drive")
        Try
            For Attente As Integer = 1 To 200
                If File.Exists(Nom) And File.Exists(Nom & ".drive") Then Exit For
                Threading.Thread.Sleep(50)
            Next
            Dim Mono As New ProcessStartInfo("mono", "Installer.exe donnees" & Numero & " SerialDrive.exe") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Mono.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.GetFullPath("registre" & Numero)
            Process.Start(Mono).WaitForExit()
            Mono.Arguments = "SerialDrive.exe " & Nom & ".drive" & If(AvecVitesse, " " & Nom, "")
            Drive = Process.Start(Mono)
            Assert.Equal("ready", Drive.StandardOutput.ReadLine())
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' SIGTERM: socat removes its links, and the drive, its line hung up, closes the simulated drive.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", CStr(Socat.Id)).WaitForExit()
        If Drive IsNot Nothing AndAlso Not Drive.WaitForExit(10000) Then Drive.Kill()
    End Sub
End Class

Public Class LigneSerie
    Inherits Paire
    Public Sub New()
        MyBase.New(5, True)
    End Sub
End Class

Public Class LigneUSB
    Inherits Paire
    Public Sub New()
        MyBase.New(6, False)
    End Sub
End Class

''' <summary>
''' A registered client (IdentClient slot 0) that keeps the progress reports.
''' </summary>
Public Class Client
    Implements DriveInterface.IDriveCallbackService
    Public ReadOnly Avancement As New List(Of Integer())

    Public Sub New()
        IdentClient(0) = New TypeClient With {.Number = 1, .WithNotification = True, .Callback = Me}
    End Sub

    Public Sub Sub_ServerNotification(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String) Implements DriveInterface.IDriveCallbackService.Sub_ServerNotification
    End Sub

    Public Sub Sub_ServerCommandProgress(ByVal TotalBytesNbr As Integer, ByVal RemainingBytesNbr As Integer) Implements DriveInterface.IDriveCallbackService.Sub_ServerCommandProgress
        Avancement.Add({TotalBytesNbr, RemainingBytesNbr})
    End Sub
End Class
