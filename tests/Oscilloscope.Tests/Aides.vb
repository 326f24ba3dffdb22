Imports System.Reflection
Imports System.Windows.Forms

'Aides communes aux tests de la fenêtre : champs privés de Mono WinForms, attente en pompant les messages,
'événements déclenchés et boutons cliqués comme par l'utilisateur, boîtes de message et dialogues de fichier répondus
Friend Module Aides

    Friend Function Champ(ByVal Objet As Object, ByVal Nom As String) As Object
        Dim Type = Objet.GetType
        Do Until Type.GetField(Nom, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing
            Type = Type.BaseType
        Loop
        Return Type.GetField(Nom, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Objet)
    End Function

    Friend Sub Attendre(ByVal Condition As Func(Of Boolean), Optional ByVal Ms As Integer = 10000)
        Dim Chrono = Stopwatch.StartNew
        Do Until Condition() Or Chrono.ElapsedMilliseconds > Ms
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    'Evénement d'un contrôle comme l'utilisateur le déclenche (OnClick, OnKeyDown)
    Friend Sub Declencher(ByVal Controle As Control, ByVal Methode As String, ByVal Args As EventArgs)
        GetType(Control).GetMethod(Methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Controle, {Args})
    End Sub

    'Un contrôle ne réagit que visible : sa page est affichée d'abord
    Friend Sub Afficher(ByVal Controle As Control)
        Dim Page = Controle.Parent
        Do Until Page Is Nothing OrElse TypeOf Page Is TabPage
            Page = Page.Parent
        Loop
        If Page IsNot Nothing Then CType(Page.Parent, TabControl).SelectedTab = Page
        Application.DoEvents()
    End Sub

    Friend Sub Cliquer(ByVal Bouton As Button)
        Afficher(Bouton)
        Bouton.PerformClick()
    End Sub

    'Dialogue d'ouverture ou d'enregistrement affiché : le fichier donné, puis son bouton ; False s'il n'est pas affiché
    Friend Function RepondreFichier(ByVal Dialogue As FileDialog, ByVal Fichier As String) As Boolean
        Dim Nom As ComboBox = Champ(Dialogue, "fileNameComboBox")
        If Nom Is Nothing OrElse Nom.FindForm Is Nothing OrElse Not Nom.FindForm.Visible Then Return False
        Nom.Text = Fichier
        CType(Champ(Dialogue, "openSaveButton"), Button).PerformClick()
        Return True
    End Function

    'Ferme les boîtes de message ouvertes et garde leur texte
    Friend Sub RepondreMessages(ByVal Messages As List(Of String))
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
            If F.GetType.Name = "MessageBoxForm" AndAlso F.Visible Then
                Messages.Add(Champ(F, "msgbox_text"))
                F.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

End Module
