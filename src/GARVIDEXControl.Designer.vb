Partial Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DefaultFocusIndicatorRenderer1 As FarPoint.Win.Spread.DefaultFocusIndicatorRenderer = New FarPoint.Win.Spread.DefaultFocusIndicatorRenderer()
        Dim DefaultScrollBarRenderer3 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Dim DefaultScrollBarRenderer4 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Me.gbDUTCommParam = New System.Windows.Forms.GroupBox()
        Me.sc1GARVIDEX = New System.Windows.Forms.SplitContainer()
        Me.gbGARVIDEXSettings = New System.Windows.Forms.GroupBox()
        Me.tblGARVIDEXSettings = New System.Windows.Forms.TableLayoutPanel()
        Me.gbNetwork = New System.Windows.Forms.GroupBox()
        Me.tlpNetwork = New System.Windows.Forms.TableLayoutPanel()
        Me.lblIPPort = New System.Windows.Forms.Label()
        Me.btnIPPort = New System.Windows.Forms.Button()
        Me.lblIPSetup = New System.Windows.Forms.Label()
        Me.BtnIPSetup = New System.Windows.Forms.Button()
        Me.lblAutoUpdate = New System.Windows.Forms.Label()
        Me.BtnAutoUpdate = New System.Windows.Forms.Button()
        Me.lblIPAddress = New System.Windows.Forms.Label()
        Me.btnSetIPAddress = New System.Windows.Forms.Button()
        Me.btnNetworkState = New System.Windows.Forms.Button()
        Me.lblNetworkState = New System.Windows.Forms.Label()
        Me.gbPorts = New System.Windows.Forms.GroupBox()
        Me.tlpPorts = New System.Windows.Forms.TableLayoutPanel()
        Me.gbPortName = New System.Windows.Forms.GroupBox()
        Me.cbGARVIDEXPortName = New System.Windows.Forms.ComboBox()
        Me.gbPortEnabled = New System.Windows.Forms.GroupBox()
        Me.btnPortUpdate = New System.Windows.Forms.Button()
        Me.rbSW = New System.Windows.Forms.RadioButton()
        Me.rbHS = New System.Windows.Forms.RadioButton()
        Me.cbPortEnabled = New System.Windows.Forms.CheckBox()
        Me.scCANorLIN = New System.Windows.Forms.SplitContainer()
        Me.scHSCanOrSWCan = New System.Windows.Forms.SplitContainer()
        Me.tblCANBaud = New System.Windows.Forms.TableLayoutPanel()
        Me.gbHSCANFDBaud = New System.Windows.Forms.GroupBox()
        Me.rb8M_HS = New System.Windows.Forms.RadioButton()
        Me.rb4M_HS = New System.Windows.Forms.RadioButton()
        Me.rb2M_HS = New System.Windows.Forms.RadioButton()
        Me.gbHSBaud = New System.Windows.Forms.GroupBox()
        Me.rb1000K_HS = New System.Windows.Forms.RadioButton()
        Me.rb500K_HS = New System.Windows.Forms.RadioButton()
        Me.rb250K_HS = New System.Windows.Forms.RadioButton()
        Me.rb125K_HS = New System.Windows.Forms.RadioButton()
        Me.tlpSWCANControls = New System.Windows.Forms.TableLayoutPanel()
        Me.gbSWBaud = New System.Windows.Forms.GroupBox()
        Me.rb33k_SW = New System.Windows.Forms.RadioButton()
        Me.rb83k_SW = New System.Windows.Forms.RadioButton()
        Me.gbSWCANMode = New System.Windows.Forms.GroupBox()
        Me.rbSWCNormal = New System.Windows.Forms.RadioButton()
        Me.rbSWCWakeup = New System.Windows.Forms.RadioButton()
        Me.rbSWCHighSpeed = New System.Windows.Forms.RadioButton()
        Me.scKlineOrLIN = New System.Windows.Forms.SplitContainer()
        Me.gbLINBaud = New System.Windows.Forms.GroupBox()
        Me.tbLINBRUser = New System.Windows.Forms.TextBox()
        Me.rbLINBRUser = New System.Windows.Forms.RadioButton()
        Me.rb19200 = New System.Windows.Forms.RadioButton()
        Me.rb9600 = New System.Windows.Forms.RadioButton()
        Me.rb2400 = New System.Windows.Forms.RadioButton()
        Me.gbKlineBaud = New System.Windows.Forms.GroupBox()
        Me.tbKLineBRUser = New System.Windows.Forms.TextBox()
        Me.rbKLineBRUser = New System.Windows.Forms.RadioButton()
        Me.gbWarning = New System.Windows.Forms.GroupBox()
        Me.rtbInitializeWarning = New System.Windows.Forms.RichTextBox()
        Me.gbRelay = New System.Windows.Forms.GroupBox()
        Me.rbRelayOff = New System.Windows.Forms.RadioButton()
        Me.rbRelayOn = New System.Windows.Forms.RadioButton()
        Me.gbPortConfigurationInfo = New System.Windows.Forms.GroupBox()
        Me.rtbDefaultConfigurationInfo = New System.Windows.Forms.RichTextBox()
        Me.gbCOMMsg = New System.Windows.Forms.GroupBox()
        Me.pCOMMsg = New System.Windows.Forms.Panel()
        Me.tlpCOMMsg = New System.Windows.Forms.TableLayoutPanel()
        Me.btnBrowseDwnFile = New System.Windows.Forms.Button()
        Me.btnSendDwnFile = New System.Windows.Forms.Button()
        Me.tbDwnFilename = New System.Windows.Forms.TextBox()
        Me.lblSendDwnFile = New System.Windows.Forms.Label()
        Me.btnSetPeriodicGroupEnDis = New System.Windows.Forms.Button()
        Me.lblSendMessage = New System.Windows.Forms.Label()
        Me.tbSendMessage = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.lblDiagnosticMsg = New System.Windows.Forms.Label()
        Me.cbDiagnosticCOMMsg = New System.Windows.Forms.ComboBox()
        Me.gbDisplayCOM = New System.Windows.Forms.GroupBox()
        Me.cbClear = New System.Windows.Forms.CheckBox()
        Me.cbDisplayCOMEnabled = New System.Windows.Forms.CheckBox()
        Me.DisplayCOMSpread = New FarPoint.Win.Spread.FpSpread()
        Me.DisplayCOMSpread_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.BtnRemove = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.lblModel = New System.Windows.Forms.Label()
        Me.btnInitializeGARVIDEX = New System.Windows.Forms.Button()
        Me.cbSendInitializeOnConnect = New System.Windows.Forms.CheckBox()
        Me.cbLogGARVIDEXCommandMessages = New System.Windows.Forms.CheckBox()
        Me.btnOpenFolder = New System.Windows.Forms.Button()
        Me.lblCommandsInBetweenTime = New System.Windows.Forms.Label()
        Me.tbCommandsInBetweenTime = New System.Windows.Forms.TextBox()
        Me.gbDUTCommParam.SuspendLayout()
        CType(Me.sc1GARVIDEX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc1GARVIDEX.Panel1.SuspendLayout()
        Me.sc1GARVIDEX.Panel2.SuspendLayout()
        Me.sc1GARVIDEX.SuspendLayout()
        Me.gbGARVIDEXSettings.SuspendLayout()
        Me.tblGARVIDEXSettings.SuspendLayout()
        Me.gbNetwork.SuspendLayout()
        Me.tlpNetwork.SuspendLayout()
        Me.gbPorts.SuspendLayout()
        Me.tlpPorts.SuspendLayout()
        Me.gbPortName.SuspendLayout()
        Me.gbPortEnabled.SuspendLayout()
        CType(Me.scCANorLIN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scCANorLIN.Panel1.SuspendLayout()
        Me.scCANorLIN.Panel2.SuspendLayout()
        Me.scCANorLIN.SuspendLayout()
        CType(Me.scHSCanOrSWCan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scHSCanOrSWCan.Panel1.SuspendLayout()
        Me.scHSCanOrSWCan.Panel2.SuspendLayout()
        Me.scHSCanOrSWCan.SuspendLayout()
        Me.tblCANBaud.SuspendLayout()
        Me.gbHSCANFDBaud.SuspendLayout()
        Me.gbHSBaud.SuspendLayout()
        Me.tlpSWCANControls.SuspendLayout()
        Me.gbSWBaud.SuspendLayout()
        Me.gbSWCANMode.SuspendLayout()
        CType(Me.scKlineOrLIN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scKlineOrLIN.Panel1.SuspendLayout()
        Me.scKlineOrLIN.Panel2.SuspendLayout()
        Me.scKlineOrLIN.SuspendLayout()
        Me.gbLINBaud.SuspendLayout()
        Me.gbKlineBaud.SuspendLayout()
        Me.gbWarning.SuspendLayout()
        Me.gbRelay.SuspendLayout()
        Me.gbPortConfigurationInfo.SuspendLayout()
        Me.gbCOMMsg.SuspendLayout()
        Me.pCOMMsg.SuspendLayout()
        Me.tlpCOMMsg.SuspendLayout()
        Me.gbDisplayCOM.SuspendLayout()
        CType(Me.DisplayCOMSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisplayCOMSpread_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbDUTCommParam
        '
        Me.gbDUTCommParam.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.gbDUTCommParam.Controls.Add(Me.sc1GARVIDEX)
        Me.gbDUTCommParam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbDUTCommParam.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDUTCommParam.Location = New System.Drawing.Point(0, 0)
        Me.gbDUTCommParam.Name = "gbDUTCommParam"
        Me.gbDUTCommParam.Size = New System.Drawing.Size(1436, 910)
        Me.gbDUTCommParam.TabIndex = 0
        Me.gbDUTCommParam.TabStop = False
        Me.gbDUTCommParam.Text = "GARVIDEX-425 Communication Protocol"
        '
        'sc1GARVIDEX
        '
        Me.sc1GARVIDEX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sc1GARVIDEX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sc1GARVIDEX.Location = New System.Drawing.Point(3, 16)
        Me.sc1GARVIDEX.Name = "sc1GARVIDEX"
        '
        'sc1GARVIDEX.Panel1
        '
        Me.sc1GARVIDEX.Panel1.Controls.Add(Me.gbGARVIDEXSettings)
        '
        'sc1GARVIDEX.Panel2
        '
        Me.sc1GARVIDEX.Panel2.Controls.Add(Me.gbCOMMsg)
        Me.sc1GARVIDEX.Size = New System.Drawing.Size(1430, 891)
        Me.sc1GARVIDEX.SplitterDistance = 340
        Me.sc1GARVIDEX.TabIndex = 7
        '
        'gbGARVIDEXSettings
        '
        Me.gbGARVIDEXSettings.Controls.Add(Me.tblGARVIDEXSettings)
        Me.gbGARVIDEXSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbGARVIDEXSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbGARVIDEXSettings.Location = New System.Drawing.Point(0, 0)
        Me.gbGARVIDEXSettings.Name = "gbGARVIDEXSettings"
        Me.gbGARVIDEXSettings.Size = New System.Drawing.Size(340, 891)
        Me.gbGARVIDEXSettings.TabIndex = 8
        Me.gbGARVIDEXSettings.TabStop = False
        Me.gbGARVIDEXSettings.Text = "Settings"
        '
        'tblGARVIDEXSettings
        '
        Me.tblGARVIDEXSettings.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tblGARVIDEXSettings.ColumnCount = 1
        Me.tblGARVIDEXSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblGARVIDEXSettings.Controls.Add(Me.gbNetwork, 0, 0)
        Me.tblGARVIDEXSettings.Controls.Add(Me.gbPorts, 0, 1)
        Me.tblGARVIDEXSettings.Controls.Add(Me.gbRelay, 0, 3)
        Me.tblGARVIDEXSettings.Controls.Add(Me.gbPortConfigurationInfo, 0, 2)
        Me.tblGARVIDEXSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblGARVIDEXSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tblGARVIDEXSettings.Location = New System.Drawing.Point(3, 16)
        Me.tblGARVIDEXSettings.Name = "tblGARVIDEXSettings"
        Me.tblGARVIDEXSettings.RowCount = 4
        Me.tblGARVIDEXSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.tblGARVIDEXSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 480.0!))
        Me.tblGARVIDEXSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblGARVIDEXSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.tblGARVIDEXSettings.Size = New System.Drawing.Size(334, 872)
        Me.tblGARVIDEXSettings.TabIndex = 0
        '
        'gbNetwork
        '
        Me.gbNetwork.Controls.Add(Me.tlpNetwork)
        Me.gbNetwork.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbNetwork.Location = New System.Drawing.Point(4, 4)
        Me.gbNetwork.Name = "gbNetwork"
        Me.gbNetwork.Size = New System.Drawing.Size(326, 194)
        Me.gbNetwork.TabIndex = 12
        Me.gbNetwork.TabStop = False
        Me.gbNetwork.Text = "Network"
        '
        'tlpNetwork
        '
        Me.tlpNetwork.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tlpNetwork.ColumnCount = 2
        Me.tlpNetwork.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpNetwork.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpNetwork.Controls.Add(Me.lblIPPort, 1, 2)
        Me.tlpNetwork.Controls.Add(Me.btnIPPort, 0, 2)
        Me.tlpNetwork.Controls.Add(Me.lblIPSetup, 1, 4)
        Me.tlpNetwork.Controls.Add(Me.BtnIPSetup, 0, 4)
        Me.tlpNetwork.Controls.Add(Me.lblAutoUpdate, 1, 3)
        Me.tlpNetwork.Controls.Add(Me.BtnAutoUpdate, 0, 3)
        Me.tlpNetwork.Controls.Add(Me.lblIPAddress, 1, 1)
        Me.tlpNetwork.Controls.Add(Me.btnSetIPAddress, 0, 1)
        Me.tlpNetwork.Controls.Add(Me.btnNetworkState, 0, 0)
        Me.tlpNetwork.Controls.Add(Me.lblNetworkState, 1, 0)
        Me.tlpNetwork.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpNetwork.Location = New System.Drawing.Point(3, 16)
        Me.tlpNetwork.Name = "tlpNetwork"
        Me.tlpNetwork.RowCount = 6
        Me.tlpNetwork.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpNetwork.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpNetwork.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpNetwork.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpNetwork.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpNetwork.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.tlpNetwork.Size = New System.Drawing.Size(320, 175)
        Me.tlpNetwork.TabIndex = 14
        '
        'lblIPPort
        '
        Me.lblIPPort.AutoSize = True
        Me.lblIPPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIPPort.Location = New System.Drawing.Point(125, 59)
        Me.lblIPPort.Name = "lblIPPort"
        Me.lblIPPort.Size = New System.Drawing.Size(191, 28)
        Me.lblIPPort.TabIndex = 22
        Me.lblIPPort.Text = "#"
        Me.lblIPPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnIPPort
        '
        Me.btnIPPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnIPPort.Location = New System.Drawing.Point(4, 62)
        Me.btnIPPort.Name = "btnIPPort"
        Me.btnIPPort.Size = New System.Drawing.Size(114, 22)
        Me.btnIPPort.TabIndex = 21
        Me.btnIPPort.Text = "IPPort"
        Me.btnIPPort.UseVisualStyleBackColor = True
        '
        'lblIPSetup
        '
        Me.lblIPSetup.AutoSize = True
        Me.lblIPSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIPSetup.Location = New System.Drawing.Point(125, 117)
        Me.lblIPSetup.Name = "lblIPSetup"
        Me.lblIPSetup.Size = New System.Drawing.Size(191, 28)
        Me.lblIPSetup.TabIndex = 20
        Me.lblIPSetup.Text = "Run NetBurner IPSetup Utility" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Set GARVIDEX-425 IP Address)"
        Me.lblIPSetup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnIPSetup
        '
        Me.BtnIPSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnIPSetup.Location = New System.Drawing.Point(4, 120)
        Me.BtnIPSetup.Name = "BtnIPSetup"
        Me.BtnIPSetup.Size = New System.Drawing.Size(114, 22)
        Me.BtnIPSetup.TabIndex = 19
        Me.BtnIPSetup.Text = "IPSetup"
        Me.BtnIPSetup.UseVisualStyleBackColor = True
        '
        'lblAutoUpdate
        '
        Me.lblAutoUpdate.AutoSize = True
        Me.lblAutoUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAutoUpdate.Location = New System.Drawing.Point(125, 88)
        Me.lblAutoUpdate.Name = "lblAutoUpdate"
        Me.lblAutoUpdate.Size = New System.Drawing.Size(191, 28)
        Me.lblAutoUpdate.TabIndex = 18
        Me.lblAutoUpdate.Text = "Run NetBurner Flash Utility" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(GARVIDEX-425 Firmware Update)"
        Me.lblAutoUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnAutoUpdate
        '
        Me.BtnAutoUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnAutoUpdate.Location = New System.Drawing.Point(4, 91)
        Me.BtnAutoUpdate.Name = "BtnAutoUpdate"
        Me.BtnAutoUpdate.Size = New System.Drawing.Size(114, 22)
        Me.BtnAutoUpdate.TabIndex = 17
        Me.BtnAutoUpdate.Text = "AutoUpdate"
        Me.BtnAutoUpdate.UseVisualStyleBackColor = True
        '
        'lblIPAddress
        '
        Me.lblIPAddress.AutoSize = True
        Me.lblIPAddress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIPAddress.Location = New System.Drawing.Point(125, 30)
        Me.lblIPAddress.Name = "lblIPAddress"
        Me.lblIPAddress.Size = New System.Drawing.Size(191, 28)
        Me.lblIPAddress.TabIndex = 16
        Me.lblIPAddress.Text = "x.x.x.x"
        Me.lblIPAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSetIPAddress
        '
        Me.btnSetIPAddress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSetIPAddress.Location = New System.Drawing.Point(4, 33)
        Me.btnSetIPAddress.Name = "btnSetIPAddress"
        Me.btnSetIPAddress.Size = New System.Drawing.Size(114, 22)
        Me.btnSetIPAddress.TabIndex = 15
        Me.btnSetIPAddress.Text = "IPAddress"
        Me.btnSetIPAddress.UseVisualStyleBackColor = True
        '
        'btnNetworkState
        '
        Me.btnNetworkState.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNetworkState.Location = New System.Drawing.Point(4, 4)
        Me.btnNetworkState.Name = "btnNetworkState"
        Me.btnNetworkState.Size = New System.Drawing.Size(114, 22)
        Me.btnNetworkState.TabIndex = 13
        Me.btnNetworkState.Text = "Connect"
        Me.btnNetworkState.UseVisualStyleBackColor = True
        '
        'lblNetworkState
        '
        Me.lblNetworkState.AutoSize = True
        Me.lblNetworkState.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNetworkState.Location = New System.Drawing.Point(125, 1)
        Me.lblNetworkState.Name = "lblNetworkState"
        Me.lblNetworkState.Size = New System.Drawing.Size(191, 28)
        Me.lblNetworkState.TabIndex = 14
        Me.lblNetworkState.Text = "Fault"
        Me.lblNetworkState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gbPorts
        '
        Me.gbPorts.BackColor = System.Drawing.Color.Transparent
        Me.gbPorts.Controls.Add(Me.tlpPorts)
        Me.gbPorts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbPorts.Location = New System.Drawing.Point(4, 205)
        Me.gbPorts.Name = "gbPorts"
        Me.gbPorts.Size = New System.Drawing.Size(326, 474)
        Me.gbPorts.TabIndex = 16
        Me.gbPorts.TabStop = False
        Me.gbPorts.Text = "Ports"
        '
        'tlpPorts
        '
        Me.tlpPorts.ColumnCount = 2
        Me.tlpPorts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpPorts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpPorts.Controls.Add(Me.gbPortName, 0, 0)
        Me.tlpPorts.Controls.Add(Me.gbPortEnabled, 0, 1)
        Me.tlpPorts.Controls.Add(Me.scCANorLIN, 0, 2)
        Me.tlpPorts.Controls.Add(Me.gbWarning, 0, 3)
        Me.tlpPorts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpPorts.Location = New System.Drawing.Point(3, 16)
        Me.tlpPorts.Name = "tlpPorts"
        Me.tlpPorts.RowCount = 4
        Me.tlpPorts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.tlpPorts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.tlpPorts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpPorts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpPorts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpPorts.Size = New System.Drawing.Size(320, 455)
        Me.tlpPorts.TabIndex = 0
        '
        'gbPortName
        '
        Me.tlpPorts.SetColumnSpan(Me.gbPortName, 2)
        Me.gbPortName.Controls.Add(Me.cbGARVIDEXPortName)
        Me.gbPortName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbPortName.Location = New System.Drawing.Point(3, 3)
        Me.gbPortName.Name = "gbPortName"
        Me.gbPortName.Size = New System.Drawing.Size(314, 42)
        Me.gbPortName.TabIndex = 12
        Me.gbPortName.TabStop = False
        Me.gbPortName.Text = "Port Name"
        '
        'cbGARVIDEXPortName
        '
        Me.cbGARVIDEXPortName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbGARVIDEXPortName.FormattingEnabled = True
        Me.cbGARVIDEXPortName.Location = New System.Drawing.Point(3, 16)
        Me.cbGARVIDEXPortName.Name = "cbGARVIDEXPortName"
        Me.cbGARVIDEXPortName.Size = New System.Drawing.Size(308, 21)
        Me.cbGARVIDEXPortName.TabIndex = 8
        '
        'gbPortEnabled
        '
        Me.tlpPorts.SetColumnSpan(Me.gbPortEnabled, 2)
        Me.gbPortEnabled.Controls.Add(Me.btnPortUpdate)
        Me.gbPortEnabled.Controls.Add(Me.rbSW)
        Me.gbPortEnabled.Controls.Add(Me.rbHS)
        Me.gbPortEnabled.Controls.Add(Me.cbPortEnabled)
        Me.gbPortEnabled.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbPortEnabled.Location = New System.Drawing.Point(3, 51)
        Me.gbPortEnabled.Name = "gbPortEnabled"
        Me.gbPortEnabled.Size = New System.Drawing.Size(314, 42)
        Me.gbPortEnabled.TabIndex = 12
        Me.gbPortEnabled.TabStop = False
        Me.gbPortEnabled.Text = "Port State"
        '
        'btnPortUpdate
        '
        Me.btnPortUpdate.Location = New System.Drawing.Point(165, 13)
        Me.btnPortUpdate.Name = "btnPortUpdate"
        Me.btnPortUpdate.Size = New System.Drawing.Size(114, 22)
        Me.btnPortUpdate.TabIndex = 5
        Me.btnPortUpdate.Text = "Update"
        Me.btnPortUpdate.UseVisualStyleBackColor = True
        '
        'rbSW
        '
        Me.rbSW.AutoSize = True
        Me.rbSW.Location = New System.Drawing.Point(122, 18)
        Me.rbSW.Name = "rbSW"
        Me.rbSW.Size = New System.Drawing.Size(43, 17)
        Me.rbSW.TabIndex = 13
        Me.rbSW.Text = "SW"
        Me.rbSW.UseVisualStyleBackColor = True
        '
        'rbHS
        '
        Me.rbHS.AutoSize = True
        Me.rbHS.Location = New System.Drawing.Point(82, 18)
        Me.rbHS.Name = "rbHS"
        Me.rbHS.Size = New System.Drawing.Size(40, 17)
        Me.rbHS.TabIndex = 12
        Me.rbHS.Text = "HS"
        Me.rbHS.UseVisualStyleBackColor = True
        '
        'cbPortEnabled
        '
        Me.cbPortEnabled.AutoSize = True
        Me.cbPortEnabled.Location = New System.Drawing.Point(11, 19)
        Me.cbPortEnabled.Name = "cbPortEnabled"
        Me.cbPortEnabled.Size = New System.Drawing.Size(65, 17)
        Me.cbPortEnabled.TabIndex = 11
        Me.cbPortEnabled.Text = "Enabled"
        Me.cbPortEnabled.UseVisualStyleBackColor = True
        '
        'scCANorLIN
        '
        Me.tlpPorts.SetColumnSpan(Me.scCANorLIN, 2)
        Me.scCANorLIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scCANorLIN.Location = New System.Drawing.Point(3, 99)
        Me.scCANorLIN.Name = "scCANorLIN"
        '
        'scCANorLIN.Panel1
        '
        Me.scCANorLIN.Panel1.Controls.Add(Me.scHSCanOrSWCan)
        '
        'scCANorLIN.Panel2
        '
        Me.scCANorLIN.Panel2.Controls.Add(Me.scKlineOrLIN)
        Me.scCANorLIN.Size = New System.Drawing.Size(314, 94)
        Me.scCANorLIN.SplitterDistance = 104
        Me.scCANorLIN.TabIndex = 13
        '
        'scHSCanOrSWCan
        '
        Me.scHSCanOrSWCan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scHSCanOrSWCan.Location = New System.Drawing.Point(0, 0)
        Me.scHSCanOrSWCan.Name = "scHSCanOrSWCan"
        '
        'scHSCanOrSWCan.Panel1
        '
        Me.scHSCanOrSWCan.Panel1.Controls.Add(Me.tblCANBaud)
        '
        'scHSCanOrSWCan.Panel2
        '
        Me.scHSCanOrSWCan.Panel2.Controls.Add(Me.tlpSWCANControls)
        Me.scHSCanOrSWCan.Size = New System.Drawing.Size(104, 94)
        Me.scHSCanOrSWCan.SplitterDistance = 35
        Me.scHSCanOrSWCan.TabIndex = 10
        '
        'tblCANBaud
        '
        Me.tblCANBaud.ColumnCount = 2
        Me.tblCANBaud.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblCANBaud.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblCANBaud.Controls.Add(Me.gbHSCANFDBaud, 1, 0)
        Me.tblCANBaud.Controls.Add(Me.gbHSBaud, 0, 0)
        Me.tblCANBaud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblCANBaud.Location = New System.Drawing.Point(0, 0)
        Me.tblCANBaud.Name = "tblCANBaud"
        Me.tblCANBaud.RowCount = 1
        Me.tblCANBaud.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblCANBaud.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 94.0!))
        Me.tblCANBaud.Size = New System.Drawing.Size(35, 94)
        Me.tblCANBaud.TabIndex = 0
        '
        'gbHSCANFDBaud
        '
        Me.gbHSCANFDBaud.Controls.Add(Me.rb8M_HS)
        Me.gbHSCANFDBaud.Controls.Add(Me.rb4M_HS)
        Me.gbHSCANFDBaud.Controls.Add(Me.rb2M_HS)
        Me.gbHSCANFDBaud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbHSCANFDBaud.Location = New System.Drawing.Point(20, 3)
        Me.gbHSCANFDBaud.Name = "gbHSCANFDBaud"
        Me.gbHSCANFDBaud.Size = New System.Drawing.Size(12, 88)
        Me.gbHSCANFDBaud.TabIndex = 9
        Me.gbHSCANFDBaud.TabStop = False
        Me.gbHSCANFDBaud.Text = "HS CANFD Baud"
        '
        'rb8M_HS
        '
        Me.rb8M_HS.AutoSize = True
        Me.rb8M_HS.Location = New System.Drawing.Point(12, 73)
        Me.rb8M_HS.Name = "rb8M_HS"
        Me.rb8M_HS.Size = New System.Drawing.Size(57, 17)
        Me.rb8M_HS.TabIndex = 8
        Me.rb8M_HS.Text = "8Mbps"
        Me.rb8M_HS.UseVisualStyleBackColor = True
        '
        'rb4M_HS
        '
        Me.rb4M_HS.AutoSize = True
        Me.rb4M_HS.Location = New System.Drawing.Point(12, 50)
        Me.rb4M_HS.Name = "rb4M_HS"
        Me.rb4M_HS.Size = New System.Drawing.Size(57, 17)
        Me.rb4M_HS.TabIndex = 7
        Me.rb4M_HS.Text = "4Mbps"
        Me.rb4M_HS.UseVisualStyleBackColor = True
        '
        'rb2M_HS
        '
        Me.rb2M_HS.AutoSize = True
        Me.rb2M_HS.Location = New System.Drawing.Point(10, 27)
        Me.rb2M_HS.Name = "rb2M_HS"
        Me.rb2M_HS.Size = New System.Drawing.Size(57, 17)
        Me.rb2M_HS.TabIndex = 6
        Me.rb2M_HS.Text = "2Mbps"
        Me.rb2M_HS.UseVisualStyleBackColor = True
        '
        'gbHSBaud
        '
        Me.gbHSBaud.Controls.Add(Me.rb1000K_HS)
        Me.gbHSBaud.Controls.Add(Me.rb500K_HS)
        Me.gbHSBaud.Controls.Add(Me.rb250K_HS)
        Me.gbHSBaud.Controls.Add(Me.rb125K_HS)
        Me.gbHSBaud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbHSBaud.Location = New System.Drawing.Point(3, 3)
        Me.gbHSBaud.Name = "gbHSBaud"
        Me.gbHSBaud.Size = New System.Drawing.Size(11, 88)
        Me.gbHSBaud.TabIndex = 1
        Me.gbHSBaud.TabStop = False
        Me.gbHSBaud.Text = "HS CAN Baud"
        '
        'rb1000K_HS
        '
        Me.rb1000K_HS.AutoSize = True
        Me.rb1000K_HS.Location = New System.Drawing.Point(12, 92)
        Me.rb1000K_HS.Name = "rb1000K_HS"
        Me.rb1000K_HS.Size = New System.Drawing.Size(73, 17)
        Me.rb1000K_HS.TabIndex = 5
        Me.rb1000K_HS.Text = "1000Kbps"
        Me.rb1000K_HS.UseVisualStyleBackColor = True
        '
        'rb500K_HS
        '
        Me.rb500K_HS.AutoSize = True
        Me.rb500K_HS.Location = New System.Drawing.Point(12, 69)
        Me.rb500K_HS.Name = "rb500K_HS"
        Me.rb500K_HS.Size = New System.Drawing.Size(67, 17)
        Me.rb500K_HS.TabIndex = 4
        Me.rb500K_HS.Text = "500Kbps"
        Me.rb500K_HS.UseVisualStyleBackColor = True
        '
        'rb250K_HS
        '
        Me.rb250K_HS.AutoSize = True
        Me.rb250K_HS.Location = New System.Drawing.Point(12, 46)
        Me.rb250K_HS.Name = "rb250K_HS"
        Me.rb250K_HS.Size = New System.Drawing.Size(67, 17)
        Me.rb250K_HS.TabIndex = 3
        Me.rb250K_HS.Text = "250Kbps"
        Me.rb250K_HS.UseVisualStyleBackColor = True
        '
        'rb125K_HS
        '
        Me.rb125K_HS.AutoSize = True
        Me.rb125K_HS.Location = New System.Drawing.Point(12, 23)
        Me.rb125K_HS.Name = "rb125K_HS"
        Me.rb125K_HS.Size = New System.Drawing.Size(67, 17)
        Me.rb125K_HS.TabIndex = 2
        Me.rb125K_HS.Text = "125Kbps"
        Me.rb125K_HS.UseVisualStyleBackColor = True
        '
        'tlpSWCANControls
        '
        Me.tlpSWCANControls.ColumnCount = 2
        Me.tlpSWCANControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSWCANControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSWCANControls.Controls.Add(Me.gbSWBaud, 0, 0)
        Me.tlpSWCANControls.Controls.Add(Me.gbSWCANMode, 1, 0)
        Me.tlpSWCANControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSWCANControls.Location = New System.Drawing.Point(0, 0)
        Me.tlpSWCANControls.Name = "tlpSWCANControls"
        Me.tlpSWCANControls.RowCount = 1
        Me.tlpSWCANControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSWCANControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 94.0!))
        Me.tlpSWCANControls.Size = New System.Drawing.Size(65, 94)
        Me.tlpSWCANControls.TabIndex = 8
        '
        'gbSWBaud
        '
        Me.gbSWBaud.Controls.Add(Me.rb33k_SW)
        Me.gbSWBaud.Controls.Add(Me.rb83k_SW)
        Me.gbSWBaud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbSWBaud.Location = New System.Drawing.Point(3, 3)
        Me.gbSWBaud.Name = "gbSWBaud"
        Me.gbSWBaud.Size = New System.Drawing.Size(26, 88)
        Me.gbSWBaud.TabIndex = 7
        Me.gbSWBaud.TabStop = False
        Me.gbSWBaud.Text = "SW CAN Baud"
        '
        'rb33k_SW
        '
        Me.rb33k_SW.AutoSize = True
        Me.rb33k_SW.Location = New System.Drawing.Point(11, 19)
        Me.rb33k_SW.Name = "rb33k_SW"
        Me.rb33k_SW.Size = New System.Drawing.Size(70, 17)
        Me.rb33k_SW.TabIndex = 0
        Me.rb33k_SW.Text = "33.3Kbps"
        Me.rb33k_SW.UseVisualStyleBackColor = True
        '
        'rb83k_SW
        '
        Me.rb83k_SW.AutoSize = True
        Me.rb83k_SW.Location = New System.Drawing.Point(11, 42)
        Me.rb83k_SW.Name = "rb83k_SW"
        Me.rb83k_SW.Size = New System.Drawing.Size(70, 17)
        Me.rb83k_SW.TabIndex = 1
        Me.rb83k_SW.Text = "83.3Kbps"
        Me.rb83k_SW.UseVisualStyleBackColor = True
        '
        'gbSWCANMode
        '
        Me.gbSWCANMode.Controls.Add(Me.rbSWCNormal)
        Me.gbSWCANMode.Controls.Add(Me.rbSWCWakeup)
        Me.gbSWCANMode.Controls.Add(Me.rbSWCHighSpeed)
        Me.gbSWCANMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbSWCANMode.Location = New System.Drawing.Point(35, 3)
        Me.gbSWCANMode.Name = "gbSWCANMode"
        Me.gbSWCANMode.Size = New System.Drawing.Size(27, 88)
        Me.gbSWCANMode.TabIndex = 8
        Me.gbSWCANMode.TabStop = False
        Me.gbSWCANMode.Text = "SW CAN Mode"
        '
        'rbSWCNormal
        '
        Me.rbSWCNormal.AutoSize = True
        Me.rbSWCNormal.Location = New System.Drawing.Point(6, 19)
        Me.rbSWCNormal.Name = "rbSWCNormal"
        Me.rbSWCNormal.Size = New System.Drawing.Size(58, 17)
        Me.rbSWCNormal.TabIndex = 4
        Me.rbSWCNormal.Text = "Normal"
        Me.rbSWCNormal.UseVisualStyleBackColor = True
        '
        'rbSWCWakeup
        '
        Me.rbSWCWakeup.AutoSize = True
        Me.rbSWCWakeup.Location = New System.Drawing.Point(6, 65)
        Me.rbSWCWakeup.Name = "rbSWCWakeup"
        Me.rbSWCWakeup.Size = New System.Drawing.Size(66, 17)
        Me.rbSWCWakeup.TabIndex = 3
        Me.rbSWCWakeup.Text = "Wakeup"
        Me.rbSWCWakeup.UseVisualStyleBackColor = True
        '
        'rbSWCHighSpeed
        '
        Me.rbSWCHighSpeed.AutoSize = True
        Me.rbSWCHighSpeed.Location = New System.Drawing.Point(6, 42)
        Me.rbSWCHighSpeed.Name = "rbSWCHighSpeed"
        Me.rbSWCHighSpeed.Size = New System.Drawing.Size(81, 17)
        Me.rbSWCHighSpeed.TabIndex = 2
        Me.rbSWCHighSpeed.Text = "High Speed"
        Me.rbSWCHighSpeed.UseVisualStyleBackColor = True
        '
        'scKlineOrLIN
        '
        Me.scKlineOrLIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scKlineOrLIN.Location = New System.Drawing.Point(0, 0)
        Me.scKlineOrLIN.Name = "scKlineOrLIN"
        '
        'scKlineOrLIN.Panel1
        '
        Me.scKlineOrLIN.Panel1.Controls.Add(Me.gbLINBaud)
        '
        'scKlineOrLIN.Panel2
        '
        Me.scKlineOrLIN.Panel2.Controls.Add(Me.gbKlineBaud)
        Me.scKlineOrLIN.Size = New System.Drawing.Size(206, 94)
        Me.scKlineOrLIN.SplitterDistance = 172
        Me.scKlineOrLIN.TabIndex = 9
        '
        'gbLINBaud
        '
        Me.gbLINBaud.Controls.Add(Me.tbLINBRUser)
        Me.gbLINBaud.Controls.Add(Me.rbLINBRUser)
        Me.gbLINBaud.Controls.Add(Me.rb19200)
        Me.gbLINBaud.Controls.Add(Me.rb9600)
        Me.gbLINBaud.Controls.Add(Me.rb2400)
        Me.gbLINBaud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbLINBaud.Location = New System.Drawing.Point(0, 0)
        Me.gbLINBaud.Name = "gbLINBaud"
        Me.gbLINBaud.Size = New System.Drawing.Size(172, 94)
        Me.gbLINBaud.TabIndex = 5
        Me.gbLINBaud.TabStop = False
        Me.gbLINBaud.Text = "LIN Baud"
        '
        'tbLINBRUser
        '
        Me.tbLINBRUser.Enabled = False
        Me.tbLINBRUser.Location = New System.Drawing.Point(94, 88)
        Me.tbLINBRUser.Name = "tbLINBRUser"
        Me.tbLINBRUser.Size = New System.Drawing.Size(100, 20)
        Me.tbLINBRUser.TabIndex = 7
        '
        'rbLINBRUser
        '
        Me.rbLINBRUser.AutoSize = True
        Me.rbLINBRUser.Location = New System.Drawing.Point(15, 88)
        Me.rbLINBRUser.Name = "rbLINBRUser"
        Me.rbLINBRUser.Size = New System.Drawing.Size(73, 17)
        Me.rbLINBRUser.TabIndex = 3
        Me.rbLINBRUser.Text = "User (bps)"
        Me.rbLINBRUser.UseVisualStyleBackColor = True
        '
        'rb19200
        '
        Me.rb19200.AutoSize = True
        Me.rb19200.Location = New System.Drawing.Point(15, 65)
        Me.rb19200.Name = "rb19200"
        Me.rb19200.Size = New System.Drawing.Size(72, 17)
        Me.rb19200.TabIndex = 2
        Me.rb19200.Text = "19200bps"
        Me.rb19200.UseVisualStyleBackColor = True
        '
        'rb9600
        '
        Me.rb9600.AutoSize = True
        Me.rb9600.Location = New System.Drawing.Point(15, 42)
        Me.rb9600.Name = "rb9600"
        Me.rb9600.Size = New System.Drawing.Size(66, 17)
        Me.rb9600.TabIndex = 1
        Me.rb9600.Text = "9600bps"
        Me.rb9600.UseVisualStyleBackColor = True
        '
        'rb2400
        '
        Me.rb2400.AutoSize = True
        Me.rb2400.Location = New System.Drawing.Point(15, 19)
        Me.rb2400.Name = "rb2400"
        Me.rb2400.Size = New System.Drawing.Size(66, 17)
        Me.rb2400.TabIndex = 0
        Me.rb2400.Text = "2400bps"
        Me.rb2400.UseVisualStyleBackColor = True
        '
        'gbKlineBaud
        '
        Me.gbKlineBaud.Controls.Add(Me.tbKLineBRUser)
        Me.gbKlineBaud.Controls.Add(Me.rbKLineBRUser)
        Me.gbKlineBaud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbKlineBaud.Location = New System.Drawing.Point(0, 0)
        Me.gbKlineBaud.Name = "gbKlineBaud"
        Me.gbKlineBaud.Size = New System.Drawing.Size(30, 94)
        Me.gbKlineBaud.TabIndex = 6
        Me.gbKlineBaud.TabStop = False
        Me.gbKlineBaud.Text = "KLine Baud"
        '
        'tbKLineBRUser
        '
        Me.tbKLineBRUser.Location = New System.Drawing.Point(94, 19)
        Me.tbKLineBRUser.Name = "tbKLineBRUser"
        Me.tbKLineBRUser.Size = New System.Drawing.Size(100, 20)
        Me.tbKLineBRUser.TabIndex = 7
        Me.tbKLineBRUser.Text = "38400"
        '
        'rbKLineBRUser
        '
        Me.rbKLineBRUser.AutoSize = True
        Me.rbKLineBRUser.Checked = True
        Me.rbKLineBRUser.Location = New System.Drawing.Point(12, 22)
        Me.rbKLineBRUser.Name = "rbKLineBRUser"
        Me.rbKLineBRUser.Size = New System.Drawing.Size(73, 17)
        Me.rbKLineBRUser.TabIndex = 3
        Me.rbKLineBRUser.TabStop = True
        Me.rbKLineBRUser.Text = "User (bps)"
        Me.rbKLineBRUser.UseVisualStyleBackColor = True
        '
        'gbWarning
        '
        Me.tlpPorts.SetColumnSpan(Me.gbWarning, 2)
        Me.gbWarning.Controls.Add(Me.rtbInitializeWarning)
        Me.gbWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbWarning.Location = New System.Drawing.Point(3, 199)
        Me.gbWarning.Name = "gbWarning"
        Me.gbWarning.Size = New System.Drawing.Size(314, 253)
        Me.gbWarning.TabIndex = 15
        Me.gbWarning.TabStop = False
        Me.gbWarning.Text = "Warning"
        '
        'rtbInitializeWarning
        '
        Me.rtbInitializeWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbInitializeWarning.Location = New System.Drawing.Point(3, 16)
        Me.rtbInitializeWarning.Name = "rtbInitializeWarning"
        Me.rtbInitializeWarning.Size = New System.Drawing.Size(308, 234)
        Me.rtbInitializeWarning.TabIndex = 14
        Me.rtbInitializeWarning.Text = ""
        '
        'gbRelay
        '
        Me.gbRelay.Controls.Add(Me.rbRelayOff)
        Me.gbRelay.Controls.Add(Me.rbRelayOn)
        Me.gbRelay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbRelay.Location = New System.Drawing.Point(4, 826)
        Me.gbRelay.Name = "gbRelay"
        Me.gbRelay.Size = New System.Drawing.Size(326, 42)
        Me.gbRelay.TabIndex = 15
        Me.gbRelay.TabStop = False
        Me.gbRelay.Text = "Relay"
        '
        'rbRelayOff
        '
        Me.rbRelayOff.AutoSize = True
        Me.rbRelayOff.Location = New System.Drawing.Point(61, 20)
        Me.rbRelayOff.Name = "rbRelayOff"
        Me.rbRelayOff.Size = New System.Drawing.Size(39, 17)
        Me.rbRelayOff.TabIndex = 1
        Me.rbRelayOff.TabStop = True
        Me.rbRelayOff.Text = "Off"
        Me.rbRelayOff.UseVisualStyleBackColor = True
        '
        'rbRelayOn
        '
        Me.rbRelayOn.AutoSize = True
        Me.rbRelayOn.Location = New System.Drawing.Point(13, 20)
        Me.rbRelayOn.Name = "rbRelayOn"
        Me.rbRelayOn.Size = New System.Drawing.Size(39, 17)
        Me.rbRelayOn.TabIndex = 0
        Me.rbRelayOn.TabStop = True
        Me.rbRelayOn.Text = "On"
        Me.rbRelayOn.UseVisualStyleBackColor = True
        '
        'gbPortConfigurationInfo
        '
        Me.gbPortConfigurationInfo.Controls.Add(Me.rtbDefaultConfigurationInfo)
        Me.gbPortConfigurationInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbPortConfigurationInfo.Location = New System.Drawing.Point(4, 686)
        Me.gbPortConfigurationInfo.Name = "gbPortConfigurationInfo"
        Me.gbPortConfigurationInfo.Size = New System.Drawing.Size(326, 133)
        Me.gbPortConfigurationInfo.TabIndex = 17
        Me.gbPortConfigurationInfo.TabStop = False
        Me.gbPortConfigurationInfo.Text = "Port Configuration"
        '
        'rtbDefaultConfigurationInfo
        '
        Me.rtbDefaultConfigurationInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbDefaultConfigurationInfo.Location = New System.Drawing.Point(3, 16)
        Me.rtbDefaultConfigurationInfo.Name = "rtbDefaultConfigurationInfo"
        Me.rtbDefaultConfigurationInfo.Size = New System.Drawing.Size(320, 114)
        Me.rtbDefaultConfigurationInfo.TabIndex = 13
        Me.rtbDefaultConfigurationInfo.Text = ""
        '
        'gbCOMMsg
        '
        Me.gbCOMMsg.BackColor = System.Drawing.Color.Transparent
        Me.gbCOMMsg.Controls.Add(Me.pCOMMsg)
        Me.gbCOMMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbCOMMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbCOMMsg.Location = New System.Drawing.Point(0, 0)
        Me.gbCOMMsg.Name = "gbCOMMsg"
        Me.gbCOMMsg.Size = New System.Drawing.Size(1086, 891)
        Me.gbCOMMsg.TabIndex = 13
        Me.gbCOMMsg.TabStop = False
        Me.gbCOMMsg.Text = "Protocol Message"
        '
        'pCOMMsg
        '
        Me.pCOMMsg.Controls.Add(Me.tlpCOMMsg)
        Me.pCOMMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pCOMMsg.Location = New System.Drawing.Point(3, 16)
        Me.pCOMMsg.Name = "pCOMMsg"
        Me.pCOMMsg.Size = New System.Drawing.Size(1080, 872)
        Me.pCOMMsg.TabIndex = 18
        '
        'tlpCOMMsg
        '
        Me.tlpCOMMsg.ColumnCount = 6
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpCOMMsg.Controls.Add(Me.btnBrowseDwnFile, 0, 6)
        Me.tlpCOMMsg.Controls.Add(Me.btnSendDwnFile, 4, 6)
        Me.tlpCOMMsg.Controls.Add(Me.tbDwnFilename, 1, 6)
        Me.tlpCOMMsg.Controls.Add(Me.lblSendDwnFile, 0, 5)
        Me.tlpCOMMsg.Controls.Add(Me.btnSetPeriodicGroupEnDis, 4, 3)
        Me.tlpCOMMsg.Controls.Add(Me.lblSendMessage, 0, 3)
        Me.tlpCOMMsg.Controls.Add(Me.tbSendMessage, 0, 4)
        Me.tlpCOMMsg.Controls.Add(Me.btnSend, 4, 2)
        Me.tlpCOMMsg.Controls.Add(Me.lblDiagnosticMsg, 0, 1)
        Me.tlpCOMMsg.Controls.Add(Me.cbDiagnosticCOMMsg, 0, 2)
        Me.tlpCOMMsg.Controls.Add(Me.gbDisplayCOM, 0, 7)
        Me.tlpCOMMsg.Controls.Add(Me.BtnRemove, 5, 4)
        Me.tlpCOMMsg.Controls.Add(Me.BtnAdd, 4, 4)
        Me.tlpCOMMsg.Controls.Add(Me.lblModel, 0, 0)
        Me.tlpCOMMsg.Controls.Add(Me.btnInitializeGARVIDEX, 4, 0)
        Me.tlpCOMMsg.Controls.Add(Me.cbSendInitializeOnConnect, 3, 0)
        Me.tlpCOMMsg.Controls.Add(Me.cbLogGARVIDEXCommandMessages, 4, 1)
        Me.tlpCOMMsg.Controls.Add(Me.btnOpenFolder, 5, 1)
        Me.tlpCOMMsg.Controls.Add(Me.lblCommandsInBetweenTime, 4, 5)
        Me.tlpCOMMsg.Controls.Add(Me.tbCommandsInBetweenTime, 5, 5)
        Me.tlpCOMMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCOMMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpCOMMsg.Location = New System.Drawing.Point(0, 0)
        Me.tlpCOMMsg.Name = "tlpCOMMsg"
        Me.tlpCOMMsg.RowCount = 13
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCOMMsg.Size = New System.Drawing.Size(1080, 872)
        Me.tlpCOMMsg.TabIndex = 17
        '
        'btnBrowseDwnFile
        '
        Me.btnBrowseDwnFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnBrowseDwnFile.Location = New System.Drawing.Point(3, 171)
        Me.btnBrowseDwnFile.Name = "btnBrowseDwnFile"
        Me.btnBrowseDwnFile.Size = New System.Drawing.Size(114, 22)
        Me.btnBrowseDwnFile.TabIndex = 30
        Me.btnBrowseDwnFile.Text = "Browse"
        Me.btnBrowseDwnFile.UseVisualStyleBackColor = True
        '
        'btnSendDwnFile
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.btnSendDwnFile, 2)
        Me.btnSendDwnFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSendDwnFile.Location = New System.Drawing.Point(843, 171)
        Me.btnSendDwnFile.Name = "btnSendDwnFile"
        Me.btnSendDwnFile.Size = New System.Drawing.Size(234, 22)
        Me.btnSendDwnFile.TabIndex = 29
        Me.btnSendDwnFile.Text = "Send"
        Me.btnSendDwnFile.UseVisualStyleBackColor = True
        '
        'tbDwnFilename
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.tbDwnFilename, 3)
        Me.tbDwnFilename.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbDwnFilename.Location = New System.Drawing.Point(123, 171)
        Me.tbDwnFilename.Name = "tbDwnFilename"
        Me.tbDwnFilename.Size = New System.Drawing.Size(714, 20)
        Me.tbDwnFilename.TabIndex = 28
        '
        'lblSendDwnFile
        '
        Me.lblSendDwnFile.AutoSize = True
        Me.tlpCOMMsg.SetColumnSpan(Me.lblSendDwnFile, 4)
        Me.lblSendDwnFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSendDwnFile.Location = New System.Drawing.Point(3, 140)
        Me.lblSendDwnFile.Name = "lblSendDwnFile"
        Me.lblSendDwnFile.Size = New System.Drawing.Size(834, 28)
        Me.lblSendDwnFile.TabIndex = 27
        Me.lblSendDwnFile.Text = "Send DWN File"
        Me.lblSendDwnFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSetPeriodicGroupEnDis
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.btnSetPeriodicGroupEnDis, 2)
        Me.btnSetPeriodicGroupEnDis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSetPeriodicGroupEnDis.Location = New System.Drawing.Point(843, 87)
        Me.btnSetPeriodicGroupEnDis.Name = "btnSetPeriodicGroupEnDis"
        Me.btnSetPeriodicGroupEnDis.Size = New System.Drawing.Size(234, 22)
        Me.btnSetPeriodicGroupEnDis.TabIndex = 9
        Me.btnSetPeriodicGroupEnDis.Text = "Enable"
        Me.btnSetPeriodicGroupEnDis.UseVisualStyleBackColor = True
        Me.btnSetPeriodicGroupEnDis.Visible = False
        '
        'lblSendMessage
        '
        Me.lblSendMessage.AutoSize = True
        Me.tlpCOMMsg.SetColumnSpan(Me.lblSendMessage, 4)
        Me.lblSendMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSendMessage.Location = New System.Drawing.Point(3, 84)
        Me.lblSendMessage.Name = "lblSendMessage"
        Me.lblSendMessage.Size = New System.Drawing.Size(834, 28)
        Me.lblSendMessage.TabIndex = 1
        Me.lblSendMessage.Text = "Send Message (Format Hex: 00 11 22 33 ...)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ctrl+Click to Edit in TextEdito" & _
    "r"
        Me.lblSendMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbSendMessage
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.tbSendMessage, 4)
        Me.tbSendMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbSendMessage.Location = New System.Drawing.Point(3, 115)
        Me.tbSendMessage.Name = "tbSendMessage"
        Me.tbSendMessage.Size = New System.Drawing.Size(834, 20)
        Me.tbSendMessage.TabIndex = 3
        '
        'btnSend
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.btnSend, 2)
        Me.btnSend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSend.Location = New System.Drawing.Point(843, 59)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(234, 22)
        Me.btnSend.TabIndex = 8
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'lblDiagnosticMsg
        '
        Me.lblDiagnosticMsg.AutoSize = True
        Me.tlpCOMMsg.SetColumnSpan(Me.lblDiagnosticMsg, 4)
        Me.lblDiagnosticMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDiagnosticMsg.Location = New System.Drawing.Point(3, 28)
        Me.lblDiagnosticMsg.Name = "lblDiagnosticMsg"
        Me.lblDiagnosticMsg.Size = New System.Drawing.Size(834, 28)
        Me.lblDiagnosticMsg.TabIndex = 9
        Me.lblDiagnosticMsg.Text = "Diagnostic Message" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Type Description for New Send Message Content)"
        Me.lblDiagnosticMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbDiagnosticCOMMsg
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.cbDiagnosticCOMMsg, 4)
        Me.cbDiagnosticCOMMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbDiagnosticCOMMsg.FormattingEnabled = True
        Me.cbDiagnosticCOMMsg.Location = New System.Drawing.Point(3, 59)
        Me.cbDiagnosticCOMMsg.Name = "cbDiagnosticCOMMsg"
        Me.cbDiagnosticCOMMsg.Size = New System.Drawing.Size(834, 21)
        Me.cbDiagnosticCOMMsg.TabIndex = 1
        '
        'gbDisplayCOM
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.gbDisplayCOM, 6)
        Me.gbDisplayCOM.Controls.Add(Me.cbClear)
        Me.gbDisplayCOM.Controls.Add(Me.cbDisplayCOMEnabled)
        Me.gbDisplayCOM.Controls.Add(Me.DisplayCOMSpread)
        Me.gbDisplayCOM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbDisplayCOM.Location = New System.Drawing.Point(3, 199)
        Me.gbDisplayCOM.Name = "gbDisplayCOM"
        Me.tlpCOMMsg.SetRowSpan(Me.gbDisplayCOM, 6)
        Me.gbDisplayCOM.Size = New System.Drawing.Size(1074, 670)
        Me.gbDisplayCOM.TabIndex = 25
        Me.gbDisplayCOM.TabStop = False
        Me.gbDisplayCOM.Text = "Display GARVIDEX-425 Protocol COM"
        '
        'cbClear
        '
        Me.cbClear.AutoSize = True
        Me.cbClear.Location = New System.Drawing.Point(474, 0)
        Me.cbClear.Name = "cbClear"
        Me.cbClear.Size = New System.Drawing.Size(50, 17)
        Me.cbClear.TabIndex = 26
        Me.cbClear.Text = "Clear"
        Me.cbClear.UseVisualStyleBackColor = True
        '
        'cbDisplayCOMEnabled
        '
        Me.cbDisplayCOMEnabled.AutoSize = True
        Me.cbDisplayCOMEnabled.Location = New System.Drawing.Point(530, 0)
        Me.cbDisplayCOMEnabled.Name = "cbDisplayCOMEnabled"
        Me.cbDisplayCOMEnabled.Size = New System.Drawing.Size(65, 17)
        Me.cbDisplayCOMEnabled.TabIndex = 24
        Me.cbDisplayCOMEnabled.Text = "Enabled"
        Me.cbDisplayCOMEnabled.UseVisualStyleBackColor = True
        '
        'DisplayCOMSpread
        '
        Me.DisplayCOMSpread.AccessibleDescription = "DisplayCOMSpread, Sheet1, Row 0, Column 0, "
        Me.DisplayCOMSpread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DisplayCOMSpread.FocusRenderer = DefaultFocusIndicatorRenderer1
        Me.DisplayCOMSpread.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayCOMSpread.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.DisplayCOMSpread.HorizontalScrollBar.Name = ""
        Me.DisplayCOMSpread.HorizontalScrollBar.Renderer = DefaultScrollBarRenderer3
        Me.DisplayCOMSpread.HorizontalScrollBar.TabIndex = 0
        Me.DisplayCOMSpread.Location = New System.Drawing.Point(3, 16)
        Me.DisplayCOMSpread.Name = "DisplayCOMSpread"
        Me.DisplayCOMSpread.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
        Me.DisplayCOMSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DisplayCOMSpread_Sheet1})
        Me.DisplayCOMSpread.Size = New System.Drawing.Size(1068, 651)
        Me.DisplayCOMSpread.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Classic
        Me.DisplayCOMSpread.TabIndex = 23
        Me.DisplayCOMSpread.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Fixed
        Me.DisplayCOMSpread.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.DisplayCOMSpread.VerticalScrollBar.Name = ""
        Me.DisplayCOMSpread.VerticalScrollBar.Renderer = DefaultScrollBarRenderer4
        Me.DisplayCOMSpread.VerticalScrollBar.TabIndex = 3
        Me.DisplayCOMSpread.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.DisplayCOMSpread.VisualStyles = FarPoint.Win.VisualStyles.Off
        '
        'DisplayCOMSpread_Sheet1
        '
        Me.DisplayCOMSpread_Sheet1.Reset()
        Me.DisplayCOMSpread_Sheet1.SheetName = "Sheet1"
        '
        'Formulas and names used on active and inactive cells
        '
        Me.DisplayCOMSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.DisplayCOMSpread_Sheet1.RowCount = 2000
        Me.DisplayCOMSpread_Sheet1.ActiveSkin = FarPoint.Win.Spread.DefaultSkins.Classic
        Me.DisplayCOMSpread_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DisplayCOMSpread_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DisplayCOMSpread_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DisplayCOMSpread_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DisplayCOMSpread_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DisplayCOMSpread_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.DisplayCOMSpread_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'BtnRemove
        '
        Me.BtnRemove.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnRemove.Location = New System.Drawing.Point(963, 115)
        Me.BtnRemove.Name = "BtnRemove"
        Me.BtnRemove.Size = New System.Drawing.Size(114, 22)
        Me.BtnRemove.TabIndex = 11
        Me.BtnRemove.Text = "Remove"
        Me.BtnRemove.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnAdd.Location = New System.Drawing.Point(843, 115)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(114, 22)
        Me.BtnAdd.TabIndex = 10
        Me.BtnAdd.Text = "Add/Replace"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'lblModel
        '
        Me.lblModel.AutoSize = True
        Me.lblModel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblModel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModel.Location = New System.Drawing.Point(3, 0)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(114, 28)
        Me.lblModel.TabIndex = 26
        Me.lblModel.Text = "Model"
        Me.lblModel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnInitializeGARVIDEX
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.btnInitializeGARVIDEX, 2)
        Me.btnInitializeGARVIDEX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInitializeGARVIDEX.Location = New System.Drawing.Point(843, 3)
        Me.btnInitializeGARVIDEX.Name = "btnInitializeGARVIDEX"
        Me.btnInitializeGARVIDEX.Size = New System.Drawing.Size(234, 22)
        Me.btnInitializeGARVIDEX.TabIndex = 7
        Me.btnInitializeGARVIDEX.Text = "InitializeGARVIDEX"
        Me.btnInitializeGARVIDEX.UseVisualStyleBackColor = True
        '
        'cbSendInitializeOnConnect
        '
        Me.cbSendInitializeOnConnect.AutoSize = True
        Me.cbSendInitializeOnConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbSendInitializeOnConnect.Location = New System.Drawing.Point(723, 3)
        Me.cbSendInitializeOnConnect.Name = "cbSendInitializeOnConnect"
        Me.cbSendInitializeOnConnect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cbSendInitializeOnConnect.Size = New System.Drawing.Size(114, 22)
        Me.cbSendInitializeOnConnect.TabIndex = 31
        Me.cbSendInitializeOnConnect.Text = "Send on Connect"
        Me.cbSendInitializeOnConnect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cbSendInitializeOnConnect.UseVisualStyleBackColor = True
        '
        'cbLogGARVIDEXCommandMessages
        '
        Me.cbLogGARVIDEXCommandMessages.AutoSize = True
        Me.cbLogGARVIDEXCommandMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbLogGARVIDEXCommandMessages.Location = New System.Drawing.Point(843, 31)
        Me.cbLogGARVIDEXCommandMessages.Name = "cbLogGARVIDEXCommandMessages"
        Me.cbLogGARVIDEXCommandMessages.Size = New System.Drawing.Size(114, 22)
        Me.cbLogGARVIDEXCommandMessages.TabIndex = 32
        Me.cbLogGARVIDEXCommandMessages.Text = "Log GARVIDEX CMDs"
        Me.cbLogGARVIDEXCommandMessages.UseVisualStyleBackColor = True
        '
        'btnOpenFolder
        '
        Me.btnOpenFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOpenFolder.Location = New System.Drawing.Point(963, 31)
        Me.btnOpenFolder.Name = "btnOpenFolder"
        Me.btnOpenFolder.Size = New System.Drawing.Size(114, 22)
        Me.btnOpenFolder.TabIndex = 33
        Me.btnOpenFolder.Text = "Open Folder"
        Me.btnOpenFolder.UseVisualStyleBackColor = True
        '
        'lblCommandsInBetweenTime
        '
        Me.lblCommandsInBetweenTime.AutoSize = True
        Me.lblCommandsInBetweenTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCommandsInBetweenTime.Location = New System.Drawing.Point(843, 140)
        Me.lblCommandsInBetweenTime.Name = "lblCommandsInBetweenTime"
        Me.lblCommandsInBetweenTime.Size = New System.Drawing.Size(114, 28)
        Me.lblCommandsInBetweenTime.TabIndex = 34
        Me.lblCommandsInBetweenTime.Text = "In Between Time (sec)"
        Me.lblCommandsInBetweenTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbCommandsInBetweenTime
        '
        Me.tbCommandsInBetweenTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbCommandsInBetweenTime.Location = New System.Drawing.Point(963, 143)
        Me.tbCommandsInBetweenTime.Name = "tbCommandsInBetweenTime"
        Me.tbCommandsInBetweenTime.Size = New System.Drawing.Size(114, 20)
        Me.tbCommandsInBetweenTime.TabIndex = 35
        '
        'GARVIDEXControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.gbDUTCommParam)
        Me.Name = "GARVIDEXControl"
        Me.Size = New System.Drawing.Size(1436, 910)
        Me.gbDUTCommParam.ResumeLayout(False)
        Me.sc1GARVIDEX.Panel1.ResumeLayout(False)
        Me.sc1GARVIDEX.Panel2.ResumeLayout(False)
        CType(Me.sc1GARVIDEX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc1GARVIDEX.ResumeLayout(False)
        Me.gbGARVIDEXSettings.ResumeLayout(False)
        Me.tblGARVIDEXSettings.ResumeLayout(False)
        Me.gbNetwork.ResumeLayout(False)
        Me.tlpNetwork.ResumeLayout(False)
        Me.tlpNetwork.PerformLayout()
        Me.gbPorts.ResumeLayout(False)
        Me.tlpPorts.ResumeLayout(False)
        Me.gbPortName.ResumeLayout(False)
        Me.gbPortEnabled.ResumeLayout(False)
        Me.gbPortEnabled.PerformLayout()
        Me.scCANorLIN.Panel1.ResumeLayout(False)
        Me.scCANorLIN.Panel2.ResumeLayout(False)
        CType(Me.scCANorLIN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scCANorLIN.ResumeLayout(False)
        Me.scHSCanOrSWCan.Panel1.ResumeLayout(False)
        Me.scHSCanOrSWCan.Panel2.ResumeLayout(False)
        CType(Me.scHSCanOrSWCan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scHSCanOrSWCan.ResumeLayout(False)
        Me.tblCANBaud.ResumeLayout(False)
        Me.gbHSCANFDBaud.ResumeLayout(False)
        Me.gbHSCANFDBaud.PerformLayout()
        Me.gbHSBaud.ResumeLayout(False)
        Me.gbHSBaud.PerformLayout()
        Me.tlpSWCANControls.ResumeLayout(False)
        Me.gbSWBaud.ResumeLayout(False)
        Me.gbSWBaud.PerformLayout()
        Me.gbSWCANMode.ResumeLayout(False)
        Me.gbSWCANMode.PerformLayout()
        Me.scKlineOrLIN.Panel1.ResumeLayout(False)
        Me.scKlineOrLIN.Panel2.ResumeLayout(False)
        CType(Me.scKlineOrLIN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scKlineOrLIN.ResumeLayout(False)
        Me.gbLINBaud.ResumeLayout(False)
        Me.gbLINBaud.PerformLayout()
        Me.gbKlineBaud.ResumeLayout(False)
        Me.gbKlineBaud.PerformLayout()
        Me.gbWarning.ResumeLayout(False)
        Me.gbRelay.ResumeLayout(False)
        Me.gbRelay.PerformLayout()
        Me.gbPortConfigurationInfo.ResumeLayout(False)
        Me.gbCOMMsg.ResumeLayout(False)
        Me.pCOMMsg.ResumeLayout(False)
        Me.tlpCOMMsg.ResumeLayout(False)
        Me.tlpCOMMsg.PerformLayout()
        Me.gbDisplayCOM.ResumeLayout(False)
        Me.gbDisplayCOM.PerformLayout()
        CType(Me.DisplayCOMSpread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisplayCOMSpread_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
