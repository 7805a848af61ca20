' Turns one cell description from Info.InputArray.Edit.Array into a live FarPoint cell on the
' first sheet of EditSpread, and moves that grid's view from any thread. SetupEditSpreadCell reads
' the source cell's Type and takes one branch: drop-down, button, browse button, color picker,
' check box, progress bar, or a text cell for everything else. Most branches build a new cell
' type, call SetupEditSpreadCellBackColor and SetupEditSpreadCellForeColor, copy font, alignment,
' note and lock state, and register a span when RowSpan or ColumnSpan exceeds 1. ShowCell_Invoke
' sets the active cell and scrolls, re-entering itself on the UI thread through Invoke when called
' from another thread.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread.CellType
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread
Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl

#Region "EditSpread functions"

    ''' <summary>
    ''' Every branch reads the source entry again at (RowIdx, ColumnIdx) and writes the sheet cell
    ''' at the same indices, so the source array and sheet 0 must share coordinates and both indices
    ''' must be valid in each. Nothing is cleared first: a branch that sets nothing leaves whatever
    ''' the sheet cell already held.
    ''' </summary>
    Public Sub SetupEditSpreadCell(ByVal RowIdx As Integer, ByVal ColumnIdx As Integer)
        '----------------
        'User form action
        '----------------

        Dim i As Integer, SelectedIndex As Integer
        ' Holds the '|' separated option list for the drop-down and button branches after
        ' splitting and trimming.
        Dim strTemp() As String
        Dim MyCell As FarPoint.Win.Spread.Cell
        Dim comboCell As FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim mbtn As FarPoint.Win.Spread.CellType.ButtonCellType
        Dim MyTextCell As FarPoint.Win.Spread.CellType.TextCellType
        Dim mchk As FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim mcolor As FarPoint.Win.Spread.CellType.ColorPickerCellType
        Dim TYPE_COLOR As Color
        Dim TempStr As String
        Dim TYPE_PROGRESS As FarPoint.Win.Spread.CellType.ProgressCellType

        ' MyCell is a handle onto the sheet cell, so setting its CellType, Text, Value and style
        ' properties changes the grid directly; the BrowseButton branch later repoints it at the
        ' cell to the right.
        MyCell = EditSpread.Sheets(0).Cells(RowIdx, ColumnIdx)


        ' A blank or whitespace-only option list skips the whole branch, so the sheet cell gets no
        ' combo type, colors, note, lock or span.
        If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.DropDown Then
            'OK
            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Array.Trim.Length > 0 Then
                ' Options are split on '|' and each is trimmed, so 'Low | Mid | High' becomes Low,
                ' Mid and High.
                strTemp = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Array.Split("|")
                SelectedIndex = -1
                For i = 0 To strTemp.Length - 1
                    strTemp(i) = strTemp(i).Trim
                    ' The comparison ignores case and the loop never exits early, so with
                    ' duplicate options the last match wins; a Nothing current value skips every
                    ' comparison. Example: current 'mid' against Low, Mid, High gives
                    ' SelectedIndex 1.
                    If IsNothing(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current) = False Then
                        If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current.ToUpper = strTemp(i).ToUpper Then
                            SelectedIndex = i
                        End If
                    End If
                Next i
                ' An unmatched or Nothing current value falls back to index 0, so the combo always
                ' shows one of its own options.
                If SelectedIndex = -1 Then
                    SelectedIndex = 0                           'Set to the first value if the CURRENT VALUE could not be found in the ARRAY
                End If
                comboCell = New FarPoint.Win.Spread.CellType.ComboBoxCellType
                comboCell.Items = strTemp
                MyCell.CellType = comboCell
                ' Text and Value are both set to the chosen option so the displayed entry and the
                ' cell's value agree.
                MyCell.Text = strTemp(SelectedIndex)
                MyCell.Value = strTemp(SelectedIndex)
                Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
                Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
                ' Font, alignment, note and lock come from the source entry; colors are left to
                ' the two helper calls above.
                MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font
                MyCell.VerticalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.VerticalAlignment
                MyCell.HorizontalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.HorizontalAlignment
                MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
                MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
                ' AddSpanCell merges the anchor with the cells to its right and below; unlike the
                ' check-box, progress and text branches, this one leaves CanFocus unchanged on the
                ' covered cells.
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
                OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                    Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
                End If
            End If
        ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.Button Then
            'OK
            If IsNothing(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Array) = False Then
                ' An option list of zero length skips the branch, leaving the sheet cell as it
                ' was.
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Array.Length > 0 Then
                    strTemp = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Array.Split("|")
                    ' Exactly two options make a toggle: the option matching the current value
                    ' becomes the up text and the other becomes the down text.
                    If strTemp.Length = 2 Then
                        SelectedIndex = -1
                        Dim NextIndex As Integer = -1
                        For i = 0 To strTemp.Length - 1
                            strTemp(i) = strTemp(i).Trim
                            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current.ToUpper = strTemp(i).ToUpper Then
                                SelectedIndex = i
                            End If
                        Next i
                        ' NextIndex is always the other of the two positions. Example: 'ON|OFF'
                        ' with current 'off' gives SelectedIndex 1 and NextIndex 0, so Text is OFF
                        ' and TextDown is ON; an unmatched current value gives 0 and 1.
                        If SelectedIndex = -1 Then
                            SelectedIndex = 0                 'Set to the first value if the current value could not be found in the array
                            NextIndex = 1
                        ElseIf SelectedIndex = 0 Then
                            NextIndex = 1
                        Else
                            NextIndex = 0
                        End If
                        mbtn = New FarPoint.Win.Spread.CellType.ButtonCellType
                        mbtn.TwoState = True
                        mbtn.Text = strTemp(SelectedIndex)
                        mbtn.TextDown = strTemp(NextIndex)
                        MyCell.CellType = mbtn
                        ' The cell's text is taken from TextDown, not from Text, so in the example
                        ' above the cell text is ON.
                        MyCell.Text = mbtn.TextDown
                        Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
                        Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
                        MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
                        MyCell.VerticalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.VerticalAlignment
                        MyCell.HorizontalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.HorizontalAlignment
                        MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
                        MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
                        If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
                        OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                            Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
                        End If
                    ElseIf strTemp.Length = 1 Then
                        ' A single option gives a plain push button labelled with that option and
                        ' an empty cell text; this path copies font, note and lock but sets no
                        ' alignment.
                        mbtn = New FarPoint.Win.Spread.CellType.ButtonCellType
                        mbtn.TwoState = False
                        mbtn.Text = strTemp(0)
                        mbtn.TextDown = ""
                        MyCell.CellType = mbtn
                        MyCell.Text = mbtn.TextDown
                        Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
                        Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
                        MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
                        MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
                        MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
                        If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
                        OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                            Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
                        End If
                    Else
                        ' Three or more options cannot map onto a two-state button, so both faces
                        ' show a fixed error label while colors, font, note, lock and span are
                        ' still applied.
                        mbtn = New FarPoint.Win.Spread.CellType.ButtonCellType
                        mbtn.TwoState = True
                        mbtn.Text = "ERROR: NOT SET"
                        mbtn.TextDown = "ERROR: NOT SET"
                        MyCell.CellType = mbtn
                        MyCell.Text = mbtn.TextDown
                        Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
                        Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
                        MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
                        MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
                        MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
                        If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
                        OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                            Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
                        End If
                    End If
                End If
            End If
        ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.BrowseButton Then
            'OK
            mbtn = New FarPoint.Win.Spread.CellType.ButtonCellType
            ' The button label is fixed; the button cell gets colors, font, alignment and span but
            ' no note or lock, because those are applied to the detail cell to its right.
            mbtn.Text = "Browse"
            mbtn.TwoState = False
            MyCell.CellType = mbtn
            Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
            Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
            MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
            MyCell.VerticalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.VerticalAlignment
            MyCell.HorizontalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.HorizontalAlignment

            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
            OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
            End If


            'The browse button MUST have a TextCell type for next cell (or the next cell that is NOT 
            'acting as a label, etc.
            'This cell contains the text details box for the browse file information left blank if
            'NOT needed, containing stored details if stored, or warning message if stored file is
            'unavailable

            MyCell = EditSpread.Sheets(0).Cells(RowIdx, ColumnIdx + 1)
            ' The detail cell at ColumnIdx + 1 is styled from the button's source entry at
            ' (RowIdx, ColumnIdx), shows that entry's current value and takes its note and lock,
            ' so the layout relies on that column existing on the sheet. Its own source entry is
            ' not consulted here.
            MyTextCell = New FarPoint.Win.Spread.CellType.TextCellType
            MyCell.CellType = MyTextCell
            Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
            Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
            MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
            MyCell.Text = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current
            MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
            MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked

        ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.ColorPicker Then
            'Replace the InfoStruct.ColorPicker simple text for background color with a colorpicker type,
            'set to the text index (if present)
            mcolor = New FarPoint.Win.Spread.CellType.ColorPickerCellType
            ' The picker accepts any color and opens as a full dialog rather than a drop-down
            ' list.
            mcolor.AnyColor = True
            mcolor.DropDown = False
            mcolor.AllowFullOpen = True
            ' Nothing for the Color structure is Color.Empty; the helper's Boolean result is not
            ' checked here, so the cell takes whatever TYPE_COLOR holds after the call.
            TYPE_COLOR = Nothing
            TempStr = ""
            Call TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current, TYPE_COLOR, TempStr)
            MyCell.CellType = mcolor
            ' The parsed color is assigned before SetupEditSpreadCellBackColor runs, so anything
            ' that helper assigns to BackColor replaces it.
            MyCell.BackColor = TYPE_COLOR
            Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
            Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
            MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
            MyCell.Text = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current 'Place into sheet the STORED VALUE from active run (from add file, template, etc.)
            MyCell.VerticalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.VerticalAlignment
            MyCell.HorizontalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.HorizontalAlignment
            MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
            MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
            OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
            End If

        ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.CheckBox Then
            'OK
            mchk = New FarPoint.Win.Spread.CellType.CheckBoxCellType
            mchk.TextAlign = FarPoint.Win.ButtonTextAlign.TextRightPictureLeft
            ' Labels default to empty and stay empty unless the option text splits into exactly
            ' two parts whose first is not 'TRUE' in any case. Example: 'Yes|No' gives labels Yes
            ' and No, while 'True|False' or 'A|B|C' keeps both empty.
            mchk.TextTrue = ""
            mchk.TextFalse = ""
            mchk.ThreeState = False
            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Array.Length >= 0 Then
                Dim CheckBoxLabels() As String = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Array.Split("|")
                If CheckBoxLabels.Length = 2 AndAlso CheckBoxLabels(0).ToUpper <> "TRUE" Then
                    mchk.TextTrue = CheckBoxLabels(0)
                    mchk.TextFalse = CheckBoxLabels(1)
                End If
            End If
            MyCell.CellType = mchk
            ' With both labels set, the current value is tested against TextTrue, then TextFalse,
            ' then the literal TRUE, and anything else unchecks. Example: labels Yes/No with
            ' current 'yes' checks the box and 'maybe' unchecks it; a pair like 'Yes|' leaves
            ' TextFalse empty and drops to the plain test below.
            If (mchk.TextTrue.Length > 0 AndAlso mchk.TextFalse.Length > 0) Then
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current.ToUpper = mchk.TextTrue.ToUpper Then
                    MyCell.Value = True
                ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current.ToUpper = mchk.TextFalse.ToUpper Then
                    MyCell.Value = False
                ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current.ToUpper = "TRUE" Then 'No text strings for true / false values defined
                    MyCell.Value = True
                Else
                    MyCell.Value = False
                End If
            Else
                ' Without labels only the text TRUE, in any case, checks the box; every other
                ' value, including an empty one, unchecks it.
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current.ToUpper = "TRUE" Then
                    MyCell.Value = True
                Else
                    MyCell.Value = False
                End If
            End If
            Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
            Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
            MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
            MyCell.VerticalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.VerticalAlignment
            MyCell.HorizontalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.HorizontalAlignment
            MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
            MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
            OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
                ' Every covered cell except the anchor loses focus, so within the span only the
                ' anchor can be focused; cells beyond the source array's RowCount or ColumnCount
                ' are skipped. Example: RowSpan 2 and ColumnSpan 3 at (4,1) clears CanFocus on
                ' (4,2), (4,3) and (5,1) through (5,3).
                For r = RowIdx To RowIdx + Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan - 1
                    For c = ColumnIdx To ColumnIdx + Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan - 1
                        If r = RowIdx And c > ColumnIdx AndAlso r < Info.InputArray.Edit.Array.RowCount AndAlso c <= Info.InputArray.Edit.Array.ColumnCount - 1 Then ''''
                            EditSpread.Sheets(0).Cells(r, c).CanFocus = False
                        ElseIf r > RowIdx AndAlso r < Info.InputArray.Edit.Array.RowCount AndAlso c <= Info.InputArray.Edit.Array.ColumnCount - 1 Then
                            EditSpread.Sheets(0).Cells(r, c).CanFocus = False
                        End If
                    Next
                Next
            End If

        ElseIf Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.ProgressBar Then
            ' Colors are applied before the progress type is assigned, and the foreground set here
            ' is replaced further down from the source ForeColor.
            Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
            Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)

            TYPE_PROGRESS = New FarPoint.Win.Spread.CellType.ProgressCellType
            TYPE_PROGRESS.ShowText = False
            ' The bar text is hidden and the fill gradient runs left to right.
            TYPE_PROGRESS.GradientMode = Drawing2D.LinearGradientMode.Horizontal
            TYPE_COLOR = Nothing
            TempStr = ""
            ' A source back color named White is not used as the fill; the bar is painted light
            ' green instead. Any other name is parsed, and if parsing fails FillColor keeps the
            ' cell type's default.
            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).BackColor = Color.White.Name Then
                TYPE_PROGRESS.FillColor = Color.LightGreen
            Else
                If TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).BackColor, TYPE_COLOR, TempStr) Then
                    TYPE_PROGRESS.FillColor = TYPE_COLOR
                End If
            End If
            TYPE_PROGRESS.FillColor2 = Color.LightGray
            TYPE_PROGRESS.Minimum = CInt(TesterCommonFunctions.Val32(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.FormatStyle.Min))
            TYPE_PROGRESS.Maximum = CInt(TesterCommonFunctions.Val32(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.FormatStyle.Max))
            ' The cell type is assigned only after fill colors and the Min/Max range are set on
            ' it.
            MyCell.CellType = TYPE_PROGRESS
            MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
            TYPE_COLOR = Nothing
            TempStr = ""
            ' The source ForeColor string takes precedence over SetupEditSpreadCellForeColor; a
            ' value that does not parse gives black text.
            If TesterCommonFunctions.CheckColorByArgbOrKnownName(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ForeColor, TYPE_COLOR, TempStr) Then
                MyCell.ForeColor = TYPE_COLOR
            Else
                MyCell.ForeColor = Color.Black
            End If
            ' The bar is driven by Text.Value.Orginal, whereas the other branches display Current
            ' or the error message.
            MyCell.Value = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Orginal
            MyCell.VerticalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.VerticalAlignment
            MyCell.HorizontalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.HorizontalAlignment
            MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
            MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
            ' Locked progress cells also refuse focus, so the user cannot land on them with the
            ' keyboard or mouse.
            If MyCell.Locked = True Then
                MyCell.CanFocus = False
            End If
            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
            OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
                ' Same focus clearing over the covered cells as in the check-box branch, bounded
                ' by the source array's row and column counts.
                For RowOffset = RowIdx To RowIdx + Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan - 1
                    For ColumnOffset = ColumnIdx To ColumnIdx + Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan - 1
                        If RowOffset = RowIdx And ColumnOffset > ColumnIdx AndAlso RowOffset < Info.InputArray.Edit.Array.RowCount AndAlso ColumnOffset <= Info.InputArray.Edit.Array.ColumnCount - 1 Then ''''
                            EditSpread.Sheets(0).Cells(RowOffset, ColumnOffset).CanFocus = False
                        ElseIf RowOffset > RowIdx AndAlso RowOffset < Info.InputArray.Edit.Array.RowCount AndAlso ColumnOffset <= Info.InputArray.Edit.Array.ColumnCount - 1 Then
                            EditSpread.Sheets(0).Cells(RowOffset, ColumnOffset).CanFocus = False
                        End If
                    Next
                Next
            End If

        Else
            ' Every remaining type, TextPassword included, becomes a text cell; when HasError is
            ' set the cell shows ErrorMsg instead of the value.
            If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).HasError = False Then
                Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
                Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
                MyTextCell = New FarPoint.Win.Spread.CellType.TextCellType
                ' Max acts as a character limit only for non-numeric fields and only when it
                ' parses to a positive number; otherwise the limit is 32767. Example: Max '20'
                ' gives 20, while '0', 'abc', an empty or Nothing Max, or any numeric field give
                ' 32767.
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.FormatStyle.IsNumericValue = False Then
                    If IsNothing(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.FormatStyle.Max) = False AndAlso
                    Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.FormatStyle.Max.Length > 0 AndAlso
                    IsNumeric(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.FormatStyle.Max) AndAlso
                    CInt(Val(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.FormatStyle.Max)) > 0 Then
                        MyTextCell.MaxLength = CInt(Val(Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.FormatStyle.Max))
                    Else
                        MyTextCell.MaxLength = 32767
                    End If
                Else
                    MyTextCell.MaxLength = 32767
                End If
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.TextPassword Then
                    ' The mask changes only what is drawn; the text assigned below is the real
                    ' current value.
                    MyTextCell.PasswordChar = "*"c
                End If
                MyCell.CellType = MyTextCell
                MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
                ' The sheet shows the current value, not the original one.
                MyCell.Text = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Value.Current
                MyCell.VerticalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.VerticalAlignment
                MyCell.HorizontalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.HorizontalAlignment
                MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
                MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
                ' Locked cells cannot take focus, matching the progress branch.
                If MyCell.Locked = True Then
                    MyCell.CanFocus = False
                End If
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
                OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                    Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
                    ' Clears focus on every covered cell except the anchor, within the source
                    ' array's row and column counts.
                    For RowOffset = RowIdx To RowIdx + Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan - 1
                        For ColumnOffset = ColumnIdx To ColumnIdx + Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan - 1
                            If RowOffset = RowIdx And ColumnOffset > ColumnIdx AndAlso RowOffset < Info.InputArray.Edit.Array.RowCount AndAlso ColumnOffset <= Info.InputArray.Edit.Array.ColumnCount - 1 Then ''''
                                EditSpread.Sheets(0).Cells(RowOffset, ColumnOffset).CanFocus = False
                            ElseIf RowOffset > RowIdx AndAlso RowOffset < Info.InputArray.Edit.Array.RowCount AndAlso ColumnOffset <= Info.InputArray.Edit.Array.ColumnCount - 1 Then
                                EditSpread.Sheets(0).Cells(RowOffset, ColumnOffset).CanFocus = False
                            End If
                        Next
                    Next
                End If
            Else
                ' The error path keeps the password mask but ignores FormatStyle.Max, always using
                ' the 32767 limit.
                Call SetupEditSpreadCellBackColor(RowIdx, ColumnIdx, MyCell)
                Call SetupEditSpreadCellForeColor(RowIdx, ColumnIdx, MyCell)
                MyTextCell = New FarPoint.Win.Spread.CellType.TextCellType
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Type = InfoStruct.CellTypes.TextPassword Then
                    MyTextCell.PasswordChar = "*"c
                End If
                MyTextCell.MaxLength = 32767
                MyCell.CellType = MyTextCell
                MyCell.Font = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.Font      'Font appearance
                ' The error message replaces the current value on screen; nothing in Info is
                ' changed here.
                MyCell.Text = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ErrorMsg
                MyCell.VerticalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.VerticalAlignment
                MyCell.HorizontalAlignment = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Text.HorizontalAlignment
                MyCell.Note = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Note
                MyCell.Locked = Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).Locked
                If MyCell.Locked = True Then
                    MyCell.CanFocus = False
                End If
                If Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan > 1 _
                OrElse Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan > 1 Then
                    Call EditSpread.Sheets(0).AddSpanCell(RowIdx, ColumnIdx,
                                                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan,
                                                Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan)
                    ' Same focus clearing over the covered cells as the non-error path.
                    For RowOffset = RowIdx To RowIdx + Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).RowSpan - 1
                        For ColumnOffset = ColumnIdx To ColumnIdx + Info.InputArray.Edit.Array.Cells(RowIdx, ColumnIdx).ColumnSpan - 1
                            If RowOffset = RowIdx And ColumnOffset > ColumnIdx AndAlso RowOffset < Info.InputArray.Edit.Array.RowCount AndAlso ColumnOffset <= Info.InputArray.Edit.Array.ColumnCount - 1 Then ''''
                                EditSpread.Sheets(0).Cells(RowOffset, ColumnOffset).CanFocus = False
                            ElseIf RowOffset > RowIdx AndAlso RowOffset < Info.InputArray.Edit.Array.RowCount AndAlso ColumnOffset <= Info.InputArray.Edit.Array.ColumnCount - 1 Then
                                EditSpread.Sheets(0).Cells(RowOffset, ColumnOffset).CanFocus = False
                            End If
                        Next
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Can be called from a worker thread: when InvokeRequired is true it marshals itself to the
    ''' control's UI thread; otherwise it acts on EditSpread directly.
    ''' </summary>
    Public Sub ShowCell_Invoke(ByVal ViewPortRowCount As Integer, ByVal ViewPortColumnCount As Integer, 
        ByVal ViewPortTopRowPosition As Integer, ByVal ViewPortLeftColumnPosition As Integer,
        ByVal ActiveRowIdx As Integer, ByVal ActiveColumnIdx As Integer)

        ' dShowCell_Invoke must keep these six Integer parameters in this order, because the
        ' argument array below is built to match it.
        Dim d As dShowCell_Invoke
        If Me.InvokeRequired Then
            d = New dShowCell_Invoke(AddressOf ShowCell_Invoke)
            Try
                ' Invoke blocks until the UI thread has run the call; any exception raised there
                ' is caught and dropped, so the caller receives no sign of it.
                Me.Invoke(d, New Object() {ViewPortRowCount, ViewPortColumnCount, 
                    ViewPortTopRowPosition, ViewPortLeftColumnPosition, 
                    ActiveRowIdx, ActiveColumnIdx})
            Catch ex As Exception
            End Try
        Else
            ' The active cell is set first; ShowCell then scrolls so the given top row and left
            ' column sit at the top left of the view.
            EditSpread.Sheets(0).SetActiveCell(ActiveRowIdx, ActiveColumnIdx)
            ' The first two arguments are the counts minus one, so callers pass counts; with a
            ' count of 1 in each direction both arguments are 0.
            EditSpread.ShowCell(ViewPortRowCount - 1, ViewPortColumnCount - 1, 
                ViewPortTopRowPosition, ViewPortLeftColumnPosition, 
                FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
        End If
    End Sub

#End Region

End Class
