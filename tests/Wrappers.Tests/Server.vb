Imports System.ServiceModel
Imports System.Threading
Imports Xunit

''' <summary>
''' The server as DriveHost runs it: a window thread (AllDriveServices does its work on the first open form),
''' ServiceHost(GetType(AllDriveServices)) on the test endpoint, and the simulator connected on that thread.
''' </summary>
Public Class ServerFixture
    Implements IDisposable
    Public Host As ServiceHost
    Public Fenetre As Form

    Public Sub New()
        ' Common AppData as the installer sets it: the server reads it when its service starts.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").SetValue("Common AppData", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        Dim Pret As New ManualResetEvent(False)
        Dim T As New Thread(Sub()
                                Fenetre = New Form With {.Opacity = 0, .ShowInTaskbar = False}
                                AddHandler Fenetre.Shown, Sub() Pret.Set()
                                Application.Run(Fenetre)
                            End Sub)
        T.SetApartmentState(ApartmentState.STA)
        T.Start()
        Pret.WaitOne()
        Fenetre.Invoke(New Action(Sub() GetType(DriveService.AllDriveServices).Assembly.GetType("DriveService.SimulatorManagement").GetMethod("Simulator_Connect").Invoke(Nothing, Nothing)))
        Host = New ServiceHost(GetType(DriveService.AllDriveServices))
        Host.AddServiceEndpoint(GetType(DriveInterface.IDriveService), New NetTcpBinding(SecurityMode.None), "net.tcp://localhost:18614/DriveServer")
        Host.Open()
        ' The wrappers find the server running: it is this process.
        OscilloscopeWrapper.GlobalVars.DriveServerNameKey = Process.GetCurrentProcess().ProcessName
        GardeVia.GlobalVars.DriveServerNameKey = Process.GetCurrentProcess().ProcessName
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Abort()
        Fenetre.Invoke(New Action(AddressOf Fenetre.Close))
    End Sub
End Class

<CollectionDefinition("Server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class

''' <summary>What a module receives from its wrapper's callback class.</summary>
Public Class ModuleRecorder
    Public Recu As New Concurrent.BlockingCollection(Of String)
    Public Sub ServerCommandProgress(ByVal TotalBytes As Integer, ByVal RemainingBytes As Integer)
        Recu.Add("progress " & TotalBytes & " " & RemainingBytes)
    End Sub
    Public Sub ServerNotification(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String)
        Recu.Add("notification " & NotificationType & " " & Param1 & " " & Param2)
    End Sub
    Public Function Suivant() As String
        Dim Texte As String = Nothing
        Recu.TryTake(Texte, 5000)
        Return Texte
    End Function
End Class
