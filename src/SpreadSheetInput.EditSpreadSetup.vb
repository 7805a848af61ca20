' Rebuilds the first sheet of EditSpread from the layout in Info.InputArray.Edit. SetupEditSpread
' clears the sheet, applies the frozen counts and sizes the sheet to the Edit array. It then sets
' the headers and zoom and formats every row, column and cell, optionally showing progress in a
' status box. SetupEditSpreadRow_Invoke repeats the per-row work for a single row, moving onto the
' UI thread when called from another thread. Row heights, column widths and headers all come from
' the same Edit.Array, so its row and column counts must match the sheet's.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType


Imports System.Math

Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

#Region "Global Variables and Properties"


#End Region

    Sub SetupEditSpread(ByRef tbEditStatus As TextBox, ByVal FrozenRowCount As Integer, ByVal FrozenColumnCount As Integer)
        ' When the input array's controls are visible, Tab is mapped to no action while the spread
        ' or one of its children has focus, so Tab does not move between cells.
        If Info.InputArray.Controls.Visible = True Then
            Dim objInputMap As InputMap = New InputMap
            EditSpread.GetInputMap(InputMapMode.WhenAncestorOfFocused).Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
        End If

        EditSpread.Sheets(0).AutoUpdateNotes = False
        ' Setting both counts to zero throws away every existing row and column, along with their
        ' formatting, before the sheet is rebuilt.
        EditSpread.Sheets(0).RowCount = 0
        EditSpread.Sheets(0).ColumnCount = 0
        EditSpread.Sheets(0).FrozenRowCount = FrozenRowCount
        EditSpread.Sheets(0).FrozenColumnCount = FrozenColumnCount
        EditSpread.Refresh()
        If IsNothing(Info.InputArray) = False Then
            ' Rows and Columns must both exist and be non-empty. Otherwise the sheet stays at zero
            ' rows and zero columns.
            If IsNothing(Info.InputArray.Edit.Array.Rows) = False AndAlso IsNothing(Info.InputArray.Edit.Array.Columns) = False AndAlso
                    Info.InputArray.Edit.Array.Rows.Length > 0 AndAlso Info.InputArray.Edit.Array.Columns.Length > 0 Then
                EditSpread.Sheets(0).RowCount = Info.InputArray.Edit.Array.Rows.Length
                EditSpread.Sheets(0).ColumnCount = Info.InputArray.Edit.Array.Columns.Length
                SetupEditSpreadRowHeaders()
                SetupEditSpreadColumnHeaders()
                ' Zoom is applied only in the range 1 to 4. Any other value leaves the sheet's
                ' current zoom unchanged.
                If Info.InputArray.Edit.ZoomFactor >= 1 AndAlso Info.InputArray.Edit.ZoomFactor <= 4 Then
                    EditSpread.Sheets(0).ZoomFactor = Info.InputArray.Edit.ZoomFactor
                End If

                ' Columns are looped inside rows, so 3 rows by 2 columns runs the column and cell
                ' setup 6 times, and each column's width is set again for every row.
                For rowIdx = 0 To Info.InputArray.Edit.Array.Rows.Length - 1
                    If IsNothing(tbEditStatus) = False Then
                        tbEditStatus.Text = "Format Spread: Row: " & (rowIdx + 1).ToString
                        tbEditStatus.BackColor = TesterParameters.btnOn
                        ' Update repaints the box straight away, so progress stays visible while
                        ' this loop blocks the UI thread.
                        tbEditStatus.Update()
                    End If
                    SetupEditSpreadRow(rowIdx, 0)
                    For columnIdx = 0 To Info.InputArray.Edit.Array.Columns.Length - 1
                        SetupEditSpreadColumn(rowIdx, columnIdx)
                        SetupEditSpreadCell(rowIdx, columnIdx)
                    Next
                Next 'rowIdx
                ' The automatic extra row is added only after all regular rows have been
                ' formatted.
                If Info.InputArray.Edit.AutoRowEnabled = True Then
                    AddRowAutoEditSpread()
                End If
                If IsNothing(tbEditStatus) = False Then
                    tbEditStatus.Text = ""
                    tbEditStatus.BackColor = TesterParameters.btnOn
                    tbEditStatus.Update()
                End If
            End If
        End If
    End Sub

    Sub SetupEditSpreadRow_Invoke(ByVal RowIdx As Integer)
        ' When called off the UI thread, this method calls itself again through Invoke with the
        ' same row index. Any exception from that call is caught and not passed on to the caller.
        If Me.InvokeRequired Then
            Dim d As New dSetupEditSpreadRow_Invoke(AddressOf SetupEditSpreadRow_Invoke)
            Try
                Me.Invoke(d, New Object() {RowIdx})
            Catch ex As Exception
            End Try
        Else
            SetupEditSpreadRow(RowIdx, 0)
            ' This loop does no size check, so RowIdx must already exist both on the sheet and in
            ' Edit.Array.Rows.
            For columnIdx = 0 To Info.InputArray.Edit.Array.Columns.Length - 1
                SetupEditSpreadColumn(RowIdx, columnIdx)
                SetupEditSpreadCell(RowIdx, columnIdx)
            Next
        End If
    End Sub

    Sub SetupEditSpreadRowHeaders()
        EditSpread.Sheets(0).RowHeader.Visible = Info.InputArray.Edit.Array.RowHeader.Visible
    End Sub
    Sub SetupEditSpreadColumnHeaders()
        Dim bkColor As Color
        Dim foreColor As Color

        ' The header is shown only when it is flagged visible and a Headers array is present.
        ' Otherwise it is hidden.
        If Info.InputArray.Edit.Array.ColumnHeader.Visible = True AndAlso _
                IsNothing(Info.InputArray.Edit.Array.ColumnHeader.Headers) = False Then
            EditSpread.Sheets(0).ColumnHeader.Visible = Info.InputArray.Edit.Array.ColumnHeader.Visible
            EditSpread.Sheets(0).ColumnHeader.Columns.Count = Info.InputArray.Edit.Array.ColumnHeader.Headers.Length
            For columnIdx = 0 To Info.InputArray.Edit.Array.ColumnHeader.Headers.Length - 1
                bkColor = New Color
                ' A color is applied only when CheckColorByArgbOrKnownName returns True for the
                ' stored value. Otherwise the column keeps its current color.
                If TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.ColumnHeader.Headers(columnIdx).BackColor, bkColor, "") Then
                    EditSpread.Sheets(0).ColumnHeader.Columns(columnIdx).BackColor = bkColor
                End If
                foreColor = New Color
                If TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.ColumnHeader.Headers(columnIdx).ForeColor, foreColor, "") Then
                    EditSpread.Sheets(0).ColumnHeader.Columns(columnIdx).ForeColor = foreColor
                End If
                EditSpread.Sheets(0).ColumnHeader.Columns(columnIdx).Font = Info.InputArray.Edit.Array.ColumnHeader.Headers(columnIdx).Font
                EditSpread.Sheets(0).ColumnHeader.Columns(columnIdx).VerticalAlignment = Info.InputArray.Edit.Array.ColumnHeader.Headers(columnIdx).VerticalAlignment
                EditSpread.Sheets(0).ColumnHeader.Columns(columnIdx).HorizontalAlignment = Info.InputArray.Edit.Array.ColumnHeader.Headers(columnIdx).HorizontalAlignment
                EditSpread.Sheets(0).ColumnHeader.Columns(columnIdx).Label = Info.InputArray.Edit.Array.ColumnHeader.Headers(columnIdx).Label
                EditSpread.Sheets(0).ColumnHeader.Columns(columnIdx).Visible = Info.InputArray.Edit.Array.ColumnHeader.Headers(columnIdx).Visible
            Next
        Else
            EditSpread.Sheets(0).ColumnHeader.Visible = False
        End If
    End Sub

    Sub SetupEditSpreadRow(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer)
        Dim row As Row = EditSpread.Sheets(0).Rows(RowIdx)
        ' A negative height leaves the row's existing height. Zero is accepted and applied.
        If Info.InputArray.Edit.Array.Rows(RowIdx).Height >= 0 Then
            row.Height = Info.InputArray.Edit.Array.Rows(RowIdx).Height
        End If
    End Sub

    Sub SetupEditSpreadColumn(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer)
        Dim column As Column = EditSpread.Sheets(0).Columns(ColumnIdx)
        ' A negative width leaves the column's existing width. Zero is accepted and applied.
        If Info.InputArray.Edit.Array.Columns(ColumnIdx).Width >= 0 Then
            column.Width = Info.InputArray.Edit.Array.Columns(ColumnIdx).Width
        End If
    End Sub

End Class
