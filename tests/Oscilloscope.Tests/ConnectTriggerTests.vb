Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.ServiceModel
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Oscilloscope
Imports Xunit

'Issue 10 : Btn_Connect sur le serveur de ServeurDeTest (simulateur connecté, dictionnaire du drive chargé),
'puis base de temps et trigger lus et écrits dans le drive
Public Class ConnectTriggerTests
    Implements IDisposable

    ''' <summary>
    ''' Callback object that the duplex channel requires; server notifications and progress reports
    ''' are ignored.
    ''' </summary>
    Private Class Rappels
        Implements DriveInterface.IDriveCallbackService
        Public Sub Sub_ServerNotification(ByVal T As Short, ByVal P1 As String, ByVal P2 As String) Implements DriveInterface.IDriveCallbackService.Sub_ServerNotification
        End Sub
        Public Sub Sub_ServerCommandProgress(ByVal Total As Integer, ByVal Reste As Integer) Implements DriveInterface.IDriveCallbackService.Sub_ServerCommandProgress
        End Sub
    End Class

    'Le serveur (ServeurDeTest), dans son propre processus
    Private Shared Serveur As Process
    ''' <summary>
    ''' Shared so that the server process and its client outlive each fact, since xUnit builds a new
    ''' class instance for every fact.
    ''' </summary>
    Private Shared Drive As DriveInterface.IDriveService, NumeroClient As Short

    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Disabled until Connecter enables it; each tick closes the open message boxes and stores
    ''' their text in Messages.
    ''' </summary>
    Private WithEvents Automate As New Timer With {.Interval = 100}

    Public Sub New()
        ' Setup runs only when no live server exists: once per test run, and again after
        ' SansServeurQuiRepondLaConnexionEchoue kills the server.
        If Serveur IsNot Nothing AndAlso Not Serveur.HasExited Then Exit Sub
        Dim Donnees As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DonneesServeur")
        ' Copies the test dictionaries, overwriting any existing files, into the data folder that
        ' the server is given below.
        My.Computer.FileSystem.CopyDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dictionaries"), Path.Combine(Donnees, "DriveStudio", "DriveServer", "Dictionaries"), True)
        'Ecrites sur disque (Close) pour le processus du serveur
        With Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            .SetValue("Common AppData", Donnees)
            .Close()
        End With
        'Le serveur "tourne" : l'oscilloscope cherche le nom de ce processus
        With Registry.Users.CreateSubKey(".DEFAULT\Software\DriveServer\Infos")
            .SetValue("DriveServerName", Process.GetCurrentProcess.ProcessName)
            ' Points at a file in the data folder that this setup never creates.
            .SetValue("DriveServerPath", Path.Combine(Donnees, "absent.exe"))
            .Close()
        End With

        'Un serveur neuf : le client de l'ancien ne vaut plus
        Drive = Nothing
        ' Clearing Drive just before forces Client to open a new channel to the new server.
        ' ServeurDeTest.exe runs under mono as a direct child process and receives this process's
        ' Id on its command line.
        Serveur = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServeurDeTest.exe") & """ " & Process.GetCurrentProcess.Id) With {.UseShellExecute = False})
        Dim Fin As Date = Now.AddSeconds(30)
        Do
            ' Retries every 200 ms while the server starts; after 30 s the exception filter no
            ' longer matches, and the exception fails the constructor.
            Try
                Client()
                Exit Do
            Catch When Now < Fin
                Threading.Thread.Sleep(200)
            End Try
        Loop

        'Le simulateur choisi dans la fenêtre du serveur, puis DRIVEPAR.TXT et "load" : le drive a son dictionnaire
        Dim Type As SByte, Infos As String = Nothing
        ' The server must answer 1 to the communication configuration call with 3.
        Assert.Equal(CSByte(1), Drive.Fct_CommConfig(NumeroClient, Type, Infos, 3))
        Dim Fichier() As Byte = File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dictionaries", "DRIVEPAR.TXT"))
        ' Same sequence as the SDO file objects: name the file in 5F40, write its bytes to 5F49,
        ' then write load to 1011:01.
        Assert.Equal(1, Drive.Fct_WritePort(NumeroClient, 1, "5F40", "0", Text.Encoding.ASCII.GetBytes("DRIVEPAR.TXT")))
        Assert.Equal(1, Drive.Fct_WritePort(NumeroClient, 1, "5F49", "0", Fichier))
        Assert.Equal(1, Drive.Fct_WritePort(NumeroClient, 1, "1011", "01", Text.Encoding.ASCII.GetBytes("load")))
    End Sub

    Private Shared Sub Client()
        ' An open channel is reused; when there is none, or it is faulted or closed, a new channel
        ' is created and a new client number is taken.
        If Drive IsNot Nothing AndAlso CType(Drive, ICommunicationObject).State = CommunicationState.Opened Then Exit Sub
        Drive = New DuplexChannelFactory(Of DriveInterface.IDriveService)(New InstanceContext(New Rappels), "NetTcpBinding_IDriveService").CreateChannel()
        NumeroClient = Drive.Fct_AddClientReference(False)
    End Sub

    'Objet du drive (noeud 1) lu ou écrit par un autre client du serveur, en entier signé de Taille octets
    Private Shared Function Lire(ByVal Index As String, ByVal SousIndex As String, ByVal Taille As Integer) As Integer
        Dim Octets() As Byte = Nothing
        Client()
        Assert.Equal(1, Drive.Fct_ReadPort(NumeroClient, 1, Index, SousIndex, Octets))
        ' Pads the reply with zero bytes to four, or cuts it to four. A 2-byte object read with
        ' Taille 4 therefore comes out unsigned: FF FF becomes FF FF 00 00, which is 65535, while
        ' Taille 2 reads the same bytes as -1.
        ReDim Preserve Octets(3)
        Return If(Taille = 2, BitConverter.ToInt16(Octets, 0), BitConverter.ToInt32(Octets, 0))
    End Function

    Private Shared Sub Ecrire(ByVal Index As String, ByVal SousIndex As String, ByVal Taille As Integer, ByVal Valeur As Integer)
        Client()
        ' Sends the first Taille bytes of BitConverter's encoding, which are the low-order bytes
        ' on a little-endian machine: 0xFFFE with Taille 2 becomes FE FF.
        Assert.Equal(1, Drive.Fct_WritePort(NumeroClient, 1, Index, SousIndex, BitConverter.GetBytes(Valeur).Take(Taille).ToArray))
    End Sub

    Private Sub Automate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Automate.Tick
        RepondreMessages(Messages)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Automate.Dispose()
        ' Only the window is closed; the server and its client stay up for the next fact.
        If MyFrmOscillo IsNot Nothing AndAlso Not MyFrmOscillo.IsDisposed Then MyFrmOscillo.Close()
    End Sub

    Private Shared Sub Saisir(ByVal Champ As TextBox, ByVal Texte As String)
        ' The text is set and then Enter is sent through OnKeyDown, which is the way the window
        ' takes a typed value.
        Champ.Text = Texte
        Declencher(Champ, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    'Trigger "pattern" niveau 1234, masque ...0 D U 1 X, base de temps 50 ms (facteur 4 : 4 · 62.5 µs · 2000 = 500 ms),
    'position 2500 µs (prétrigger 1010 : (1010 - 2000 + 1000) · 250 µs)
    Private Shared Sub PreparerDrive()
        ' Trigger type 8, read back below as combo index 5, and level 1234 as a 4-byte value.
        Ecrire("5822", "02", 2, 8)
        Ecrire("5822", "03", 4, 1234)
        ' Mask rows, one bit per mask position. Bit 0 is missing only from 04 (X), bit 1 is in 05
        ' (1), bit 2 is in 06 (U) and bit 3 is in 07 (D). Bit 4 is in 04 but in none of the other
        ' rows (0).
        Ecrire("5822", "04", 2, &HFFFE)
        Ecrire("5822", "05", 2, 2)
        Ecrire("5822", "06", 2, 4)
        Ecrire("5822", "07", 2, 8)
        Ecrire("5804", "04", 2, 4)
        Ecrire("5805", "00", 4, 1010)
    End Sub

    Private Function Connecter() As FrmOscillo
        ' Enabled here, so message boxes raised while connecting are answered and recorded.
        Automate.Enabled = True
        Dim Depart As New FrmStart
        Depart.Show()
        Attendre(Function() MyFrmOscillo IsNot Nothing AndAlso MyFrmOscillo.Visible)
        ' The window's data path is a temporary folder, set before connecting.
        AllUsersDataPath = Path.Combine(Path.GetTempPath, "OscilloscopeTests")
        ' Each control's tab page is shown before the control is used, since a control reacts only
        ' when it is visible.
        Afficher(MyFrmOscillo.Btn_Connect)
        MyFrmOscillo.Btn_Connect.PerformClick()
        Afficher(MyFrmOscillo.Cbo_TriggerType)
        Return MyFrmOscillo
    End Function

    <Fact>
    Public Sub LaConnexionLitLeTriggerEtLaBaseDeTempsPuisSeDefait()
        PreparerDrive()
        Dim Fenetre = Connecter()

        Assert.True(ConnectedOnServer)
        ' A single simulated device, with a 2000-sample buffer.
        Assert.Equal(1, DeviceList.Length)
        Assert.Equal(2000, DeviceList(0).BufferLen)
        Assert.Equal("Connected: 1 device(s)", Fenetre.Toolstrip_ConnectionStatus.Text)
        ' These are the values PreparerDrive wrote. Type 8 shows as index 5 and the level as 1234.
        ' The mask reads X 1 U D 0 from bit 0 upward. Time base index 14 matches factor 4, and the
        ' position shows as 2500.
        Assert.Equal(5, Fenetre.Cbo_TriggerType.SelectedIndex)
        Assert.Equal("1234", Fenetre.Txt_TriggerLevel.Text)
        Assert.Equal({"X", "1", "U", "D", "0"}, Fenetre.TabLblTriggerBitMask.Take(5).Select(Function(L) L.Text).ToArray)
        Assert.True(Fenetre.Lbl_BitMask0.Visible)
        Assert.Equal(14, Fenetre.Cbo_TimeBase.SelectedIndex)
        Assert.Equal("2500", Fenetre.Txt_TriggerPosition.Text)

        Afficher(Fenetre.Btn_Connect)
        ' A second click on the connect button disconnects.
        Fenetre.Btn_Connect.PerformClick()
        Assert.False(ConnectedOnServer)
        Assert.Equal("Disconnected", Fenetre.Toolstrip_ConnectionStatus.Text)
        Assert.Equal("Connect", Fenetre.Btn_Connect.Text)
    End Sub

    <Fact>
    Public Sub LesReglagesDeLaFenetreSontEcritsDansLeDrive()
        PreparerDrive()
        Dim Fenetre = Connecter()

        'Base de temps 100 ms : facteur 8, la position 2500 µs reste (2500 / 500 µs + 2000 - 1000)
        Fenetre.Cbo_TimeBase.SelectedIndex = 15
        ' Factor 8 doubles the sample period to 500 µs, so the pretrigger is rewritten to 2500 /
        ' 500 + 2000 - 1000 = 1005, which keeps the position at 2500 µs.
        Assert.Equal(8, Lire("5804", "04", 2))
        Assert.Equal(1005, Lire("5805", "00", 4))
        ' Combo index 2 writes type 2 and hides bit 0's label; index 5 is restored before the mask
        ' is edited.
        Fenetre.Cbo_TriggerType.SelectedIndex = 2
        Assert.Equal(2, Lire("5822", "02", 2))
        Assert.False(Fenetre.Lbl_BitMask0.Visible)
        Fenetre.Cbo_TriggerType.SelectedIndex = 5
        Saisir(Fenetre.Txt_TriggerLevel, "-300")
        Saisir(Fenetre.Txt_TriggerPosition, "1000")
        ' -300 is stored as a signed 4-byte level, and a position of 1000 µs gives 1000 / 500 +
        ' 2000 - 1000 = 1002.
        Assert.Equal(-300, Lire("5822", "03", 4))
        Assert.Equal(1002, Lire("5805", "00", 4))
        'Bit 0 : X -> U ; bit 4 : 0 -> 1
        Declencher(Fenetre.Lbl_BitMask0, "OnClick", EventArgs.Empty)
        Declencher(Fenetre.Lbl_BitMask4, "OnClick", EventArgs.Empty)
        ' Bit 0 now sits in 04 and 06 (U), and bit 4 in 04 and 05 (1): 0xFFFE becomes 0xFFFF, 0x2
        ' becomes 0x12 and 0x4 becomes 5. Reading with Taille 4 keeps 0xFFFF unsigned. The mask
        ' string reads from bit 4 down to bit 0.
        Assert.Equal({&HFFFF, &H12, 5, 8}, {Lire("5822", "04", 4), Lire("5822", "05", 4), Lire("5822", "06", 4), Lire("5822", "07", 4)})
        Assert.EndsWith("1DU1U", CurrentConfiguration.TriggerMask)

        'Relus dans le drive, les réglages reviennent tels quels
        Fenetre.Txt_TriggerLevel.Text = ""
        ' Both fields are emptied first, so the values shown afterwards can only come from the
        ' drive.
        Fenetre.Txt_TriggerPosition.Text = ""
        Afficher(Fenetre.Btn_LoadDevicesConfig)
        Fenetre.Btn_LoadDevicesConfig.PerformClick()
        Assert.Equal(15, Fenetre.Cbo_TimeBase.SelectedIndex)
        Assert.Equal(5, Fenetre.Cbo_TriggerType.SelectedIndex)
        Assert.Equal("-300", Fenetre.Txt_TriggerLevel.Text)
        Assert.Equal("1000", Fenetre.Txt_TriggerPosition.Text)
        Assert.Equal({"U", "1", "U", "D", "1"}, Fenetre.TabLblTriggerBitMask.Take(5).Select(Function(L) L.Text).ToArray)
    End Sub

    <Fact>
    Public Sub UneValeurQuiNeSeLitPasNEstPasEcrite()
        PreparerDrive()
        Dim Fenetre = Connecter()

        ' A non-numeric level and a position with two commas each raise one message, in that
        ' order. Nothing reaches the drive, so level and pretrigger keep PreparerDrive's 1234 and
        ' 1010.
        Saisir(Fenetre.Txt_TriggerLevel, "12a")
        Saisir(Fenetre.Txt_TriggerPosition, "1,5,0")

        Assert.Equal({"Invalid value: 12a", "Invalid value: 1,5,0"}, Messages)
        Assert.Equal(1234, Lire("5822", "03", 4))
        Assert.Equal(1010, Lire("5805", "00", 4))
    End Sub

    <Fact>
    Public Sub SansServeurQuiRepondLaConnexionEchoue()
        ' Kills the shared server; the next fact's constructor sees HasExited and starts a new
        ' one.
        Serveur.Kill()
        Serveur.WaitForExit()
        Dim Fenetre = Connecter()
        ' Connecting then shows a single failure message and leaves the button on Connect.
        Assert.Equal({"Connection to the drive server failed!"}, Messages)
        Assert.False(ConnectedOnServer)
        Assert.Equal("Connect", Fenetre.Btn_Connect.Text)
    End Sub

End Class
