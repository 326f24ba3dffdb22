Imports System.Reflection
Imports System.Text
Imports Xunit

''' <summary>
''' Tests the GardeVia and OscilloscopeWrapper CbWrapperClass types against a drive server. Each
''' test connects, puts a ModuleRecorder into GlobalVars.ObjVB6Module so that callbacks meant for
''' the module can be read back, and then checks return codes and returned bytes. The tests share
''' static GlobalVars fields, so the Server collection keeps them from running in parallel. The last
''' test opens its own host and aborts it, then uses Arrete to check the wrapper's stop timer.
''' </summary>
<Collection("Server")>
Public Class WrapperTests

    ''' <summary>GardeVia connects as FrmCommande does, then its module reads and writes through CbWrapperClass.</summary>
    <Fact>
    Public Sub GardeViaWrapperReadsWritesAndForwardsProgress()
        ' ReferenceToServer is non-public on FrmCommande, so it is called by reflection on a new
        ' form. The Object result is narrowed to Short, and a positive value counts as connected.
        Dim Numero As Short = GetType(GardeVia.FrmCommande).GetMethod("ReferenceToServer", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New GardeVia.FrmCommande, Nothing)
        Assert.True(Numero > 0)
        Dim Recorder As New ModuleRecorder
        ' The recorder must be in place before any call that forwards progress to ObjVB6Module.
        GardeVia.GlobalVars.ObjVB6Module = Recorder
        Dim Wrapper As New GardeVia.CbWrapperClass
        Dim Type As SByte, Infos As String = Nothing, Etat As SByte
        Wrapper.ReadCommConfiguration(Type, Infos, Etat)
        ' Both values are compared as one Integer array, so a single assertion checks the type and
        ' the state.
        Assert.Equal({3, 1}, {CInt(Type), CInt(Etat)})
        Assert.Equal("Simulator", Infos)

        ' Node 1's file name object holds DRIVEPAR.TXT; the segmented upload ends with a progress report.
        Dim Lu() As Byte = Nothing
        Assert.Equal(1, Wrapper.ReadPort(1, "5F40", "00", Lu, GardeVia.CbWrapperClass.DataTypes.VisibleString))
        Assert.Equal("DRIVEPAR.TXT", Encoding.ASCII.GetString(Lu))
        ' The 12 in the progress report equals the byte count of DRIVEPAR.TXT.
        Assert.Equal("progress 12 0", Recorder.Suivant())

        ' One byte written and read back as 16 and 32 bits is padded with zeros.
        Assert.Equal(1, Wrapper.WritePort(2, "5F40", "00", New Byte() {&H41}, GardeVia.CbWrapperClass.DataTypes.VisibleString))
        ' Node 2 is used so that this write leaves node 1's file name alone, and Lu is reused as
        ' the ByRef output.
        Assert.Equal(1, Wrapper.ReadPort(2, "5F40", "00", Lu, GardeVia.CbWrapperClass.DataTypes.Unsigned16))
        Assert.Equal(New Byte() {&H41, 0}, Lu)
        Assert.Equal(1, Wrapper.ReadPort(2, "5F40", "00", Lu, GardeVia.CbWrapperClass.DataTypes.Integer32))
        Assert.Equal(New Byte() {&H41, 0, 0, 0}, Lu)
    End Sub

    ''' <summary>OscilloscopeWrapper's module connects through ReferenceToServer and is told of notifications.</summary>
    <Fact>
    Public Sub OscilloscopeWrapperRegistersReadsWritesAndForwardsNotifications()
        Dim Wrapper As New OscilloscopeWrapper.CbWrapperClass
        Dim Recorder As New ModuleRecorder
        OscilloscopeWrapper.GlobalVars.ObjVB6Module = Recorder
        Assert.True(Wrapper.ReferenceToServer() > 0)
        Dim Type As SByte, Infos As String = Nothing, Etat As SByte
        Wrapper.ReadCommConfiguration(Type, Infos, Etat)
        Assert.Equal({3, 1}, {CInt(Type), CInt(Etat)})

        Dim Lu() As Byte = Nothing
        Assert.Equal(1, Wrapper.WritePort(3, "5F40", "00", Encoding.ASCII.GetBytes("AB"), OscilloscopeWrapper.CbWrapperClass.DataTypes.VisibleString))
        Assert.Equal(1, Wrapper.ReadPort(3, "5F40", "00", Lu, OscilloscopeWrapper.CbWrapperClass.DataTypes.Unsigned32))
        ' "AB" is two bytes, so reading it as Unsigned32 gives four bytes with two zero bytes of
        ' padding.
        Assert.Equal(New Byte() {&H41, &H42, 0, 0}, Lu)

        ' Any client's notification reaches every client registered with notifications.
        Dim Autre As New GardeVia.CbWrapperClass
        ' GardeVia's client is connected as well, so two clients are registered and Autre's
        ' notification must reach this test's recorder.
        GetType(GardeVia.FrmCommande).GetMethod("ReferenceToServer", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New GardeVia.FrmCommande, Nothing)
        Autre.NotifyAllClients(7, "P1", "P2")
        Assert.Equal("notification 7 P1 P2", Recorder.Suivant())
        ' The client is unregistered so that it is not left registered for later tests.
        Wrapper.UnReferenceFromServer()
    End Sub

    ''' <summary>With the server gone, calls give ServerError (3) and start the 10 s stop of the wrapper.</summary>
    <Fact>
    Public Sub CallWithServerGoneReturnsServerErrorAndStartsCleanup()
        ' The host exists only so that the channel has an endpoint to connect to. Aborting it
        ' right after CreateChannel leaves every call facing a missing server.
        Dim Hote As New ServiceModel.ServiceHost(GetType(DriveService.AllDriveServices))
        Hote.AddServiceEndpoint(GetType(DriveInterface.IDriveService), New ServiceModel.NetTcpBinding(ServiceModel.SecurityMode.None), "net.tcp://localhost:18615/DriveServer")
        Hote.Open()
        GardeVia.GlobalVars.myService = New ServiceModel.DuplexChannelFactory(Of DriveInterface.IDriveService)(New ServiceModel.InstanceContext(New GardeVia.CbCallbackClass), "NetTcpBinding_IDriveService", New ServiceModel.EndpointAddress("net.tcp://localhost:18615/DriveServer")).CreateChannel()
        Hote.Abort()
        ' Both wrappers share the one broken channel.
        OscilloscopeWrapper.GlobalVars.myService = GardeVia.GlobalVars.myService
        ' The timers are cleared so that Arrete only sees timers started by the calls below.
        GardeVia.GlobalVars.TimerStopWrapper = Nothing
        OscilloscopeWrapper.GlobalVars.TimerStopWrapper = Nothing
        Dim Lu() As Byte = Nothing
        Assert.Equal(3, New GardeVia.CbWrapperClass().ReadPort(1, "5F40", "00", Lu, GardeVia.CbWrapperClass.DataTypes.VisibleString))
        Assert.Equal(3, New OscilloscopeWrapper.CbWrapperClass().WritePort(1, "5F40", "00", New Byte() {1}, OscilloscopeWrapper.CbWrapperClass.DataTypes.Unsigned8))
        Assert.True(Arrete(Function() GardeVia.GlobalVars.TimerStopWrapper))
        Assert.True(Arrete(Function() OscilloscopeWrapper.GlobalVars.TimerStopWrapper))
    End Sub

    ' Waits for the cleanup thread's timer and stops it before it ends the test run.
    Private Function Arrete(ByVal Minuteur As Func(Of System.Timers.Timer)) As Boolean
        ' Fifty checks 100 ms apart give the cleanup thread about 5 s to start its timer.
        For i As Integer = 1 To 50
            If Minuteur() IsNot Nothing AndAlso Minuteur().Enabled Then
                Minuteur().Stop()
                ' The timer is stopped before its interval is checked, so the 10000 ms stop never
                ' fires during the run.
                Return Minuteur().Interval = 10000
            End If
            Threading.Thread.Sleep(100)
        Next
        ' False means no enabled timer appeared within the wait.
        Return False
    End Function
End Class
