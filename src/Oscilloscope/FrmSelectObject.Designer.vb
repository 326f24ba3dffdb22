<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelectObject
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
        Me.Lbl_Device = New System.Windows.Forms.Label()
        Me.Cbo_Device = New System.Windows.Forms.ComboBox()
        Me.Lbl_Objects = New System.Windows.Forms.Label()
        Me.Lvw_Objects = New System.Windows.Forms.ListView()
        Me.Col_Object = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Col_Type = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Col_Access = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Lbl_Infos = New System.Windows.Forms.Label()
        Me.Btn_Enlarge = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Lbl_Device
        '
        Me.Lbl_Device.AutoSize = True
        Me.Lbl_Device.Location = New System.Drawing.Point(12, 15)
        Me.Lbl_Device.Name = "Lbl_Device"
        Me.Lbl_Device.Size = New System.Drawing.Size(41, 13)
        Me.Lbl_Device.TabIndex = 0
        Me.Lbl_Device.Text = "Device"
        '
        'Cbo_Device
        '
        Me.Cbo_Device.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cbo_Device.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_Device.FormattingEnabled = True
        Me.Cbo_Device.Location = New System.Drawing.Point(70, 12)
        Me.Cbo_Device.Name = "Cbo_Device"
        Me.Cbo_Device.Size = New System.Drawing.Size(302, 21)
        Me.Cbo_Device.TabIndex = 1
        '
        'Lbl_Objects
        '
        Me.Lbl_Objects.AutoSize = True
        Me.Lbl_Objects.Location = New System.Drawing.Point(12, 44)
        Me.Lbl_Objects.Name = "Lbl_Objects"
        Me.Lbl_Objects.Size = New System.Drawing.Size(132, 13)
        Me.Lbl_Objects.TabIndex = 2
        Me.Lbl_Objects.Text = "Objects of the dictionary"
        '
        'Lvw_Objects
        '
        Me.Lvw_Objects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lvw_Objects.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Col_Object, Me.Col_Type, Me.Col_Access})
        Me.Lvw_Objects.FullRowSelect = True
        Me.Lvw_Objects.HideSelection = False
        Me.Lvw_Objects.Location = New System.Drawing.Point(12, 62)
        Me.Lvw_Objects.MultiSelect = False
        Me.Lvw_Objects.Name = "Lvw_Objects"
        Me.Lvw_Objects.Size = New System.Drawing.Size(360, 250)
        Me.Lvw_Objects.TabIndex = 3
        Me.Lvw_Objects.UseCompatibleStateImageBehavior = False
        Me.Lvw_Objects.View = System.Windows.Forms.View.Details
        '
        'Col_Object
        '
        Me.Col_Object.Text = "Object"
        Me.Col_Object.Width = 150
        '
        'Col_Type
        '
        Me.Col_Type.Text = "Type"
        Me.Col_Type.Width = 100
        '
        'Col_Access
        '
        Me.Col_Access.Text = "Access"
        Me.Col_Access.Width = 80
        '
        'Lbl_Infos
        '
        Me.Lbl_Infos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_Infos.ForeColor = System.Drawing.Color.DimGray
        Me.Lbl_Infos.Location = New System.Drawing.Point(12, 318)
        Me.Lbl_Infos.Name = "Lbl_Infos"
        Me.Lbl_Infos.Size = New System.Drawing.Size(360, 15)
        Me.Lbl_Infos.TabIndex = 4
        '
        'Btn_Enlarge
        '
        Me.Btn_Enlarge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Enlarge.Location = New System.Drawing.Point(12, 338)
        Me.Btn_Enlarge.Name = "Btn_Enlarge"
        Me.Btn_Enlarge.Size = New System.Drawing.Size(40, 23)
        Me.Btn_Enlarge.TabIndex = 5
        Me.Btn_Enlarge.Text = ">>"
        Me.Btn_Enlarge.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.Location = New System.Drawing.Point(216, 338)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.Btn_OK.TabIndex = 6
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(297, 338)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 7
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'FrmSelectObject
        '
        Me.AcceptButton = Me.Btn_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(384, 373)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Enlarge)
        Me.Controls.Add(Me.Lbl_Infos)
        Me.Controls.Add(Me.Lvw_Objects)
        Me.Controls.Add(Me.Lbl_Objects)
        Me.Controls.Add(Me.Cbo_Device)
        Me.Controls.Add(Me.Lbl_Device)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelectObject"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select a signal"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Lbl_Device As System.Windows.Forms.Label
    Friend WithEvents Cbo_Device As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_Objects As System.Windows.Forms.Label
    Friend WithEvents Lvw_Objects As System.Windows.Forms.ListView
    Friend WithEvents Col_Object As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_Type As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_Access As System.Windows.Forms.ColumnHeader
    Friend WithEvents Lbl_Infos As System.Windows.Forms.Label
    Friend WithEvents Btn_Enlarge As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
End Class
