Public Class FrmCommande

    Private SplashScreenWindow As New FrmSplashScreen

    Private Sub FrmCommande_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The timer stays off until the module has been referenced. Otherwise a tick would find no
        ' CALVOBEXModule process and end the application before the module starts.
        Tim_SurveillanceProcessus.Enabled = False

        'close module executable:
        Try
            ' Every CALVOBEXModule process found is killed. Failures are ignored.
            For Each Proc As Process In Process.GetProcessesByName("CALVOBEXModule")
                Proc.Kill()
            Next
        Catch
        End Try

        'Vérification du dossier de config et récupération du chemin d'installation du Driveserver
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\..\..\DebugMode.txt") Then
            AllUsersDataPath = "..\.."
        Else
            Dim RegKey As Microsoft.Win32.RegistryKey
            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders\")
            Dim KeyValue As String = RegKey.GetValue("Common AppData")
            ' A missing or empty value falls back to ProgramData. If that folder does not exist
            ' either, the application ends.
            If KeyValue <> "" Then
                AllUsersDataPath = RegKey.GetValue("Common AppData") & "\DriveStudio"
                'Solution de contournoment pour le bug de .net 2 apparu à partir du SP1 de Vista: 
                AllUsersDataPath = Replace(AllUsersDataPath, "\\", "\")
            Else
                If My.Computer.FileSystem.DirectoryExists(Environment.GetEnvironmentVariable("ProgramData")) Then
                    AllUsersDataPath = Environment.GetEnvironmentVariable("ProgramData") & "\DriveStudio"
                Else
                    End
                End If
            End If
        End If
        'chargement de la config
        If (My.Computer.FileSystem.FileExists(AllUsersDataPath & "\CALVOBEXConfig.dat")) Then
            GlobalProc.AnalyserConfig(AllUsersDataPath & "\CALVOBEXConfig.dat")
        Else
            ' Without a config file, language index 3 is used for every translated message.
            LangueCourante = 3
        End If

        'personnalisation de l'ecran d'accueil
        If (My.Computer.FileSystem.FileExists(AllUsersDataPath & "\skin\SplashScreen.bmp")) Then
            ' Both skin files are optional. The splash keeps its defaults when they are absent.
            SplashScreenWindow.BackgroundImage = System.Drawing.Image.FromFile(AllUsersDataPath & "\skin\SplashScreen.bmp")
        End If
        If (My.Computer.FileSystem.FileExists(AllUsersDataPath & "\skin\Animation.gif")) Then
            SplashScreenWindow.PictureBox1.Image = System.Drawing.Image.FromFile(AllUsersDataPath & "\skin\Animation.gif")
            SplashScreenWindow.PictureBox1.Visible = True
        End If


        'affichage splash
        SplashScreenWindow.Show()

        'lancement de la suite dans un thread pour éviter les bug d'accès à l'UI par le thread splashscreen
        Dim T1 As Threading.Thread = Nothing
        T1 = New Threading.Thread(AddressOf StartWrapper)
        T1.Start()
    End Sub
    Private Sub StartWrapperFunc()
        StartWrapper()
    End Sub
    Private Sub StartWrapper()
        Dim RegKey As Microsoft.Win32.RegistryKey
        'récupération des arguments passés à l'application
        Dim strCmddata As String = ""
        Dim s As String() = Environment.GetCommandLineArgs()
        strCmddata = String.Join(";", s)
        ' The first argument is the executable path. Example: {"GardeVia.exe", "-a", "x"} joins
        ' to "GardeVia.exe;-a;x", the text after the first ";" is "-a;x", and that becomes "-a
        ' x". With no arguments there is no ";", so the result is empty.
        If InStr(strCmddata, ";") > 0 Then
            strCmddata = Mid(strCmddata, InStr(strCmddata, ";") + 1)
            strCmddata = Replace(strCmddata, ";", " ")
        Else
            strCmddata = ""
        End If
        'message splash
        SplashScreenWindow.SetLabelText(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 1))
        SplashScreenWindow.Cmd_Refresh()
        'récupération des informations de base pour le serveur:
        Try
            ' The server name, path and dictionaries path come from HKEY_USERS\.Default. If the
            ' key is missing, the exception shows a message and the application ends.
            RegKey = Microsoft.Win32.Registry.Users.OpenSubKey(".Default\Software\DriveServer\Infos")
            DriveServerNameKey = RegKey.GetValue("DriveServerName")
            DriveServerPathKey = RegKey.GetValue("DriveServerPath")
            DictionariesPathKey = RegKey.GetValue("DictionariesPath")
        Catch
            MsgBox(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 3), MsgBoxStyle.Exclamation, GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 2))
            End
        End Try

        'Creation de la connection avec le serveur
        Try
            MyClientNumber = ReferenceToServer()
            ' Zero means the server could not be started or did not give a positive client number,
            ' so the application ends here.
            If MyClientNumber = 0 Then
                If ConnectedOnServer Then
                    If myService.Fct_RemoveClientReference(MyClientNumber) = 0 Then 'retrait de cette instance de la liste des clients connectés au service'
                        myChannelFactory.Abort()
                    Else
                        myChannelFactory.Abort()
                    End If
                End If
                End
            End If
            'fermeture du splashscreen (on ferme le splashscreen ici car on affiche ensuite des messagebox et il n'y aurait plus de taskbar)
            SplashScreenWindow.Cmd_Dispose()
            'creation de l'interface de communication et du lien avec le service
            objWrapperInstance = New GardeVia.CbWrapperClass
            ' Late-bound COM creation by ProgID. Calls on ObjVB6Module are resolved at run time.
            ObjVB6Module = CreateObject("CALVOBEXModule.CbClientClass")
            ' The arguments are passed only when some were given on the command line.
            If strCmddata <> "" Then
                ObjVB6Module.WrapperReferencement(objWrapperInstance, DictionariesPathKey, strCmddata)
            Else
                ObjVB6Module.WrapperReferencement(objWrapperInstance, DictionariesPathKey)
            End If
            Me.Invoke(New MethodInvoker(AddressOf Tim_SurveillanceProcessus.Start))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 2))
            If ConnectedOnServer Then
                If myService.Fct_RemoveClientReference(MyClientNumber) = 0 Then 'retrait de cette instance de la liste des clients connectés au service'
                    myChannelFactory.Abort()
                Else
                    myChannelFactory.Abort()
                End If
            End If
            End
        End Try
    End Sub
    Private Function ReferenceToServer() As Int16
        Dim myProcess() As Process
        ReferenceToServer = 0
        DriveServerStarted = False
        Dim myDualCallBack As System.ServiceModel.InstanceContext
        'test si le serveur est lancé
        Try
            myProcess = Process.GetProcessesByName(DriveServerNameKey)
            If myProcess.Length = 0 Then 'le processus n'est pas lancé
                SplashScreenWindow.SetLabelText(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 4))
                SplashScreenWindow.Cmd_Refresh()
                Dim myDriveProcess As New Process
                myDriveProcess.StartInfo.FileName = DriveServerPathKey
                myDriveProcess.Start()
                ' Close releases only this Process object. The started server keeps running.
                myDriveProcess.Close()
                DriveServerStarted = True
                SplashScreenWindow.SetLabelText(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 5))
                SplashScreenWindow.Cmd_Refresh()
            Else 'le processus a été lancé
                ' The server is listed but has exited. Wait until no process of that name is
                ' listed, then start a new one.
                If myProcess(0).HasExited = True Then 'le processus est fermé
                    Do
                        myProcess = Process.GetProcessesByName(DriveServerNameKey)
                    Loop Until myProcess.Length = 0


                    Dim myDriveProcess As New Process
                    myDriveProcess.StartInfo.FileName = DriveServerPathKey
                    myDriveProcess.Start()
                    myDriveProcess.Close()
                    DriveServerStarted = True
                Else
                    'le processus est en cours de lancement
                    SplashScreenWindow.SetLabelText(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 6))
                    SplashScreenWindow.Cmd_Refresh()
                    ' A running server counts as started, so the connection below is still
                    ' attempted.
                    DriveServerStarted = True
                End If
            End If
        Catch
            DriveServerStarted = False
        End Try

        If DriveServerStarted Then 'le lancement du server a réussi
            'Creation de la connection avec le serveur
            Try
                SplashScreenWindow.SetLabelText(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 7))
                SplashScreenWindow.Cmd_Refresh()
                myDualCallBack = New System.ServiceModel.InstanceContext(New GardeVia.CbCallbackClass)
                myChannelFactory = New ServiceModel.DuplexChannelFactory(Of DriveInterface.IDriveService)(myDualCallBack, "NetTcpBinding_IDriveService")
                RegisterOnServer()
                ' Only a positive number counts as registered. ConnectedOnServer stays False
                ' otherwise, so later cleanup does not call Fct_RemoveClientReference.
                If MyClientNumber > 0 Then
                    ConnectedOnServer = True
                    ReferenceToServer = MyClientNumber
                End If
                SplashScreenWindow.SetLabelText(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 8))
                SplashScreenWindow.Cmd_Refresh()
            Catch ex As Exception
                ' Any failure while creating the channel or registering shows a message and ends
                ' the application.
                MsgBox(GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 9), MsgBoxStyle.Critical, GlobalProc.Translate(LangueCourante, "Wrapper", "Messages", 10))
                If ConnectedOnServer Then
                    If myService.Fct_RemoveClientReference(MyClientNumber) = 0 Then 'retrait de cette instance de la liste des clients connectés au service'
                        myChannelFactory.Abort()
                    Else
                        myChannelFactory.Abort()
                    End If
                End If
                End
            End Try

        End If
    End Function

    ''' <summary>
    ''' Runs every 1000 ms once the module is referenced. When no CALVOBEXModule process remains, this
    ''' client unregisters and the application ends.
    ''' </summary>
    Private Sub Tim_SurveillanceProcessus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tim_SurveillanceProcessus.Tick
        Try
            If Process.GetProcessesByName("CALVOBEXModule").Length = 0 Then
                Try
                    If ConnectedOnServer Then
                        If myService.Fct_RemoveClientReference(MyClientNumber) = 0 Then 'retrait de cette instance de la liste des clients connectés au service'
                            myChannelFactory.Abort()
                        Else
                            myChannelFactory.Abort()
                        End If
                        ' Cleared so this client is never unregistered twice.
                        ConnectedOnServer = False
                    End If

                    End
                Catch
                    End
                End Try

            End If
        Catch
            ' Errors while listing processes are ignored, and the next tick checks again.
            Exit Sub
        End Try

    End Sub
End Class
