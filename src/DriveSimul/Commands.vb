Imports System
Public Class Commands
    Sub Open()
        Dialogue = New Dialog
        Dialogue.Show()

        'Initialisation simulateur de tableau
        InitSimulateur()

    End Sub

    Sub Close()
        ResetSimulateur()
        Dialogue.Dispose()
    End Sub

    ''' <summary>
    ''' Request identifiers are 0x600 plus the node ID, so 0x605 gives node 5. The first message to
    ''' an unknown node creates its drive.
    ''' </summary>
    Sub SendMessage(ByVal CanIdentifier As UInt32, ByVal CanMessage() As Byte)

    Dim NodeID As Int16 = CanIdentifier - &H600
    Dim DeviceIndex As Byte
    Dim DriveFound As Boolean = False 'Drive in simulator and not in application

        For DeviceIndex = 0 To UBound(SimulDeviceList)
            If NodeID = SimulDeviceList(DeviceIndex).NodeID And SimulDeviceList(DeviceIndex).DriveClass IsNot Nothing Then
                DriveFound = True
                Exit For
            End If
        Next

        If DriveFound = False Then 'Drive in simulator and not in application
            ' The first node fills slot 0, which already exists; each later new node grows the
            ' list by one.
            If SimulDeviceListIndex > 0 Then ReDim Preserve SimulDeviceList(UBound(SimulDeviceList) + 1)
            SimulDeviceList(SimulDeviceListIndex).NodeID = NodeID
            'Creation de l'instanciation de la classe entrainement
            SimulDeviceList(SimulDeviceListIndex).DriveClass = New Drive
            If DriveFound = False Then SimulDeviceList(SimulDeviceListIndex).DriveClass.CreateNewDrive(NodeID)
            SimulDeviceListIndex = SimulDeviceListIndex + 1
        End If

        ' Searched again so new and existing drives are handled alike.
        For DeviceIndex = 0 To UBound(SimulDeviceList)
            If NodeID = SimulDeviceList(DeviceIndex).NodeID Then
                'Appel de la fonction du driveclass ou sont instances tous les manageurs
                SimulDeviceList(DeviceIndex).DriveClass.ReceiveMessage(CanMessage)
                Exit For
            End If
        Next

    End Sub

    Sub ReadMessage(ByVal CanIdentifier As UInt32, ByRef CanMessage() As Byte)

        ' Replies use 0x580 plus the node ID, so 0x585 reads node 5.
        Dim NodeID As Int16 = CanIdentifier - &H580
        Dim DeviceIndex As Byte
        Dim DriveFound As Boolean = False 'Drive in simulator and application

        For DeviceIndex = 0 To UBound(SimulDeviceList)
            If NodeID = SimulDeviceList(DeviceIndex).NodeID Then
                DriveFound = True
                Exit For
            End If
        Next

        ' For an unknown node CanMessage is left unchanged.
        If DriveFound = True Then
            SimulDeviceList(DeviceIndex).DriveClass.TransmitMessage(CanMessage)
        End If

    End Sub

End Class
