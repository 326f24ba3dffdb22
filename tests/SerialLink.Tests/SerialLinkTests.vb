Imports System.IO
Imports System.Text

''' <summary>
''' Issue 8: the serial and USB links of 004 against the stand-in drive, begun behind the port listing: the
''' dialog's list holds the COMn entry and its number in Tag, as InitComConfigInterface fills it.
''' </summary>
Public Module Echanges
    Delegate Function EnvoiSDO(ByVal Index As UShort, ByVal SousIndex As UShort, ByVal NbOctets As Integer, ByRef Donnees() As Byte) As Boolean

    Public Sub Liste(ByVal Combo As ComboBox, ByVal Numero As Byte)
        Combo.Items.Clear()
        ReDim Combo.Tag(1)
        Combo.Tag(Combo.Items.Add("COM" & Numero)) = Numero
        Combo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Expedited write and read (6060), segmented write and read of a file (5F40, 5F49, 5F48) with progress to the
    ''' client, and an abort (object absent), at node 0 of the drive.
    ''' </summary>
    Public Sub LireEcrire(ByVal Envoi As EnvoiSDO)
        Dim Client As New Client, Lu() As Byte = Nothing
        Assert.True(Envoi(&H6060, 0, 1, {6}))
        Assert.True(Envoi(&H6060, 0, 0, Lu))
        Assert.Equal(New Byte() {6}, Lu)
        Dim Fichier() As Byte = Encoding.ASCII.GetBytes(String.Concat(Enumerable.Repeat("0x6060,0x00=6" & vbCrLf, 8)))
        Assert.True(Envoi(&H5F40, 0, 10, Encoding.ASCII.GetBytes("SERIAL.TXT")))
        Client.Avancement.Clear()
        Assert.True(Envoi(&H5F49, 0, Fichier.Length, Fichier))
        Assert.Equal({Fichier.Length, Fichier.Length - 7}, Client.Avancement.First)
        Assert.Equal({Fichier.Length, 0}, Client.Avancement.Last)
        Client.Avancement.Clear()
        Assert.True(Envoi(&H5F48, 0, 0, Lu))
        Assert.Equal(Fichier, Lu)
        Assert.True(Client.Avancement.Count >= 2)
        Assert.Equal({Fichier.Length, 0}, Client.Avancement.Last)
        Assert.False(Envoi(&H2345, 0, 0, Lu))
        Assert.Equal(&H6020000, AbortCode)
    End Sub
End Module

Public Class SerialTests
    Implements IClassFixture(Of LigneSerie)

    Public Sub New()
        Var_COM_TIMEOUT = c_COM_TIMEOUT
    End Sub

    Private Shared Function Connecter(ByVal Vitesse As String) As Boolean
        Liste(FenetreComConfig.CboSelectComPort, 5)
        FenetreComConfig.CboSelectComSpeed.Text = Vitesse
        Return RS232_Connect()
    End Function

    Private Shared Function Vitesse() As Integer
        Dim Lu() As Byte = Nothing
        Assert.True(Send_RS_SDO(0, 0, &H2300, 1, 0, Lu))
        Return BitConverter.ToInt32(Lu, 0)
    End Function

    <Fact>
    Public Sub RS232_Connect_TrouveLeDriveAUneAutreVitesseEtLaChange()
        ' The drive listens at 57600 (its DRIVEPAR), 19200 or 9600 (the other tests), never at 115200.
        Assert.True(Connecter("115200"))
        Assert.Equal("COM5, 115200 baud", CommunicationConfig.PeripheralInfos)
        Assert.Equal(115200, Vitesse())
    End Sub

    <Fact>
    Public Sub Send_RS_SDO_LitEtEcrit()
        Assert.True(Connecter("19200"))
        LireEcrire(Function(I As UShort, S As UShort, N As Integer, ByRef D() As Byte) Send_RS_SDO(0, 0, I, S, N, D))
    End Sub

    <Fact>
    Public Sub TrameCorrompue_LaTrameDErreurFaitReprendreLEchange()
        Assert.True(Connecter("19200"))
        ' Noise before the request: the drive gets 12 bytes with a bad checksum and answers with the error frame,
        ' upon which the server sends the request again, long before its timeout.
        Var_COM_TIMEOUT = 20
        Using Bruit As New FileStream("COM5", FileMode.Open, FileAccess.Write)
            Bruit.Write({&H4D, &H86, 0}, 0, 3)
        End Using
        Dim Chrono As Stopwatch = Stopwatch.StartNew
        Assert.Equal(19200, Vitesse())
        Assert.True(Chrono.Elapsed.TotalSeconds < 10)
    End Sub

    <Fact>
    Public Sub DriveMuet_FalseApresLesReprises()
        Assert.True(Connecter("19200"))
        ' The drive answers at 19200, then listens at 9600 while the port stays at 19200.
        Assert.True(Send_RS_SDO(0, 0, &H2300, 1, 4, BitConverter.GetBytes(9600)))
        Var_COM_TIMEOUT = 0.2
        Dim Lu() As Byte = Nothing
        Assert.False(Send_RS_SDO(0, 0, &H2300, 1, 0, Lu))
        Assert.Equal(0, AbortCode)
    End Sub
End Class

Public Class UsbTests
    Implements IClassFixture(Of LigneUSB)

    <Fact>
    Public Sub USB_Connect_Send_USB_SDO()
        Var_COM_TIMEOUT = c_COM_TIMEOUT
        Liste(FenetreComConfig.CboSelectUSBComPort, 6)
        Assert.True(USB_Connect())
        Try
            Assert.Equal("COM6", CommunicationConfig.PeripheralInfos)
            LireEcrire(Function(I As UShort, S As UShort, N As Integer, ByRef D() As Byte) Send_USB_SDO(0, 0, I, S, N, D))
        Finally
            USB_Disconnect()
        End Try
    End Sub
End Class
