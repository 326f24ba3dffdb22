Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.ServiceModel
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Drawing
Imports Xunit

'Issue 11 : signaux choisis dans le sélecteur, capture, Stop, Refresh, voies remises à Off, sur le serveur de ServeurDeTest
'(ConnectTriggerTests le démarre une fois : simulateur connecté, drive 1 chargé)
Public Class CaptureTests
    Implements IDisposable

    ''' <summary>
    ''' The oscilloscope window that FrmStart opens; every fact of the class works on it, and
    ''' Dispose closes it.
    ''' </summary>
    Private ReadOnly Fenetre As FrmOscillo
    'Signal à choisir dans le sélecteur ouvert (objet du dictionnaire)
    Private SignalAChoisir As String = ""
    ''' <summary>
    ''' Enabled from construction so that every 100 ms it can answer the signal selector that
    ''' Choisir opens; a Windows Forms timer also ticks while a dialog runs its own message loop.
    ''' </summary>
    Private WithEvents Automate As New Timer With {.Interval = 100, .Enabled = True}

    'La fenêtre ouverte par FrmStart, reliée au serveur comme Btn_Connect le fait (sans la fenêtre de configuration)
    Public Sub New()
        ' Constructing ConnectTriggerTests starts ServeurDeTest only when no live server process
        ' exists, then loads the dictionary into node 1; its own timer stays disabled.
        Dim Serveur As New ConnectTriggerTests
        Dim Donnees As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DonneesServeur")
        ' Points the server's dictionaries path at the folder into which the ConnectTriggerTests
        ' constructor copied the Dictionaries.
        Registry.Users.CreateSubKey(".DEFAULT\Software\DriveServer\Infos").SetValue("DictionariesPath", Path.Combine(Donnees, "DriveStudio", "DriveServer", "Dictionaries"))
        Dim Depart As New FrmStart
        Depart.Show()
        Attendre(Function() MyFrmOscillo IsNot Nothing AndAlso MyFrmOscillo.Visible)
        Fenetre = MyFrmOscillo
        AllUsersDataPath = Donnees
        ' Same steps as the connect button, done by hand: channel, client number,
        ' ConnectedOnServer set, then ConnectToDevices, ReadDevicesParameters and ClearInterface
        ' in that order.
        myChannelFactory = New DuplexChannelFactory(Of DriveInterface.IDriveService)(New InstanceContext(New CbCallbackClass), "NetTcpBinding_IDriveService")
        myService = myChannelFactory.CreateChannel()
        MyClientNumber = myService.Fct_AddClientReference(True)
        ConnectedOnServer = True
        Fenetre.ConnectToDevices()
        Fenetre.ReadDevicesParameters()
        Fenetre.ClearInterface()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is disposed first, so no tick runs against a window that is being closed.
        Automate.Dispose()
        Fenetre.DisconnectFromDevices()
        Fenetre.Close()
    End Sub

    Private Sub Automate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Automate.Tick
        ' Only a visible selector is answered, and only while a signal is pending, so a selector
        ' opened without Choisir is left alone.
        Dim Selecteur = Application.OpenForms.OfType(Of FrmSelectObject).FirstOrDefault(Function(F) F.Visible)
        If Selecteur Is Nothing Or SignalAChoisir = "" Then Exit Sub
        Selecteur.Lvw_Objects.Items.Cast(Of ListViewItem).First(Function(O) O.Text = SignalAChoisir).Selected = True
        ' The pending name is cleared before OK is clicked, so a later tick does not pick the same
        ' signal again.
        SignalAChoisir = ""
        Selecteur.Btn_OK.PerformClick()
    End Sub

    Private Sub Choisir(ByVal Zone As Control, ByVal Signal As String)
        SignalAChoisir = Signal
        ' Mouse down, then click, as a user's left click delivers them; the asserts right after
        ' Choisir rely on the selector having been answered by the time the click returns.
        Declencher(Zone, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Declencher(Zone, "OnClick", EventArgs.Empty)
    End Sub

    Private Function Lire(ByVal Index As String, ByVal SousIndex As String) As Object
        Dim V As Object = Nothing
        ' Reads an Unsigned32 object of device 1 through the window and fails the test unless the
        ' call returns 1.
        Assert.Equal(1, Fenetre.ReadDriveParameter(1, Index, SousIndex, DriveInterface.DataTypes.Unsigned32, V, 1))
        Return V
    End Function

    <Fact>
    Public Sub DeuxSignauxChoisisSontCapturesEtTraces()
        ' Known values in both objects make every captured sample predictable: 12345 as Unsigned32
        ' and -3 as Integer8.
        Assert.Equal(1, Fenetre.WriteDriveParameter(1, "6510", "01", DriveInterface.DataTypes.Unsigned32, 12345, 1))
        Assert.Equal(1, Fenetre.WriteDriveParameter(1, "6060", "00", DriveInterface.DataTypes.Integer8, -3, 1))
        ' CH1 is chosen through its text box and CH2 through its label; both open the selector.
        Choisir(Fenetre.Txt_SignalOnCH1, "0x6510/01")
        Choisir(Fenetre.Lbl_CH2, "0x6060/00")
        Assert.Equal("0x6510/01 on DriveSimul axis", Fenetre.Txt_SignalOnCH1.Text)
        Assert.Equal(Fenetre.Btn_CH2_Color.BackColor, Fenetre.Txt_SignalOnCH2.ForeColor)
        ' Each chosen signal takes the device channel that matches its window channel, and each
        ' adds one trigger source.
        Assert.Equal({1, 2}, {Channel(0).DeviceChannelNumber, Channel(1).DeviceChannelNumber})
        Assert.Equal(2, Fenetre.Cbo_TriggerSource.Items.Count)

        Fenetre.Btn_Start.PerformClick()
        ' After Start the mapping entries pack index, subindex and bit size, as in CANopen: 0x6510
        ' sub 01 with 0x20 = 32 bits, and 0x6060 sub 00 with 8 bits. 5800:00 reads 1 here and 0
        ' after Stop.
        Assert.Equal(&H65100120UI, Lire("5802", "01"))
        Assert.Equal(&H60600008UI, Lire("5802", "02"))
        Assert.Equal(1UI, Lire("5800", "00"))
        ' Waits up to 10 s for the second channel's points and for the buffer read to end.
        Attendre(Function() Channel(1).Points IsNot Nothing And Not Fenetre.BufferReadingInProgress)

        'Le drive simulé échantillonne la valeur de l'objet : BufferLen points égaux, U32 sur la voie 1, I8 sur la voie 2
        Dim BufferLen As Integer = Lire("5801", "02")
        ' Each channel holds BufferLen copies of its object's value as a Double, and the chart's
        ' second series has one point per sample.
        Assert.Equal(Enumerable.Repeat(12345.0, BufferLen), Channel(0).Points)
        Assert.Equal(Enumerable.Repeat(-3.0, BufferLen), Channel(1).Points)
        Assert.Equal(BufferLen, Fenetre.Chart1.Series("Channel_2").Points.Count)
    End Sub

    <Fact>
    Public Sub StopPendantLAttenteFinitSansLecture()
        Choisir(Fenetre.Txt_SignalOnCH1, "0x6041/00")
        Fenetre.Btn_Start.PerformClick()
        ' Stop comes right after Start, while the capture is still waiting for its trigger.
        Fenetre.Btn_Stop.PerformClick()
        ' The condition is never true, so this only pumps messages for 1 s, which leaves time for
        ' any late buffer read to show up.
        Attendre(Function() False, 1000)

        Assert.Null(Channel(0).Points)
        Assert.False(Fenetre.TriggeringInProgress Or Fenetre.BufferReadingInProgress)
        ' 5800:00 is back to 0, as it was before Start.
        Assert.Equal(0UI, Lire("5800", "00"))
    End Sub

    <Fact>
    Public Sub UneVoiePuisToutesRepassentAOff()
        Choisir(Fenetre.Txt_SignalOnCH1, "0x6041/00")
        Choisir(Fenetre.Txt_SignalOnCH2, "0x6060/00")
        ' A right mouse down on CH2's text box makes CH2 the channel that the context menu acts
        ' on.
        Declencher(Fenetre.Txt_SignalOnCH2, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Fenetre.CMS4_SetThisChannelToOff.PerformClick()

        ' Switching one channel off restores its default text in gray, empties its signal name and
        ' removes its trigger source; setting all channels off then empties the trigger source
        ' list.
        Assert.Equal(DefaultSignalText, Fenetre.Txt_SignalOnCH2.Text)
        Assert.Equal(Color.Gray, Fenetre.Txt_SignalOnCH2.ForeColor)
        Assert.Equal("", Channel(1).SignalName)
        Assert.Equal(1, Fenetre.Cbo_TriggerSource.Items.Count)

        Fenetre.CMS4_SetAllChannelsToOff.PerformClick()
        Assert.Equal(DefaultSignalText, Fenetre.Txt_SignalOnCH1.Text)
        Assert.Equal(0, Fenetre.Cbo_TriggerSource.Items.Count)
    End Sub

    <Fact>
    Public Sub RefreshEnchaineLesCapturesJusquAStopRefresh()
        Choisir(Fenetre.Txt_SignalOnCH1, "0x6041/00")
        ' Refresh chains captures; each time points appear they are reset to Nothing, so the next
        ' capture can be detected.
        Fenetre.Btn_Refresh.PerformClick()
        For Capture As Integer = 1 To 2
            Attendre(Function() Channel(0).Points IsNot Nothing)
            Assert.NotNull(Channel(0).Points)
            Channel(0).Points = Nothing
        Next
        Fenetre.Btn_StopRefresh.PerformClick()
        ' Once neither triggering nor buffer reading is in progress, the points are cleared; 1 s
        ' of message pumping must then bring no new capture.
        Attendre(Function() Not Fenetre.TriggeringInProgress And Not Fenetre.BufferReadingInProgress)
        Channel(0).Points = Nothing
        Attendre(Function() False, 1000)

        Assert.Null(Channel(0).Points)
    End Sub

End Class
