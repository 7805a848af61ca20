<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplicationLogControl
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
        Dim DefaultFocusIndicatorRenderer1 As FarPoint.Win.Spread.DefaultFocusIndicatorRenderer = New FarPoint.Win.Spread.DefaultFocusIndicatorRenderer()
        Dim DefaultScrollBarRenderer1 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Dim DefaultScrollBarRenderer2 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Me.ApplicationLogSpread = New FarPoint.Win.Spread.FpSpread()
        Me.ApplicationLogSpread_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.MenuStrip_AppLog = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.AppLogFilenameLoaded = New System.Windows.Forms.ToolStripTextBox()
        Me.dlgOpenScript = New System.Windows.Forms.OpenFileDialog()
        Me.tlpApplicationLog = New System.Windows.Forms.TableLayoutPanel()
        Me.pApplicationLogLegend = New System.Windows.Forms.Panel()
        CType(Me.ApplicationLogSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ApplicationLogSpread_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip_AppLog.SuspendLayout()
        Me.tlpApplicationLog.SuspendLayout()
        Me.SuspendLayout()
        '
        'ApplicationLogSpread
        '
        Me.ApplicationLogSpread.AccessibleDescription = ""
        Me.tlpApplicationLog.SetColumnSpan(Me.ApplicationLogSpread, 2)
        Me.ApplicationLogSpread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ApplicationLogSpread.FocusRenderer = DefaultFocusIndicatorRenderer1
        Me.ApplicationLogSpread.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplicationLogSpread.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.ApplicationLogSpread.HorizontalScrollBar.Name = ""
        Me.ApplicationLogSpread.HorizontalScrollBar.Renderer = DefaultScrollBarRenderer1
        Me.ApplicationLogSpread.HorizontalScrollBar.TabIndex = 2
        Me.ApplicationLogSpread.Location = New System.Drawing.Point(3, 67)
        Me.ApplicationLogSpread.Name = "ApplicationLogSpread"
        Me.ApplicationLogSpread.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
        Me.ApplicationLogSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.ApplicationLogSpread_Sheet1})
        Me.ApplicationLogSpread.Size = New System.Drawing.Size(726, 384)
        Me.ApplicationLogSpread.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Classic
        Me.ApplicationLogSpread.TabIndex = 9
        Me.ApplicationLogSpread.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Fixed
        Me.ApplicationLogSpread.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.ApplicationLogSpread.VerticalScrollBar.Name = ""
        Me.ApplicationLogSpread.VerticalScrollBar.Renderer = DefaultScrollBarRenderer2
        Me.ApplicationLogSpread.VerticalScrollBar.TabIndex = 3
        Me.ApplicationLogSpread.VisualStyles = FarPoint.Win.VisualStyles.Off
        '
        'ApplicationLogSpread_Sheet1
        '
        Me.ApplicationLogSpread_Sheet1.Reset()
        Me.ApplicationLogSpread_Sheet1.SheetName = "Sheet1"
        ' Formulas and custom names must be loaded with R1C1 reference style
        Me.ApplicationLogSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.ApplicationLogSpread_Sheet1.ActiveSkin = FarPoint.Win.Spread.DefaultSkins.Classic
        Me.ApplicationLogSpread_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.ApplicationLogSpread_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ApplicationLogSpread_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.ApplicationLogSpread_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.ApplicationLogSpread_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ApplicationLogSpread_Sheet1.ColumnFooterSheetCornerStyle.Parent = "HeaderDefault"
        Me.ApplicationLogSpread_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.ApplicationLogSpread_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ApplicationLogSpread_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.ApplicationLogSpread_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.ApplicationLogSpread_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.ApplicationLogSpread_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ApplicationLogSpread_Sheet1.RowHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.ApplicationLogSpread_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.ApplicationLogSpread_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ApplicationLogSpread_Sheet1.SheetCornerStyle.Parent = "HeaderDefault"
        Me.ApplicationLogSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'MenuStrip_AppLog
        '
        Me.tlpApplicationLog.SetColumnSpan(Me.MenuStrip_AppLog, 2)
        Me.MenuStrip_AppLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuStrip_AppLog.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.AppLogFilenameLoaded})
        Me.MenuStrip_AppLog.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip_AppLog.Name = "MenuStrip_AppLog"
        Me.MenuStrip_AppLog.Size = New System.Drawing.Size(732, 32)
        Me.MenuStrip_AppLog.TabIndex = 11
        Me.MenuStrip_AppLog.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.AutoSize = False
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.mnuClose})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(60, 20)
        Me.mnuFile.Text = "File"
        Me.mnuFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(103, 22)
        Me.mnuOpen.Text = "Open"
        '
        'mnuClose
        '
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(103, 22)
        Me.mnuClose.Text = "Close"
        '
        'AppLogFilenameLoaded
        '
        Me.AppLogFilenameLoaded.AutoSize = False
        Me.AppLogFilenameLoaded.Enabled = False
        Me.AppLogFilenameLoaded.Name = "AppLogFilenameLoaded"
        Me.AppLogFilenameLoaded.Size = New System.Drawing.Size(100, 21)
        '
        'dlgOpenScript
        '
        Me.dlgOpenScript.DefaultExt = "Excel|*.xls"
        Me.dlgOpenScript.FileName = "OpenFileDialog1"
        Me.dlgOpenScript.Filter = "Excel|*.xls"
        '
        'tlpApplicationLog
        '
        Me.tlpApplicationLog.ColumnCount = 2
        Me.tlpApplicationLog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpApplicationLog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpApplicationLog.Controls.Add(Me.MenuStrip_AppLog, 0, 0)
        Me.tlpApplicationLog.Controls.Add(Me.ApplicationLogSpread, 0, 2)
        Me.tlpApplicationLog.Controls.Add(Me.pApplicationLogLegend, 0, 1)
        Me.tlpApplicationLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpApplicationLog.Location = New System.Drawing.Point(0, 0)
        Me.tlpApplicationLog.Name = "tlpApplicationLog"
        Me.tlpApplicationLog.RowCount = 4
        Me.tlpApplicationLog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tlpApplicationLog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tlpApplicationLog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpApplicationLog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.tlpApplicationLog.Size = New System.Drawing.Size(732, 455)
        Me.tlpApplicationLog.TabIndex = 12
        '
        'pApplicationLogLegend
        '
        Me.tlpApplicationLog.SetColumnSpan(Me.pApplicationLogLegend, 2)
        Me.pApplicationLogLegend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pApplicationLogLegend.Location = New System.Drawing.Point(3, 35)
        Me.pApplicationLogLegend.Name = "pApplicationLogLegend"
        Me.pApplicationLogLegend.Size = New System.Drawing.Size(726, 26)
        Me.pApplicationLogLegend.TabIndex = 12
        '
        'ApplicationLogControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.tlpApplicationLog)
        Me.Name = "ApplicationLogControl"
        Me.Size = New System.Drawing.Size(732, 455)
        CType(Me.ApplicationLogSpread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ApplicationLogSpread_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip_AppLog.ResumeLayout(False)
        Me.MenuStrip_AppLog.PerformLayout()
        Me.tlpApplicationLog.ResumeLayout(False)
        Me.tlpApplicationLog.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ApplicationLogSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ApplicationLogSpread_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents MenuStrip_AppLog As MenuStrip
    Friend WithEvents mnuFile As ToolStripMenuItem
    Friend WithEvents mnuOpen As ToolStripMenuItem
    Friend WithEvents mnuClose As ToolStripMenuItem
    Friend WithEvents dlgOpenScript As OpenFileDialog
    Friend WithEvents AppLogFilenameLoaded As ToolStripTextBox
    Friend WithEvents tlpApplicationLog As TableLayoutPanel
    Friend WithEvents pApplicationLogLegend As Panel
End Class
