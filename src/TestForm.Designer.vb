<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.msTestForm = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpreadSheetExample = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tcTestForm = New System.Windows.Forms.TabControl()
        Me.tpGARVIDEX = New System.Windows.Forms.TabPage()
        Me.tpCOM = New System.Windows.Forms.TabPage()
        Me.tpConfig = New System.Windows.Forms.TabPage()
        Me.tpApplicationLog = New System.Windows.Forms.TabPage()
        Me.tmrTestForm = New System.Windows.Forms.Timer(Me.components)
        Me.msTestForm.SuspendLayout()
        Me.tcTestForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'msTestForm
        '
        Me.msTestForm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuHelp})
        Me.msTestForm.Location = New System.Drawing.Point(0, 0)
        Me.msTestForm.Name = "msTestForm"
        Me.msTestForm.Size = New System.Drawing.Size(1270, 24)
        Me.msTestForm.TabIndex = 0
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSpreadSheetExample, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuSpreadSheetExample
        '
        Me.mnuSpreadSheetExample.Name = "mnuSpreadSheetExample"
        Me.mnuSpreadSheetExample.Text = "&SpreadSheet Input Example..."
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "E&xit"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Text = "&About..."
        '
        'tcTestForm
        '
        Me.tcTestForm.Controls.Add(Me.tpGARVIDEX)
        Me.tcTestForm.Controls.Add(Me.tpCOM)
        Me.tcTestForm.Controls.Add(Me.tpConfig)
        Me.tcTestForm.Controls.Add(Me.tpApplicationLog)
        Me.tcTestForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcTestForm.Location = New System.Drawing.Point(0, 24)
        Me.tcTestForm.Name = "tcTestForm"
        Me.tcTestForm.SelectedIndex = 0
        Me.tcTestForm.Size = New System.Drawing.Size(1270, 966)
        Me.tcTestForm.TabIndex = 1
        '
        'tpGARVIDEX
        '
        Me.tpGARVIDEX.AutoScroll = True
        Me.tpGARVIDEX.Name = "tpGARVIDEX"
        Me.tpGARVIDEX.Text = "GARVIDEX"
        '
        'tpCOM
        '
        Me.tpCOM.AutoScroll = True
        Me.tpCOM.Name = "tpCOM"
        Me.tpCOM.Text = "COM"
        '
        'tpConfig
        '
        Me.tpConfig.Name = "tpConfig"
        Me.tpConfig.Text = "Config"
        '
        'tpApplicationLog
        '
        Me.tpApplicationLog.Name = "tpApplicationLog"
        Me.tpApplicationLog.Text = "Application Log"
        '
        'tmrTestForm
        '
        Me.tmrTestForm.Interval = 250
        '
        'TestForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1270, 990)
        Me.Controls.Add(Me.tcTestForm)
        Me.Controls.Add(Me.msTestForm)
        Me.MainMenuStrip = Me.msTestForm
        Me.Name = "TestForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SoldaBex"
        Me.msTestForm.ResumeLayout(False)
        Me.msTestForm.PerformLayout()
        Me.tcTestForm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents msTestForm As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpreadSheetExample As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tcTestForm As System.Windows.Forms.TabControl
    Friend WithEvents tpGARVIDEX As System.Windows.Forms.TabPage
    Friend WithEvents tpCOM As System.Windows.Forms.TabPage
    Friend WithEvents tpConfig As System.Windows.Forms.TabPage
    Friend WithEvents tpApplicationLog As System.Windows.Forms.TabPage
    Friend WithEvents tmrTestForm As System.Windows.Forms.Timer
End Class
