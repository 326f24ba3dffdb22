' Duplex WCF contract for driving a peripheral connection. Fct_AddClientReference returns a Short
' client number that Fct_CommConfig, the port reads and writes and Fct_RemoveClientReference take
' back as ClientNumber.
Imports System.ServiceModel

''' <summary>
''' CallBackContract makes the contract duplex, so clients must connect with an
''' IDriveCallbackService implementation.
''' </summary>
<ServiceContract(CallBackContract:=GetType(DriveInterface.IDriveCallbackService))> _
Public Interface IDriveService

    <OperationContract()> _
    Sub Sub_NotifyAllClients(ByVal NotificationType As Short, ByVal Param1 As String, ByVal Param2 As String)

    <OperationContract()> _
    Function Fct_AddClientReference(Optional ByVal WithNotification As Boolean = False) As Short

    <OperationContract()> _
    Function Fct_RemoveClientReference(ByVal ClientNumber As Short) As Byte

    <OperationContract()> _
    Function Fct_CommConfig(ByVal ClientNumber As Short, ByRef ComType As SByte, ByRef ComInfos As String, Optional ByVal Langue As Integer = 3) As SByte

    <OperationContract()> _
    Sub Sub_ReadCommConfig(ByRef ComType As SByte, ByRef ComInfos As String, ByRef ComState As SByte)

    <OperationContract()> _
    Sub Sub_StopPeripheral()

    <OperationContract()> _
    Sub Sub_RestartPeripheral()

    <OperationContract()> _
    Function Fct_ReadPort(ByVal ClientNumber As Short, ByVal NodeID As Short, ByVal ParamIndex As String, ByVal ParamSubIndex As String, ByRef DataRead() As Byte, Optional ByVal TimeOutValue As Short = 1) As Integer

    <OperationContract()> _
    Function Fct_WritePort(ByVal ClientNumber As Short, ByVal NodeID As Short, ByVal ParamIndex As String, ByVal ParamSubIndex As String, ByRef DataToWrite() As Byte, Optional ByVal TimeOutValue As Short = 1) As Integer

    <OperationContract()> _
    Function Fct_VersionsInfos() As String

    <OperationContract()> _
    Function Fct_ReadServerFeatures() As UInt32
End Interface
