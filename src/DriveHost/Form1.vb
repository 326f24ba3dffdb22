' Runs a WCF ServiceHost for AllDriveServices behind a form that is made fully transparent on
' load, so the tray icon and its menu are the visible interface. Load opens the host, and the Exit
' menu or the form's disposal shuts it down. The About menu reads a version number from the
' registry and formats it with AfficheVersion.
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports DriveService
Imports System.Type
Imports Microsoft.VisualBasic
Imports Microsoft.Win32

Public Class Form1
    Dim host As ServiceHost

    Private Sub Form1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If host.State = CommunicationState.Opened Then Call StopService()
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        StartService()
        ' Opacity 0 hides the form while it stays loaded, so the tray icon remains usable.
        Me.Opacity = 0
    End Sub
    Private Sub StartService()
        ' No base addresses are passed, so endpoints must come from the application configuration.
        Host = New ServiceHost(GetType(AllDriveServices))
        Try
            Host.Open()
            Me.lblServiceState.Text = "Service is started"
            NotifyIcon1.Text = "Drive service is started"
        Catch ex As Exception
            Me.lblServiceState.Text = "Service can't be started"
            NotifyIcon1.Text = "Drive service can't be started"
        End Try
    End Sub
    Private Sub StopService()
        If host.State = CommunicationState.Opened Or host.State = CommunicationState.Faulted Or host.State = CommunicationState.Opening Then
            ' A faulted host cannot be closed gracefully, so it is aborted instead.
            If host.State = CommunicationState.Faulted Then
                host.Abort()
            Else
                Host.Close()
            End If
            Me.lblServiceState.Text = "Service is stopped"
            NotifyIcon1.Text = "Drive service is stopped"
        End If
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Call StopService()
        ' End stops the process at once, so the tray icon is disposed first to clear it from the
        ' notification area.
        Me.NotifyIcon1.Dispose()
        End
    End Sub
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim TmpString As String

        Try
            Dim Cle As RegistryKey
            Dim ValeurVersion As String

            Cle = Registry.Users.OpenSubKey(".DEFAULT\Software\DriveServer\Infos")

            ' A missing key or value throws here, and the About box then shows "?".
            ValeurVersion = Cle.GetValue("DriveServerVersion").ToString
            Cle.Close()
            TmpString = AfficheVersion(ValeurVersion)

        Catch
            TmpString = "?"
        End Try

        MsgBox("Drive communication server V" & TmpString, MsgBoxStyle.Information, "About...")

    End Sub

    Public Function AfficheVersion(ByVal ValeurLue As String) As String

        Dim TmpString As String
        Dim tmp As String
        ' Uses the third and fourth bytes of the value, in decimal: "66048" gives hex "10200",
        ' padded to "00010200", so "02" and "00" become "2.0".
        tmp = Hex(ValeurLue)
        Try
            ' More than 8 hex digits gives a negative count, which throws and yields "".
            tmp = StrDup(8 - Len(tmp), "0") & tmp  ' Completer par des zeros pour avoir 8 caracteres
            TmpString = ""
            TmpString = Str(Mid(tmp, 5, 2)) & "." & Str(Mid(tmp, 7, 2))
            TmpString = Replace(TmpString, " ", "")
        Catch ex As Exception
            TmpString = ""
        End Try

        Return TmpString

    End Function

End Class
