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

    Public TimerStopWrapper As System.Timers.Timer

    ''' <summary>
    ''' Data folder: &lt;Common AppData&gt;\DriveStudio.
    ''' </summary>
    Public AllUsersDataPath As String
    ''' <summary>
    ''' Language index given to Translate: 3 = English, the default.
    ''' </summary>
    Public LangueCourante As Integer = 3
    ''' <summary>
    ''' Read from HKEY_USERS\.Default\Software\DriveServer\Infos: the server's process name (no .exe), its exe's
    ''' full path and the dictionaries folder handed on to the module.
    ''' </summary>
    Public DriveServerNameKey As String
    Public DriveServerPathKey As String
    Public DictionariesPathKey As String
    Public DriveServerStarted As Boolean
    ''' <summary>
    ''' The wrapper instance handed to the module.
    ''' </summary>
    Public objWrapperInstance As Object

End Module
