' Normalizes a cell's format settings and handles two events on the EditSpread grid. SetItem trims
' its inputs and pulls a bracketed warning-mode tag out of the custom text when a bound is given.
' It then rewrites 0x/&H prefixes as &H and clamps numeric Min/Max to the range of the chosen
' integer type, writing clamped values as decimal or &H hex text depending on StyleType. LeaveCell
' clears the error flag of the cell being left and copies dropdown text back into Info's input
' array. KeyDown starts cell editing when a key in the Space..F16 range is pressed on an active
' cell outside edit mode.
Imports FarPoint.Win.Spread
Partial Public Class SpreadSheetInput
    Inherits UserControl

    Partial Public Structure FormatStyleStruct
        ''' <summary>
        ''' Min and Max are kept as text, so each can be empty (no bound), decimal text or &amp;H
        ''' hex text. Only numeric text is clamped by SetItem. MinMaxWarningMessage is
        ''' WarningWithAccept unless a WarningOnly tag was found.
        ''' </summary>
        Public StyleType As FormatStyleTypes, ValueType As FormatValueTypes, Custom As String, IsNumericValue As Boolean, Min As String, Max As String, MinMaxWarningMessage As MinMaxWarningMessageTypes
        Private Sub SetItem(Optional ByVal iType As FormatStyleTypes = FormatStyleTypes.None, Optional ByVal iValue As FormatValueTypes = FormatValueTypes.None, Optional ByVal iisNumeric As Boolean = False, Optional ByVal iCustom As String = "", Optional ByVal iMin As String = "", Optional ByVal iMax As String = "")
            StyleType = iType
            ValueType = iValue
            IsNumericValue = iisNumeric
            Custom = iCustom.Trim
            ' Bounds are trimmed before any length test, so a whitespace-only bound counts as
            ' empty both for tag parsing and for the prefix checks below.
            iMin = iMin.Trim
            iMax = iMax.Trim
            ' Default warning mode. It changes only when a bound is present and the custom text
            ' carries the WarningOnly tag.
            MinMaxWarningMessage = MinMaxWarningMessageTypes.WarningWithAccept
            ' Tags are parsed only when at least one bound is non-empty; with no bounds any tag
            ' text stays in Custom. Enum ToString gives the member name, so the tag searched for
            ' is e.g. "[WarningOnly]", matched case-sensitively. Example: Custom
            ' "abc[WarningOnly]" with iMin "0" leaves Custom "abc" and the mode WarningOnly.
            If iMin.Length > 0 OrElse iMax.Length > 0 Then
                ' WarningOnly is tested first, so if both tags are present only the WarningOnly
                ' tag is removed and the other stays in Custom.
                If Custom.Contains("[" & MinMaxWarningMessageTypes.WarningOnly.ToString & "]") Then
                    Custom = Custom.Replace("[" & MinMaxWarningMessageTypes.WarningOnly.ToString & "]", "")
                    MinMaxWarningMessage = MinMaxWarningMessageTypes.WarningOnly
                ElseIf Custom.Contains("[" & MinMaxWarningMessageTypes.WarningWithAccept.ToString & "]") Then
                    ' The WarningWithAccept tag is only stripped here, because the mode already
                    ' holds that value.
                    Custom = Custom.Replace("[" & MinMaxWarningMessageTypes.WarningWithAccept.ToString & "]", "")
                End If
            End If
            ' Length > 2 requires at least one digit after the prefix, so a bare "0x" is kept as
            ' is. ToUpper lets "0x", "0X", "&h" and "&H" all match. Example: "0x1F" becomes
            ' "&H1F", a form the VB IsNumeric/CDec calls below read as hexadecimal.
            If iMin.Length > 2 AndAlso (iMin.Substring(0, 2).ToUpper = "0X" OrElse iMin.Substring(0, 2).ToUpper = "&H") Then
                Min = "&H" & iMin.Substring(2)
            Else
                Min = iMin
            End If
            If iMax.Length > 2 AndAlso (iMax.Substring(0, 2).ToUpper = "0X" OrElse iMax.Substring(0, 2).ToUpper = "&H") Then
                Max = "&H" & iMax.Substring(2)
            Else
                Max = iMax
            End If

            ' Clamping for decimal style. Non-numeric bounds, including empty ones, are left
            ' untouched. A numeric bound inside the type's range keeps its original text, so
            ' "&H10" stays hex here. Only an out-of-range bound is replaced by the limit as
            ' decimal text. CDec is used so comparing against the Long and UInt64 limits cannot
            ' overflow.
            If StyleType = FormatStyleTypes.Dec Then
                '-¥-------------------------------------------------------------------------------------------¥-
                '|                                 DEC VALUE CHECK                                           |
                '¥-------------------------------------------------------------------------------------------¥-
                If ValueType = FormatValueTypes.Int8 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < SByte.MinValue Then
                            Min = SByte.MinValue.ToString
                        ElseIf CDec(Min) > SByte.MaxValue Then
                            Min = SByte.MaxValue.ToString
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < SByte.MinValue Then
                            Max = SByte.MinValue.ToString
                        ElseIf CDec(Max) > SByte.MaxValue Then
                            Max = SByte.MaxValue.ToString
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.Int16 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < Short.MinValue Then
                            Min = Short.MinValue.ToString
                        ElseIf CDec(Min) > Short.MaxValue Then
                            Min = Short.MaxValue.ToString
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < Short.MinValue Then
                            Max = Short.MinValue.ToString
                        ElseIf CDec(Max) > Short.MaxValue Then
                            Max = Short.MaxValue.ToString
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.Int32 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < Integer.MinValue Then
                            Min = Integer.MinValue.ToString
                        ElseIf CDec(Min) > Integer.MaxValue Then
                            Min = Integer.MaxValue.ToString
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < Integer.MinValue Then
                            Max = Integer.MinValue.ToString
                        ElseIf CDec(Max) > Integer.MaxValue Then
                            Max = Integer.MaxValue.ToString
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.Int64 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < Long.MinValue Then
                            Min = Long.MinValue.ToString
                        ElseIf CDec(Min) > Long.MaxValue Then
                            Min = Long.MaxValue.ToString
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < Long.MinValue Then
                            Max = Long.MinValue.ToString
                        ElseIf CDec(Max) > Long.MaxValue Then
                            Max = Long.MaxValue.ToString
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.UInt8 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < Byte.MinValue Then
                            Min = Byte.MinValue.ToString
                        ElseIf CDec(Min) > Byte.MaxValue Then
                            Min = Byte.MaxValue.ToString
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < Byte.MinValue Then
                            Max = Byte.MinValue.ToString
                        ElseIf CDec(Max) > Byte.MaxValue Then
                            Max = Byte.MaxValue.ToString
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.UInt16 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < UInt16.MinValue Then
                            Min = UInt16.MinValue.ToString
                        ElseIf CDec(Min) > UInt16.MaxValue Then
                            Min = UInt16.MaxValue.ToString
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < UInt16.MinValue Then
                            Max = UInt16.MinValue.ToString
                        ElseIf CDec(Max) > UInt16.MaxValue Then
                            Max = UInt16.MaxValue.ToString
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.UInt32 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < UInt32.MinValue Then
                            Min = UInt32.MinValue.ToString
                        ElseIf CDec(Min) > UInt32.MaxValue Then
                            Min = UInt32.MaxValue.ToString
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < UInt32.MinValue Then
                            Max = UInt32.MinValue.ToString
                        ElseIf CDec(Max) > UInt32.MaxValue Then
                            Max = UInt32.MaxValue.ToString
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.UInt64 Then
                    ' UInt64.MaxValue (18446744073709551615) still fits in Decimal, so these
                    ' comparisons stay exact.
                    If IsNumeric(Min) Then
                        If CDec(Min) < UInt64.MinValue Then
                            Min = UInt64.MinValue.ToString
                        ElseIf CDec(Min) > UInt64.MaxValue Then
                            Min = UInt64.MaxValue.ToString
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < UInt64.MinValue Then
                            Max = UInt64.MinValue.ToString
                        ElseIf CDec(Max) > UInt64.MaxValue Then
                            Max = UInt64.MaxValue.ToString
                        End If
                    End If
                End If
            ElseIf StyleType = FormatStyleTypes.Hex Then
                '-¥-------------------------------------------------------------------------------------------¥-
                '|                                 HEX VALUE CHECK                                           |
                '¥-------------------------------------------------------------------------------------------¥-
                If ValueType = FormatValueTypes.Int8 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < SByte.MinValue Then
                            Min = "&H" & Hex(SByte.MinValue)
                        ElseIf CDec(Min) > SByte.MaxValue Then
                            Min = "&H" & Hex(SByte.MaxValue)
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < SByte.MinValue Then
                            Max = "&H" & Hex(SByte.MinValue)
                        ElseIf CDec(Max) > SByte.MaxValue Then
                            Max = "&H" & Hex(SByte.MaxValue)
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.Int16 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < Short.MinValue Then
                            Min = "&H" & Hex(Short.MinValue)
                        ElseIf CDec(Min) > Short.MaxValue Then
                            Min = "&H" & Hex(Short.MaxValue)
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < Short.MinValue Then
                            Max = "&H" & Hex(Short.MinValue)
                        ElseIf CDec(Max) > Short.MaxValue Then
                            Max = "&H" & Hex(Short.MaxValue)
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.Int32 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < Integer.MinValue Then
                            Min = "&H" & Hex(Integer.MinValue)
                        ElseIf CDec(Min) > Integer.MaxValue Then
                            Min = "&H" & Hex(Integer.MaxValue)
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < Integer.MinValue Then
                            Max = "&H" & Hex(Integer.MinValue)
                        ElseIf CDec(Max) > Integer.MaxValue Then
                            Max = "&H" & Hex(Integer.MaxValue)
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.Int64 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < Long.MinValue Then
                            Min = "&H" & Hex(Long.MinValue)
                        ElseIf CDec(Min) > Long.MaxValue Then
                            Min = "&H" & Hex(Long.MaxValue)
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < Long.MinValue Then
                            Max = "&H" & Hex(Long.MinValue)
                        ElseIf CDec(Max) > Long.MaxValue Then
                            Max = "&H" & Hex(Long.MaxValue)
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.UInt8 Then
                    ' Byte.MinValue is 0, so a negative Min becomes "&H0" and a Max above 255
                    ' becomes "&HFF".
                    If IsNumeric(Min) Then
                        If CDec(Min) < Byte.MinValue Then
                            Min = "&H" & Hex(Byte.MinValue)
                        ElseIf CDec(Min) > Byte.MaxValue Then
                            Min = "&H" & Hex(Byte.MaxValue)
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < Byte.MinValue Then
                            Max = "&H" & Hex(Byte.MinValue)
                        ElseIf CDec(Max) > Byte.MaxValue Then
                            Max = "&H" & Hex(Byte.MaxValue)
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.UInt16 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < UInt16.MinValue Then
                            Min = "&H" & Hex(UInt16.MinValue)
                        ElseIf CDec(Min) > UInt16.MaxValue Then
                            Min = "&H" & Hex(UInt16.MaxValue)
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < UInt16.MinValue Then
                            Max = "&H" & Hex(UInt16.MinValue)
                        ElseIf CDec(Max) > UInt16.MaxValue Then
                            Max = "&H" & Hex(UInt16.MaxValue)
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.UInt32 Then
                    If IsNumeric(Min) Then
                        If CDec(Min) < UInt32.MinValue Then
                            Min = "&H" & Hex(UInt32.MinValue)
                        ElseIf CDec(Min) > UInt32.MaxValue Then
                            Min = "&H" & Hex(UInt32.MaxValue)
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < UInt32.MinValue Then
                            Max = "&H" & Hex(UInt32.MinValue)
                        ElseIf CDec(Max) > UInt32.MaxValue Then
                            Max = "&H" & Hex(UInt32.MaxValue)
                        End If
                    End If
                ElseIf ValueType = FormatValueTypes.UInt64 Then
                    ' UInt64.MaxValue gives "&HFFFFFFFFFFFFFFFF" as the clamped hex text.
                    If IsNumeric(Min) Then
                        If CDec(Min) < UInt64.MinValue Then
                            Min = "&H" & Hex(UInt64.MinValue)
                        ElseIf CDec(Min) > UInt64.MaxValue Then
                            Min = "&H" & Hex(UInt64.MaxValue)
                        End If
                    End If
                    If IsNumeric(Max) Then
                        If CDec(Max) < UInt64.MinValue Then
                            Max = "&H" & Hex(UInt64.MinValue)
                        ElseIf CDec(Max) > UInt64.MaxValue Then
                            Max = "&H" & Hex(UInt64.MaxValue)
                        End If
                    End If
                End If
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' e.Row and e.Column identify the cell being left. The bounds check skips sheet cells that lie
    ''' beyond the rows and columns held in Info's edit array, so indexing Cells cannot go out of
    ''' range.
    ''' </summary>
    Private Sub EditSpread_LeaveCell(sender As Object, e As LeaveCellEventArgs) Handles EditSpread.LeaveCell
        If e.Row < Info.InputArray.Edit.Array.RowCount AndAlso e.Column < Info.InputArray.Edit.Array.ColumnCount Then
            ' Leaving a cell always clears its error flag, whatever its type.
            Info.InputArray.Edit.Array.Cells(e.Row, e.Column).HasError = False
            ' For dropdown cells the grid's displayed text is the source of the value, so it is
            ' copied into the Current text value of the array entry when the cell is left.
            If Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Type = InfoStruct.CellTypes.DropDown Then
                Info.InputArray.Edit.Array.Cells(e.Row, e.Column).Text.Value.Current = EditSpread.Sheets(0).Cells(e.Row, e.Column).Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' Typing on a selected cell starts editing without a double-click. ActiveRowIndex and
    ''' ActiveColumnIndex of -1 mean no active cell. Keys.Space through Keys.F16 spans letters,
    ''' digits, numpad keys and F1–F16, but also arrows, Home, End, Insert and Delete. Enter, Tab,
    ''' Escape and the Shift/Ctrl keys fall below Space and are excluded.
    ''' </summary>
    Private Sub EditSpread_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles EditSpread.KeyDown
        If Not EditSpread.EditMode AndAlso EditSpread.Sheets(0).ActiveRowIndex > -1 AndAlso EditSpread.Sheets(0).ActiveColumnIndex > -1 AndAlso e.KeyCode >= Keys.Space AndAlso e.KeyCode <= Keys.F16 Then
            ' The key event is passed on so the grid can take the pressed key into the editor it
            ' opens.
            EditSpread.StartCellEditing(e, False)
        End If
    End Sub

End Class
