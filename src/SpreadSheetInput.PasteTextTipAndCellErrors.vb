' Keeps the grid and the backing cell array (Info.InputArray.Edit.Array) in step after a paste,
' builds hover tips for cells, and writes per-row error or warning text into the grid's last
' column. The paste handler copies pasted text into editable array cells and puts read-only cells
' back to their stored text. The error setter fills ErrorMsg and HasError on an array cell. The
' tip handler later reads those fields, along with the numeric Min and Max limits, to choose what
' to show.
Imports System.Text
Imports FarPoint.Win.Spread
Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The pasted range is processed only when Info.ClipBoardPasted is False. When it is True, the
    ''' range is left as the grid shows it and the flag is simply reset.
    ''' </summary>
    Private Sub EditSpread_ClipboardPasted(sender As Object, e As ClipboardPastedEventArgs) Handles EditSpread.ClipboardPasted


        ' Returning here skips the reset at the end, so Info.ClipBoardPasted keeps its value until
        ' a paste happens while the grid has focus.
        If Not EditSpread.Focused Then
            Exit Sub
        End If

        If Not Info.ClipBoardPasted Then

            ' The user has pasted from the clipboard using the Ctrl+V shortcut keys.
            Dim totalRows As Integer = e.CellRange.Row + e.CellRange.RowCount
            Dim totalColumns As Integer = e.CellRange.Column + e.CellRange.ColumnCount

            ' With auto rows enabled, the sheet's last row is never copied. For example, with a
            ' sheet RowCount of 10 and a paste ending at 12, totalRows becomes 9 and the loop
            ' stops at row 8. Without auto rows it is clamped to 10.
            If Info.InputArray.Edit.AutoRowEnabled AndAlso totalRows > EditSpread.Sheets(0).RowCount - 1 Then
                totalRows = EditSpread.Sheets(0).RowCount - 1
            ElseIf totalRows > EditSpread.Sheets(0).RowCount Then
                totalRows = EditSpread.Sheets(0).RowCount
            End If
            ' Rows and columns are clamped only to the sheet size. The array is indexed with the
            ' same row and column, so it must be at least as large as the clamped range.
            If totalColumns > EditSpread.Sheets(0).ColumnCount Then
                totalColumns = EditSpread.Sheets(0).ColumnCount
            End If
            For row As Integer = e.CellRange.Row To totalRows - 1
                For col As Integer = e.CellRange.Column To totalColumns - 1
                    If Not Info.InputArray.Edit.Array.Cells(row, col)._ReadOnly Then
                        ' The pasted grid text becomes the cell's current value and is painted
                        ' with the modified colour. Both the cell and the whole array are flagged
                        ' as changed by the user.
                        Info.InputArray.Edit.Array.Cells(row, col).Text.Value.Current = EditSpread.Sheets(0).Cells(row, col).Text
                        EditSpread.Sheets(0).Cells(row, col).BackColor = TesterParameters.SpreadSheetModified
                        Info.InputArray.Edit.Array.Cells(row, col).isModifiedByUser = True
                        Info.InputArray.Edit.Array.isModifiedByUser = True
                    Else ' read-only: restore the stored value so the pasted text does not remain in the cell
                        EditSpread.Sheets(0).Cells(row, col).Text = Info.InputArray.Edit.Array.Cells(row, col).Text.Value.Current
                    End If
                Next col

            Next row


        End If
        ' The flag is cleared whether or not the range was processed, so each paste is judged on
        ' its own.
        Info.ClipBoardPasted = False

    End Sub


    ''' <summary>
    ''' Tip text is chosen in priority order, and each earlier case exits. First comes a tip that
    ''' already contains "|", then an error or warning message, then the numeric Min/Max limits.
    ''' </summary>
    Private Sub EditSpread_TextTipFetch(sender As Object, e As TextTipFetchEventArgs) Handles EditSpread.TextTipFetch

        ' A pipe marks a multi-line tip: each "|" becomes a line break and the array lookups below
        ' are skipped.
        If e.TipText.Contains("|") Then
            e.ShowTip = True
            e.TipText = e.TipText.Replace("|", vbNewLine)
            e.WrapText = True
            Exit Sub
        End If

        ' The bounds check stops the grid, which may be larger than the array, from indexing past
        ' it. A message is shown only if the cell has an error or is painted in the warning
        ' colour, and its ErrorMsg is non-empty.
        If e.Row < Info.InputArray.Edit.Array.RowCount AndAlso e.Column < Info.InputArray.Edit.Array.ColumnCount Then
            If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).HasError OrElse EditSpread.Sheets(0).Cells(e.Row, e.Column).BackColor = TesterParameters.TextWarning Then
                If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).ErrorMsg.Length > 0 Then
                    e.ShowTip = True
                    e.TipText = Info.InputArray.Edit.Array.Cells(e.Row, e.Column).ErrorMsg
                    e.WrapText = True
                    Exit Sub
                End If
            End If
        End If
        ' Limits are shown only for numeric cells that have a Min or Max text.
        If e.Row < Info.InputArray.Edit.Array.RowCount AndAlso e.Column < Info.InputArray.Edit.Array.ColumnCount AndAlso Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.IsNumericValue Then
            If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.Min.Length > 0 OrElse _
                Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.Max.Length > 0 Then
                Dim sb As New StringBuilder
                e.ShowTip = True
                Dim wrapText As Boolean = True
                If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.Min.Length > 0 Then
                    ' The Replace acts on the whole builder, so pipes in anything appended so far
                    ' are also turned into line breaks. "&H" is shown as "0x", so a Min of "&H10"
                    ' reads "Min: 0x10".
                    sb.Append("Min: " & Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.Min.Replace("&H", "0x")).Replace("|", vbNewLine)
                    sb.Append(Environment.NewLine)
                    ' A limit split by pipes gets an extra blank line, and wrapping is turned off
                    ' so its explicit lines are kept.
                    If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.Min.Contains("|") Then
                        sb.Append(Environment.NewLine)
                        wrapText = False
                    End If
                End If
                If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.Max.Length > 0 Then
                    sb.Append("Max: " & Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.Max.Replace("&H", "0x")).Replace("|", vbNewLine)
                    sb.Append(Environment.NewLine)
                    If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.FormatStyle.Max.Contains("|") Then
                        sb.Append(Environment.NewLine)
                        wrapText = False
                    End If
                End If
                ' If only Max is set, the tip holds just the "Max:" line. Each shown limit ends
                ' with a line break.
                e.TipText = sb.ToString()
                e.WrapText = wrapText
            End If
        End If

    End Sub

    ''' <summary>
    ''' A message counts as an error when it is longer than five characters and starts with "Error"
    ''' in any case, for example "error: range". A message that is exactly "Error", or any other
    ''' non-empty text, counts as a warning, and an empty string clears the state. The text goes
    ''' into the sheet's last column, while the flags go on the cell at ColumnIdx.
    ''' </summary>
    Private Sub EditspreadSetErrorMsgForCell(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer, ByVal ErrorMsg As String)

        ' For the last column itself, or anything beyond it, nothing is changed and ErrorMsg is
        ' not stored.
        If ColumnIdx >= EditSpread.Sheets(0).ColumnCount - 1 Then
            ' the message column itself - nothing to set

        ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).Locked OrElse Info.InputArray.Edit.Array.Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1)._ReadOnly Then
            ' setting results in last column of the row
            If ErrorMsg.Length > "Error".Length AndAlso ErrorMsg.Substring(0, "Error".Length).ToUpper = "ERROR" Then
                ' This is an error message and the OK button must be locked
                EditSpread.Sheets(0).SetText(RowIdx, EditSpread.Sheets(0).ColumnCount - 1, ErrorMsg)
                ' Only errors set ErrorOKControlButtonLockout. Warnings set HasError alone.
                EditSpread.Sheets(0).Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor = TesterParameters.TextError
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorOKControlButtonLockout = True
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).HasError = True
            ElseIf ErrorMsg.Length > 0 Then
                ' This is a warning message and the OK button is not locked
                EditSpread.Sheets(0).SetText(RowIdx, EditSpread.Sheets(0).ColumnCount - 1, ErrorMsg)
                EditSpread.Sheets(0).Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor = TesterParameters.TextWarning
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).HasError = True
            Else
                ' The error message is empty - set back to normal condition
                EditSpread.Sheets(0).SetText(RowIdx, EditSpread.Sheets(0).ColumnCount - 1, Info.InputArray.Edit.Array.Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).Text.Value.Orginal)
                Dim Err As String = ""
                Dim TempColor As Color = Nothing
                ' When clearing a locked or read-only message cell, its own BackColor text is used
                ' if CheckColorByArgbOrKnownName can parse it into TempColor. Otherwise the cell
                ' falls back to the normal text colour.
                If Not IsNothing(Info.InputArray.Edit.Array.Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor) AndAlso CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor, TempColor, Err) Then
                    EditSpread.Sheets(0).Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor = TempColor
                Else
                    EditSpread.Sheets(0).Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor = TesterParameters.TextNormal
                End If
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorOKControlButtonLockout = False
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).HasError = False
            End If
            ' ErrorMsg is stored in all three cases, so an empty message also clears what the tip
            ' handler shows.
            Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorMsg = ErrorMsg
        Else
            ' setting results in last column of the row
            If ErrorMsg.Length > "Error".Length AndAlso ErrorMsg.Substring(0, "Error".Length).ToUpper = "ERROR" Then
                ' This is an error message and the OK button must be locked
                EditSpread.Sheets(0).SetText(RowIdx, EditSpread.Sheets(0).ColumnCount - 1, ErrorMsg)
                EditSpread.Sheets(0).Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor = TesterParameters.TextError
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorOKControlButtonLockout = True
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).HasError = True
            ElseIf ErrorMsg.Length > 0 Then
                ' This is a warning message and the OK button is not locked
                EditSpread.Sheets(0).SetText(RowIdx, EditSpread.Sheets(0).ColumnCount - 1, ErrorMsg)
                EditSpread.Sheets(0).Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor = TesterParameters.TextWarning
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).HasError = True
            Else
                ' The error message is empty - set back to normal condition
                EditSpread.Sheets(0).SetText(RowIdx, EditSpread.Sheets(0).ColumnCount - 1, Info.InputArray.Edit.Array.Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).Text.Value.Orginal)
                ' An editable message column gets no per-cell colour lookup and goes straight back
                ' to the normal colour.
                EditSpread.Sheets(0).Cells(RowIdx, EditSpread.Sheets(0).ColumnCount - 1).BackColor = TesterParameters.TextNormal
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorOKControlButtonLockout = False
                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).HasError = False
            End If
            ' As in the locked case, the stored message always matches what was last written.
            Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorMsg = ErrorMsg
        End If
    End Sub

End Class
