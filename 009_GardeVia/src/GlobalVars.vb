Imports System.Threading
''' <summary>
''' These are shared by every wrapper instance, so the process has one connection and one client
''' number.
''' </summary>
Module GlobalVars

    Public myChannel As DriveInterface.IDriveService 'IDriveService
    Public myChannelFactory As System.ServiceModel.ChannelFactory(Of DriveInterface.IDriveService)
    Public myService As DriveInterface.IDriveService
    Public MyClientIP As String
    Public MyClientNumber As Short
    Public CommConfig As DriveInterface.CommConfig
    Public ClientCallback As DriveInterface.IDriveCallbackService
    ''' <summary>
    ''' TacheArretWrapper contacts the service only while this is True.
    ''' </summary>
    Public ConnectedOnServer As Boolean
    ''' <summary>
    ''' This is the late-bound target of progress callbacks.
    ''' </summary>
    Public ObjVB6Module As Object

    Public TimerStopWrapper As System.Windows.Forms.Timer

End Module
