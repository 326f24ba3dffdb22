<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Txt_Intro = New System.Windows.Forms.TextBox()
        Me.Chk_ConfigFiles = New System.Windows.Forms.CheckBox()
        Me.Chk_PasswordFiles = New System.Windows.Forms.CheckBox()
        Me.Chk_UserMotorFiles = New System.Windows.Forms.CheckBox()
        Me.Chk_ProjectFiles = New System.Windows.Forms.CheckBox()
        Me.Cmd_StartImportation = New System.Windows.Forms.Button()
        Me.Cmd_Cancel = New System.Windows.Forms.Button()
        Me.Chk_DoNotDisplayAgain = New System.Windows.Forms.CheckBox()
        Me.Lbl_FileSelection = New System.Windows.Forms.Label()
        Me.Lbl_folderSelection = New System.Windows.Forms.Label()
        Me.Cmd_FolderSelection = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SuspendLayout()
        '
        'Txt_Intro
        '
        Me.Txt_Intro.BackColor = System.Drawing.SystemColors.Control
        Me.Txt_Intro.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Txt_Intro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Intro.ForeColor = System.Drawing.Color.Blue
        Me.Txt_Intro.Location = New System.Drawing.Point(10, 10)
        Me.Txt_Intro.Multiline = True
        Me.Txt_Intro.Name = "Txt_Intro"
        Me.Txt_Intro.Size = New System.Drawing.Size(464, 78)
        Me.Txt_Intro.TabIndex = 0
        Me.Txt_Intro.Text = "Texte initialisé dans le code"
        '
        'Chk_ConfigFiles
        '
        Me.Chk_ConfigFiles.AutoSize = True
        Me.Chk_ConfigFiles.Location = New System.Drawing.Point(19, 122)
        Me.Chk_ConfigFiles.Name = "Chk_ConfigFiles"
        Me.Chk_ConfigFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Chk_ConfigFiles.Size = New System.Drawing.Size(133, 17)
        Me.Chk_ConfigFiles.TabIndex = 1
        Me.Chk_ConfigFiles.Text = "User configuration files"
        Me.Chk_ConfigFiles.UseVisualStyleBackColor = True
        '
        'Chk_PasswordFiles
        '
        Me.Chk_PasswordFiles.AutoSize = True
        Me.Chk_PasswordFiles.Location = New System.Drawing.Point(19, 145)
        Me.Chk_PasswordFiles.Name = "Chk_PasswordFiles"
        Me.Chk_PasswordFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Chk_PasswordFiles.Size = New System.Drawing.Size(93, 17)
        Me.Chk_PasswordFiles.TabIndex = 2
        Me.Chk_PasswordFiles.Text = "Password files"
        Me.Chk_PasswordFiles.UseVisualStyleBackColor = True
        '
        'Chk_UserMotorFiles
        '
        Me.Chk_UserMotorFiles.AutoSize = True
        Me.Chk_UserMotorFiles.Location = New System.Drawing.Point(19, 168)
        Me.Chk_UserMotorFiles.Name = "Chk_UserMotorFiles"
        Me.Chk_UserMotorFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Chk_UserMotorFiles.Size = New System.Drawing.Size(98, 17)
        Me.Chk_UserMotorFiles.TabIndex = 3
        Me.Chk_UserMotorFiles.Text = "User motor files"
        Me.Chk_UserMotorFiles.UseVisualStyleBackColor = True
        '
        'Chk_ProjectFiles
        '
        Me.Chk_ProjectFiles.AutoSize = True
        Me.Chk_ProjectFiles.Location = New System.Drawing.Point(19, 191)
        Me.Chk_ProjectFiles.Name = "Chk_ProjectFiles"
        Me.Chk_ProjectFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Chk_ProjectFiles.Size = New System.Drawing.Size(80, 17)
        Me.Chk_ProjectFiles.TabIndex = 4
        Me.Chk_ProjectFiles.Text = "Project files"
        Me.Chk_ProjectFiles.UseVisualStyleBackColor = True
        '
        'Cmd_StartImportation
        '
        Me.Cmd_StartImportation.Location = New System.Drawing.Point(57, 280)
        Me.Cmd_StartImportation.Name = "Cmd_StartImportation"
        Me.Cmd_StartImportation.Size = New System.Drawing.Size(171, 29)
        Me.Cmd_StartImportation.TabIndex = 5
        Me.Cmd_StartImportation.Text = "Start importation"
        Me.Cmd_StartImportation.UseVisualStyleBackColor = True
        '
        'Cmd_Cancel
        '
        Me.Cmd_Cancel.Location = New System.Drawing.Point(247, 280)
        Me.Cmd_Cancel.Name = "Cmd_Cancel"
        Me.Cmd_Cancel.Size = New System.Drawing.Size(171, 29)
        Me.Cmd_Cancel.TabIndex = 6
        Me.Cmd_Cancel.Text = "Cancel"
        Me.Cmd_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_DoNotDisplayAgain
        '
        Me.Chk_DoNotDisplayAgain.AutoSize = True
        Me.Chk_DoNotDisplayAgain.Location = New System.Drawing.Point(19, 322)
        Me.Chk_DoNotDisplayAgain.Name = "Chk_DoNotDisplayAgain"
        Me.Chk_DoNotDisplayAgain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Chk_DoNotDisplayAgain.Size = New System.Drawing.Size(211, 17)
        Me.Chk_DoNotDisplayAgain.TabIndex = 7
        Me.Chk_DoNotDisplayAgain.Text = "Ne plus afficher cette boite de dialogue"
        Me.Chk_DoNotDisplayAgain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Chk_DoNotDisplayAgain.UseVisualStyleBackColor = True
        '
        'Lbl_FileSelection
        '
        Me.Lbl_FileSelection.AutoSize = True
        Me.Lbl_FileSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_FileSelection.Location = New System.Drawing.Point(16, 91)
        Me.Lbl_FileSelection.Name = "Lbl_FileSelection"
        Me.Lbl_FileSelection.Size = New System.Drawing.Size(224, 16)
        Me.Lbl_FileSelection.TabIndex = 8
        Me.Lbl_FileSelection.Text = "1. Select the files type to import"
        '
        'Lbl_folderSelection
        '
        Me.Lbl_folderSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_folderSelection.Location = New System.Drawing.Point(16, 223)
        Me.Lbl_folderSelection.Name = "Lbl_folderSelection"
        Me.Lbl_folderSelection.Size = New System.Drawing.Size(352, 39)
        Me.Lbl_folderSelection.TabIndex = 9
        Me.Lbl_folderSelection.Text = "2. Select the folder where the older versions of the software were installed"
        '
        'Cmd_FolderSelection
        '
        Me.Cmd_FolderSelection.Location = New System.Drawing.Point(374, 223)
        Me.Cmd_FolderSelection.Name = "Cmd_FolderSelection"
        Me.Cmd_FolderSelection.Size = New System.Drawing.Size(44, 20)
        Me.Cmd_FolderSelection.TabIndex = 10
        Me.Cmd_FolderSelection.Text = "..."
        Me.Cmd_FolderSelection.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 351)
        Me.ControlBox = False
        Me.Controls.Add(Me.Cmd_FolderSelection)
        Me.Controls.Add(Me.Lbl_folderSelection)
        Me.Controls.Add(Me.Lbl_FileSelection)
        Me.Controls.Add(Me.Chk_DoNotDisplayAgain)
        Me.Controls.Add(Me.Cmd_Cancel)
        Me.Controls.Add(Me.Cmd_StartImportation)
        Me.Controls.Add(Me.Chk_ProjectFiles)
        Me.Controls.Add(Me.Chk_UserMotorFiles)
        Me.Controls.Add(Me.Chk_PasswordFiles)
        Me.Controls.Add(Me.Chk_ConfigFiles)
        Me.Controls.Add(Me.Txt_Intro)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Txt_Intro As System.Windows.Forms.TextBox
    Friend WithEvents Chk_ConfigFiles As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PasswordFiles As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_UserMotorFiles As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ProjectFiles As System.Windows.Forms.CheckBox
    Friend WithEvents Cmd_StartImportation As System.Windows.Forms.Button
    Friend WithEvents Cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents Chk_DoNotDisplayAgain As System.Windows.Forms.CheckBox
    Friend WithEvents Lbl_FileSelection As System.Windows.Forms.Label
    Friend WithEvents Lbl_folderSelection As System.Windows.Forms.Label
    Friend WithEvents Cmd_FolderSelection As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

End Class
