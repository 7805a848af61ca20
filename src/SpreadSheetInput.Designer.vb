<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpreadSheetInput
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
        Me.components = New System.ComponentModel.Container()
        Dim FocusIndicatorRenderer1 As FarPoint.Win.Spread.DefaultFocusIndicatorRenderer = New FarPoint.Win.Spread.DefaultFocusIndicatorRenderer()
        Dim DefaultScrollBarRenderer1 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Dim DefaultScrollBarRenderer2 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Dim DefaultScrollBarRenderer3 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Dim DefaultScrollBarRenderer4 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer()
        Me.EditSpread = New FarPoint.Win.Spread.FpSpread()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertRowWSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertRowsWSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteRowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideColumnsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnhideColumnsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteInsertToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditSpread_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.tlpScriptEditor = New System.Windows.Forms.TableLayoutPanel()
        Me.pControls = New System.Windows.Forms.Panel()
        Me.tlpControls = New System.Windows.Forms.TableLayoutPanel()
        Me.ControlsSpread = New FarPoint.Win.Spread.FpSpread()
        Me.ControlsSpread_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.tbMessage = New System.Windows.Forms.TextBox()
        Me.cmsMultiSelect = New System.Windows.Forms.ContextMenuStrip(Me.components)
        CType(Me.EditSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.EditSpread_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpScriptEditor.SuspendLayout()
        Me.pControls.SuspendLayout()
        Me.tlpControls.SuspendLayout()
        CType(Me.ControlsSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ControlsSpread_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EditSpread
        '
        Me.EditSpread.AccessibleDescription = ""
        Me.EditSpread.AllowDragFill = True
        Me.EditSpread.AllowRowMove = True
        Me.EditSpread.AllowRowMoveMultiple = True
        Me.EditSpread.BackColor = System.Drawing.Color.Transparent
        Me.EditSpread.ContextMenuStrip = Me.ContextMenuStrip1
        Me.EditSpread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditSpread.FocusRenderer = FocusIndicatorRenderer1
        Me.EditSpread.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditSpread.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.EditSpread.HorizontalScrollBar.Name = ""
        Me.EditSpread.HorizontalScrollBar.Renderer = DefaultScrollBarRenderer1
        Me.EditSpread.HorizontalScrollBar.TabIndex = 0
        Me.EditSpread.HorizontalScrollBarPolicy = CType(0, FarPoint.Win.Spread.ScrollBarPolicy)
        Me.EditSpread.Location = New System.Drawing.Point(3, 31)
        Me.EditSpread.Name = "EditSpread"
        Me.tlpScriptEditor.SetRowSpan(Me.EditSpread, 2)
        Me.EditSpread.ScrollBarTrackPolicy = FarPoint.Win.Spread.ScrollBarTrackPolicy.Both
        Me.EditSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.EditSpread_Sheet1})
        Me.EditSpread.Size = New System.Drawing.Size(898, 734)
        Me.EditSpread.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Classic
        Me.EditSpread.TabIndex = 7
        Me.EditSpread.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating
        Me.EditSpread.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.EditSpread.VerticalScrollBar.Name = ""
        Me.EditSpread.VerticalScrollBar.Renderer = DefaultScrollBarRenderer2
        Me.EditSpread.VerticalScrollBar.TabIndex = 3
        Me.EditSpread.VerticalScrollBarPolicy = CType(0, FarPoint.Win.Spread.ScrollBarPolicy)
        Me.EditSpread.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Enabled = False
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertRowToolStripMenuItem, Me.InsertRowsToolStripMenuItem, Me.InsertRowWSelectionToolStripMenuItem, Me.InsertRowsWSelectionToolStripMenuItem, Me.DeleteRowsToolStripMenuItem, Me.HideColumnsToolStripMenuItem1, Me.UnhideColumnsToolStripMenuItem1, Me.CopyToolStripMenuItem1, Me.CutToolStripMenuItem1, Me.PasteToolStripMenuItem1, Me.PasteInsertToolStripMenuItem1, Me.UndoToolStripMenuItem1, Me.RedoToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(200, 290)
        '
        'InsertRowToolStripMenuItem
        '
        Me.InsertRowToolStripMenuItem.Enabled = False
        Me.InsertRowToolStripMenuItem.Name = "InsertRowToolStripMenuItem"
        Me.InsertRowToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.InsertRowToolStripMenuItem.Text = "Insert Row"
        '
        'InsertRowsToolStripMenuItem
        '
        Me.InsertRowsToolStripMenuItem.Enabled = False
        Me.InsertRowsToolStripMenuItem.Name = "InsertRowsToolStripMenuItem"
        Me.InsertRowsToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.InsertRowsToolStripMenuItem.Text = "Insert Rows"
        '
        'InsertRowWSelectionToolStripMenuItem
        '
        Me.InsertRowWSelectionToolStripMenuItem.Enabled = False
        Me.InsertRowWSelectionToolStripMenuItem.Name = "InsertRowWSelectionToolStripMenuItem"
        Me.InsertRowWSelectionToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.InsertRowWSelectionToolStripMenuItem.Text = "Insert Row w/Selection"
        '
        'InsertRowsWSelectionToolStripMenuItem
        '
        Me.InsertRowsWSelectionToolStripMenuItem.Enabled = False
        Me.InsertRowsWSelectionToolStripMenuItem.Name = "InsertRowsWSelectionToolStripMenuItem"
        Me.InsertRowsWSelectionToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.InsertRowsWSelectionToolStripMenuItem.Text = "Insert Rows w/Selection"
        '
        'DeleteRowsToolStripMenuItem
        '
        Me.DeleteRowsToolStripMenuItem.Enabled = False
        Me.DeleteRowsToolStripMenuItem.Name = "DeleteRowsToolStripMenuItem"
        Me.DeleteRowsToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.DeleteRowsToolStripMenuItem.Text = "Delete Rows"
        '
        'HideColumnsToolStripMenuItem1
        '
        Me.HideColumnsToolStripMenuItem1.Enabled = False
        Me.HideColumnsToolStripMenuItem1.Name = "HideColumnsToolStripMenuItem1"
        Me.HideColumnsToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.HideColumnsToolStripMenuItem1.Text = "Hide Columns"
        '
        'UnhideColumnsToolStripMenuItem1
        '
        Me.UnhideColumnsToolStripMenuItem1.Enabled = False
        Me.UnhideColumnsToolStripMenuItem1.Name = "UnhideColumnsToolStripMenuItem1"
        Me.UnhideColumnsToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.UnhideColumnsToolStripMenuItem1.Text = "Unhide Columns"
        '
        'CopyToolStripMenuItem1
        '
        Me.CopyToolStripMenuItem1.Enabled = False
        Me.CopyToolStripMenuItem1.Name = "CopyToolStripMenuItem1"
        Me.CopyToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.CopyToolStripMenuItem1.Text = "Copy"
        '
        'CutToolStripMenuItem1
        '
        Me.CutToolStripMenuItem1.Enabled = False
        Me.CutToolStripMenuItem1.Name = "CutToolStripMenuItem1"
        Me.CutToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.CutToolStripMenuItem1.Text = "Cut"
        '
        'PasteToolStripMenuItem1
        '
        Me.PasteToolStripMenuItem1.Enabled = False
        Me.PasteToolStripMenuItem1.Name = "PasteToolStripMenuItem1"
        Me.PasteToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.PasteToolStripMenuItem1.Text = "Paste"
        '
        'PasteInsertToolStripMenuItem1
        '
        Me.PasteInsertToolStripMenuItem1.Enabled = False
        Me.PasteInsertToolStripMenuItem1.Name = "PasteInsertToolStripMenuItem1"
        Me.PasteInsertToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.PasteInsertToolStripMenuItem1.Text = "Paste (Insert)"
        '
        'UndoToolStripMenuItem1
        '
        Me.UndoToolStripMenuItem1.Enabled = False
        Me.UndoToolStripMenuItem1.Name = "UndoToolStripMenuItem1"
        Me.UndoToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.UndoToolStripMenuItem1.Text = "Undo"
        '
        'RedoToolStripMenuItem1
        '
        Me.RedoToolStripMenuItem1.Enabled = False
        Me.RedoToolStripMenuItem1.Name = "RedoToolStripMenuItem1"
        Me.RedoToolStripMenuItem1.Size = New System.Drawing.Size(199, 22)
        Me.RedoToolStripMenuItem1.Text = "Redo"
        '
        'EditSpread_Sheet1
        '
        Me.EditSpread_Sheet1.Reset()
        Me.EditSpread_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be in R1C1 reference style
        Me.EditSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.EditSpread_Sheet1.RowCount = 5
        Me.EditSpread_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.EditSpread_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.EditSpread_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.EditSpread_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerDefault"
        Me.EditSpread_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.EditSpread_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.EditSpread_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.EditSpread_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderDefault"
        Me.EditSpread_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.EditSpread_Sheet1.SheetCornerStyle.Parent = "CornerDefault"
        Me.EditSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'tlpScriptEditor
        '
        Me.tlpScriptEditor.ColumnCount = 2
        Me.tlpScriptEditor.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpScriptEditor.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpScriptEditor.Controls.Add(Me.EditSpread, 0, 1)
        Me.tlpScriptEditor.Controls.Add(Me.pControls, 1, 0)
        Me.tlpScriptEditor.Controls.Add(Me.tbMessage, 0, 0)
        Me.tlpScriptEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpScriptEditor.Location = New System.Drawing.Point(0, 0)
        Me.tlpScriptEditor.Name = "tlpScriptEditor"
        Me.tlpScriptEditor.RowCount = 3
        Me.tlpScriptEditor.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpScriptEditor.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpScriptEditor.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.tlpScriptEditor.Size = New System.Drawing.Size(1024, 768)
        Me.tlpScriptEditor.TabIndex = 11
        '
        'pControls
        '
        Me.pControls.Controls.Add(Me.tlpControls)
        Me.pControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pControls.Location = New System.Drawing.Point(907, 3)
        Me.pControls.Name = "pControls"
        Me.tlpScriptEditor.SetRowSpan(Me.pControls, 3)
        Me.pControls.Size = New System.Drawing.Size(114, 762)
        Me.pControls.TabIndex = 13
        '
        'tlpControls
        '
        Me.tlpControls.ColumnCount = 1
        Me.tlpControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpControls.Controls.Add(Me.ControlsSpread, 0, 0)
        Me.tlpControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpControls.Location = New System.Drawing.Point(0, 0)
        Me.tlpControls.Name = "tlpControls"
        Me.tlpControls.RowCount = 2
        Me.tlpControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpControls.Size = New System.Drawing.Size(114, 762)
        Me.tlpControls.TabIndex = 0
        '
        'ControlsSpread
        '
        Me.ControlsSpread.AccessibleDescription = "ControlsSpread, Sheet1, Row 0, Column 0, "
        Me.ControlsSpread.AllowDragFill = True
        Me.ControlsSpread.AllowRowMove = True
        Me.ControlsSpread.AllowRowMoveMultiple = True
        Me.ControlsSpread.BackColor = System.Drawing.Color.Transparent
        Me.ControlsSpread.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ControlsSpread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ControlsSpread.FocusRenderer = FocusIndicatorRenderer1
        Me.ControlsSpread.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControlsSpread.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.ControlsSpread.HorizontalScrollBar.Name = ""
        Me.ControlsSpread.HorizontalScrollBar.Renderer = DefaultScrollBarRenderer3
        Me.ControlsSpread.HorizontalScrollBar.TabIndex = 0
        Me.ControlsSpread.HorizontalScrollBarPolicy = CType(2, FarPoint.Win.Spread.ScrollBarPolicy)
        Me.ControlsSpread.Location = New System.Drawing.Point(3, 3)
        Me.ControlsSpread.Name = "ControlsSpread"
        Me.tlpControls.SetRowSpan(Me.ControlsSpread, 2)
        Me.ControlsSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.ControlsSpread_Sheet1})
        Me.ControlsSpread.Size = New System.Drawing.Size(108, 756)
        Me.ControlsSpread.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Classic
        Me.ControlsSpread.TabIndex = 8
        Me.ControlsSpread.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating
        Me.ControlsSpread.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.ControlsSpread.VerticalScrollBar.Name = ""
        Me.ControlsSpread.VerticalScrollBar.Renderer = DefaultScrollBarRenderer4
        Me.ControlsSpread.VerticalScrollBar.TabIndex = 3
        Me.ControlsSpread.VerticalScrollBarPolicy = CType(2, FarPoint.Win.Spread.ScrollBarPolicy)
        Me.ControlsSpread.VisualStyles = CType(2, FarPoint.Win.VisualStyles)
        '
        'ControlsSpread_Sheet1
        '
        Me.ControlsSpread_Sheet1.Reset()
        Me.ControlsSpread_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be in R1C1 reference style
        Me.ControlsSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.ControlsSpread_Sheet1.RowCount = 5
        Me.ControlsSpread_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ControlsSpread_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.ControlsSpread_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ControlsSpread_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerDefault"
        Me.ControlsSpread_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ControlsSpread_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.ControlsSpread_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ControlsSpread_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderDefault"
        Me.ControlsSpread_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.ControlsSpread_Sheet1.SheetCornerStyle.Parent = "CornerDefault"
        Me.ControlsSpread_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'tbMessage
        '
        Me.tbMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tbMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbMessage.Location = New System.Drawing.Point(3, 3)
        Me.tbMessage.Multiline = True
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.Size = New System.Drawing.Size(898, 22)
        Me.tbMessage.TabIndex = 12
        '
        'cmsMultiSelect
        '
        Me.cmsMultiSelect.Name = "cmsMultiSelect"
        Me.cmsMultiSelect.Size = New System.Drawing.Size(61, 4)
        '
        'SpreadSheetInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.tlpScriptEditor)
        Me.Name = "SpreadSheetInput"
        Me.Size = New System.Drawing.Size(1024, 768)
        CType(Me.EditSpread, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.EditSpread_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpScriptEditor.ResumeLayout(False)
        Me.tlpScriptEditor.PerformLayout()
        Me.pControls.ResumeLayout(False)
        Me.tlpControls.ResumeLayout(False)
        CType(Me.ControlsSpread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ControlsSpread_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents EditSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents EditSpread_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InsertRowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlpScriptEditor As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InsertRowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbMessage As System.Windows.Forms.TextBox
    Friend WithEvents HideColumnsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnhideColumnsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsMultiSelect As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pControls As System.Windows.Forms.Panel
    Friend WithEvents tlpControls As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ControlsSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents ControlsSpread_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents InsertRowWSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertRowsWSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteRowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteInsertToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem

End Class
