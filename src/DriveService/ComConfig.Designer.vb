<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComConfig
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
        Me.components = New System.ComponentModel.Container
        Me.GB_Serial = New System.Windows.Forms.GroupBox
        Me.Btn_RefreshRS232 = New System.Windows.Forms.Button
        Me.Lbl_ComSpeed = New System.Windows.Forms.Label
        Me.CboSelectComSpeed = New System.Windows.Forms.ComboBox
        Me.Lbl_ComPort = New System.Windows.Forms.Label
        Me.CboSelectComPort = New System.Windows.Forms.ComboBox
        Me.Btn_StartStopCOM = New System.Windows.Forms.Button
        Me.GB_CommunicationType = New System.Windows.Forms.GroupBox
        Me.Opt_USB = New System.Windows.Forms.RadioButton
        Me.Opt_Simulator = New System.Windows.Forms.RadioButton
        Me.Opt_Ethercat = New System.Windows.Forms.RadioButton
        Me.Opt_CanIxxat = New System.Windows.Forms.RadioButton
        Me.Opt_Serial = New System.Windows.Forms.RadioButton
        Me.GB_CanIXXAT = New System.Windows.Forms.GroupBox
        Me.Opt_SDO2 = New System.Windows.Forms.RadioButton
        Me.Opt_SDO1 = New System.Windows.Forms.RadioButton
        Me.Btn_RefreshIXXAT = New System.Windows.Forms.Button
        Me.Lbl_IXXAT_Speed = New System.Windows.Forms.Label
        Me.CboSelectIXXATSpeed = New System.Windows.Forms.ComboBox
        Me.Lbl_IXXAT_interface = New System.Windows.Forms.Label
        Me.CboSelectIXXATInterface = New System.Windows.Forms.ComboBox
        Me.Btn_Close = New System.Windows.Forms.Button
        Me.ttEcType = New System.Windows.Forms.ToolTip(Me.components)
        Me.GB_Ethercat = New System.Windows.Forms.GroupBox
        Me.Lbl_EtatDetectionEthercat = New System.Windows.Forms.Label
        Me.CboSelectEthercatAddrType = New System.Windows.Forms.ComboBox
        Me.Lbl_EthercatAddressType = New System.Windows.Forms.Label
        Me.cboSelectEthercatFrType = New System.Windows.Forms.ComboBox
        Me.Lbl_EthercatFramesType = New System.Windows.Forms.Label
        Me.CboSelectEthercatConnType = New System.Windows.Forms.ComboBox
        Me.Lbl_EthercatConnectType = New System.Windows.Forms.Label
        Me.Btn_DetectEthercat = New System.Windows.Forms.Button
        Me.Lbl_EthercatNetworkInterface = New System.Windows.Forms.Label
        Me.CboSelectEthercatInterface = New System.Windows.Forms.ComboBox
        Me.ttEcNic = New System.Windows.Forms.ToolTip(Me.components)
        Me.GB_Simulator = New System.Windows.Forms.GroupBox
        Me.GB_USB = New System.Windows.Forms.GroupBox
        Me.Lbl_USB_Info = New System.Windows.Forms.Label
        Me.Btn_RefreshUSB = New System.Windows.Forms.Button
        Me.CboSelectUSBComPort = New System.Windows.Forms.ComboBox
        Me.GB_Serial.SuspendLayout()
        Me.GB_CommunicationType.SuspendLayout()
        Me.GB_CanIXXAT.SuspendLayout()
        Me.GB_Ethercat.SuspendLayout()
        Me.GB_USB.SuspendLayout()
        Me.SuspendLayout()
        '
        'GB_Serial
        '
        Me.GB_Serial.BackColor = System.Drawing.SystemColors.Control
        Me.GB_Serial.Controls.Add(Me.Btn_RefreshRS232)
        Me.GB_Serial.Controls.Add(Me.Lbl_ComSpeed)
        Me.GB_Serial.Controls.Add(Me.CboSelectComSpeed)
        Me.GB_Serial.Controls.Add(Me.Lbl_ComPort)
        Me.GB_Serial.Controls.Add(Me.CboSelectComPort)
        Me.GB_Serial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_Serial.ForeColor = System.Drawing.Color.Blue
        Me.GB_Serial.Location = New System.Drawing.Point(12, 158)
        Me.GB_Serial.Name = "GB_Serial"
        Me.GB_Serial.Size = New System.Drawing.Size(278, 244)
        Me.GB_Serial.TabIndex = 101
        Me.GB_Serial.TabStop = False
        Me.GB_Serial.Text = "Serial communication"
        '
        'Btn_RefreshRS232
        '
        Me.Btn_RefreshRS232.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_RefreshRS232.ForeColor = System.Drawing.Color.Black
        Me.Btn_RefreshRS232.Location = New System.Drawing.Point(87, 129)
        Me.Btn_RefreshRS232.Name = "Btn_RefreshRS232"
        Me.Btn_RefreshRS232.Size = New System.Drawing.Size(95, 25)
        Me.Btn_RefreshRS232.TabIndex = 107
        Me.Btn_RefreshRS232.Text = "Refresh"
        Me.Btn_RefreshRS232.UseVisualStyleBackColor = True
        '
        'Lbl_ComSpeed
        '
        Me.Lbl_ComSpeed.AutoSize = True
        Me.Lbl_ComSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_ComSpeed.ForeColor = System.Drawing.Color.Black
        Me.Lbl_ComSpeed.Location = New System.Drawing.Point(15, 64)
        Me.Lbl_ComSpeed.Name = "Lbl_ComSpeed"
        Me.Lbl_ComSpeed.Size = New System.Drawing.Size(66, 13)
        Me.Lbl_ComSpeed.TabIndex = 106
        Me.Lbl_ComSpeed.Text = "COM speed:"
        '
        'CboSelectComSpeed
        '
        Me.CboSelectComSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboSelectComSpeed.FormattingEnabled = True
        Me.CboSelectComSpeed.Location = New System.Drawing.Point(87, 61)
        Me.CboSelectComSpeed.Name = "CboSelectComSpeed"
        Me.CboSelectComSpeed.Size = New System.Drawing.Size(108, 21)
        Me.CboSelectComSpeed.TabIndex = 105
        '
        'Lbl_ComPort
        '
        Me.Lbl_ComPort.AutoSize = True
        Me.Lbl_ComPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_ComPort.ForeColor = System.Drawing.Color.Black
        Me.Lbl_ComPort.Location = New System.Drawing.Point(15, 34)
        Me.Lbl_ComPort.Name = "Lbl_ComPort"
        Me.Lbl_ComPort.Size = New System.Drawing.Size(55, 13)
        Me.Lbl_ComPort.TabIndex = 101
        Me.Lbl_ComPort.Text = "COM port:"
        '
        'CboSelectComPort
        '
        Me.CboSelectComPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboSelectComPort.FormattingEnabled = True
        Me.CboSelectComPort.Location = New System.Drawing.Point(87, 31)
        Me.CboSelectComPort.Name = "CboSelectComPort"
        Me.CboSelectComPort.Size = New System.Drawing.Size(108, 21)
        Me.CboSelectComPort.TabIndex = 100
        '
        'Btn_StartStopCOM
        '
        Me.Btn_StartStopCOM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_StartStopCOM.ForeColor = System.Drawing.Color.Black
        Me.Btn_StartStopCOM.Location = New System.Drawing.Point(12, 408)
        Me.Btn_StartStopCOM.Name = "Btn_StartStopCOM"
        Me.Btn_StartStopCOM.Size = New System.Drawing.Size(134, 35)
        Me.Btn_StartStopCOM.TabIndex = 105
        Me.Btn_StartStopCOM.Text = "Start the communication"
        Me.Btn_StartStopCOM.UseVisualStyleBackColor = True
        '
        'GB_CommunicationType
        '
        Me.GB_CommunicationType.BackColor = System.Drawing.SystemColors.Control
        Me.GB_CommunicationType.Controls.Add(Me.Opt_USB)
        Me.GB_CommunicationType.Controls.Add(Me.Opt_Simulator)
        Me.GB_CommunicationType.Controls.Add(Me.Opt_Ethercat)
        Me.GB_CommunicationType.Controls.Add(Me.Opt_CanIxxat)
        Me.GB_CommunicationType.Controls.Add(Me.Opt_Serial)
        Me.GB_CommunicationType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_CommunicationType.ForeColor = System.Drawing.Color.Blue
        Me.GB_CommunicationType.Location = New System.Drawing.Point(12, 12)
        Me.GB_CommunicationType.Name = "GB_CommunicationType"
        Me.GB_CommunicationType.Size = New System.Drawing.Size(278, 140)
        Me.GB_CommunicationType.TabIndex = 106
        Me.GB_CommunicationType.TabStop = False
        Me.GB_CommunicationType.Text = "Communication type"
        '
        'Opt_USB
        '
        Me.Opt_USB.AutoSize = True
        Me.Opt_USB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opt_USB.ForeColor = System.Drawing.Color.Black
        Me.Opt_USB.Location = New System.Drawing.Point(13, 81)
        Me.Opt_USB.Name = "Opt_USB"
        Me.Opt_USB.Size = New System.Drawing.Size(47, 17)
        Me.Opt_USB.TabIndex = 115
        Me.Opt_USB.Text = "USB"
        Me.Opt_USB.UseVisualStyleBackColor = True
        '
        'Opt_Simulator
        '
        Me.Opt_Simulator.AutoSize = True
        Me.Opt_Simulator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opt_Simulator.ForeColor = System.Drawing.Color.Black
        Me.Opt_Simulator.Location = New System.Drawing.Point(13, 111)
        Me.Opt_Simulator.Name = "Opt_Simulator"
        Me.Opt_Simulator.Size = New System.Drawing.Size(68, 17)
        Me.Opt_Simulator.TabIndex = 114
        Me.Opt_Simulator.Text = "Simulator"
        Me.Opt_Simulator.UseVisualStyleBackColor = True
        '
        'Opt_Ethercat
        '
        Me.Opt_Ethercat.AutoSize = True
        Me.Opt_Ethercat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opt_Ethercat.ForeColor = System.Drawing.Color.Black
        Me.Opt_Ethercat.Location = New System.Drawing.Point(13, 60)
        Me.Opt_Ethercat.Name = "Opt_Ethercat"
        Me.Opt_Ethercat.Size = New System.Drawing.Size(66, 17)
        Me.Opt_Ethercat.TabIndex = 113
        Me.Opt_Ethercat.Text = "EtherCat"
        Me.Opt_Ethercat.UseVisualStyleBackColor = True
        '
        'Opt_CanIxxat
        '
        Me.Opt_CanIxxat.AutoSize = True
        Me.Opt_CanIxxat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opt_CanIxxat.ForeColor = System.Drawing.Color.Black
        Me.Opt_CanIxxat.Location = New System.Drawing.Point(13, 40)
        Me.Opt_CanIxxat.Name = "Opt_CanIxxat"
        Me.Opt_CanIxxat.Size = New System.Drawing.Size(182, 17)
        Me.Opt_CanIxxat.TabIndex = 1
        Me.Opt_CanIxxat.Text = "CANopen bus (IXXAT cards only)"
        Me.Opt_CanIxxat.UseVisualStyleBackColor = True
        '
        'Opt_Serial
        '
        Me.Opt_Serial.AutoSize = True
        Me.Opt_Serial.Checked = True
        Me.Opt_Serial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opt_Serial.ForeColor = System.Drawing.Color.Black
        Me.Opt_Serial.Location = New System.Drawing.Point(13, 20)
        Me.Opt_Serial.Name = "Opt_Serial"
        Me.Opt_Serial.Size = New System.Drawing.Size(71, 17)
        Me.Opt_Serial.TabIndex = 0
        Me.Opt_Serial.TabStop = True
        Me.Opt_Serial.Text = "Serial bus"
        Me.Opt_Serial.UseVisualStyleBackColor = True
        '
        'GB_CanIXXAT
        '
        Me.GB_CanIXXAT.BackColor = System.Drawing.SystemColors.Control
        Me.GB_CanIXXAT.Controls.Add(Me.Opt_SDO2)
        Me.GB_CanIXXAT.Controls.Add(Me.Opt_SDO1)
        Me.GB_CanIXXAT.Controls.Add(Me.Btn_RefreshIXXAT)
        Me.GB_CanIXXAT.Controls.Add(Me.Lbl_IXXAT_Speed)
        Me.GB_CanIXXAT.Controls.Add(Me.CboSelectIXXATSpeed)
        Me.GB_CanIXXAT.Controls.Add(Me.Lbl_IXXAT_interface)
        Me.GB_CanIXXAT.Controls.Add(Me.CboSelectIXXATInterface)
        Me.GB_CanIXXAT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_CanIXXAT.ForeColor = System.Drawing.Color.Blue
        Me.GB_CanIXXAT.Location = New System.Drawing.Point(12, 158)
        Me.GB_CanIXXAT.Name = "GB_CanIXXAT"
        Me.GB_CanIXXAT.Size = New System.Drawing.Size(278, 244)
        Me.GB_CanIXXAT.TabIndex = 108
        Me.GB_CanIXXAT.TabStop = False
        Me.GB_CanIXXAT.Text = "CANopen communication"
        '
        'Opt_SDO2
        '
        Me.Opt_SDO2.AutoSize = True
        Me.Opt_SDO2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opt_SDO2.ForeColor = System.Drawing.Color.Black
        Me.Opt_SDO2.Location = New System.Drawing.Point(180, 95)
        Me.Opt_SDO2.Name = "Opt_SDO2"
        Me.Opt_SDO2.Size = New System.Drawing.Size(54, 17)
        Me.Opt_SDO2.TabIndex = 112
        Me.Opt_SDO2.TabStop = True
        Me.Opt_SDO2.Text = "SDO2"
        Me.Opt_SDO2.UseVisualStyleBackColor = True
        '
        'Opt_SDO1
        '
        Me.Opt_SDO1.AutoSize = True
        Me.Opt_SDO1.Checked = True
        Me.Opt_SDO1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opt_SDO1.ForeColor = System.Drawing.Color.Black
        Me.Opt_SDO1.Location = New System.Drawing.Point(97, 95)
        Me.Opt_SDO1.Name = "Opt_SDO1"
        Me.Opt_SDO1.Size = New System.Drawing.Size(54, 17)
        Me.Opt_SDO1.TabIndex = 111
        Me.Opt_SDO1.TabStop = True
        Me.Opt_SDO1.Text = "SDO1"
        Me.Opt_SDO1.UseVisualStyleBackColor = True
        '
        'Btn_RefreshIXXAT
        '
        Me.Btn_RefreshIXXAT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_RefreshIXXAT.ForeColor = System.Drawing.Color.Black
        Me.Btn_RefreshIXXAT.Location = New System.Drawing.Point(87, 129)
        Me.Btn_RefreshIXXAT.Name = "Btn_RefreshIXXAT"
        Me.Btn_RefreshIXXAT.Size = New System.Drawing.Size(95, 25)
        Me.Btn_RefreshIXXAT.TabIndex = 108
        Me.Btn_RefreshIXXAT.Text = "Refresh"
        Me.Btn_RefreshIXXAT.UseVisualStyleBackColor = True
        '
        'Lbl_IXXAT_Speed
        '
        Me.Lbl_IXXAT_Speed.AutoSize = True
        Me.Lbl_IXXAT_Speed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_IXXAT_Speed.ForeColor = System.Drawing.Color.Black
        Me.Lbl_IXXAT_Speed.Location = New System.Drawing.Point(6, 64)
        Me.Lbl_IXXAT_Speed.Name = "Lbl_IXXAT_Speed"
        Me.Lbl_IXXAT_Speed.Size = New System.Drawing.Size(78, 13)
        Me.Lbl_IXXAT_Speed.TabIndex = 106
        Me.Lbl_IXXAT_Speed.Text = "Speed (kBit/s):"
        '
        'CboSelectIXXATSpeed
        '
        Me.CboSelectIXXATSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboSelectIXXATSpeed.FormattingEnabled = True
        Me.CboSelectIXXATSpeed.Location = New System.Drawing.Point(116, 61)
        Me.CboSelectIXXATSpeed.Name = "CboSelectIXXATSpeed"
        Me.CboSelectIXXATSpeed.Size = New System.Drawing.Size(156, 21)
        Me.CboSelectIXXATSpeed.TabIndex = 105
        '
        'Lbl_IXXAT_interface
        '
        Me.Lbl_IXXAT_interface.AutoSize = True
        Me.Lbl_IXXAT_interface.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_IXXAT_interface.ForeColor = System.Drawing.Color.Black
        Me.Lbl_IXXAT_interface.Location = New System.Drawing.Point(6, 34)
        Me.Lbl_IXXAT_interface.Name = "Lbl_IXXAT_interface"
        Me.Lbl_IXXAT_interface.Size = New System.Drawing.Size(85, 13)
        Me.Lbl_IXXAT_interface.TabIndex = 101
        Me.Lbl_IXXAT_interface.Text = "IXXAT interface:"
        '
        'CboSelectIXXATInterface
        '
        Me.CboSelectIXXATInterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboSelectIXXATInterface.FormattingEnabled = True
        Me.CboSelectIXXATInterface.Location = New System.Drawing.Point(116, 31)
        Me.CboSelectIXXATInterface.Name = "CboSelectIXXATInterface"
        Me.CboSelectIXXATInterface.Size = New System.Drawing.Size(156, 21)
        Me.CboSelectIXXATInterface.TabIndex = 100
        '
        'Btn_Close
        '
        Me.Btn_Close.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Close.ForeColor = System.Drawing.Color.Black
        Me.Btn_Close.Location = New System.Drawing.Point(152, 408)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(138, 35)
        Me.Btn_Close.TabIndex = 109
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'GB_Ethercat
        '
        Me.GB_Ethercat.BackColor = System.Drawing.SystemColors.Control
        Me.GB_Ethercat.Controls.Add(Me.Lbl_EtatDetectionEthercat)
        Me.GB_Ethercat.Controls.Add(Me.CboSelectEthercatAddrType)
        Me.GB_Ethercat.Controls.Add(Me.Lbl_EthercatAddressType)
        Me.GB_Ethercat.Controls.Add(Me.cboSelectEthercatFrType)
        Me.GB_Ethercat.Controls.Add(Me.Lbl_EthercatFramesType)
        Me.GB_Ethercat.Controls.Add(Me.CboSelectEthercatConnType)
        Me.GB_Ethercat.Controls.Add(Me.Lbl_EthercatConnectType)
        Me.GB_Ethercat.Controls.Add(Me.Btn_DetectEthercat)
        Me.GB_Ethercat.Controls.Add(Me.Lbl_EthercatNetworkInterface)
        Me.GB_Ethercat.Controls.Add(Me.CboSelectEthercatInterface)
        Me.GB_Ethercat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_Ethercat.ForeColor = System.Drawing.Color.Blue
        Me.GB_Ethercat.Location = New System.Drawing.Point(12, 158)
        Me.GB_Ethercat.Name = "GB_Ethercat"
        Me.GB_Ethercat.Size = New System.Drawing.Size(278, 244)
        Me.GB_Ethercat.TabIndex = 110
        Me.GB_Ethercat.TabStop = False
        Me.GB_Ethercat.Text = "EtherCat communication"
        '
        'Lbl_EtatDetectionEthercat
        '
        Me.Lbl_EtatDetectionEthercat.AutoSize = True
        Me.Lbl_EtatDetectionEthercat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_EtatDetectionEthercat.ForeColor = System.Drawing.Color.Black
        Me.Lbl_EtatDetectionEthercat.Location = New System.Drawing.Point(113, 71)
        Me.Lbl_EtatDetectionEthercat.Name = "Lbl_EtatDetectionEthercat"
        Me.Lbl_EtatDetectionEthercat.Size = New System.Drawing.Size(16, 13)
        Me.Lbl_EtatDetectionEthercat.TabIndex = 117
        Me.Lbl_EtatDetectionEthercat.Text = "..."
        '
        'CboSelectEthercatAddrType
        '
        Me.CboSelectEthercatAddrType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboSelectEthercatAddrType.FormattingEnabled = True
        Me.CboSelectEthercatAddrType.Location = New System.Drawing.Point(9, 211)
        Me.CboSelectEthercatAddrType.Name = "CboSelectEthercatAddrType"
        Me.CboSelectEthercatAddrType.Size = New System.Drawing.Size(250, 21)
        Me.CboSelectEthercatAddrType.TabIndex = 115
        '
        'Lbl_EthercatAddressType
        '
        Me.Lbl_EthercatAddressType.AutoSize = True
        Me.Lbl_EthercatAddressType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_EthercatAddressType.ForeColor = System.Drawing.Color.Black
        Me.Lbl_EthercatAddressType.Location = New System.Drawing.Point(6, 194)
        Me.Lbl_EthercatAddressType.Name = "Lbl_EthercatAddressType"
        Me.Lbl_EthercatAddressType.Size = New System.Drawing.Size(85, 13)
        Me.Lbl_EthercatAddressType.TabIndex = 116
        Me.Lbl_EthercatAddressType.Text = "Addressing type:"
        '
        'cboSelectEthercatFrType
        '
        Me.cboSelectEthercatFrType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSelectEthercatFrType.FormattingEnabled = True
        Me.cboSelectEthercatFrType.Location = New System.Drawing.Point(9, 162)
        Me.cboSelectEthercatFrType.Name = "cboSelectEthercatFrType"
        Me.cboSelectEthercatFrType.Size = New System.Drawing.Size(250, 21)
        Me.cboSelectEthercatFrType.TabIndex = 102
        '
        'Lbl_EthercatFramesType
        '
        Me.Lbl_EthercatFramesType.AutoSize = True
        Me.Lbl_EthercatFramesType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_EthercatFramesType.ForeColor = System.Drawing.Color.Black
        Me.Lbl_EthercatFramesType.Location = New System.Drawing.Point(6, 146)
        Me.Lbl_EthercatFramesType.Name = "Lbl_EthercatFramesType"
        Me.Lbl_EthercatFramesType.Size = New System.Drawing.Size(67, 13)
        Me.Lbl_EthercatFramesType.TabIndex = 114
        Me.Lbl_EthercatFramesType.Text = "Frames type:"
        '
        'CboSelectEthercatConnType
        '
        Me.CboSelectEthercatConnType.BackColor = System.Drawing.SystemColors.Window
        Me.CboSelectEthercatConnType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CboSelectEthercatConnType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboSelectEthercatConnType.FormattingEnabled = True
        Me.CboSelectEthercatConnType.Location = New System.Drawing.Point(9, 117)
        Me.CboSelectEthercatConnType.Name = "CboSelectEthercatConnType"
        Me.CboSelectEthercatConnType.Size = New System.Drawing.Size(250, 21)
        Me.CboSelectEthercatConnType.TabIndex = 101
        '
        'Lbl_EthercatConnectType
        '
        Me.Lbl_EthercatConnectType.AutoSize = True
        Me.Lbl_EthercatConnectType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_EthercatConnectType.ForeColor = System.Drawing.Color.Black
        Me.Lbl_EthercatConnectType.Location = New System.Drawing.Point(6, 101)
        Me.Lbl_EthercatConnectType.Name = "Lbl_EthercatConnectType"
        Me.Lbl_EthercatConnectType.Size = New System.Drawing.Size(73, 13)
        Me.Lbl_EthercatConnectType.TabIndex = 109
        Me.Lbl_EthercatConnectType.Text = "Connec. type:"
        '
        'Btn_DetectEthercat
        '
        Me.Btn_DetectEthercat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_DetectEthercat.ForeColor = System.Drawing.Color.Black
        Me.Btn_DetectEthercat.Location = New System.Drawing.Point(9, 65)
        Me.Btn_DetectEthercat.Name = "Btn_DetectEthercat"
        Me.Btn_DetectEthercat.Size = New System.Drawing.Size(95, 25)
        Me.Btn_DetectEthercat.TabIndex = 108
        Me.Btn_DetectEthercat.Text = "Detect"
        Me.Btn_DetectEthercat.UseVisualStyleBackColor = True
        '
        'Lbl_EthercatNetworkInterface
        '
        Me.Lbl_EthercatNetworkInterface.AutoSize = True
        Me.Lbl_EthercatNetworkInterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_EthercatNetworkInterface.ForeColor = System.Drawing.Color.Black
        Me.Lbl_EthercatNetworkInterface.Location = New System.Drawing.Point(6, 22)
        Me.Lbl_EthercatNetworkInterface.Name = "Lbl_EthercatNetworkInterface"
        Me.Lbl_EthercatNetworkInterface.Size = New System.Drawing.Size(94, 13)
        Me.Lbl_EthercatNetworkInterface.TabIndex = 101
        Me.Lbl_EthercatNetworkInterface.Text = "Network interface:"
        '
        'CboSelectEthercatInterface
        '
        Me.CboSelectEthercatInterface.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CboSelectEthercatInterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboSelectEthercatInterface.FormattingEnabled = True
        Me.CboSelectEthercatInterface.Location = New System.Drawing.Point(9, 38)
        Me.CboSelectEthercatInterface.Name = "CboSelectEthercatInterface"
        Me.CboSelectEthercatInterface.Size = New System.Drawing.Size(250, 21)
        Me.CboSelectEthercatInterface.TabIndex = 100
        '
        'ttEcNic
        '
        Me.ttEcNic.OwnerDraw = True
        Me.ttEcNic.UseAnimation = False
        Me.ttEcNic.UseFading = False
        '
        'GB_Simulator
        '
        Me.GB_Simulator.BackColor = System.Drawing.SystemColors.Control
        Me.GB_Simulator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_Simulator.ForeColor = System.Drawing.Color.Blue
        Me.GB_Simulator.Location = New System.Drawing.Point(12, 158)
        Me.GB_Simulator.Name = "GB_Simulator"
        Me.GB_Simulator.Size = New System.Drawing.Size(278, 244)
        Me.GB_Simulator.TabIndex = 111
        Me.GB_Simulator.TabStop = False
        '
        'GB_USB
        '
        Me.GB_USB.BackColor = System.Drawing.SystemColors.Control
        Me.GB_USB.Controls.Add(Me.Lbl_USB_Info)
        Me.GB_USB.Controls.Add(Me.Btn_RefreshUSB)
        Me.GB_USB.Controls.Add(Me.CboSelectUSBComPort)
        Me.GB_USB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_USB.ForeColor = System.Drawing.Color.Blue
        Me.GB_USB.Location = New System.Drawing.Point(12, 158)
        Me.GB_USB.Name = "GB_USB"
        Me.GB_USB.Size = New System.Drawing.Size(278, 244)
        Me.GB_USB.TabIndex = 112
        Me.GB_USB.TabStop = False
        Me.GB_USB.Text = "USB communication"
        '
        'Lbl_USB_Info
        '
        Me.Lbl_USB_Info.AutoSize = True
        Me.Lbl_USB_Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_USB_Info.ForeColor = System.Drawing.Color.Black
        Me.Lbl_USB_Info.Location = New System.Drawing.Point(88, 86)
        Me.Lbl_USB_Info.Name = "Lbl_USB_Info"
        Me.Lbl_USB_Info.Size = New System.Drawing.Size(98, 13)
        Me.Lbl_USB_Info.TabIndex = 111
        Me.Lbl_USB_Info.Text = "USB not detected !"
        Me.Lbl_USB_Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Btn_RefreshUSB
        '
        Me.Btn_RefreshUSB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_RefreshUSB.ForeColor = System.Drawing.Color.Black
        Me.Btn_RefreshUSB.Location = New System.Drawing.Point(91, 131)
        Me.Btn_RefreshUSB.Name = "Btn_RefreshUSB"
        Me.Btn_RefreshUSB.Size = New System.Drawing.Size(95, 25)
        Me.Btn_RefreshUSB.TabIndex = 110
        Me.Btn_RefreshUSB.Text = "Refresh"
        Me.Btn_RefreshUSB.UseVisualStyleBackColor = True
        '
        'CboSelectUSBComPort
        '
        Me.CboSelectUSBComPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSelectUSBComPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboSelectUSBComPort.FormattingEnabled = True
        Me.CboSelectUSBComPort.Location = New System.Drawing.Point(91, 52)
        Me.CboSelectUSBComPort.Name = "CboSelectUSBComPort"
        Me.CboSelectUSBComPort.Size = New System.Drawing.Size(95, 21)
        Me.CboSelectUSBComPort.Sorted = True
        Me.CboSelectUSBComPort.TabIndex = 108
        Me.CboSelectUSBComPort.Visible = False
        '
        'ComConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(301, 452)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.GB_CommunicationType)
        Me.Controls.Add(Me.Btn_StartStopCOM)
        Me.Controls.Add(Me.GB_Serial)
        Me.Controls.Add(Me.GB_CanIXXAT)
        Me.Controls.Add(Me.GB_Simulator)
        Me.Controls.Add(Me.GB_USB)
        Me.Controls.Add(Me.GB_Ethercat)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ComConfig"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Communication configuration"
        Me.TopMost = True
        Me.GB_Serial.ResumeLayout(False)
        Me.GB_Serial.PerformLayout()
        Me.GB_CommunicationType.ResumeLayout(False)
        Me.GB_CommunicationType.PerformLayout()
        Me.GB_CanIXXAT.ResumeLayout(False)
        Me.GB_CanIXXAT.PerformLayout()
        Me.GB_Ethercat.ResumeLayout(False)
        Me.GB_Ethercat.PerformLayout()
        Me.GB_USB.ResumeLayout(False)
        Me.GB_USB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GB_Serial As System.Windows.Forms.GroupBox
    Friend WithEvents Lbl_ComSpeed As System.Windows.Forms.Label
    Friend WithEvents CboSelectComSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_ComPort As System.Windows.Forms.Label
    Friend WithEvents CboSelectComPort As System.Windows.Forms.ComboBox
    Friend WithEvents Btn_StartStopCOM As System.Windows.Forms.Button
    Public WithEvents GB_CommunicationType As System.Windows.Forms.GroupBox
    Friend WithEvents Opt_CanIxxat As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Serial As System.Windows.Forms.RadioButton
    Friend WithEvents Btn_RefreshRS232 As System.Windows.Forms.Button
    Public WithEvents GB_CanIXXAT As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_RefreshIXXAT As System.Windows.Forms.Button
    Friend WithEvents Lbl_IXXAT_Speed As System.Windows.Forms.Label
    Friend WithEvents CboSelectIXXATSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_IXXAT_interface As System.Windows.Forms.Label
    Friend WithEvents CboSelectIXXATInterface As System.Windows.Forms.ComboBox
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents Opt_Ethercat As System.Windows.Forms.RadioButton
    Friend WithEvents ttEcType As System.Windows.Forms.ToolTip
    Public WithEvents GB_Ethercat As System.Windows.Forms.GroupBox
    Friend WithEvents cboSelectEthercatFrType As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_EthercatFramesType As System.Windows.Forms.Label
    Friend WithEvents CboSelectEthercatConnType As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_EthercatConnectType As System.Windows.Forms.Label
    Friend WithEvents Btn_DetectEthercat As System.Windows.Forms.Button
    Friend WithEvents Lbl_EthercatNetworkInterface As System.Windows.Forms.Label
    Friend WithEvents CboSelectEthercatInterface As System.Windows.Forms.ComboBox
    Friend WithEvents ttEcNic As System.Windows.Forms.ToolTip
    Friend WithEvents Opt_Simulator As System.Windows.Forms.RadioButton
    Public WithEvents GB_Simulator As System.Windows.Forms.GroupBox
    Friend WithEvents Opt_SDO2 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_SDO1 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_USB As System.Windows.Forms.RadioButton
    Public WithEvents GB_USB As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_RefreshUSB As System.Windows.Forms.Button
    Friend WithEvents CboSelectUSBComPort As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_USB_Info As System.Windows.Forms.Label
    Friend WithEvents CboSelectEthercatAddrType As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_EthercatAddressType As System.Windows.Forms.Label
    Friend WithEvents Lbl_EtatDetectionEthercat As System.Windows.Forms.Label
End Class
