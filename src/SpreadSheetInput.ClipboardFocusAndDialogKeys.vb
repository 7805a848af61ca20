' Handles the context menu, the clipboard, focus hand-off and dialog keys for two spreads in this
' control: EditSpread, whose cells are mirrored into Info.InputArray.Edit.Array, and
' ControlsSpread. Menu clicks go to AddRowEditSpread, DeleteRowsEditSpread and the clipboard
' routines. Cut, paste and drag-fill copy each affected cell's resulting text into the backing
' array, set its isModifiedByUser flag and colour it with TesterParameters.SpreadSheetModified.
' Copy and cut record the selection bounds in Info.HoldCopyValue, which PasteInsertClipBoard reads
' to size the rows it inserts. When a dialog-key handler moves the active cell, it first sets a
' LeaveFocusNotAllowed flag, and the matching LostFocus handler then takes focus back once and
' clears that flag.
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports System.Math
Imports System.Deployment.Application
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread.Print

Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Cancel or an empty reply gives an empty string and does nothing. Val reads only the leading
    ''' number, so "3x" inserts 3 rows and "x" or "0" inserts none. CInt rounds, so "2.6" becomes 3.
    ''' </summary>
    Private Sub InsertRowsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertRowsToolStripMenuItem.Click
        Dim Input As String
        Dim RowCount As Integer

        Input = InputBox("Number Of Rows to Insert", "Insert Multiple Rows", "1")
        If Input.Length > 0 Then
            If Val(Input) > 0 Then
                RowCount = CInt(Val(Input))
                AddRowEditSpread(False, False, RowCount)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same as the single-row insert, except that the second argument to AddRowEditSpread is True
    ''' here.
    ''' </summary>
    Private Sub InsertRowWSelectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertRowWSelectionToolStripMenuItem.Click
        AddRowEditSpread(False, True, 1)
    End Sub

    ''' <summary>
    ''' Same prompt and parsing as InsertRowsToolStripMenuItem_Click, but passes True as the second
    ''' argument to AddRowEditSpread, like the single-row selection variant.
    ''' </summary>
    Private Sub InsertRowsWSelectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertRowsWSelectionToolStripMenuItem.Click
        Dim Input As String
        Dim RowCount As Integer

        Input = InputBox("Number Of Rows to Insert", "Insert Multiple Rows", "1")
        If Input.Length > 0 Then
            If Val(Input) > 0 Then
                RowCount = CInt(Val(Input))
                AddRowEditSpread(False, True, RowCount)
            End If
        End If
    End Sub

    Private Sub DeleteRowsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteRowsToolStripMenuItem.Click
        DeleteRowsEditSpread()
    End Sub

    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it re-enters itself through Me.Invoke, so
    ''' the Else branch only ever runs on the thread that owns the control. Any exception thrown by
    ''' Invoke is caught and dropped, which leaves the menu as it was.
    ''' </summary>
    Public Sub UpdateContextMenuItems_Invoke(ByVal ContextMenuItems As ContextMenuItemsStruct)
        If Me.InvokeRequired Then
            Dim d As New dUpdateContextMenuItems_Invoke(AddressOf UpdateContextMenuItems_Invoke)
            Try
                Me.Invoke(d, ContextMenuItems)
            Catch ex As Exception

            End Try
        Else
            ' Items are found by their Name string in ContextMenuStrip1.Items, so each literal
            ' here must match the Name of an item in that strip.
            ContextMenuStrip1.Items.Item("InsertRowToolStripMenuItem").Visible = ContextMenuItems.InsertRowsToolStripMenuItem.Visible
            ContextMenuStrip1.Items.Item("InsertRowToolStripMenuItem").Enabled = ContextMenuItems.InsertRowsToolStripMenuItem.Enabled
            ContextMenuStrip1.Items.Item("InsertRowsToolStripMenuItem").Visible = ContextMenuItems.InsertRowsToolStripMenuItem.Visible
            ContextMenuStrip1.Items.Item("InsertRowsToolStripMenuItem").Enabled = ContextMenuItems.InsertRowsToolStripMenuItem.Enabled
            ContextMenuStrip1.Items.Item("InsertRowWSelectionToolStripMenuItem").Visible = ContextMenuItems.InsertRowWSelectionToolStripMenuItem.Visible
            ContextMenuStrip1.Items.Item("InsertRowWSelectionToolStripMenuItem").Enabled = ContextMenuItems.InsertRowWSelectionToolStripMenuItem.Enabled
            ContextMenuStrip1.Items.Item("InsertRowsWSelectionToolStripMenuItem").Visible = ContextMenuItems.InsertRowsWSelectionToolStripMenuItem.Visible
            ContextMenuStrip1.Items.Item("InsertRowsWSelectionToolStripMenuItem").Enabled = ContextMenuItems.InsertRowsWSelectionToolStripMenuItem.Enabled
            ContextMenuStrip1.Items.Item("DeleteRowsToolStripMenuItem").Visible = ContextMenuItems.DeleteRowsToolStripMenuItem.Visible
            ContextMenuStrip1.Items.Item("DeleteRowsToolStripMenuItem").Enabled = ContextMenuItems.DeleteRowsToolStripMenuItem.Enabled
            ContextMenuStrip1.Items.Item("HideColumnsToolStripMenuItem1").Visible = ContextMenuItems.HideColumnsToolStripMenuItem1.Visible
            ContextMenuStrip1.Items.Item("HideColumnsToolStripMenuItem1").Enabled = ContextMenuItems.HideColumnsToolStripMenuItem1.Enabled
            ContextMenuStrip1.Items.Item("UnhideColumnsToolStripMenuItem1").Visible = ContextMenuItems.UnhideColumnsToolStripMenuItem1.Visible
            ContextMenuStrip1.Items.Item("UnhideColumnsToolStripMenuItem1").Enabled = ContextMenuItems.UnhideColumnsToolStripMenuItem1.Enabled


            ContextMenuStrip1.Items.Item("CopyToolStripMenuItem1").Visible = ContextMenuItems.CopyToolStripMenuItem1.Visible
            ContextMenuStrip1.Items.Item("CopyToolStripMenuItem1").Enabled = ContextMenuItems.CopyToolStripMenuItem1.Enabled

            ContextMenuStrip1.Items.Item("CutToolStripMenuItem1").Visible = ContextMenuItems.CutToolStripMenuItem1.Visible
            ContextMenuStrip1.Items.Item("CutToolStripMenuItem1").Enabled = ContextMenuItems.CutToolStripMenuItem1.Enabled

            ContextMenuStrip1.Items.Item("PasteToolStripMenuItem1").Visible = ContextMenuItems.PasteToolStripMenuItem1.Visible
            ContextMenuStrip1.Items.Item("PasteToolStripMenuItem1").Enabled = ContextMenuItems.PasteToolStripMenuItem1.Enabled
            ContextMenuStrip1.Items.Item("PasteInsertToolStripMenuItem1").Visible = ContextMenuItems.PasteInsertToolStripMenuItem1.Visible
            ContextMenuStrip1.Items.Item("PasteInsertToolStripMenuItem1").Enabled = ContextMenuItems.PasteInsertToolStripMenuItem1.Enabled

            ContextMenuStrip1.Items.Item("UndoToolStripMenuItem1").Visible = ContextMenuItems.UndoToolStripMenuItem1.Visible
            ContextMenuStrip1.Items.Item("UndoToolStripMenuItem1").Enabled = ContextMenuItems.UndoToolStripMenuItem1.Enabled
            ContextMenuStrip1.Items.Item("RedoToolStripMenuItem1").Visible = ContextMenuItems.RedoToolStripMenuItem1.Visible
            ContextMenuStrip1.Items.Item("RedoToolStripMenuItem1").Enabled = ContextMenuItems.RedoToolStripMenuItem1.Enabled

            ' Enabling or disabling the whole strip is applied last and does not depend on the
            ' per-item Enabled values set above.
            ContextMenuStrip1.Enabled = ContextMenuItems.MenuEnabled
        End If
    End Sub

    Private Sub CopyToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem1.Click
        ClipboardCopy()
    End Sub

    Private Sub CutToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CutToolStripMenuItem1.Click
        ClipboardCut()
    End Sub

    Private Sub PasteToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem1.Click
        PasteClipBoard()
    End Sub

    Private Sub PasteInsertToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles PasteInsertToolStripMenuItem1.Click
        PasteInsertClipBoard()
    End Sub

    ''' <summary>
    ''' Does nothing unless EditSpread has focus, so a menu or shortcut fired while another control
    ''' is focused is ignored. The selection bounds are stored before the cut so that
    ''' PasteInsertClipBoard can later size its row insert.
    ''' </summary>
    Public Sub ClipboardCut()
        Dim tSelection As FarPoint.Win.Spread.Model.ISheetSelectionModel
        Dim i As Integer, j As Integer

        If EditSpread.Focused Then

            tSelection = EditSpread.Sheets(0).Models.Selection

            Info.HoldCopyValue.Value.RowStartIdx = tSelection.AnchorRow
            Info.HoldCopyValue.Value.RowEndIdx = tSelection.LeadRow
            Info.HoldCopyValue.Value.ColumnStartIdx = tSelection.AnchorColumn
            Info.HoldCopyValue.Value.ColumnEndIdx = tSelection.LeadColumn

            ' The cut runs before the loop, so the loop reads each cell's text after the spread
            ' has applied the cut and copies that text into the backing array.
            EditSpread.Sheets(0).ClipboardCut(FarPoint.Win.Spread.ClipboardCopyOptions.All)

            ' The upper bound simplifies to LeadRow, so an anchor of 4 and a lead of 6 visit rows
            ' 4, 5 and 6.
            For i = tSelection.AnchorRow To tSelection.AnchorRow + (tSelection.LeadRow - tSelection.AnchorRow) Step 1
                ' Rows at or beyond the backing array's RowCount have no backing cell and are
                ' skipped.
                If (i < Info.InputArray.Edit.Array.RowCount) Then
                    ' A whole-row selection marks every column.
                    If tSelection.IsSelected(tSelection.AnchorRow, -1) Then
                        For j = 0 To EditSpread.Sheets(0).ColumnCount - 1 Step 1
                            EditSpread.Sheets(0).Cells(i, j).BackColor = TesterParameters.SpreadSheetModified
                            Info.InputArray.Edit.Array.Cells(i, j).Text.Value.Current = EditSpread.Sheets(0).Cells(i, j).Text
                            Info.InputArray.Edit.Array.Cells(i, j).isModifiedByUser = True
                        Next
                    Else
                        For j = tSelection.AnchorColumn To tSelection.AnchorColumn + (tSelection.LeadColumn - tSelection.AnchorColumn) Step 1
                            EditSpread.Sheets(0).Cells(i, j).BackColor = TesterParameters.SpreadSheetModified
                            Info.InputArray.Edit.Array.Cells(i, j).Text.Value.Current = EditSpread.Sheets(0).Cells(i, j).Text
                            Info.InputArray.Edit.Array.Cells(i, j).isModifiedByUser = True
                        Next
                    End If
                End If

            Next

            ' Marks the stored bounds as usable; PasteInsertClipBoard does nothing until this flag
            ' is set.
            Info.HoldCopyValue.Value.Valid = True
        End If
    End Sub

    ''' <summary>
    ''' Acts only while EditSpread has focus. It stores the same bounds as ClipboardCut, but copies
    ''' an explicit CellRange instead of relying on the current selection.
    ''' </summary>
    Public Sub ClipboardCopy()
        Dim tSelection As FarPoint.Win.Spread.Model.ISheetSelectionModel

        If EditSpread.Focused Then

            tSelection = EditSpread.Sheets(0).Models.Selection

            Info.HoldCopyValue.Value.RowStartIdx = tSelection.AnchorRow
            Info.HoldCopyValue.Value.RowEndIdx = tSelection.LeadRow
            Info.HoldCopyValue.Value.ColumnStartIdx = tSelection.AnchorColumn
            Info.HoldCopyValue.Value.ColumnEndIdx = tSelection.LeadColumn

            Dim SelectionRange As CellRange = Nothing
            ' For a whole-row selection the range spans the sheet's full ColumnCount. Otherwise
            ' the size is lead minus anchor plus one, so anchor row 2 and lead row 5 give 4 rows.
            If tSelection.IsSelected(tSelection.AnchorRow, -1) Then
                SelectionRange = New CellRange(tSelection.AnchorRow, tSelection.AnchorColumn, tSelection.LeadRow - tSelection.AnchorRow + 1, EditSpread.Sheets(0).ColumnCount)
            Else
                SelectionRange = New CellRange(tSelection.AnchorRow, tSelection.AnchorColumn, tSelection.LeadRow - tSelection.AnchorRow + 1, tSelection.LeadColumn - tSelection.AnchorColumn + 1)
            End If
            EditSpread.Sheets(0).ClipboardCopy(SelectionRange, FarPoint.Win.Spread.ClipboardCopyOptions.All)
            Info.HoldCopyValue.Value.Valid = True

        End If
    End Sub

    ''' <summary>
    ''' Pastes first into an off-screen FpSpread that has EditSpread's row count, column count and
    ''' active cell. It then reads the pasted block's extent from that sheet's selection model and
    ''' uses it to check row room, paste into EditSpread and update the backing array. Does nothing
    ''' unless EditSpread has focus.
    ''' </summary>
    Public Sub PasteClipBoard()
        Dim VirtualFarPoint As FarPoint.Win.Spread.FpSpread = Nothing
        Dim VirtualFarPointSelection As FarPoint.Win.Spread.Model.ISheetSelectionModel
        Dim SelectionRange As CellRange = Nothing
        Dim TesterResponse As String
        Dim i As Integer, j As Integer

        If EditSpread.Focused Then
            ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.SaveCursorCurrentAndSetWaitCursor)

            VirtualFarPoint = New FarPoint.Win.Spread.FpSpread
            VirtualFarPoint.Sheets.Count += 1

            VirtualFarPoint.Sheets(0) = New FarPoint.Win.Spread.SheetView
            ' The off-screen sheet is given its own new SheetView, so pasting into it does not
            ' touch EditSpread's sheet.
            VirtualFarPoint.Sheets(0).AutoUpdateNotes = False

            VirtualFarPoint.Sheets(0).RowCount = EditSpread.Sheets(0).RowCount
            VirtualFarPoint.Sheets(0).ColumnCount = EditSpread.Sheets(0).ColumnCount

            VirtualFarPoint.Sheets(0).SetActiveCell(EditSpread.Sheets(0).ActiveRowIndex, EditSpread.Sheets(0).ActiveColumnIndex)

            ' The paste lands at the copied active cell, so the selection it leaves has the same
            ' origin the real paste will use.
            VirtualFarPoint.Sheets(0).ClipboardPaste(ClipboardPasteOptions.All, My.Computer.Clipboard.GetDataObject)

            VirtualFarPointSelection = VirtualFarPoint.Sheets(0).Models.Selection

            If VirtualFarPointSelection.IsSelected(VirtualFarPointSelection.AnchorRow, -1) Then
                SelectionRange = New CellRange(VirtualFarPointSelection.AnchorRow, VirtualFarPointSelection.AnchorColumn, VirtualFarPointSelection.LeadRow - VirtualFarPointSelection.AnchorRow + 1, EditSpread.Sheets(0).ColumnCount)
            Else
                SelectionRange = New CellRange(VirtualFarPointSelection.AnchorRow, VirtualFarPointSelection.AnchorColumn, VirtualFarPointSelection.LeadRow - VirtualFarPointSelection.AnchorRow + 1, VirtualFarPointSelection.LeadColumn - VirtualFarPointSelection.AnchorColumn + 1)
            End If
            VirtualFarPoint.Sheets(0).ClipboardCopy(SelectionRange, FarPoint.Win.Spread.ClipboardCopyOptions.All)

            ' Example: with RowCount 10, active row 7 and a 3-row block (lead minus anchor is 2),
            ' the test is 7 + 1 + 2 = 10 ≥ 10. The prompt then shows a clipboard count of 3 and an
            ' available count of 10 - 8 = 2.
            If EditSpread.Sheets(0).ActiveRowIndex + 1 + (VirtualFarPointSelection.LeadRow - VirtualFarPointSelection.AnchorRow) >= EditSpread.Sheets(0).RowCount Then
                ' The wait cursor is restored before the dialog, so the user sees a normal pointer
                ' while answering.
                ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.RestoreCurrentCursorAndClearSaveCursorCurrent)
                TesterResponse = "Clipboard Row Count Exceeds the Available Spreadsheet Rows from the Selected Row" & Environment.NewLine & Environment.NewLine
                TesterResponse = TesterResponse & "     Clipboard Row Count: " & (VirtualFarPointSelection.LeadRow - VirtualFarPointSelection.AnchorRow + 1).ToString() & Environment.NewLine
                TesterResponse = TesterResponse & "     Available Row Count: " & (EditSpread.Sheets(0).RowCount - (EditSpread.Sheets(0).ActiveRowIndex + 1)).ToString & Environment.NewLine & Environment.NewLine
                TesterResponse = TesterResponse & "Select Yes to add extra rows for the paste operation" & Environment.NewLine
                TesterResponse = TesterResponse & "Select No to cancel the paste operation"

                If MessageBox.Show(TesterResponse, "Paste Operation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                    ' Answering No skips the paste and every backing-array update, but still
                    ' reaches Finished, which disposes the off-screen spread.
                    GoTo Finished
                Else
                    ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.SaveCursorCurrentAndSetWaitCursor)

                    If Info.InputArray.Edit.AutoRowEnabled Then
                        ' The two branches differ only in the subtracted term, so the
                        ' AutoRowEnabled branch asks for one more row. With RowCount 10, active
                        ' row 7 and a 3-row block, this branch asks for 3 - (9 - 7) = 1 row and
                        ' the other asks for 3 - (10 - 7) = 0 rows.
                        AddRowEditSpread(False, False, (VirtualFarPointSelection.LeadRow - VirtualFarPointSelection.AnchorRow + 1) - ((EditSpread.Sheets(0).RowCount - 1) - EditSpread.Sheets(0).ActiveRowIndex))
                    Else
                        AddRowEditSpread(False, False, (VirtualFarPointSelection.LeadRow - VirtualFarPointSelection.AnchorRow + 1) - (EditSpread.Sheets(0).RowCount - EditSpread.Sheets(0).ActiveRowIndex))
                    End If
                End If
            End If

            ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.SaveCursorCurrentAndSetWaitCursor)

            ' This real paste lands at EditSpread's active cell, which is why the update loop
            ' below counts rows from ActiveRowIndex rather than from the off-screen selection's
            ' anchor.
            EditSpread.Sheets(0).ClipboardPaste(ClipboardPasteOptions.All, My.Computer.Clipboard.GetDataObject)

            ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.SaveCursorCurrentAndSetWaitCursor)

            ' Rows are counted from EditSpread's active cell. The choice between whole rows and a
            ' column range comes from the off-screen selection's whole-row test. Rows at or past the
            ' backing array's RowCount have no backing cell and are skipped.
            For i = EditSpread.Sheets(0).ActiveRowIndex To EditSpread.Sheets(0).ActiveRowIndex + (VirtualFarPointSelection.LeadRow - VirtualFarPointSelection.AnchorRow) Step 1
                If (i < Info.InputArray.Edit.Array.RowCount) Then
                    If VirtualFarPointSelection.IsSelected(VirtualFarPointSelection.AnchorRow, -1) Then
                        For j = 0 To EditSpread.Sheets(0).ColumnCount - 1 Step 1
                            Info.InputArray.Edit.Array.Cells(i, j).Text.Value.Current = EditSpread.Sheets(0).Cells(i, j).Text
                            Info.InputArray.Edit.Array.Cells(i, j).isModifiedByUser = True
                            ' SetupEditSpreadCell runs after the text is copied into the array.
                            ' The cell's colour and ColumnSpan are set after that call, with the
                            ' span taken from the backing array's value for the cell.
                            SetupEditSpreadCell(i, j)
                            EditSpread.Sheets(0).Cells(i, j).BackColor = TesterParameters.SpreadSheetModified
                            EditSpread.Sheets(0).Cells(i, j).ColumnSpan = Info.InputArray.Edit.Array.Cells(i, j).ColumnSpan
                        Next
                    Else
                        ' The column range is counted from the active column and has the clipboard
                        ' block's width, so a block three columns wide pasted at column 5 updates
                        ' columns 5 to 7.
                        For j = EditSpread.Sheets(0).ActiveColumnIndex To EditSpread.Sheets(0).ActiveColumnIndex + (VirtualFarPointSelection.LeadColumn - VirtualFarPointSelection.AnchorColumn) Step 1
                            Info.InputArray.Edit.Array.Cells(i, j).Text.Value.Current = EditSpread.Sheets(0).Cells(i, j).Text
                            Info.InputArray.Edit.Array.Cells(i, j).isModifiedByUser = True
                            SetupEditSpreadCell(i, j)
                            EditSpread.Sheets(0).Cells(i, j).BackColor = TesterParameters.SpreadSheetModified
                            EditSpread.Sheets(0).Cells(i, j).ColumnSpan = Info.InputArray.Edit.Array.Cells(i, j).ColumnSpan
                        Next
                    End If
                End If
            Next

            ' Flags the array as a whole, in addition to the per-cell flags set in the loop.
            Info.InputArray.Edit.Array.isModifiedByUser = True
            ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.RestoreCurrentCursorAndClearSaveCursorCurrent)
            ' Set only after a completed paste, never on the No path.
            Info.ClipBoardPasted = True
        End If

Finished:
        ' VirtualFarPoint stays Nothing when EditSpread was not focused, so this check covers both
        ' the skipped path and the cancelled path.
        If VirtualFarPoint IsNot Nothing Then
            VirtualFarPoint.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Needs a prior copy or cut in this control, because Valid is only set there. It inserts as
    ''' many rows as the recorded height before pasting, so RowStartIdx 3 and RowEndIdx 5 insert 3
    ''' rows.
    ''' </summary>
    Public Sub PasteInsertClipBoard()
        If EditSpread.Focused Then
            If Info.HoldCopyValue.Value.Valid Then
                ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.SaveCursorCurrentAndSetWaitCursor)
                AddRowEditSpread(False, False, (Info.HoldCopyValue.Value.RowEndIdx - Info.HoldCopyValue.Value.RowStartIdx) + 1)
                ' PasteClipBoard sets and restores the wait cursor on its own, so the cursor
                ' changes are nested inside this outer pair.
                PasteClipBoard()
                ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.RestoreCurrentCursorAndClearSaveCursorCurrent)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The style flags are combined with Or, so bold and italic together give Bold Or Italic. With
    ''' no flag set the font is Regular.
    ''' </summary>
    Public Shared Function CreateFont(ByVal fontName As String, ByVal fontSize As Single, ByVal isBold As Boolean, ByVal isItalic As Boolean, ByVal isStrikeout As Boolean) As Drawing.Font
        Dim style As FontStyle = FontStyle.Regular

        If isBold Then
            style = (style Or FontStyle.Bold)
        End If
        If isItalic Then
            style = (style Or FontStyle.Italic)
        End If
        If isStrikeout Then
            style = (style Or FontStyle.Strikeout)
        End If
        Return New Drawing.Font(fontName, fontSize, style)

    End Function

    ''' <summary>
    ''' While ControlsSpread has focus, its FocusRenderer is a ControlsSpreadIndicator; LostFocus
    ''' puts back a default renderer. The active cell is then moved to the first focusable cell at
    ''' or after it.
    ''' </summary>
    Private Sub ControlsSpread_GotFocus(sender As Object, e As EventArgs) Handles ControlsSpread.GotFocus
        Dim SolidFocusRenderer As FarPoint.Win.Spread.SolidFocusIndicatorRenderer

        SolidFocusRenderer = New FarPoint.Win.Spread.SolidFocusIndicatorRenderer(Color.Black, 2)
        Me.ControlsSpread.FocusRenderer = SolidFocusRenderer

        Me.ControlsSpread.FocusRenderer = New ControlsSpreadIndicator

        ControlsSpreadFindActiveCell()

    End Sub

    ''' <summary>
    ''' The flag is a one-shot: the first focus loss after a dialog-key move is undone and the flag
    ''' is cleared. A later loss therefore goes through normally and resets the renderer.
    ''' </summary>
    Private Sub ControlsSpread_LostFocus(sender As Object, e As EventArgs) Handles ControlsSpread.LostFocus
        If Info.ControlsSpread_LeaveFocusNotAllowed Then
            Info.ControlsSpread_LeaveFocusNotAllowed = False
            Me.ControlsSpread.Focus()
        Else
            Me.ControlsSpread.FocusRenderer = New DefaultFocusIndicatorRenderer()
        End If
    End Sub

    ''' <summary>
    ''' Focus stays on tbMessage only when it is visible and editable. Otherwise focus is passed to
    ''' EditSpread when the edit area is visible, and is left alone if that area is hidden.
    ''' </summary>
    Private Sub tbMessage_GotFocus(sender As Object, e As EventArgs) Handles tbMessage.GotFocus
        If tbMessage.Visible = False Then
            GoTo AttemptEditFocus
        End If
        If tbMessage.ReadOnly Then
            GoTo AttemptEditFocus
        End If

        Exit Sub

AttemptEditFocus:
        If Info.InputArray.Edit.Visible Then
            EditSpread.Focus()
        End If
    End Sub

    ''' <summary>
    ''' When the edit area is hidden this handler does nothing, and the spread's own key handling
    ''' applies. Each branch moves within the active column only.
    ''' </summary>
    Private Sub ControlsSpread_DialogKey(sender As Object, e As DialogKeyEventArgs) Handles ControlsSpread.DialogKey

        If Info.InputArray.Edit.Visible = False Then
            Exit Sub
        End If

        ' Shift+Tab scans upward in the active column, and the ≤ 0 test ends the scan before row 0
        ' is tested. If no focusable cell is found, focus goes to an editable, visible tbMessage,
        ' and otherwise to EditSpread when the edit area is visible.
        If e.Shift = True AndAlso e.KeyCode = Keys.Tab Then
            Dim HoldColumn As Integer
            Dim RowIndex As Integer
            Dim ShiftIdex As Integer

            HoldColumn = Me.ControlsSpread.Sheets(0).ActiveCell.Column.Index
            RowIndex = Me.ControlsSpread.Sheets(0).ActiveCell.Row.Index
            RowIndex += 1
            ShiftIdex = -1

            Do
                RowIndex -= 1
                If RowIndex <= 0 Then
                    Exit Do
                End If
                ShiftIdex = -1

                If Me.ControlsSpread.Sheets(0).Cells(RowIndex, HoldColumn).CanFocus Then
                    ShiftIdex = HoldColumn
                End If
            Loop Until (ShiftIdex > -1)

            If ShiftIdex > -1 Then
                ' The flag is set before the active cell changes, so if focus leaves as part of
                ' this key press, ControlsSpread_LostFocus takes it back.
                Info.ControlsSpread_LeaveFocusNotAllowed = True
                Me.ControlsSpread.Sheets(0).SetActiveCell(RowIndex, HoldColumn)
                Exit Sub
            End If

            If tbMessage.Visible Then
                If tbMessage.ReadOnly = False Then
                    tbMessage.Focus()
                    Exit Sub
                End If
            End If

            If Info.InputArray.Edit.Visible Then
                EditSpread.Focus()
                Exit Sub
            End If
        Else
            ' Up scans from the active row toward row 0. The < 0 test, unlike the Shift+Tab
            ' branch, lets row 0 be tested. When nothing is focusable the key is left to the
            ' spread.
            If e.KeyCode = Keys.Up Then
                Dim HoldColumn As Integer
                Dim RowIndex As Integer
                Dim ShiftIdex As Integer

                HoldColumn = Me.ControlsSpread.Sheets(0).ActiveCell.Column.Index
                RowIndex = Me.ControlsSpread.Sheets(0).ActiveCell.Row.Index
                RowIndex += 1

                Do
                    RowIndex -= 1
                    If RowIndex < 0 Then
                        Exit Do
                    End If
                    ShiftIdex = -1

                    If Me.ControlsSpread.Sheets(0).Cells(RowIndex, HoldColumn).CanFocus Then
                        ShiftIdex = HoldColumn
                    End If
                Loop Until (ShiftIdex > -1)

                If ShiftIdex > -1 Then
                    Info.ControlsSpread_LeaveFocusNotAllowed = True
                    Me.ControlsSpread.Sheets(0).SetActiveCell(RowIndex, HoldColumn)
                    Exit Sub
                End If
            ElseIf e.KeyCode = Keys.Tab Then
                Dim HoldColumn As Integer
                Dim RowIndex As Integer
                Dim ShiftIdex As Integer

                HoldColumn = Me.ControlsSpread.Sheets(0).ActiveCell.Column.Index
                RowIndex = Me.ControlsSpread.Sheets(0).ActiveCell.Row.Index
                RowIndex += 1

                If RowIndex > Me.ControlsSpread.Sheets(0).Rows.Count - 1 Then
                    If tbMessage.Visible Then
                        If tbMessage.ReadOnly = False Then
                            tbMessage.Focus()
                            Exit Sub
                        End If
                    End If

                    If Info.InputArray.Edit.Visible Then
                        EditSpread.Focus()
                        Exit Sub
                    End If
                Else
                    ShiftIdex = -1

                    If Me.ControlsSpread.Sheets(0).Cells(RowIndex, HoldColumn).CanFocus Then
                        ShiftIdex = HoldColumn
                    End If

                    If ShiftIdex > -1 Then
                        Info.ControlsSpread_LeaveFocusNotAllowed = True
                        Me.ControlsSpread.Sheets(0).SetActiveCell(RowIndex, HoldColumn)
                        Exit Sub
                    End If
                End If
            ElseIf e.KeyCode = Keys.Down Then
                Dim HoldColumn As Integer
                Dim RowIndex As Integer
                Dim ShiftIdex As Integer

                HoldColumn = Me.ControlsSpread.Sheets(0).ActiveCell.Column.Index
                RowIndex = Me.ControlsSpread.Sheets(0).ActiveCell.Row.Index
                RowIndex -= 1

                Do
                    RowIndex += 1
                    If RowIndex > Me.ControlsSpread.Sheets(0).Rows.Count - 1 Then
                        Exit Do
                    End If
                    ShiftIdex = -1

                    If Me.ControlsSpread.Sheets(0).Cells(RowIndex, HoldColumn).CanFocus Then
                        ShiftIdex = HoldColumn
                    End If
                Loop Until (ShiftIdex > -1)

                If ShiftIdex > -1 Then
                    Info.ControlsSpread_LeaveFocusNotAllowed = True
                    Me.ControlsSpread.Sheets(0).SetActiveCell(RowIndex, HoldColumn)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans in row order: first the rest of the active row from the active column, then every
    ''' later row from column 0. For example, from (2,3), with nothing focusable at or right of
    ''' column 3 in row 2 and column 1 of row 3 focusable, the cell moves to (3,1). If no cell is
    ''' found, the active cell is unchanged.
    ''' </summary>
    Public Sub EditSpreadFindActiveCell()
        Dim HoldColumn As Integer
        Dim RowIndex As Integer
        Dim ShiftIdex As Integer

        If IsNothing(EditSpread.Sheets(0).ActiveCell) Then
            Exit Sub
        End If

        HoldColumn = EditSpread.Sheets(0).ActiveCell.Column.Index
        RowIndex = EditSpread.Sheets(0).ActiveCell.Row.Index
        ShiftIdex = -1

        For i As Integer = RowIndex To EditSpread.Sheets(0).Rows.Count - 1
            For j As Integer = HoldColumn To EditSpread.Sheets(0).Columns.Count - 1
                If EditSpread.Sheets(0).Cells(i, j).CanFocus Then
                    ShiftIdex = j
                    Exit For
                End If
            Next
            If ShiftIdex > -1 Then
                HoldColumn = ShiftIdex
                RowIndex = i
                Exit For
            End If
            ' Resetting to column 0 here makes every row after the first scan from its start.
            HoldColumn = 0
        Next

        If ShiftIdex > -1 Then
            EditSpread.Sheets(0).SetActiveCell(RowIndex, HoldColumn)
        End If

    End Sub

    ''' <summary>
    ''' Same row-order forward search as EditSpreadFindActiveCell, applied to ControlsSpread's first
    ''' sheet.
    ''' </summary>
    Public Sub ControlsSpreadFindActiveCell()
        Dim HoldColumn As Integer
        Dim RowIndex As Integer
        Dim ShiftIdex As Integer

        HoldColumn = Me.ControlsSpread.Sheets(0).ActiveCell.Column.Index
        RowIndex = Me.ControlsSpread.Sheets(0).ActiveCell.Row.Index
        ShiftIdex = -1

        For i As Integer = RowIndex To Me.ControlsSpread.Sheets(0).Rows.Count - 1
            For j As Integer = HoldColumn To Me.ControlsSpread.Sheets(0).Columns.Count - 1
                If Me.ControlsSpread.Sheets(0).Cells(i, j).CanFocus Then
                    ShiftIdex = j
                    Exit For
                End If
            Next
            If ShiftIdex > -1 Then
                HoldColumn = ShiftIdex
                RowIndex = i
                Exit For
            End If
            HoldColumn = 0

        Next

        If ShiftIdex > -1 Then
            Me.ControlsSpread.Sheets(0).SetActiveCell(RowIndex, HoldColumn)
        End If

    End Sub

    ''' <summary>
    ''' Mirrors ControlsSpread_GotFocus: it shows the ControlsSpreadIndicator renderer and moves the
    ''' active cell to the next focusable cell.
    ''' </summary>
    Private Sub EditSpread_GotFocus(sender As Object, e As EventArgs) Handles EditSpread.GotFocus
        Dim SolidFocusRenderer As FarPoint.Win.Spread.SolidFocusIndicatorRenderer

        SolidFocusRenderer = New FarPoint.Win.Spread.SolidFocusIndicatorRenderer(Color.Black, 2)
        Me.EditSpread.FocusRenderer = SolidFocusRenderer

        Me.EditSpread.FocusRenderer = New ControlsSpreadIndicator

        EditSpreadFindActiveCell()
    End Sub

    ''' <summary>
    ''' Uses its own one-shot flag, EditSpread_LeaveFocusNotAllowed, which is separate from the
    ''' ControlsSpread flag.
    ''' </summary>
    Private Sub EditSpread_LostFocus(sender As Object, e As EventArgs) Handles EditSpread.LostFocus
        If Info.EditSpread_LeaveFocusNotAllowed Then
            Info.EditSpread_LeaveFocusNotAllowed = False
            Me.EditSpread.Focus()
        Else
            Me.EditSpread.FocusRenderer = New DefaultFocusIndicatorRenderer()
        End If
    End Sub

    Private Sub EditSpread_DialogKey(sender As Object, e As DialogKeyEventArgs) Handles EditSpread.DialogKey
        ' Shift+Tab searches backward from one column left of the active cell, then through
        ' earlier rows from their last column. From (4,0), row 4 is skipped because the start
        ' column is -1, and row 3 is scanned from the right. If a focusable cell exists, the
        ' handler leaves the key to the spread. Only when none exists does it move focus to a
        ' visible ControlsSpread, setting that spread's leave flag first.
        If e.Shift = True AndAlso e.KeyCode = Keys.Tab Then
            Dim RowIndex As Integer
            Dim ColumnIndex As Integer
            Dim HoldColumnIndex As Integer

            HoldColumnIndex = -1
            RowIndex = Me.EditSpread.Sheets(0).ActiveCell.Row.Index
            ColumnIndex = Me.EditSpread.Sheets(0).ActiveCell.Column.Index - 1

            For i As Integer = RowIndex To 0 Step -1
                For j As Integer = ColumnIndex To 0 Step -1
                    If Me.EditSpread.Sheets(0).Cells(i, j).CanFocus Then
                        HoldColumnIndex = j
                        Exit For
                    End If
                Next
                If HoldColumnIndex > -1 Then
                    ColumnIndex = HoldColumnIndex
                    Exit For
                End If
                ColumnIndex = Me.EditSpread.Sheets(0).Columns.Count - 1
            Next

            If HoldColumnIndex = -1 Then
                If Info.InputArray.Controls.Visible Then
                    Info.ControlsSpread_LeaveFocusNotAllowed = True
                    Me.ControlsSpread.Focus()
                    Exit Sub
                End If
            End If
        Else
            ' Up scans the active column from the active row toward row 0 and sets the active cell
            ' at the first focusable row. When nothing is focusable the key is left to the spread.
            If e.KeyCode = Keys.Up Then
                Dim RowIndex As Integer
                Dim ColumnIndex As Integer
                Dim HoldColumnIndex As Integer

                ColumnIndex = Me.EditSpread.Sheets(0).ActiveCell.Column.Index
                RowIndex = Me.EditSpread.Sheets(0).ActiveCell.Row.Index
                RowIndex += 1

                Do
                    RowIndex -= 1
                    If RowIndex < 0 Then
                        Exit Do
                    End If
                    HoldColumnIndex = -1

                    If Me.EditSpread.Sheets(0).Cells(RowIndex, ColumnIndex).CanFocus Then
                        HoldColumnIndex = ColumnIndex
                    End If
                Loop Until (HoldColumnIndex > -1)

                If HoldColumnIndex > -1 Then
                    Info.EditSpread_LeaveFocusNotAllowed = True
                    Me.EditSpread.Sheets(0).SetActiveCell(RowIndex, ColumnIndex)
                    Exit Sub
                End If
            ElseIf e.KeyCode = Keys.Tab Then

                Dim RowIndex As Integer
                Dim ColumnIndex As Integer
                Dim HoldColumnIndex As Integer
                Dim HoldRowIndex As Integer

                HoldRowIndex = -1
                ColumnIndex = Me.EditSpread.Sheets(0).ActiveCell.Column.Index
                RowIndex = Me.EditSpread.Sheets(0).ActiveCell.Row.Index
                ' The start column moves past the active cell's span when that cell cannot take
                ' focus, or when the controls area is visible. For example, an active cell at
                ' column 2 with ColumnSpan 2 starts the search at column 4. In any other case the
                ' search starts at the active cell itself.
                If Me.EditSpread.Sheets(0).Cells(RowIndex, ColumnIndex).CanFocus = False Then
                    ColumnIndex += Me.EditSpread.Sheets(0).Cells(RowIndex, ColumnIndex).ColumnSpan
                ElseIf Info.InputArray.Controls.Visible Then
                    ColumnIndex += Me.EditSpread.Sheets(0).Cells(RowIndex, ColumnIndex).ColumnSpan
                End If

                HoldColumnIndex = -1

                ' Forward search in row order; ColumnIndex is reset to 0 after each row, so later
                ' rows are scanned from their first column.
                For i As Integer = RowIndex To Me.EditSpread.Sheets(0).Rows.Count - 1
                    For j As Integer = ColumnIndex To Me.EditSpread.Sheets(0).Columns.Count - 1
                        If Me.EditSpread.Sheets(0).Cells(i, j).CanFocus Then
                            HoldColumnIndex = j
                            Exit For
                        End If
                    Next
                    If HoldColumnIndex > -1 Then
                        ColumnIndex = HoldColumnIndex
                        HoldRowIndex = i
                        Exit For
                    End If
                    ColumnIndex = 0
                Next

                If HoldColumnIndex > -1 Then
                    Info.EditSpread_LeaveFocusNotAllowed = True
                    Me.EditSpread.Sheets(0).SetActiveCell(HoldRowIndex, ColumnIndex)
                    Exit Sub
                Else
                    ' When no focusable cell remains below, Tab passes focus to a visible
                    ' ControlsSpread. If that area is hidden, the key is left to the spread.
                    If Info.InputArray.Controls.Visible Then
                        Info.ControlsSpread_LeaveFocusNotAllowed = True
                        Me.ControlsSpread.Focus()
                        Exit Sub
                    End If
                End If

            ElseIf e.KeyCode = Keys.Down Then
                Dim RowIndex As Integer
                Dim ColumnIndex As Integer
                Dim HoldColumnIndex As Integer

                ColumnIndex = Me.EditSpread.Sheets(0).ActiveCell.Column.Index
                RowIndex = Me.EditSpread.Sheets(0).ActiveCell.Row.Index
                RowIndex -= 1

                Do
                    RowIndex += 1
                    If RowIndex > Me.EditSpread.Sheets(0).Rows.Count - 1 Then
                        Exit Do
                    End If
                    HoldColumnIndex = -1

                    If Me.EditSpread.Sheets(0).Cells(RowIndex, ColumnIndex).CanFocus Then
                        HoldColumnIndex = ColumnIndex
                    End If
                Loop Until (HoldColumnIndex > -1)

                If HoldColumnIndex > -1 Then
                    Info.EditSpread_LeaveFocusNotAllowed = True
                    Me.EditSpread.Sheets(0).SetActiveCell(RowIndex, ColumnIndex)
                End If
            End If
        End If
    End Sub

    Private Sub EditSpread_DragFillBlockCompleted(sender As Object, e As DragFillBlockCompletedEventArgs) Handles EditSpread.DragFillBlockCompleted
        Dim RowLimit As Integer

        RowLimit = e.RowEnd + e.NumberToCopy

        ' Here j walks rows and i walks columns. RowBegin to RowEnd is the source block and the
        ' NumberToCopy rows below it are filled, so RowBegin 2, RowEnd 3 and NumberToCopy 6 visit
        ' rows 2 to 9, marking every block column on each. Rows past the backing array are skipped.
        For j As Integer = e.RowBegin To RowLimit Step 1
            If (j < Info.InputArray.Edit.Array.RowCount) Then
                For i As Integer = e.ColumnBegin To e.ColumnEnd Step 1
                    Me.EditSpread.Sheets(0).Cells(j, i).BackColor = TesterParameters.SpreadSheetModified
                    Info.InputArray.Edit.Array.Cells(j, i).Text.Value.Current = Me.EditSpread.Sheets(0).Cells(j, i).Text
                    Info.InputArray.Edit.Array.Cells(j, i).isModifiedByUser = True
                Next
            End If
        Next
        ' Flags the array as a whole once the fill has been copied into the backing cells.
        Info.InputArray.Edit.Array.isModifiedByUser = True
    End Sub

    ''' <summary>
    ''' Escape closes the hosting form only while _ESCKeyClosesParentForm is True. It is handled on
    ''' KeyUp, after the key has been released.
    ''' </summary>
    Private Sub ControlsSpread_KeyUp(sender As Object, e As KeyEventArgs) Handles ControlsSpread.KeyUp
        If _ESCKeyClosesParentForm = True Then
            If e.KeyCode = Keys.Escape Then
                Me.ParentForm.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same Escape rule as ControlsSpread_KeyUp, applied while tbMessage has focus.
    ''' </summary>
    Private Sub tbMessage_KeyUp(sender As Object, e As KeyEventArgs) Handles tbMessage.KeyUp
        If _ESCKeyClosesParentForm = True Then
            If e.KeyCode = Keys.Escape Then
                Me.ParentForm.Close()
            End If
        End If
    End Sub

End Class
