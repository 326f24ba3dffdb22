Imports Microsoft.Win32
Imports System

Module Module1

    Sub Main()


        Dim objGlobalNamespace As RegistryKey
        ' If this key is missing, OpenSubKey returns Nothing and the reads below throw before any
        ' process is closed.
        objGlobalNamespace = Registry.Users.OpenSubKey(".Default\Software\DriveServer\Infos")

        Dim DriveServerName As String
        Dim DriveServerPath As String
        DriveServerName = CType(objGlobalNamespace.GetValue("DriveServerName"), String)
        DriveServerPath = CType(objGlobalNamespace.GetValue("DriveServerPath"), String)

        Dim pros() As Process
        ' Each kill has its own Try, so a failure on one process never stops the later ones.
        Try
            pros = Process.GetProcessesByName("TerminalModule")
            If pros.Length <> 0 Then
                ' Only the first match is killed; other instances with this name keep running.
                pros(0).Kill()
            End If
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("TerminalWrapper")
            If pros.Length <> 0 Then
                pros(0).Kill()
            End If
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("OscilloscopeModule")
            If pros.Length <> 0 Then
                pros(0).Kill()
            End If
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("OscilloscopeWrapper")
            If pros.Length <> 0 Then
                pros(0).Kill()
            End If
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("CALVOBEXModule")
            If pros.Length <> 0 Then
                pros(0).Kill()
            End If
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("GardeVia")
            If pros.Length <> 0 Then
                pros(0).Kill()
            End If
        Catch
        End Try

        Try
            ' The server is closed last, after every module and wrapper.
            pros = Process.GetProcessesByName(DriveServerName)
            If pros.Length <> 0 Then
                pros(0).Kill()
            End If
        Catch
        End Try

    End Sub

End Module
