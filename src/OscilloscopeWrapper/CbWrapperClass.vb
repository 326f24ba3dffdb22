''' <summary>
''' Exposes, under a COM ProgId, a client over a duplex WCF drive service that keeps its state in
''' GlobalVars. ReferenceToServer must run first: it starts the server process if needed, builds the
''' shared channel factory with a CbCallbackClass callback, and registers to get
''' GlobalVars.MyClientNumber. CommConfiguration, ReadPort and WritePort pass that number to
''' GlobalVars.myService. When a service call throws, the four service wrappers return an error
''' value and start GlobalProc.CleanAllProcess on a new thread. UnReferenceFromServer and
''' CloseWrapper end the session, and CloseWrapper also terminates the process.
''' </summary>
<System.Runtime.InteropServices.ProgId("OscilloscopeWrapper.CbWrapperClass")> _
Public Class CbWrapperClass

    Public Function CommConfiguration(ByRef PeripheralType As SByte, ByRef PeripheralInfos As String, Optional ByVal Langue As Integer = 3) As Boolean
        Dim ThreadCleanAllProcess As System.Threading.Thread
        Try
            ' Sends the type and infos held in GlobalVars.CommConfig, not the caller's arguments,
            ' which act only as outputs.
            GlobalVars.CommConfig.PeripheralState = GlobalVars.myService.Fct_CommConfig(GlobalVars.MyClientNumber, GlobalVars.CommConfig.PeripheralType, GlobalVars.CommConfig.PeripheralInfos, Langue)

            ' Only state 1 counts as success; any other value returns False with outputs 0 and an
            ' empty string.
            If GlobalVars.CommConfig.PeripheralState = 1 Then
                CommConfiguration = True
                PeripheralType = GlobalVars.CommConfig.PeripheralType
                PeripheralInfos = GlobalVars.CommConfig.PeripheralInfos
            Else
                CommConfiguration = False
                PeripheralType = 0
                PeripheralInfos = ""
            End If
        Catch ex As Exception
            CommConfiguration = False
            PeripheralType = 0
            PeripheralInfos = ""
            ' Cleanup runs on its own thread, so the caller gets False without waiting for it.
            ThreadCleanAllProcess = New System.Threading.Thread(AddressOf GlobalProc.CleanAllProcess)
            ThreadCleanAllProcess.Start()
        End Try
    End Function
    Public Sub ReadCommConfiguration(ByRef PeripheralType As SByte, ByRef PeripheralInfos As String, ByRef PeripheralState As SByte)
        Dim ThreadCleanAllProcess As System.Threading.Thread
        Try
            ' The outputs are copied from the GlobalVars.CommConfig fields given to the call.
            GlobalVars.myService.Sub_ReadCommConfig(GlobalVars.CommConfig.PeripheralType, GlobalVars.CommConfig.PeripheralInfos, GlobalVars.CommConfig.PeripheralState)
            PeripheralType = GlobalVars.CommConfig.PeripheralType
            PeripheralInfos = GlobalVars.CommConfig.PeripheralInfos
            PeripheralState = GlobalVars.CommConfig.PeripheralState
        Catch ex As Exception
            PeripheralType = 0
            PeripheralInfos = ""
            ' State -1 tells the caller that the service call threw.
            PeripheralState = -1
            ThreadCleanAllProcess = New System.Threading.Thread(AddressOf GlobalProc.CleanAllProcess)
            ThreadCleanAllProcess.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the client number, or 0 if the server could not be started or registration gave no
    ''' positive number. An exception while connecting shows a message and ends the application
    ''' instead of returning.
    ''' </summary>
    Public Function ReferenceToServer() As Short
        Dim RetCode As Short
        Dim CallBackClass As ServiceModel.InstanceContext
        Dim procs As Process()
        Dim myNewProc As Process
        RetCode = 0
        GlobalVars.DriveServerStarted = False
        Try
            ' A running process named DriveServerNameKey is reused; otherwise DriveServerPathKey
            ' is launched. Close only frees the Process object, and the server keeps running.
            procs = System.Diagnostics.Process.GetProcessesByName(GlobalVars.DriveServerNameKey)

            If procs.Length = 0 Then
                myNewProc = New Process()
                myNewProc.StartInfo.FileName = GlobalVars.DriveServerPathKey
                myNewProc.Start()
                myNewProc.Close()
                GlobalVars.DriveServerStarted = True
            Else
                GlobalVars.DriveServerStarted = True
            End If

        Catch ex As Exception
            GlobalVars.DriveServerStarted = False
        End Try

        If GlobalVars.DriveServerStarted = True Then
            Try
                CallBackClass = New ServiceModel.InstanceContext(New CbCallbackClass)

                ' Binding and address come from the configured endpoint
                ' NetTcpBinding_IDriveService.
                GlobalVars.myChannelFactory = New ServiceModel.DuplexChannelFactory(Of DriveInterface.IDriveService)(CallBackClass, "NetTcpBinding_IDriveService")

                GlobalProc.RegisterOnServer()
                ' A non-positive client number means registration failed, so the factory is
                ' aborted and 0 returned.
                If GlobalVars.MyClientNumber > 0 Then
                    GlobalVars.ConnectedOnServer = True
                    RetCode = GlobalVars.MyClientNumber
                Else
                    GlobalVars.myChannelFactory.Abort()
                End If

            Catch ex As System.Exception
                MsgBox(GlobalProc.Translate(GlobalVars.LangueCourante, "Wrapper", "Messages", 9), MsgBoxStyle.Critical, GlobalProc.Translate(GlobalVars.LangueCourante, "Wrapper", "Messages", 10))
                ' If already registered, the server is asked to drop this client; either result
                ' leads to the same abort, and End follows.
                If GlobalVars.ConnectedOnServer = True Then
                    If GlobalVars.myService.Fct_RemoveClientReference(GlobalVars.MyClientNumber) = 0 Then
                        GlobalVars.myChannelFactory.Abort()
                    Else
                        GlobalVars.myChannelFactory.Abort()
                    End If
                End If
                End
            End Try
        End If
        Return RetCode
    End Function
    Public Sub UnReferenceFromServer()

        Try
            ' Nothing is sent when not connected. Exceptions are discarded and leave
            ' ConnectedOnServer unchanged.
            If GlobalVars.ConnectedOnServer = True Then
                If GlobalVars.myService.Fct_RemoveClientReference(GlobalVars.MyClientNumber) = 0 Then
                    GlobalVars.myChannelFactory.Close()
                    GlobalVars.myChannelFactory.Abort()
                Else
                    GlobalVars.myChannelFactory.Close()
                    GlobalVars.myChannelFactory.Abort()
                End If
                GlobalVars.ConnectedOnServer = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function ReadPort(ByVal NodeID As Short, ByVal IndexParam As String, ByVal SousIndexParam As String, ByRef DonneesLues As Byte(), ByVal TypeParam As DataTypes, Optional ByVal TimeOutValue As Short = 1) As Integer
        Dim cpt As Short
        Dim ThreadCleanAllProcess As System.Threading.Thread
        Try
            ' The service's return code is passed back as is. TypeParam only sets the minimum
            ' buffer length afterwards.
            ReadPort = GlobalVars.myService.Fct_ReadPort(GlobalVars.MyClientNumber, NodeID, IndexParam, SousIndexParam, DonneesLues, TimeOutValue)

            Select Case TypeParam
                Case DataTypes.Integer16, DataTypes.Unsigned16
                    ' ReDim Preserve pads a short reply with zero bytes, e.g. a 1-byte Integer16
                    ' reply becomes {b0, 0}, so callers can index 2 or 4 bytes. If DonneesLues is
                    ' Nothing, UBound throws and ServerError is returned.
                    If UBound(DonneesLues) < 1 Then
                        ReDim Preserve DonneesLues(1)
                        For cpt = 0 To 1
                            If DonneesLues(cpt) = Nothing Then DonneesLues(cpt) = 0
                        Next
                    End If
                Case DataTypes.Integer32, DataTypes.Unsigned32
                    If UBound(DonneesLues) < 3 Then
                        ReDim Preserve DonneesLues(3)
                        For cpt = 0 To 3
                            If DonneesLues(cpt) = Nothing Then DonneesLues(cpt) = 0
                        Next
                    End If
            End Select

        Catch ex As Exception
            ReadPort = ServerReturnCode.ServerError
            ThreadCleanAllProcess = New System.Threading.Thread(AddressOf GlobalProc.CleanAllProcess)
            ThreadCleanAllProcess.Start()
        End Try
    End Function
    Public Function WritePort(ByVal NodeID As Short, ByVal IndexParam As String, ByVal SousIndexParam As String, ByVal DonneesAEcrire As Object, ByVal TypeParam As DataTypes, Optional ByVal TimeOutValue As Short = 1) As Integer
        Dim ThreadCleanAllProcess As System.Threading.Thread
        Try
            WritePort = GlobalVars.myService.Fct_WritePort(GlobalVars.MyClientNumber, NodeID, IndexParam, SousIndexParam, DonneesAEcrire, TimeOutValue)
        Catch ex As Exception
            ' ServerError (3) replaces the service's code only when the call throws.
            WritePort = ServerReturnCode.ServerError
            ThreadCleanAllProcess = New System.Threading.Thread(AddressOf GlobalProc.CleanAllProcess)
            ThreadCleanAllProcess.Start()
        End Try
    End Function
    ''' <summary>
    ''' These are the codes the wrapper returns on failure; other results come directly from the
    ''' service.
    ''' </summary>
    Public Enum ServerReturnCode As Integer
        ServerOk = 1
        ServerBusy = 2
        ServerError = 3
    End Enum

    Public Enum DataTypes As Integer
        Integer8 = 2
        Integer16 = 3
        Integer32 = 4
        Unsigned8 = 5
        Unsigned16 = 6
        Unsigned32 = 7
        VisibleString = 9
        OctetString = 10
    End Enum
    Public Sub CloseWrapper()
        Dim ThreadArretWrapper As System.Threading.Thread
        ' Shutdown runs on a separate thread, so CloseWrapper returns before the process ends.
        ThreadArretWrapper = New System.Threading.Thread(AddressOf TacheArretWrapper)
        ThreadArretWrapper.Start()
    End Sub
    Public Shared Sub TacheArretWrapper()
        Try
            ' End is reached both on success and in the catch, so the application terminates even
            ' if unregistering fails.
            If GlobalVars.ConnectedOnServer = True Then
                If GlobalVars.myService.Fct_RemoveClientReference(GlobalVars.MyClientNumber) = 0 Then
                    GlobalVars.myChannelFactory.Abort()
                Else
                    GlobalVars.myChannelFactory.Abort()
                End If
                GlobalVars.ConnectedOnServer = False
            End If
            End
        Catch ex As Exception
            End
        End Try
    End Sub

End Class
