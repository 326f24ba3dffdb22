Public Class Form1

    Public AllUsersDataPath As String
    Public AllUsersDocPath As String
    Public SourcePath As String
    Public SoftwareName As String

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        ' Récupération de la ligne de commande
        SoftwareName = String.Join(";", System.Environment.GetCommandLineArgs())
        ' GetCommandLineArgs puts the exe path first, so the text after the first ";" is the
        ' arguments joined by spaces: "C:\x\CALVOBEXImport.exe;Drive;Studio" gives "Drive Studio". With
        ' no arguments, SoftwareName stays the full exe path.

        If InStr(SoftwareName, ";") > 0 Then
            SoftwareName = Mid(SoftwareName, InStr(SoftwareName, ";") + 1)
            SoftwareName = Replace(SoftwareName, ";", " ")
        End If

        ' Réinitialisation des textes de la fenêtre
        Lbl_FileSelection.Text = Translate(10)
        Chk_ConfigFiles.Text = Translate(11)
        Chk_PasswordFiles.Text = Translate(12)
        Chk_ProjectFiles.Text = Translate(14)
        Chk_UserMotorFiles.Text = Translate(13)
        Lbl_folderSelection.Text = Translate(15)
        Cmd_StartImportation.Text = Translate(16)
        Cmd_Cancel.Text = Translate(17)
        Chk_DoNotDisplayAgain.Text = Translate(18)

        ' Lecture de la base de registres pour savoir si la fenetre doit etre affiché
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim CléLue As String

        Try
            ' A missing key leaves RegKey Nothing and a non-numeric value fails the comparison.
            ' Both errors are swallowed and the window is still shown.
            RegKey = Microsoft.Win32.Registry.Users.OpenSubKey(".default\" & "SOFTWARE\" & SoftwareName & "\")
            CléLue = RegKey.GetValue("FilesImported")
            RegKey.Close()
            ' End stops the process at once, before the form is ever displayed.
            If CléLue = 1 Then End
        Catch
        End Try

        ' Création du titre et du texte d'introduction
        Txt_Intro.Text = Translate(1, SoftwareName)

        ' Lecture des chemins Windows pour tous les utilisateurs
        Try
            ' Recherche du chemin des memes de descriptions
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")
            CléLue = RegKey.GetValue("Common AppData")
            ' A missing registry value compares equal to "" in VB, so it falls back to the
            ' ProgramData variable.
            If Not CléLue = "" Then
                AllUsersDataPath = RegKey.GetValue("Common AppData") & "\DriveStudio"
                ' This removes the doubled separator when the registry value ends with "\":
                ' "C:\ProgramData\" gives "C:\ProgramData\\DriveStudio", which becomes
                ' "C:\ProgramData\DriveStudio".
                AllUsersDataPath = Replace(AllUsersDataPath, "\\", "\")
            ElseIf My.Computer.FileSystem.DirectoryExists(Environment.GetEnvironmentVariable("ProgramData")) Then
                AllUsersDataPath = Environment.GetEnvironmentVariable("ProgramData") & "\DriveStudio"
            Else
                End
            End If

            ' Recherche du chemin de tous les documents
            RegKey.Close()
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")
            AllUsersDocPath = RegKey.GetValue("Common Documents") & "\DriveStudio"
            RegKey.Close()

        Catch
            ' Le logiciel ne va pas fonctionner si on ne trouve pas les chemins pour tous les utilisateurs
            End
        End Try

        ' Préselection du dossier source
        SourcePath = ""
        Chk_ConfigFiles.Select()
    End Sub

    Private Sub Cmd_StartImportation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_StartImportation.Click

        Dim UserMotorFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim FileIndex As Integer

        ' *****************************************************************************
        ' Verifications de coherence avant de commencer l'importation
        ' *****************************************************************************

        ' Verifie que le dossier source est bien connu de façon a évite de copier un dossier vide
        If SourcePath = "" Then
            MsgBox(Translate(2, SoftwareName), MsgBoxStyle.Exclamation, Translate(3))
            Exit Sub
        End If

        ' Verifie que le dossier n'est pas vide
        If Not My.Computer.FileSystem.FileExists(SourcePath & "\passwd.dat") Then
            MsgBox(Translate(4, SoftwareName), MsgBoxStyle.Exclamation, Translate(5))
            Exit Sub
        End If

        ' Verifie qu'au moins une case a cocher est bien cochée
        If Chk_ConfigFiles.Checked = False And Chk_PasswordFiles.Checked = False And Chk_UserMotorFiles.Checked = False And Chk_ProjectFiles.Checked = False Then
            MsgBox(Translate(6), MsgBoxStyle.Exclamation, Translate(7))
            Exit Sub
        End If

        ' *****************************************************************************
        ' Importation des données
        ' *****************************************************************************

        ' --------------------------------------------------------------------------------------
        ' Copie des fichiers de configuration
        ' --------------------------------------------------------------------------------------
        If Chk_ConfigFiles.Checked Then
            ' Copy du fichier CALVOBEXConfig.dat
            If My.Computer.FileSystem.FileExists(SourcePath & "\CALVOBEXConfig.dat") Then My.Computer.FileSystem.CopyFile(SourcePath & "\CALVOBEXConfig.dat", AllUsersDataPath & "\CALVOBEXConfig.dat", True)

            ' Copy du fichier Oscilloscope.cfg
            If My.Computer.FileSystem.FileExists(SourcePath & "\Oscilloscope\Oscilloscope.cfg") Then My.Computer.FileSystem.CopyFile(SourcePath & "\Oscilloscope\Oscilloscope.cfg", AllUsersDataPath & "\Oscilloscope\Oscilloscope.cfg", True)

            ' Copy du fichier Configscope.dat
            If My.Computer.FileSystem.FileExists(SourcePath & "\Oscilloscope\Configscope.dat") Then My.Computer.FileSystem.CopyFile(SourcePath & "\Oscilloscope\Configscope.dat", AllUsersDataPath & "\Oscilloscope\Configscope.dat", True)

            ' Copy du fichier Terminal.cfg
            If My.Computer.FileSystem.FileExists(SourcePath & "\Terminal\Terminal.cfg") Then My.Computer.FileSystem.CopyFile(SourcePath & "\Terminal\Terminal.cfg", AllUsersDataPath & "\Terminal\Terminal.cfg", True)
        End If

        ' --------------------------------------------------------------------------------------
        ' Copie du fichier des mots de passe
        ' --------------------------------------------------------------------------------------
        If Chk_PasswordFiles.Checked = True Then
            If My.Computer.FileSystem.FileExists(SourcePath & "\passwd.dat") Then
                ' Copie du fichier des mots de passe
                My.Computer.FileSystem.CopyFile(SourcePath & "\passwd.dat", AllUsersDataPath & "\passwd.dat", True)
            End If
        End If

        ' --------------------------------------------------------------------------------------
        ' Copie des fichiers projets
        ' --------------------------------------------------------------------------------------
        If Chk_ProjectFiles.Checked Then
            If My.Computer.FileSystem.DirectoryExists(SourcePath & "\Projects") Then
                ' Copie du dossier projets
                My.Computer.FileSystem.CopyDirectory(SourcePath & "\Projects", AllUsersDocPath & "\Projects", True)
            End If
        End If

        ' --------------------------------------------------------------------------------------
        ' Copie des fichiers moteurs qui ont été rajoutés par l'utilisateur
        ' --------------------------------------------------------------------------------------
        If Chk_UserMotorFiles.Checked And My.Computer.FileSystem.DirectoryExists(SourcePath & "\motors") Then
            ' Recherche dans le dossier motors de CALVOBEXConfig.dat
            UserMotorFiles = My.Computer.FileSystem.FindInFiles(SourcePath & "\motors", "<GlobalManufacturer>User</GlobalManufacturer>", True, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly)

            If UserMotorFiles.Count > 0 Then
                ' Si la recherche a trouvé au moins un dossier moteur, copie du fichier sources CALVOBEXConfig.dat d'un dossier vers destination
                For FileIndex = 0 To UserMotorFiles.Count - 1
                    My.Computer.FileSystem.CopyFile(UserMotorFiles(FileIndex), AllUsersDocPath & "\Motors\" & My.Computer.FileSystem.GetName(UserMotorFiles(FileIndex)), True)
                Next FileIndex
            End If
        End If

        ' Affichage du message final
        MsgBox(Translate(8), MsgBoxStyle.Information, Translate(9))
        ' The flag is written only after a completed import here, or on cancel.
        If Chk_DoNotDisplayAgain.Checked = True Then EnregistrerClefBDR()
        Close()
    End Sub

    Private Sub Cmd_FolderSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_FolderSelection.Click
        ' Affichage de la fenetre de sélection de dossier
        FolderBrowserDialog1.ShowNewFolderButton = False
        FolderBrowserDialog1.Description = Translate(2, SoftwareName)
        ' The dialog result is ignored. On cancel SelectedPath keeps its previous value, which is
        ' "" until a folder is chosen, and the empty-path check then blocks the import.
        FolderBrowserDialog1.ShowDialog()

        ' Stockage du dossier sélectionné dans le texte de l'interface
        SourcePath = FolderBrowserDialog1.SelectedPath
    End Sub

    Private Sub Cmd_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Cancel.Click
        If Chk_DoNotDisplayAgain.Checked = True Then EnregistrerClefBDR()
        Close()
    End Sub

    Private Sub EnregistrerClefBDR()
        ' Enregistrement dans la base de registre de la non verification a l'avenir
        Dim RegKey As Microsoft.Win32.RegistryKey

        Try
            ' If the key cannot be created, the process ends without closing the form.
            RegKey = Microsoft.Win32.Registry.Users.CreateSubKey(".default\" & "SOFTWARE\" & SoftwareName & "\")
            ' This is stored as a number and read back in Form1_Load by comparing it to 1.
            RegKey.SetValue("FilesImported", 1)
        Catch
            End
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text after the first ":" of the first line holding "#N:". It gives
    ''' "&lt;string&gt;" when the file or the item is missing, or when an error occurs before the
    ''' item is found.
    ''' </summary>
    Public Function Translate(ByRef ItemNumber As Integer, Optional ByRef Var1 As String = "", Optional ByRef Var2 As String = "") As String
        Dim Line As String
        Dim FileReader As System.IO.StreamReader
        Dim ItemFound As Boolean
        Dim SearchPosition As Integer

        On Error GoTo ReturnEmptyString

        ' Initialisation de la valeur de retour de la fonction
        Translate = "<string>"

        ' The path is relative to the current working directory, not to the exe folder.
        If My.Computer.FileSystem.FileExists(".\Translation.txt") = True Then
            ' Ouverture du fichier de traduction
            FileReader = My.Computer.FileSystem.OpenTextFileReader(".\Translation.txt", System.Text.Encoding.Default)

            ' Recherche de la ligne contenant la traduction
            Do While FileReader.EndOfStream = False And ItemFound = False
                Line = FileReader.ReadLine
                ' Matching uses the full "#N:" token, so item 1 does not match a line "#11:".
                If InStr(1, Line, "#" & ItemNumber.ToString & ":") <> 0 Then ItemFound = True
            Loop

            ' Si on a trouvé le texte demandé, re-affectation de la valeur de retour
            If ItemFound Then
                ' Recherche du premier (et normalement) seul separateur ":" "#11:blahblah" --> numero item = 11 et traduction = "blahblah"
                SearchPosition = InStr(1, Line, ":")
                ' Sauvegarde de la chaine de texte sauf le separator et le numero d'item
                Translate = Mid(Line, SearchPosition + 1)

                ' The optional arguments default to "", so an unused "%1" or "%2" is removed from
                ' the text.
                If Not IsNothing(Var1) Then Translate = Replace(Translate, "%1", Var1)	' Remplacement si besoin des parties variables du texte selon des variables externes
                If Not IsNothing(Var2) Then Translate = Replace(Translate, "%2", Var2)	' Remplacement si besoin des parties variables du texte selon des variables externes

                Translate = Replace(Translate, "<CR>", vbCrLf)	                            ' Remplacement des symboles de saut de ligne par les symboles de retour chariot
            End If
            FileReader.Close()
        End If

        Exit Function

' Error exit: the function keeps whatever value was last assigned to Translate.
ReturnEmptyString:	                                    ' Valeur de retour de la fonction --> $Translate = "<string>"
    End Function

End Class
