' Holds the oscilloscope's shared state as Public module fields: screen layout, eight acquisition
' channel slots, trigger and cursor flags, configuration snapshots, a notification table and the
' handles to the drive service. Most groups are value-type structures. Assigning one structure to
' another copies its scalar fields, but array fields such as ConfigStruct.Channel and
' ChannelStruct.Points stay shared between the copies. Arrays declared without a size stay Nothing
' until code allocates them.
Imports System.IO.Ports
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Module GlobalVariable
#Region "Oscilloscope version"
    Public Const OscilloVersion As String = "2.8"
#End Region

#Region "Global Variables"
    Public HelpFilePath As String = ""
    Public MyFrmOscillo As FrmOscillo

    Public SkipSplashscreen As Boolean = False
    Public AutorangeActive As Boolean = True
    Public SelectObjectWindowEnlarged As Boolean = False

    Structure ScreenType
        Dim BackColor As Color              'Affichage X
        Dim GridColor As Color
        Dim VerticalGrid As Boolean             'Grille verticale
        Dim HorizontalGrid As Boolean           'Grille Horizontale
        Dim Legend As Boolean
        Dim Origin As Boolean
        Dim X_Minimum As Integer            'Valeur Minimale de l'axe X
        Dim X_Maximum As Integer            'Valeur Maximale de l'axe X
        Dim Y_Minimum As Integer            'Valeur Minimale de l'axe Y
        Dim Y_Maximum As Integer            'Valeur Maximale de l'axe Y
        Dim Width As Integer
        Dim Height As Integer
        Dim Top As Integer
        Dim Left As Integer
        Dim Thickness As Integer        'Epaisseur
        Dim Plot As Integer                 'Nombre de point
    End Structure
    ''' <summary>
    ''' Screen is a field, not a property, so its members can be assigned in place, for example
    ''' Screen.X_Maximum.
    ''' </summary>
    Public Screen As ScreenType

    ''' <summary>
    ''' The X and Y axes both span 0 to 5000 steps, and the constants fix those bounds.
    ''' </summary>
    Public Const AXIS_X_Min As Integer = 0
    Public Const AXIS_X_Max As Integer = 5000                'Valeur en pas de l'axe X
    Public Const AXIS_Y_Min As Integer = 0
    Public Const AXIS_Y_Max As Integer = 5000                'Valeur en pas de l'axe Y

    Structure TypeClipBoard
        Dim MyText As String
        Dim MyBmp As Bitmap
    End Structure

    Public MyClipBoard As TypeClipBoard

    Enum PossibleLanguage As Integer
        FR = 0
        DE = 1
        IT = 2
        GB = 3
        DK = 4
        ES = 5
        NL = 6
    End Enum

    ''' <summary>
    ''' Until assigned, this holds the default 0, which is FR.
    ''' </summary>
    Public CurrentLanguage As PossibleLanguage



#End Region

#Region "Start-up parameters"
    Public ConnectedDevicesInProject As String

#End Region

#Region "Management of mouse buttons"
    Public MouseLeftButtonPressed As Boolean = False
    Public MouseRightButtonPressed As Boolean = False

#End Region

#Region "Acquisition channel 8"
    Structure ChannelStruct
        Dim DeviceName As String
        Dim DeviceNodeID As Integer
        Dim DeviceSerialNumber As UInteger
        Dim DeviceChannelNumber As Integer
        Dim SignalIndex As Integer
        Dim SignalSubIndex As Integer
        Dim SignalName As String
        Dim SignalUnit As String
        Dim SignalType As String
        Dim SignalLength As Integer
        Dim SignalMinimumValue As Double
        Dim signalMaximumValue As Double
        ''' <summary>
        ''' Points is an array reference, so copying a ChannelStruct does not duplicate the samples.
        ''' </summary>
        Dim Points As Double()
        Dim PointsNbr As Integer
        Dim MinimumSamplingTime As Double
        Dim BufferLen As Integer
        Dim SamplingFactor As Double
        Dim Selected As Boolean
        Dim TriggerSource As Boolean
        Dim DisplayParameters As DisplayStruct
    End Structure
    ''' <summary>
    ''' VB upper bound 7 gives eight slots, indexed 0 to 7. Their strings and Points arrays start as
    ''' Nothing.
    ''' </summary>
    Public Channel(7) As ChannelStruct


    Structure DisplayStruct
        Dim Mask As String                      'Formatage d'affichage
        Dim Signe As Integer                    'inversion d'affichage
        Dim ScaleFactor As Double
        Dim UnitFactor As Double
        Dim Offset As Double                    'Offset
        Dim Color As System.Drawing.Color      'Couleur Affichage
    End Structure

    ''' <summary>
    ''' Inside this module the name Cursor resolves to this structure rather than to the Windows
    ''' Forms Cursor class, so TriggerPosX and the fields after it are this type.
    ''' </summary>
    Structure Cursor
        Dim Selected As Boolean
    End Structure

#End Region

#Region "Channel programming"
    Structure ChannelProgStruct
        Dim DeviceSerialNumber As UInteger
        Dim NbrChannelToProgram As Integer
    End Structure
    ''' <summary>
    ''' Like Channel, this has eight entries, indices 0 to 7.
    ''' </summary>
    Public ChannelProg(7) As ChannelProgStruct

#End Region

#Region "flag management"
    Public NoEvent As Boolean = False
    Public LoadCompleted As Boolean = False
    Public ProjectMode As Boolean = False

#End Region

#Region "Trigger management"
    Public NodeIDAxeTrig As Short
    Public PCChannelTrigNbr As Integer                'Numéro du canal trig (1 à 16) pour un PC
    Public DriveChannelTrigNbr As Integer             'Numéro du canal trig (1 à 4) pour un Drive
    Public TriggerPosX As Cursor
    Public TriggerPosY As Cursor
    Public CursorT1 As Cursor
    Public CursorT2 As Cursor

#End Region

#Region "Configuration management"
    Public FileProjectPath As String = ""
    ''' <summary>
    ''' CurrentConfiguration, SaveCurrentConfiguration and ConfigurationInTest are independent
    ''' copies for scalar fields only. If one is assigned from another, both share the same Channel
    ''' array until it is reallocated.
    ''' </summary>
    Public CurrentConfiguration As ConfigStruct
    Public SaveCurrentConfiguration As ConfigStruct
    Public ConfigurationInTest As ConfigStruct
    Public Const MaxConfigBlocs As Integer = 50
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until a ReDim or an assignment gives it an array.
    ''' </summary>
    Public FileConfigurationContent() As ConfigStruct


    Structure ConfigStruct
        ''' <summary>
        ''' This has no size, so it is Nothing in a fresh ConfigStruct and must be allocated before
        ''' any element is written.
        ''' </summary>
        Dim Channel() As ChannelConfigStruct

        Dim TriggerSourceIndex As Integer
        Dim TriggerLevel As Double
        Dim TriggerDelay As Double
        Dim TriggerTypeIndex As Integer
        Dim TriggerMask As String
        Dim TimeBaseIndex As Integer

    End Structure

    Structure ChannelConfigStruct
        Dim DeviceNodeID As Integer
        Dim DeviceName As String
        Dim DeviceSerialNumber As UInteger
        Dim DeviceChannelNumber As Integer
        Dim SignalIndex As Integer
        Dim SignalSubIndex As Integer
        Dim SignalName As String
        Dim SignalLength As Integer
        Dim SignalRange As String
        Dim SignalType As String
        Dim SignalUnit As String

    End Structure

#End Region

#Region " Cliquable zone of the info text"
    Public DefaultSignalText As String = "--> Click left to select a signal / Click right to set to Off"
#End Region

#Region "Management of Event Messages"
    Public NumberOfSelectedChannel As Integer               'MVC Nbr de Variable sélectionnée
    Public NotificationTreatmentInProgress As Boolean = False
    ''' <summary>
    ''' The members start at 1, so a field of this type that is never assigned holds 0. That value
    ''' matches none of the names, not even None.
    ''' </summary>
    Enum EnumAction As Integer
        Zoom = 1
        Selection = 2
        Displacement = 3
        None = 4
    End Enum
    ''' <summary>
    ''' Until assigned, this holds 0, which is none of the EnumAction members.
    ''' </summary>
    Public ActionToScreen As EnumAction
    Structure MemoNotificationType
        Dim NotificationType As Integer
        Dim Param1 As String
        Dim Param2 As String
        Dim InProgress As Boolean
    End Structure
    ''' <summary>
    ''' An upper bound of 10 gives eleven entries, indices 0 to 10.
    ''' </summary>
    Public TabNotification(10) As MemoNotificationType
#End Region

#Region "Connection to the server and the devices"
    'Dossier de données commun (sans \DriveStudio), trouvé au chargement de FrmOscillo
    Public AllUsersDataPath As String = ""
    ''' <summary>
    ''' This is a WCF ChannelFactory for the DriveInterface.IDriveService contract. The channels it
    ''' creates implement that interface, the type held by myService.
    ''' </summary>
    Public myChannelFactory As System.ServiceModel.ChannelFactory(Of DriveInterface.IDriveService)
    Public myService As DriveInterface.IDriveService
    Public MyClientNumber As Short
    Public ConnectedOnServer As Boolean = False
    ''' <summary>
    ''' This flag and ConnectedOnServer start False and are independent, so connection to the server
    ''' does not imply that any drive is connected.
    ''' </summary>
    Public AtLeastOneDriveConnected As Boolean = False
    Structure DeviceStruct
        Dim NodeID As Short
        Dim DeviceName As String
        Dim SerialNumber As UInteger
        Dim MultiAxisDevice As Boolean
        Dim MinimumSamplingTime As Double      'Période d'échantillonnage minimale (unité de TimeBase)
        Dim BufferLen As Integer                'Nombre d'échantillons par voie du scope
    End Structure
    ''' <summary>
    ''' Drives found by ConnectToDevices; empty (upper bound -1) when none.
    ''' </summary>
    Public DeviceList(-1) As DeviceStruct
#End Region

End Module
