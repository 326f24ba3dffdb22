' Part of the module stand-ins (CALVOBEXModule, and OscilloscopeModule, which links this file): the calls that the
' wrapper's arguments name ("read NODE INDEX SUB", "write NODE INDEX SUB HEXBYTES", "config", "stop", "restart",
' "notify TYPE PARAM1 PARAM2", one after the other), made through the wrapper after its communication configuration is
' read, each result handed to Log. A call that the wrapper lacks is logged as such.
Friend Module ScriptCalls

    Friend Sub RunCalls(ByVal Wrapper As Object, ByVal Mots() As String, ByVal Log As Action(Of String))
        Dim PeripheralType As SByte, PeripheralInfos As String = "", PeripheralState As SByte
        Dim Donnees() As Byte, i As Integer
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
            ElseIf Mots(i) = "config" Or Mots(i) = "stop" Or Mots(i) = "restart" Or (Mots(i) = "notify" And i + 3 < Mots.Length) Then
                Try
                    Select Case Mots(i)
                        Case "config"
                            ' Returns when the server's settings window closes.
                            Dim Ok As Boolean = Wrapper.CommConfiguration(PeripheralType, PeripheralInfos, 3)
                            Log("config -> " & Ok & " type=" & PeripheralType & " infos=" & PeripheralInfos)
                        Case "stop"
                            Wrapper.StopPeripheral()
                            Log("stop")
                        Case "restart"
                            Wrapper.RestartPeripheral()
                            Log("restart")
                        Case "notify"
                            Wrapper.NotifyAllClients(CShort(Mots(i + 1)), Mots(i + 2), Mots(i + 3))
                            Log("notify " & Mots(i + 1) & " " & Mots(i + 2) & " " & Mots(i + 3))
                    End Select
                Catch ex As MissingMemberException
                    Log(Mots(i) & ": this wrapper has no such call")
                End Try
                i += If(Mots(i) = "notify", 4, 1)
            Else
                Log("unknown " & Mots(i))
                i += 1
            End If
        Loop
    End Sub

    ' Hex bytes, then the printable text they hold.
    Private Function Texte(ByVal Donnees() As Byte) As String
        If Donnees Is Nothing Then Return "(none)"
        Return BitConverter.ToString(Donnees).Replace("-", "") & " """ & System.Text.Encoding.ASCII.GetString(Donnees).TrimEnd(Chr(0)) & """"
    End Function

End Module
