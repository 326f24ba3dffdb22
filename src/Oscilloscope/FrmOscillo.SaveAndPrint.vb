Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

#Region "Sauvegarde et export de la trace"

    ''' <summary>
    ''' The "R" (round-trip) format with the invariant culture writes a Double that reads back to
    ''' the same value. The decimal separator is always a dot, whatever the regional settings, so
    ''' 0.1 is written "0.1", never "0,1".
    ''' </summary>
    Private Function NombreTexte(ByVal Valeur As Double) As String
        Return Valeur.ToString("R", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The save and export buttons share this single SaveFileDialog1. It returns True only when the
    ''' user confirms with OK. The caller then reads the chosen path from SaveFileDialog1.FileName,
    ''' so no other use of the dialog may come in between.
    ''' </summary>
    Private Function ChoisirFichier(ByVal Filtre As String, ByVal Extension As String, ByVal Titre As String) As Boolean
        With SaveFileDialog1
            .AddExtension = True
            .DefaultExt = Extension
            .Filter = Filtre
            .OverwritePrompt = True
            .RestoreDirectory = True
            .Title = Titre
            ' Clearing the name makes each call start with an empty file name instead of the last
            ' file chosen.
            .FileName = ""
            Return .ShowDialog() = Windows.Forms.DialogResult.OK
        End With
    End Function

    'Sauvegarde de la trace affichée au format *.sco décrit avant ExtractDataFromFile (FrmOscillo.Files.vb)
    Private Sub Btn_SaveTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SaveTrace.Click
        Dim Texte As New System.Text.StringBuilder

        ' On cancel, nothing is built or written.
        If Not ChoisirFichier("Oscilloscope files (*.sco)|*.sco", "sco", "Save the trace") Then Exit Sub
        Try
            ' The first line starts with ";" and carries OscilloVersion.
            Texte.AppendLine("; Oscilloscope V" & OscilloVersion & " trace")
            Texte.AppendLine("TimeBase: " & NombreTexte(TimeBaseCourante()))
            ' Val only accepts a dot as decimal separator, so commas are replaced first. Without
            ' this, "12,5" would give 12 instead of 12.5.
            Texte.AppendLine("TrigDelay: " & NombreTexte(Val(Replace(Txt_TriggerPosition.Text, ",", "."))))
            Texte.AppendLine("TrigLevel: " & NombreTexte(Val(Replace(Txt_TriggerLevel.Text, ",", "."))))
            ' Only selected channels are written. Each one is a block of key lines headed by a
            ' 1-based "Channel:" line, so CH 0 is written "Channel: 1".
            For CH As Integer = 0 To 7
                If Channel(CH).Selected Then
                    With Channel(CH)
                        Texte.AppendLine("Channel: " & (CH + 1))
                        Texte.AppendLine("DeviceName: " & .DeviceName)
                        Texte.AppendLine("DeviceNodeID: " & .DeviceNodeID)
                        Texte.AppendLine("DeviceSerialNumber: " & .DeviceSerialNumber)
                        Texte.AppendLine("DeviceChannelNumber: " & .DeviceChannelNumber)
                        ' Index and subindex are written in hexadecimal without a prefix, e.g.
                        ' SignalIndex 20480 becomes "5000".
                        Texte.AppendLine("SignalIndex: " & Hex(.SignalIndex))
                        Texte.AppendLine("SignalSubIndex: " & Hex(.SignalSubIndex))
                        Texte.AppendLine("SignalName: " & .SignalName)
                        Texte.AppendLine("SignalUnit: " & .SignalUnit)
                        Texte.AppendLine("SignalType: " & .SignalType)
                        Texte.AppendLine("SignalLength: " & .SignalLength)
                        ' The range is saved as the text shown in the channel's range box, not as
                        ' a number.
                        Texte.AppendLine("SignalRange: " & TabTxtRangeCH(CH).Text)
                        Texte.AppendLine("MinimumSamplingTime: " & NombreTexte(.MinimumSamplingTime))
                        Texte.AppendLine("SamplingFactor: " & NombreTexte(.SamplingFactor))
                        Texte.AppendLine("Signe: " & .DisplayParameters.Signe)
                        Texte.AppendLine("UnitFactor: " & NombreTexte(.DisplayParameters.UnitFactor))
                        Texte.AppendLine("Offset: " & NombreTexte(.DisplayParameters.Offset))
                        Texte.AppendLine("Mask: " & .DisplayParameters.Mask)
                        ' The colour is written as a signed 32-bit ARGB integer, e.g. opaque red
                        ' gives -65536.
                        Texte.AppendLine("Color: " & .DisplayParameters.Color.ToArgb)
                        ' The count comes from PointsNbr, then one SampleValue line follows per
                        ' element of Points. No sample lines are written when Points is Nothing,
                        ' even if PointsNbr is not zero.
                        Texte.AppendLine("NumberOfSamples: " & .PointsNbr)
                        If .Points IsNot Nothing Then
                            For Each Valeur As Double In .Points
                                Texte.AppendLine("SampleValue: " & NombreTexte(Valeur))
                            Next
                        End If
                    End With
                End If
            Next
            ' The whole text is built in memory before this call, so an error while building
            ' leaves any existing file untouched. WriteAllText then replaces the file's content.
            IO.File.WriteAllText(SaveFileDialog1.FileName, Texte.ToString)
            MessageInfos("Trace saved: " & SaveFileDialog1.FileName, Color.Black)
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Btn_SaveTrace_Click du module FrmOscillo")
            MsgBox("The trace could not be saved!", MsgBoxStyle.Critical)
        End Try
    End Sub

    'Export CSV : une ligne par échantillon, le temps (µs depuis le début de l'acquisition) puis la valeur de chaque voie sélectionnée dans son unité
    Private Sub Btn_ExportCSVtrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ExportCSVtrace.Click
        Dim Texte As New System.Text.StringBuilder
        ' Exported channels are those that are selected and hold points, in ascending index order
        ' from 0 to 7. This order also fixes the column order.
        Dim Voies As List(Of Integer) = Enumerable.Range(0, 8).Where(Function(I) Channel(I).Selected AndAlso Channel(I).Points IsNot Nothing).ToList

        ' The check comes before the dialog so the user is not asked for a file name when there is
        ' nothing to write.
        If Voies.Count = 0 Then
            MsgBox("There is no trace to export!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Not ChoisirFichier("CSV files (*.csv)|*.csv", "csv", "Export the trace") Then Exit Sub
        Try
            Texte.Append("""Time (µs)""")
            For Each I As Integer In Voies
                ' Each header is "name (unit)" in double quotes, with embedded quotes doubled as
                ' CSV requires, e.g. name Pos"A and unit mm give "Pos""A (mm)".
                Texte.Append(",""" & Replace(Channel(I).SignalName & " (" & Channel(I).SignalUnit & ")", """", """""") & """")
            Next
            Texte.AppendLine()
            ' The time step comes from the first exported channel only, so every column shares its
            ' time axis. For example, SamplingFactor 4 and MinimumSamplingTime 62.5 give rows at
            ' 0, 250, 500.
            Dim Periode As Double = Channel(Voies(0)).SamplingFactor * Channel(Voies(0)).MinimumSamplingTime
            ' Rows run up to the longest channel. A shorter channel leaves empty cells once its
            ' samples run out.
            For K As Integer = 0 To Voies.Max(Function(I) Channel(I).Points.Length) - 1
                Texte.Append(NombreTexte(K * Periode))
                For Each I As Integer In Voies
                    Texte.Append(",")
                    ' Raw samples are converted to display units with the sign and unit factor,
                    ' e.g. raw 1000, Signe -1 and UnitFactor 0.001 give -1.
                    If K < Channel(I).Points.Length Then Texte.Append(NombreTexte(Channel(I).Points(K) * Channel(I).DisplayParameters.Signe * Channel(I).DisplayParameters.UnitFactor))
                Next
                Texte.AppendLine()
            Next
            ' The file is written in UTF-8 so the µ of the time header is kept.
            IO.File.WriteAllText(SaveFileDialog1.FileName, Texte.ToString, System.Text.Encoding.UTF8)
            MessageInfos("Trace exported: " & SaveFileDialog1.FileName, Color.Black)
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Btn_ExportCSVtrace_Click du module FrmOscillo")
            MsgBox("The trace could not be exported!", MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

#Region "Impression"

    'Textes des champs d'impression, sans le texte d'invite
    Private Function TitreImpression() As String
        ' The placeholder is removed and the result trimmed, so an untouched field gives "".
        ' PreparerImpression and EcrireBloc then skip it.
        Return Trim(Replace(Rtb_AdditionalTitleOnPrint.Text, "< add a title >", ""))
    End Function

    Private Function CommentaireImpression() As String
        Return Trim(Replace(Rtb_AdditionalCommentOnPrint.Text, "< add a comment >", ""))
    End Function

    'Mesures affichées (voie, type, valeur, unité), vide si Chk_PrintMeasureData n'est pas coché
    Private Function MesuresImpression() As String
        Dim Lignes As New List(Of String)
        ' Only rows among the four whose value box is not empty are kept. They are joined with
        ' CRLF, giving "" when there are none.
        If Chk_PrintMeasureData.Checked Then
            For J As Integer = 0 To 3
                If TabTxtMeasureValue(J).Text <> "" Then
                    Lignes.Add(TabCboChannelSelect(J).Text & " " & TabCboMeasureType(J).Text & ": " & TabTxtMeasureValue(J).Text & " " & TabLblMeasureUnit(J).Text)
                End If
            Next
        End If
        Return String.Join(vbCrLf, Lignes)
    End Function

    'MyClipBoard : texte (titre, commentaire, mesures) et image du graphe ; aperçu dans GB_Print
    Private Sub PreparerImpression()
        Try
            ' Empty parts are dropped before joining, so a missing title or comment leaves no
            ' blank line.
            MyClipBoard.MyText = String.Join(vbCrLf, New String() {TitreImpression(), CommentaireImpression(), MesuresImpression()}.Where(Function(T) T <> ""))
            ' Each call makes a new bitmap at the chart's current size and replaces the one held
            ' in MyClipBoard.MyBmp.
            MyClipBoard.MyBmp = New Bitmap(Chart1.Width, Chart1.Height)
            ' The bitmap captures the chart as drawn at the moment of the call, so clipboard and
            ' print both show the current display.
            Chart1.DrawToBitmap(MyClipBoard.MyBmp, New Rectangle(0, 0, Chart1.Width, Chart1.Height))
            Pic_PrintEcran.Image = MyClipBoard.MyBmp
            Rtb_Print.Text = MyClipBoard.MyText
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure PreparerImpression du module FrmOscillo")
        End Try
    End Sub

    Private Sub Chk_PrintMeasureData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_PrintMeasureData.CheckedChanged
        ' Rebuilding here keeps the preview text in step with the checkbox.
        PreparerImpression()
    End Sub

    Private Sub Btn_PrintToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_PrintToClipboard.Click
        ' One DataObject carries both text and bitmap, so the pasting program can take the format
        ' it supports.
        Dim Donnees As New DataObject
        Try
            ' Rebuilt first so the clipboard gets the current chart and fields.
            PreparerImpression()
            Donnees.SetData(DataFormats.Text, MyClipBoard.MyText)
            Donnees.SetData(DataFormats.Bitmap, MyClipBoard.MyBmp)
            ' True keeps the data on the clipboard after the application exits.
            Clipboard.SetDataObject(Donnees, True)
            MessageInfos("Trace copied to the clipboard", Color.Black)
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Btn_PrintToClipboard_Click du module FrmOscillo")
        End Try
    End Sub

    'Choix de l'imprimante puis aperçu, d'où l'impression est lancée
    Private Sub Btn_PrintToPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_PrintToPrinter.Click
        Try
            ' Prepared first so MyBmp and the texts are current when PrintPage runs.
            PreparerImpression()
            docToPrint.DocumentName = "Oscilloscope"
            PrintDialog1.Document = docToPrint
            ' The preview opens only after the printer is confirmed. Printing from the preview
            ' raises docToPrint.PrintPage.
            If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                PrintPreviewDialog1.Document = docToPrint
                PrintPreviewDialog1.ShowDialog()
            End If
        Catch ex As Exception
            MessageToLogFile("Erreur dans la procédure Btn_PrintToPrinter_Click du module FrmOscillo")
            MsgBox("Printing error!", MsgBoxStyle.Critical)
        End Try
    End Sub

    'Texte sur la largeur de la zone à partir de Y ; rend la hauteur occupée
    Private Function EcrireBloc(ByVal G As Graphics, ByVal Texte As String, ByVal Police As Font, ByVal Zone As Rectangle, ByVal Y As Single) As Single
        ' Empty text takes no space, not even the 10-unit gap.
        If Texte = "" Then Return 0
        ' The height is measured with the zone width as the wrap width, so wrapped text gets its
        ' full height.
        Dim Hauteur As Single = G.MeasureString(Texte, Police, Zone.Width).Height
        G.DrawString(Texte, Police, Brushes.Black, New RectangleF(Zone.Left, Y, Zone.Width, Hauteur))
        ' 10 units of spacing are added below the block. The caller adds the returned value to its
        ' Y.
        Return Hauteur + 10
    End Function

    'Page : titre, image du graphe sur la largeur de la page, commentaire, mesures si cochées
    Private Sub docToPrint_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles docToPrint.PrintPage
        Dim Zone As Rectangle = e.MarginBounds
        Dim Y As Single = Zone.Top

        ' If the page is printed before any preparation, the bitmap and texts are built here.
        If MyClipBoard.MyBmp Is Nothing Then PreparerImpression()
        Using PoliceTitre As New Font("Arial", 16, FontStyle.Bold), Police As New Font("Arial", 10)
            Y += EcrireBloc(e.Graphics, TitreImpression(), PoliceTitre, Zone, Y)
            If MyClipBoard.MyBmp IsNot Nothing Then
                ' The image height keeps the bitmap's aspect ratio at full margin width, e.g. an
                ' 800×400 chart in a 650-wide zone is drawn 325 high.
                Dim Hauteur As Single = Zone.Width * MyClipBoard.MyBmp.Height / MyClipBoard.MyBmp.Width
                e.Graphics.DrawImage(MyClipBoard.MyBmp, Zone.Left, Y, Zone.Width, Hauteur)
                Y += Hauteur + 10
            End If
            Y += EcrireBloc(e.Graphics, CommentaireImpression(), Police, Zone, Y)
            ' This is the last block, so the returned height is not needed.
            EcrireBloc(e.Graphics, MesuresImpression(), Police, Zone, Y)
        End Using
        ' Everything is drawn on one page. Content taller than the margins is not carried to a
        ' second page.
        e.HasMorePages = False
    End Sub

#End Region

End Class
