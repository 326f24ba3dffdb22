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

    Dim Identifier As Int16 = CanIdentifier - &H600
    Dim CanMessageIndex As Byte
    Dim DriveFound As Boolean = False 'Drive in simulator and not in application

        For CanMessageIndex = 0 To UBound(SimulDeviceList)
            If Identifier = SimulDeviceList(CanMessageIndex).NodeID And SimulDeviceList(CanMessageIndex).DriveClass IsNot Nothing Then
                DriveFound = True
                Exit For
            End If
        Next

        If DriveFound = False Then 'Drive in simulator and not in application
            ' The first node fills slot 0, which already exists; each later new node grows the
            ' list by one.
            If SimulDeviceListIndex > 0 Then ReDim Preserve SimulDeviceList(UBound(SimulDeviceList) + 1)
            SimulDeviceList(SimulDeviceListIndex).NodeID = Identifier
            'Creation de l'instanciation de la classe entrainement
            SimulDeviceList(SimulDeviceListIndex).DriveClass = New Drive
            If DriveFound = False Then SimulDeviceList(SimulDeviceListIndex).DriveClass.CreateNewDrive(Identifier)
            SimulDeviceListIndex = SimulDeviceListIndex + 1
        End If

        ' Searched again so new and existing drives are handled alike.
        For CanMessageIndex = 0 To UBound(SimulDeviceList)
            If Identifier = SimulDeviceList(CanMessageIndex).NodeID Then
                'Appel de la fonction du driveclass ou sont instances tous les manageurs
                SimulDeviceList(CanMessageIndex).DriveClass.ReceiveMessage(CanMessage)
                Exit For
            End If
        Next

    End Sub

    Sub ReadMessage(ByVal CanIdentifier As UInt32, ByRef CanMessage() As Byte)

        ' Replies use 0x580 plus the node ID, so 0x585 reads node 5.
        Dim Identifier As Int16 = CanIdentifier - &H580
        Dim CanMessageIndex As Byte
        Dim DriveFound As Boolean = False 'Drive in simulator and application

        For CanMessageIndex = 0 To UBound(SimulDeviceList)
            If Identifier = SimulDeviceList(CanMessageIndex).NodeID Then
                DriveFound = True
                Exit For
            End If
        Next

        ' For an unknown node CanMessage is left unchanged.
        If DriveFound = True Then
            SimulDeviceList(CanMessageIndex).DriveClass.TransmitMessage(CanMessage)
        End If

    End Sub

End Class
