' Shows model data from Info.InputArray in two FarPoint spreadsheet grids and handles user input
' on the edit grid. Public entry points called from other threads re-enter themselves on the
' control's UI thread through Invoke and swallow any exception from that call.
' UpdateSpreadSheetInputForm wraps UpdateEditSpread, which walks the model's Edit array cell by
' cell: UpdateEditSpreadCell copies the current text and SetupEditSpreadCellBackColor picks a
' color from the error, modified or file state. SetupControlsSpread rebuilds the controls grid
' from the Controls array by clearing it, resizing it, and then setting up each row, column and
' cell. The click and key-up handlers edit the same model cells that these update methods read, so
' grid and model stay in step.
Option Explicit On
Imports System.IO
Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Callable from any thread; off the UI thread it calls itself again through
    ''' dSetActiveCell_Invoke, and any exception from that marshalled call is discarded.
    ''' </summary>
    Public Sub SetActiveCell_Invoke(ByVal ActiveRowIdx As Integer, ByVal ActiveColumnIdx As Integer)
        If Me.InvokeRequired Then
            Dim d As New dSetActiveCell_Invoke(AddressOf SetActiveCell_Invoke)
            Try
                ' Invoke blocks the calling thread until the UI thread has run the call.
                Me.Invoke(d, New Object() {ActiveRowIdx, ActiveColumnIdx})
            Catch ex As System.Exception
            End Try
        Else
            ' Only the first sheet is addressed here, as in every method that touches EditSpread.
            EditSpread.Sheets(0).SetActiveCell(ActiveRowIdx, ActiveColumnIdx)
        End If

    End Sub

    ''' <summary>
    ''' Called off the UI thread, this marshals the update and returns its result, or False when
    ''' the marshalled call throws.
    ''' </summary>
    Public Function UpdateSpreadSheetInputForm(ByRef tbEditStatus As TextBox, ByVal PerformMouseCursors As Boolean) As Boolean

        If Me.InvokeRequired Then
            Dim d As New dUpdateSpreadSheetInputForm(AddressOf UpdateSpreadSheetInputForm)
            Try
                ' The Boolean returned by the UI-thread run is passed back through Invoke's Object
                ' result.
                Return CBool(Me.Invoke(d, New Object() {tbEditStatus, PerformMouseCursors}))
            Catch ex As System.Exception
            End Try
        Else

            ' Starts True and is cleared only when layout suspension, the cursor change or the
            ' cell update throws.
            Dim Succeeded As Boolean = True
            Try
                ' Layout is suspended before the per-cell writes and resumed in a separate Try
                ' below, so layout resumes even when the update failed.
                EditSpread.SuspendLayout()
                If PerformMouseCursors Then
                    ' The save-and-wait call is paired with the restore call further down, which
                    ' runs whether or not the update succeeded, so the saved cursor is always
                    ' restored when PerformMouseCursors is True.
                    ClassCursor.Instance().SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.SaveCursorCurrentAndSetWaitCursor)
                End If

                ' Fills every grid cell from the model and recolors it.
                UpdateEditSpread(tbEditStatus)
            Catch ex As Exception
                Succeeded = False
            End Try

            Try
                EditSpread.ResumeLayout()
                ' After layout resumes, any selection on the sheet is cleared so the refreshed
                ' grid shows no highlighted range.
                EditSpread.Sheets(0).ClearSelection()
            Catch ex As Exception

            End Try
            If PerformMouseCursors Then
                ClassCursor.Instance().SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.RestoreCurrentCursorAndClearSaveCursorCurrent)
            End If
            ' Only the first Try decides the result; failures in ResumeLayout or ClearSelection do
            ' not change it.
            Return Succeeded

        End If

    End Function

    ''' <summary>
    ''' Writes caller-supplied strings straight into the grid without touching the model or the cell
    ''' colors; any exception, such as one from a bad index, is discarded.
    ''' </summary>
    Public Sub UpdateEditSpreadCell(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer, ByVal Text As String, ByVal Value As String)
        If Me.InvokeRequired Then
            Dim d As New dUpdateEditSpreadCell(AddressOf UpdateEditSpreadCell)
            Try
                Me.Invoke(d, New Object() {RowIdx, ColumnIdx, Text, Value})
            Catch ex As System.Exception
            End Try
        Else
            Try
                EditSpread.Sheets(0).Cells(RowIdx, ColumnIdx).Text = Text
                EditSpread.Sheets(0).Cells(RowIdx, ColumnIdx).Value = Value
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' The loop bounds come from the model's Rows and Columns lengths, not from the sheet's
    ''' RowCount or ColumnCount. The grid is left unchanged when InputArray, Rows or Columns is
    ''' Nothing or has zero length.
    ''' </summary>
    Public Sub UpdateEditSpread(ByRef tbEditStatus As TextBox)

        If Not IsNothing(Info.InputArray) Then

            'Update EditSpread with data.  The data could come from a file, device, or another
            'place such as a database, etc.
            If Not IsNothing(Info.InputArray.Edit.Array.Rows) AndAlso Not IsNothing(Info.InputArray.Edit.Array.Columns) Then

                If Info.InputArray.Edit.Array.Rows.Length > 0 AndAlso Info.InputArray.Edit.Array.Columns.Length > 0 Then

                    ' Row-major order: a 3-row by 2-column model gives six calls, (0,0), (0,1),
                    ' (1,0), (1,1), (2,0), (2,1).
                    For RowIdx As Integer = 0 To Info.InputArray.Edit.Array.Rows.Length - 1

                        For ColumnIdx As Integer = 0 To Info.InputArray.Edit.Array.Columns.Length - 1

                            'Set the value in edit spread and modify the color if the data is different because it was modified by the user.
                            UpdateEditSpreadCell(RowIdx, ColumnIdx)

                        Next

                    Next

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Does no marshalling itself; in this file it is reached through UpdateEditSpread. Text comes
    ''' from the model cell's Text.Value.Current, and the color is decided afterwards from that same
    ''' cell's state.
    ''' </summary>
    Public Sub UpdateEditSpreadCell(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer)
        Dim c As FarPoint.Win.Spread.Cell = EditSpread.Sheets(0).Cells(RowIdx, ColumnIdx)
        c.Text = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current
        Me.SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, c)

    End Sub

    ''' <summary>
    ''' Priority order: an error (HasError True or a non-empty ErrorMsg) uses ErrorBackColor;
    ''' otherwise a modified cell uses SpreadSheetModified; otherwise the model's BackColor string
    ''' is used, unless it is Nothing or equals the DoNotChangeColor sentinel.
    ''' </summary>
    Public Sub SetupEditSpreadCellBackColor(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer, ByRef cell As FarPoint.Win.Spread.Cell)

        ' A cell with HasError False but a non-empty ErrorMsg falls past this block into the error
        ' coloring at the end.
        If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).HasError = False Then
            'No error
            'Check to see if there is an error message, if not reset back color to default
            If IsNothing(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorMsg) OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorMsg.Length = 0 Then
                ' Example: HasError False, ErrorMsg empty and IsModified True gives
                ' SpreadSheetModified, whatever the model's BackColor string holds.
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).IsModified Then
                    'The old value and new value are different so mark the cell with a warning color
                    cell.BackColor = TesterParameters.SpreadSheetModified
                Else
                    'Set the cell back color to the type specified in the file
                    If IsNothing(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).BackColor) OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).BackColor = TesterParameters.DoNotChangeColor.ToString Then
                        'do nothing
                    ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Category = InfoStruct.Categories.Selection _
                                AndAlso Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).IsModified = True Then
                        cell.BackColor = TesterParameters.SpreadSheetModified
                    Else
                        ' The color is applied only when CheckColorByArgbOrKnownName returns True;
                        ' an unparsable string leaves the cell's current color, and msg is not
                        ' read afterwards.
                        Dim BackColor As Color = Nothing : Dim msg As String = ""
                        If CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).BackColor, BackColor, msg) Then
                            cell.BackColor = BackColor
                        End If
                    End If
                End If
                ' Leaving here keeps cells without errors from reaching the error coloring below.
                Exit Sub
            End If
        End If
        'Else there was an error or the ErrorMsg has a message.
        Dim ErrorBackColor As Color = Nothing
        Dim ErrorBackColorMsg As String = ""
        ' When the ErrorBackColor string cannot be parsed, the cell keeps whatever color it
        ' already had.
        If CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorBackColor, ErrorBackColor, ErrorBackColorMsg) Then
            cell.BackColor = ErrorBackColor
        End If
    End Sub
    ''' <summary>
    ''' Uses the same rule as BackColor: a ForeColor that is Nothing or equals the DoNotChangeColor
    ''' sentinel leaves the cell's fore color untouched, and so does an unparsable string.
    ''' </summary>
    Public Sub SetupEditSpreadCellForeColor(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer, ByRef cell As FarPoint.Win.Spread.Cell)

        If Not IsNothing(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ForeColor) AndAlso Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ForeColor <> TesterParameters.DoNotChangeColor.ToString Then
            Dim ForeColor As Color = Nothing
            If CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ForeColor, ForeColor, "") Then
                cell.ForeColor = ForeColor
            End If
        End If

    End Sub

    ''' <summary>
    ''' The bounds here come from the sheet's RowCount and ColumnCount, the reverse of
    ''' UpdateEditSpread, so the model array must be at least as large as the sheet. No coloring is
    ''' done.
    ''' </summary>
    Public Sub UpdateEditSpreadValues()
        'This updates the edit spread cells with the data from the input array
        'Only the Text is set, not the Value.
        For RowIdx As Integer = 0 To EditSpread.Sheets(0).RowCount - 1
            For ColumnIdx As Integer = 0 To EditSpread.Sheets(0).ColumnCount - 1
                EditSpread.Sheets(0).Cells(RowIdx, ColumnIdx).Text = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuild order matters: the grid is cleared to zero rows and columns, then resized from the
    ''' model, given headers and zoom, and finally filled cell by cell.
    ''' </summary>
    Public Sub SetupControlsSpread()

        If Me.Info.InputArray.Edit.Visible = True Then
            'Prevent the "Tab" key from moving off to the next cell

            Dim IMap As New FarPoint.Win.Spread.InputMap
            ' Whether Tab is suppressed depends on the Edit section's visibility, not on the
            ' Controls section's; the mapping goes into the map used when the grid contains the
            ' focused control.
            Me.ControlsSpread.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused).Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        End If

        'For the controls spread
        Dim fpGridLine As New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, Color.White, System.Drawing.SystemColors.ControlLightLight, System.Drawing.SystemColors.ControlDark, 4)

        ' A second GridLine object with identical settings is used for the vertical lines.
        Dim fpGridLine2 As New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, Color.White, System.Drawing.SystemColors.ControlLightLight, System.Drawing.SystemColors.ControlDark, 4)
        Me.ControlsSpread.Sheets(0).HorizontalGridLine = fpGridLine
        Me.ControlsSpread.Sheets(0).VerticalGridLine = fpGridLine2
        Me.ControlsSpread.FocusRenderer = New FarPoint.Win.Spread.DefaultFocusIndicatorRenderer

        'with Spread, .AutoUpdateNotes must be false before changing the strings for Note and Note.Label

        ControlsSpread.Sheets(0).AutoUpdateNotes = False

        ' Setting both counts to zero and refreshing drops every cell from an earlier build, so
        ' cell types, notes and colors do not carry over into the new layout.
        ControlsSpread.Sheets(0).RowCount = 0

        ControlsSpread.Sheets(0).ColumnCount = 0

        Me.ControlsSpread.Refresh()

        ' Set False again after the refresh, before SetupControlsSpreadCell writes the notes.
        ControlsSpread.Sheets(0).AutoUpdateNotes = False

        ' Rows and Columns are not checked for Nothing here, unlike in UpdateEditSpread.
        ControlsSpread.Sheets(0).RowCount = Me.Info.InputArray.Controls.Array.Rows.Length
        ControlsSpread.Sheets(0).ColumnCount = Me.Info.InputArray.Controls.Array.Columns.Length
        Me.SetupControlsSpreadRowHeaders()
        Me.SetupControlsSpreadColumnHeaders()

        ControlsSpread.Sheets(0).ZoomFactor = Me.Info.InputArray.Controls.ZoomFactor

        ' The column setup sits inside the row loop, so each column's width is applied once per
        ' row; 4 rows by 3 columns gives 12 column calls with the same result as 3.
        For rowidx As Integer = 0 To Me.Info.InputArray.Controls.Array.Rows.Length - 1
            Me.SetupControlsSpreadRow(rowidx)

            For colidx As Integer = 0 To Me.Info.InputArray.Controls.Array.Columns.Length - 1
                Me.SetupControlsSpreadColumn(colidx)

                Me.SetupControlsSpreadCell(rowidx, colidx)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Copies the row header visibility from the Controls model.
    ''' </summary>
    Public Sub SetupControlsSpreadRowHeaders()

        ControlsSpread.Sheets(0).RowHeader.Visible = Me.Info.InputArray.Controls.Array.RowHeader.Visible

    End Sub

    ''' <summary>
    ''' Copies the column header visibility from the Controls model.
    ''' </summary>
    Public Sub SetupControlsSpreadColumnHeaders()

        ControlsSpread.Sheets(0).ColumnHeader.Visible = Me.Info.InputArray.Controls.Array.ColumnHeader.Visible

    End Sub


    ''' <summary>
    ''' A negative model height leaves the grid's height unchanged; zero is applied, so -1 keeps the
    ''' current height while 0 sets the row height to zero.
    ''' </summary>
    Public Sub SetupControlsSpreadRow(ByVal RowIdx As Integer)
        Dim rowFP As FarPoint.Win.Spread.Row
        rowFP = ControlsSpread.Sheets(0).Rows(RowIdx)

        If Me.Info.InputArray.Controls.Array.Rows(RowIdx).Height >= 0 Then
            rowFP.Height = Me.Info.InputArray.Controls.Array.Rows(RowIdx).Height
        End If

    End Sub

    ''' <summary>
    ''' Width follows the same rule: negative means leave unchanged, and zero is applied.
    ''' </summary>
    Public Sub SetupControlsSpreadColumn(ByVal ColumnIdx As Integer)

        Dim columnFP As FarPoint.Win.Spread.Column
        columnFP = ControlsSpread.Sheets(0).Columns(ColumnIdx)

        If Me.Info.InputArray.Controls.Array.Columns(ColumnIdx).Width >= 0 Then
            columnFP.Width = Me.Info.InputArray.Controls.Array.Columns(ColumnIdx).Width
        End If

    End Sub

    ''' <summary>
    ''' Sets the cell type first, then the colors, then the text, note and locked state. The plain
    ''' text is skipped only when a combo box was built, because the combo already chose its
    ''' displayed item.
    ''' </summary>
    Public Sub SetupControlsSpreadCell(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer)

        Dim SplitItems() As String = Nothing
        Dim comboboxct As FarPoint.Win.Spread.CellType.ComboBoxCellType
        ' m is the index of the dropdown item matching the current value; -1 means nothing has
        ' matched yet.
        Dim m As Integer = -1
        Dim i As Integer
        Dim buttonCT As FarPoint.Win.Spread.CellType.ButtonCellType


        Dim cellFP As FarPoint.Win.Spread.Cell
        cellFP = ControlsSpread.Sheets(0).Cells(RowIdx, ColumnIdx)

        'Type
        'Update CellType in cellFP
        If Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.DropDown Then
            ' A dropdown whose item list is blank gets no combo box; it keeps its existing cell
            ' type and receives the plain current text further down.
            If Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Text.Array.Trim.Length > 0 Then
                ' Items are separated by "|", trimmed, and compared with the current value
                ' ignoring case; the loop never exits early, so the last match wins. For " Low |
                ' High |low" with current "LOW", the items are Low, High and low, and m ends at 2.
                SplitItems = Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Text.Array.Split(CChar("|"))
                m = -1
                For i = 0 To SplitItems.Length - 1
                    SplitItems(i) = SplitItems(i).Trim
                    If Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current.ToUpper = SplitItems(i).ToUpper Then
                        m = i
                    End If
                Next
                ' When no item matches, the first item is shown.
                If m = -1 Then
                    m = 0
                End If

                comboboxct = New FarPoint.Win.Spread.CellType.ComboBoxCellType
                comboboxct.Items = SplitItems
                cellFP.CellType = comboboxct
                ' Because comboboxct is now set, the plain-text assignment further down is
                ' skipped.
                cellFP.Text = SplitItems(m)
            End If

        ElseIf Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.Button Then
            ' The button caption is the model's current value, and TwoState False gives a push
            ' button rather than a toggle.
            buttonCT = New FarPoint.Win.Spread.CellType.ButtonCellType
            buttonCT.Text = Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current
            buttonCT.TwoState = False
            cellFP.CellType = buttonCT
            ' A cell whose Operation carries EnableDisableControlButtons gets a grayed caption.
            If Not IsNothing(Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Operation.EnableDisableControlButtons) Then
                buttonCT.TextColor = Color.LightGray
            End If
        ElseIf Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.None Then
            'do nothing
        End If

        'Color
        'Update BackColor in cellFP
        If Not IsNothing(Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).BackColor) _
                AndAlso Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).BackColor <> TesterParameters.DoNotChangeColor.ToString Then
            ' Colors follow the same rule as the edit grid: Nothing or the sentinel leaves the
            ' color alone, and only a string that CheckColorByArgbOrKnownName accepts is applied.
            Dim BackColor As Color = Nothing
            If CheckColorByArgbOrKnownName(Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).BackColor, BackColor, "") Then
                cellFP.BackColor = BackColor
            End If
        End If
        'Update ForeColor in cellFP
        If Not IsNothing(Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).ForeColor) _
        AndAlso Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).ForeColor <> TesterParameters.DoNotChangeColor.ToString Then
            Dim ForeColor As Color = Nothing
            If CheckColorByArgbOrKnownName(Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).ForeColor, ForeColor, "") Then
                cellFP.ForeColor = ForeColor
            End If
        End If

        'Text
        'Update Text in cellFP
        If IsNothing(comboboxct) Then cellFP.Text = Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current

        'Update Note in cellFP
        cellFP.Note = Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Note

        ' The locked state is copied from the model cell.
        cellFP.Locked = Info.InputArray.Controls.Array.Cells(RowIdx, ColumnIdx).Locked

    End Sub

    ''' <summary>
    ''' After setting the Cut menu item, at most one branch runs: add a row when the last row is
    ''' clicked, open the text editor on Ctrl-click, clear a warning, or refind the active cell when
    ''' the clicked cell cannot take focus.
    ''' </summary>
    Private Sub EditSpread_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles EditSpread.CellClick


        If e.RowHeader = True Then
            ' Cut is disabled for clicks on the row header and enabled everywhere else.
            ContextMenuStrip1.Items.Item("CutToolStripMenuItem1").Enabled = False
        Else
            ContextMenuStrip1.Items.Item("CutToolStripMenuItem1").Enabled = True
        End If

        ' Skips all handling when the sheet has no cells.
        If Not IsNothing(EditSpread.Sheets(0).Cells) AndAlso EditSpread.Sheets(0).RowCount > 0 AndAlso EditSpread.Sheets(0).ColumnCount > 0 Then
            ' With AutoRowEnabled, a click on the last row moves the active cell to column 0 of
            ' that row and adds one row; the Ctrl key state decides AddRowEditSpread's second
            ' flag.
            If Info.InputArray.Edit.AutoRowEnabled = True AndAlso e.Row = EditSpread.ActiveSheet.RowCount - 1 Then
                'Selected the last row
                EditSpread.ActiveSheet.SetActiveCell(EditSpread.Sheets(0).RowCount - 1, 0)
                If My.Computer.Keyboard.CtrlKeyDown = True Then
                    AddRowEditSpread(True, True, 1)
                Else
                    AddRowEditSpread(True, False, 1)
                End If

            ElseIf My.Computer.Keyboard.CtrlKeyDown = True AndAlso EditSpread.ActiveSheet.GetCellType(e.Row, e.Column).ToString = "TextCellType" Then

                ' Ctrl-clicks on locked cells do nothing.
                If EditSpread.Sheets(0).Cells(e.Row, e.Column).Locked = True Then

                Else
                    ' In columns after the first, the cell's text is passed as both editor
                    ' arguments; in column 0 the second argument is an empty string. Either way,
                    ' the editor's result is written into the grid.
                    If e.Column - 1 >= 0 Then

                        EditSpread.ActiveSheet.SetText(e.Row, e.Column, EditCellInTextEditor(EditSpread.Sheets(0).GetText(e.Row, e.Column),
                                                  EditSpread.Sheets(0).GetText(e.Row, e.Column), Info.InputArray.Edit.Array.Cells(e.Row, e.Column)._ReadOnly))
                        If Info.InputArray.Edit.Array.Cells(e.Row, e.Column)._ReadOnly = False Then
                            ' The model takes the new text from the grid only when the cell is not
                            ' read-only, and the cell is then colored as modified.
                            Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text
                            EditSpread.Sheets(0).Cells(e.Row, e.Column).BackColor = TesterParameters.SpreadSheetModified
                        End If
                    Else
                        EditSpread.ActiveSheet.SetText(e.Row, e.Column, EditCellInTextEditor(EditSpread.Sheets(0).GetText(e.Row, e.Column),
                                                  "", Info.InputArray.Edit.Array.Cells(e.Row, e.Column)._ReadOnly))
                        If Info.InputArray.Edit.Array.Cells(e.Row, e.Column)._ReadOnly = False Then
                            ' This is the same write-back as the other branch, for column 0.
                            Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text
                            EditSpread.Sheets(0).Cells(e.Row, e.Column).BackColor = TesterParameters.SpreadSheetModified
                        End If
                    End If

                End If


            ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).HasError = True _
                        OrElse (Not IsNothing(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).ErrorMsg) _
                                AndAlso Info.InputArray.Edit.Array.Cells(e.Row, e.Column).ErrorMsg.Length > 0) Then
                'User clicked on a error/warning message.  The message is in the current or next column.
                'Clear the error in the InputArray cell and restore the EditSpread cell color and text from the InputArray.

                If EditSpread.Sheets(0).Cells(e.Row, e.Column).BackColor = TesterParameters.TextWarning Then
                    'Current(same) cell has a warning,
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).HasError = False
                    ' Clearing ErrorMsg and ErrorBackColor along with HasError sends the cell down
                    ' the non-error path in SetupEditSpreadCellBackColor the next time it is
                    ' colored.
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).ErrorMsg = ""
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).ErrorBackColor = ""

                    ' The color is restored from the model's BackColor without a sentinel check,
                    ' so it is applied only if CheckColorByArgbOrKnownName accepts the string.
                    Dim c As FarPoint.Win.Spread.Cell = EditSpread.Sheets(0).Cells(e.Row, e.Column)
                    Dim BackColor As Color = Nothing : Dim msg As String = ""
                    If CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).BackColor, BackColor, msg) Then
                        c.BackColor = BackColor
                    End If
                    c.Text = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current
                ElseIf EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).BackColor = TesterParameters.TextWarning Then
                    'Next cell has a warning, 
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).HasError = False
                    ' The error is cleared on the clicked cell's model entry, while the grid color
                    ' and text are restored from the model cell in the next column.
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).ErrorMsg = ""
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).ErrorBackColor = ""

                    Dim c As FarPoint.Win.Spread.Cell = EditSpread.Sheets(0).Cells(e.Row, e.Column + 1)
                    Dim BackColor As Color = Nothing : Dim msg As String = ""
                    If CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).BackColor, BackColor, msg) Then
                        c.BackColor = BackColor
                    End If
                    c.Text = Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Current

                End If

            ElseIf EditSpread.Sheets(0).Cells(e.Row, e.Column).CanFocus = False Then
                'ColumnSpan might make the cell not focusable.
                EditSpreadFindActiveCell()
            End If
        End If

    End Sub

    ''' <summary>
    ''' On the UI thread, rows outside 0 to RowCount-1 are ignored; only the row index is
    ''' range-checked.
    ''' </summary>
    Public Sub SetCellBackColor(ByVal Row As Integer, ByVal col As Integer, ByVal bColor As Color)
        'This is needed for the Barcode thread because it cannot access the method SetBackColor
        'of the EditSpread.  The UpdateEditSpread is the only form that can access the EditSpread
        'so this methad allows the Barcode thread to communicate with the UpdateEditSpread form safely
        'using Invoke which will marshal the data from the background thread to the form's thread.
        If Me.InvokeRequired Then
            Dim d As New dSetCellBackColor(AddressOf SetCellBackColor)
            Try
                ' The Color is boxed into the argument array and unboxed by the marshalled call.
                Me.Invoke(d, New Object() {Row, col, bColor})
            Catch ex As System.Exception
            End Try
        Else
            If Row >= 0 AndAlso Row < EditSpread.Sheets(0).RowCount Then
                EditSpread.Sheets(0).Cells(Row, col).BackColor = bColor
            End If
        End If

    End Sub


    Private Sub EditSpread_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EditSpread.KeyUp

        If Info.InputArray.Edit.AutoRowEnabled = True AndAlso e.Control AndAlso (e.KeyCode = Keys.V) Then
            ' A code has just been pasted into a new row.
            EditSpread.Sheets(0).RowHeader.Rows(EditSpread.Sheets(0).RowCount - 1).Font = New System.Drawing.Font("MS Sans Serif", 14.0!, System.Drawing.FontStyle.Regular)
            ' Marks the last row's header with a larger "*" and clears and unlocks its first cell,
            ' so a paste made too early leaves an empty, editable entry row.
            EditSpread.Sheets(0).RowHeader.Rows(EditSpread.Sheets(0).RowCount - 1).Label = "*"
            ' In case they copied and pasted before they were supposed to.
            With EditSpread.Sheets(0).Cells(EditSpread.Sheets(0).RowCount - 1, 0)
                .Text = ""
                .Note = ""
                .Locked = False
            End With
            ' Returning here keeps Ctrl+V from reaching the Enter handling below.
            Exit Sub

        ElseIf _ESCKeyClosesParentForm = True AndAlso e.KeyCode = Keys.Escape Then
            ' Escape closes the parent form only when _ESCKeyClosesParentForm is set.
            ParentForm.Close()
            Exit Sub
        End If

        ' Enter is handled only when the Controls section is hidden and the active model cell has
        ' RaisesEvent set.
        If e.KeyCode = Keys.Enter AndAlso Info.InputArray.Controls.Visible = False AndAlso
                Info.InputArray.Edit.Array.Cells(EditSpread.Sheets(0).ActiveRowIndex, EditSpread.Sheets(0).ActiveColumnIndex).RaisesEvent Then
            'User hit enter/return key AND the "ControlsSpread" window is not visible.
            Dim t As Integer = -1
            ' Scans the active column from the top for the first cell that is unlocked, not
            ' read-only and has ColumnSpan above zero, and whose grid text is blank. Example: rows
            ' 0 and 1 filled and row 2 empty gives t = 2, and the active cell moves there.
            For i2 As Integer = 0 To EditSpread.Sheets(0).RowCount - 1
                If Info.InputArray.Edit.Array.Cells(i2, EditSpread.Sheets(0).ActiveColumnIndex).Locked = False AndAlso
                        Info.InputArray.Edit.Array.Cells(i2, EditSpread.Sheets(0).ActiveColumnIndex)._ReadOnly = False AndAlso
                            Info.InputArray.Edit.Array.Cells(i2, EditSpread.Sheets(0).ActiveColumnIndex).ColumnSpan > 0 Then

                    If EditSpread.Sheets(0).Cells(i2, EditSpread.Sheets(0).ActiveColumnIndex).Text.Trim.Length = 0 Then
                        t = i2
                        Exit For
                    End If
                End If

            Next
            If t >= 0 Then
                EditSpread.Sheets(0).SetActiveCell(t, EditSpread.Sheets(0).ActiveColumnIndex)
            Else
                ' The event is raised only while Key.Valid is False; SetItems stores the active
                ' row, column and key code before RaiseEvent, so handlers can read them from
                ' Info.EventInfo.
                If Info.EventInfo.EditSpreadKeyUp.Key.Valid = False Then
                    Info.EventInfo.EditSpreadKeyUp.Key.SetItems(True, False, EditSpread.Sheets(0).ActiveRowIndex, EditSpread.Sheets(0).ActiveColumnIndex, e.KeyCode)
                    RaiseEvent EditSpreadKeyUpEvent()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes each string as one line to the named file in the application's startup folder.
    ''' </summary>
    Public Sub SaveErrorListToCSVFile(ByVal CNAErrorList As List(Of String), ByVal Filename As String)

        Dim f As TextWriter = Nothing
        Dim fs As System.IO.Stream = Nothing
        'Try to open the file, default is to create if not existing, if exists, delete data.

        Try
            ' FileMode.Create truncates an existing file, so an empty list leaves an empty file.
            fs = New FileStream(Application.StartupPath & "\" & Filename, FileMode.Create, FileAccess.Write)
            f = New StreamWriter(fs)
            If CNAErrorList.Count > 0 Then
                For i As Integer = 0 To CNAErrorList.Count - 1
                    ' Each list entry is written as one line.
                    f.WriteLine(CNAErrorList.Item(i))
                Next
            End If
        Catch x As Exception
        End Try
        If Not IsNothing(f) Then
            ' Closing the writer flushes the buffered lines; the stream is then closed too, and
            ' whichever objects were opened are closed even after an exception.
            f.Close()
        End If
        If Not IsNothing(fs) Then
            fs.Close()
        End If

    End Sub

End Class
