' Stands in for OscilloscopeModule.CbClientClass, the outside COM module that OscilloscopeWrapper creates and hands its
' wrapper to. It connects through the wrapper (ReferenceToServer), makes the calls that OscilloscopeWrapper's arguments
' name ("read NODE INDEX SUB", "write NODE INDEX SUB HEXBYTES", "config", …, one after the other: ScriptCalls.vb),
' writes each result and each server notification to OscilloscopeModule.log beside the program, then closes the wrapper.
' It returns only when done: it lives in OscilloscopeWrapper's process, so once it returns no OscilloscopeModule process
' is left and the wrapper's watchdog ends the wrapper, as it does when the real module exits.
<System.Runtime.InteropServices.ProgId("OscilloscopeModule.CbClientClass")> _
Public Class CbClientClass

    Private LogFile As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OscilloscopeModule.log")

    Public Sub WrapperReferencement(ByVal Wrapper As Object, ByVal DictionariesPath As String, Optional ByVal CmdArgs As String = "")
        Dim Mots() As String = CmdArgs.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        System.IO.File.WriteAllText(LogFile, "WrapperReferencement " & DictionariesPath & " " & CmdArgs & vbLf)
        Dim ClientNumber As Short = Wrapper.ReferenceToServer()
        Log("ReferenceToServer -> " & ClientNumber)
        If ClientNumber > 0 Then
            RunCalls(Wrapper, Mots, AddressOf Log)
        End If
        Log("CloseWrapper")
        Wrapper.CloseWrapper()
    End Sub

    Public Sub ServerNotification(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String)
        Log("notification " & NotificationType & " " & Param1 & " " & Param2)
    End Sub

    Private Sub Log(ByVal Ligne As String)
        SyncLock Me
            System.IO.File.AppendAllText(LogFile, Ligne & vbLf)
        End SyncLock
    End Sub

End Class
