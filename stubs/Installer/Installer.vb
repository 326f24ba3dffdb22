' Stands in for the Windows installer (.msi): writes into Mono's registry (MONO_REGISTRY_PATH) the values that
' the suite reads, creates the data folders they name and lays down the drive dictionaries.
' Usage: Installer.exe <data folder> <full path of DriveHost.exe>
Imports Microsoft.Win32
Imports System.IO

Module Installer

    Sub Main(ByVal Args() As String)
        Dim DataRoot As String = Path.GetFullPath(Args(0))
        Dim CommonAppData As String = Path.Combine(DataRoot, "ProgramData")
        Dim CommonDocuments As String = Path.Combine(DataRoot, "Documents")
        Dim DictionariesPath As String = Path.Combine(CommonAppData, "DriveStudio", "DriveServer", "Dictionaries")

        Dim Cle As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
        Cle.SetValue("Common AppData", CommonAppData)
        Cle.SetValue("Common Documents", CommonDocuments)
        Cle.Close()

        Cle = Registry.Users.CreateSubKey(".DEFAULT\Software\DriveServer\Infos")
        Cle.SetValue("DriveServerName", Path.GetFileNameWithoutExtension(Args(1)))
        Cle.SetValue("DriveServerPath", Path.GetFullPath(Args(1)))
        Cle.SetValue("DictionariesPath", DictionariesPath)
        Cle.SetValue("DriveServerVersion", &H10200, RegistryValueKind.DWord)
        Cle.Close()

        Directory.CreateDirectory(Path.Combine(CommonAppData, "DriveStudio", "Oscilloscope", "V2"))
        Directory.CreateDirectory(Path.Combine(CommonDocuments, "DriveStudio"))
        Dim Dictionaries As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dictionaries")
        If Directory.Exists(Dictionaries) Then My.Computer.FileSystem.CopyDirectory(Dictionaries, DictionariesPath, True)
    End Sub

End Module
