<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbConfig = New System.Windows.Forms.GroupBox()
        Me.scConfig = New System.Windows.Forms.SplitContainer()
        Me.tblConfig = New System.Windows.Forms.TableLayoutPanel()
        Me.lblAction = New System.Windows.Forms.Label()
        Me.lblTestParametersDescription = New System.Windows.Forms.Label()
        Me.lblSetDefaultFormSettings = New System.Windows.Forms.Label()
        Me.btnSetDefaultFormSettings = New System.Windows.Forms.Button()
        Me.lblDeleteAVTCMDLogs = New System.Windows.Forms.Label()
        Me.btnDeleteAVTCMDLogfiles = New System.Windows.Forms.Button()
        Me.gbConfig.SuspendLayout()
        CType(Me.scConfig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scConfig.Panel1.SuspendLayout()
        Me.scConfig.SuspendLayout()
        Me.tblConfig.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbConfig
        '
        Me.gbConfig.BackColor = System.Drawing.Color.Transparent
        Me.gbConfig.Controls.Add(Me.scConfig)
        Me.gbConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbConfig.Location = New System.Drawing.Point(0, 0)
        Me.gbConfig.Name = "gbConfig"
        Me.gbConfig.Size = New System.Drawing.Size(640, 296)
        Me.gbConfig.TabIndex = 6
        Me.gbConfig.TabStop = False
        Me.gbConfig.Text = "Configuration"
        '
        'scConfig
        '
        Me.scConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scConfig.IsSplitterFixed = True
        Me.scConfig.Location = New System.Drawing.Point(3, 16)
        Me.scConfig.Name = "scConfig"
        '
        'scConfig.Panel1
        '
        Me.scConfig.Panel1.Controls.Add(Me.tblConfig)
        Me.scConfig.Size = New System.Drawing.Size(634, 277)
        Me.scConfig.SplitterDistance = 250
        Me.scConfig.TabIndex = 10
        '
        'tblConfig
        '
        Me.tblConfig.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.tblConfig.ColumnCount = 2
        Me.tblConfig.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblConfig.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 122.0!))
        Me.tblConfig.Controls.Add(Me.btnDeleteAVTCMDLogfiles, 1, 2)
        Me.tblConfig.Controls.Add(Me.lblDeleteAVTCMDLogs, 0, 2)
        Me.tblConfig.Controls.Add(Me.lblAction, 1, 0)
        Me.tblConfig.Controls.Add(Me.lblTestParametersDescription, 0, 0)
        Me.tblConfig.Controls.Add(Me.lblSetDefaultFormSettings, 0, 1)
        Me.tblConfig.Controls.Add(Me.btnSetDefaultFormSettings, 1, 1)
        Me.tblConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblConfig.Location = New System.Drawing.Point(0, 0)
        Me.tblConfig.Name = "tblConfig"
        Me.tblConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tblConfig.RowCount = 10
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tblConfig.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.tblConfig.Size = New System.Drawing.Size(250, 277)
        Me.tblConfig.TabIndex = 9
        '
        'lblAction
        '
        Me.lblAction.AutoSize = True
        Me.lblAction.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblAction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAction.Location = New System.Drawing.Point(129, 2)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(116, 28)
        Me.lblAction.TabIndex = 54
        Me.lblAction.Text = "Action"
        Me.lblAction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTestParametersDescription
        '
        Me.lblTestParametersDescription.AutoSize = True
        Me.lblTestParametersDescription.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblTestParametersDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTestParametersDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTestParametersDescription.Location = New System.Drawing.Point(5, 2)
        Me.lblTestParametersDescription.Name = "lblTestParametersDescription"
        Me.lblTestParametersDescription.Size = New System.Drawing.Size(116, 28)
        Me.lblTestParametersDescription.TabIndex = 53
        Me.lblTestParametersDescription.Text = "Description"
        Me.lblTestParametersDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSetDefaultFormSettings
        '
        Me.lblSetDefaultFormSettings.AutoSize = True
        Me.lblSetDefaultFormSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSetDefaultFormSettings.Location = New System.Drawing.Point(5, 32)
        Me.lblSetDefaultFormSettings.Name = "lblSetDefaultFormSettings"
        Me.lblSetDefaultFormSettings.Size = New System.Drawing.Size(116, 28)
        Me.lblSetDefaultFormSettings.TabIndex = 137
        Me.lblSetDefaultFormSettings.Text = "Set Default Form Settings"
        Me.lblSetDefaultFormSettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSetDefaultFormSettings
        '
        Me.btnSetDefaultFormSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSetDefaultFormSettings.Location = New System.Drawing.Point(129, 35)
        Me.btnSetDefaultFormSettings.Name = "btnSetDefaultFormSettings"
        Me.btnSetDefaultFormSettings.Size = New System.Drawing.Size(116, 22)
        Me.btnSetDefaultFormSettings.TabIndex = 138
        Me.btnSetDefaultFormSettings.Text = "Set Defaults"
        Me.btnSetDefaultFormSettings.UseVisualStyleBackColor = True
        '
        'lblDeleteAVTCMDLogs
        '
        Me.lblDeleteAVTCMDLogs.AutoSize = True
        Me.lblDeleteAVTCMDLogs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDeleteAVTCMDLogs.Location = New System.Drawing.Point(5, 62)
        Me.lblDeleteAVTCMDLogs.Name = "lblDeleteAVTCMDLogs"
        Me.lblDeleteAVTCMDLogs.Size = New System.Drawing.Size(116, 28)
        Me.lblDeleteAVTCMDLogs.TabIndex = 139
        Me.lblDeleteAVTCMDLogs.Text = "Delete GARVIDEX CMD Log Files"
        Me.lblDeleteAVTCMDLogs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDeleteAVTCMDLogfiles
        '
        Me.btnDeleteAVTCMDLogfiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnDeleteAVTCMDLogfiles.Location = New System.Drawing.Point(129, 65)
        Me.btnDeleteAVTCMDLogfiles.Name = "btnDeleteAVTCMDLogfiles"
        Me.btnDeleteAVTCMDLogfiles.Size = New System.Drawing.Size(116, 22)
        Me.btnDeleteAVTCMDLogfiles.TabIndex = 140
        Me.btnDeleteAVTCMDLogfiles.Text = "Delete ALL Files"
        Me.btnDeleteAVTCMDLogfiles.UseVisualStyleBackColor = True
        '
        'ConfigControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbConfig)
        Me.Name = "ConfigControl"
        Me.Size = New System.Drawing.Size(640, 296)
        Me.gbConfig.ResumeLayout(False)
        Me.scConfig.Panel1.ResumeLayout(False)
        CType(Me.scConfig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scConfig.ResumeLayout(False)
        Me.tblConfig.ResumeLayout(False)
        Me.tblConfig.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbConfig As System.Windows.Forms.GroupBox
    Friend WithEvents tblConfig As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblTestParametersDescription As System.Windows.Forms.Label
    Friend WithEvents lblSetDefaultFormSettings As System.Windows.Forms.Label
    Friend WithEvents btnSetDefaultFormSettings As System.Windows.Forms.Button
    Friend WithEvents scConfig As System.Windows.Forms.SplitContainer
    Friend WithEvents lblAction As Label
    Friend WithEvents btnDeleteAVTCMDLogfiles As Button
    Friend WithEvents lblDeleteAVTCMDLogs As Label
End Class
