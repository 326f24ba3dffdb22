'Service WCF du serveur (DriveService.AllDriveServices) : IDriveService au-dessus des modules de 004
Imports System.ServiceModel
Imports DriveInterface
Imports Microsoft.Win32

Public Class AllDriveServices
    Implements IDriveService

    ''' <summary>
    ''' Le travail sur les fenêtres passe par le thread de la première fenêtre ouverte (Form1 du
    ''' serveur) : sous Mono les opérations n'arrivent pas sur ce thread.
    ''' </summary>
    Private Shared Function SurFenetre(ByVal Travail As [Delegate]) As Object
        ' When the caller is not on the first open form's thread, Invoke runs the delegate there
        ' and waits for it, returning its result. Otherwise DynamicInvoke runs it on the calling
        ' thread. The shared flags and client table are only safe to test and set because every
        ' operation passes through here.
        If Application.OpenForms.Count > 0 AndAlso Application.OpenForms(0).InvokeRequired Then Return Application.OpenForms(0).Invoke(Travail)
        Return Travail.DynamicInvoke()
    End Function

    Public Sub New()
        SurFenetre(New Action(AddressOf InitServeur))
    End Sub

    Private Shared Sub InitServeur()
        ' The constructor runs for each service instance, but only the first call does the
        ' initialization; later calls return here.
        If InitializedServer Then Exit Sub
        Dim Valeur As String = Nothing
        Try
            ' A missing key makes OpenSubKey return Nothing and GetValue throw; the error is
            ' swallowed and Valeur stays Nothing, which VB compares equal to "" on the next line.
            Valeur = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").GetValue("Common AppData")
        Catch
        End Try
        If Valeur = "" Then Valeur = Environment.GetEnvironmentVariable("ProgramData")
        ' Appending "" turns Nothing into "", and the trailing separator is cut, so
        ' "C:\ProgramData\" becomes "C:\ProgramData", ready for the "\DriveStudio\..." suffixes
        ' added later.
        AllUsersDataPath = (Valeur & "").Replace("\\", "\").TrimEnd("\"c)
        Var_COM_TIMEOUT = c_COM_TIMEOUT
        FenetreComConfig.UpdateInterface()
        FenetreComConfig.TranslateForm()
        InitializedServer = True
    End Sub

    ''' <summary>
    ''' Le numéro rendu au client est l'indice de sa case dans IdentClient plus 1.
    ''' </summary>
    Public Function Fct_AddClientReference(Optional ByVal WithNotification As Boolean = False) As Short Implements IDriveService.Fct_AddClientReference
        ' OperationContext.Current belongs to the thread running the WCF operation, so the
        ' caller's callback channel is taken here, before the work moves to the form thread.
        Dim Rappel As IDriveCallbackService = OperationContext.Current.GetCallbackChannel(Of IDriveCallbackService)()
        Return SurFenetre(New Func(Of Short)(Function()
                                                 ' There are ten slots and the first one with Number
                                                 ' 0 is taken, so 0 marks a free slot. For example,
                                                 ' with slots 0 and 1 in use, the next client gets
                                                 ' slot 2 and number 3. When all ten are used, the
                                                 ' method returns 0.
                                                 For I As Short = 0 To 9
                                                     If IdentClient(I).Number = 0 Then
                                                         IdentClient(I).Number = I + 1
                                                         IdentClient(I).WithNotification = WithNotification
                                                         IdentClient(I).Callback = Rappel
                                                         NbClients += 1
                                                         Return I + 1
                                                     End If
                                                 Next
                                                 Return 0
                                             End Function))
    End Function

    Public Function Fct_RemoveClientReference(ByVal ClientNumber As Short) As Byte Implements IDriveService.Fct_RemoveClientReference
        Return SurFenetre(New Func(Of Byte)(Function()
                                                ' A number outside 1 to 10, or one whose slot now
                                                ' holds another number, changes nothing. The
                                                ' remaining client count is returned in either case.
                                                If ClientNumber >= 1 AndAlso ClientNumber <= 10 AndAlso IdentClient(ClientNumber - 1).Number = ClientNumber Then
                                                    IdentClient(ClientNumber - 1) = New TypeClient
                                                    NbClients -= 1
                                                End If
                                                Return NbClients
                                            End Function))
    End Function

    Public Function Fct_CommConfig(ByVal ClientNumber As Short, ByRef ComType As SByte, ByRef ComInfos As String, Optional ByVal Langue As Integer = 3) As SByte Implements IDriveService.Fct_CommConfig
        SurFenetre(New Action(Sub()
                                  ' The dialog is skipped while another configuration dialog, a
                                  ' transfer or a restart is running. While ShowDialog blocks,
                                  ' other marshalled calls can still run through the modal loop,
                                  ' and ComConfigEnCours makes them refuse: transfers return 2 and
                                  ' restarts do nothing.
                                  If ComConfigEnCours Or ServerBusy Or SendSDOinProgress Then Exit Sub
                                  ComConfigEnCours = True
                                  Try
                                      ' The language is set before TranslateForm so that the
                                      ' dialog appears in the client's language; 3 is the default.
                                      LangueCourante = Langue
                                      FenetreComConfig.TranslateForm()
                                      FenetreComConfig.ShowDialog()
                                  Finally
                                      ComConfigEnCours = False
                                  End Try
                              End Sub))
        Dim Etat As SByte
        ' The configuration is read after the dialog closes, or right away if it was skipped, so
        ' the caller always gets the current type, infos and state.
        Sub_ReadCommConfig(ComType, ComInfos, Etat)
        Return Etat
    End Function

    Public Sub Sub_ReadCommConfig(ByRef ComType As SByte, ByRef ComInfos As String, ByRef ComState As SByte) Implements IDriveService.Sub_ReadCommConfig
        ComType = CommunicationConfig.PeripheralType
        ComInfos = CommunicationConfig.PeripheralInfos
        ComState = CommunicationConfig.PeripheralState
    End Sub

    ''' <summary>
    ''' Comme le bouton Stop de la fenêtre ; le type reste, pour Sub_RestartPeripheral.
    ''' </summary>
    Public Sub Sub_StopPeripheral() Implements IDriveService.Sub_StopPeripheral
        SurFenetre(New Action(Sub()
                                  ' Type codes 0 to 4 pick the link: RS232, IXXAT CAN, EtherCAT,
                                  ' simulator, USB. Nothing happens unless a link is connected
                                  ' (state 1) and no transfer or restart is running.
                                  If CommunicationConfig.PeripheralState <> 1 Or ServerBusy Or SendSDOinProgress Then Exit Sub
                                  Select Case CommunicationConfig.PeripheralType
                                      Case 0 : RS232_Disconnect()
                                      Case 1 : CAN_IXXAT_Disconnect()
                                      Case 2 : Ethercat_Disconnect()
                                      Case 3 : Simulator_Disconnect()
                                      Case 4 : USB_Disconnect()
                                  End Select
                                  FenetreComConfig.DeverrouillerInterface()
                                  ' State 0 means stopped, not failed (-1), and
                                  ' Sub_RestartPeripheral accepts any state other than 1.
                                  CommunicationConfig.PeripheralState = 0
                                  CommunicationConfig.PeripheralInfos = ""
                              End Sub))
    End Sub

    Public Sub Sub_RestartPeripheral() Implements IDriveService.Sub_RestartPeripheral
        SurFenetre(New Action(Sub()
                                  ' ServerBusy makes transfers return 2 and blocks stops while the
                                  ' connect runs. With a type outside 0 to 4, Ok stays False and
                                  ' the interface is not locked.
                                  If CommunicationConfig.PeripheralState = 1 Or ServerBusy Or ComConfigEnCours Then Exit Sub
                                  ServerBusy = True
                                  Try
                                      Dim Ok As Boolean
                                      Select Case CommunicationConfig.PeripheralType
                                          Case 0 : Ok = RS232_Connect()
                                          Case 1 : Ok = CAN_IXXAT_Connect()
                                          Case 2 : Ok = Ethercat_Connect()
                                          Case 3 : Ok = Simulator_Connect()
                                          Case 4 : Ok = USB_Connect()
                                      End Select
                                      If Ok Then FenetreComConfig.VerrouillerInterface()
                                  Finally
                                      ServerBusy = False
                                  End Try
                              End Sub))
    End Sub

    Public Function Fct_ReadPort(ByVal ClientNumber As Short, ByVal NodeID As Short, ByVal ParamIndex As String, ByVal ParamSubIndex As String, ByRef DataRead() As Byte, Optional ByVal TimeOutValue As Short = 1) As Integer Implements IDriveService.Fct_ReadPort
        Dim Donnees() As Byte = New Byte() {}
        ' NbOctets 0 requests a read. Donnees is captured by the lambda and passed ByRef to
        ' TransfertSDO, so the buffer the send routine fills is visible here after the call.
        Fct_ReadPort = SurFenetre(New Func(Of Integer)(Function() TransfertSDO(ClientNumber, NodeID, ParamIndex, ParamSubIndex, 0, Donnees, TimeOutValue)))
        ' When the send routine leaves the buffer Nothing, the client gets an empty array instead.
        DataRead = If(Donnees, New Byte() {})
    End Function

    Public Function Fct_WritePort(ByVal ClientNumber As Short, ByVal NodeID As Short, ByVal ParamIndex As String, ByVal ParamSubIndex As String, ByRef DataToWrite() As Byte, Optional ByVal TimeOutValue As Short = 1) As Integer Implements IDriveService.Fct_WritePort
        ' Zéro octet ferait une lecture
        If DataToWrite Is Nothing OrElse DataToWrite.Length = 0 Then Return 3
        ' A VB lambda cannot use a ByRef parameter, so the array is copied into a local variable
        ' first.
        Dim Donnees() As Byte = DataToWrite
        Return SurFenetre(New Func(Of Integer)(Function() TransfertSDO(ClientNumber, NodeID, ParamIndex, ParamSubIndex, Donnees.Length, Donnees, TimeOutValue)))
    End Function

    ''' <summary>
    ''' 1 = fait, 2 = serveur occupé, 3 = erreur ou pas de liaison, sinon le code d'abandon SDO.
    ''' Index et sous-index arrivent en hexadécimal ("5804", "04").
    ''' </summary>
    Private Shared Function TransfertSDO(ByVal ClientNumber As Short, ByVal NodeID As Short, ByVal ParamIndex As String, ByVal ParamSubIndex As String, ByVal NbOctets As Integer, ByRef Donnees() As Byte, ByVal TimeOutValue As Short) As Integer
        ' The not-connected check comes before the busy check, so with no link the answer is 3
        ' even when a flag is set.
        If CommunicationConfig.PeripheralState <> 1 Then Return 3
        If ServerBusy Or SendSDOinProgress Or ComConfigEnCours Then Return 2
        Dim Ok As Boolean
        SendSDOinProgress = True
        ' The abort code is reset so that a code left over from an earlier transfer is not
        ' returned for this one.
        AbortCode = 0
        Try
            ' For example, "5804" gives 22532 and "04" gives 4. Text that is not hexadecimal, or a
            ' sub-index above FF, throws; the error is logged and the method returns 3.
            Dim Index As UShort = Convert.ToUInt16(ParamIndex, 16)
            Dim SousIndex As UShort = Convert.ToByte(ParamSubIndex, 16)
            Dim Case_Client As Short = ClientNumber - 1
            ' The timeout is also stored in the shared value. For EtherCAT it is narrowed to a
            ' byte, so a value above 255 throws and ends as result 3.
            Var_COM_TIMEOUT = TimeOutValue
            Select Case CommunicationConfig.PeripheralType
                Case 0 : Ok = Send_RS_SDO(Case_Client, NodeID, Index, SousIndex, NbOctets, Donnees)
                Case 1 : Ok = Send_IXXAT_SDO(Case_Client, NodeID, Index, SousIndex, NbOctets, Donnees)
                Case 2 : Ok = Send_Ethercat_SDO(Case_Client, NodeID, Index, SousIndex, NbOctets, Donnees, CByte(TimeOutValue))
                Case 3 : Ok = Send_SIMULATOR_SDO(Case_Client, NodeID, Index, SousIndex, NbOctets, Donnees)
                Case 4 : Ok = Send_USB_SDO(Case_Client, NodeID, Index, SousIndex, NbOctets, Donnees)
            End Select
        Catch ex As Exception
            Ok = False
            MessageToLogFile("TransfertSDO " & ParamIndex & "/" & ParamSubIndex & " failed (" & ex.Message & ")")
        Finally
            SendSDOinProgress = False
        End Try
        If Ok Then Return 1
        ' A failed transfer returns the abort code when the send routine set one, and 3 otherwise.
        If AbortCode <> 0 Then Return AbortCode
        Return 3
    End Function

    ''' <summary>
    ''' Un client dont le canal est mort est retiré.
    ''' </summary>
    Public Sub Sub_NotifyAllClients(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String) Implements IDriveService.Sub_NotifyAllClients
        SurFenetre(New Action(Sub()
                                  ' A notification that arrives while another is being sent is
                                  ' dropped, not queued.
                                  If NotificationEnCours Then Exit Sub
                                  NotificationEnCours = True
                                  Try
                                      For I As Integer = 0 To 9
                                          If IdentClient(I).Number <> 0 AndAlso IdentClient(I).WithNotification Then
                                              Try
                                                  ' When a client's callback throws, its slot is freed
                                                  ' and the count reduced, so later notifications skip
                                                  ' it.
                                                  IdentClient(I).Callback.Sub_ServerNotification(NotificationType, Param1, Param2)
                                              Catch
                                                  IdentClient(I) = New TypeClient
                                                  NbClients -= 1
                                              End Try
                                          End If
                                      Next
                                  Finally
                                      NotificationEnCours = False
                                  End Try
                              End Sub))
    End Sub

    Public Function Fct_VersionsInfos() As String Implements IDriveService.Fct_VersionsInfos
        Dim Cle As RegistryKey = Registry.Users.OpenSubKey(".DEFAULT\Software\DriveServer\Infos")
        ' A missing key gives an empty server version. GetValue with a default gives "" when only
        ' the value is missing.
        Return "DriveService " & GetType(AllDriveServices).Assembly.GetName().Version.ToString() & ", DriveServerVersion " & If(Cle Is Nothing, "", Cle.GetValue("DriveServerVersion", ""))
    End Function

    ''' <summary>
    ''' Bits des droits et options lus dans DriveServer.ini : 1 IXXAT, 2 EtherCAT, 4 USB,
    ''' 8 RSmonitoring, 16 LogFile, 32 EtherCAT_Dev.
    ''' </summary>
    Public Function Fct_ReadServerFeatures() As UInt32 Implements IDriveService.Fct_ReadServerFeatures
        ' The flags are ORed together; for example, IXXAT and LogFile alone give 1 Or 16 = 17.
        Return If(FenetreComConfig.IXXATAutorized, 1UI, 0UI) Or If(FenetreComConfig.EthercatAutorized, 2UI, 0UI) Or If(FenetreComConfig.USBAutorized, 4UI, 0UI) Or
               If(RSmonitoring, 8UI, 0UI) Or If(Logfile, 16UI, 0UI) Or If(EtherCAT_Dev, 32UI, 0UI)
    End Function
End Class
