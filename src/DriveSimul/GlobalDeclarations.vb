' Shared simulator state: the device list pairing node IDs with Drive instances, its index, the
' dialog, data paths and 21 abort codes.
Option Explicit On

Imports Microsoft.Win32
Imports DriveProcedures

Module GlobalDeclarations

    Structure TypeDevice
        Dim NodeID As Short
        Dim DriveClass As Drive
    End Structure

    Public SimulDeviceList() As TypeDevice
    Public SimulDeviceListIndex As Short

    Public Dialogue As Dialog

    Public AllUsersDataPath As String
    Public SimulPath As String

    ' Abort code Values
    Public AbortCode(20) As UInt32

End Module
