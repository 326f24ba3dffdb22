<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dialog))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Tr_Navig = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Rtb_infos = New System.Windows.Forms.RichTextBox()
        Me.Txt_Infos = New System.Windows.Forms.TextBox()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Tr_Navig)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Rtb_infos)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Txt_Infos)
        Me.SplitContainer1.Size = New System.Drawing.Size(430, 385)
        Me.SplitContainer1.SplitterDistance = 125
        Me.SplitContainer1.TabIndex = 0
        '
        'Tr_Navig
        '
        Me.Tr_Navig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Tr_Navig.HideSelection = False
        Me.Tr_Navig.ImageIndex = 0
        Me.Tr_Navig.ImageList = Me.ImageList1
        Me.Tr_Navig.ItemHeight = 20
        Me.Tr_Navig.Location = New System.Drawing.Point(3, 3)
        Me.Tr_Navig.Name = "Tr_Navig"
        Me.Tr_Navig.SelectedImageIndex = 0
        Me.Tr_Navig.Size = New System.Drawing.Size(119, 379)
        Me.Tr_Navig.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Drive")
        '
        'Rtb_infos
        '
        Me.Rtb_infos.Location = New System.Drawing.Point(13, 12)
        Me.Rtb_infos.Name = "Rtb_infos"
        Me.Rtb_infos.Size = New System.Drawing.Size(255, 362)
        Me.Rtb_infos.TabIndex = 1
        Me.Rtb_infos.Text = ""
        '
        'Txt_Infos
        '
        Me.Txt_Infos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Txt_Infos.Location = New System.Drawing.Point(-1, 3)
        Me.Txt_Infos.Multiline = True
        Me.Txt_Infos.Name = "Txt_Infos"
        Me.Txt_Infos.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Txt_Infos.Size = New System.Drawing.Size(299, 379)
        Me.Txt_Infos.TabIndex = 0
        '
        'Dialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 385)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Dialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Drive simulator"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Tr_Navig As System.Windows.Forms.TreeView
    Friend WithEvents Txt_Infos As System.Windows.Forms.TextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Rtb_infos As System.Windows.Forms.RichTextBox
End Class
