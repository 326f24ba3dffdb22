Imports System.Text

''' <summary>
''' Issue 5 : les modules de 004 sur chaque bus (derrière la licence : appel direct des fonctions du
''' bus), la configuration mémorisée, Translate et le journal.
''' </summary>
Public Class BusTests
    ''' <summary>
    ''' The signature each bus's SDO call is reduced to once its two leading arguments are fixed, so
    ''' Echanges runs the same checks on every bus; Donnees is ByRef so that a read can hand back
    ''' the bytes it got.
    ''' </summary>
    Delegate Function EnvoiSDO(ByVal Index As UShort, ByVal SousIndex As UShort, ByVal NbOctets As Integer, ByRef Donnees() As Byte) As Boolean

    ''' <summary>
    ''' Au nœud 1 du drive simulé, sur 5F40 (nom du fichier de paramètres) : écriture et lecture
    ''' accélérées (4 octets), puis segmentées (12 octets), et un abandon (objet absent).
    ''' </summary>
    Private Shared Sub Echanges(ByVal Envoi As EnvoiSDO)
        ' Lu starts as Nothing: each read, sent with a byte count of 0, must fill it through the
        ' ByRef argument.
        Dim Lu() As Byte = Nothing
        ' Each text is written and then read back into Lu, so the comparison checks this pass's
        ' value and not the bytes left by the previous pass.
        For Each Texte As String In {"ABCD", "DRIVEPAR.TXT"}
            Dim Valeur() As Byte = Encoding.ASCII.GetBytes(Texte)
            Assert.True(Envoi(&H5F40, 0, Valeur.Length, Valeur))
            Assert.True(Envoi(&H5F40, 0, 0, Lu))
            Assert.Equal(Texte, Encoding.ASCII.GetString(Lu))
        Next
        ' The refused exchange must return False and leave its abort code in the shared AbortCode,
        ' which the next line checks.
        Assert.False(Envoi(&H2345, 0, 0, Lu))
        Assert.Equal(&H6020000, AbortCode)
    End Sub

    ''' <summary>
    ''' Runs from the Finally blocks, so the bus is closed even when an assertion fails; the fresh
    ''' CommConfig means the next test does not start from this bus's configuration.
    ''' </summary>
    Private Shared Sub Deconnecte(ByVal Deconnexion As Action)
        Deconnexion()
        CommunicationConfig = New DriveInterface.CommConfig
    End Sub

    <Fact>
    Public Sub Simulateur_TransfertsEtAbandon()
        SurUI(Sub()
                  Assert.True(Simulator_Connect())
                  Try
                      ' The lambda fixes the leading arguments (0, 1) so that Send_SIMULATOR_SDO
                      ' matches EnvoiSDO.
                      Echanges(Function(I As UShort, S As UShort, N As Integer, ByRef D() As Byte) Send_SIMULATOR_SDO(0, 1, I, S, N, D))
                  Finally
                      Deconnecte(AddressOf Simulator_Disconnect)
                  End Try
              End Sub)
    End Sub

    <Fact>
    Public Sub Ixxat_TransfertsEtAbandon()
        SurUI(Sub()
                  ' Unlike the simulator, the IXXAT and EtherCAT tests call InitComConfigInterface
                  ' before connecting.
                  CANopenIxxatManagement.InitComConfigInterface()
                  Assert.True(CAN_IXXAT_Connect())
                  Try
                      Echanges(Function(I As UShort, S As UShort, N As Integer, ByRef D() As Byte) Send_IXXAT_SDO(0, 1, I, S, N, D))
                  Finally
                      Deconnecte(AddressOf CAN_IXXAT_Disconnect)
                  End Try
              End Sub)
    End Sub

    <Fact>
    Public Sub Ixxat_LectureSansAdaptateur_False()
        ' Runs on the test thread and disconnects first, so the read must come back False with no
        ' adapter open, not throw.
        CAN_IXXAT_Disconnect()
        Dim Lu() As Byte = Nothing
        Assert.False(Send_IXXAT_SDO(0, 1, &H5F40, 0, 0, Lu))
    End Sub

    <Fact>
    Public Sub Ethercat_TransfertsEtAbandon()
        SurUI(Sub()
                  EthercatManagement.InitComConfigInterface()
                  Assert.True(Ethercat_Connect())
                  Try
                      ' Send_Ethercat_SDO takes one more trailing argument, fixed here at 1.
                      Echanges(Function(I As UShort, S As UShort, N As Integer, ByRef D() As Byte) Send_Ethercat_SDO(0, 1, I, S, N, D, 1))
                  Finally
                      Deconnecte(AddressOf Ethercat_Disconnect)
                  End Try
              End Sub)
    End Sub

    ''' <summary>
    ''' Start sur le simulateur écrit LastPeripheral.xml ; UpdateInterface le relit et recoche le simulateur.
    ''' </summary>
    <Fact>
    Public Sub DerniereConfiguration_EcriteEtRestauree()
        ' ShowDialog blocks the UI thread until the dialog closes, so it is started from a Task;
        ' its modal loop still runs the calls that AppuyerStart invokes, and Start must close the
        ' dialog within 20 s.
        Dim Fenetre = Task.Run(Sub() SurUI(Sub() FenetreComConfig.ShowDialog()))
        AppuyerStart(Function() FenetreComConfig.Opt_Simulator)
        Assert.True(Fenetre.Wait(20000))
        SurUI(Sub()
                  Deconnecte(AddressOf Simulator_Disconnect)
                  FenetreComConfig.DeverrouillerInterface()
                  ' Cleared first, so the value checked next can only have come from
                  ' UpdateInterface reading LastPeripheral.xml back.
                  LastPeripheralType = ""
                  FenetreComConfig.UpdateInterface()
                  Assert.Equal("3", LastPeripheralType)
                  Assert.True(FenetreComConfig.Opt_Simulator.Checked)
              End Sub)
    End Sub

    <Fact>
    Public Sub Translate_SubstitueEtRetombeSurLAnglais()
        ' The English text is expected with "eth0" put in where the argument goes.
        Assert.Equal("Frames are sent on the network interface eth0", Translate(1, "ComConfig", "Interface", 19, "eth0"))
    End Sub

    <Fact>
    Public Sub Journal_EcritSeulementAvecLogfile()
        ' Dossier is the folder that Fenetre registers as Common AppData, so the log file is
        ' expected under it.
        Dim Journal As String = IO.Path.Combine(Dossier, "DriveStudio", "DriveServer", "DriveServer.log")
        SurUI(Sub()
                  IO.File.Delete(Journal)
                  MessageToLogFile("sans")
                  Assert.False(IO.File.Exists(Journal))
                  ' Logfile is set back to False inside the same UI call, so later tests do not
                  ' write to the log.
                  Logfile = True
                  MessageToLogFile("avec")
                  Logfile = False
              End Sub)
        ' The file did not exist after "sans", so it holds only the "avec" line; TrimEnd removes
        ' the line break after it.
        Assert.EndsWith(" avec", IO.File.ReadAllText(Journal).TrimEnd())
    End Sub
End Class
