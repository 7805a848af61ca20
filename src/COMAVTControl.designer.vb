Option Explicit On
Option Strict On
Option Infer Off

Partial Class COMAVTControl
    Inherits System.Windows.Forms.UserControl

    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DefaultFocusIndicatorRenderer1 As FarPoint.Win.Spread.DefaultFocusIndicatorRenderer = New FarPoint.Win.Spread.DefaultFocusIndicatorRenderer()
        Dim DefaultScrollBarRenderer19 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Dim DefaultScrollBarRenderer20 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.gbCOMMsg = New System.Windows.Forms.GroupBox()
        Me.pCOMMsg = New System.Windows.Forms.Panel()
        Me.tlpCOMMsg = New System.Windows.Forms.TableLayoutPanel()
        Me.cbFloatReverseByteOrder = New System.Windows.Forms.CheckBox()
        Me.btnToFloat = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.cbCANFD = New System.Windows.Forms.CheckBox()
        Me.lblSendId = New System.Windows.Forms.Label()
        Me.lblReceiveMessage = New System.Windows.Forms.Label()
        Me.tbRcvMessage = New System.Windows.Forms.TextBox()
        Me.tbSendID = New System.Windows.Forms.TextBox()
        Me.lblSendMessage = New System.Windows.Forms.Label()
        Me.tbSendMessage = New System.Windows.Forms.TextBox()
        Me.btnInitializeGARVIDEX = New System.Windows.Forms.Button()
        Me.lblDiagnosticMsg = New System.Windows.Forms.Label()
        Me.cbDiagnosticCOMMsg = New System.Windows.Forms.ComboBox()
        Me.tbFloatNumber = New System.Windows.Forms.TextBox()
        Me.cbCOMPortName = New System.Windows.Forms.ComboBox()
        Me.gbDisplayCOM = New System.Windows.Forms.GroupBox()
        Me.cbLogToFolder = New System.Windows.Forms.CheckBox()
        Me.cbClear = New System.Windows.Forms.CheckBox()
        Me.DisplayCOMSpread = New FarPoint.Win.Spread.FpSpread()
        Me.DisplayCOMSpread_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.cbDisplayCOMEnabled = New System.Windows.Forms.CheckBox()
        Me.btnConvertASCII = New System.Windows.Forms.Button()
        Me.tbByteOffset = New System.Windows.Forms.TextBox()
        Me.lblByteOffset = New System.Windows.Forms.Label()
        Me.cbRemoveCRLF = New System.Windows.Forms.CheckBox()
        Me.BtnRemove = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.cbHigh_NormalSpeed = New System.Windows.Forms.CheckBox()
        Me.lblPortName = New System.Windows.Forms.Label()
        Me.cbXmitObjectNumber = New System.Windows.Forms.ComboBox()
        Me.lblObjectNumber = New System.Windows.Forms.Label()
        Me.tbXmitFlowPacket = New System.Windows.Forms.TextBox()
        Me.lblXmitFlowControlPacket = New System.Windows.Forms.Label()
        Me.cbAVTISO15765 = New System.Windows.Forms.CheckBox()
        Me.btnAVTISO15765Warning = New System.Windows.Forms.Button()
        Me.scRcvOperation = New System.Windows.Forms.SplitContainer()
        Me.tlpCANRcvOperations = New System.Windows.Forms.TableLayoutPanel()
        Me.lblReceiveID = New System.Windows.Forms.Label()
        Me.tbRcvID = New System.Windows.Forms.TextBox()
        Me.cbRcvExpectMF = New System.Windows.Forms.CheckBox()
        Me.tlpLINOperations = New System.Windows.Forms.TableLayoutPanel()
        Me.lblLINMaster = New System.Windows.Forms.Label()
        Me.gbCOMControls = New System.Windows.Forms.GroupBox()
        Me.cmsDisplayCOMMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.gbCOMMsg.SuspendLayout()
        Me.pCOMMsg.SuspendLayout()
        Me.tlpCOMMsg.SuspendLayout()
        Me.gbDisplayCOM.SuspendLayout()
        CType(Me.DisplayCOMSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DisplayCOMSpread_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scRcvOperation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scRcvOperation.Panel1.SuspendLayout()
        Me.scRcvOperation.Panel2.SuspendLayout()
        Me.scRcvOperation.SuspendLayout()
        Me.tlpCANRcvOperations.SuspendLayout()
        Me.tlpLINOperations.SuspendLayout()
        Me.gbCOMControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSend
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.btnSend, 2)
        Me.btnSend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSend.Location = New System.Drawing.Point(529, 59)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(194, 22)
        Me.btnSend.TabIndex = 8
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'gbCOMMsg
        '
        Me.gbCOMMsg.BackColor = System.Drawing.Color.Transparent
        Me.gbCOMMsg.Controls.Add(Me.pCOMMsg)
        Me.gbCOMMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbCOMMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbCOMMsg.Location = New System.Drawing.Point(3, 16)
        Me.gbCOMMsg.Name = "gbCOMMsg"
        Me.gbCOMMsg.Size = New System.Drawing.Size(732, 682)
        Me.gbCOMMsg.TabIndex = 13
        Me.gbCOMMsg.TabStop = False
        Me.gbCOMMsg.Text = "CAN/LIN Message"
        '
        'pCOMMsg
        '
        Me.pCOMMsg.Controls.Add(Me.tlpCOMMsg)
        Me.pCOMMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pCOMMsg.Location = New System.Drawing.Point(3, 16)
        Me.pCOMMsg.Name = "pCOMMsg"
        Me.pCOMMsg.Size = New System.Drawing.Size(726, 663)
        Me.pCOMMsg.TabIndex = 18
        '
        'tlpCOMMsg
        '
        Me.tlpCOMMsg.ColumnCount = 6
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpCOMMsg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpCOMMsg.Controls.Add(Me.cbFloatReverseByteOrder, 5, 8)
        Me.tlpCOMMsg.Controls.Add(Me.btnToFloat, 4, 8)
        Me.tlpCOMMsg.Controls.Add(Me.btnClear, 5, 10)
        Me.tlpCOMMsg.Controls.Add(Me.cbCANFD, 4, 0)
        Me.tlpCOMMsg.Controls.Add(Me.lblSendId, 0, 3)
        Me.tlpCOMMsg.Controls.Add(Me.lblReceiveMessage, 1, 5)
        Me.tlpCOMMsg.Controls.Add(Me.tbRcvMessage, 1, 6)
        Me.tlpCOMMsg.Controls.Add(Me.tbSendID, 0, 4)
        Me.tlpCOMMsg.Controls.Add(Me.lblSendMessage, 1, 3)
        Me.tlpCOMMsg.Controls.Add(Me.tbSendMessage, 1, 4)
        Me.tlpCOMMsg.Controls.Add(Me.btnSend, 4, 2)
        Me.tlpCOMMsg.Controls.Add(Me.btnInitializeGARVIDEX, 4, 1)
        Me.tlpCOMMsg.Controls.Add(Me.lblDiagnosticMsg, 0, 1)
        Me.tlpCOMMsg.Controls.Add(Me.cbDiagnosticCOMMsg, 0, 2)
        Me.tlpCOMMsg.Controls.Add(Me.tbFloatNumber, 4, 9)
        Me.tlpCOMMsg.Controls.Add(Me.cbCOMPortName, 1, 0)
        Me.tlpCOMMsg.Controls.Add(Me.gbDisplayCOM, 0, 12)
        Me.tlpCOMMsg.Controls.Add(Me.btnConvertASCII, 4, 10)
        Me.tlpCOMMsg.Controls.Add(Me.tbByteOffset, 5, 7)
        Me.tlpCOMMsg.Controls.Add(Me.lblByteOffset, 4, 7)
        Me.tlpCOMMsg.Controls.Add(Me.cbRemoveCRLF, 4, 6)
        Me.tlpCOMMsg.Controls.Add(Me.BtnRemove, 5, 4)
        Me.tlpCOMMsg.Controls.Add(Me.BtnAdd, 4, 4)
        Me.tlpCOMMsg.Controls.Add(Me.cbHigh_NormalSpeed, 5, 0)
        Me.tlpCOMMsg.Controls.Add(Me.lblPortName, 0, 0)
        Me.tlpCOMMsg.Controls.Add(Me.cbXmitObjectNumber, 3, 0)
        Me.tlpCOMMsg.Controls.Add(Me.lblObjectNumber, 2, 0)
        Me.tlpCOMMsg.Controls.Add(Me.tbXmitFlowPacket, 1, 11)
        Me.tlpCOMMsg.Controls.Add(Me.lblXmitFlowControlPacket, 1, 10)
        Me.tlpCOMMsg.Controls.Add(Me.cbAVTISO15765, 4, 3)
        Me.tlpCOMMsg.Controls.Add(Me.btnAVTISO15765Warning, 5, 3)
        Me.tlpCOMMsg.Controls.Add(Me.scRcvOperation, 0, 5)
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
        Me.tlpCOMMsg.Size = New System.Drawing.Size(726, 663)
        Me.tlpCOMMsg.TabIndex = 17
        '
        'cbFloatReverseByteOrder
        '
        Me.cbFloatReverseByteOrder.AutoSize = True
        Me.cbFloatReverseByteOrder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbFloatReverseByteOrder.Location = New System.Drawing.Point(629, 227)
        Me.cbFloatReverseByteOrder.Name = "cbFloatReverseByteOrder"
        Me.cbFloatReverseByteOrder.Size = New System.Drawing.Size(94, 22)
        Me.cbFloatReverseByteOrder.TabIndex = 1
        Me.cbFloatReverseByteOrder.Text = "RevByteOrder"
        Me.cbFloatReverseByteOrder.UseVisualStyleBackColor = True
        '
        'btnToFloat
        '
        Me.btnToFloat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnToFloat.Location = New System.Drawing.Point(529, 227)
        Me.btnToFloat.Name = "btnToFloat"
        Me.btnToFloat.Size = New System.Drawing.Size(94, 22)
        Me.btnToFloat.TabIndex = 14
        Me.btnToFloat.Text = "to Float"
        Me.btnToFloat.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnClear.Location = New System.Drawing.Point(629, 283)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(94, 22)
        Me.btnClear.TabIndex = 33
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'cbCANFD
        '
        Me.cbCANFD.AutoSize = True
        Me.cbCANFD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbCANFD.Location = New System.Drawing.Point(529, 3)
        Me.cbCANFD.Name = "cbCANFD"
        Me.cbCANFD.Size = New System.Drawing.Size(94, 22)
        Me.cbCANFD.TabIndex = 6
        Me.cbCANFD.Text = "CANFD (EDL)"
        Me.cbCANFD.UseVisualStyleBackColor = True
        Me.cbCANFD.Visible = False
        '
        'lblSendId
        '
        Me.lblSendId.AutoSize = True
        Me.lblSendId.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSendId.Location = New System.Drawing.Point(3, 84)
        Me.lblSendId.Name = "lblSendId"
        Me.lblSendId.Size = New System.Drawing.Size(94, 28)
        Me.lblSendId.TabIndex = 3
        Me.lblSendId.Text = "ID"
        Me.lblSendId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReceiveMessage
        '
        Me.lblReceiveMessage.AutoSize = True
        Me.tlpCOMMsg.SetColumnSpan(Me.lblReceiveMessage, 3)
        Me.lblReceiveMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblReceiveMessage.Location = New System.Drawing.Point(103, 140)
        Me.lblReceiveMessage.Name = "lblReceiveMessage"
        Me.lblReceiveMessage.Size = New System.Drawing.Size(420, 28)
        Me.lblReceiveMessage.TabIndex = 5
        Me.lblReceiveMessage.Text = "Receive Message"
        Me.lblReceiveMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbRcvMessage
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.tbRcvMessage, 3)
        Me.tbRcvMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbRcvMessage.Location = New System.Drawing.Point(103, 171)
        Me.tbRcvMessage.Multiline = True
        Me.tbRcvMessage.Name = "tbRcvMessage"
        Me.tlpCOMMsg.SetRowSpan(Me.tbRcvMessage, 4)
        Me.tbRcvMessage.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbRcvMessage.Size = New System.Drawing.Size(420, 106)
        Me.tbRcvMessage.TabIndex = 5
        '
        'tbSendID
        '
        Me.tbSendID.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbSendID.Location = New System.Drawing.Point(3, 115)
        Me.tbSendID.Name = "tbSendID"
        Me.tbSendID.Size = New System.Drawing.Size(94, 20)
        Me.tbSendID.TabIndex = 2
        '
        'lblSendMessage
        '
        Me.lblSendMessage.AutoSize = True
        Me.tlpCOMMsg.SetColumnSpan(Me.lblSendMessage, 3)
        Me.lblSendMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSendMessage.Location = New System.Drawing.Point(103, 84)
        Me.lblSendMessage.Name = "lblSendMessage"
        Me.lblSendMessage.Size = New System.Drawing.Size(420, 28)
        Me.lblSendMessage.TabIndex = 1
        Me.lblSendMessage.Text = "Send Message (Format Hex: 00 11 22 33 ...)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ctrl+Click to Edit in TextEditor"
        Me.lblSendMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbSendMessage
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.tbSendMessage, 3)
        Me.tbSendMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbSendMessage.Location = New System.Drawing.Point(103, 115)
        Me.tbSendMessage.Name = "tbSendMessage"
        Me.tbSendMessage.Size = New System.Drawing.Size(420, 20)
        Me.tbSendMessage.TabIndex = 3
        '
        'btnInitializeGARVIDEX
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.btnInitializeGARVIDEX, 2)
        Me.btnInitializeGARVIDEX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInitializeGARVIDEX.Enabled = False
        Me.btnInitializeGARVIDEX.Location = New System.Drawing.Point(529, 31)
        Me.btnInitializeGARVIDEX.Name = "btnInitializeGARVIDEX"
        Me.btnInitializeGARVIDEX.Size = New System.Drawing.Size(194, 22)
        Me.btnInitializeGARVIDEX.TabIndex = 7
        Me.btnInitializeGARVIDEX.Text = "InitializeGARVIDEX"
        Me.btnInitializeGARVIDEX.UseVisualStyleBackColor = True
        Me.btnInitializeGARVIDEX.Visible = False
        '
        'lblDiagnosticMsg
        '
        Me.lblDiagnosticMsg.AutoSize = True
        Me.tlpCOMMsg.SetColumnSpan(Me.lblDiagnosticMsg, 4)
        Me.lblDiagnosticMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDiagnosticMsg.Location = New System.Drawing.Point(3, 28)
        Me.lblDiagnosticMsg.Name = "lblDiagnosticMsg"
        Me.lblDiagnosticMsg.Size = New System.Drawing.Size(520, 28)
        Me.lblDiagnosticMsg.TabIndex = 9
        Me.lblDiagnosticMsg.Text = "Diagnostic Message" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Type Description for New ID and Send Message Content)"
        Me.lblDiagnosticMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbDiagnosticCOMMsg
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.cbDiagnosticCOMMsg, 4)
        Me.cbDiagnosticCOMMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbDiagnosticCOMMsg.FormattingEnabled = True
        Me.cbDiagnosticCOMMsg.Location = New System.Drawing.Point(3, 59)
        Me.cbDiagnosticCOMMsg.Name = "cbDiagnosticCOMMsg"
        Me.cbDiagnosticCOMMsg.Size = New System.Drawing.Size(520, 21)
        Me.cbDiagnosticCOMMsg.TabIndex = 1
        '
        'tbFloatNumber
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.tbFloatNumber, 2)
        Me.tbFloatNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbFloatNumber.Location = New System.Drawing.Point(529, 255)
        Me.tbFloatNumber.Name = "tbFloatNumber"
        Me.tbFloatNumber.Size = New System.Drawing.Size(194, 20)
        Me.tbFloatNumber.TabIndex = 15
        '
        'cbCOMPortName
        '
        Me.cbCOMPortName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbCOMPortName.FormattingEnabled = True
        Me.cbCOMPortName.Location = New System.Drawing.Point(103, 3)
        Me.cbCOMPortName.Name = "cbCOMPortName"
        Me.cbCOMPortName.Size = New System.Drawing.Size(340, 21)
        Me.cbCOMPortName.TabIndex = 0
        '
        'gbDisplayCOM
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.gbDisplayCOM, 6)
        Me.gbDisplayCOM.Controls.Add(Me.cbLogToFolder)
        Me.gbDisplayCOM.Controls.Add(Me.cbClear)
        Me.gbDisplayCOM.Controls.Add(Me.DisplayCOMSpread)
        Me.gbDisplayCOM.Controls.Add(Me.cbDisplayCOMEnabled)
        Me.gbDisplayCOM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbDisplayCOM.Location = New System.Drawing.Point(3, 339)
        Me.gbDisplayCOM.Name = "gbDisplayCOM"
        Me.gbDisplayCOM.Size = New System.Drawing.Size(720, 321)
        Me.gbDisplayCOM.TabIndex = 25
        Me.gbDisplayCOM.TabStop = False
        Me.gbDisplayCOM.Text = "Display CAN/LIN COM"
        '
        'cbLogToFolder
        '
        Me.cbLogToFolder.AutoSize = True
        Me.cbLogToFolder.Location = New System.Drawing.Point(148, -1)
        Me.cbLogToFolder.Name = "cbLogToFolder"
        Me.cbLogToFolder.Size = New System.Drawing.Size(88, 17)
        Me.cbLogToFolder.TabIndex = 27
        Me.cbLogToFolder.Text = "Log to Folder"
        Me.cbLogToFolder.UseVisualStyleBackColor = True
        '
        'cbClear
        '
        Me.cbClear.AutoSize = True
        Me.cbClear.Location = New System.Drawing.Point(272, -1)
        Me.cbClear.Name = "cbClear"
        Me.cbClear.Size = New System.Drawing.Size(50, 17)
        Me.cbClear.TabIndex = 26
        Me.cbClear.Text = "Clear"
        Me.cbClear.UseVisualStyleBackColor = True
        '
        'DisplayCOMSpread
        '
        Me.DisplayCOMSpread.AccessibleDescription = "StatusMasterSpread, Sheet1, Row 0, Column 0, "
        Me.DisplayCOMSpread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DisplayCOMSpread.FocusRenderer = DefaultFocusIndicatorRenderer1
        Me.DisplayCOMSpread.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        '
        '
        Me.DisplayCOMSpread.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.DisplayCOMSpread.HorizontalScrollBar.Name = ""
        Me.DisplayCOMSpread.HorizontalScrollBar.Renderer = DefaultScrollBarRenderer19
        Me.DisplayCOMSpread.HorizontalScrollBar.TabIndex = 0
        Me.DisplayCOMSpread.Location = New System.Drawing.Point(3, 16)
        Me.DisplayCOMSpread.Name = "DisplayCOMSpread"
        Me.DisplayCOMSpread.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
        Me.DisplayCOMSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.DisplayCOMSpread_Sheet1})
        Me.DisplayCOMSpread.Size = New System.Drawing.Size(714, 302)
        Me.DisplayCOMSpread.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Classic
        Me.DisplayCOMSpread.TabIndex = 23
        Me.DisplayCOMSpread.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating
        '
        '
        '
        Me.DisplayCOMSpread.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.DisplayCOMSpread.VerticalScrollBar.Name = ""
        Me.DisplayCOMSpread.VerticalScrollBar.Renderer = DefaultScrollBarRenderer20
        Me.DisplayCOMSpread.VerticalScrollBar.TabIndex = 3
        Me.DisplayCOMSpread.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.DisplayCOMSpread.VisualStyles = FarPoint.Win.VisualStyles.Off
        '
        'DisplayCOMSpread_Sheet1
        '
        Me.DisplayCOMSpread_Sheet1.Reset()
        Me.DisplayCOMSpread_Sheet1.SheetName = "Sheet1"
        Me.DisplayCOMSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.DisplayCOMSpread_Sheet1.RowCount = 2000
        Me.DisplayCOMSpread_Sheet1.ActiveSkin = FarPoint.Win.Spread.DefaultSkins.Classic
        Me.DisplayCOMSpread_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DisplayCOMSpread_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DisplayCOMSpread_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DisplayCOMSpread_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DisplayCOMSpread_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DisplayCOMSpread_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.[Auto]
        Me.DisplayCOMSpread_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.DisplayCOMSpread_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.DisplayCOMSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'cbDisplayCOMEnabled
        '
        Me.cbDisplayCOMEnabled.AutoSize = True
        Me.cbDisplayCOMEnabled.Location = New System.Drawing.Point(349, 0)
        Me.cbDisplayCOMEnabled.Name = "cbDisplayCOMEnabled"
        Me.cbDisplayCOMEnabled.Size = New System.Drawing.Size(65, 17)
        Me.cbDisplayCOMEnabled.TabIndex = 24
        Me.cbDisplayCOMEnabled.Text = "Enabled"
        Me.cbDisplayCOMEnabled.UseVisualStyleBackColor = True
        '
        'btnConvertASCII
        '
        Me.btnConvertASCII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnConvertASCII.Location = New System.Drawing.Point(529, 283)
        Me.btnConvertASCII.Name = "btnConvertASCII"
        Me.btnConvertASCII.Size = New System.Drawing.Size(94, 22)
        Me.btnConvertASCII.TabIndex = 16
        Me.btnConvertASCII.Text = "to ASCII"
        Me.btnConvertASCII.UseVisualStyleBackColor = True
        '
        'tbByteOffset
        '
        Me.tbByteOffset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbByteOffset.Location = New System.Drawing.Point(629, 199)
        Me.tbByteOffset.Name = "tbByteOffset"
        Me.tbByteOffset.Size = New System.Drawing.Size(94, 20)
        Me.tbByteOffset.TabIndex = 31
        '
        'lblByteOffset
        '
        Me.lblByteOffset.AutoSize = True
        Me.lblByteOffset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblByteOffset.Location = New System.Drawing.Point(529, 196)
        Me.lblByteOffset.Name = "lblByteOffset"
        Me.lblByteOffset.Size = New System.Drawing.Size(94, 28)
        Me.lblByteOffset.TabIndex = 32
        Me.lblByteOffset.Text = "Byte Offset:"
        Me.lblByteOffset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbRemoveCRLF
        '
        Me.cbRemoveCRLF.AutoSize = True
        Me.cbRemoveCRLF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbRemoveCRLF.Location = New System.Drawing.Point(529, 171)
        Me.cbRemoveCRLF.Name = "cbRemoveCRLF"
        Me.cbRemoveCRLF.Size = New System.Drawing.Size(94, 22)
        Me.cbRemoveCRLF.TabIndex = 34
        Me.cbRemoveCRLF.Text = "RemoveCRLF"
        Me.cbRemoveCRLF.UseVisualStyleBackColor = True
        '
        'BtnRemove
        '
        Me.BtnRemove.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnRemove.Location = New System.Drawing.Point(629, 115)
        Me.BtnRemove.Name = "BtnRemove"
        Me.BtnRemove.Size = New System.Drawing.Size(94, 22)
        Me.BtnRemove.TabIndex = 11
        Me.BtnRemove.Text = "Remove"
        Me.BtnRemove.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnAdd.Location = New System.Drawing.Point(529, 115)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(94, 22)
        Me.BtnAdd.TabIndex = 10
        Me.BtnAdd.Text = "Add/Replace"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'cbHigh_NormalSpeed
        '
        Me.cbHigh_NormalSpeed.AutoSize = True
        Me.cbHigh_NormalSpeed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbHigh_NormalSpeed.Location = New System.Drawing.Point(629, 3)
        Me.cbHigh_NormalSpeed.Name = "cbHigh_NormalSpeed"
        Me.cbHigh_NormalSpeed.Size = New System.Drawing.Size(94, 22)
        Me.cbHigh_NormalSpeed.TabIndex = 35
        Me.cbHigh_NormalSpeed.Text = "Normal (BRS)"
        Me.cbHigh_NormalSpeed.UseVisualStyleBackColor = True
        Me.cbHigh_NormalSpeed.Visible = False
        '
        'lblPortName
        '
        Me.lblPortName.AutoSize = True
        Me.lblPortName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPortName.Location = New System.Drawing.Point(3, 0)
        Me.lblPortName.Name = "lblPortName"
        Me.lblPortName.Size = New System.Drawing.Size(94, 28)
        Me.lblPortName.TabIndex = 22
        Me.lblPortName.Text = "Port Name"
        Me.lblPortName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbXmitObjectNumber
        '
        Me.cbXmitObjectNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbXmitObjectNumber.FormattingEnabled = True
        Me.cbXmitObjectNumber.Location = New System.Drawing.Point(489, 3)
        Me.cbXmitObjectNumber.Name = "cbXmitObjectNumber"
        Me.cbXmitObjectNumber.Size = New System.Drawing.Size(34, 21)
        Me.cbXmitObjectNumber.TabIndex = 36
        '
        'lblObjectNumber
        '
        Me.lblObjectNumber.AutoSize = True
        Me.lblObjectNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblObjectNumber.Location = New System.Drawing.Point(449, 0)
        Me.lblObjectNumber.Name = "lblObjectNumber"
        Me.lblObjectNumber.Size = New System.Drawing.Size(34, 28)
        Me.lblObjectNumber.TabIndex = 37
        Me.lblObjectNumber.Text = "Obj#"
        Me.lblObjectNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbXmitFlowPacket
        '
        Me.tlpCOMMsg.SetColumnSpan(Me.tbXmitFlowPacket, 2)
        Me.tbXmitFlowPacket.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbXmitFlowPacket.Location = New System.Drawing.Point(103, 311)
        Me.tbXmitFlowPacket.Name = "tbXmitFlowPacket"
        Me.tbXmitFlowPacket.Size = New System.Drawing.Size(380, 20)
        Me.tbXmitFlowPacket.TabIndex = 39
        '
        'lblXmitFlowControlPacket
        '
        Me.lblXmitFlowControlPacket.AutoSize = True
        Me.tlpCOMMsg.SetColumnSpan(Me.lblXmitFlowControlPacket, 2)
        Me.lblXmitFlowControlPacket.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblXmitFlowControlPacket.Location = New System.Drawing.Point(103, 280)
        Me.lblXmitFlowControlPacket.Name = "lblXmitFlowControlPacket"
        Me.lblXmitFlowControlPacket.Size = New System.Drawing.Size(380, 28)
        Me.lblXmitFlowControlPacket.TabIndex = 40
        Me.lblXmitFlowControlPacket.Text = "Flow Control Packet  (Format Hex: 30 00 0A ...)"
        Me.lblXmitFlowControlPacket.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbAVTISO15765
        '
        Me.cbAVTISO15765.AutoSize = True
        Me.cbAVTISO15765.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbAVTISO15765.Location = New System.Drawing.Point(529, 87)
        Me.cbAVTISO15765.Name = "cbAVTISO15765"
        Me.cbAVTISO15765.Size = New System.Drawing.Size(94, 22)
        Me.cbAVTISO15765.TabIndex = 42
        Me.cbAVTISO15765.Text = "GARVIDEX 15765"
        Me.cbAVTISO15765.UseVisualStyleBackColor = True
        '
        'btnAVTISO15765Warning
        '
        Me.btnAVTISO15765Warning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAVTISO15765Warning.Location = New System.Drawing.Point(629, 87)
        Me.btnAVTISO15765Warning.Name = "btnAVTISO15765Warning"
        Me.btnAVTISO15765Warning.Size = New System.Drawing.Size(94, 22)
        Me.btnAVTISO15765Warning.TabIndex = 43
        Me.btnAVTISO15765Warning.Text = "Warning"
        Me.btnAVTISO15765Warning.UseVisualStyleBackColor = True
        '
        'scRcvOperation
        '
        Me.scRcvOperation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scRcvOperation.Location = New System.Drawing.Point(3, 143)
        Me.scRcvOperation.Name = "scRcvOperation"
        Me.scRcvOperation.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scRcvOperation.Panel1
        '
        Me.scRcvOperation.Panel1.Controls.Add(Me.tlpCANRcvOperations)
        '
        'scRcvOperation.Panel2
        '
        Me.scRcvOperation.Panel2.Controls.Add(Me.tlpLINOperations)
        Me.tlpCOMMsg.SetRowSpan(Me.scRcvOperation, 5)
        Me.scRcvOperation.Size = New System.Drawing.Size(94, 134)
        Me.scRcvOperation.SplitterDistance = 75
        Me.scRcvOperation.TabIndex = 44
        '
        'tlpCANRcvOperations
        '
        Me.tlpCANRcvOperations.ColumnCount = 1
        Me.tlpCANRcvOperations.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCANRcvOperations.Controls.Add(Me.lblReceiveID, 0, 0)
        Me.tlpCANRcvOperations.Controls.Add(Me.tbRcvID, 0, 1)
        Me.tlpCANRcvOperations.Controls.Add(Me.cbRcvExpectMF, 0, 2)
        Me.tlpCANRcvOperations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCANRcvOperations.Location = New System.Drawing.Point(0, 0)
        Me.tlpCANRcvOperations.Name = "tlpCANRcvOperations"
        Me.tlpCANRcvOperations.RowCount = 4
        Me.tlpCANRcvOperations.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCANRcvOperations.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCANRcvOperations.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpCANRcvOperations.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.tlpCANRcvOperations.Size = New System.Drawing.Size(94, 75)
        Me.tlpCANRcvOperations.TabIndex = 0
        '
        'lblReceiveID
        '
        Me.lblReceiveID.AutoSize = True
        Me.lblReceiveID.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblReceiveID.Location = New System.Drawing.Point(3, 0)
        Me.lblReceiveID.Name = "lblReceiveID"
        Me.lblReceiveID.Size = New System.Drawing.Size(88, 28)
        Me.lblReceiveID.TabIndex = 7
        Me.lblReceiveID.Text = "ID"
        Me.lblReceiveID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbRcvID
        '
        Me.tbRcvID.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbRcvID.Location = New System.Drawing.Point(3, 31)
        Me.tbRcvID.Name = "tbRcvID"
        Me.tbRcvID.Size = New System.Drawing.Size(88, 20)
        Me.tbRcvID.TabIndex = 4
        '
        'cbRcvExpectMF
        '
        Me.cbRcvExpectMF.AutoSize = True
        Me.cbRcvExpectMF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbRcvExpectMF.Location = New System.Drawing.Point(3, 59)
        Me.cbRcvExpectMF.Name = "cbRcvExpectMF"
        Me.cbRcvExpectMF.Size = New System.Drawing.Size(88, 22)
        Me.cbRcvExpectMF.TabIndex = 8
        Me.cbRcvExpectMF.Text = "Expect MF"
        Me.cbRcvExpectMF.UseVisualStyleBackColor = True
        '
        'tlpLINOperations
        '
        Me.tlpLINOperations.ColumnCount = 1
        Me.tlpLINOperations.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLINOperations.Controls.Add(Me.lblLINMaster, 0, 0)
        Me.tlpLINOperations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLINOperations.Location = New System.Drawing.Point(0, 0)
        Me.tlpLINOperations.Name = "tlpLINOperations"
        Me.tlpLINOperations.RowCount = 2
        Me.tlpLINOperations.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpLINOperations.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpLINOperations.Size = New System.Drawing.Size(94, 55)
        Me.tlpLINOperations.TabIndex = 0
        '
        'lblLINMaster
        '
        Me.lblLINMaster.AutoSize = True
        Me.lblLINMaster.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLINMaster.Location = New System.Drawing.Point(3, 0)
        Me.lblLINMaster.Name = "lblLINMaster"
        Me.lblLINMaster.Size = New System.Drawing.Size(88, 28)
        Me.lblLINMaster.TabIndex = 0
        Me.lblLINMaster.Text = "(Master Only)"
        Me.lblLINMaster.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gbCOMControls
        '
        Me.gbCOMControls.BackColor = System.Drawing.Color.Transparent
        Me.gbCOMControls.Controls.Add(Me.gbCOMMsg)
        Me.gbCOMControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbCOMControls.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbCOMControls.Location = New System.Drawing.Point(0, 0)
        Me.gbCOMControls.Name = "gbCOMControls"
        Me.gbCOMControls.Size = New System.Drawing.Size(738, 701)
        Me.gbCOMControls.TabIndex = 17
        Me.gbCOMControls.TabStop = False
        Me.gbCOMControls.Text = "CAN/LIN Controls"
        '
        'cmsDisplayCOMMenu
        '
        Me.cmsDisplayCOMMenu.BackColor = System.Drawing.SystemColors.Control
        Me.cmsDisplayCOMMenu.Name = "cmsDisplayCOM"
        Me.cmsDisplayCOMMenu.Size = New System.Drawing.Size(61, 4)
        '
        'COMAVTControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.gbCOMControls)
        Me.Name = "COMAVTControl"
        Me.Size = New System.Drawing.Size(738, 701)
        Me.gbCOMMsg.ResumeLayout(False)
        Me.pCOMMsg.ResumeLayout(False)
        Me.tlpCOMMsg.ResumeLayout(False)
        Me.tlpCOMMsg.PerformLayout()
        Me.gbDisplayCOM.ResumeLayout(False)
        Me.gbDisplayCOM.PerformLayout()
        CType(Me.DisplayCOMSpread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DisplayCOMSpread_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scRcvOperation.Panel1.ResumeLayout(False)
        Me.scRcvOperation.Panel2.ResumeLayout(False)
        CType(Me.scRcvOperation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scRcvOperation.ResumeLayout(False)
        Me.tlpCANRcvOperations.ResumeLayout(False)
        Me.tlpCANRcvOperations.PerformLayout()
        Me.tlpLINOperations.ResumeLayout(False)
        Me.tlpLINOperations.PerformLayout()
        Me.gbCOMControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
