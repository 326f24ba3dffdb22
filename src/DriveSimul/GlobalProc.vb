Option Explicit On
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports System.Timers
Imports DriveProcedures

Module GlobalProc

#Region "Initialization"

    ''' <summary>
    ''' Builds the working folder path, recreates the folder empty, resets the device list and fills
    ''' AbortCode. Any exception skips the remaining steps, removes the folder and is passed on.
    ''' </summary>
    Public Sub InitSimulateur()

        SimulPath = ""
        Try
            ' A missing key leaves RegistryKey as Nothing, and the next line throws into the
            ' Catch.
            Dim RegistryKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            Dim Value As String = RegistryKey.GetValue("Common AppData")
            RegistryKey.Close()
            ' A missing value comes back as Nothing, which VB compares equal to "", so it also
            ' takes the ProgramData branch.
            If Value <> "" Then
                AllUsersDataPath = Value
                AllUsersDataPath = Replace(AllUsersDataPath, "\\", "\")
            Else
                If My.Computer.FileSystem.DirectoryExists(Environment.GetEnvironmentVariable("ProgramData")) Then
                    AllUsersDataPath = Environment.GetEnvironmentVariable("ProgramData")
                End If
            End If
            ' Strips one trailing backslash so the joins below don't double it: "C:\ProgramData\"
            ' becomes "C:\ProgramData".
            If Right(AllUsersDataPath, 1) = "\" Then
                AllUsersDataPath = Mid(AllUsersDataPath, 1, Len(AllUsersDataPath) - 1)
            End If
            SimulPath = AllUsersDataPath & "\DriveStudio\DriveServer\"

            ' Deleting with all contents means every start begins with an empty DriveSimul folder.
            If My.Computer.FileSystem.DirectoryExists(SimulPath & "DriveSimul") Then My.Computer.FileSystem.DeleteDirectory(SimulPath & "DriveSimul", FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.CreateDirectory(SimulPath & "DriveSimul")

            ' ReDim without Preserve drops every previously registered device.
            ReDim SimulDeviceList(0)
            SimulDeviceListIndex = 0

            ' Assigned last, so a failure earlier leaves every entry zero. The array position is
            ' the only key, so reordering changes which code an index yields.
            AbortCode(0) = &H503_0000UI 'Toggle bit not alternated 
            AbortCode(1) = &H504_0000UI 'SDO protocol timed out
            AbortCode(2) = &H504_0001UI 'Client /server command specifier not valid or unknown 
            AbortCode(3) = &H504_0002UI 'nvalid block size
            AbortCode(4) = &H504_0003UI 'Invalid sequence number
            AbortCode(5) = &H504_0004UI 'CRC error 
            AbortCode(6) = &H504_0005UI 'Out of memory
            AbortCode(7) = &H601_0000UI 'Unsuported access to an object
            AbortCode(8) = &H601_0001UI 'Attempt to red a write only object
            AbortCode(9) = &H601_0002UI 'Attempt to write a read only object
            AbortCode(10) = &H602_0000UI 'Object does not exist in o bject dictionary
            AbortCode(11) = &H604_0041UI 'Object cannot be mapped to the PDO
            AbortCode(12) = &H604_0042UI 'The number and length of the objects to be mapped would exceed PDO length
            AbortCode(13) = &H604_0043UI 'General parameter incompatibility reason.
            AbortCode(14) = &H604_0047UI 'General internal incompatibility in the device.
            AbortCode(15) = &H606_0000UI 'Access failed due to a an hardware error.
            AbortCode(16) = &H607_0010UI 'Data type does not match, length of service parameter does not match 
            AbortCode(17) = &H607_0012UI 'Data type does not match, length of service parameter too high
            AbortCode(18) = &H607_0013UI 'Data type does not match, length of service parameter too low 
            AbortCode(19) = &H609_0011UI 'Sub-index does not exist
            AbortCode(20) = &H609_0030UI 'Value Parameter range exceeded (only for write access).

        Catch
            ResetSimulateur()
            Throw
        End Try
    End Sub

    Public Sub ResetSimulateur()
        Try
            If My.Computer.FileSystem.DirectoryExists(SimulPath & "DriveSimul") Then My.Computer.FileSystem.DeleteDirectory(SimulPath & "DriveSimul", FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
            ' Failures are reported only by message box; nothing is rethrown.
            MsgBox("Reset simulator failed!")
        End Try
    End Sub

#End Region

End Module
