Module GlobalDeclarations

    ''' <summary>
    ''' ANSI variant. nSize must not exceed the StringBuilder capacity.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer


    Public FenetreComConfig As ComConfig = New ComConfig() 'Creates the com config window
    Public Const c_COM_TIMEOUT As Int16 = 1 'Communication timeout value
    Public Var_COM_TIMEOUT As Single 'Current communication timeout value
    Public NbClients As Integer 'Number of clients

    Public LastPeripheralType As String = String.Empty
    ''' <summary>
    ''' Five slots, 0 to 4. EtherCAT restore reads slots 0 to 3.
    ''' </summary>
    Public LastPeripheralParam(4) As String

    Public CommunicationConfig As DriveInterface.CommConfig


    ''' <summary>
    ''' Stored in IdentClient at indices 0 to 9. ClientNumber passed to Send_Ethercat_SDO must stay
    ''' in that range.
    ''' </summary>
    Public Structure TypeClient
        Dim Number As Short
        Dim WithNotification As Boolean
        Dim Callback As DriveInterface.IDriveCallbackService
    End Structure

    Public Structure TypeDevice
        Dim NodeID As Int16
        Dim FilesPath As String
    End Structure

    'Clients informations: max 10clients
    Public IdentClient(9) As TypeClient


    'COBID for SDO radios
    Public SDO_TX As Integer
    Public SDO_RX As Integer

    'SDO Config
    'ID for RX channel
    Public SDO_RX_COB_ID As Integer
    'ID for TX channel
    Public SDO_TX_COB_ID As Integer


    ' Buffer de stockage 
    Public IndexBufferLecture As Integer

    'Server busy management
    Public ServerBusy As Boolean = False

    'Notification last execution state
    Public NotificationEnCours As Boolean = False

    'communication config last execution state
    Public ComConfigEnCours As Boolean = False

    'SDO last execution state
    Public SendSDOinProgress As Boolean = False

    'Server global initialization
    Public InitializedServer As Boolean = False

    Public AllUsersDataPath As String
    ''' <summary>
    ''' Holds only SDO abort codes with bit 31 clear, so the UInt32 value always fits.
    ''' </summary>
    Public AbortCode As Int32

    ''' <summary>
    ''' Passed to Translate to pick the message language.
    ''' </summary>
    Public LangueCourante As Integer = 3 ' 1=Français,3=Anglais

    Public RSmonitoring As Boolean = False ' IsRSrunning
    Public Logfile As Boolean = False 'Create wrapper log file
    ''' <summary>
    ''' When True, the connection type and addressing type combos are shown in the com config
    ''' window.
    ''' </summary>
    Public EtherCAT_Dev As Boolean = False ' Ethercat dev option
    Public InitLogFile As Boolean = False 'First log file initialization


End Module
