Imports System.Data.SqlClient
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.Media
Imports System.Reflection
Imports SoldaBex.TesterCommonFunctions

Partial Public Class SpreadSheetInput
    Inherits System.Windows.Forms.UserControl
#Region "Public Function ApplyFormatStyle(ByVal Value As String, ByVal FormatStyle As FormatStyleStruct, ByRef ErrorMsg As String) As String"
    ''' <summary>
    ''' This Shared method checks and corrects one typed cell value. It returns the text to store
    ''' and sets ErrorMsg. An empty ErrorMsg means either the value passed, or it was clamped while
    ''' no warning mode was set. Value must not be Nothing, because the Dec and Hex branches call
    ''' Value.Length. Only the Custom branch has a Try, so exceptions from CDec in the Dec and Hex
    ''' branches reach the caller.
    ''' </summary>
    Public Shared Function ApplyFormatStyle(ByVal Value As String, ByVal FormatStyle As FormatStyleStruct, ByRef ErrorMsg As String) As String
        ' ErrorMsg is cleared first, so every later Return leaves either its own message or an
        ' empty string, never the caller's old text.
        ErrorMsg = ""
        ' TrySource is the text actually parsed. Value stays as typed, for messages and for
        ' in-range returns. The Custom branch parses Value as is, without the 0x rewrite below.
        Dim TrySource As String = Value

        ' StyleType is tested first and selects one of three separate paths. Dec and Hex run the
        ' same numeric limit ladder but write their results differently. Custom applies a pattern
        ' from FormatStyle.Custom. Any other StyleType, including an unset one, skips all of them
        ' and reaches the final Else with the "Not Set" message. Inside Dec and Hex, ValueType
        ' then picks which built-in integer range is enforced before the optional Min and Max are
        ' looked at.
        If FormatStyle.StyleType = FormatStyleStruct.FormatStyleTypes.Dec Then
            ' The rewrite fires only when at least one character follows the prefix. A bare "0x"
            ' is left alone and then fails IsNumeric.
            If Value.Length > 2 Then
                ' "0x" is turned into the VB "&H" form, which IsNumeric accepts as hex text. For
                ' example, "0x1F" is parsed as "&H1F", which is 31.
                If Value.Substring(0, 2).ToUpper = "0X" OrElse Value.Substring(0, 2).ToUpper = "&H" Then
                    ' ToUpper makes "0x", "0X", "&h" and "&H" all count, and each is rewritten to
                    ' the same "&H" form. For example, "&hff" becomes "&Hff" and is read as 255.
                    ' Value keeps the lowercase spelling for the messages and for an in-range
                    ' return.
                    TrySource = "&H" & Value.Substring(2)
                End If
            End If

            ' Non-numeric input is never corrected, only reported. The caller gets Value back with
            ' a message asking for a fix.
            If Not IsNumeric(TrySource) Then
                ' This message is written whatever MinMaxWarningMessage holds, unlike the clamp
                ' notices below, so non-numeric input always leaves ErrorMsg non-empty. Its
                ' "Error:" prefix sets it apart from the clamp notices, which all begin with
                ' "Input Value:". The style description in the text comes from
                ' FormatStyle.GetStyleTypeAndValueTypeAsString.
                ErrorMsg = "Error: Input Value: " & Value & " Must be numeric.  Enforced FormatStyle: " & FormatStyle.GetStyleTypeAndValueTypeAsString & ". Must Fix Value."
                ' Value is returned rather than TrySource, so the cell keeps exactly what was
                ' typed, any "0x" prefix included, and no limit has been applied to it.
                Return Value
            End If

            ' ValueType is read only after the numeric test passes, so non-numeric input gets the
            ' numeric message even when ValueType is unset. Every ValueType branch below repeats
            ' the same four tests and the same in-range return. Only the type limits and the limit
            ' names written into the messages differ.
            If FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Int8 Then
                ' The limits are tested in a fixed order: type minimum, type maximum,
                ' FormatStyle.Min, FormatStyle.Max. The first failure wins, so input outside the
                ' type range is clamped to the type limit even when Min or Max is tighter. For
                ' example, Int8 with Min "10" and input "-200" returns "-128".
                If CDec(TrySource) < SByte.MinValue Then
                    ' ErrorMsg is filled only for WarningOnly and WarningOkCancel. With any other
                    ' setting, the value is still clamped but ErrorMsg stays empty.
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' The message quotes Value as typed, while the limit is printed in
                        ' decimal. For example, Int8 with input "-300" in WarningOnly mode gives
                        ' "Input Value: -300 < -128 Int8.MinValue Limit. Enforced Int8.MinValue"
                        ' and the method returns "-128".
                        ErrorMsg = "Input Value: " & Value & " < " & SByte.MinValue.ToString & " Int8.MinValue Limit. Enforced Int8.MinValue"
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ' WarningOkCancel differs from WarningOnly only by the trailing "Press Ok
                        ' to Accept" text. The value returned just below is the same in both modes
                        ' and in every other mode.
                        ErrorMsg = "Input Value: " & Value & " < " & SByte.MinValue.ToString & " Int8.MinValue Limit. Enforced Int8.MinValue. Press Ok to Accept"
                    End If
                    ' SByte.MinValue.ToString is "-128", written as plain decimal text even if the
                    ' user typed a hex prefix.
                    Return SByte.MinValue.ToString
                ElseIf CDec(TrySource) > SByte.MaxValue Then
                    ' Hex-prefixed input is compared by its numeric value. For example, "0xFF" is
                    ' read through "&HFF" as 255, which is above 127, so an Int8 cell typed "0xFF"
                    ' comes back as "127".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & SByte.MaxValue.ToString & " Int8.MaxValue Limit. Enforced Int8.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & SByte.MaxValue.ToString & " Int8.MaxValue Limit. Enforced Int8.MaxValue. Press Ok to Accept"
                    End If
                    ' SByte.MaxValue.ToString is "127". The next two tests are never reached for
                    ' input outside -128..127.
                    Return SByte.MaxValue.ToString
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' CDec(FormatStyle.Min).ToString prints the limit in decimal, so a Min
                        ' stored as "&H10" appears in the message as 16.
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    ' A clamped result comes back as CDec(...).ToString, so it is plain decimal
                    ' text even when the user typed hex.
                    Return CDec(FormatStyle.Min).ToString
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    ' Max is reached only when the input passed both type limits and Min. For
                    ' example, Int8 with Max "100" and input "120": 120 is not above 127, Min does
                    ' not fire, and the Max test clamps the result to "100".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    ' As with Min, the Max result is the decimal form of the stored limit, not the
                    ' stored text, so a Max of "&H64" comes back as "100".
                    Return CDec(FormatStyle.Max).ToString
                Else
                    ' An in-range value is returned as typed, so a Dec cell keeps "0x1F" rather
                    ' than "31".
                    Return Value
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Int16 Then
                ' The Int16 range is -32768 to 32767. The check order is the same as for Int8.
                If CDec(TrySource) < Int16.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & Int16.MinValue.ToString & " Int16.MinValue Limit. Enforced Int16.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & Int16.MinValue.ToString & " Int16.MinValue Limit. Enforced Int16.MinValue. Press Ok to Accept"
                    End If
                    ' Int16.MinValue.ToString is "-32768". Input such as "-40000" lands here
                    ' whatever Min says, because the type test comes first.
                    Return Int16.MinValue.ToString
                ElseIf CDec(TrySource) > Int16.MaxValue Then
                    ' Hex input above 0x7FFF counts as too large for Int16. For example, "0x8000"
                    ' is read as 32768, fails this test, and the method returns "32767".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & Int16.MaxValue.ToString & " Int16.MaxValue Limit. Enforced Int16.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & Int16.MaxValue.ToString & " Int16.MaxValue Limit. Enforced Int16.MaxValue. Press Ok to Accept"
                    End If
                    Return Int16.MaxValue.ToString
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    ' For example, Int16 with Min "-100" and input "-200" passes the type range,
                    ' fails Min here, and returns "-100".
                    Return CDec(FormatStyle.Min).ToString
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Max).ToString
                Else
                    ' An Int16 value inside every limit comes back untouched, so "0x7FFF" stays in
                    ' hex form although the comparisons treated it as 32767.
                    Return Value
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Int32 Then
                ' The Int32 range is -2147483648 to 2147483647. The check order is the same.
                If CDec(TrySource) < Int32.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & Int32.MinValue.ToString & " Int32.MinValue Limit. Enforced Int32.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & Int32.MinValue.ToString & " Int32.MinValue Limit. Enforced Int32.MinValue. Press Ok to Accept"
                    End If
                    ' Int32.MinValue.ToString is "-2147483648".
                    Return Int32.MinValue.ToString
                ElseIf CDec(TrySource) > Int32.MaxValue Then
                    ' Large typed numbers land here. For example, "3000000000" is above 2147483647
                    ' and the method returns "2147483647".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & Int32.MaxValue.ToString & " Int32.MaxValue Limit. Enforced Int32.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & Int32.MaxValue.ToString & " Int32.MaxValue Limit. Enforced Int32.MaxValue. Press Ok to Accept"
                    End If
                    Return Int32.MaxValue.ToString
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    ' A decimal input can stop at different steps of the ladder. Input "-5" with
                    ' Min "0" returns "0" here, while "-3000000000" never reaches Min and returns
                    ' the Int32 minimum instead.
                    Return CDec(FormatStyle.Min).ToString
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Max).ToString
                Else
                    ' Input that passed every Int32 test is returned as typed, with its original
                    ' spelling and any prefix.
                    Return Value
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Int64 Then
                ' Decimal holds the whole Int64 range exactly, so these comparisons do not round.
                If CDec(TrySource) < Int64.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & Int64.MinValue.ToString & " Int64.MinValue Limit. Enforced Int64.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & Int64.MinValue.ToString & " Int64.MinValue Limit. Enforced Int64.MinValue. Press Ok to Accept"
                    End If
                    ' Int64.MinValue.ToString is "-9223372036854775808". IsNumeric and CDec accept
                    ' numbers outside the Int64 range, so this test can fire.
                    Return Int64.MinValue.ToString
                ElseIf CDec(TrySource) > Int64.MaxValue Then
                    ' For example, "10000000000000000000" is numeric, fits in Decimal, exceeds
                    ' Int64.MaxValue, and returns "9223372036854775807".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & Int64.MaxValue.ToString & " Int64.MaxValue Limit. Enforced Int64.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & Int64.MaxValue.ToString & " Int64.MaxValue Limit. Enforced Int64.MaxValue. Press Ok to Accept"
                    End If
                    Return Int64.MaxValue.ToString
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    ' The Min and Max tests for Int64 work the same way as for the smaller types.
                    ' A Min outside the Int64 range is never reached, because the type tests
                    ' already returned.
                    Return CDec(FormatStyle.Min).ToString
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Max).ToString
                Else
                    ' In-range Int64 input is returned exactly as typed.
                    Return Value
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.UInt8 Then
                ' The UInt8 range is 0 to 255. A negative input is clamped to 0 before Min is
                ' looked at.
                If CDec(TrySource) < Byte.MinValue Then
                    ' For the unsigned types the type minimum is 0, so any negative input stops at
                    ' this test. The notice and the "0" result follow the same warning-mode rule
                    ' as the signed types.
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & Byte.MinValue.ToString & " UInt8.MinValue Limit. Enforced UInt8.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & Byte.MinValue.ToString & " UInt8.MinValue Limit. Enforced UInt8.MinValue. Press Ok to Accept"
                    End If
                    Return Byte.MinValue.ToString
                ElseIf CDec(TrySource) > Byte.MaxValue Then
                    ' Hex input above 0xFF fails here. For example, "0x100" is read as 256 and the
                    ' method returns "255".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & Byte.MaxValue.ToString & " UInt8.MaxValue Limit. Enforced UInt8.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & Byte.MaxValue.ToString & " UInt8.MaxValue Limit. Enforced UInt8.MaxValue. Press Ok to Accept"
                    End If
                    Return Byte.MaxValue.ToString
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    ' For example, UInt8 with Min "16" and input "0x0A": 10 is inside 0..255 but
                    ' below 16, so the decimal text "16" is returned even though hex was typed.
                    Return CDec(FormatStyle.Min).ToString
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Max).ToString
                Else
                    ' In-range UInt8 input keeps its typed form, so "0x0A" stays "0x0A" when no
                    ' Min applies.
                    Return Value
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.UInt16 Then
                ' The UInt16 range is 0 to 65535.
                If CDec(TrySource) < UInt16.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & UInt16.MinValue.ToString & " UInt16.MinValue Limit. Enforced UInt16.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & UInt16.MinValue.ToString & " UInt16.MinValue Limit. Enforced UInt16.MinValue. Press Ok to Accept"
                    End If
                    Return UInt16.MinValue.ToString
                ElseIf CDec(TrySource) > UInt16.MaxValue Then
                    ' For example, "70000" is above 65535 and returns "65535", and "0x10000" is
                    ' read as 65536 and returns the same.
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & UInt16.MaxValue.ToString & " UInt16.MaxValue Limit. Enforced UInt16.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & UInt16.MaxValue.ToString & " UInt16.MaxValue Limit. Enforced UInt16.MaxValue. Press Ok to Accept"
                    End If
                    Return UInt16.MaxValue.ToString
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    ' The Min limit is compared after the type limits, so with Min "100" an input
                    ' of "50" returns "100" while "-1" returns "0".
                    Return CDec(FormatStyle.Min).ToString
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Max).ToString
                Else
                    ' Input that passed every UInt16 test is returned as typed.
                    Return Value
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.UInt32 Then
                ' The UInt32 range is 0 to 4294967295.
                If CDec(TrySource) < UInt32.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & UInt32.MinValue.ToString & " UInt32.MinValue Limit. Enforced UInt32.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & UInt32.MinValue.ToString & " UInt32.MinValue Limit. Enforced UInt32.MinValue. Press Ok to Accept"
                    End If
                    ' UInt32.MinValue.ToString is "0", so every negative input on a UInt32 cell
                    ' returns "0".
                    Return UInt32.MinValue.ToString
                ElseIf CDec(TrySource) > UInt32.MaxValue Then
                    ' For example, "4294967296" is one past the maximum and returns "4294967295".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & UInt32.MaxValue.ToString & " UInt32.MaxValue Limit. Enforced UInt32.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & UInt32.MaxValue.ToString & " UInt32.MaxValue Limit. Enforced UInt32.MaxValue. Press Ok to Accept"
                    End If
                    Return UInt32.MaxValue.ToString
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Min).ToString
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Max).ToString
                Else
                    ' Input that passed every UInt32 test is returned as typed.
                    Return Value
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.UInt64 Then
                ' The UInt64 range is 0 to 18446744073709551615. Decimal holds both ends exactly.
                If CDec(TrySource) < UInt64.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & UInt64.MinValue.ToString & " UInt64.MinValue Limit. Enforced UInt64.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & UInt64.MinValue.ToString & " UInt64.MinValue Limit. Enforced UInt64.MinValue. Press Ok to Accept"
                    End If
                    Return UInt64.MinValue.ToString
                ElseIf CDec(TrySource) > UInt64.MaxValue Then
                    ' For example, "18446744073709551616" still fits in Decimal, is one above the
                    ' maximum, and returns "18446744073709551615".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & UInt64.MaxValue.ToString & " UInt64.MaxValue Limit. Enforced UInt64.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & UInt64.MaxValue.ToString & " UInt64.MaxValue Limit. Enforced UInt64.MaxValue. Press Ok to Accept"
                    End If
                    Return UInt64.MaxValue.ToString
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Min).ToString
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return CDec(FormatStyle.Max).ToString
                Else
                    ' Input that passed every UInt64 test is returned as typed.
                    Return Value
                End If
            Else
                ' Any other ValueType, including an unset one, returns Value unchanged.
                ErrorMsg = "Error: InputValue: " & Value & " StyleType.Dec: FormatStyle.ValueType: Not Set"
                ' Unlike the clamp notices, this message is written in every warning mode, so an
                ' unset ValueType on a Dec cell always leaves ErrorMsg non-empty.
                Return Value
            End If
        ElseIf FormatStyle.StyleType = FormatStyleStruct.FormatStyleTypes.Hex Then
            ' This records whether a hex prefix was typed. Hex input that is in range is kept as
            ' typed, while decimal input that is in range is rewritten to hex further down.
            Dim OriginalInputIsHex As Boolean = False
            ' This is the same prefix test as in the Dec branch. A bare "0x" or "&H" is too short
            ' to be rewritten, so OriginalInputIsHex stays False and IsNumeric then rejects it.
            If Value.Length > 2 Then
                If Value.Substring(0, 2).ToUpper = "0X" OrElse Value.Substring(0, 2).ToUpper = "&H" Then
                    TrySource = "&H" & Value.Substring(2)
                    ' The flag is set only here, so only input that started with "0x" or "&H" (any
                    ' case) is later returned in its own form.
                    OriginalInputIsHex = True
                End If
            End If

            ' Plain decimal input is accepted here too. It is range-checked by value and then
            ' converted.
            If Not IsNumeric(TrySource) Then
                ' This is the same non-numeric message as in Dec. Value is returned as typed, and
                ' no hex conversion is attempted on it.
                ErrorMsg = "Error: Input Value: " & Value & " Must be numeric.  Enforced FormatStyle: " & FormatStyle.GetStyleTypeAndValueTypeAsString & ". Must Fix Value."
                Return Value
            End If

            ' The Hex ladder mirrors the Dec ladder: type minimum, type maximum, Min, Max, then
            ' the in-range return. The first failing test decides the result. The only new step is
            ' the final split on OriginalInputIsHex.
            If FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Int8 Then
                ' The limit order is the same as in the Dec branch, but the type limits are
                ' returned as "0x" text built with Hex().
                If CDec(TrySource) < SByte.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' Hex(SByte.MinValue) gives "80", so the notice reads "< 0x80
                        ' Int8.MinValue Limit" even though the comparison itself used -128.
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(SByte.MinValue) & " Int8.MinValue Limit. Enforced Int8.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(SByte.MinValue) & " Int8.MinValue Limit. Enforced Int8.MinValue. Press Ok to Accept"
                    End If
                    ' Hex() of a negative value gives the two's-complement digits for its own type
                    ' width. SByte.MinValue therefore comes back as "0x80".
                    Return "0x" & Hex(SByte.MinValue)
                ElseIf CDec(TrySource) > SByte.MaxValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' The notice prints the maximum as "0x7F". For example, decimal input
                        ' "200" is above 127, so an Int8 hex cell returns "0x7F".
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(SByte.MaxValue) & " Int8.MaxValue Limit. Enforced Int8.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(SByte.MaxValue) & " Int8.MaxValue Limit. Enforced Int8.MaxValue. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(SByte.MaxValue)
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    ' Min is compared as a number through CDec, so it may be stored as decimal or
                    ' in "&H" form. For example, Min "&H10" with input "0x5" gives 5 < 16, and
                    ' both the notice and the result read "0x10".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    ' Min and Max are returned as stored, with only an "&H" prefix changed to
                    ' "0x". A Min stored as decimal text is returned as decimal text.
                    Return FormatStyle.Min.Replace("&H", "0x")
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' Replace rewrites only the exact upper-case "&H", so a limit stored as
                        ' "&h40" is shown and returned with that spelling.
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return FormatStyle.Max.Replace("&H", "0x")
                ElseIf OriginalInputIsHex Then
                    ' Hex input inside every limit is returned exactly as typed. "0x1f" keeps its
                    ' lowercase digits and "&H1F" keeps its "&H" prefix; neither is turned into
                    ' the other form.
                    Return Value
                Else
                    ' Decimal input that passed every limit is converted to hex, so "255" becomes
                    ' "0xFF". As with the limit messages, the note is set only in the two warning
                    ' modes.
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' This notice is written for input that passed every limit, because the
                        ' stored text changes form. Hex() is given Value rather than TrySource; on
                        ' this path the two hold the same text, because no prefix was found.
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction. Press Ok to Accept"
                    End If
                    ' For example, Int8 input "100" returns "0x64". With WarningOnly, the notice
                    ' reads "Input Value: 100 : 0x64 Enforced Hex restriction."
                    Return "0x" & Hex(Value)
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Int16 Then
                If CDec(TrySource) < Int16.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' Hex(Int16.MinValue) uses the Int16 width, so the notice prints "0x8000"
                        ' for -32768.
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(Int16.MinValue) & " Int16.MinValue Limit. Enforced Int16.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(Int16.MinValue) & " Int16.MinValue Limit. Enforced Int16.MinValue. Press Ok to Accept"
                    End If
                    ' The Int16 limits in hex are "0x8000" and "0x7FFF".
                    Return "0x" & Hex(Int16.MinValue)
                ElseIf CDec(TrySource) > Int16.MaxValue Then
                    ' For example, decimal input "40000" is above 32767 and comes back as
                    ' "0x7FFF".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(Int16.MaxValue) & " Int16.MaxValue Limit. Enforced Int16.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(Int16.MaxValue) & " Int16.MaxValue Limit. Enforced Int16.MaxValue. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(Int16.MaxValue)
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return FormatStyle.Min.Replace("&H", "0x")
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return FormatStyle.Max.Replace("&H", "0x")
                ElseIf OriginalInputIsHex Then
                    ' In-range hex keeps any leading zeros, so "0x0001" stays as typed rather than
                    ' becoming "0x1".
                    Return Value
                Else
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction. Press Ok to Accept"
                    End If
                    ' For example, decimal "1000" on an Int16 hex cell passes every limit and
                    ' becomes "0x3E8".
                    Return "0x" & Hex(Value)
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Int32 Then
                If CDec(TrySource) < Int32.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' The Int32 notice prints the type minimum as "0x80000000".
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(Int32.MinValue) & " Int32.MinValue Limit. Enforced Int32.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(Int32.MinValue) & " Int32.MinValue Limit. Enforced Int32.MinValue. Press Ok to Accept"
                    End If
                    ' The Int32 limits in hex are "0x80000000" and "0x7FFFFFFF".
                    Return "0x" & Hex(Int32.MinValue)
                ElseIf CDec(TrySource) > Int32.MaxValue Then
                    ' For example, decimal input "3000000000" is above the maximum and returns
                    ' "0x7FFFFFFF".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(Int32.MaxValue) & " Int32.MaxValue Limit. Enforced Int32.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(Int32.MaxValue) & " Int32.MaxValue Limit. Enforced Int32.MaxValue. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(Int32.MaxValue)
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return FormatStyle.Min.Replace("&H", "0x")
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return FormatStyle.Max.Replace("&H", "0x")
                ElseIf OriginalInputIsHex Then
                    Return Value
                Else
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction. Press Ok to Accept"
                    End If
                    ' For example, decimal "65535" on an Int32 hex cell passes every limit and
                    ' becomes "0xFFFF".
                    Return "0x" & Hex(Value)
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Int64 Then
                If CDec(TrySource) < Int64.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(Int64.MinValue) & " Int64.MinValue Limit. Enforced Int64.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(Int64.MinValue) & " Int64.MinValue Limit. Enforced Int64.MinValue. Press Ok to Accept"
                    End If
                    ' The Int64 limits in hex are "0x8000000000000000" and "0x7FFFFFFFFFFFFFFF".
                    Return "0x" & Hex(Int64.MinValue)
                ElseIf CDec(TrySource) > Int64.MaxValue Then
                    ' For example, decimal "10000000000000000000" is above Int64.MaxValue and
                    ' returns "0x7FFFFFFFFFFFFFFF".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(Int64.MaxValue) & " Int64.MaxValue Limit. Enforced Int64.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(Int64.MaxValue) & " Int64.MaxValue Limit. Enforced Int64.MaxValue. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(Int64.MaxValue)
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return FormatStyle.Min.Replace("&H", "0x")
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return FormatStyle.Max.Replace("&H", "0x")
                ElseIf OriginalInputIsHex Then
                    Return Value
                Else
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(Value)
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.UInt8 Then
                If CDec(TrySource) < Byte.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ' Hex(Byte.MinValue) is "0", so the notice shows the minimum as "0x0".
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(Byte.MinValue) & " UInt8.MinValue Limit. Enforced UInt8.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(Byte.MinValue) & " UInt8.MinValue Limit. Enforced UInt8.MinValue. Press Ok to Accept"
                    End If
                    ' The UInt8 limits in hex are "0x0" and "0xFF". Hex() adds no leading zeros.
                    Return "0x" & Hex(Byte.MinValue)
                ElseIf CDec(TrySource) > Byte.MaxValue Then
                    ' Decimal "300" and hex "0x100" are both above 255, and both return "0xFF".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(Byte.MaxValue) & " UInt8.MaxValue Limit. Enforced UInt8.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(Byte.MaxValue) & " UInt8.MaxValue Limit. Enforced UInt8.MaxValue. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(Byte.MaxValue)
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return FormatStyle.Min.Replace("&H", "0x")
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return FormatStyle.Max.Replace("&H", "0x")
                ElseIf OriginalInputIsHex Then
                    Return Value
                Else
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction. Press Ok to Accept"
                    End If
                    ' For example, decimal "200" on a UInt8 hex cell becomes "0xC8".
                    Return "0x" & Hex(Value)
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.UInt16 Then
                If CDec(TrySource) < UInt16.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(UInt16.MinValue) & " UInt16.MinValue Limit. Enforced UInt16.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(UInt16.MinValue) & " UInt16.MinValue Limit. Enforced UInt16.MinValue. Press Ok to Accept"
                    End If
                    ' The UInt16 limits in hex are "0x0" and "0xFFFF".
                    Return "0x" & Hex(UInt16.MinValue)
                ElseIf CDec(TrySource) > UInt16.MaxValue Then
                    ' For example, "70000" is above 65535 and returns "0xFFFF".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(UInt16.MaxValue) & " UInt16.MaxValue Limit. Enforced UInt16.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(UInt16.MaxValue) & " UInt16.MaxValue Limit. Enforced UInt16.MaxValue. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(UInt16.MaxValue)
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return FormatStyle.Min.Replace("&H", "0x")
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return FormatStyle.Max.Replace("&H", "0x")
                ElseIf OriginalInputIsHex Then
                    Return Value
                Else
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction. Press Ok to Accept"
                    End If
                    ' For example, decimal "4096" on a UInt16 hex cell becomes "0x1000".
                    Return "0x" & Hex(Value)
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.UInt32 Then
                If CDec(TrySource) < UInt32.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(UInt32.MinValue) & " UInt32.MinValue Limit. Enforced UInt32.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(UInt32.MinValue) & " UInt32.MinValue Limit. Enforced UInt32.MinValue. Press Ok to Accept"
                    End If
                    ' The UInt32 limits in hex are "0x0" and "0xFFFFFFFF".
                    Return "0x" & Hex(UInt32.MinValue)
                ElseIf CDec(TrySource) > UInt32.MaxValue Then
                    ' For example, "4294967296" is one above the maximum and returns "0xFFFFFFFF".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(UInt32.MaxValue) & " UInt32.MaxValue Limit. Enforced UInt32.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(UInt32.MaxValue) & " UInt32.MaxValue Limit. Enforced UInt32.MaxValue. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(UInt32.MaxValue)
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return FormatStyle.Min.Replace("&H", "0x")
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return FormatStyle.Max.Replace("&H", "0x")
                ElseIf OriginalInputIsHex Then
                    Return Value
                Else
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction. Press Ok to Accept"
                    End If
                    ' Decimal text that passes every UInt32 limit is rewritten the same way, so
                    ' "65536" becomes "0x10000".
                    Return "0x" & Hex(Value)
                End If
            ElseIf FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.UInt64 Then
                If CDec(TrySource) < UInt64.MinValue Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(UInt64.MinValue) & " UInt64.MinValue Limit. Enforced UInt64.MinValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < 0x" & Hex(UInt64.MinValue) & " UInt64.MinValue Limit. Enforced UInt64.MinValue. Press Ok to Accept"
                    End If
                    ' The UInt64 limits in hex are "0x0" and "0xFFFFFFFFFFFFFFFF".
                    Return "0x" & Hex(UInt64.MinValue)
                ElseIf CDec(TrySource) > UInt64.MaxValue Then
                    ' For example, "18446744073709551616" is one above the maximum and returns
                    ' "0xFFFFFFFFFFFFFFFF".
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(UInt64.MaxValue) & " UInt64.MaxValue Limit. Enforced UInt64.MaxValue."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > 0x" & Hex(UInt64.MaxValue) & " UInt64.MaxValue Limit. Enforced UInt64.MaxValue. Press Ok to Accept"
                    End If
                    Return "0x" & Hex(UInt64.MaxValue)
                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " < " & FormatStyle.Min.Replace("&H", "0x") & " Min Limit. Enforced Min. Press Ok to Accept"
                    End If
                    Return FormatStyle.Min.Replace("&H", "0x")
                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " > " & FormatStyle.Max.Replace("&H", "0x") & " Max Limit. Enforced Max. Press Ok to Accept"
                    End If
                    Return FormatStyle.Max.Replace("&H", "0x")
                ElseIf OriginalInputIsHex Then
                    Return Value
                Else
                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction."
                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                        ErrorMsg = "Input Value: " & Value & " : 0x" & Hex(Value) & " Enforced Hex restriction. Press Ok to Accept"
                    End If
                    ' Decimal text that passes every UInt64 limit is rewritten to hex, so
                    ' "4294967296" becomes "0x100000000".
                    Return "0x" & Hex(Value)
                End If
            Else
                ' Any other ValueType, including an unset one, returns Value unchanged.
                ErrorMsg = "Error: InputValue: " & Value & " StyleType.Dec: FormatStyle.ValueType: Not Set"
                ' As in the Dec branch, this message is written in every warning mode.
                Return Value
            End If

        ElseIf FormatStyle.StyleType = FormatStyleStruct.FormatStyleTypes.Custom Then
            ' A Custom StyleType is applied only when ValueType is Custom as well. Any other
            ' ValueType ends in the "Not Set" message at the end of this branch, before the
            ' pattern is read.
            If FormatStyle.ValueType = FormatStyleStruct.FormatValueTypes.Custom Then
                ' An empty pattern returns Value with no message. FormatStyle.Custom is read here,
                ' before the Try, so it must not be Nothing.
                If FormatStyle.Custom.Length > 0 Then
                    ' Any exception from parsing, formatting or building a DateTime below is
                    ' caught, turned into ErrorMsg, and Value is returned unchanged.
                    Try
                        ' The pattern tests run in a fixed order and the first match wins. The
                        ' order is bracketed FENG, bracketed ENG, the two exact address patterns,
                        ' bracketed @ # & masks, any pattern containing a date or time letter, and
                        ' finally a plain numeric format. FENG and ENG compare their keyword
                        ' through ToUpper, but the brackets must be exactly ">" and "<".
                        If FormatStyle.Custom.Length > 5 AndAlso FormatStyle.Custom.Substring(0, 1) = ">" AndAlso FormatStyle.Custom.Substring(FormatStyle.Custom.Length - 1, 1) = "<" _
                            AndAlso FormatStyle.Custom.Substring(1, 4).ToUpper = "FENG" Then '>FENG.0000000<  dynamically handles number of decimals
                            ' The > and < are stripped by writing back into FormatStyle.Custom.
                            ' Later checks, messages and the Catch all see the pattern without
                            ' brackets.
                            FormatStyle.Custom = FormatStyle.Custom.Substring(1, FormatStyle.Custom.Length - 2)
                            ' ">FENG<" passes the length test above, but stripping leaves "FENG",
                            ' which is shorter than six characters, so it ends in the "missing .0"
                            ' message. The ".0" must follow the keyword directly, so "FENG0.0"
                            ' also fails here.
                            If FormatStyle.Custom.Length >= 6 AndAlso FormatStyle.Custom.Substring(0, 6).ToUpper = "FENG.0" Then
                                ' This counts every "0" after the first ".", not only adjacent
                                ' ones. For example, "FENG.0000" gives DotZeroCount 4. The count
                                ' sets the digit width of the printed exponent, not the number of
                                ' mantissa decimals.
                                Dim CustomLocation As Integer = -1
                                ' The dot's position seeds the zero search. The ".0" check above
                                ' puts a dot at position 5, so the first search starts at position
                                ' 6.
                                CustomLocation = InStr(FormatStyle.Custom, ".")
                                Dim DotZeroCount As Integer = -1
                                ' DotZeroCount starts at -1 because the loop body adds one before
                                ' each search, the final failing search included. Traced on
                                ' "FENG.000": the searches find zeros at 6, 7 and 8, the fourth
                                ' search finds none, and the count ends at 3.
                                Do
                                    DotZeroCount += 1
                                    ' InStr returns 0 once no further "0" exists or the start is
                                    ' past the end, which ends the loop. Zeros after other
                                    ' characters count too, so "FENG.0x0" gives 2.
                                    CustomLocation = InStr(CustomLocation + 1, FormatStyle.Custom, "0")
                                Loop While CustomLocation > 0
                                ' The .NET "e" format writes six mantissa decimals and a signed
                                ' exponent of at least three digits. For example, 1234.5 becomes
                                ' "1.234500e+003". The exponent parsing below relies on that
                                ' shape.
                                TrySource = Format(CDec(TrySource), "e")
                                ' InStr is 1-based, so Substring(CustomLocation + 1) starts just
                                ' after the sign. In "1.234500e+003" the "e" is at 9, and
                                ' Substring(10) is "003".
                                CustomLocation = InStr(TrySource, "e+")
                                ' CDec above ran on Value as typed, since the Custom branch never
                                ' rewrites a prefix. Non-numeric input or "0x" input therefore
                                ' makes CDec throw before this point, and the Catch reports it
                                ' under the date label.
                                If CustomLocation > 0 Then
                                    ' Val reads the digits after the sign and stops at the first
                                    ' character it cannot use, so "004" gives 4. Format "e" keeps
                                    ' six mantissa decimals, so precision is lost before scaling.
                                    ' For example, 12345678 becomes "1.234568e+007", exponent 7
                                    ' gives group 2, and the result is 12345680 divided by 10^6,
                                    ' which is 12.34568.
                                    Dim ExponentValue As Integer = Val(TrySource.Substring(CustomLocation + 1))
                                    ' Positive exponents are rounded down to a multiple of three,
                                    ' so the mantissa lands between 1 and just under 1000. For
                                    ' example, 12345 is "1.234500e+004": exponent 4 gives group 1
                                    ' and divisor 1000, so the mantissa is 12.345.
                                    Dim ExponentValueGroupOf3 As Integer = Val(TrySource.Substring(CustomLocation + 1)) \ 3
                                    ' Exponent 0 returns the number with no exponent suffix at
                                    ' all.
                                    If ExponentValue = 0 Then
                                        Return CDec(TrySource).ToString
                                    Else
                                        ' The mantissa uses Double.ToString, and the exponent is
                                        ' left-padded with zeros to DotZeroCount digits. With
                                        ' "FENG.0000", 12345 gives "12.345e+0003" and 12.5 gives
                                        ' "12.5e+0000". If the exponent has more digits than
                                        ' DotZeroCount, New String gets a negative count and
                                        ' throws, and the Catch reports it.
                                        Return (Convert.ToDouble(CDec(TrySource)) / (10 ^ (ExponentValueGroupOf3 * 3))).ToString & "e+" & New String("0"c, DotZeroCount - (ExponentValueGroupOf3 * 3).ToString.Length) & (ExponentValueGroupOf3 * 3).ToString
                                    End If
                                Else
                                    ' Searching for "e-" finds the exponent sign even when the
                                    ' mantissa itself is negative, because the mantissa's minus
                                    ' sign is never preceded by "e".
                                    CustomLocation = InStr(TrySource, "e-")
                                    If CustomLocation > 0 Then
                                        ' Substring(CustomLocation + 1) skips both the "e" and the
                                        ' "-", so Val reads only the exponent digits.
                                        Dim ExponentValue As Integer = Val(TrySource.Substring(CustomLocation + 1))
                                        ' Integer division rounds toward zero, so exponent 4 gives
                                        ' 1 here. The adjustment below raises it to 2, which makes
                                        ' the suffix "e-0006" with "FENG.0000".
                                        Dim ExponentValueGroupOf3 As Integer = ExponentValue \ 3
                                        ' Negative exponents are rounded up to a multiple of
                                        ' three, which again keeps the mantissa between 1 and just
                                        ' under 1000. For example, 0.0125 is "1.250000e-002":
                                        ' exponent 2 rounds up to 3, 0.0125 × 1000 = 12.5, and the
                                        ' result is "12.5e-0003" with "FENG.0000".
                                        If ExponentValue / 3 <> ExponentValueGroupOf3 Then ExponentValueGroupOf3 += 1
                                        If ExponentValue = 0 Then
                                            Return CDec(TrySource).ToString
                                        Else
                                            ' Multiplying by the power of ten moves the decimal
                                            ' point right by the grouped exponent. If DotZeroCount
                                            ' is smaller than the exponent's digit count, New
                                            ' String gets a negative count, throws, and the Catch
                                            ' reports it, exactly as in the positive case.
                                            Return (Convert.ToDouble(CDec(TrySource)) * (10 ^ (ExponentValueGroupOf3 * 3))).ToString & "e-" & New String("0"c, DotZeroCount - (ExponentValueGroupOf3 * 3).ToString.Length) & (ExponentValueGroupOf3 * 3).ToString
                                        End If
                                    Else
                                        ' This is reached only when the formatted text contains
                                        ' neither "e+" nor "e-".
                                        ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " ENG FormatStyle.Custom Exponent: did not return + or -"
                                        ' Like every error in the Custom branch, this message is
                                        ' written in every warning mode, and Value is returned
                                        ' unchanged.
                                        Return Value
                                    End If
                                End If
                            Else
                                ' The message shows the pattern after its brackets were stripped,
                                ' because the strip wrote back into FormatStyle.Custom.
                                ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " >FENG< FormatStyle.Custom Invalid:  missing .0"
                                Return Value
                            End If
                        ElseIf FormatStyle.Custom.Length > 4 AndAlso FormatStyle.Custom.Substring(0, 1) = ">" AndAlso FormatStyle.Custom.Substring(FormatStyle.Custom.Length - 1, 1) = "<" AndAlso FormatStyle.Custom.Substring(1, 3).ToUpper = "ENG" Then '>ENG.0000000<  dynamically handles number of decimals
                            ' As in FENG, the brackets are stripped in place, so "ENG.000" is what
                            ' the later checks, messages and the Catch see.
                            FormatStyle.Custom = FormatStyle.Custom.Substring(1, FormatStyle.Custom.Length - 2)
                            ' ">ENG<" is long enough for the bracket test, but stripping leaves
                            ' "ENG", which fails this check and ends in the "missing .0" message.
                            If FormatStyle.Custom.Length >= 5 AndAlso FormatStyle.Custom.Substring(0, 5).ToUpper = "ENG.0" Then
                                Dim CustomLocation As Integer = -1
                                Dim ExponentValue As Integer = 0
                                CustomLocation = InStr(FormatStyle.Custom, ".")
                                Dim DotZeroCount As Integer = -1
                                ' This is the same zero count as in the FENG branch, and it also
                                ' sets only the exponent's digit width.
                                Do
                                    ' This is the same counting as in FENG, so "ENG.000" gives 3
                                    ' and "ENG.0" gives 1.
                                    DotZeroCount += 1
                                    CustomLocation = InStr(CustomLocation + 1, FormatStyle.Custom, "0")
                                Loop While CustomLocation > 0
                                ' As in FENG, TrySource here is Value as typed, so CDec throws on
                                ' non-numeric text and the Catch takes over.
                                TrySource = Format(CDec(TrySource), "e")
                                ' InStr gives the 1-based position of the sign, so
                                ' Substring(CustomLocation) starts at the first exponent digit.
                                CustomLocation = InStr(TrySource, "+")
                                ' The "e" format always writes an exponent sign, so "+" is found
                                ' for exponent zero as well, and ENG has no special case for it.
                                ' For example, 5 with "ENG.000" returns "5e+000", while FENG
                                ' returns the number without a suffix.
                                If CustomLocation > 0 Then
                                    ' Substring(CustomLocation) starts just after the "+". Example
                                    ' with "ENG.000": 12345 is "1.234500e+004", the exponent is 4,
                                    ' and the result is 1.2345 followed by "e+004".
                                    ExponentValue = Val(TrySource.Substring(CustomLocation))
                                    ' Unlike FENG, the exponent is not grouped by three. The
                                    ' mantissa is divided by the full exponent, so it stays
                                    ' between 1 and just under 10.
                                    Return (Convert.ToDouble(CDec(TrySource)) / (10 ^ ExponentValue)).ToString & "e+" & New String("0"c, DotZeroCount - ExponentValue.ToString.Length) & ExponentValue.ToString
                                Else
                                    ' InStrRev takes the last "-", which is the exponent sign even
                                    ' for a negative mantissa such as "-1.250000e-002".
                                    ' Substring(CustomLocation) then starts just after it.
                                    CustomLocation = InStrRev(TrySource, "-")
                                    If CustomLocation > 0 Then
                                        ExponentValue = Val(TrySource.Substring(CustomLocation))
                                        ' For example, 0.0125 with "ENG.000" has exponent 2 and
                                        ' returns 1.25 followed by "e-002". The width rule for New
                                        ' String is the same as in FENG, so an exponent with more
                                        ' digits than DotZeroCount throws.
                                        Return (Convert.ToDouble(CDec(TrySource)) * (10 ^ ExponentValue)).ToString & "e-" & New String("0"c, DotZeroCount - ExponentValue.ToString.Length) & ExponentValue.ToString
                                    Else
                                        ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " >ENG< FormatStyle.Custom Exponent: did not return + or -"
                                        Return Value
                                    End If
                                End If
                            Else
                                ' A bracketed ENG pattern without ".0" right after the keyword
                                ' ends here, with the stripped pattern in the message.
                                ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " >ENG< FormatStyle.Custom Invalid:  missing .0"
                                Return Value
                            End If
                        ElseIf FormatStyle.Custom = ">1.0.0.0<" Then
                            ' This matches only this exact text. Any other spelling falls through
                            ' to the later tests.
                            FormatStyle.Custom = FormatStyle.Custom.Substring(1, FormatStyle.Custom.Length - 2)
                            ' Reasons are kept in first-seen order. The Contains test lets each
                            ' reason appear once, however many octets fail it.
                            Dim ValuesToProcess As New List(Of String)
                            ' The mask is built alongside TrySource, one octet at a time, and is
                            ' quoted after "Check:" in the message.
                            Dim FormatStyleCustomMask As String = ""
                            ' TrySource is reused to collect the corrected address, so from here
                            ' on it no longer holds the input.
                            TrySource = ""
                            ' Exactly four dot-separated parts are required. Otherwise Value is
                            ' returned unchanged with a delimiter message, and nothing is
                            ' corrected.
                            Dim ValueStringArray() As String = Value.Split("."c)
                            ' An empty Value splits into one part and "1.2.3" into three, so both
                            ' end in the delimiter message without any octet being checked.
                            If ValueStringArray.Length = 4 Then
                                ' The loop tells the first, last and middle parts apart by index.
                                ' The first sets TrySource and the mask fresh, the middle ones
                                ' append with a trailing dot, and the last appends without one.
                                For ValueArrayIndex As Integer = 0 To ValueStringArray.Length - 1
                                    ' The first octet is held to 1..223 and the others to 0..255.
                                    ' A bad part is replaced by its nearest limit, or by the low
                                    ' limit when it is not numeric. An empty part counts as not
                                    ' numeric.
                                    If ValueArrayIndex = 0 Then
                                        ' IsNumeric decides whether the part is a number, and a
                                        ' numeric part is then measured with Val. So a part such
                                        ' as "&H10" counts as 16, and digits with surrounding
                                        ' spaces are still accepted.
                                        If Not IsNumeric(ValueStringArray(ValueArrayIndex)) Then
                                            TrySource = "1."
                                            If Not ValuesToProcess.Contains("MUST be numeric") Then
                                                ValuesToProcess.Add("MUST be numeric")
                                            End If
                                            ' The mask shows a bad part as typed and a good part
                                            ' as "x", so the message points at the failing octets.
                                            FormatStyleCustomMask = ValueStringArray(ValueArrayIndex) & "."
                                        Else
                                            If Val(ValueStringArray(ValueArrayIndex)) < 1 Then
                                                TrySource = "1."
                                                FormatStyleCustomMask = ValueStringArray(ValueArrayIndex) & "."
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            ElseIf Val(ValueStringArray(ValueArrayIndex)) > 223 Then
                                                TrySource = "223."
                                                FormatStyleCustomMask = ValueStringArray(ValueArrayIndex) & "."
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            Else
                                                ' An in-range part is copied as typed, so leading
                                                ' zeros such as "010" survive in the corrected
                                                ' address.
                                                TrySource = ValueStringArray(ValueArrayIndex) & "."
                                                FormatStyleCustomMask = "x."
                                            End If
                                        End If
                                    ElseIf ValueArrayIndex = ValueStringArray.Length - 1 Then
                                        ' The last octet gets no trailing dot, so the corrected
                                        ' address ends without one.
                                        If Not IsNumeric(ValueStringArray(ValueArrayIndex)) Then
                                            TrySource &= "0"
                                            FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex)
                                            If Not ValuesToProcess.Contains("MUST be numeric") Then
                                                ValuesToProcess.Add("MUST be numeric")
                                            End If
                                        Else
                                            ' A negative last part is replaced by 0 and leaves the
                                            ' mask as it is.
                                            If Val(ValueStringArray(ValueArrayIndex)) < 0 Then
                                                TrySource &= "0"
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            ElseIf Val(ValueStringArray(ValueArrayIndex)) > 255 Then
                                                TrySource &= "255"
                                                FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex)
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            Else
                                                TrySource &= ValueStringArray(ValueArrayIndex)
                                                FormatStyleCustomMask &= "x"
                                            End If
                                        End If
                                    Else
                                        If Not IsNumeric(ValueStringArray(ValueArrayIndex)) Then
                                            TrySource &= "0."
                                            FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex) & "."
                                            If Not ValuesToProcess.Contains("MUST be numeric") Then
                                                ValuesToProcess.Add("MUST be numeric")
                                            End If
                                        Else
                                            If Val(ValueStringArray(ValueArrayIndex)) < 0 Then
                                                TrySource &= "0."
                                                FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex) & "."
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            ElseIf Val(ValueStringArray(ValueArrayIndex)) > 255 Then
                                                TrySource &= "255."
                                                FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex) & "."
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            Else
                                                TrySource &= ValueStringArray(ValueArrayIndex) & "."
                                                FormatStyleCustomMask &= "x."
                                            End If
                                        End If
                                    End If
                                Next
                                If ValuesToProcess.Count > 0 Then
                                    ErrorMsg = "Check: " & FormatStyleCustomMask & " : "
                                    For ValueToProcessIndex As Integer = 0 To ValuesToProcess.Count - 1
                                        If ValueToProcessIndex = ValuesToProcess.Count - 1 Then
                                            ErrorMsg &= ValuesToProcess(ValueToProcessIndex)
                                        Else
                                            ErrorMsg &= ValuesToProcess(ValueToProcessIndex) & " : "
                                        End If
                                    Next
                                    ' This text is added in every warning mode, since
                                    ' MinMaxWarningMessage is not read anywhere in the address
                                    ' branches.
                                    ErrorMsg &= " NODE FormatStyle.Custom Invalid.  Enforced range restrictions.  Press Ok to Accept."
                                    ' When any problem was found, the corrected address is
                                    ' returned instead of Value.
                                    Return TrySource
                                Else
                                    ' With no problems, Value is returned instead of the rebuilt
                                    ' TrySource, so the input keeps its exact spelling.
                                    Return Value
                                End If
                            Else
                                ' A part count other than four is reported without any correction,
                                ' and Value comes back unchanged.
                                ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " NODE Delimitor Mismatch"
                                Return Value
                            End If
                        ElseIf FormatStyle.Custom = ">0.0.0.0<" Then
                            ' This is the same walk as the branch above, except that every octet,
                            ' the first included, is held to 0..255.
                            FormatStyle.Custom = FormatStyle.Custom.Substring(1, FormatStyle.Custom.Length - 2)
                            ' The reason list, mask and rebuilt TrySource work exactly as in the
                            ' branch above.
                            Dim ValuesToProcess As New List(Of String)
                            Dim FormatStyleCustomMask As String = ""
                            TrySource = ""
                            Dim ValueStringArray() As String = Value.Split("."c)
                            If ValueStringArray.Length = 4 Then
                                For ValueArrayIndex As Integer = 0 To ValueStringArray.Length - 1
                                    ' This pattern has no first-part case, so index 0 falls
                                    ' through to the middle-part rules and may be 0.
                                    If ValueArrayIndex = ValueStringArray.Length - 1 Then
                                        If Not IsNumeric(ValueStringArray(ValueArrayIndex)) Then
                                            TrySource &= "0"
                                            FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex)
                                            If Not ValuesToProcess.Contains("MUST be numeric") Then
                                                ValuesToProcess.Add("MUST be numeric")
                                            End If
                                        Else
                                            If Val(ValueStringArray(ValueArrayIndex)) < 0 Then
                                                TrySource &= "0"
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            ElseIf Val(ValueStringArray(ValueArrayIndex)) > 255 Then
                                                TrySource &= "255"
                                                FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex)
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            Else
                                                TrySource &= ValueStringArray(ValueArrayIndex)
                                                FormatStyleCustomMask &= "x"
                                            End If
                                        End If
                                    Else
                                        If Not IsNumeric(ValueStringArray(ValueArrayIndex)) Then
                                            TrySource &= "0."
                                            FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex) & "."
                                            If Not ValuesToProcess.Contains("MUST be numeric") Then
                                                ValuesToProcess.Add("MUST be numeric")
                                            End If
                                        Else
                                            If Val(ValueStringArray(ValueArrayIndex)) < 0 Then
                                                TrySource &= "0."
                                                FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex) & "."
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            ElseIf Val(ValueStringArray(ValueArrayIndex)) > 255 Then
                                                TrySource &= "255."
                                                FormatStyleCustomMask &= ValueStringArray(ValueArrayIndex) & "."
                                                If Not ValuesToProcess.Contains("out of range") Then
                                                    ValuesToProcess.Add("out of range")
                                                End If
                                            Else
                                                TrySource &= ValueStringArray(ValueArrayIndex) & "."
                                                FormatStyleCustomMask &= "x."
                                            End If
                                        End If
                                    End If
                                Next
                                If ValuesToProcess.Count > 0 Then
                                    ErrorMsg = "Check: " & FormatStyleCustomMask & " : "
                                    For ValueToProcessIndex As Integer = 0 To ValuesToProcess.Count - 1
                                        If ValueToProcessIndex = ValuesToProcess.Count - 1 Then
                                            ErrorMsg &= ValuesToProcess(ValueToProcessIndex)
                                        Else
                                            ErrorMsg &= ValuesToProcess(ValueToProcessIndex) & " : "
                                        End If
                                    Next
                                    ErrorMsg &= " NODE FormatStyle.Custom Invalid.  Enforced range restrictions.  Press Ok to Accept."
                                    Return TrySource
                                Else
                                    Return Value
                                End If
                            Else
                                ' As above, a part count other than four leaves Value unchanged
                                ' and only reports the mismatch.
                                ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " NODE Delimitor Mismatch"
                                Return Value
                            End If
                        ElseIf FormatStyle.Custom.Length > 2 AndAlso FormatStyle.Custom.Substring(0, 1) = ">" AndAlso FormatStyle.Custom.Substring(FormatStyle.Custom.Length - 1, 1) = "<" _
                            AndAlso (FormatStyle.Custom.Replace("\@", "").Contains("@") OrElse FormatStyle.Custom.Replace("\#", "").Contains("#") OrElse FormatStyle.Custom.Replace("\&", "").Contains("&")) Then 'code for @ # & chars
                            '@ any 0x20 - 0x7F character, # numeric character, & alpha character, \ escapes the next character
                            FormatStyle.Custom = FormatStyle.Custom.Substring(1, FormatStyle.Custom.Length - 2)
                            ' This branch is taken only when the bracketed pattern holds at least
                            ' one placeholder that has no backslash before it. A pattern such as
                            ' ">\#<" fails that test and falls through to the later pattern tests.
                            Dim ValuesToProcess As New List(Of String)
                            ' ValueIndex moves separately from CustomIndex because a backslash
                            ' uses up a pattern character without using an input character.
                            Dim ValueIndex As Integer = 0, EscapeSequence As Boolean = False
                            Dim FormatStyleCustomMask As String = ""
                            TrySource = ""
                            ' The loop walks the pattern, not the input. ValueIndex moves one
                            ' input character per pattern character, so input longer than the
                            ' pattern is not examined past the pattern's length. Input shorter
                            ' than the pattern is reported as missing characters.
                            For CustomIndex As Integer = 0 To FormatStyle.Custom.Length - 1
                                ' Once the input is used up, this test sends every remaining
                                ' pattern character to the missing branch, a backslash included.
                                ' So "\#" past the end of the input adds two "?" marks.
                                If ValueIndex < Value.Length Then
                                    ' A backslash makes the next pattern character literal.
                                    ' Continue For skips the ValueIndex step and the
                                    ' EscapeSequence reset at the bottom, so the backslash itself
                                    ' consumes no input character. For example, "\#" requires a
                                    ' literal "#" in the input.
                                    If FormatStyle.Custom.Substring(CustomIndex, 1) = "\" Then
                                        ' A backslash is never compared with the input, because
                                        ' this test runs before EscapeSequence is read. "\\"
                                        ' therefore sets the flag twice and does not require a
                                        ' literal backslash.
                                        EscapeSequence = True
                                        Continue For 'next char
                                    ElseIf FormatStyle.Custom.Substring(CustomIndex, 1) = "@" AndAlso Not EscapeSequence Then 'any character 0x20 - 0x7F
                                        ' AscW gives the character's UTF-16 code, so the accepted
                                        ' range runs from space through 0x7F, both ends included.
                                        ' A tab or an accented letter fails.
                                        If AscW(Value.Substring(ValueIndex, 1)) < &H20 OrElse AscW(Value.Substring(ValueIndex, 1)) > &H7F Then
                                            If Not ValuesToProcess.Contains("MUST be 0x20 - 0x7F ASCII Character") Then
                                                ValuesToProcess.Add("MUST be 0x20 - 0x7F ASCII Character")
                                            End If
                                            ' TrySource collects only the rejected characters, in
                                            ' the order they were found.
                                            TrySource &= Value.Substring(ValueIndex, 1)
                                            FormatStyleCustomMask &= Value.Substring(ValueIndex, 1)
                                        Else
                                            ' "^" marks a good position in the mask. A bad
                                            ' position shows the typed character instead, so the
                                            ' message points at it.
                                            FormatStyleCustomMask &= "^"
                                        End If
                                    ElseIf FormatStyle.Custom.Substring(CustomIndex, 1) = "#" AndAlso Not EscapeSequence Then '0x30 - 0x39  numeric
                                        ' Only the ten ASCII digits pass. Signs, spaces, dots and
                                        ' every other character are rejected.
                                        If AscW(Value.Substring(ValueIndex, 1)) < &H30 OrElse AscW(Value.Substring(ValueIndex, 1)) > &H39 Then
                                            If Not ValuesToProcess.Contains("MUST be 0x30 - 0x39 ASCII Numeric Character") Then
                                                ValuesToProcess.Add("MUST be 0x30 - 0x39 ASCII Numeric Character")
                                            End If
                                            TrySource &= Value.Substring(ValueIndex, 1)
                                            FormatStyleCustomMask &= Value.Substring(ValueIndex, 1)
                                        Else
                                            FormatStyleCustomMask &= "^"
                                        End If
                                    ElseIf FormatStyle.Custom.Substring(CustomIndex, 1) = "&" AndAlso Not EscapeSequence Then 'characters a-z and A-Z
                                        ' A character fails only when it lies outside both the
                                        ' upper-case and the lower-case range.
                                        If (AscW(Value.Substring(ValueIndex, 1)) < &H41 OrElse AscW(Value.Substring(ValueIndex, 1)) > &H5A) _
                                            AndAlso (AscW(Value.Substring(ValueIndex, 1)) < &H61 OrElse AscW(Value.Substring(ValueIndex, 1)) > &H7A) Then
                                            If Not ValuesToProcess.Contains("MUST be 0x41 - 0x5A or 0x61 - 0x7A ASCII Uppercase/Lowercase Alpha Character") Then
                                                ValuesToProcess.Add("MUST be 0x41 - 0x5A or 0x61 - 0x7A ASCII Uppercase/Lowercase Alpha Character")
                                            End If
                                            TrySource &= Value.Substring(ValueIndex, 1)
                                            FormatStyleCustomMask &= Value.Substring(ValueIndex, 1)
                                        Else
                                            FormatStyleCustomMask &= "^"
                                        End If
                                    ElseIf FormatStyle.Custom.Substring(CustomIndex, 1) <> Value(ValueIndex) Then 'character must match char
                                        If Not ValuesToProcess.Contains("MUST Match Character Exactly") Then
                                            ValuesToProcess.Add("MUST Match Character Exactly")
                                        End If
                                        TrySource &= Value.Substring(ValueIndex, 1)
                                        FormatStyleCustomMask &= Value.Substring(ValueIndex, 1)
                                    Else
                                        FormatStyleCustomMask &= "^"
                                    End If
                                Else
                                    ' Positions past the end of the input show "?" in the mask.
                                    If Not ValuesToProcess.Contains("Expected characters missing") Then
                                        ValuesToProcess.Add("Expected characters missing")
                                    End If
                                    ' For example, pattern ">###<" with input "12" gives mask
                                    ' "^^?" and the reason "Expected characters missing".
                                    TrySource &= "?"
                                    FormatStyleCustomMask &= "?"
                                End If
                                ' Resetting here makes an escape cover exactly one following
                                ' pattern character.
                                EscapeSequence = False
                                ValueIndex += 1
                            Next
                            ' This branch never corrects anything. It returns Value in both
                            ' outcomes and only reports. For example, pattern ">##-&&<" with input
                            ' "1x-AB" gives mask "^x^^^" and the numeric-character reason.
                            If ValuesToProcess.Count > 0 Then
                                ' The reasons are joined with " : ", in the order they were first
                                ' met.
                                ErrorMsg = "Check: " & FormatStyleCustomMask & " : "
                                For ValueToProcessIndex As Integer = 0 To ValuesToProcess.Count - 1
                                    If ValueToProcessIndex = ValuesToProcess.Count - 1 Then
                                        ErrorMsg &= ValuesToProcess(ValueToProcessIndex)
                                    Else
                                        ErrorMsg &= ValuesToProcess(ValueToProcessIndex) & " : "
                                    End If
                                Next
                                ' This message is set whatever MinMaxWarningMessage holds. It
                                ' embeds the pattern without its brackets.
                                ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " : " & ErrorMsg & " ASCII / Numeric FormatStyle Invalid."
                                ' Value is returned unchanged whether or not problems were found,
                                ' and only ErrorMsg differs.
                                Return Value
                            Else
                                Return Value
                            End If

                        ElseIf FormatStyle.Custom.Contains("M") OrElse FormatStyle.Custom.Contains("d") OrElse FormatStyle.Custom.Contains("y") _
                            OrElse FormatStyle.Custom.Contains("h") OrElse FormatStyle.Custom.Contains("m") OrElse FormatStyle.Custom.Contains("s") _
                            OrElse FormatStyle.Custom.Contains("f") Then 'date processing.
                            ' "-", space and ":" all become "/", so date and time parts can be
                            ' mixed in one pattern and split the same way. For example, pattern
                            ' "HH:mm" and input "7:5" both split into two parts.
                            Dim temFormatStyleCustom As String = FormatStyle.Custom.Replace("-", "/").Replace("-", "/").Replace(" ", "/").Replace(":", "/") 'normalize date and time delimitors
                            ' The input gets the same separator mapping as the pattern, so "7-5"
                            ' and "7:5" split alike. The dot is not a separator, which keeps
                            ' seconds and their fraction in one part.
                            Dim tempValue As String = Value.Replace("-", "/").Replace("-", "/").Replace(" ", "/").Replace(":", "/")  'normalize date and time delimitors
                            ' Both arrays stay Nothing unless both texts hold a separator, and the
                            ' test below treats Nothing as a mismatch.
                            Dim FormatStyleDelimitedDateTime() As String = Nothing
                            Dim ValueDelimitedDateTime() As String = Nothing
                            ' Both texts must contain a separator. A single-field pattern such as
                            ' "yyyy" therefore always ends in the delimiter mismatch message.
                            If temFormatStyleCustom.Contains("/") AndAlso tempValue.Contains("/") Then
                                ' Split keeps empty parts, so a doubled separator such as "1//2"
                                ' gives three parts, which must line up with three pattern parts.
                                FormatStyleDelimitedDateTime = temFormatStyleCustom.Split("/"c)
                                ValueDelimitedDateTime = tempValue.Split("/"c)
                            End If
                            ' Parts are matched by position, so the input and the pattern need the
                            ' same number of parts. Otherwise Value is returned with a message.
                            If Not IsNothing(FormatStyleDelimitedDateTime) AndAlso Not IsNothing(ValueDelimitedDateTime) AndAlso FormatStyleDelimitedDateTime.Length > 0 _
                                 AndAlso FormatStyleDelimitedDateTime.Length = ValueDelimitedDateTime.Length Then

                                ' -1 marks a field the pattern did not name. Milliseconds start at
                                ' 0 instead.
                                Dim NewMonth As Integer = -1, NewDay As Integer = -1, NewYear As Integer = -1,
                                    NewHour As Integer = -1, NewMinute As Integer = -1, NewSecond As Integer = -1,
                                    NewMilliSeconds As Integer = 0

                                ' Pattern parts other than the listed tokens are skipped, and
                                ' their input parts are ignored.
                                For TimeIndex As Integer = 0 To FormatStyleDelimitedDateTime.Length - 1
                                    ' Part tokens are compared exactly, and case matters. "M" and
                                    ' "MM" mean month, while "m" and "mm" mean minute. A longer
                                    ' token such as "MMM" matches nothing, so the month is taken
                                    ' from the current date.
                                    If FormatStyleDelimitedDateTime(TimeIndex) = "M" OrElse FormatStyleDelimitedDateTime(TimeIndex) = "MM" Then
                                        ' Val reads leading digits and returns 0 for text such as
                                        ' "Jan". Month 0 makes New DateTime throw below, and the
                                        ' Catch reports it.
                                        NewMonth = Val(ValueDelimitedDateTime(TimeIndex))
                                    ElseIf FormatStyleDelimitedDateTime(TimeIndex) = "d" OrElse FormatStyleDelimitedDateTime(TimeIndex) = "dd" Then
                                        NewDay = Val(ValueDelimitedDateTime(TimeIndex))
                                    ElseIf FormatStyleDelimitedDateTime(TimeIndex) = "y" OrElse FormatStyleDelimitedDateTime(TimeIndex) = "yy" _
                               OrElse FormatStyleDelimitedDateTime(TimeIndex) = "yyy" OrElse FormatStyleDelimitedDateTime(TimeIndex) = "yyyy" Then
                                        ' The year is taken as typed, so "24" becomes year 24, not
                                        ' a year in a nearby century. For example, pattern
                                        ' "MM-dd-yy" with input "1-2-24" builds January 2 of year
                                        ' 24 and returns "01-02-24".
                                        NewYear = Val(ValueDelimitedDateTime(TimeIndex))
                                    ElseIf FormatStyleDelimitedDateTime(TimeIndex).ToUpper = "H" OrElse FormatStyleDelimitedDateTime(TimeIndex) = "HH" Then
                                        ' ToUpper lets "h" and "H" both mark the hour, but "hh"
                                        ' matches neither test and is skipped, which leaves the
                                        ' hour from the current time.
                                        NewHour = Val(ValueDelimitedDateTime(TimeIndex))
                                    ElseIf FormatStyleDelimitedDateTime(TimeIndex) = "m" OrElse FormatStyleDelimitedDateTime(TimeIndex) = "mm" Then
                                        NewMinute = Val(ValueDelimitedDateTime(TimeIndex))
                                    ElseIf FormatStyleDelimitedDateTime(TimeIndex) = "s" OrElse FormatStyleDelimitedDateTime(TimeIndex) = "ss" _
                                        OrElse FormatStyleDelimitedDateTime(TimeIndex).Contains("s.") Then
                                        ' A part such as "ss.fff" carries seconds and milliseconds
                                        ' together. The input part is split on ".", and the piece
                                        ' after the dot is read with Val.
                                        If ValueDelimitedDateTime(TimeIndex).Contains(".") Then 'seconds MilliSeconds
                                            Dim tempValues() As String = ValueDelimitedDateTime(TimeIndex).Split("."c)
                                            ' Val of the part before the dot gives the seconds, so
                                            ' "05.25" gives 5.
                                            NewSecond = Val(tempValues(0))
                                            ' The fraction is padded or cut to three digits before
                                            ' Val, so ".5" gives 500 milliseconds and ".1234"
                                            ' gives 123.
                                            NewMilliSeconds = Val(tempValues(1).PadRight(3, "0"c).Substring(0, 3))
                                        Else 'no MilliSeconds
                                            NewSecond = Val(ValueDelimitedDateTime(TimeIndex))
                                        End If
                                    End If
                                Next
                                ' Fields the pattern does not name are filled from the current
                                ' local time, reading Now once per field.
                                If NewMonth = -1 Then NewMonth = Now.Month
                                ' The -1 markers make fields the pattern did not name take today's
                                ' values. A field that the input gives as 0 is kept, because 0 is
                                ' not the marker.
                                If NewDay = -1 Then NewDay = Now.Day
                                If NewYear = -1 Then NewYear = Now.Year
                                If NewHour = -1 Then NewHour = Now.Hour
                                If NewMinute = -1 Then NewMinute = Now.Minute
                                If NewSecond = -1 Then NewSecond = Now.Second

                                ' New DateTime throws for impossible values such as month 13 or
                                ' hour 25, and the Catch reports them. The result is rebuilt with
                                ' the unmodified pattern, so the separators come out as the
                                ' pattern has them. For example, "HH:mm" with input "7:5" returns
                                ' "07:05".
                                Return Format(New DateTime(NewYear, NewMonth, NewDay, NewHour, NewMinute, NewSecond, NewMilliSeconds), FormatStyle.Custom)
                            Else
                                ' A pattern or input without a separator, or one with a different
                                ' number of parts, ends here, and Value is returned unchanged.
                                ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " Date FormatStyle Delimitor Mismatch"
                                Return Value
                            End If
                        Else 'numeric processing.
                            ' The input is formatted first, and every range check uses the
                            ' formatted text. Any rounding in the pattern therefore happens before
                            ' the limits are applied. For example, pattern "0" turns "2.6" into
                            ' "3" before Max is compared. Non-numeric input makes CDec throw here
                            ' and ends in the Catch.
                            TrySource = Format(CDec(TrySource), FormatStyle.Custom)
                            ' Without IsNumericValue, the formatted text is returned with no limit
                            ' checks.
                            If FormatStyle.IsNumericValue Then
                                ' The formatted text is parsed again with CDec, so the pattern
                                ' must produce text CDec can read. Otherwise the Catch takes over.
                                If CDec(TrySource) < Int64.MinValue Then
                                    ' The Int64 limits apply whatever the pattern is. A formatted
                                    ' value below -9223372036854775808 returns that minimum as
                                    ' plain text.
                                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                                        ErrorMsg = "Input Value: " & Value & " < " & Int64.MinValue.ToString & " IsNumericValue: Int64.MinValue Limit. Enforced Min."
                                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                                        ErrorMsg = "Input Value: " & Value & " < " & Int64.MinValue.ToString & " IsNumericValue: Int64.MinValue Limit. Enforced Min. Press Ok to Accept"
                                    End If
                                    Return Int64.MinValue.ToString
                                ElseIf CDec(TrySource) > Int64.MaxValue Then
                                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                                        ErrorMsg = "Input Value: " & Value & " > " & Int64.MaxValue.ToString & "IsNumericValue: Int64.MaxValue Limit. Enforced Max."
                                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                                        ErrorMsg = "Input Value: " & Value & " > " & Int64.MaxValue.ToString & "IsNumericValue: Int64.MaxValue Limit. Enforced Max. Press Ok to Accept"
                                    End If
                                    ' The Int64 maximum is returned as plain decimal text and is
                                    ' not passed through the pattern.
                                    Return Int64.MaxValue.ToString
                                ElseIf IsNumeric(FormatStyle.Min) AndAlso CDec(TrySource) < CDec(FormatStyle.Min) Then
                                    ' As in Dec, Min is skipped when it is not numeric. This also
                                    ' lets a discrete list stored in Min reach its test further
                                    ' down.
                                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min."
                                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                                        ErrorMsg = "Input Value: " & Value & " < " & CDec(FormatStyle.Min).ToString & " Min Limit. Enforced Min. Press Ok to Accept"
                                    End If
                                    ' Clamped results are plain CDec(...).ToString and are not
                                    ' passed through the pattern. For example, pattern "0.00" with
                                    ' Max "5" and input "7" returns "5".
                                    Return CDec(FormatStyle.Min).ToString
                                ElseIf IsNumeric(FormatStyle.Max) AndAlso CDec(TrySource) > CDec(FormatStyle.Max) Then
                                    If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max."
                                    ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                                        ErrorMsg = "Input Value: " & Value & " > " & CDec(FormatStyle.Max).ToString & " Max Limit. Enforced Max. Press Ok to Accept"
                                    End If
                                    Return CDec(FormatStyle.Max).ToString
                                ElseIf FormatStyle.Min.Contains(";") Then 'min max discrete
                                    ' Entries are separated by "|", and each one holds either one
                                    ' number or a low and high bound joined by "_". Either bound
                                    ' may be empty, which leaves that side open, so "_10" means at
                                    ' most 10 and "20_" means at least 20.
                                    Dim DiscreteRanges() As String = FormatStyle.Min.Split("|"c)
                                    Dim BestCaseMatch As String = ""  'closest boundary to the input value
                                    ' The two trackers start empty, and the tests below read an
                                    ' empty tracker as "no previous entry".
                                    Dim DiscreteClosestLowerCaseBoundry As String = ""
                                    Dim DiscreteClosestUpperCaseBoundry As String = ""
                                    ' Entries are walked in list order, and the in-range test
                                    ' below looks at the previous entry's bounds. With ascending,
                                    ' non-overlapping entries, a value inside any entry is
                                    ' returned unchanged.
                                    For DiscreteIndex As Integer = 0 To DiscreteRanges.Length - 1
                                        ' An entry that splits into three or more parts, or a lone
                                        ' non-numeric entry such as the ";" marker, matches
                                        ' neither test and is skipped.
                                        Dim DiscreteMinMax() As String = DiscreteRanges(DiscreteIndex).Split("_"c)
                                        If DiscreteMinMax.Length = 1 AndAlso IsNumeric(DiscreteMinMax(0)) Then
                                            ' A single number must be matched exactly. A match
                                            ' returns at once, with ErrorMsg cleared of the misses
                                            ' collected so far.
                                            If CDec(TrySource) <> CDec(DiscreteMinMax(0)) Then
                                                ' Example with Min "1|5|10|;" and input "7": the
                                                ' fallback becomes 1, then 5 because 7 is above 5,
                                                ' and stays 5 because 7 is not above 10. The result
                                                ' is "5", with three "!=" misses in ErrorMsg.
                                                If ErrorMsg.Length = 0 Then
                                                    ErrorMsg = "Input Value: " & Value & " != " & DiscreteMinMax(0)
                                                Else
                                                    ErrorMsg &= "|Input Value: " & Value & " != " & DiscreteMinMax(0)
                                                End If
                                                ' A single number replaces the fallback when none is
                                                ' set yet, or when it is below the input.
                                                If BestCaseMatch.Length = 0 OrElse CDec(TrySource) > CDec(DiscreteMinMax(0)) Then BestCaseMatch = CDec(DiscreteMinMax(0)).ToString
                                            Else
                                                ErrorMsg = ""
                                                ' The formatted text is returned, so with pattern
                                                ' "0.00" an exact match on input "5" comes back as
                                                ' "5.00".
                                                Return TrySource
                                            End If
                                            ' The bound trackers hold the last examined entry's
                                            ' bounds. For a single number, both trackers equal
                                            ' that number.
                                            DiscreteClosestLowerCaseBoundry = DiscreteMinMax(0)
                                            DiscreteClosestUpperCaseBoundry = DiscreteMinMax(0)
                                        ElseIf DiscreteMinMax.Length = 2 Then
                                            ' Each bound must be empty or numeric. An entry with a
                                            ' non-numeric bound is skipped entirely and leaves the
                                            ' trackers unchanged.
                                            If DiscreteMinMax(0).Length = 0 OrElse IsNumeric(DiscreteMinMax(0)) Then
                                                If DiscreteMinMax(1).Length = 0 OrElse IsNumeric(DiscreteMinMax(1)) Then
                                                    ' Misses are collected in ErrorMsg, one per entry,
                                                    ' joined with "|".
                                                    If DiscreteMinMax(0).Length > 0 AndAlso CDec(TrySource) < CDec(DiscreteMinMax(0)) Then
                                                        If ErrorMsg.Length = 0 Then
                                                            ErrorMsg = "Input Value: " & Value & " < " & DiscreteMinMax(0)
                                                        Else
                                                            ErrorMsg &= "|Input Value: " & Value & " < " & DiscreteMinMax(0)
                                                        End If
                                                        ' A lower bound becomes the fallback only if two
                                                        ' things hold. First, there is no previous entry, or
                                                        ' the input is also below the previous entry's lower
                                                        ' bound. Second, no fallback is set yet, or this
                                                        ' bound is lower than the current one.
                                                        If (DiscreteClosestLowerCaseBoundry.Length = 0 OrElse CDec(TrySource) < CDec(DiscreteClosestLowerCaseBoundry)) _
               AndAlso (BestCaseMatch.Length = 0 OrElse CDec(DiscreteMinMax(0)) < CDec(BestCaseMatch)) Then
                                                            BestCaseMatch = CDec(DiscreteMinMax(0)).ToString
                                                        End If
                                                    ElseIf DiscreteMinMax(1).Length > 0 AndAlso CDec(TrySource) > CDec(DiscreteMinMax(1)) Then
                                                        If ErrorMsg.Length = 0 Then
                                                            ErrorMsg = "Input Value: " & Value & " > " & DiscreteMinMax(1)
                                                        Else
                                                            ErrorMsg &= "|Input Value: " & Value & " > " & DiscreteMinMax(1)
                                                        End If
                                                        ' An upper bound becomes the fallback only if two
                                                        ' things hold. First, there is no previous entry, or
                                                        ' the input is also above the previous entry's upper
                                                        ' bound. Second, no fallback is set yet, or this
                                                        ' bound is higher than the current one.
                                                        If (DiscreteClosestUpperCaseBoundry.Length = 0 OrElse CDec(TrySource) > CDec(DiscreteClosestUpperCaseBoundry)) _
               AndAlso (BestCaseMatch.Length = 0 OrElse CDec(DiscreteMinMax(1)) > CDec(BestCaseMatch)) Then
                                                            BestCaseMatch = CDec(DiscreteMinMax(1)).ToString
                                                        End If
                                                    Else
                                                        'if below min could be last below min or first below max
                                                        If DiscreteClosestUpperCaseBoundry.Length = 0 OrElse CDec(TrySource) >= CDec(DiscreteClosestUpperCaseBoundry) Then
                                                            ' The input is inside this entry and not below the
                                                            ' previous entry's upper bound, so it is accepted
                                                            ' and the earlier misses are dropped.
                                                            ErrorMsg = ""
                                                            ' For example, Min "5|10_20|;" with input "15": the
                                                            ' entry "5" misses and sets the fallback to 5, then
                                                            ' 15 lies inside 10_20 and is not below 5. So "15"
                                                            ' is returned and ErrorMsg is cleared.
                                                            Return TrySource
                                                        Else
                                                            ' The input is inside this entry but below the
                                                            ' previous entry's upper bound. This counts as a
                                                            ' miss against this entry's lower bound, or against
                                                            ' its upper bound when the lower side is open.
                                                            If CDec(TrySource) < CDec(DiscreteClosestUpperCaseBoundry) Then
                                                                If DiscreteMinMax(0).Length > 0 Then
                                                                    If ErrorMsg.Length = 0 Then
                                                                        ErrorMsg = "Input Value: " & Value & " < " & DiscreteMinMax(0)
                                                                    Else
                                                                        ErrorMsg &= "|Input Value: " & Value & " < " & DiscreteMinMax(0)
                                                                    End If
                                                                    If BestCaseMatch.Length = 0 OrElse CDec(DiscreteMinMax(0)) < CDec(BestCaseMatch) Then
                                                                        BestCaseMatch = CDec(DiscreteMinMax(0)).ToString
                                                                    End If
                                                                ElseIf DiscreteMinMax(1).Length > 0 Then
                                                                    If ErrorMsg.Length = 0 Then
                                                                        ErrorMsg = "Input Value: " & Value & " < " & DiscreteMinMax(1)
                                                                    Else
                                                                        ErrorMsg &= "|Input Value: " & Value & " < " & DiscreteMinMax(1)
                                                                    End If
                                                                    If BestCaseMatch.Length = 0 OrElse CDec(DiscreteMinMax(1)) < CDec(BestCaseMatch) Then
                                                                        BestCaseMatch = CDec(DiscreteMinMax(1)).ToString
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                    ' Bounds are recorded only for entries whose parts
                                                    ' are numeric. Skipped entries leave the trackers as
                                                    ' they were.
                                                    DiscreteClosestLowerCaseBoundry = DiscreteMinMax(0)
                                                    ' An open upper bound is stored as an empty tracker,
                                                    ' which the tests in later entries treat like the
                                                    ' start of the list.
                                                    DiscreteClosestUpperCaseBoundry = DiscreteMinMax(1)
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' The miss texts are built whatever MinMaxWarningMessage
                                    ' holds. Only this suffix depends on it.
                                    If ErrorMsg.Length > 0 Then
                                        ' The suffix is appended once, after all misses have been
                                        ' collected.
                                        If FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOnly Then
                                            ErrorMsg &= " Min Limit. Enforced Min."
                                        ElseIf FormatStyle.MinMaxWarningMessage = FormatStyleStruct.MinMaxWarningMessageTypes.WarningOkCancel Then
                                            ErrorMsg &= " Min Limit. Enforced Min. Enforced Max. Press Ok to Accept"
                                        End If
                                    End If
                                    ' Example with pattern "0" and Min "0_10|20_30|;". Input "25"
                                    ' passes the 20_30 entry and returns "25". Input "35" returns
                                    ' "30". Input "15" misses both entries and returns "10", with
                                    ' ErrorMsg "Input Value: 15 > 10|Input Value: 15 < 20" plus
                                    ' the suffix.
                                    If BestCaseMatch.Length > 0 Then
                                        ' The fallback is plain CDec text and is not passed
                                        ' through the pattern. So with pattern "0.00", a fallback
                                        ' from an entry written as "10" returns "10".
                                        Return BestCaseMatch
                                    End If
                                    ' Without a fallback, the formatted input is returned together
                                    ' with whatever misses were collected.
                                    Return TrySource
                                Else
                                    ' When Min is not a discrete list, the formatted text passed
                                    ' every limit and is returned.
                                    Return TrySource
                                End If
                            Else
                                ' Without IsNumericValue, the formatted text is returned and
                                ' ErrorMsg stays empty.
                                Return TrySource
                            End If
                        End If
                    Catch ex As Exception
                        ' The Catch uses the numeric label only for the exact pattern "0". Every
                        ' other pattern gets the date label.
                        If FormatStyle.Custom = "0" Then
                            ' FormatStyle.Custom is read after any bracket stripping above, so a
                            ' failure in the ">FENG.000<" branch is reported with the pattern
                            ' "FENG.000".
                            ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " Numeric FormatStyle.Custom Exception: " & ExceptionToString(ex)
                        Else
                            ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.Custom: " & FormatStyle.Custom & " Date FormatStyle.Custom Exception: " & ExceptionToString(ex)
                        End If
                        ' A failure never alters the cell: Value comes back unchanged.
                        Return Value
                    End Try
                Else
                    ' An empty Custom pattern means no formatting and no message: Value passes
                    ' through unchanged.
                    Return Value
                End If
            Else
                ' This message is written in every warning mode, and Value is returned unchanged.
                ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.StyleType.Custom: FormatStyle.ValueType: Not Set"
                Return Value
            End If
        Else
            ' Value is returned as typed, and ErrorMsg reports the unset StyleType whatever
            ' MinMaxWarningMessage holds.
            ErrorMsg = "Error: InputValue: " & Value & " FormatStyle.StyleType: Not Set"
            Return Value
        End If
    End Function
#End Region
End Class 'SpreadSheetInput
