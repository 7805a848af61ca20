' Holds the settings behind a spreadsheet-style input UserControl as nested value structures: the
' message strip, the controls grid and the edit grid, plus number-format styles.
' InputArrayStruct.Initialize first clears ErrorListRowDescription and then calls each part's
' Settings with fixed values. Every Settings method sets a field to its default, tries to convert
' the loosely typed argument, and keeps the default when conversion fails. Each failure is
' recorded as text in a returned list. FormatStyleStruct reads a format string, which may carry a
' bracketed warning tag, picks a style and value type, and passes them to SetItem.
Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl
    Partial Structure InfoStruct
        ''' <summary>
        ''' Structure field: whatever reads or writes it works on this stored value, and
        ''' GetInputArray hands out a separate copy.
        ''' </summary>
        Public InputArray As InputArrayStruct
        Public EditMode_Row As Integer
        Public EditMode_Column As Integer
        Public ControlsSpread_LeaveFocusNotAllowed As Boolean
        Public EditSpread_LeaveFocusNotAllowed As Boolean
        Public ClipBoardPasted As Boolean
        Public EventInfo As EventInfoStruct
        Public HoldCopyValue As HoldCopyValueStruct

        ''' <summary>
        ''' InputArrayStruct is a value type, so this returns a copy. Changing the returned value
        ''' does not change InfoStruct.InputArray.
        ''' </summary>
        Function GetInputArray() As InputArrayStruct
            Return InputArray
        End Function

        Partial Structure InputArrayStruct
            Public Message As MessageStruct
            Public Controls As ControlsStruct
            Public Edit As EditStruct

            ''' <summary>
            ''' Puts every part back into a known starting state. The error lists returned by the
            ''' Settings calls are discarded here, so a bad literal below would go unnoticed.
            ''' </summary>
            Sub Initialize()
                ' Cleared first so that messages built by the Settings calls below get no row
                ' prefix. Those methods read ErrorListRowDescription while formatting their first
                ' error.
                ErrorListRowDescription = ""
                ' These positional values equal MessageStruct.Defaults, and 1 is
                ' SizeType.Absolute. Keep them in step if the constants change.
                Message.Settings(False, 32, 1, "White", "Black", False)
                ' These values match TextStruct.Defaults: an 8.25-point regular font with an empty
                ' Value.
                Message.Text.Settings("Microsoft Sans Serif", 8.25F, False, False, False, "")
                ' Controls and Edit get the same first four values but different last two (2,2
                ' here, 0,1 for Edit).
                Controls.Settings(False, 0, 1, 1.0F, 2, 2)
                ' Both grids' arrays start with the same arguments and a Nothing last argument.
                Controls.Array.Settings(True, 0, 0, 0, 0, False, Nothing)
                Edit.Settings(False, 0, 1, 1.0F, 0, 1)
                Edit.Array.Settings(True, 0, 0, 0, 0, False, Nothing)
                ' Both modification flags start False so that the two kinds of change are tracked
                ' from a clean start.
                Edit.Array.isModifiedByTEC = False
                Edit.Array.isModifiedByUser = False
            End Sub

            ''' <summary>
            ''' Holds the message strip's layout and colours. Colours are kept as names rather than
            ''' Color values, and Text holds the font and the message string.
            ''' </summary>
            Structure MessageStruct
                Public Visible As Boolean
                Public Height As Integer
                Public SizeType As System.Windows.Forms.SizeType
                Public BackColor As String
                Public ForeColor As String
                Public _ReadOnly As Boolean
                Public Text As TextStruct

                ''' <summary>
                ''' Parameters are Object so callers can pass strings or numbers. An omitted
                ''' argument takes the matching Defaults constant, and Nothing also leaves the
                ''' default. Fields are assigned in the listed order, and the list is empty when
                ''' everything converts.
                ''' </summary>
                Function Settings(Optional ByVal iVisible As Object = Defaults.Visible, Optional ByVal iHeight As Object = Defaults.Height, Optional ByVal iSizeType As Object = Defaults.SizeType, Optional ByVal iBackColor As String = Defaults.BackColor, Optional ByVal iForeColor As String = Defaults.ForeColor, Optional ByVal iReadOnly As Object = Defaults._ReadOnly) As List(Of String)
                    Dim ErrorList As New List(Of String)
                    Dim sb As System.Text.StringBuilder = Nothing

                    ' Reset before the conversion so that a failed or Nothing argument leaves the
                    ' default, not the value from an earlier call.
                    Visible = Defaults.Visible
                    If Not IsNothing(iVisible) Then
                        Try
                            Visible = CBool(iVisible)
                        Catch ex As Exception
                            sb = New System.Text.StringBuilder
                            ' Only the first message in the list gets the row description, so a
                            ' caller joining the messages sees the row named once.
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                sb.Append(ErrorListRowDescription)
                            End If
                            sb.Append("iVisible")
                            sb.Append(": Expected: ")
                            sb.Append("Boolean")
                            sb.Append("; ObjectValue: ")
                            ' Safe to call ToString here because the IsNothing test above rules
                            ' out Nothing.
                            sb.Append(iVisible.ToString)
                            sb.Append(";Defaulted: ")
                            sb.Append(Defaults.Visible.ToString)
                            ErrorList.Add(sb.ToString)
                        End Try
                    End If

                    Height = Defaults.Height
                    If Not IsNothing(iHeight) Then
                        Try
                            ' CInt rounds to the nearest even number, so "12.5" gives 12. "abc"
                            ' throws, leaves 32 and adds "iHeight: Expected: Integer; ObjectValue:
                            ' abc;Defaulted: 32".
                            Height = CInt(iHeight)
                        Catch ex As Exception
                            sb = New System.Text.StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                sb.Append(ErrorListRowDescription)
                            End If
                            sb.Append("iHeight")
                            sb.Append(": Expected: ")
                            sb.Append("Integer")
                            sb.Append("; ObjectValue: ")
                            sb.Append(iHeight.ToString)
                            sb.Append(";Defaulted: ")
                            sb.Append(Defaults.Height.ToString)
                            ErrorList.Add(sb.ToString)
                        End Try
                    End If

                    SizeType = Defaults.SizeType
                    If Not IsNothing(iSizeType) Then
                        Try
                            ' The default is kept only when this conversion throws.
                            SizeType = CType(iSizeType, System.Windows.Forms.SizeType)
                        Catch ex As Exception
                            sb = New System.Text.StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                sb.Append(ErrorListRowDescription)
                            End If
                            sb.Append("iSizeType")
                            sb.Append(": Expected: ")
                            sb.Append("SizeType")
                            sb.Append("; ObjectValue: ")
                            sb.Append(iSizeType.ToString)
                            sb.Append(";Defaulted: ")
                            sb.Append(Defaults.SizeType.ToString)
                            ErrorList.Add(sb.ToString)
                        End Try
                    End If

                    ' Shared output holders for the two colour checks below. Each successful check
                    ' overwrites ColorName before it is used.
                    Dim ColorName As String = ""
                    Dim ColorValue As Color = Nothing

                    BackColor = Defaults.BackColor
                    ' A colour that fails the check silently keeps the default, with no entry in
                    ' ErrorList, unlike the other parameters.
                    If Not IsNothing(iBackColor) AndAlso TesterCommonFunctions.CheckColorByArgbOrKnownName(iBackColor, ColorValue, ColorName) Then
                        BackColor = ColorName.Trim
                    End If

                    ForeColor = Defaults.ForeColor
                    If Not IsNothing(iForeColor) AndAlso TesterCommonFunctions.CheckColorByArgbOrKnownName(iForeColor, ColorValue, ColorName) Then
                        ForeColor = ColorName.Trim
                    End If

                    _ReadOnly = Defaults._ReadOnly
                    If Not IsNothing(iReadOnly) Then
                        Try
                            _ReadOnly = CBool(iReadOnly)
                        Catch ex As Exception
                            sb = New System.Text.StringBuilder
                            If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                sb.Append(ErrorListRowDescription)
                            End If
                            sb.Append("iReadOnly")
                            sb.Append(": Expected: ")
                            sb.Append("Boolean")
                            sb.Append("; ObjectValue: ")
                            sb.Append(iReadOnly.ToString)
                            sb.Append(";Defaulted: ")
                            sb.Append(Defaults._ReadOnly.ToString)
                            ErrorList.Add(sb.ToString)
                        End Try
                    End If

                    ' Callers decide what to do with the messages. Fields already hold either
                    ' converted or default values whatever the list contains.
                    Return ErrorList
                End Function

                ''' <summary>
                ''' Font and text settings for the message. The font is rebuilt as a whole on each
                ''' Settings call.
                ''' </summary>
                Structure TextStruct
                    Public Font As Font
                    Public Value As String
                    Public BackColor As String
                    Public ForeColor As String

                    ''' <summary>
                    ''' Works like MessageStruct.Settings, except that the five font parts are
                    ''' gathered into locals and combined once at the end.
                    ''' </summary>
                    Function Settings(Optional ByVal ifontname As String = Defaults.fontname, Optional ByVal ifontsize As Object = Defaults.fontsize, Optional ByVal iisBold As Object = Defaults.isBold, Optional ByVal iisItalic As Object = Defaults.isItalic, Optional ByVal iisStrikeout As Object = Defaults.isStrikeout, Optional ByVal iValue As String = Defaults.Value) As List(Of String)
                        Dim ErrorList As New List(Of String)
                        Dim sb As System.Text.StringBuilder = Nothing

                        Dim FontName As String = Defaults.fontname
                        If Not IsNothing(ifontname) Then
                            ' The name is only trimmed, not checked. What happens with an unknown
                            ' name depends on CreateFont.
                            FontName = ifontname.Trim
                        End If

                        Dim FontSize As Single = Defaults.fontsize
                        If Not IsNothing(ifontsize) Then
                            Try
                                ' CSng accepts "10" or 10 and gives 10.0. A value that cannot
                                ' convert keeps 8.25 and adds an ifontsize message.
                                FontSize = CSng(ifontsize)
                            Catch ex As Exception
                                sb = New System.Text.StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    sb.Append(ErrorListRowDescription)
                                End If
                                sb.Append("ifontsize")
                                sb.Append(": Expected: ")
                                sb.Append("Single")
                                sb.Append("; ObjectValue: ")
                                sb.Append(ifontsize.ToString)
                                sb.Append(";Defaulted: ")
                                sb.Append(Defaults.fontsize.ToString)
                                ErrorList.Add(sb.ToString)
                            End Try
                        End If

                        Dim isBold As Boolean = Defaults.isBold
                        If Not IsNothing(iisBold) Then
                            Try
                                isBold = CBool(iisBold)
                            Catch ex As Exception
                                sb = New System.Text.StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    sb.Append(ErrorListRowDescription)
                                End If
                                sb.Append("iisBold")
                                sb.Append(": Expected: ")
                                sb.Append("Boolean")
                                sb.Append("; ObjectValue: ")
                                sb.Append(iisBold.ToString)
                                sb.Append(";Defaulted: ")
                                sb.Append(Defaults.isBold.ToString)
                                ErrorList.Add(sb.ToString)
                            End Try
                        End If

                        Dim isItalic As Boolean = Defaults.isItalic
                        If Not IsNothing(iisItalic) Then
                            Try
                                isItalic = CBool(iisItalic)
                            Catch ex As Exception
                                sb = New System.Text.StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    sb.Append(ErrorListRowDescription)
                                End If
                                sb.Append("iisItalic")
                                sb.Append(": Expected: ")
                                sb.Append("Boolean")
                                sb.Append("; ObjectValue: ")
                                sb.Append(iisItalic.ToString)
                                sb.Append(";Defaulted: ")
                                sb.Append(Defaults.isItalic.ToString)
                                ErrorList.Add(sb.ToString)
                            End Try
                        End If

                        Dim isStrikeout As Boolean = Defaults.isStrikeout
                        If Not IsNothing(iisStrikeout) Then
                            Try
                                isStrikeout = CBool(iisStrikeout)
                            Catch ex As Exception
                                sb = New System.Text.StringBuilder
                                If ErrorList.Count = 0 AndAlso ErrorListRowDescription.Length > 0 Then
                                    sb.Append(ErrorListRowDescription)
                                End If
                                sb.Append("iisStrikeout")
                                sb.Append(": Expected: ")
                                sb.Append("Boolean")
                                sb.Append("; ObjectValue: ")
                                sb.Append(iisStrikeout.ToString)
                                sb.Append(";Defaulted: ")
                                sb.Append(Defaults.isStrikeout.ToString)
                                ErrorList.Add(sb.ToString)
                            End Try
                        End If

                        ' Runs after all five parts are settled, so a bad size alone still
                        ' produces a font built from the default size and the given name and
                        ' styles.
                        Font = CreateFont(FontName, FontSize, isBold, isItalic, isStrikeout)

                        Value = Defaults.Value
                        If Not IsNothing(iValue) Then
                            ' Trimmed, so an all-space value is stored as an empty string.
                            Value = iValue.Trim
                        End If

                        Return ErrorList
                    End Function

                    ''' <summary>
                    ''' These constants serve as Optional parameter defaults, and VB copies such
                    ''' values into each call site. Callers must be recompiled after a change.
                    ''' </summary>
                    Structure Defaults
                        Public Const fontname As String = "Microsoft Sans Serif"
                        Public Const fontsize As Single = 8.25F
                        Public Const isBold As Boolean = False
                        Public Const isItalic As Boolean = False
                        Public Const isStrikeout As Boolean = False
                        Public Const Value As String = ""
                    End Structure
                End Structure

                ''' <summary>
                ''' These values are used both as optional-argument defaults and as fallbacks inside
                ''' Settings, so one change updates both paths.
                ''' </summary>
                Structure Defaults
                    Public Const Visible As Boolean = False
                    Public Const Height As Integer = 32
                    ''' <summary>
                    ''' Absolute makes Height count as pixels in the layout.
                    ''' </summary>
                    Public Const SizeType As System.Windows.Forms.SizeType = System.Windows.Forms.SizeType.Absolute
                    Public Const BackColor As String = "White"
                    Public Const ForeColor As String = "Black"
                    Public Const _ReadOnly As Boolean = False
                End Structure
            End Structure

            Partial Structure ControlsStruct
                Public Visible As Boolean
                Public Width As Integer
                Public SizeType As System.Windows.Forms.SizeType
                Public ZoomFactor As Single
                Public HorizontalScrollBarPolicy As FarPoint.Win.Spread.ScrollBarPolicy
                Public VerticalScrollBarPolicy As FarPoint.Win.Spread.ScrollBarPolicy
                'Zelfbouw, voor doorgeven naar private array, databinding error
                Public ActivatedRow As Integer
                Public ActivatedColumn As Integer
                ''' <summary>
                ''' The grid data for the controls grid, set up through Array.Settings in
                ''' Initialize.
                ''' </summary>
                Public Array As SpreadSheetStruct
            End Structure
        End Structure
    End Structure

    Partial Structure FormatStyleStruct
        ''' <summary>
        ''' The display base chosen by SetItemByFormatStyle: Hex for the "&gt;0X...&lt;" tokens, Dec
        ''' for the plain ones, Custom for anything else.
        ''' </summary>
        Enum FormatStyleTypes
            None
            Custom
            Hex
            Dec
        End Enum

        ''' <summary>
        ''' The integer width and sign picked from the token. Custom means the format text itself is
        ''' kept.
        ''' </summary>
        Enum FormatValueTypes
            None
            Custom
            Int8
            Int16
            Int32
            Int64
            UInt8
            UInt16
            UInt32
            UInt64
        End Enum

        Enum MinMaxWarningMessageTypes
            WarningWithAccept
            WarningOnly
            ''' <summary>
            ''' An alias with the same value as WarningWithAccept. Its name is still returned by
            ''' GetNames, so "[WarningOkCancel]" is a recognised tag too.
            ''' </summary>
            WarningOkCancel = WarningWithAccept
        End Enum

        ''' <summary>
        ''' iFormatStyle must not be Nothing, because Contains, Length and ToUpper are called on it.
        ''' Tokens must match the whole remaining string, ignoring case.
        ''' </summary>
        Sub SetItemByFormatStyle(ByVal iFormatStyle As String, Optional ByVal iisInteger As Boolean = False, Optional ByVal iisNumericValue As Boolean = False, Optional ByVal iMin As String = "", Optional ByVal iMax As String = "")

            'Controleer of het format-type een min-maxwarningmessagetype aangeeft ["WarningWithAccept","WarningOnly"].
            Dim WarningTypeIndex As Integer = -1
            ' GetNames returns every name, aliases included, so all three bracketed forms are
            ' searched.
            Dim WarningTypeNames() As String = [Enum].GetNames(GetType(MinMaxWarningMessageTypes))

            ' Tags are looked for only on numeric values. Otherwise a tag stays inside the format
            ' and ends up in the Custom branch unchanged.
            If iisNumericValue Then
                For i = 0 To WarningTypeNames.Length - 1
                    If iFormatStyle.Contains("[" & WarningTypeNames(i) & "]") Then
                        WarningTypeIndex = i
                        Exit For
                    End If
                Next

                If WarningTypeIndex > -1 Then
                    ' Replace removes every copy of the found tag. A second, different tag stays
                    ' in the string.
                    iFormatStyle = iFormatStyle.Replace("[" & WarningTypeNames(WarningTypeIndex) & "]", "")
                End If
            End If

            ' Checked before the tokens: an integer cell with no format, or with only a tag,
            ' becomes Dec/Int32 with that tag.
            If iisInteger AndAlso iFormatStyle.Length = 0 Then
                If WarningTypeIndex = -1 Then
                    'Bij Integer: if no format is entered, then use default Decimal
                    SetItem(FormatStyleTypes.Dec, FormatValueTypes.Int32, iisNumericValue, "", iMin, iMax)
                Else
                    ' The tag is passed on as the custom text, so the warning type survives even
                    ' though the style is Dec.
                    SetItem(FormatStyleTypes.Dec, FormatValueTypes.Int32, iisNumericValue, "[" & WarningTypeNames(WarningTypeIndex) & "]", iMin, iMax)
                End If

            ElseIf (iFormatStyle.ToUpper = ">INT8<") Then
                ' The tag is removed above, so ">int8<[WarningOnly]" matches here when numeric.
                ' This branch and the other token branches pass "" and not the tag.
                SetItem(FormatStyleTypes.Dec, FormatValueTypes.Int8, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">INT16<") Then
                SetItem(FormatStyleTypes.Dec, FormatValueTypes.Int16, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">INT32<") Then
                SetItem(FormatStyleTypes.Dec, FormatValueTypes.Int32, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">INT64<") Then
                SetItem(FormatStyleTypes.Dec, FormatValueTypes.Int64, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">UINT8<") Then
                SetItem(FormatStyleTypes.Dec, FormatValueTypes.UInt8, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">UINT16<") Then
                SetItem(FormatStyleTypes.Dec, FormatValueTypes.UInt16, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">UINT32<") Then
                SetItem(FormatStyleTypes.Dec, FormatValueTypes.UInt32, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">UINT64<") Then
                SetItem(FormatStyleTypes.Dec, FormatValueTypes.UInt64, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">0XINT8<") Then 'Hex-type
                SetItem(FormatStyleTypes.Hex, FormatValueTypes.Int8, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">0XINT16<") Then
                SetItem(FormatStyleTypes.Hex, FormatValueTypes.Int16, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">0XINT32<") Then
                SetItem(FormatStyleTypes.Hex, FormatValueTypes.Int32, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">0XINT64<") Then
                SetItem(FormatStyleTypes.Hex, FormatValueTypes.Int64, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">0XUINT8<") Then
                SetItem(FormatStyleTypes.Hex, FormatValueTypes.UInt8, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">0XUINT16<") Then
                SetItem(FormatStyleTypes.Hex, FormatValueTypes.UInt16, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">0XUINT32<") Then
                SetItem(FormatStyleTypes.Hex, FormatValueTypes.UInt32, iisNumericValue, "", iMin, iMax)

            ElseIf (iFormatStyle.ToUpper = ">0XUINT64<") Then
                SetItem(FormatStyleTypes.Hex, FormatValueTypes.UInt64, iisNumericValue, "", iMin, iMax)

            Else 'Custom

                ' No tag found, or a non-numeric value: the text is kept verbatim, so "0.00" goes
                ' through as the custom format and "" stays empty.
                If WarningTypeIndex = -1 Then
                    SetItem(FormatStyleTypes.Custom, FormatValueTypes.Custom, iisNumericValue, iFormatStyle, iMin, iMax)
                Else
                    ' With a warning tag, the rest of the custom format is kept and the tag is
                    ' appended again; an empty format becomes "0.0". For example,
                    ' "0.000[WarningOnly]" stays "0.000[WarningOnly]".
                    SetItem(FormatStyleTypes.Custom, FormatValueTypes.Custom, iisNumericValue, If(iFormatStyle.Length = 0, "0.0", iFormatStyle) & "[" & WarningTypeNames(WarningTypeIndex) & "]", iMin, iMax)
                End If

            End If
        End Sub


        ''' <summary>
        ''' Returns "Hex:Int16" for a Hex/Int16 item. For a Custom value type the custom text
        ''' replaces the type name, giving for example "Custom:0.00".
        ''' </summary>
        Function GetStyleTypeAndValueTypeAsString() As String
            If ValueType = FormatValueTypes.Custom Then
                Return StyleType.ToString & ":" & Custom
            Else
                Return StyleType.ToString & ":" & ValueType.ToString
            End If
        End Function

    End Structure


End Class
