' Handles row deletion, cell-button clicks and combo selections for the EditSpread sheet of the
' SpreadSheetInput control, and keeps the Info.InputArray.Edit.Array model (its Cells and Rows
' arrays) matching what the sheet shows. Each handler first reads or changes the sheet, then
' writes the matching value into the model cell, so the model's Text.Value.Current follows the
' sheet while Orginal holds the value it is compared against. Checkbox clicks also recolour
' buttons on ControlsSpread from settings held in the model, and button and checkbox clicks pass
' the clicked position to Info.EventInfo before raising the control's events.
' SetupSpreadSheetInputForm lays out the message box, the controls column and the edit sheet; it
' and DeleteRowsEditSpread re-run themselves on the UI thread through Invoke when called from
' another thread. A separate helper writes an error list to a text file in the application's
' startup folder.
Imports System.IO

Imports SoldaBex.SpreadSheetInput.InfoStruct

Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

#Region "Declare Public Info Variables"

#End Region

#Region "Declare Parent Class Events To Be Raised"

#End Region

#Region "Delegates"

    ''' <summary>
    ''' Removes every scanned sheet row that has at least one selected cell, then rebuilds the
    ''' model's Cells and Rows arrays without those rows, so that model row indices keep matching
    ''' sheet row indices. Callers should expect the undo and redo lists to be empty afterwards.
    ''' </summary>
    Public Sub DeleteRowsEditSpread()
        ' From another thread the call is re-posted to the UI thread through Invoke with no
        ' arguments; any exception from that call is caught and dropped, so the caller gets no
        ' sign of failure.
        If Me.InvokeRequired Then
            Dim d As New dDeleteRowsEditSpread(AddressOf DeleteRowsEditSpread)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception
            End Try
        Else
            Dim DeletedRowCount As Integer
            ' Holds the column widths, one entry per column.
            Dim ColumnWidth(EditSpread.ActiveSheet.ColumnCount - 1) As Integer

            DeletedRowCount = 0
            Dim YStart As Integer = -1
            ' One flag per sheet row. A row is marked as soon as any of its cells is selected, and
            ' the Exit For below stops the column scan, so each row adds at most one to
            ' DeletedRowCount. The scan stops at RowCount - 2, so the last sheet row is never
            ' marked here.
            Dim RowSelected(EditSpread.ActiveSheet.RowCount - 1) As Boolean
            For YLoop As Integer = 0 To EditSpread.ActiveSheet.RowCount - 2
                For XLoop As Integer = 0 To EditSpread.ActiveSheet.ColumnCount - 1
                    If EditSpread.ActiveSheet.IsSelected(YLoop, XLoop) Then
                        DeletedRowCount += 1
                        RowSelected(YLoop) = True
                        ' The lowest selected row and the count are kept, and each selected row
                        ' is marked for removal. Example: rows 3, 4 and 5 selected give
                        ' YStart 3 and a count of 3.
                        If (YLoop < YStart) Or (YStart = -1) Then
                            YStart = YLoop
                        End If
                        Exit For
                    End If
                Next
            Next

            ' When no row was selected nothing happens, not even the model rebuild.
            If DeletedRowCount <> 0 Then
                'Avoid the FarPoint Bug That Screws Up Row Heights When Deleting Rows
                For ColumnWidthLoop As Integer = 0 To EditSpread.ActiveSheet.ColumnCount - 1
                    ColumnWidth(ColumnWidthLoop) = EditSpread.ActiveSheet.GetColumnWidth(ColumnWidthLoop)
                Next

                ' Rows are removed from the bottom up because each RemoveRows shifts the rows
                ' below it up by one. Example: with rows 2 and 5 marked, removing 5 first leaves
                ' row 2 where it was; removing 2 first would move the old row 5 to index 4 and the
                ' wrong row would be removed next.
                For RemoveLoop As Integer = RowSelected.Length - 1 To 0 Step -1
                    If RowSelected(RemoveLoop) Then
                        EditSpread.ActiveSheet.RemoveRows(RemoveLoop, 1)
                    End If
                Next
                ' The active cell moves to the row above the first removed row, or stays on row 0
                ' when that row was at the top.
                If YStart = 0 Then
                    EditSpread.ActiveSheet.SetActiveCell(YStart, 0)
                Else
                    EditSpread.ActiveSheet.SetActiveCell(YStart - 1, 0)
                End If

                ' The widths saved before the removal are written back column by column; the array
                ' was sized from ColumnCount before the removal, and removing rows leaves the
                ' column count as it was, so the indices line up.
                For ColumnWidthLoop As Integer = 0 To EditSpread.ActiveSheet.ColumnCount - 1
                    EditSpread.ActiveSheet.SetColumnWidth(ColumnWidthLoop, ColumnWidth(ColumnWidthLoop))
                Next

                ' Both lists are emptied, so no edit made before the removal can be undone or
                ' redone afterwards. A failure here is caught and ignored, and the model rebuild
                ' below still runs.
                Try
                    If Not IsNothing(EditSpread.GetRootWorkbook.UndoManager.RedoList) Then
                        EditSpread.GetRootWorkbook.UndoManager.RedoList.Clear()
                    End If
                    If Not IsNothing(EditSpread.GetRootWorkbook.UndoManager.UndoList) Then
                        EditSpread.GetRootWorkbook.UndoManager.UndoList.Clear()
                    End If
                Catch ex As Exception
                End Try

                ' The old arrays are kept by reference before the fields are replaced, so the copy
                ' loop below reads from them. The first dimension of Cells is the row index and
                ' the second the column, which is why XSize is a row count here.
                Dim ArrayInputPresizeBackup As InfoStruct.SpreadSheetStruct.CellStruct(,) = Info.InputArray.Edit.Array.Cells
                Dim RowArrayInputPresizeBackup As InfoStruct.SpreadSheetStruct.RowStruct() = Info.InputArray.Edit.Array.Rows
                Dim XSize As Integer = Info.InputArray.Edit.Array.Cells.GetLength(0)
                Dim YSize As Integer = Info.InputArray.Edit.Array.Cells.GetLength(1)

                ' The new arrays have DeletedRowCount fewer rows. Example: 10 model rows with 3
                ' deleted give Cells upper bounds of (6, YSize - 1), that is 7 rows, and a Rows
                ' array of 7 entries.
                Info.InputArray.Edit.Array.Cells = New SpreadSheetStruct.CellStruct(XSize - DeletedRowCount - 1, YSize - 1) {}
                Info.InputArray.Edit.Array.Rows = New SpreadSheetStruct.RowStruct(XSize - DeletedRowCount - 1) {}

                ' XLoopNew is the last written position in the new arrays. It advances once per
                ' kept row, guarded by FirstTime, so each Rows entry is copied once while every
                ' column's cell of that row goes into the same new row. Rows before YStart are
                ' always kept.
                Dim XLoopNew As Integer = -1
                For XLoop As Integer = 0 To XSize - 1
                    Dim FirstTime As Boolean = True

                    For YLoop As Integer = 0 To YSize - 1
                        If XLoop < YStart Then
                            If FirstTime Then
                                XLoopNew += 1
                                Info.InputArray.Edit.Array.Rows(XLoopNew) = RowArrayInputPresizeBackup(XLoop)
                                FirstTime = False
                            End If
                            Info.InputArray.Edit.Array.Cells(XLoopNew, YLoop) = ArrayInputPresizeBackup(XLoop, YLoop)
                        ElseIf XLoop >= RowSelected.Length OrElse Not RowSelected(XLoop) Then
                            If FirstTime Then
                                XLoopNew += 1
                                Info.InputArray.Edit.Array.Rows(XLoopNew) = RowArrayInputPresizeBackup(XLoop)
                                FirstTime = False
                            End If
                            Info.InputArray.Edit.Array.Cells(XLoopNew, YLoop) = ArrayInputPresizeBackup(XLoop, YLoop)
                        End If
                    Next
                Next

                ' RowCount is taken from the new Rows length, and the whole array is flagged as
                ' changed by the user.
                Info.InputArray.Edit.Array.RowCount = Info.InputArray.Edit.Array.Rows.Length
                Info.InputArray.Edit.Array.isModifiedByUser = True
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Chooses the action from the model cell's Type. Browse buttons fill the cell to their right,
    ''' checkboxes update the model and recolour control buttons, and plain buttons mark the cell
    ''' activated and then either close the parent form or raise an event.
    ''' </summary>
    Private Sub EditSpread_ButtonClicked(sender As Object, e As EditorNotifyEventArgs) Handles EditSpread.ButtonClicked
        ' Clicks are ignored while the model has no Cells array, and when the clicked row or
        ' column lies outside it.
        If Not IsNothing(Info.InputArray.Edit.Array.Cells) Then
            If (e.Row < Info.InputArray.Edit.Array.Cells.GetLength(0)) AndAlso (e.Column < Info.InputArray.Edit.Array.Cells.GetLength(1)) Then
                If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.BrowseButton Then
                    ' File mode writes full paths to the cell one column right of the button, in
                    ' both the sheet and the model. The dialog's title, folder, filter, file name,
                    ' existence check and multi-select setting all come from the cell's Browse
                    ' settings.
                    If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Type = SpreadSheetStruct.CellStruct.BrowseStruct.BrowseTypes.File Then
                        Dim od As New OpenFileDialog()
                        od.Title = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Title
                        od.InitialDirectory = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.InitialDirectory
                        od.Filter = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Filter
                        od.FileName = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Filename
                        od.CheckFileExists = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.CheckFileExists
                        od.Multiselect = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Multiselect

                        If od.ShowDialog = Windows.Forms.DialogResult.OK Then
                            ' Several chosen files are joined with "|" and no trailing separator.
                            ' Example: three files give "d\a.txt|d\b.txt|d\c.txt". A single file
                            ' is written as is.
                            If od.FileNames.Length > 1 Then
                                For FileLoop As Integer = 0 To od.FileNames.Length - 1
                                    If FileLoop = 0 Then
                                        EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text = od.FileNames(FileLoop) & "|"
                                    ElseIf FileLoop < (od.FileNames.Length - 1) Then
                                        EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text += (od.FileNames(FileLoop) & "|")
                                    Else
                                        EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text += od.FileNames(FileLoop)
                                    End If
                                Next
                                ' The model text is copied from the finished sheet cell, so both
                                ' hold the same joined string.
                                Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text
                            Else
                                EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text = od.FileName
                                Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text
                            End If
                        End If
                    ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Type = SpreadSheetStruct.CellStruct.BrowseStruct.BrowseTypes.FilenameOnly Then
                        Dim od As New OpenFileDialog()
                        od.Title = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Title
                        od.InitialDirectory = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.InitialDirectory
                        od.Filter = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Filter
                        od.FileName = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Filename
                        od.CheckFileExists = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.CheckFileExists
                        od.Multiselect = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Multiselect

                        If od.ShowDialog = Windows.Forms.DialogResult.OK Then
                            If od.FileNames.Length > 1 Then
                                For FileLoop As Integer = 0 To od.FileNames.Length - 1
                                    If FileLoop = 0 Then
                                        EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text = Path.GetFileName(od.FileNames(FileLoop)) & "|"
                                    ElseIf FileLoop < (od.FileNames.Length - 1) Then
                                        EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text += (Path.GetFileName(od.FileNames(FileLoop)) & "|")
                                    Else
                                        EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text += Path.GetFileName(od.FileNames(FileLoop))
                                    End If
                                Next
                                Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text
                            Else
                                EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text = Path.GetFileName(od.FileName)
                                Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text
                            End If
                        End If

                    ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Type = SpreadSheetStruct.CellStruct.BrowseStruct.BrowseTypes.Folder Then
                        ' Folder mode uses a folder browser rooted at My Computer, starting from
                        ' the cell's InitialDirectory and described by its Title. The chosen path
                        ' goes into the model and then into the sheet cell to the right.
                        Dim FBD As New FolderBrowserDialog()
                        FBD.Description = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.Title
                        FBD.RootFolder = Environment.SpecialFolder.MyComputer
                        FBD.SelectedPath = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Browse.InitialDirectory
                        FBD.ShowNewFolderButton = True

                        If FBD.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Current = FBD.SelectedPath
                            EditSpread.Sheets(0).Cells(e.Row, e.Column + 1).Text = FBD.SelectedPath
                        End If
                    End If
                ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.CheckBox Then
                    ' The Ctrl key state is read once, at click time, and decides whether the
                    ' clicked value is copied to neighbouring checkboxes.
                    Dim CtrlKeyPreDown As Boolean = My.Computer.Keyboard.CtrlKeyDown
                    Dim Cell As FarPoint.Win.Spread.Cell = EditSpread.Sheets(0).Cells(e.Row, e.Column)

                    ' The clicked checkbox's sheet Value is written into the model before the
                    ' other steps use it.
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Value
                    Dim CellCheckedCount As Integer = 0
                    ' With Ctrl held, the rows to update run from the nearest Text cell with a
                    ' BackColor other than "White" at or above the clicked row down to the nearest
                    ' such cell at or below it. Row 0 and the last row are the defaults when none
                    ' is found. Example: such cells in rows 2 and 8 and none between them, with a
                    ' click in row 5, give rows 2 to 8.
                    If CtrlKeyPreDown Then
                        Dim YStart As Integer = 0
                        Dim YEnd As Integer = Info.InputArray.Edit.Array.RowCount - 1

                        For YLoop As Integer = e.Row To 0 Step -1
                            If Info.InputArray.Edit.Array.Cells(YLoop, e.Column).Type = InfoStruct.CellTypes.Text Then
                                If Info.InputArray.Edit.Array.Cells(YLoop, e.Column).BackColor <> "White" Then
                                    YStart = YLoop
                                    Exit For
                                End If
                            End If
                        Next

                        For YLoop As Integer = e.Row To Info.InputArray.Edit.Array.RowCount - 1
                            If Info.InputArray.Edit.Array.Cells(YLoop, e.Column).Type = InfoStruct.CellTypes.Text Then
                                If Info.InputArray.Edit.Array.Cells(YLoop, e.Column).BackColor <> "White" Then
                                    YEnd = YLoop
                                    Exit For
                                End If
                            End If
                        Next

                        ' Every other checkbox in that range takes the clicked cell's value in
                        ' both the sheet and the model. A cell whose new text differs from its
                        ' Orginal value is coloured as modified and flagged, and so is the array.
                        For YLoop As Integer = YStart To YEnd
                            If Info.InputArray.Edit.Array.Cells(YLoop, e.Column).Type = InfoStruct.CellTypes.CheckBox Then
                                If YLoop <> e.Row Then
                                    EditSpread.Sheets(0).Cells(YLoop, e.Column).Value = CBool(EditSpread.Sheets(0).Cells(e.Row, e.Column).Value)
                                    EditSpread.Sheets(0).Cells(YLoop, e.Column).Text = EditSpread.Sheets(0).Cells(e.Row, e.Column).Value
                                    Info.InputArray.Edit.Array.Cells(YLoop, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(YLoop, e.Column).Text
                                    If Info.InputArray.Edit.Array.Cells(YLoop, e.Column).Text.Value.Current <> Info.InputArray.Edit.Array.Cells(YLoop, e.Column).Text.Value.Orginal Then
                                        EditSpread.Sheets(0).Cells(YLoop, e.Column).BackColor = TesterParameters.SpreadSheetModified
                                        Info.InputArray.Edit.Array.Cells(YLoop, e.Column).isModifiedByUser = True
                                        Info.InputArray.Edit.Array.isModifiedByUser = True
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' Checked boxes are counted over the whole column, not just the Ctrl range,
                    ' and the count uses the sheet values after the copy above.
                    For YLoop As Integer = 0 To Info.InputArray.Edit.Array.RowCount - 1
                        If Info.InputArray.Edit.Array.Cells(YLoop, e.Column).Type = InfoStruct.CellTypes.CheckBox Then
                            If EditSpread.Sheets(0).Cells(YLoop, e.Column).Value Then
                                CellCheckedCount += 1
                            End If
                        End If
                    Next

                    ' The checked count decides how the listed ControlsSpread buttons look, and
                    ' only when Operation.Type is Custom. None checked greys every listed button.
                    ' More than one greys Enable buttons and restores EnableWhen1orMoreSelected
                    ' buttons. Exactly one restores every listed button.
                    If Not IsNothing(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons) Then
                        If CellCheckedCount = 0 Then
                            If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.Type = InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Custom Then
                                For EnableDisableLoop As Integer = 0 To Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons.Count - 1
                                    Cell = ControlsSpread.Sheets(0).Cells(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).RowIdx, Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).ColumnIdx)
                                    ' The button cell type is read from the cell, given a new text
                                    ' colour and assigned back, and the sheet is refreshed once
                                    ' per listed button.
                                    Dim Cell2 As ButtonCellType = Cell.CellType
                                    Cell2.TextColor = System.Drawing.Color.LightGray
                                    Cell.CellType = Cell2
                                    ControlsSpread.Refresh()
                                Next
                            End If
                        ElseIf CellCheckedCount > 1 Then
                            If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.Type = InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Custom Then
                                For EnableDisableLoop As Integer = 0 To Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons.Count - 1
                                    If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).Type = SpreadSheetStruct.CellStruct.OperationStruct.EnableDisableControlButtonsStruct.ButtonTypes.Enable Then
                                        Cell = ControlsSpread.Sheets(0).Cells(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).RowIdx, Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).ColumnIdx)
                                        Dim Cell2 As ButtonCellType = Cell.CellType
                                        Cell2.TextColor = System.Drawing.Color.LightGray
                                        Cell.CellType = Cell2
                                        ControlsSpread.Refresh()
                                    ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).Type = SpreadSheetStruct.CellStruct.OperationStruct.EnableDisableControlButtonsStruct.ButtonTypes.EnableWhen1orMoreSelected Then
                                        Cell = ControlsSpread.Sheets(0).Cells(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).RowIdx, Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).ColumnIdx)
                                        Dim Cell2 As ButtonCellType = Cell.CellType
                                        Dim ControlButtonColor As System.Drawing.Color
                                        Dim Argb As String = ""

                                        ControlButtonColor = New System.Drawing.Color
                                        ' A restored button takes the ForeColor configured at the
                                        ' same row and column in the Controls model array. When
                                        ' the helper does not return True for that colour string,
                                        ' the button keeps its current text colour.
                                        If TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Controls.Array.Cells(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).RowIdx, Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).ColumnIdx).ForeColor, ControlButtonColor, Argb) Then
                                            Cell2.TextColor = ControlButtonColor
                                            Cell.CellType = Cell2
                                            ControlsSpread.Refresh()
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.Type = InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Custom Then
                                For EnableDisableLoop As Integer = 0 To Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons.Count - 1
                                    Cell = ControlsSpread.Sheets(0).Cells(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).RowIdx, Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).ColumnIdx)
                                    Dim Cell2 As ButtonCellType = Cell.CellType
                                    Dim ControlButtonColor As System.Drawing.Color
                                    Dim Argb As String = ""

                                    ControlButtonColor = New System.Drawing.Color
                                    If TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Controls.Array.Cells(Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).RowIdx, Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.EnableDisableControlButtons(EnableDisableLoop).ColumnIdx).ForeColor, ControlButtonColor, Argb) Then
                                        Cell2.TextColor = ControlButtonColor
                                        Cell.CellType = Cell2
                                        ControlsSpread.Refresh()
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' The event is raised only when the stored click info is not already marked
                    ' valid, and SetItems is given the clicked row and column before it is raised.
                    If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).RaisesEvent Then
                        If Not Info.EventInfo.EditSpreadCheckBox.Click.Valid Then
                            Info.EventInfo.EditSpreadCheckBox.Click.SetItems(True, False, e.Row, e.Column, Nothing)
                            RaiseEvent EditSpreadCheckBoxClickEvent()
                        End If
                    End If

                ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.Button Then
                    ' The clicked cell and its position are recorded as activated first, so they
                    ' are already set when the form closes or the event is raised.
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.Activated = True
                    Info.InputArray.Edit.Activated = True
                    Info.InputArray.Edit.ActivatedRowIdx = e.Row
                    Info.InputArray.Edit.ActivatedColumnIdx = e.Column

                    ' A closing button closes the parent form and raises no click event.
                    If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Operation.ClosesForm Then
                        ParentForm.Close()
                    Else
                        If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).RaisesEvent Then
                            If Not Info.EventInfo.EditSpreadButton.Click.Valid Then
                                Info.EventInfo.EditSpreadButton.Click.SetItems(True, False, e.Row, e.Column, Nothing)
                                RaiseEvent EditSpreadButtonClickEvent()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' After a combo list closes, the chosen entry is saved to the model and may fill the locked
    ''' cell to its right. Bounds are checked against the sheet's row and column counts, not the
    ''' model's.
    ''' </summary>
    Private Sub EditSpread_ComboCloseUp(sender As Object, e As EditorNotifyEventArgs) Handles EditSpread.ComboCloseUp
        If e.Row < EditSpread.Sheets(0).RowCount Then
            If e.Column < EditSpread.Sheets(0).ColumnCount Then
                ' Password cells store the sheet Value rather than the displayed Text.
                If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.TextPassword Then
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Value
                Else
                    Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text

                End If
                ' When the next column is locked and its Orginal text is a "|"-separated list, the
                ' first entry whose trimmed text is longer than the selection and starts with it,
                ' ignoring case, is written to that cell untrimmed. Example: selection "AB" with
                ' Orginal "ABC | XYZ" writes "ABC " to the next cell. An empty selection matches
                ' the first entry that has any non-blank text.
                If e.Column + 1 < Info.InputArray.Edit.Array.ColumnCount Then
                    If Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Locked Then
                        If Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Orginal.Contains("|") Then
                            Dim temp() As String
                            temp = Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Orginal.Split("|"c)

                            For CommaLoop As Integer = 0 To temp.Length - 1
                                If temp(CommaLoop).Trim.Length > Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current.Length Then
                                    If temp(CommaLoop).Trim.ToUpper.Substring(0, Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current.Length) = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current.ToUpper Then
                                        EditSpread.Sheets(0).SetText(e.Row, e.Column + 1, temp(CommaLoop))
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes each entry of ErrorList, followed by a blank line, to a file of the given name in the
    ''' application's startup folder. FileMode.Create replaces any existing file, and an empty list
    ''' leaves an empty file. Errors are caught and dropped. The writer and the stream are closed
    ''' afterwards whether or not writing succeeded, and the stream is still closed when the writer
    ''' was never created.
    ''' </summary>
    Public Sub SaveErrorListToCSVFile(ErrorListFilename As String, ErrorList As List(Of String))
        Dim FileToWrite As TextWriter = Nothing
        Dim Fs As Stream = Nothing

        Try
            Fs = New FileStream(Application.StartupPath & "\" & ErrorListFilename, FileMode.Create, FileAccess.Write)
            FileToWrite = New StreamWriter(Fs)
            If ErrorList.Count > 0 Then
                For ErrorListLoop As Integer = 0 To ErrorList.Count - 1
                    FileToWrite.WriteLine(ErrorList(ErrorListLoop))
                    FileToWrite.WriteLine("")
                Next
            End If
        Catch ex As Exception
        End Try
        If Not IsNothing(FileToWrite) Then FileToWrite.Close()
        If Not IsNothing(Fs) Then Fs.Close()
    End Sub

    ''' <summary>
    ''' Prepares the control for display. It lays out the message row and the controls column, then
    ''' sets up the edit sheet through SetupEditSpread with the frozen row and column counts.
    ''' Returns True on success and False when any step throws.
    ''' </summary>
    Public Function SetupSpreadSheetInputForm(ByRef tbEditStatus As TextBox, PerformMouseCursors As Boolean, FrozenRowCount As Integer, FrozenColumnCount As Integer) As Boolean
        ' Called off the UI thread, this marshals the call through Invoke and returns what the
        ' UI-thread call returned. Errors from Invoke give False.
        If Me.InvokeRequired Then
            Dim d As New dSetupSpreadSheetInputForm(AddressOf SetupSpreadSheetInputForm)
            Try
                Return CBool(Me.Invoke(d, New Object() {tbEditStatus, PerformMouseCursors, FrozenRowCount, FrozenColumnCount}))
            Catch ex As Exception
            End Try
        Else
            ' Layout is suspended during setup and resumed on both the success and the failure
            ' path. When the wait cursor was requested, it is restored on both paths as well.
            Try
                EditSpread.SuspendLayout()
                EditSpread.Sheets(0).ClearSelection()

                If PerformMouseCursors Then
                    ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.SaveCursorCurrentAndSetWaitCursor)
                End If

                ' -1 in both fields marks that no cell is being edited.
                Info.EditMode_Row = -1
                Info.EditMode_Column = -1

                ' A visible message takes its row size, text, font, read-only state and colours
                ' from the model. A hidden one gets a row height of 0, while its SizeType is left
                ' as it was.
                If Info.InputArray.Message.Visible Then
                    tlpScriptEditor.RowStyles(0).SizeType = Info.InputArray.Message.SizeType
                    tlpScriptEditor.RowStyles(0).Height = Info.InputArray.Message.Height
                    tbMessage.Text = Info.InputArray.Message.Text.Value
                    tbMessage.Font = Info.InputArray.Message.Text.Font
                    tbMessage.ReadOnly = Info.InputArray.Message._ReadOnly
                    ' A colour equal to DoNotChangeColor, or one for which the helper does not
                    ' return True, leaves the text box colour unchanged; ForeColor below follows
                    ' the same rule.
                    If Not IsNothing(Info.InputArray.Message.BackColor) Then
                        If Info.InputArray.Message.BackColor <> TesterParameters.DoNotChangeColor.ToString Then
                            Dim ControlBackColor As System.Drawing.Color
                            Dim Argb As String = ""

                            ControlBackColor = New System.Drawing.Color
                            If TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Message.BackColor, ControlBackColor, Argb) Then
                                tbMessage.BackColor = ControlBackColor
                            End If
                        End If
                    End If
                    If Not IsNothing(Info.InputArray.Message.ForeColor) Then
                        If Info.InputArray.Message.ForeColor <> TesterParameters.DoNotChangeColor.ToString Then
                            Dim ControlForeColor As System.Drawing.Color
                            Dim Argb As String = ""

                            ControlForeColor = New System.Drawing.Color
                            If TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Message.ForeColor, ControlForeColor, Argb) Then
                                tbMessage.ForeColor = ControlForeColor
                            End If
                        End If
                    End If
                    tbMessage.Update()
                Else
                    tlpScriptEditor.RowStyles(0).Height = 0.0
                End If

                ' The controls column is absolute-sized either way: it gets the configured width
                ' and ControlsSpread is set up, or it gets width 0 when hidden.
                If Info.InputArray.Controls.Visible Then
                    tlpScriptEditor.ColumnStyles(1).SizeType = SizeType.Absolute
                    tlpScriptEditor.ColumnStyles(1).Width = Info.InputArray.Controls.Width
                    SetupControlsSpread()
                Else
                    tlpScriptEditor.ColumnStyles(1).SizeType = SizeType.Absolute
                    tlpScriptEditor.ColumnStyles(1).Width = 0.0
                End If
                cmsMultiSelect.Enabled = False
                SetupEditSpread(tbEditStatus, FrozenRowCount, FrozenColumnCount)

            Catch ex As Exception
                EditSpread.ResumeLayout()
                If PerformMouseCursors Then
                    ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.RestoreCurrentCursorAndClearSaveCursorCurrent)
                End If
                Return False
            End Try

            EditSpread.ResumeLayout()
            If PerformMouseCursors Then
                ClassCursor.Instance.SetWindowsFormsCursorType(ClassCursor.SetCursorTypes.RestoreCurrentCursorAndClearSaveCursorCurrent)
            End If

            Return True
        End If
    End Function

End Class
