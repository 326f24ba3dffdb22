' Stands in for the Ixxat.Vci3 namespace of the IXXAT VCI3 .NET API (vcinet2.dll): the device manager and its one adapter.
Public Class VciServer
    Public Shared Function GetDeviceManager() As IVciDeviceManager
        Return New VciDeviceManager
    End Function
End Class

Public Interface IVciDeviceManager
    Function GetDeviceList() As IVciDeviceList
End Interface

Public Interface IVciDeviceList
    Inherits IEnumerable
End Interface

Public Interface IVciDevice
    Inherits IDisposable
    ReadOnly Property Description As String
    ReadOnly Property VciObjectId As Long
    ReadOnly Property UniqueHardwareId As Guid
    Function OpenBusAccessLayer() As Bal.IBalObject
End Interface

Friend Class VciDeviceManager
    Implements IVciDeviceManager

    Public Function GetDeviceList() As IVciDeviceList Implements IVciDeviceManager.GetDeviceList
        Return New VciDeviceList
    End Function
End Class

' The list always holds the one adapter, whose CAN line reaches the simulated drive.
Friend Class VciDeviceList
    Implements IVciDeviceList

    Private ReadOnly Devices As New List(Of IVciDevice) From {VciDevice.Adapter}

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Devices.GetEnumerator()
    End Function
End Class

Friend Class VciDevice
    Implements IVciDevice

    Friend Shared ReadOnly Adapter As New VciDevice

    Public ReadOnly Property Description As String Implements IVciDevice.Description
        Get
            Return "Simulated CAN adapter (DriveSimul)"
        End Get
    End Property

    Public ReadOnly Property VciObjectId As Long Implements IVciDevice.VciObjectId
        Get
            Return 1
        End Get
    End Property

    ' Serial "HW000001" in ASCII, as the first 8 bytes of the id.
    Public ReadOnly Property UniqueHardwareId As Guid Implements IVciDevice.UniqueHardwareId
        Get
            Dim Bytes(15) As Byte
            Text.Encoding.ASCII.GetBytes("HW000001").CopyTo(Bytes, 0)
            Return New Guid(Bytes)
        End Get
    End Property

    Public Function OpenBusAccessLayer() As Bal.IBalObject Implements IVciDevice.OpenBusAccessLayer
        Return New Bal.BalObject
    End Function

    ' The adapter holds nothing to release; it stays listed.
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
