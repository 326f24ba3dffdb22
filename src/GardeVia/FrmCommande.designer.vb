<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCommande
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Public WithEvents _Lbl_bidon_1 As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Pour la modifier, utilisez le Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCommande))
        Me._Lbl_bidon_1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button10 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.Tim_SurveillanceProcessus = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        '_Lbl_bidon_1
        '
        Me._Lbl_bidon_1.BackColor = System.Drawing.Color.Transparent
        Me._Lbl_bidon_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Lbl_bidon_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me._Lbl_bidon_1.Location = New System.Drawing.Point(528, 432)
        Me._Lbl_bidon_1.Name = "_Lbl_bidon_1"
        Me._Lbl_bidon_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Lbl_bidon_1.Size = New System.Drawing.Size(154, 29)
        Me._Lbl_bidon_1.TabIndex = 81
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(675, 106)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 20)
        Me.Button1.TabIndex = 84
        Me.Button1.Text = "GD1 400/14 PS"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(675, 132)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(144, 20)
        Me.Button2.TabIndex = 85
        Me.Button2.Text = "GD1 400/14 EO"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(675, 184)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(144, 20)
        Me.Button3.TabIndex = 86
        Me.Button3.Text = "#MECA#SIMPLE-NC01"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(675, 204)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(144, 20)
        Me.Button4.TabIndex = 87
        Me.Button4.Text = "#MECA#SIMPLE-NC02"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(676, 236)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(144, 20)
        Me.Button5.TabIndex = 88
        Me.Button5.Text = "#LOG#1700B-NC04"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(676, 256)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(144, 20)
        Me.Button6.TabIndex = 89
        Me.Button6.Text = "#LOG#1700B-NC05"
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button6.Visible = False
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(676, 297)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(144, 20)
        Me.Button7.TabIndex = 90
        Me.Button7.Text = "#VISU#1687B-NC04"
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(675, 327)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(144, 20)
        Me.Button8.TabIndex = 91
        Me.Button8.Text = "#MESU#1705A/10A-NC02"
        Me.Button8.UseVisualStyleBackColor = True
        Me.Button8.Visible = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(676, 353)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(144, 20)
        Me.Button9.TabIndex = 92
        Me.Button9.Text = "#ALIM#1689B-NC03"
        Me.Button9.UseVisualStyleBackColor = True
        Me.Button9.Visible = False
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(676, 379)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(144, 20)
        Me.Button10.TabIndex = 93
        Me.Button10.Text = "#EO#1709-NC00"
        Me.Button10.UseVisualStyleBackColor = True
        Me.Button10.Visible = False
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(676, 409)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(144, 48)
        Me.Button11.TabIndex = 94
        Me.Button11.Text = "#IGBT#1696A/400/5to14A-NC03"
        Me.Button11.UseVisualStyleBackColor = True
        Me.Button11.Visible = False
        '
        'Tim_SurveillanceProcessus
        '
        Me.Tim_SurveillanceProcessus.Interval = 1000
        '
        'FrmCommande
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.ClientSize = New System.Drawing.Size(275, 55)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me._Lbl_bidon_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(297, 58)
        Me.Name = "FrmCommande"
        Me.Opacity = 0
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CALVOBEX launcher"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Tim_SurveillanceProcessus As System.Windows.Forms.Timer
End Class
