' Stands in for CALVOBEXModule.CbClientClass, the outside COM module that GardeVia creates and hands its wrapper to.
' It makes through the wrapper the calls that GardeVia's arguments name ("read NODE INDEX SUB", "write NODE INDEX SUB
' HEXBYTES", one after the other), writes each result and each progress report to CALVOBEXModule.log beside the
' program, then closes the wrapper. It returns only when done: it lives in GardeVia's process, so once it returns no
' CALVOBEXModule process is left and GardeVia's watchdog ends GardeVia, as it does when the real module exits.
<System.Runtime.InteropServices.ProgId("CALVOBEXModule.CbClientClass")> _
Public Class CbClientClass

    Private LogFile As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CALVOBEXModule.log")

    Public Sub WrapperReferencement(ByVal Wrapper As Object, ByVal DictionariesPath As String, Optional ByVal CmdArgs As String = "")
        Dim Mots() As String = CmdArgs.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim PeripheralType As SByte, PeripheralInfos As String = "", PeripheralState As SByte
        Dim Donnees() As Byte, i As Integer
        System.IO.File.WriteAllText(LogFile, "WrapperReferencement " & DictionariesPath & " " & CmdArgs & vbLf)
        Wrapper.ReadCommConfiguration(PeripheralType, PeripheralInfos, PeripheralState)
        Log("ReadCommConfiguration type=" & PeripheralType & " infos=" & PeripheralInfos & " state=" & PeripheralState)
        Do While i < Mots.Length
            If Mots(i) = "read" And i + 3 < Mots.Length Then
                Donnees = Nothing
                ' OctetString: the bytes come back as the server sent them.
                Dim Ret As Integer = Wrapper.ReadPort(CShort(Mots(i + 1)), Mots(i + 2), Mots(i + 3), Donnees, 10)
                Log("read " & Mots(i + 1) & " " & Mots(i + 2) & " " & Mots(i + 3) & " -> " & Ret & " " & Texte(Donnees))
                i += 4
            ElseIf Mots(i) = "write" And i + 4 < Mots.Length Then
                Donnees = New Byte(Mots(i + 4).Length \ 2 - 1) {}
                For j As Integer = 0 To Donnees.Length - 1
                    Donnees(j) = Convert.ToByte(Mots(i + 4).Substring(2 * j, 2), 16)
                Next
                Dim Ret As Integer = Wrapper.WritePort(CShort(Mots(i + 1)), Mots(i + 2), Mots(i + 3), Donnees, 10)
                Log("write " & Mots(i + 1) & " " & Mots(i + 2) & " " & Mots(i + 3) & " " & Mots(i + 4) & " -> " & Ret)
                i += 5
            Else
                Log("unknown " & Mots(i))
                i += 1
            End If
        Loop
        Log("CloseWrapper")
        Wrapper.CloseWrapper()
    End Sub

    Public Sub ServerCommandProgress(ByVal TotalBytes As Integer, ByVal RemainingBytes As Integer)
        Log("progress " & TotalBytes & " " & RemainingBytes)
    End Sub

    Private Sub Log(ByVal Ligne As String)
        SyncLock Me
            System.IO.File.AppendAllText(LogFile, Ligne & vbLf)
        End SyncLock
    End Sub

    ' Hex bytes, then the printable text they hold.
    Private Function Texte(ByVal Donnees() As Byte) As String
        If Donnees Is Nothing Then Return "(none)"
        Return BitConverter.ToString(Donnees).Replace("-", "") & " """ & System.Text.Encoding.ASCII.GetString(Donnees).TrimEnd(Chr(0)) & """"
    End Function

End Class
