' Stands in for a drive on a serial line (or on its USB virtual serial port): holds one end of a pseudo-terminal
' pair made by socat, answers the server's 12-byte frames through the simulated drive (src/DriveSimul Commands).
' Usage: SerialDrive.exe <drive end> [<server end, the COMn link>]
' With the server end the line has a speed: a frame sent at another speed than the drive's 0x2300:01 reaches
' the drive as noise and is left unanswered. Without it (USB virtual port) there is no line speed.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Win32

Module SerialDrive
    Private Structure PollFd
        Dim Fd As Integer
        Dim Events As Short
        Dim REvents As Short
    End Structure
    <DllImport("libc")> Private Function open(ByVal Chemin As String, ByVal Drapeaux As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function poll(ByRef Fd As PollFd, ByVal Nombre As UInteger, ByVal Delai As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function read(ByVal Fd As Integer, ByVal Octets() As Byte, ByVal Nombre As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function write(ByVal Fd As Integer, ByVal Octets() As Byte, ByVal Nombre As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function tcflush(ByVal Fd As Integer, ByVal File As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function tcgetattr(ByVal Fd As Integer, ByVal Termios() As Byte) As Integer
    End Function
    <DllImport("libc")> Private Function cfgetospeed(ByVal Termios() As Byte) As UInteger
    End Function
    Private Const O_RDWR As Integer = 2, O_NOCTTY As Integer = &H100, O_NONBLOCK As Integer = &H800

    Private ReadOnly Drive As New DriveSimul.Commands
    Private Port As Integer             ' the drive's end
    Private Ligne As Integer = -1       ' the server's end, read for its speed only
    Private Vitesse As Integer          ' the drive's 0x2300:01
    Private Derniere() As Byte = {}     ' last answer, sent again on the server's error frame

    Sub Main(ByVal Args() As String)
        Drive.Open()
        ' Configured as a drive in service: its parameter file (5F40 = name, 5F49 = content), then "load" to 1011:01.
        Dim Donnees As String = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").GetValue("Common AppData")
        Ecrire(0, &H5F40, Encoding.ASCII.GetBytes("DRIVEPAR.TXT"))
        Ecrire(0, &H5F49, File.ReadAllBytes(Path.Combine(Donnees, "DriveStudio", "DriveServer", "Dictionaries", "DRIVEPAR.TXT")))
        Echange(0, &H23, &H11, &H10, 1, &H6C, &H6F, &H61, &H64)
        Vitesse = LireVitesse(0)

        Port = open(Args(0), O_RDWR Or O_NOCTTY Or O_NONBLOCK)
        If Args.Length > 1 Then Ligne = open(Args(1), O_NOCTTY Or O_NONBLOCK)
        Console.WriteLine("ready")
        Dim Trame As New List(Of Byte), Octets(63) As Byte, Attente As New PollFd With {.Fd = Port, .Events = 1}
        Do
            Application.DoEvents()
            If poll(Attente, 1, 20) <= 0 Then Continue Do
            ' socat gone: the line is hung up.
            If (Attente.REvents And &H10) <> 0 Then Exit Do
            Dim N As Integer = read(Port, Octets, New IntPtr(Octets.Length)).ToInt32
            For i As Integer = 0 To N - 1
                ' Bytes before a start mark are dropped.
                If Trame.Count = 0 And Octets(i) <> &H4D Then Continue For
                Trame.Add(Octets(i))
                ' The server's error frame (4D 0E node) asks for the last answer again.
                If Trame.Count = 3 AndAlso Trame(1) = &HE Then Envoyer(Derniere) : Trame.Clear()
                If Trame.Count = 12 Then
                    Dim Refusee As Boolean = Not Repondre(Trame.ToArray)
                    Trame.Clear()
                    If Refusee Then Exit For
                End If
            Next
        Loop
        Drive.Close()
    End Sub

    ''' <summary>
    ''' Answers one frame; False when it was corrupt (answered by the error frame, the input dropped).
    ''' </summary>
    Private Function Repondre(ByVal Trame() As Byte) As Boolean
        If Ligne >= 0 AndAlso VitesseLigne() <> Vitesse Then Return True
        Dim Somme As Byte
        For i As Integer = 1 To 10 : Somme = Somme Xor Trame(i) : Next
        If Trame(1) <> &H86 Or Trame(11) <> Somme Then
            tcflush(Port, 0)
            Envoyer(New Byte() {&H53, &HE, Trame(2), &HE Xor Trame(2)})
            Return False
        End If
        Dim Sdo(7) As Byte
        Array.Copy(Trame, 3, Sdo, 0, 8)
        Dim Reponse() As Byte = Echange(Trame(2), Sdo)
        Dim Retour(11) As Byte
        Retour(0) = &H53 : Retour(1) = &H86 : Retour(2) = Trame(2)
        Array.Copy(Reponse, 0, Retour, 3, 8)
        For i As Integer = 1 To 10 : Retour(11) = Retour(11) Xor Retour(i) : Next
        Derniere = Retour
        Envoyer(Retour)
        ' After a write of 0x2300:01 the drive listens at its new speed.
        If (Sdo(0) And &HE0) = &H20 And Sdo(1) = 0 And Sdo(2) = &H23 And Sdo(3) = 1 And Reponse(0) = &H60 Then Vitesse = LireVitesse(Trame(2))
        Return True
    End Function

    Private Sub Envoyer(ByVal Octets() As Byte)
        write(Port, Octets, New IntPtr(Octets.Length))
    End Sub

    ''' <summary>
    ''' The speed the server set on its end of the pair (Linux speed codes of termios).
    ''' </summary>
    Private Function VitesseLigne() As Integer
        Dim Termios(255) As Byte
        tcgetattr(Ligne, Termios)
        Select Case cfgetospeed(Termios)
            Case 13 : Return 9600
            Case 14 : Return 19200
            Case &H1001 : Return 57600
            Case &H1002 : Return 115200
        End Select
        Return 0
    End Function

    Private Function LireVitesse(ByVal Noeud As Byte) As Integer
        Return BitConverter.ToInt32(Echange(Noeud, &H40, 0, &H23, 1, 0, 0, 0, 0), 4)
    End Function

    ''' <summary>
    ''' One SDO to the simulated drive: request on 0x600 + node, answer on 0x580 + node.
    ''' </summary>
    Private Function Echange(ByVal Noeud As Byte, ByVal ParamArray Sdo() As Byte) As Byte()
        Dim Reponse(7) As Byte
        Drive.SendMessage(&H600UI + Noeud, Sdo)
        Drive.ReadMessage(&H580UI + Noeud, Reponse)
        Return CType(Reponse.Clone, Byte())
    End Function

    ''' <summary>
    ''' Segmented download: 0x21 with the size, then segments of 7 bytes, toggle in bit 4, last one marked in bit 0.
    ''' </summary>
    Private Sub Ecrire(ByVal Noeud As Byte, ByVal Index As UShort, ByVal Octets() As Byte)
        Echange(Noeud, &H21, Index And &HFF, Index >> 8, 0, Octets.Length And &HFF, Octets.Length >> 8, 0, 0)
        For Pos As Integer = 0 To Octets.Length - 1 Step 7
            Dim Taille As Integer = Math.Min(7, Octets.Length - Pos), Segment(7) As Byte
            Segment(0) = (((Pos \ 7) And 1) << 4) Or ((7 - Taille) << 1) Or If(Pos + Taille = Octets.Length, 1, 0)
            Array.Copy(Octets, Pos, Segment, 1, Taille)
            Echange(Noeud, Segment)
        Next
    End Sub

End Module
