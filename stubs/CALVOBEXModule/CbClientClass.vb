' Stands in for CALVOBEXModule.CbClientClass, the outside COM module that GardeVia creates and hands its wrapper to. It
' makes through the wrapper the calls that GardeVia's arguments name ("read NODE INDEX SUB", "write NODE INDEX SUB
' HEXBYTES", "config", "stop", "restart", "notify TYPE PARAM1 PARAM2", one after the other: ScriptCalls.vb), writes each
' result and each progress report to CALVOBEXModule.log beside the program, then closes the wrapper. It returns only
' when done: it lives in GardeVia's process, so once it returns no CALVOBEXModule process is left and GardeVia's
' watchdog ends GardeVia, as it does when the real module exits.
<System.Runtime.InteropServices.ProgId("CALVOBEXModule.CbClientClass")> _
Public Class CbClientClass

    Private LogFile As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CALVOBEXModule.log")

    Public Sub WrapperReferencement(ByVal Wrapper As Object, ByVal DictionariesPath As String, Optional ByVal CmdArgs As String = "")
        Dim Mots() As String = CmdArgs.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        System.IO.File.WriteAllText(LogFile, "WrapperReferencement " & DictionariesPath & " " & CmdArgs & vbLf)
        RunCalls(Wrapper, Mots, AddressOf Log)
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

End Class
