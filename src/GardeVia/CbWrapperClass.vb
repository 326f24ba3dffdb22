' Exposes the drive service to COM callers under a ProgId. Each method forwards to the shared
' myService proxy, usually with MyClientNumber, and returns results through its return value and
' ByRef arguments. RegisterOnServer must have set myService and MyClientNumber first. When a call
' throws, the method returns a failure value and starts a thread running CleanAllProcess. That
' routine's timer calls TacheArretWrapper after 10 seconds. TacheArretWrapper, also reached at
' once through CloseWrapper, releases the client reference, closes the channel factory and ends
' the process.
Imports System.Net.Sockets 
Imports System.Threading
Imports System.ServiceModel

<Runtime.InteropServices.ProgId("GardeVia.CbWrapperClass")> _
Public Class CbWrapperClass

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Enum DataTypes As Integer
        ''' <summary>
        ''' Only the 16-bit and 32-bit members change behaviour: ReadPort pads its buffer to 2 or 4
        ''' bytes for them.
        ''' </summary>
        Integer8 = 2
        Integer16 = 3
        Integer32 = 4
        Unsigned8 = 5
        Unsigned16 = 6
        Unsigned32 = 7
        VisibleString = 9
        OctetString = 10
    End Enum
    ''' <summary>
    ''' ReadPort and WritePort return the server's integer unchanged when the call succeeds.
    ''' ServerError is produced locally whenever the call throws.
    ''' </summary>
    Public Enum ServerReturnCode As Integer
        ServerOk = 1
        ServerBusy = 2
        ServerError = 3
    End Enum

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Function CommConfiguration(ByRef PeripheralType As SByte, ByRef PeripheralInfos As String, Optional ByVal Langue As Integer = 3) As Boolean
        Try
            ' The caller's incoming PeripheralType and PeripheralInfos are not sent. The service
            ' works on the shared CommConfig fields, and they are copied out afterwards.
            CommConfig.PeripheralState = myService.Fct_CommConfig(MyClientNumber, CommConfig.PeripheralType, CommConfig.PeripheralInfos, Langue)
            ' Only state 1 counts as configured. Any other state clears the outputs to 0 and "".
            If CommConfig.PeripheralState = 1 Then
                CommConfiguration = True
                PeripheralType = CommConfig.PeripheralType
                PeripheralInfos = CommConfig.PeripheralInfos
            Else
                CommConfiguration = False
                PeripheralType = 0
                PeripheralInfos = ""
            End If
        Catch
            CommConfiguration = False
            PeripheralType = 0
            PeripheralInfos = ""
            ' The common failure path: outputs are reset, and CleanAllProcess on its own thread
            ' schedules shutdown, so this call returns at once.
            Dim TacheCommConfiguration As System.Threading.Thread = New System.Threading.Thread(AddressOf CleanAllProcess)
            TacheCommConfiguration.Start()
        End Try
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Sub ReadCommConfiguration(ByRef PeripheralType As SByte, ByRef PeripheralInfos As String, ByRef PeripheralState As SByte)
        Try
            ' Unlike CommConfiguration, this sends no client number and copies back whatever state
            ' the server reports.
            myService.Sub_ReadCommConfig(CommConfig.PeripheralType, CommConfig.PeripheralInfos, CommConfig.PeripheralState)
            PeripheralType = CommConfig.PeripheralType
            PeripheralInfos = CommConfig.PeripheralInfos
            PeripheralState = CommConfig.PeripheralState
        Catch
            PeripheralType = 0
            PeripheralInfos = ""
            ' -1 is set locally when the call throws, not taken from the server.
            PeripheralState = -1
            Dim TacheCommConfiguration As System.Threading.Thread = New System.Threading.Thread(AddressOf CleanAllProcess)
            TacheCommConfiguration.Start()
        End Try
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Function ReadPort(ByVal NodeID As Short, ByVal IndexParam As String, ByVal SousIndexParam As String, ByRef DonneesLues As Byte(), _
                       ByVal TypeParam As DataTypes, Optional ByVal TimeOutValue As Short = 1) As Integer
        Dim i As Short
        Try
            ' The service fills DonneesLues and may return fewer bytes than the requested type's
            ' width.
            ReadPort = myService.Fct_ReadPort(MyClientNumber, NodeID, IndexParam, SousIndexParam, DonneesLues, TimeOutValue)
            If TypeParam = DataTypes.Integer16 OrElse TypeParam = DataTypes.Unsigned16 Then
                ' Example: an Unsigned32 read answered with 2 bytes (UBound 1) is grown to 4
                ' bytes, with bytes 2 and 3 zero. Longer replies are never truncated, and other
                ' types are left as is. If DonneesLues is Nothing, UBound throws and the Catch
                ' returns ServerError.
                If (UBound(DonneesLues) < 1) Then
                    ReDim Preserve DonneesLues(1)
                    For i = 0 To 1
                        If DonneesLues(i) = Nothing Then DonneesLues(i) = 0
                    Next
                End If
            ElseIf TypeParam = DataTypes.Integer32 OrElse TypeParam = DataTypes.Unsigned32 Then
                If (UBound(DonneesLues) < 3) Then
                    ReDim Preserve DonneesLues(3)
                    For i = 0 To 3
                        If DonneesLues(i) = Nothing Then DonneesLues(i) = 0
                    Next
                End If
            End If
        Catch
            ' This overwrites any code already returned by the service, because the padding step
            ' can throw after the call succeeded.
            ReadPort = ServerReturnCode.ServerError
            Dim TacheReadPort As System.Threading.Thread = New System.Threading.Thread(AddressOf CleanAllProcess)
            TacheReadPort.Start()
        End Try
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Function WritePort(ByVal NodeID As Short, ByVal IndexParam As String, ByVal SousIndexParam As String, ByVal DonneesAEcrire As Object, _
                       ByVal TypeParam As DataTypes, Optional ByVal TimeOutValue As Short = 1) As Integer
        Try
            ' DonneesAEcrire goes to the service as an Object. TypeParam plays no part in the
            ' call.
            WritePort = myService.Fct_WritePort(MyClientNumber, NodeID, IndexParam, SousIndexParam, DonneesAEcrire, TimeOutValue)
        Catch
            WritePort = ServerReturnCode.ServerError
            Dim TacheWritePort As System.Threading.Thread = New System.Threading.Thread(AddressOf CleanAllProcess)
            TacheWritePort.Start()
        End Try
    End Function

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Sub StopPeripheral()
        Try
            ' Same pattern as StopPeripheral below: a plain forward with no result, where a
            ' failure only triggers the delayed shutdown.
            myService.Sub_StopPeripheral()
        Catch
            Dim TacheStopPeripheral As System.Threading.Thread = New System.Threading.Thread(AddressOf CleanAllProcess)
            TacheStopPeripheral.Start()
        End Try
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Sub RestartPeripheral()
        Try
            myService.Sub_RestartPeripheral()
        Catch
            Dim TacheRestartPeripheral As System.Threading.Thread = New System.Threading.Thread(AddressOf CleanAllProcess)
            TacheRestartPeripheral.Start()
        End Try
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Sub NotifyAllClients(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String)
        Try
            myService.Sub_NotifyAllClients(NotificationType, Param1, Param2)
        Catch
            Dim TacheNotifyAllClients As System.Threading.Thread = New System.Threading.Thread(AddressOf CleanAllProcess)
            TacheNotifyAllClients.Start()
        End Try
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '--------------------------------------------------------------------------------------------------------------------------
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Sub CloseWrapper()
        ' Returns immediately. Teardown, which ends the process, runs on its own thread, so the
        ' COM caller is not blocked.
        Dim TacheCloseWrapper As System.Threading.Thread = New System.Threading.Thread(AddressOf TacheArretWrapper)
        TacheCloseWrapper.Start()
    End Sub
    ''' <summary>
    ''' Shared so CleanAllProcess can attach it to a timer's Elapsed event with no wrapper instance.
    ''' Relaxed delegates let this parameterless Sub serve as the handler.
    ''' </summary>
    Public Shared Sub TacheArretWrapper()
        Try
            ' When not connected, the server is not contacted, but the process is still ended.
            If ConnectedOnServer = True Then
                ' Both results lead to the same Close and Abort, so the returned value affects
                ' nothing here.
                If myService.Fct_RemoveClientReference(MyClientNumber) = 0 Then
                    myChannelFactory.Close()
                    myChannelFactory.Abort()
                Else
                    myChannelFactory.Close()
                    myChannelFactory.Abort()
                End If
                ' The flag is cleared just before End terminates the whole process. The Catch also
                ' calls End, so a failed removal or close still terminates.
                ConnectedOnServer = False
            End If
            End
        Catch
            End
        End Try

    End Sub
    
End Class
