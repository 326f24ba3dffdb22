Imports System.Xml
Imports Microsoft.Win32

''' <summary>
''' Sélecteur de signal (ouvert par un clic gauche sur Txt_SignalOnCHn) : les drives de DeviceList et les objets du
''' dictionnaire de chacun ; le choix remplit Channel(voie).
''' </summary>
Public Class FrmSelectObject
    Inherits System.Windows.Forms.Form

    'Voie du PC (0 à 7) que le choix remplit
    Private Voie As Integer

    'Ouvre le sélecteur pour la voie Index ; True si un signal a été choisi
    Public Function SelectSignal(ByVal Index As Integer) As Boolean

        ' Voie is kept so that Btn_OK_Click knows which Channel entry to fill. It must be set
        ' before ShowDialog.
        Voie = Index
        Me.Text = "Select a signal for CH" & (Index + 1)
        ' The dialog opens at whichever size SelectObjectWindowEnlarged last held, small or
        ' enlarged.
        AppliquerTaille()
        Cbo_Device.Items.Clear()
        Lvw_Objects.Items.Clear()
        For Each Appareil As DeviceStruct In DeviceList
            ' Items are added in DeviceList order, so a combo index is used directly as a
            ' DeviceList index in the other handlers.
            Cbo_Device.Items.Add(Appareil.DeviceName & " (node " & Appareil.NodeID & ")")
        Next
        If Cbo_Device.Items.Count = 0 Then
            MsgBox("No device connected", MsgBoxStyle.Exclamation)
            ' With no device, the dialog is never shown and the caller gets False.
            Return False
        End If

        'Le drive de la voie s'il est connecté, sinon le premier
        Cbo_Device.SelectedIndex = Math.Max(0, Array.FindIndex(DeviceList, Function(D) D.NodeID = Channel(Index).DeviceNodeID))
        ' Clearing the items reset SelectedIndex to -1, so the assignment above always fires
        ' Cbo_Device_SelectedIndexChanged and fills the list before the dialog appears. A
        ' FindIndex miss of -1 becomes 0, the first device. The result is True only when
        ' Btn_OK_Click set DialogResult.OK.
        Return Me.ShowDialog(MyFrmOscillo) = DialogResult.OK

    End Function

    Private Sub Cbo_Device_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbo_Device.SelectedIndexChanged

        Dim Fichier As String, Code As Integer
        Dim Dom As New XmlDocument

        ' Clearing first means a device with no dictionary shows an empty list rather than the
        ' previous device's objects.
        Lvw_Objects.Items.Clear()
        If Cbo_Device.SelectedIndex < 0 Then Exit Sub
        Try
            Fichier = FichierDictionnaire(DeviceList(Cbo_Device.SelectedIndex).NodeID)
            If Fichier = "" OrElse Not IO.File.Exists(Fichier) Then
                Lbl_Infos.Text = "No dictionary found for this device"
                Exit Sub
            End If
            Lbl_Infos.Text = IO.Path.GetFileName(Fichier)

            'Format lu par le simulateur : <Index>0x.... puis des <SubIndex>0x.. <DataType> <AccessType> <DefaultValue>
            Dom.Load(Fichier)
            For Each Index As XmlNode In Dom.DocumentElement.GetElementsByTagName("Index")
                For Each SousIndex As XmlNode In Index.ChildNodes
                    If SousIndex.LocalName <> "SubIndex" OrElse SousIndex("DataType") Is Nothing Then Continue For
                    'Seuls les entiers (types 2 à 7) tiennent dans un échantillon du scope
                    Code = Val("&h" & Mid(Trim(SousIndex("DataType").InnerText), 3))
                    If Code < 2 Or Code > 7 Then Continue For
                    ' The text is "0x" plus the index padded to 4 hex digits, "/", then the
                    ' subindex padded to 2, for example "0x6041/00". Btn_OK_Click reads these
                    ' fixed positions back.
                    Dim Objet As New ListViewItem("0x" & Hex(Val("&h" & Mid(Trim(Index.FirstChild.InnerText), 3))).PadLeft(4, "0"c) & "/" & Hex(Val("&h" & Mid(Trim(SousIndex.FirstChild.InnerText), 3))).PadLeft(2, "0"c))
                    Objet.SubItems.Add(CType(Code, DataTypes).ToString)
                    Objet.SubItems.Add(If(SousIndex("AccessType") Is Nothing, "", SousIndex("AccessType").InnerText))
                    ' The Tag keeps the type code as "0x" plus 4 hex digits, for example 7 becomes
                    ' "0x0007". It is parsed again and stored as SignalType.
                    Objet.Tag = "0x" & Hex(Code).PadLeft(4, "0"c)
                    Lvw_Objects.Items.Add(Objet)
                Next
            Next

        Catch ex As Exception
            ' Objects added before the failing entry stay in the list.
            Lbl_Infos.Text = "Dictionary decoding error"
            MessageToLogFile("Erreur dans la procédure Cbo_Device_SelectedIndexChanged du module FrmSelectObject : " & ex.Message)
        End Try

    End Sub

    'Dictionnaire du drive : la version 0x5F80,0x05 de son fichier de paramètres (DRIVEPAR.TXT, lu par 5F48),
    'fichier 0x<version>.xml du dossier des dictionnaires (DictionariesPath)
    Private Function FichierDictionnaire(ByVal NodeID As Short) As String

        Dim Dossier As String = ""
        Dim V As Object = ""
        Dim Champs() As String

        Try
            ' Any registry failure is ignored and the folder under AllUsersDataPath is used
            ' instead.
            Dossier = Registry.Users.OpenSubKey(".Default\Software\DriveServer\Infos").GetValue("DictionariesPath")
        Catch
        End Try
        If Dossier = "" Then Dossier = AllUsersDataPath & "\DriveStudio\DriveServer\Dictionaries"

        ' Any result other than 1 yields no file name, which the caller reports as no dictionary.
        If MyFrmOscillo.ReadDriveParameter(NodeID, "5F48", "00", DataTypes.VisibleString, V, 1) <> 1 Then Return ""
        For Each Ligne As String In Split(V, vbLf)
            ' Text after ";" is dropped. A line counts only if it splits into exactly key=value.
            Champs = Split(Trim(Split(Ligne, ";")(0)), "=")
            If UBound(Champs) <> 1 Then Continue For
            Dim Cle() As String = Split(Champs(0), ",")
            ' The key must be two comma-separated hex values equal to 0x5F80 and 5. For example
            ' "0x5F80,0x05=0x0102" gives Dossier\0x0102.xml.
            If UBound(Cle) = 1 AndAlso Val("&h" & Mid(Trim(Cle(0)), 3)) = &H5F80 AndAlso Val("&h" & Mid(Trim(Cle(1)), 3)) = 5 Then
                Return Dossier & "\0x" & UCase(Mid(Trim(Champs(1)), 3)) & ".xml"
            End If
        Next
        Return ""

    End Function

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click

        Dim Appareil As DeviceStruct
        Dim Numero As Integer, Code As Integer

        If Cbo_Device.SelectedIndex < 0 Or Lvw_Objects.SelectedItems.Count = 0 Then
            MsgBox("Select a device and an object", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Appareil = DeviceList(Cbo_Device.SelectedIndex)

        'Voie du scope du drive (1 à 4) : celle que la voie a déjà sur ce drive, sinon la première libre
        Numero = 0
        ' A PC channel already bound to this node keeps its drive channel number.
        If Channel(Voie).Selected And Channel(Voie).DeviceNodeID = Appareil.NodeID Then Numero = Channel(Voie).DeviceChannelNumber
        ' Otherwise N runs from 1 upward and takes the first number no other selected PC channel
        ' uses on this node. If the node already uses 1 and 2, both are reset to 0 and Numero ends
        ' at 3.
        For N As Integer = 1 To ScopeChannelsPerDrive
            If Numero <> 0 Then Exit For
            Numero = N
            For I As Integer = 0 To 7
                If I <> Voie And Channel(I).Selected And Channel(I).DeviceNodeID = Appareil.NodeID And Channel(I).DeviceChannelNumber = N Then Numero = 0
            Next
        Next
        ' Zero means every drive channel of the node is taken.
        If Numero = 0 Then
            MsgBox("The " & ScopeChannelsPerDrive & " channels of this device are already used", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        With Lvw_Objects.SelectedItems(0)
            Code = Val("&h" & Mid(.Tag, 3))
            Channel(Voie).DeviceName = Appareil.DeviceName
            Channel(Voie).DeviceNodeID = Appareil.NodeID
            Channel(Voie).DeviceSerialNumber = Appareil.SerialNumber
            Channel(Voie).DeviceChannelNumber = Numero
            ' For "0x6041/00", Mid(3,4) gives "6041" and Mid(8,2) gives "00".
            Channel(Voie).SignalIndex = Val("&h" & Mid(.Text, 3, 4))
            Channel(Voie).SignalSubIndex = Val("&h" & Mid(.Text, 8, 2))
            Channel(Voie).SignalName = .Text
            Channel(Voie).SignalUnit = ""
            Channel(Voie).SignalType = .Tag
            'Longueur en bits : 8, 16 ou 32 selon le type
            Channel(Voie).SignalLength = If(Code = DataTypes.Integer8 Or Code = DataTypes.Unsigned8, 8, If(Code = DataTypes.Integer16 Or Code = DataTypes.Unsigned16, 16, 32))
            Channel(Voie).MinimumSamplingTime = Appareil.MinimumSamplingTime
            Channel(Voie).BufferLen = Appareil.BufferLen
            ' Samples from the previous signal are dropped.
            Channel(Voie).Points = Nothing
            Channel(Voie).Selected = True
        End With

        ' This closes the modal dialog with OK. The earlier Exit Sub paths leave it open for
        ' another try.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub Btn_Enlarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Enlarge.Click
        ' The flag outlives the dialog, since SelectSignal reapplies it on every opening.
        SelectObjectWindowEnlarged = Not SelectObjectWindowEnlarged
        AppliquerTaille()
    End Sub

    Private Sub AppliquerTaille()
        Me.ClientSize = If(SelectObjectWindowEnlarged, New Size(640, 560), New Size(384, 373))
        Btn_Enlarge.Text = If(SelectObjectWindowEnlarged, "<<", ">>")
    End Sub

End Class
