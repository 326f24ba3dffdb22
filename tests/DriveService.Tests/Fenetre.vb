Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Un thread d'interface comme celui de DriveHost (Form1), et les données dans un dossier de test
''' ("Common AppData" écrit dans le registre de Mono).
''' </summary>
Module Fenetre
    ''' <summary>
    ''' The scratch data folder, next to the test binaries.
    ''' </summary>
    Public ReadOnly Dossier As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Donnees")
    ''' <summary>
    ''' Set once, by the UI thread; its Invoke is how each SurUI reaches that thread.
    ''' </summary>
    Private Forme As Form

    Private Sub Demarrer()
        ' Only the first call starts the UI thread; the assembly attribute above stops tests from
        ' running in parallel.
        If Forme IsNot Nothing Then Exit Sub
        IO.Directory.CreateDirectory(IO.Path.Combine(Dossier, "DriveStudio", "DriveServer"))
        ' The registry value is written before the UI thread starts.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").SetValue("Common AppData", Dossier)
        ' Demarrer waits on this event until Load has run, so AllUsersDataPath and the timeout are
        ' set before any work is invoked.
        Dim Pret As New Threading.ManualResetEvent(False)
        Dim Fil As New Threading.Thread(Sub()
                                            Dim F As New Form With {.ShowInTaskbar = False}
                                            AddHandler F.Load, Sub()
                                                                   AllUsersDataPath = Dossier
                                                                   Var_COM_TIMEOUT = c_COM_TIMEOUT
                                                                   Pret.Set()
                                                               End Sub
                                            ' Forme is assigned before Application.Run, so it is
                                            ' already set when Load releases Pret and the caller
                                            ' goes on to use it.
                                            Forme = F
                                            Application.Run(F)
                                        End Sub) With {.IsBackground = True}
        ' Windows Forms needs a single-threaded apartment.
        Fil.SetApartmentState(Threading.ApartmentState.STA)
        Fil.Start()
        Pret.WaitOne()
    End Sub

    Public Function SurUI(Of T)(ByVal Travail As Func(Of T)) As T
        Demarrer()
        ' Control.Invoke blocks until Travail has run on the UI thread and rethrows its exceptions
        ' here, so a failed assertion fails the calling test.
        Return Forme.Invoke(Travail)
    End Function

    Public Sub SurUI(ByVal Travail As Action)
        Demarrer()
        Forme.Invoke(Travail)
    End Sub

    ''' <summary>
    ''' Attend la fenêtre de configuration, coche une option et appuie sur Start.
    ''' </summary>
    Public Sub AppuyerStart(ByVal Choix As Func(Of RadioButton))
        ' Polls every 100 ms, for up to 20 s, for the dialog to be shown; once the time is up it
        ' clicks anyway.
        Dim Fin As Date = Now.AddSeconds(20)
        Do Until SurUI(Function() FenetreComConfig.Visible) OrElse Now > Fin
            Threading.Thread.Sleep(100)
        Loop
        SurUI(Sub()
                  ' Choix is evaluated on the UI thread, where the dialog's controls live.
                  Choix().Checked = True
                  FenetreComConfig.Btn_StartStopCOM.PerformClick()
              End Sub)
    End Sub
End Module
