Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Two separate programs are run inside the test process: the cleaner's Main is called by
''' reflection, and the import window is driven by its controls while a timer closes the boxes it
''' shows.
''' </summary>
Public Class ProgramsTests

    <Fact>
    Public Sub Cleaner_KillsAProcessNamedLikeItsTargets()
        Registry.Users.CreateSubKey(".Default\Software\DriveServer\Infos").SetValue("DriveServerName", "NoDriveServer")
        ' /bin/sleep is copied under the name GardeVia in a unique folder. The process then
        ' carries that name while it only sleeps.
        Dim Copy As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "GardeVia")
        Directory.CreateDirectory(Path.GetDirectoryName(Copy))
        File.Copy("/bin/sleep", Copy)
        ' chmod +x makes the copy runnable before it is started.
        Dim Target As Process = Process.Start(New ProcessStartInfo("chmod", "+x " & Copy) With {.UseShellExecute = False})
        Target.WaitForExit()
        ' Sleeping 60 seconds keeps the process alive well past the 5-second wait, so an exit at
        ' 605 comes from the cleaner.
        Target = Process.Start(New ProcessStartInfo(Copy, "60") With {.UseShellExecute = False})

        Dim Cleaner = Reflection.Assembly.Load("DriveProcessusCleaner").GetType("DriveProcessusCleaner.Module1")
        ' Public and non-public static flags find Main whatever its access level. The target is
        ' Nothing because a module's members are shared.
        Cleaner.GetMethod("Main", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, Nothing)

        Assert.True(Target.WaitForExit(5000))
    End Sub

    ' Closes every message box as it opens and keeps its title.
    Private Titles As New List(Of String)
    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        ' ToList takes a copy first, because closing a form changes Application.OpenForms during
        ' the loop.
        For Each Box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Only the import window is kept open, and every other form is closed.
            If Not TypeOf Box Is CALVOBEXImport.Form1 Then
                Titles.Add(Box.Text)
                Box.Close()
            End If
        Next
    End Sub

    <Fact>
    Public Sub Import_CopiesConfigurationAndPasswords_AndRefusesAFolderWithoutPasswd()
        Dim Root As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim Source As String = Path.Combine(Root, "old")
        Directory.CreateDirectory(Source)
        File.WriteAllText(Path.Combine(Source, "CALVOBEXConfig.dat"), "config")
        ' These values redirect Common AppData and Common Documents to the temporary root. The
        ' asserts look for the copies under data\DriveStudio there.
        Dim Folders As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
        Folders.SetValue("Common AppData", Path.Combine(Root, "data"))
        Folders.SetValue("Common Documents", Path.Combine(Root, "docs"))
        Folders.Close()
        ' Relative paths resolve against the test output folder.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory

        ' The boxes shown while PerformClick runs are modal, so a timer closes them.
        Dim Closer As New Timer With {.Interval = 200}
        AddHandler Closer.Tick, AddressOf CloseMessageBoxes
        Closer.Start()
        Dim Window As New CALVOBEXImport.Form1
        Window.Show()
        Assert.Equal("User configuration files", Window.Controls.Find("Chk_ConfigFiles", True)(0).Text)
        CType(Window.Controls.Find("Chk_ConfigFiles", True)(0), CheckBox).Checked = True
        CType(Window.Controls.Find("Chk_PasswordFiles", True)(0), CheckBox).Checked = True
        Window.SourcePath = Source

        CType(Window.Controls.Find("Cmd_StartImportation", True)(0), Button).PerformClick()
        ' Without passwd.dat the folder is refused, and not even the configuration file is copied.
        Assert.Equal("Wrong folder", Titles.Last())
        Assert.False(File.Exists(Path.Combine(Root, "data", "DriveStudio", "CALVOBEXConfig.dat")))

        ' Adding passwd.dat makes the same folder acceptable on the second click.
        File.WriteAllText(Path.Combine(Source, "passwd.dat"), "pw")
        ' The old install has no motors folder: there are no user motor files to import.
        CType(Window.Controls.Find("Chk_UserMotorFiles", True)(0), CheckBox).Checked = True
        CType(Window.Controls.Find("Cmd_StartImportation", True)(0), Button).PerformClick()
        ' The last box title shows that the import ran, and both files arrive with their content.
        Assert.Equal("Importation", Titles.Last())
        Assert.Equal("config", File.ReadAllText(Path.Combine(Root, "data", "DriveStudio", "CALVOBEXConfig.dat")))
        Assert.Equal("pw", File.ReadAllText(Path.Combine(Root, "data", "DriveStudio", "passwd.dat")))
        Closer.Dispose()
    End Sub

End Class
