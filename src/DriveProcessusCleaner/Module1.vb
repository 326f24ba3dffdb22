' Closes a fixed set of module and wrapper processes by name, then the server process whose name
' is read from the registry. Each name has its own Try, so a failure on one name does not stop the
' names after it.
Imports Microsoft.Win32
Imports System

Module Module1

    Sub Main()


        ' Reads from the .Default profile under HKEY_USERS, not from the current user's hive.
        Dim InfosKey As RegistryKey
        ' If this key is missing, OpenSubKey returns Nothing and both names stay Nothing: the modules are
        ' still closed, and only the server's kill fails.
        InfosKey = Registry.Users.OpenSubKey(".Default\Software\DriveServer\Infos")

        Dim DriveServerName As String
        Dim DriveServerPath As String
        ' If the key could not be opened, ?. yields Nothing instead of throwing, and CType leaves
        ' the result as Nothing.
        DriveServerName = CType(InfosKey?.GetValue("DriveServerName"), String)
        DriveServerPath = CType(InfosKey?.GetValue("DriveServerPath"), String)

        Dim pros() As Process
        Try
            ' GetProcessesByName matches the name without its extension and returns an empty array
            ' when none run. The Catch wraps the whole loop, so if one Kill throws, later matches
            ' of that name keep running.
            pros = Process.GetProcessesByName("TerminalModule")
            For Each pro As Process In pros
                pro.Kill()
            Next
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("TerminalWrapper")
            For Each pro As Process In pros
                pro.Kill()
            Next
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("OscilloscopeModule")
            For Each pro As Process In pros
                pro.Kill()
            Next
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("OscilloscopeWrapper")
            For Each pro As Process In pros
                pro.Kill()
            Next
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("CALVOBEXModule")
            For Each pro As Process In pros
                pro.Kill()
            Next
        Catch
        End Try
        Try
            pros = Process.GetProcessesByName("GardeVia")
            For Each pro As Process In pros
                pro.Kill()
            Next
        Catch
        End Try

        ' The server is killed after all the modules above.
        Try
            pros = Process.GetProcessesByName(DriveServerName)
            For Each pro As Process In pros
                pro.Kill()
            Next
        Catch
        End Try

    End Sub

End Module
