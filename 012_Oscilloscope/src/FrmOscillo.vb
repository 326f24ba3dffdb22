Imports System.Runtime.InteropServices

Imports System.Drawing.Printing
Imports System.Reflection.Assembly
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

    Public WithEvents docToPrint As New PrintDocument
    Public StopPrint As Boolean = False

    ''' <summary>
    ''' Liste des portées (valeurs de la plage d'une voie) utilisées dans le programme
    '''</summary>
    Public TabRange(30) As Double

    ''' <summary>
    ''' Objets de la page tab General
    ''' </summary>
    ''' <remarks></remarks>
    Public TabBtnCHColor(7) As Button
    ''' <summary>
    ''' These per-channel arrays hold 8 controls each, indices 0 to 7.
    ''' </summary>
    Public TabTxtSignalOnCH(7) As TextBox
    Public TabTxtRangeCH(7) As TextBox
    Public TabLblUnitCH(7) As Label
    Public TabLblMeasureUnit(3) As Label
    Public TabTxtMeasureValue(3) As TextBox
    Public TabCboMeasureType(3) As ComboBox
    Public TabCboChannelSelect(3) As ComboBox

    ''' <summary>
    ''' Objets de la page tab Measurements
    ''' </summary>
    ''' <remarks></remarks>
    Public TabTxtOffsetCH(7) As TextBox
    Public TabTxtMaskCH(7) As TextBox
    ''' <summary>
    ''' Sixteen labels, one per trigger bit 0 to 15.
    ''' </summary>
    Public TabLblTriggerBitMask(15) As Label
    Public TabLblTriggerBitMaskLegend(15) As Label
    Public TabShpCH(7) As OvalShape

    ''' <summary>
    ''' VB declares the upper bound, so this holds 17 entries, indices 0 to 16.
    ''' </summary>
    Public TimeBase(16) As Double

    'Utilisé pour savoir si on accepte ou on refuse les zooms X et Y
    Public ZoomXOnly As Boolean = True

    Public MouseOnScreen As Boolean = False

    'A True si une lecture de données est en cours (utilisé pour éviter plusieurs lectures simultanées)
    Public BufferReadingInProgress As Boolean = False

    'Disponible en phase de lecture de données, si true, indique que la lecture est annulée
    Public BufferReadingAbort As Boolean = False

    'A True si une attente de Trigger est en cours
    Public TriggeringInProgress As Boolean = False

    'Disponible pendant le Triggering, si true, annule l'attente du Trigger 
    Public TriggeringAbort As Boolean = False

    'A True si un traitement est en cours
    Public TraitementEnCours As Boolean = False

    Public MultiAxis As Boolean = False ' If true then display each channel on a single Axis

    ''' <summary>
    ''' Variable utilisée pour trier les voies sur les plotages multiaxes
    ''' '''</summary>
    Public MainTrigStatus As Integer = -1

    Public KeyDownNotOk As Boolean = False

    ''' <summary>
    ''' Initialise la fiche avec les paramètres de la dernière session de travail
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une instruction quelconque après l'appel InitializeComponent().
        Try
            'Si la configuration a été sauvegardée
            If My.Settings.Screen_Left = 0 And My.Settings.Screen_Top = 0 Then
                ' Both settings must be zero for the form to be centred. Otherwise the position
                ' set in the designer stays.
                Me.StartPosition = FormStartPosition.CenterScreen
            End If

        Catch
            ' A settings failure is only logged. The form is still built with its designer start
            ' position.
            LogFileManagement.MessageToLogFile("Erreur dans la procédure New() du module FrmOscillo")
        End Try

    End Sub

    'Procedure InitHelpTopicID pour chaque contrôle de la fiche FrmOscillo
    Private Sub InitHelpTopicID()
        Dim ctrl As Control
        Try
            ' Each loop reaches only the direct children of its container, so controls nested
            ' inside a panel or group box get no help topic from here.
            For Each ctrl In FrmSelectObject.Controls
                ' With the TopicId navigator set below, this keyword is read as a numeric topic ID
                ' in the help file, not as an index keyword.
                Me.HelpProvider1.SetHelpKeyword(ctrl, "14")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "12")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            ' If fewer than seven tab pages exist, indexing a page throws and the empty Catch
            ' silently skips every assignment after it.
            For Each ctrl In Me.TabControl1.TabPages(0).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "3")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(1).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "5")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(2).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "6")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(3).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "7")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(4).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "8")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(5).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "9")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
            For Each ctrl In Me.TabControl1.TabPages(6).Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "10")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.TopicId)
            Next
        Catch ex As Exception

        End Try
      
    End Sub

End Class
