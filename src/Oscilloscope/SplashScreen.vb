''' <summary>
''' Shows a splash form with one of four pictures chosen at random, unless the saved NoSplashScreen
''' setting says to skip it. The checkbox writes that setting, and the Skip button sets a shared
''' GlobalVariable flag.
''' </summary>
Public NotInheritable Class SplashScreen

    Private Sub Btn_Skip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Skip.Click
        GlobalVariable.SkipSplashscreen = True
    End Sub

    Private Sub SplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If My.Settings.NoSplashScreen = True Then ' ----------Show splash screen or not
            ' The form is disposed before any picture is chosen, and Exit Sub stops the rest of
            ' the handler from running on the disposed form.
            Me.Dispose()
            Exit Sub
        End If

        Dim PictureNumber As New Random
        ' Next(1, 5) excludes its upper bound, so the value is 1 through 4.
        Select Case PictureNumber.Next(1, 5)
            Case 1
                PictureBox1.Visible = True
            Case 2
                PictureBox2.Visible = True
            Case 3
                PictureBox3.Visible = True
            Case 4
                PictureBox4.Visible = True
            Case 5
                PictureBox4.Visible = True
        End Select
    End Sub

    Private Sub Chk_DoNotShowMe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_DoNotShowMe.CheckedChanged
        ' The setting changes as soon as the box is ticked, and it is only checked the next time
        ' the form loads.
        If Chk_DoNotShowMe.Checked = True Then
            My.Settings.NoSplashScreen = True
        Else
            My.Settings.NoSplashScreen = False
        End If
    End Sub

End Class
