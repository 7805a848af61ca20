Imports System.ComponentModel
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Imports System.IO
Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' After a drag, every row between the source and the target has shifted, so those rows are
    ''' recoloured and their sheet text is copied back into the model. The guard intRow &lt;
    ''' RowCount skips sheet rows that have no model row.
    ''' </summary>
    Private Sub EditSpread_RowDragMoveCompleted(sender As Object, e As DragMoveCompletedEventArgs) Handles EditSpread.RowDragMoveCompleted
        ' A drop on or past the last sheet row with auto rows on is handled on its own. Example:
        ' with ToIndex 9 and Count 1, the row at index 8 is removed, two rows are appended, and
        ' every row from FromIndex to the end of the sheet is synced.
        If e.ToIndex >= EditSpread.Sheets(0).RowCount - 1 AndAlso Info.InputArray.Edit.AutoRowEnabled Then

            EditSpread.Sheets(0).Rows(e.ToIndex - e.Count).Remove()

            AddRowAutoEditSpread()
            AddRowAutoEditSpread()

            For intRow As Integer = e.FromIndex To EditSpread.Sheets(0).RowCount - 1
                If intRow < Info.InputArray.Edit.Array.RowCount Then
                    For intcolumn As Integer = 0 To Info.InputArray.Edit.Array.ColumnCount - 1
                        EditSpread.Sheets(0).Cells(intRow, intcolumn).BackColor = TesterParameters.SpreadSheetModified
                        Info.InputArray.Edit.Array.Cells(intRow, intcolumn).Text.Value.Current = EditSpread.Sheets(0).Cells(intRow, intcolumn).Text
                        Info.InputArray.Edit.Array.Cells(intRow, intcolumn).isModifiedByUser = True
                    Next
                End If
            Next
        ElseIf e.FromIndex < e.ToIndex Then
            ' Downward move: covers FromIndex through ToIndex + Count - 1. For example, From 2, To
            ' 5 and Count 1 give rows 2 to 5.
            For intRow As Integer = e.FromIndex To e.ToIndex + e.Count - 1
                If intRow < Info.InputArray.Edit.Array.RowCount Then
                    For intcolumn As Integer = 0 To Info.InputArray.Edit.Array.ColumnCount - 1
                        EditSpread.Sheets(0).Cells(intRow, intcolumn).BackColor = TesterParameters.SpreadSheetModified
                        Info.InputArray.Edit.Array.Cells(intRow, intcolumn).Text.Value.Current = EditSpread.Sheets(0).Cells(intRow, intcolumn).Text
                        Info.InputArray.Edit.Array.Cells(intRow, intcolumn).isModifiedByUser = True
                    Next
                End If
            Next
        Else
            ' Upward move: covers ToIndex through FromIndex + Count - 1. For example, From 5, To 2
            ' and Count 1 give rows 2 to 5.
            For intRow As Integer = e.ToIndex To e.FromIndex + e.Count - 1
                If intRow < Info.InputArray.Edit.Array.RowCount Then
                    For intcolumn As Integer = 0 To Info.InputArray.Edit.Array.ColumnCount - 1
                        EditSpread.Sheets(0).Cells(intRow, intcolumn).BackColor = TesterParameters.SpreadSheetModified
                        Info.InputArray.Edit.Array.Cells(intRow, intcolumn).Text.Value.Current = EditSpread.Sheets(0).Cells(intRow, intcolumn).Text
                        Info.InputArray.Edit.Array.Cells(intRow, intcolumn).isModifiedByUser = True
                    Next
                End If
            Next
        End If


        ' This second block runs after the first one in every case. With auto rows on and a target
        ' at or beyond the model's RowCount, it syncs from FromIndex to the end of the model and
        ' then drops the final sheet row.
        If e.FromIndex < e.ToIndex Then
            If Info.InputArray.Edit.AutoRowEnabled AndAlso e.ToIndex >= Info.InputArray.Edit.Array.RowCount Then
                For intRow As Integer = e.FromIndex To Info.InputArray.Edit.Array.RowCount - 1
                    If intRow < Info.InputArray.Edit.Array.RowCount Then
                        For intcolumn As Integer = 0 To Info.InputArray.Edit.Array.ColumnCount - 1
                            EditSpread.Sheets(0).Cells(intRow, intcolumn).BackColor = TesterParameters.SpreadSheetModified
                            Info.InputArray.Edit.Array.Cells(intRow, intcolumn).Text.Value.Current = EditSpread.Sheets(0).Cells(intRow, intcolumn).Text
                            Info.InputArray.Edit.Array.Cells(intRow, intcolumn).isModifiedByUser = True
                        Next
                    End If
                Next

                ' Removes the final sheet row, one of the rows appended above.
                EditSpread.Sheets(0).RemoveRows(EditSpread.Sheets(0).RowCount - 1, 1)
            Else
                For intRow As Integer = e.FromIndex To e.ToIndex + e.Count - 1
                    If intRow < Info.InputArray.Edit.Array.RowCount Then
                        For intcolumn As Integer = 0 To Info.InputArray.Edit.Array.ColumnCount - 1
                            EditSpread.Sheets(0).Cells(intRow, intcolumn).BackColor = TesterParameters.SpreadSheetModified
                            Info.InputArray.Edit.Array.Cells(intRow, intcolumn).Text.Value.Current = EditSpread.Sheets(0).Cells(intRow, intcolumn).Text
                            Info.InputArray.Edit.Array.Cells(intRow, intcolumn).isModifiedByUser = True
                        Next
                    End If
                Next
            End If
        Else
            For intRow As Integer = e.ToIndex To e.FromIndex + e.Count - 1
                If intRow < Info.InputArray.Edit.Array.RowCount Then
                    For intcolumn As Integer = 0 To Info.InputArray.Edit.Array.ColumnCount - 1
                        EditSpread.Sheets(0).Cells(intRow, intcolumn).BackColor = TesterParameters.SpreadSheetModified
                        Info.InputArray.Edit.Array.Cells(intRow, intcolumn).Text.Value.Current = EditSpread.Sheets(0).Cells(intRow, intcolumn).Text
                        Info.InputArray.Edit.Array.Cells(intRow, intcolumn).isModifiedByUser = True
                    Next
                End If
            Next
        End If

        ' Sets the array-level flag whatever branch ran, so the whole array reports a user change
        ' after any drag.
        Info.InputArray.Edit.Array.isModifiedByUser = True

    End Sub

    ''' <summary>
    ''' Fires while the user types. Restricted text types are cleaned, the text is copied into
    ''' Current, and the cell position is recorded for EditModeOff.
    ''' </summary>
    Private Sub EditSpread_EditChange(sender As Object, e As EditorNotifyEventArgs) Handles EditSpread.EditChange
        ' CancelCellEditing drops the pending edit, and EditMode = True reopens the editor, so a
        ' read-only cell cannot be changed by typing.
        If Info.InputArray.Edit.Array.Cells(e.Row, e.Column)._ReadOnly Then
            e.View.CancelCellEditing()
            e.View.EditMode = True
        ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.TextRestrictFilename Then
            Dim chars() As Char = Path.GetInvalidFileNameChars()

            Dim invalidchars As String = New String(chars)

            ' "|" is taken out of the invalid set, so that character survives in the cell.
            invalidchars = invalidchars.Replace("|", "")

            Dim text As String = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text

            ' Each invalid character is removed everywhere it appears. For example, "a?b*.txt"
            ' becomes "ab.txt".
            For intIndex As Integer = 0 To invalidchars.Length - 1

                text = text.Replace(invalidchars.Substring(intIndex, 1), "")
            Next

            ' The cleaned text is written back, and editing restarted, only when something was
            ' actually stripped.
            If text <> EditSpread.Sheets(0).Cells(e.Row, e.Column).Text Then
                EditSpread.ActiveSheet.SetText(e.Row, e.Column, text)

                e.View.CancelCellEditing()
                e.View.EditMode = True
            End If

            ' The model receives the sheet text after any cleanup.
            Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text
        ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.TextRestrictFolderAndFilename Then
            ' The text is split into a folder part and a file part. The whole text is cleaned with
            ' the path rules, and the file part is then cleaned again with the stricter file-name
            ' rules.
            Dim strFoldername As String = ""


            Dim strFilename As String = ""

            Dim chars() As Char = Path.GetInvalidPathChars()

            Dim invalidchars As String = New String(chars)

            invalidchars = invalidchars.Replace("|", "")

            Dim text As String = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text

            For intIndex As Integer = 0 To invalidchars.Length - 1
                text = text.Replace(invalidchars.Substring(intIndex, 1), "")
            Next

            ' Path.GetDirectoryName throws on an empty string in .NET Framework, hence the guard.
            ' It returns Nothing for a root such as "C:\". The "|" that the code keeps is not a
            ' valid path character, so the folder is looked up with a stand-in of the same length.
            If text.Length > 0 Then
                strFoldername = Path.GetDirectoryName(text.Replace("|"c, "_"c))
                ' The folder is cut out of the original text by length, so it keeps the characters
                ' the user typed.
                If Not IsNothing(strFoldername) Then strFoldername = text.Substring(0, strFoldername.Length)
            End If

            Dim charsFileName() As Char = Path.GetInvalidFileNameChars()
            Dim invalidcharsFileName As String = New String(charsFileName)
            invalidcharsFileName = invalidcharsFileName.Replace("|", "")

            ' Nothing from GetDirectoryName leaves the whole text as the file name. A bare name
            ' such as "abc" gives an empty folder and the full text as the file.
            If IsNothing(strFoldername) Then
                strFilename = text
            Else
                strFilename = text.Substring(strFoldername.Length)
            End If

            ' Drops the separator that remains between the folder and the file part.
            If strFilename.Length > 0 AndAlso strFilename.Substring(0, 1) = "\" Then
                strFilename = strFilename.Substring(1)
            End If


            For intIndex As Integer = 0 To invalidcharsFileName.Length - 1
                strFilename = strFilename.Replace(invalidcharsFileName.Substring(intIndex, 1), "")
            Next

            ' Adds the separator back only for a non-empty folder. Example: "C:\dir\file.txt"
            ' splits into "C:\dir" and "\file.txt", becomes "file.txt", and is rejoined unchanged,
            ' so no rewrite happens.
            If Not IsNothing(strFoldername) AndAlso strFoldername.Length > 0 AndAlso strFoldername.Substring(strFoldername.Length - 1) <> "\" Then
                strFoldername = strFoldername & "\"
            End If


            ' The sheet is rewritten, and editing restarted, only when the rebuilt path differs
            ' from what is shown.
            If EditSpread.Sheets(0).Cells(e.Row, e.Column).Text <> (strFoldername & strFilename) Then
                EditSpread.ActiveSheet.SetText(e.Row, e.Column, strFoldername & strFilename)

                e.View.CancelCellEditing()
                e.View.EditMode = True
            End If

            Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text
        ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.Text OrElse Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.TextPassword Then
            ' Password cells take the cell's Value through CStr instead of its Text.
            If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.TextPassword Then
                Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = CStr(EditSpread.Sheets(0).Cells(e.Row, e.Column).Value)
            Else
                Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text
            End If
        ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.ColorPicker Then
            Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text
        ElseIf Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.DropDown Then
            Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text
        End If

        ' Only unlocked, writable cells are flagged and recorded as the cell that EditModeOff will
        ' finish.
        If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Locked = False AndAlso Info.InputArray.Edit.Array.Cells(e.Row, e.Column)._ReadOnly = False Then
            Info.InputArray.Edit.Array.Cells(e.Row, e.Column).isModifiedByUser = True
            Info.InputArray.Edit.Array.isModifiedByUser = True

            Info.EditMode_Row = e.Row
            Info.EditMode_Column = e.Column
        End If

        ' Autocomplete into the next column: if that cell is locked and its original text holds
        ' "|"-separated options, the first option whose trimmed start matches the typed text
        ' (case-insensitive) and is strictly longer is shown. Example: with
        ' "Apple|Banana|Avocado", typing "av" shows "Avocado", while typing "apple" shows nothing
        ' because the lengths are equal. The untrimmed option is written.
        If e.Column + 1 < Info.InputArray.Edit.Array.ColumnCount AndAlso Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Locked AndAlso Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Orginal.Contains("|") Then
            Dim strAry() As String = Info.InputArray.Edit.Array.Cells(e.Row, e.Column + 1).Text.Value.Orginal.Split(CChar("|"))

            For intIndex As Integer = 0 To strAry.Length - 1
                If strAry(intIndex).Trim.Length > EditSpread.Sheets(0).Cells(e.Row, e.Column).Text.Length Then
                    If strAry(intIndex).Trim.ToUpper.Substring(0, EditSpread.Sheets(0).Cells(e.Row, e.Column).Text.Length) = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text.ToUpper Then
                        EditSpread.Sheets(0).SetText(e.Row, e.Column + 1, strAry(intIndex))
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Finishes the cell that EditChange recorded. Values of -1 mean no pending edit, so nothing
    ''' happens.
    ''' </summary>
    Private Sub EditSpread_EditModeOff(sender As Object, e As EventArgs) Handles EditSpread.EditModeOff
        If Info.EditMode_Row >= 0 AndAlso Info.EditMode_Column >= 0 Then
            ' Clears the flag that blocks the OK button for this cell before the value is
            ' re-examined.
            Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).ErrorOKControlButtonLockout = False

            ' str starts empty, is passed to ApplyFormatStyle and is then handed to
            ' EditspreadSetErrorMsgForCell.
            Dim str As String = ""
            Dim text As String = ""
            If Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Type = InfoStruct.CellTypes.TextPassword Then
                ' CStr of an empty cell Value gives Nothing, which is why the check below stores
                ' "" in the model.
                text = CStr(EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).Value)

                If IsNothing(text) Then
                    Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Text.Value.Current = ""
                Else
                    Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Text.Value.Current = text
                End If

                EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).Text = text
            Else
                ' Reformatting applies only to numeric styles or to a non-empty Custom format. Len
                ' of Nothing is 0, so a missing Custom counts as no format.
                If Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Text.FormatStyle.IsNumericValue OrElse Len(Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Text.FormatStyle.Custom) > 0 Then
                    text = EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).Text

                    text = ApplyFormatStyle(text, Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Text.FormatStyle, str)

                    EditspreadSetErrorMsgForCell(Info.EditMode_Row, Info.EditMode_Column, str)

                    Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Text.Value.Current = text
                    EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).Text = text
                Else
                    text = EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).Text
                    EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).Text = text
                End If
            End If

            ' A cell showing the warning colour keeps it; any other cell takes the modified
            ' colour.
            If EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).BackColor <> TesterParameters.TextWarning Then
                EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).BackColor = TesterParameters.SpreadSheetModified
            End If

            Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).isModifiedByUser = True
            Info.InputArray.Edit.Array.isModifiedByUser = True

            ' Resetting to -1 makes a repeated EditModeOff, or a later UpdateEditMode_Invoke, do
            ' nothing until the next edit is recorded.
            Info.EditMode_Row = -1
            Info.EditMode_Column = -1
        End If
    End Sub


    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it calls itself through Invoke with the
    ''' dUpdateEditMode_Invoke delegate, and any exception from Invoke is caught and ignored.
    ''' </summary>
    Public Sub UpdateEditMode_Invoke()

        If Me.InvokeRequired Then
            Dim d As New dUpdateEditMode_Invoke(AddressOf UpdateEditMode_Invoke)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception

            End Try
        Else
            ' While a cell edit is pending and the cell reports IsModified, the sheet text is
            ' copied into Current. This lets a caller capture the typed value before EditModeOff
            ' runs.
            If Info.EditMode_Row >= 0 AndAlso Info.EditMode_Column >= 0 Then
                If Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).IsModified Then
                    Info.InputArray.Edit.Array.Cells(Info.EditMode_Row, Info.EditMode_Column).Text.Value.Current = EditSpread.Sheets(0).Cells(Info.EditMode_Row, Info.EditMode_Column).Text
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the multi-select menu once the pointer leaves it.
    ''' </summary>
    Private Sub cmsMultiSelect_MouseLeave(sender As Object, e As EventArgs) Handles cmsMultiSelect.MouseLeave
        cmsMultiSelect.AutoClose = True
        cmsMultiSelect.Hide()
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Stops the main context menu from opening over the multi-select menu, or while it is
        ' disabled.
        If cmsMultiSelect.Visible OrElse ContextMenuStrip1.Enabled = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Handles clicks on button cells. Clicks outside the model array's dimensions are ignored, and
    ''' the rest are dispatched on the operation type.
    ''' </summary>
    Private Sub ControlsSpread_ButtonClicked(ByVal sender As Object, e As EditorNotifyEventArgs) Handles ControlsSpread.ButtonClicked
        If Not IsNothing(Info.InputArray.Controls.Array) Then
            If e.Row >= Info.InputArray.Controls.Array.Cells.GetLength(0) Then
                Exit Sub
            End If
            If e.Column >= Info.InputArray.Controls.Array.Cells.GetLength(1) Then
                Exit Sub
            End If
            If Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.Button Then
                If Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.Type = InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.OK Then
                    Dim blnError As Boolean = False

                    ' OK scans every edit cell. A lockout blocks the click, and so does HasError,
                    ' but HasError is also cleared. Example: one cell with HasError blocks the
                    ' first click, and a second click succeeds unless the error is set again.
                    For Row As Integer = 0 To Info.InputArray.Edit.Array.RowCount - 1
                        For Column As Integer = 0 To Info.InputArray.Edit.Array.ColumnCount - 1
                            If Info.InputArray.Edit.Array.Cells(Row, Column).ErrorOKControlButtonLockout Then
                                blnError = True
                            ElseIf Info.InputArray.Edit.Array.Cells(Row, Column).HasError Then
                                Info.InputArray.Edit.Array.Cells(Row, Column).HasError = False
                                blnError = True
                            End If
                        Next
                    Next

                    If blnError = False Then
                        ' Records which button was activated so its row and column can be read
                        ' from Info.InputArray.Controls.
                        Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.Activated = True
                        Info.InputArray.Controls.ActivatedRow = e.Row
                        Info.InputArray.Controls.ActivatedColumn = e.Column
                        If Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.ClosesForm Then
                            Me.ParentForm.Close()
                        End If
                    End If
                ElseIf Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.Type = InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Cancel Then
                    ' Cancel marks the button activated and reverts every edit value in the model.
                    Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.Activated = True
                    Info.InputArray.Controls.ActivatedRow = e.Row
                    Info.InputArray.Controls.ActivatedColumn = e.Column

                    Info.InputArray.Edit.RevertAllValues()

                    If Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.ClosesForm Then
                        Me.ParentForm.Close()
                    End If
                ElseIf Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.Type = InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Revert Then
                    ' Revert does not mark the button activated. It reverts the model values and
                    ' then refreshes the sheet from the model.
                    Info.InputArray.Edit.RevertAllValues()

                    UpdateEditSpreadValues()

                    If Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.ClosesForm Then
                        Me.ParentForm.Close()
                    End If
                ElseIf CType(ControlsSpread.Sheets(0).Cells(e.Row, e.Column).CellType, ButtonCellType).TextColor <> Color.LightGray Then
                    Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.Activated = True
                    Info.InputArray.Controls.ActivatedRow = e.Row
                    Info.InputArray.Controls.ActivatedColumn = e.Column
                    If Info.InputArray.Controls.Array.Cells(e.Row, e.Column).Operation.ClosesForm Then
                        Me.ParentForm.Close()
                    End If
                End If

            End If
        End If
    End Sub

End Class
