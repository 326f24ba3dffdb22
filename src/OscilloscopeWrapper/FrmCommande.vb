'Fenêtre cachée d'OscilloscopeWrapper, sur le modèle de celle de GardeVia : lit les clés du registre et la langue, crée
'le module OscilloscopeModule, lui passe le wrapper puis surveille son processus. La connexion au serveur est laissée
'au module (CbWrapperClass.ReferenceToServer).
Public Class FrmCommande
    Inherits System.Windows.Forms.Form

    Private components As New System.ComponentModel.Container
    Friend WithEvents Tim_SurveillanceProcessus As New System.Windows.Forms.Timer(components) With {.Interval = 1000}

    Public Sub New()
        Me.Opacity = 0
        Me.ShowInTaskbar = False
        Me.ControlBox = False
        Me.Text = "Oscilloscope launcher"
    End Sub

    Private Sub FrmCommande_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'fermeture d'un module resté ouvert
        Try
            For Each Proc As Process In Process.GetProcessesByName("OscilloscopeModule")
                Proc.Kill()
            Next
        Catch
        End Try
        'langue : même fichier de config que GardeVia, sinon 3 (anglais)
        Try
            AllUsersDataPath = Replace(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\").GetValue("Common AppData") & "\DriveStudio", "\\", "\")
            If My.Computer.FileSystem.FileExists(AllUsersDataPath & "\CALVOBEXConfig.dat") Then GlobalProc.AnalyserConfig(AllUsersDataPath & "\CALVOBEXConfig.dat")
        Catch
        End Try
        Dim T1 As New Threading.Thread(AddressOf StartWrapper)
        T1.Start()
    End Sub

    Private Sub StartWrapper()
        'arguments passés à l'application, sans le chemin de l'exe
        Dim s As String() = Environment.GetCommandLineArgs()
        Dim strCmddata As String = String.Join(" ", s, 1, s.Length - 1)
        Try
            Dim RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.Users.OpenSubKey(".Default\Software\DriveServer\Infos")
            DriveServerNameKey = RegKey.GetValue("DriveServerName")
            DriveServerPathKey = RegKey.GetValue("DriveServerPath")
            DictionariesPathKey = RegKey.GetValue("DictionariesPath")
        Catch
            MsgBox(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 3), MsgBoxStyle.Exclamation, GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 2))
            End
        End Try
        Try
            'le module appelle ReferenceToServer sur ce wrapper pour se connecter au serveur
            objWrapperInstance = New OscilloscopeWrapper.CbWrapperClass
            ObjVB6Module = CreateObject("OscilloscopeModule.CbClientClass")
            If strCmddata <> "" Then
                ObjVB6Module.WrapperReferencement(objWrapperInstance, DictionariesPathKey, strCmddata)
            Else
                ObjVB6Module.WrapperReferencement(objWrapperInstance, DictionariesPathKey)
            End If
            Me.Invoke(New MethodInvoker(AddressOf Tim_SurveillanceProcessus.Start))
        Catch
            CbWrapperClass.TacheArretWrapper()
        End Try
    End Sub

    ''' <summary>
    ''' Every 1000 ms once the module has the wrapper: when no OscilloscopeModule process remains, this client
    ''' unregisters and the application ends.
    ''' </summary>
    Private Sub Tim_SurveillanceProcessus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tim_SurveillanceProcessus.Tick
        Try
            If Process.GetProcessesByName("OscilloscopeModule").Length = 0 Then CbWrapperClass.TacheArretWrapper()
        Catch
        End Try
    End Sub
End Class
