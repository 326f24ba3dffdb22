'Ecran d'accueil de GardeVia : fond du skin, animation (PictureBox1) et texte de l'étape en cours.
'Le thread de démarrage l'appelle : SetLabelText, Cmd_Refresh et Cmd_Dispose passent leur travail au thread de l'UI.
Public Class FrmSplashScreen
    Inherits System.Windows.Forms.Form

    Friend PictureBox1 As New PictureBox With {.Visible = False, .BackColor = Color.Transparent, .SizeMode = PictureBoxSizeMode.CenterImage, .Bounds = New Rectangle(0, 0, 400, 200)}
    Friend Label1 As New Label With {.BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleCenter, .Bounds = New Rectangle(0, 200, 400, 50)}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(400, 250)
        Me.BackgroundImageLayout = ImageLayout.Stretch
        Me.Controls.Add(PictureBox1)
        Me.Controls.Add(Label1)
    End Sub

    Public Sub SetLabelText(ByVal Texte As String)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf SetLabelText), Texte)
        Else
            Label1.Text = Texte
        End If
    End Sub

    Public Sub Cmd_Refresh()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf Cmd_Refresh))
        Else
            Me.Refresh()
        End If
    End Sub

    Public Sub Cmd_Dispose()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf Cmd_Dispose))
        Else
            Me.Close()
        End If
    End Sub

End Class
