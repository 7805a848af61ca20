' Turns one signal value into raw bytes inside a message buffer. EncodeAndDecodeType picks the
' conversion: a scaled or formula-driven integer, hex-digit characters, ASCII text, packed date
' digits, a number passed through ConvertFloatToHex32, a name=1 bit list, or a trailing checksum.
' Every branch moves the shared cursor EncodeParameters.ByteIdx and writes into the caller's
' DataBytes array. That array is resized with ReDim Preserve, so bytes written by earlier fields
' survive. The cursor is left on the last byte written, so a caller encoding several fields in
' turn can pass Start = -1 to continue from the previous field. Problems are collected in the
' returned EncodeByStatus instead of escaping as exceptions, and a successful call also returns
' the whole buffer as spaced hex text.
Partial Module TesterCommonFunctions

    ''' <summary>
    ''' Encodes EncodeByByteValues.SetValue into DataBytes, starting at the byte chosen by Start and
    ''' the incoming cursor. DataBytes, EncodeParameters, DataEncoded and DataEncodedLength are
    ''' outputs through ByRef, and FileName is not read here. A Length of -1 lets the value decide
    ''' how many bytes are written, while a positive Length fixes that count. In most branches the
    ''' field is zero- or space-padded or cut to fit.
    ''' </summary>
    Public Function EncodeByByte(ByVal EncodeByByteValues As EncodeByByteValuesStruct, ByRef EncodeParameters As SoldaBex.ClassGARVIDEX.EncodeDecodeParametersStruct, ByRef DataBytes As Byte(), ByRef DataEncoded As String, ByRef DataEncodedLength As Integer, ByRef FileName As String) As EncodeByStatus

        ' ProcName only builds the prefix of any error text that this call reports.
        Dim ProcName As String = "EncodeByByte"

        ' A fresh status is created on every call, so details from an earlier field never carry
        ' over into this one.
        EncodeByByte = New EncodeByStatus
        ' The prefix "Error: EncodeByByte: " is set once here; overrun messages and exception text
        ' from the branches and the Catch block are appended after it.
        EncodeByByte.Initialize("Error: " & ProcName & ": ")

        ' Both text outputs are cleared before any work. A call that fails therefore returns an
        ' empty dump and a length of zero rather than text left from an earlier call.
        DataEncoded = ""
        ' DataEncodedLength becomes non-zero only on the success path at the end, where it is set
        ' to the full buffer size.
        DataEncodedLength = 0

        ' All encoding sits in one Try, so an index below zero, a DataBytes too short for the
        ' checksum branch, or a failing conversion becomes error text on the status instead of an
        ' exception for the caller.
        Try

            ' Clamping runs only when Min and Max are not both zero. It is also skipped for type
            ' 47 with value descriptions, because there SetValue is matched as a description name,
            ' not read as a number.
            If (EncodeByByteValues.Min <> EncodeByByteValues.Max OrElse EncodeByByteValues.Min <> 0.0) AndAlso Not (EncodeByByteValues.EncodeAndDecodeType = 47 AndAlso Not IsNothing(EncodeByByteValues.ValueDescriptions)) Then
                ' Val understands the &H prefix but reads "0x80" as 0, so the text is uppercased
                ' and 0X is rewritten to &H first. A blank SetValue is also replaced by Min.
                ' Example: Min 0, Max 100 and SetValue "0x80" give Val 128, which is above Max, so
                ' SetValue becomes "100".
                If Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) < EncodeByByteValues.Min OrElse EncodeByByteValues.SetValue.Trim.Length = 0 Then
                    ' SetValue is overwritten with the clamped number as text, so every branch
                    ' below, formula or not, reads the clamped value.
                    EncodeByByteValues.SetValue = EncodeByByteValues.Min.ToString
                ElseIf Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) > EncodeByByteValues.Max Then
                    EncodeByByteValues.SetValue = EncodeByByteValues.Max.ToString
                End If
            End If

            ' Types 6, 7 and 8 share one path. They first build a hex digit string for the value,
            ' then copy its digit pairs into the buffer from the cursor in Motorola or Intel
            ' order.
            If EncodeByByteValues.EncodeAndDecodeType = 6 OrElse EncodeByByteValues.EncodeAndDecodeType = 7 _
                OrElse EncodeByByteValues.EncodeAndDecodeType = 8 Then 'Enumeration encode type

                ' TempStr ends up holding an even count of uppercase hex digits, most significant
                ' pair first; the write loops read it two characters at a time.
                Dim TempStr As String = ""

                ' A non-blank Formula takes precedence over Offset and Factor. Here the raw
                ' SetValue text is passed in without the 0x to &H rewrite that some other types
                ' apply.
                If EncodeByByteValues.Formula.Trim.Length > 0 Then

                    ' EvaluateEquation takes its inputs as a string array; this branch supplies a
                    ' single value at index 0.
                    Dim Values(0) As String
                    Values(0) = EncodeByByteValues.SetValue

                    ' EvaluateEquation returns text, which the block below range-checks as a
                    ' number according to the field width.
                    TempStr = EvaluateEquation(EncodeByByteValues.Formula, Values)

                    'Assume the encoded value is the Source Value
                    If EncodeByByteValues.Length <= 1 Then
                        ' The clamp range follows Length. Up to 1 byte (which includes 0 and -1)
                        ' is held to 0..255, up to 2 bytes to 0..65535, up to 4 bytes to the
                        ' UInteger range, and anything wider to the ULong range. Example: a result
                        ' of 300 with Length 1 becomes "255".
                        If Val(TempStr) < 0 Then
                            TempStr = Byte.MinValue.ToString
                        ElseIf Val(TempStr) > Byte.MaxValue Then
                            TempStr = Byte.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 2 Then
                        ' For a two-byte field a negative result becomes "0" and a result of 70000
                        ' becomes "65535".
                        If Val(TempStr) < 0 Then
                            TempStr = UShort.MinValue.ToString
                        ElseIf Val(TempStr) > UShort.MaxValue Then
                            TempStr = UShort.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 4 Then
                        ' Three- and four-byte fields share the UInteger limits, so a three-byte
                        ' field is not clamped to 24 bits here.
                        If Val(TempStr) < 0 Then
                            TempStr = UInteger.MinValue.ToString
                        ElseIf Val(TempStr) > UInteger.MaxValue Then
                            TempStr = UInteger.MaxValue.ToString
                        End If
                    Else
                        ' Val returns a Double, so these comparisons against the unsigned limits
                        ' are made in floating point.
                        If Val(TempStr) < 0 Then
                            TempStr = ULong.MinValue.ToString
                        ElseIf Val(TempStr) > ULong.MaxValue Then
                            TempStr = ULong.MaxValue.ToString
                        End If
                    End If
                    ' With a formula, Length -1 pads to 8 hex digits (four bytes); otherwise the
                    ' width is two digits per byte of Length. Truncate drops any fractional part
                    ' before Hex converts. Example: 300 with Length 2 gives "12C", padded to
                    ' "012C".
                    If EncodeByByteValues.Length = -1 Then
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * 4, "0"c)
                    Else
                        ' PadLeft only adds zeros and never shortens text. If Hex yields more than
                        ' 2 * Length digits, the loops below write only the first Length pairs,
                        ' which are the most significant ones.
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If
                Else
                    'Using the Default, and Ofset
                    If EncodeByByteValues.Length = -1 Then
                        ' Without a formula the raw value is (SetValue - Offset) / Factor, and
                        ' Length -1 pads it to 16 hex digits. Example: SetValue 55, Offset 5 and
                        ' Factor 2 give 25, hex "19".
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * 8, "0"c)
                    Else
                        ' Example for a fixed width: SetValue 55, Offset 5, Factor 2 and Length 2
                        ' give "0019", which becomes the bytes 0x00 and 0x19.
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If
                End If

                ' ByteOrder must equal "Motorola" exactly, including case. Any other text, empty
                ' text included, takes the Intel path.
                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    ' Start above -1 is an absolute byte index, Start = -1 keeps the cursor left
                    ' by the previous field, and Start below -1 skips ahead from that cursor. The
                    ' +1 offsets the decrement at the top of each Motorola write, so the first
                    ' byte lands exactly at Start. Example: Start 3 with Length 2 writes index 3
                    ' and then index 2.
                    If EncodeByByteValues.Start > -1 Then
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        ' For a relative Motorola skip, Start -3 adds 4 to the cursor. After the
                        ' decrement before the first write, the field begins three places past the
                        ' byte the previous field ended on.
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    ' When EncodeDecodeByType is 2 and the cursor sits exactly on LastByteIdx, it
                    ' moves one byte further before writing. The function resets
                    ' EncodeDecodeByType to 1 on exit, so this shift applies to one call only.
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    ' A positive DLC sets the buffer to exactly DLC bytes, growing or shrinking
                    ' it. If DLC is smaller than the field needs, the size check in the write loop
                    ' reports an overrun instead of growing the buffer.
                    If EncodeByByteValues.DLC > 0 Then
                        ' ReDim Preserve keeps bytes already written by earlier fields, and any
                        ' newly added slots start at zero.
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ' For Length -1 the byte count is half the digit count; CInt converts the
                        ' halved length back to an integer. Example: 16 digits with the cursor at
                        ' 4 give an upper bound of 4 + 8 = 12.
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + CInt(TempStr.Length / 2) - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ' For a fixed Length the buffer must reach the cursor plus Length bytes.
                        ' ReDim Preserve is applied even when the array is already larger, so a
                        ' longer buffer is cut back to that size.
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    ' Length -1 writes every digit pair in TempStr, so the field width comes from
                    ' the padded hex text, while a fixed Length writes exactly Length pairs.
                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx -= 1
                                ' Only the upper bound is checked here; a cursor below zero makes
                                ' the assignment throw and is handled by the Catch block.
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    ' Each pair is read back with Val and the &H prefix, so "2C"
                                    ' stores 44. The Double from Val is converted to Byte when it
                                    ' is stored.
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    ' On overrun the flag is raised and the loop stops, but bytes
                                    ' already written stay in the buffer.
                                    EncodeByByte._Error._Set = True
                                    ' The detail names the type, the failing index and the array
                                    ' size. Example: "6 ByteIdx: 8 Exceeds DataBytes Array Size:
                                    ' 8".
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' The PadLeft above guarantees at least 2 * Length digits, so Substring(i
                        ' * 2, 2) stays inside TempStr for every i in this loop.
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    ' Status is set to False on each branch that finishes; the check after the Try
                    ' turns it back to True if an overrun or an exception set _Set.
                    EncodeByByte._Error.Status = False

                Else 'Intel

                    ' Intel starts one byte before Start because its loop increments before each
                    ' write. Example: Start 3 with Length 2 puts the most significant pair at
                    ' index 3 and the next at index 4.
                    If EncodeByByteValues.Start > -1 Then
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        ' For a relative Intel skip, Start -3 adds 2. After the increment before
                        ' the first write, the field begins three places past the byte the
                        ' previous field ended on, which matches the Motorola rule.
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If
                    ' This shift past LastByteIdx is applied after the Start placement, so it can
                    ' also move an absolute Start one byte forward.
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    ' The sizing rules are the same as on the Motorola path, but here the cursor
                    ' starts at Start - 1, so the computed upper bound is two less for the same
                    ' Start.
                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + CInt(TempStr.Length / 2) - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    ' Intel writes the pairs upward in reading order, so the buffer holds the
                    ' value most significant byte first at increasing indexes.
                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    ' Example: TempStr "00000000000000C8" from Start 0 fills
                                    ' indexes 0 to 7, with 0xC8 at index 7.
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' Each loop pass writes exactly one byte, so after the loop the
                                ' cursor rests on the last byte of this field, ready for a
                                ' following Start = -1.
                                DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    ' The field may still be only partly written when the overrun flag was raised;
                    ' the final check reports that call as failed.
                    EncodeByByte._Error.Status = False

                End If

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 18 OrElse EncodeByByteValues.EncodeAndDecodeType = 19 _
                OrElse EncodeByByteValues.EncodeAndDecodeType = 20 Then

                ' Types 18, 19 and 20 compute their digit string the same way as types 6 to 8,
                ' including 8 digits for a formula result with Length -1 and 16 digits without a
                ' formula.
                Dim TempStr As String = ""

                If EncodeByByteValues.Formula.Trim.Length > 0 Then

                    ' The formula again receives SetValue as text, after any Min/Max clamping
                    ' applied at the top of the function.
                    Dim Values(0) As String
                    Values(0) = EncodeByByteValues.SetValue

                    ' The text returned by EvaluateEquation is kept only after the width-based
                    ' clamp below.
                    TempStr = EvaluateEquation(EncodeByByteValues.Formula, Values)

                    'Assume the encoded value is the Source Value
                    If EncodeByByteValues.Length <= 1 Then
                        ' Example: a formula result of -4 in a one-byte field becomes "0", which
                        ' encodes as 0x00.
                        If Val(TempStr) < 0 Then
                            TempStr = Byte.MinValue.ToString
                        ElseIf Val(TempStr) > Byte.MaxValue Then
                            TempStr = Byte.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 2 Then
                        ' Example: 65535 passes unchanged for Length 2, while 65536 is clamped to
                        ' it.
                        If Val(TempStr) < 0 Then
                            TempStr = UShort.MinValue.ToString
                        ElseIf Val(TempStr) > UShort.MaxValue Then
                            TempStr = UShort.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 4 Then
                        If Val(TempStr) < 0 Then
                            TempStr = UInteger.MinValue.ToString
                        ElseIf Val(TempStr) > UInteger.MaxValue Then
                            TempStr = UInteger.MaxValue.ToString
                        End If
                    Else
                        If Val(TempStr) < 0 Then
                            TempStr = ULong.MinValue.ToString
                        ElseIf Val(TempStr) > ULong.MaxValue Then
                            TempStr = ULong.MaxValue.ToString
                        End If
                    End If
                    If EncodeByByteValues.Length = -1 Then
                        ' With Length -1 the formula result always becomes exactly four bytes
                        ' here, because it was clamped to 0..255 above and then padded to 8
                        ' digits.
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * 4, "0"c)
                    Else
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If
                Else
                    'Using the Default, and Ofset
                    If EncodeByByteValues.Length = -1 Then
                        ' Example: SetValue "0x64", Offset 0 and Factor 0.5 give 100 / 0.5 = 200,
                        ' hex "C8", padded to 16 digits for Length -1.
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * 8, "0"c)
                    Else
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If
                End If

                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    ' Motorola cursor placement uses the same Start rules as the type 6 to 8 path:
                    ' the absolute index plus one, or a relative skip of |Start| + 1.
                    If EncodeByByteValues.Start > -1 Then
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ' A fixed DLC caps every field in the message to the same buffer length,
                        ' whatever Start and Length ask for.
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + CInt(TempStr.Length / 2) - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    Dim TempStr2 As String = ""
                    For i = 0 To TempStr.Length - 1 Step 2
                        TempStr2 = TempStr2 & TempStr.Substring(i, 2)
                    Next
                    TempStr = TempStr2

                    ' Example: TempStr "1234" with Start 5 and Length 2 writes 0x12 at index 5 and
                    ' then 0x34 at index 4.
                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    ' The decrement comes before the write, so the cursor ends on
                                    ' the lowest index this field touched.
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' A fixed Length writes exactly Length bytes even when the hex text is
                        ' longer, so an unclamped default-path value keeps only its leading pairs.
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                Else 'Intel

                    If EncodeByByteValues.Start > -1 Then
                        ' Intel cursor placement for these types mirrors the type 6 to 8 rule:
                        ' Start - 1, or a relative skip of |Start| - 1.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + CInt(TempStr.Length / 2) - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    Dim TempStr2 As String = ""
                    For i = 0 To TempStr.Length - 1 Step 2
                        TempStr2 = TempStr2 & TempStr.Substring(i, 2)
                    Next
                    TempStr = TempStr2

                    ' Example: TempStr "1234" with Start 5 and Length 2 writes 0x12 at index 5 and
                    ' 0x34 at index 6.
                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' After the loop the cursor rests on the highest index written, so
                                ' a following field with Start = -1 continues upward from there.
                                DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                End If

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 1 Then

                'ASCII String encode type

                Dim TempStr As String = EncodeByByteValues.SetValue

                ' Type 1 writes SetValue as text, one character per byte using its Asc code.
                ' Nothing is treated as empty so the length tests below can run.
                If IsNothing(TempStr) Then TempStr = ""

                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    If EncodeByByteValues.Start > -1 Then
                        ' The same Motorola Start rules as the numeric types place the first
                        ' character exactly at Start.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ' For text with Length -1 the buffer grows by one byte per character.
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    ' Motorola text is written backwards from Start. Example: "AB" at Start 2 puts
                    ' 0x41 at index 2 and 0x42 at index 1.
                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1
                                EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    ' Asc returns the character code that becomes the stored byte
                                    ' value; "A" is stored as 65.
                                    DataBytes(EncodeParameters.ByteIdx) = Asc(TempStr.Substring(i, 1))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' With a fixed Length and an empty string nothing is written at all,
                        ' although the buffer may already have been resized above.
                        If TempStr.Length > 0 Then
                            For i = 0 To EncodeByByteValues.Length - 1
                                EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    ' Characters past the end of the string are filled with
                                    ' spaces. Example: "AB" in a four-byte field writes 41 42 20
                                    ' 20 in write order.
                                    If i <= (TempStr.Length - 1) Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempStr.Substring(i, 1))
                                    Else
                                        ' Asc(" ") is 32 (0x20), the space used to pad short text.
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(" ")
                                    End If
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    ' Text fields have no range clamp beyond the optional one at the top, so any
                    ' string length is accepted for Length -1.
                    EncodeByByte._Error.Status = False

                Else

                    If EncodeByByteValues.Start > -1 Then
                        ' Intel text runs forward. Example: "AB" at Start 2 fills index 2 with
                        ' 0x41 and index 3 with 0x42.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If

                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ' Example: "HELLO" from Start 0 sets the upper bound to -1 + 1 + 5 - 1 =
                        ' 4, a five-byte buffer.
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Asc(TempStr.Substring(i, 1))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        If TempStr.Length > 0 Then
                            ' A fixed Length both cuts long text and space-pads short text, so
                            ' exactly Length bytes are written unless the buffer overruns.
                            For i = 0 To EncodeByByteValues.Length - 1
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    If i <= (TempStr.Length - 1) Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempStr.Substring(i, 1))
                                    Else
                                        ' Padding uses spaces here, while the type 2 and type 5
                                        ' branches pad with zero bytes.
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(" ")
                                    End If
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    EncodeByByte._Error.Status = False

                End If

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 31 OrElse EncodeByByteValues.EncodeAndDecodeType = 34 Then

                ' Types 31 and 34 always write text forward from Start and ignore ByteOrder. They
                ' then fill with zero bytes up to a four-byte boundary.
                Dim TempStr As String = ""

                TempStr = EncodeByByteValues.SetValue

                ' A Nothing SetValue becomes empty text. With Length -1 no character is then
                ' written, and the cursor still advances one byte further below.
                If IsNothing(TempStr) Then TempStr = ""

                If EncodeByByteValues.Start > -1 Then
                    ' Cursor placement uses the Intel form: Start - 1, or a relative skip of
                    ' |Start| - 1.
                    EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                ElseIf EncodeByByteValues.Start < -1 Then
                    EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                End If

                If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                    ' The LastByteIdx shift applies to these types as well, even though they take
                    ' no byte order.
                    EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                End If

                If EncodeByByteValues.DLC > 0 Then
                    ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                    ' The extra +1 sizes the buffer one byte beyond the text. The zero padding
                    ' below may resize it again.
                    ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1 + 1)
                ElseIf EncodeByByteValues.Length > 0 Then
                    ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1 + 1)
                End If

                ' GroupByteIdx counts the bytes written, wrapping at 4, so the padding step knows
                ' how many bytes the last group of four still needs.
                Dim GroupByteIdx As Integer = 0

                If EncodeByByteValues.Length = -1 Then
                    If TempStr.Length > 0 Then
                        For i = 0 To TempStr.Length - 1
                            ' Type 34 stops after 12 characters in the Length -1 mode only; a
                            ' fixed Length is not capped in this way.
                            If EncodeByByteValues.EncodeAndDecodeType = 34 AndAlso i >= 12 Then Exit For
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                DataBytes(EncodeParameters.ByteIdx) = Asc(TempStr.Substring(i, 1))
                                GroupByteIdx += 1
                                ' The counter wraps to 0 after each full group, so after "ABCD" it
                                ' is 0 again and no padding is added.
                                If GroupByteIdx >= 4 Then GroupByteIdx = 0
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If
                Else
                    ' In the fixed-length mode every position counts toward the group, space
                    ' padding included.
                    For i = 0 To EncodeByByteValues.Length - 1
                        EncodeParameters.ByteIdx += 1
                        If EncodeParameters.ByteIdx < DataBytes.Length Then
                            ' Short text is space-padded inside the fixed Length first; the zero
                            ' padding to a group of four follows after the loop.
                            If i <= (TempStr.Length - 1) Then
                                DataBytes(EncodeParameters.ByteIdx) = Asc(TempStr.Substring(i, 1))
                            Else
                                DataBytes(EncodeParameters.ByteIdx) = Asc(" ")
                            End If
                            GroupByteIdx += 1
                            If GroupByteIdx >= 4 Then GroupByteIdx = 0
                        Else
                            EncodeByByte._Error._Set = True
                            EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                            Exit For
                        End If
                    Next
                End If

                ' Example: "ABCDEF" from Start 0 writes indexes 0 to 5 and leaves GroupByteIdx at
                ' 2. The buffer is then resized to an upper bound of 5 + 2 = 7, and indexes 6 and
                ' 7 become 0.
                If GroupByteIdx > 0 Then
                    ' The new size here comes from the cursor alone, whatever size DLC or the
                    ' earlier ReDim set.
                    ReDim Preserve DataBytes(EncodeParameters.ByteIdx + (4 - GroupByteIdx))
                    For i = 1 To 4 - GroupByteIdx
                        EncodeParameters.ByteIdx += 1
                        If EncodeParameters.ByteIdx < DataBytes.Length Then
                            ' The padding bytes are 0, not spaces, which sets this group padding
                            ' apart from the space padding inside a fixed Length.
                            DataBytes(EncodeParameters.ByteIdx) = 0
                        Else
                            EncodeByByte._Error._Set = True
                            EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                            Exit For
                        End If
                    Next
                Else
                    ' When the text already ended on a four-byte boundary, the cursor still moves
                    ' one byte past it. A following field with Start = -1 then begins two bytes
                    ' after the text, because its own increment comes on top.
                    EncodeParameters.ByteIdx += 1
                End If

                EncodeByByte._Error.Status = False

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 30 Then

                ' Type 30 writes text forward like types 31 and 34 but without grouping or a
                ' character cap, and then moves the cursor one byte past the text.
                Dim TempStr As String = ""

                TempStr = EncodeByByteValues.SetValue

                If IsNothing(TempStr) Then TempStr = ""

                If EncodeByByteValues.Start > -1 Then
                    ' Intel-style placement puts the first character at Start whatever ByteOrder
                    ' says.
                    EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                ElseIf EncodeByByteValues.Start < -1 Then
                    EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                End If

                If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                    EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                End If

                If EncodeByByteValues.DLC > 0 Then
                    ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                    ' The +1 makes room for the byte after the text, which stays 0 when it is
                    ' newly allocated. Example: "AB" from Start 0 gives a three-byte buffer 41 42
                    ' 00.
                    ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1 + 1)
                ElseIf EncodeByByteValues.Length > 0 Then
                    ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1 + 1)
                End If

                If EncodeByByteValues.Length = -1 Then
                    If TempStr.Length > 0 Then
                        For i = 0 To TempStr.Length - 1
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                DataBytes(EncodeParameters.ByteIdx) = Asc(TempStr.Substring(i, 1))
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If
                Else
                    ' Fixed-length text is space-padded or cut to Length before the extra byte is
                    ' skipped.
                    For i = 0 To EncodeByByteValues.Length - 1
                        EncodeParameters.ByteIdx += 1
                        If EncodeParameters.ByteIdx < DataBytes.Length Then
                            If i <= (TempStr.Length - 1) Then
                                DataBytes(EncodeParameters.ByteIdx) = Asc(TempStr.Substring(i, 1))
                            Else
                                DataBytes(EncodeParameters.ByteIdx) = Asc(" ")
                            End If
                        Else
                            EncodeByByte._Error._Set = True
                            EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                            Exit For
                        End If
                    Next
                End If

                ' The cursor steps over the byte reserved after the text; in the "AB" example it
                ' ends at index 2.
                EncodeParameters.ByteIdx += 1

                EncodeByByte._Error.Status = False

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 44 Then

                ' Type 44 reads SetValue as name=value pairs separated by semicolons and builds a
                ' 64-bit mask. The i-th pair sets bit i when its value is "1".
                Dim TempStr As String = ""

                ' The text is uppercased, so values and names compare without regard to case; only
                ' the value part is tested below.
                TempStr = EncodeByByteValues.SetValue.ToUpper

                If IsNothing(TempStr) Then TempStr = ""

                If EncodeByByteValues.Start > -1 Then
                    ' Intel-style cursor placement; the mask bytes are still written most
                    ' significant first, whatever ByteOrder says.
                    EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                ElseIf EncodeByByteValues.Start < -1 Then
                    EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                End If

                If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                    EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                End If

                If EncodeByByteValues.DLC > 0 Then
                    ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                    ' Length -1 always reserves eight bytes, the full width of the mask, whatever
                    ' the number of pairs.
                    ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + 8 - 1)
                ElseIf EncodeByByteValues.Length > 0 Then
                    ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                End If

                Dim TempLong As Long
                TempLong = 0
                Dim FactorLong As Long
                FactorLong = 1

                ' Splitting empty text yields one empty entry, so an empty SetValue leaves the
                ' mask at 0.
                Dim Values() As String = TempStr.Split(";"c)
                If Values.Length > 0 Then
                    For i = 0 To Values.Length - 1
                        Dim SplitValue() As String = Values(i).Split("="c)
                        ' Pairs with any other value, or without exactly one "=", still use up a
                        ' bit position. Example: "A=1;B=0;C=1" gives the mask 1 Or 4 = 5.
                        If SplitValue.Length = 2 AndAlso SplitValue(1).Trim = "1" Then TempLong = TempLong Or FactorLong
                        ' Doubling FactorLong after each pair keeps it equal to the bit for the
                        ' next pair: 1, 2, 4, 8 and so on.
                        FactorLong = FactorLong + FactorLong
                        If FactorLong > Long.MaxValue Then Exit For
                    Next i
                End If

                ' Length -1 emits all eight bytes of the mask, most significant first. Example:
                ' mask 5 becomes 00 00 00 00 00 00 00 05.
                If EncodeByByteValues.Length = -1 Then

                    Dim InternalValue As Long = TempLong
                    Dim TempByte As Byte = 0
                    Dim InternalLoop As Integer = 0
                    Dim HasStarted As Boolean = False
                    Do
                        ' The shift by 56 brings the top byte down, and And 255 keeps only that
                        ' byte because >> on a Long copies the sign bit into the vacated
                        ' positions.
                        TempByte = CType(InternalValue >> (8 * 7) And 255, Byte)
                        ' Shifting left by 8 moves the next byte into the top position for the
                        ' following pass; bits shifted out are discarded.
                        InternalValue = InternalValue << 8
                        If TempByte >= 0 OrElse HasStarted OrElse InternalLoop = 8 - 1 Then
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                DataBytes(EncodeParameters.ByteIdx) = TempByte
                                HasStarted = True
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit Do
                            End If
                        End If
                        InternalLoop += 1
                    Loop While InternalLoop < 8

                Else

                    ' A fixed Length first drops the 8 - Length top bytes and then emits the
                    ' remaining Length bytes. Example: mask 5 with Length 2 shifts six times and
                    ' writes 00 05.
                    Dim InternalValue As Long = TempLong
                    Dim TempByte As Byte = 0
                    Dim InternalLoopBegin As Integer = 8 - EncodeByByteValues.Length
                    Dim HasStarted As Boolean = False
                    ' Each pass discards one high byte, so bits above Length * 8 never reach the
                    ' buffer.
                    For InternalLoop As Integer = 0 To InternalLoopBegin - 1
                        InternalValue = InternalValue << 8
                    Next
                    Do
                        TempByte = CType(InternalValue >> (8 * 7) And 255, Byte)
                        InternalValue = InternalValue << 8
                        If TempByte >= 0 OrElse HasStarted OrElse InternalLoopBegin = 8 - 1 Then
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                DataBytes(EncodeParameters.ByteIdx) = TempByte
                                HasStarted = True
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit Do
                            End If
                        End If
                        ' InternalLoopBegin counts up from 8 - Length, so the loop runs exactly
                        ' Length times when Length is between 1 and 8.
                        InternalLoopBegin += 1
                    Loop While InternalLoopBegin < 8

                End If

                EncodeByByte._Error.Status = False

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 2 Then

                ' Type 2 stores each hex-digit character of SetValue as its own byte with a value
                ' from 0 to 15; digits are not packed two to a byte.
                Dim TempValue As String = EncodeByByteValues.SetValue.ToUpper

                If IsNothing(TempValue) Then TempValue = ""

                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    If EncodeByByteValues.Start > -1 Then
                        ' Motorola placement makes the first digit land at Start; later digits
                        ' move to lower indexes.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempValue.Length > 0 Then
                        ' For Length -1 the buffer gets one byte per character, matching the
                        ' one-byte-per-digit layout.
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempValue.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempValue.Length > 0 Then
                            ' Example: "1F" at Start 4 puts 0x01 at index 4 and 0x0F at index 3.
                            For i = 0 To TempValue.Length - 1
                                EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    ' Digits subtract 48 ("0" is 48), and letters A to F subtract
                                    ' 55 ("A" is 65), giving 10 to 15. The ToUpper above lets
                                    ' lowercase letters match.
                                    If TempValue.Substring(i, 1) >= "0" AndAlso TempValue.Substring(i, 1) <= "9" Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempValue.Substring(i, 1)) - 48
                                    ElseIf TempValue.Substring(i, 1) >= "A" AndAlso TempValue.Substring(i, 1) <= "F" Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempValue.Substring(i, 1)) - 55
                                    Else
                                        ' Any other character, such as a space or "G", is stored
                                        ' as 0 instead of failing.
                                        DataBytes(EncodeParameters.ByteIdx) = 0
                                    End If
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' A fixed Length writes exactly Length bytes and zero-fills the positions
                        ' past the end of the string.
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                If i <= (TempValue.Length - 1) Then
                                    If TempValue.Substring(i, 1) >= "0" AndAlso TempValue.Substring(i, 1) <= "9" Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempValue.Substring(i, 1)) - 48
                                    ElseIf TempValue.Substring(i, 1) >= "A" AndAlso TempValue.Substring(i, 1) <= "F" Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempValue.Substring(i, 1)) - 55
                                    Else
                                        DataBytes(EncodeParameters.ByteIdx) = 0
                                    End If
                                Else
                                    ' Example: "A" in a three-byte field writes 0x0A followed by
                                    ' two zero bytes.
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                Else 'Intel

                    If EncodeByByteValues.Start > -1 Then
                        ' Intel writes the same digit values upward from Start. Example: "1F" at
                        ' Start 4 puts 0x01 at index 4 and 0x0F at index 5.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempValue.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempValue.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempValue.Length > 0 Then
                            For i = 0 To TempValue.Length - 1
                                ' Each character advances the cursor by one byte, so a following
                                ' field with Start = -1 starts right after the last digit.
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    If TempValue.Substring(i, 1) >= "0" AndAlso TempValue.Substring(i, 1) <= "9" Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempValue.Substring(i, 1)) - 48
                                    ElseIf TempValue.Substring(i, 1) >= "A" AndAlso TempValue.Substring(i, 1) <= "F" Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempValue.Substring(i, 1)) - 55
                                    Else
                                        DataBytes(EncodeParameters.ByteIdx) = 0
                                    End If
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' Positions past the end of the string become 0, matching the
                                ' Motorola branch.
                                If i <= (TempValue.Length - 1) Then
                                    If TempValue.Substring(i, 1) >= "0" AndAlso TempValue.Substring(i, 1) <= "9" Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempValue.Substring(i, 1)) - 48
                                    ElseIf TempValue.Substring(i, 1) >= "A" AndAlso TempValue.Substring(i, 1) <= "F" Then
                                        DataBytes(EncodeParameters.ByteIdx) = Asc(TempValue.Substring(i, 1)) - 55
                                    Else
                                        DataBytes(EncodeParameters.ByteIdx) = 0
                                    End If
                                Else
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                End If

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 5 Then

                ' Type 5 builds hex digits like types 6 to 8, with two differences. Length -1 pads
                ' to 8 digits on both the formula and the default path, and a field longer than 8
                ' bytes takes SetValue's hex digits as written.
                Dim TempStr As String = ""

                If EncodeByByteValues.Formula.Trim.Length > 0 Then

                    Dim Values(0) As String
                    ' Here the formula input has 0x rewritten to &H, so the formula receives hex
                    ' input in the form Val understands.
                    Values(0) = EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")
                    TempStr = EvaluateEquation(EncodeByByteValues.Formula, Values)

                    'Assume the encoded value is the Source Value
                    If EncodeByByteValues.Length <= 1 Then
                        If Val(TempStr) < 0 Then
                            ' A negative formula result in a one-byte field becomes "0".
                            TempStr = "0"
                        ElseIf Val(TempStr) > Byte.MaxValue Then
                            TempStr = Byte.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 2 Then
                        If Val(TempStr) < 0 Then
                            TempStr = UShort.MinValue.ToString
                        ElseIf Val(TempStr) > UShort.MaxValue Then
                            TempStr = UShort.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 4 Then
                        If Val(TempStr) < 0 Then
                            TempStr = UInteger.MinValue.ToString
                        ElseIf Val(TempStr) > UInteger.MaxValue Then
                            TempStr = UInteger.MaxValue.ToString
                        End If
                    Else
                        If Val(TempStr) < 0 Then
                            TempStr = ULong.MinValue.ToString
                        ElseIf Val(TempStr) > ULong.MaxValue Then
                            TempStr = ULong.MaxValue.ToString
                        End If
                    End If
                    If EncodeByByteValues.Length = -1 Then
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * 4, "0"c)
                    ElseIf EncodeByByteValues.Length <= 8 Then
                        ' Up to 8 bytes the formula result is clamped and converted numerically,
                        ' as in the other formula paths.
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    Else
                        ' For Length above 8 the numeric conversion is skipped and the text after
                        ' removing 0X is used as the digit string. Example: Length 10 with
                        ' "0x0102" gives "0102".
                        TempStr = EncodeByByteValues.SetValue.ToUpper.Replace("0X", "")
                    End If
                Else
                    'Using the Default, and Ofset
                    If EncodeByByteValues.Length = -1 Then
                        ' The default path scales by Offset and Factor; for Length -1 it pads to 8
                        ' digits, where types 6 to 8 use 16.
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * 4, "0"c)
                    ElseIf EncodeByByteValues.Length <= 8 Then
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    Else
                        ' The verbatim path ignores Offset and Factor, and TempStr then holds
                        ' exactly the digits that SetValue contained.
                        TempStr = EncodeByByteValues.SetValue.ToUpper.Replace("0X", "")
                    End If
                End If

                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    If EncodeByByteValues.Start > -1 Then
                        ' Motorola placement follows the same Start rules as the other numeric
                        ' types.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    ' For Length -1 every digit pair in the text is written
                                    ' downward from Start.
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' This check zero-fills the bytes beyond the available digit
                                ' pairs, which happens when the verbatim text is shorter than 2 *
                                ' Length. Example: "0102" in a Length 10 field writes 01 and 02,
                                ' then eight zero bytes.
                                If i <= CInt(TempStr.Length / 2) - 1 Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                                Else
                                    ' Zero fill keeps the byte count at exactly Length, so the
                                    ' cursor ends in the same place however short the text was.
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                Else 'Intel

                    If EncodeByByteValues.Start > -1 Then
                        ' Intel writes the pairs upward. Example: "0102" at Start 0 with Length 10
                        ' gives 01 02 00 00 00 00 00 00 00 00.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' The same zero fill as the Motorola branch covers pairs that the
                                ' text does not supply.
                                If i <= CInt(TempStr.Length / 2) - 1 Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                                Else
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                End If

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 28 Then

                ' Type 28 takes a numeric SetValue, which may be written as 0x hex, passes it to
                ' ConvertFloatToHex32, and writes the returned hex digits as bytes.
                Dim TempStr As String = EncodeByByteValues.SetValue.ToUpper

                ' Spaces are removed anywhere in the text before the hex prefix test, so "0x 1A"
                ' is still recognised.
                TempStr = TempStr.Replace(" ", "")

                ' A 0X prefix is read as hex and turned back into decimal text. Example: "0X10"
                ' becomes "16".
                If TempStr.Length > 2 AndAlso TempStr.Substring(0, 2) = "0X" Then
                    Dim TempValue As Double = Val("&H" & TempStr.Substring(2, TempStr.Length - 2))
                    TempStr = TempValue.ToString
                End If

                ' The clamp at the top of the function may already have replaced SetValue with Min
                ' or Max as decimal text.
                TempStr = ConvertFloatToHex32(Val(TempStr))

                ' An odd digit count gets one leading zero, so Substring(i, 2) always finds two
                ' characters. Example: "7" becomes "07". The / and \ results differ only when the
                ' length is odd.
                If (TempStr.Length / 2) <> (TempStr.Length \ 2) Then
                    TempStr = "0" & TempStr
                End If

                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    If EncodeByByteValues.Start > -1 Then
                        ' Motorola placement puts the first pair from ConvertFloatToHex32 at Start
                        ' and the following pairs at lower indexes.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' Bytes beyond the pairs that ConvertFloatToHex32 returned are
                                ' written as 0, so a field wider than the hex text is zero-filled
                                ' after it.
                                If i <= CInt(TempStr.Length / 2) - 1 Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                                Else
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                Else 'Intel

                    If EncodeByByteValues.Start > -1 Then
                        ' Intel placement puts the first pair at Start, with the following pairs
                        ' at higher indexes in the order returned.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' The same zero fill applies on the Intel side when Length exceeds
                                ' the number of digit pairs.
                                If i <= CInt(TempStr.Length / 2) - 1 Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                                Else
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                End If

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 52 Then

                ' Type 52 writes a checksum into byte 7: the low byte of the sum of bytes 0 to 6,
                ' with every bit inverted. It ignores SetValue, Start, ByteOrder and the cursor,
                ' and needs DataBytes to hold at least eight bytes already.
                Dim TempInt As Integer

                TempInt = 0
                ' The sum is taken over the bytes as they stand, so earlier fields of the message
                ' must already be encoded when this type is processed.
                For ByteIndex As Integer = 0 To 6
                    TempInt = TempInt + DataBytes(ByteIndex)
                Next
                ' And 255 keeps the sum within one byte before Xor 255 inverts it. Example: bytes
                ' 01 02 03 04 05 06 07 sum to 28 (0x1C), so byte 7 becomes 0xE3; a sum of 300
                ' (0x12C) uses 0x2C and stores 0xD3.
                DataBytes(7) = (CType(TempInt And 255, Byte)) Xor 255

                ' This branch never changes the buffer size or the cursor, so the success dump
                ' still covers the whole buffer.
                EncodeByByte._Error.Status = False

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 4 Then

                ' Type 4 ignores SetValue and encodes the current local date as the eight digits
                ' yyyyMMdd, packed two decimal digits per byte.
                Dim TempStr As String = Format(Now, "yyyyMMdd")

                ' ValueIdx alternates between 0 and 1. At 0 a new byte starts with the digit in
                ' its high nibble; at 1 the next digit is ORed into the low nibble.
                Dim ValueIdx As Integer = 0

                If IsNothing(TempStr) Then TempStr = ""

                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    If EncodeByByteValues.Start > -1 Then
                        ' Motorola placement puts the first two date digits at Start and the
                        ' following pairs at lower indexes.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1
                                ' The cursor moves only when a new byte starts, which is every
                                ' second digit.
                                If ValueIdx = 0 Then EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    If ValueIdx = 0 Then
                                        If TempStr.Substring(i, 1) >= "0" AndAlso TempStr.Substring(i, 1) <= "9" Then
                                            ' Example: the digits "1" and then "9" first store
                                            ' 0x10, then 0x19 at the same index.
                                            DataBytes(EncodeParameters.ByteIdx) = (CType(Asc(TempStr.Substring(i, 1)) - 48, Byte) And &HF) << 4
                                        Else
                                            ' A non-digit in the high position leaves the byte at
                                            ' 0.
                                            DataBytes(EncodeParameters.ByteIdx) = 0
                                        End If
                                    Else
                                        If TempStr.Substring(i, 1) >= "0" AndAlso TempStr.Substring(i, 1) <= "9" Then
                                            ' The low digit is ORed in, so the high nibble stored
                                            ' on the previous pass is kept.
                                            DataBytes(EncodeParameters.ByteIdx) = DataBytes(EncodeParameters.ByteIdx) Or (CType(Asc(TempStr.Substring(i, 1)) - 48, Byte) And &HF)
                                        Else
                                            DataBytes(EncodeParameters.ByteIdx) = DataBytes(EncodeParameters.ByteIdx) Or 0
                                        End If
                                    End If
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                                ' Toggling after each digit keeps the pairing fixed even when a
                                ' byte overruns, because the loop then stops.
                                ValueIdx = (ValueIdx + 1) Mod 2
                            Next
                        End If
                    Else
                        ' A fixed Length covers 2 * Length digits, and positions past the eight
                        ' date digits write 0. Example: a Length 5 field ends with a zero byte.
                        For i = 0 To (2 * EncodeByByteValues.Length) - 1
                            If ValueIdx = 0 Then EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                If i <= (TempStr.Length - 1) Then
                                    If ValueIdx = 0 Then
                                        If TempStr.Substring(i, 1) >= "0" AndAlso TempStr.Substring(i, 1) <= "9" Then
                                            DataBytes(EncodeParameters.ByteIdx) = (CType(Asc(TempStr.Substring(i, 1)) - 48, Byte) And &HF) << 4
                                        Else
                                            DataBytes(EncodeParameters.ByteIdx) = 0
                                        End If
                                    Else
                                        If TempStr.Substring(i, 1) >= "0" AndAlso TempStr.Substring(i, 1) <= "9" Then
                                            DataBytes(EncodeParameters.ByteIdx) = DataBytes(EncodeParameters.ByteIdx) Or (CType(Asc(TempStr.Substring(i, 1)) - 48, Byte) And &HF)
                                        Else
                                            DataBytes(EncodeParameters.ByteIdx) = DataBytes(EncodeParameters.ByteIdx) Or 0
                                        End If
                                    End If
                                Else
                                    ' When padding starts on a low digit, this line also clears
                                    ' the high nibble already stored in that byte.
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                            ValueIdx = (ValueIdx + 1) Mod 2
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                Else 'Intel

                    If EncodeByByteValues.Start > -1 Then
                        ' Intel packs the digits upward from Start, so the first two digits land
                        ' at Start.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1
                                ' The cursor advances before each new byte, so a four-byte date
                                ' from Start 0 occupies indexes 0 to 3.
                                If ValueIdx = 0 Then EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    If ValueIdx = 0 Then
                                        If TempStr.Substring(i, 1) >= "0" AndAlso TempStr.Substring(i, 1) <= "9" Then
                                            DataBytes(EncodeParameters.ByteIdx) = (CType(Asc(TempStr.Substring(i, 1)) - 48, Byte) And &HF) << 4
                                        Else
                                            DataBytes(EncodeParameters.ByteIdx) = 0
                                        End If
                                    Else
                                        If TempStr.Substring(i, 1) >= "0" AndAlso TempStr.Substring(i, 1) <= "9" Then
                                            DataBytes(EncodeParameters.ByteIdx) = DataBytes(EncodeParameters.ByteIdx) Or (CType(Asc(TempStr.Substring(i, 1)) - 48, Byte) And &HF)
                                        Else
                                            DataBytes(EncodeParameters.ByteIdx) = DataBytes(EncodeParameters.ByteIdx) Or 0
                                        End If
                                    End If
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                                ValueIdx = (ValueIdx + 1) Mod 2
                            Next
                        End If
                    Else
                        For i = 0 To (2 * EncodeByByteValues.Length) - 1
                            ' In fixed-length mode the cursor moves on every second position,
                            ' padding included, so it ends on the last byte of the field.
                            If ValueIdx = 0 Then EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                If i <= (TempStr.Length - 1) Then
                                    If ValueIdx = 0 Then
                                        If TempStr.Substring(i, 1) >= "0" AndAlso TempStr.Substring(i, 1) <= "9" Then
                                            DataBytes(EncodeParameters.ByteIdx) = (CType(Asc(TempStr.Substring(i, 1)) - 48, Byte) And &HF) << 4
                                        Else
                                            DataBytes(EncodeParameters.ByteIdx) = 0
                                        End If
                                    Else
                                        If TempStr.Substring(i, 1) >= "0" AndAlso TempStr.Substring(i, 1) <= "9" Then
                                            DataBytes(EncodeParameters.ByteIdx) = DataBytes(EncodeParameters.ByteIdx) Or (CType(Asc(TempStr.Substring(i, 1)) - 48, Byte) And &HF)
                                        Else
                                            DataBytes(EncodeParameters.ByteIdx) = DataBytes(EncodeParameters.ByteIdx) Or 0
                                        End If
                                    End If
                                Else
                                    ' Padding positions past the date digits write 0, as in the
                                    ' Motorola branch.
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                            ValueIdx = (ValueIdx + 1) Mod 2
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                End If

            ElseIf EncodeByByteValues.EncodeAndDecodeType = 47 Then

                ' Type 47 resolves the value through ValueDescriptions when there are any, else
                ' through Formula, else through Offset and Factor. It then writes hex byte pairs
                ' like the generic branch.
                Dim TempStr As String = ""

                If Not IsNothing(EncodeByByteValues.ValueDescriptions) Then

                    Dim Found As Boolean = False

                    ' BaseValue shifts the description indexes by Min, so the first description
                    ' encodes as Min rather than 0.
                    Dim BaseValue As Integer = EncodeByByteValues.Min

                    For v = 0 To EncodeByByteValues.ValueDescriptions.Length - 1
                        ' Matching ignores case and leading or trailing spaces on both sides.
                        If EncodeByByteValues.SetValue.Trim.ToUpper = EncodeByByteValues.ValueDescriptions(v).Trim.ToUpper Then
                            ' A description that itself starts with 0x or &H encodes as that
                            ' number. Example: "0x10" gives 16.
                            If EncodeByByteValues.ValueDescriptions(v).Length > 2 AndAlso EncodeByByteValues.ValueDescriptions(v).ToUpper.Replace("&H", "0X").Substring(0, 2) = "0X" Then
                                Dim TempVal As Integer = Val32(EncodeByByteValues.ValueDescriptions(v).ToUpper.Replace("0X", "&H"))
                                TempStr = TempVal.ToString
                            Else
                                ' Example: descriptions "Off" and "On" with Min 1 make "on" encode
                                ' as 2.
                                Dim TempVal As Integer = v + BaseValue
                                TempStr = TempVal.ToString
                            End If
                            Found = True
                            ' When names repeat, the first matching description is the one used.
                            Exit For
                        End If
                    Next

                    ' A name that matches no description encodes as 0, not as Min.
                    If Not Found Then
                        TempStr = "0"
                    End If

                    ' The description value is written as four bytes for Length -1 and as Length
                    ' bytes otherwise.
                    If EncodeByByteValues.Length = -1 Then
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * 4, "0"c)
                    Else
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If

                ElseIf Not IsNothing(EncodeByByteValues.Formula) AndAlso EncodeByByteValues.Formula.Trim.Length > 0 Then

                    ' The formula path runs only when there are no descriptions; a Nothing Formula
                    ' is tested before Trim so it falls through to the default path.
                    Dim Values(0) As String
                    Values(0) = EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")
                    ' The result goes through the same width-based clamp as the other formula
                    ' paths.
                    TempStr = EvaluateEquation(EncodeByByteValues.Formula, Values)

                    'Assume the encoded value is the Source Value
                    If EncodeByByteValues.Length <= 1 Then
                        If Val(TempStr) < 0 Then
                            TempStr = "0"
                        ElseIf Val(TempStr) > Byte.MaxValue Then
                            TempStr = Byte.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 2 Then
                        If Val(TempStr) < 0 Then
                            TempStr = UShort.MinValue.ToString
                        ElseIf Val(TempStr) > UShort.MaxValue Then
                            TempStr = UShort.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 4 Then
                        If Val(TempStr) < 0 Then
                            TempStr = UInteger.MinValue.ToString
                        ElseIf Val(TempStr) > UInteger.MaxValue Then
                            TempStr = UInteger.MaxValue.ToString
                        End If
                    Else
                        If Val(TempStr) < 0 Then
                            TempStr = ULong.MinValue.ToString
                        ElseIf Val(TempStr) > ULong.MaxValue Then
                            TempStr = ULong.MaxValue.ToString
                        End If
                    End If
                    If EncodeByByteValues.Length = -1 Then
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * 4, "0"c)
                    Else
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If

                Else
                    'Using the Default, and Ofset
                    If EncodeByByteValues.Length = -1 Then
                        ' Example: SetValue "20", Offset 10 and Factor 2 give 5, hex "5", padded
                        ' to 8 digits for Length -1.
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * 4, "0"c)
                    Else
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If
                End If

                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    If EncodeByByteValues.Start > -1 Then
                        ' Motorola placement puts the first pair at Start.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' Bytes past the available digit pairs are zero-filled, which
                                ' covers a hex value shorter than the field.
                                If i <= CInt(TempStr.Length / 2) - 1 Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                                Else
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                Else 'Intel

                    If EncodeByByteValues.Start > -1 Then
                        ' Intel placement puts the first pair at Start.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                ' Intel zero-fills the trailing bytes that the digit pairs do not
                                ' cover.
                                If i <= CInt(TempStr.Length / 2) - 1 Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                                Else
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                End If

            Else

                ' Every other type goes through value descriptions, then Formula, then Offset and
                ' Factor, as for type 47 but with plain zero-based indexes and an optional
                ' inversion.
                Dim TempStr As String = ""

                If Not IsNothing(EncodeByByteValues.ValueDescriptions) Then

                    Dim Found As Boolean = False

                    For v = 0 To EncodeByByteValues.ValueDescriptions.Length - 1
                        ' Matching ignores case and surrounding spaces; as in type 47, the numeric
                        ' range check at the top still applies here.
                        If EncodeByByteValues.SetValue.Trim.ToUpper = EncodeByByteValues.ValueDescriptions(v).Trim.ToUpper Then
                            ' The prefix test rewrites &H to 0X only for the comparison; Val32 is
                            ' then given the text with 0X rewritten to &H.
                            If EncodeByByteValues.ValueDescriptions(v).Length > 2 AndAlso EncodeByByteValues.ValueDescriptions(v).ToUpper.Replace("&H", "0X").Substring(0, 2) = "0X" Then
                                Dim TempVal As Integer = Val32(EncodeByByteValues.ValueDescriptions(v).ToUpper.Replace("0X", "&H"))
                                TempStr = TempVal.ToString
                            Else
                                TempStr = v.ToString
                                ' Invert only applies to lists of at most two descriptions: the
                                ' first entry then encodes as 1 and any other as 0. Example:
                                ' descriptions "Closed" and "Open" with Invert set make "Open"
                                ' encode as 0.
                                If EncodeByByteValues.ValueDescriptions.Length > 2 OrElse Not EncodeByByteValues.Invert Then
                                    TempStr = v.ToString
                                ElseIf v = 0 Then
                                    TempStr = "1"
                                Else
                                    TempStr = "0"
                                End If
                            End If
                            Found = True
                            ' As in type 47, the first matching description wins when names
                            ' repeat.
                            Exit For
                        End If
                    Next

                    If Not Found Then
                        ' A name that is not listed encodes as 0.
                        TempStr = "0"
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        ' Example: index 1 with Length 2 becomes "0001", which writes 0x00 and
                        ' then 0x01.
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * 4, "0"c)
                    Else
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If

                ElseIf Not IsNothing(EncodeByByteValues.Formula) AndAlso EncodeByByteValues.Formula.Trim.Length > 0 Then

                    Dim Values(0) As String
                    Values(0) = EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")
                    ' The formula receives SetValue with 0x rewritten to &H, as for types 5 and
                    ' 47.
                    TempStr = EvaluateEquation(EncodeByByteValues.Formula, Values)

                    'Assume the encoded value is the Source Value
                    If EncodeByByteValues.Length <= 1 Then
                        If Val(TempStr) < 0 Then
                            ' Example: a formula result of 512 in a one-byte field is clamped to
                            ' "255", which writes 0xFF.
                            TempStr = "0"
                        ElseIf Val(TempStr) > Byte.MaxValue Then
                            TempStr = Byte.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 2 Then
                        If Val(TempStr) < 0 Then
                            TempStr = UShort.MinValue.ToString
                        ElseIf Val(TempStr) > UShort.MaxValue Then
                            TempStr = UShort.MaxValue.ToString
                        End If
                    ElseIf EncodeByByteValues.Length <= 4 Then
                        If Val(TempStr) < 0 Then
                            TempStr = UInteger.MinValue.ToString
                        ElseIf Val(TempStr) > UInteger.MaxValue Then
                            TempStr = UInteger.MaxValue.ToString
                        End If
                    Else
                        If Val(TempStr) < 0 Then
                            TempStr = ULong.MinValue.ToString
                        ElseIf Val(TempStr) > ULong.MaxValue Then
                            TempStr = ULong.MaxValue.ToString
                        End If
                    End If
                    If EncodeByByteValues.Length = -1 Then
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * 4, "0"c)
                    Else
                        TempStr = Hex(System.Math.Truncate(Val32(TempStr))).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If

                Else
                    'Using the Default, and Ofset
                    If EncodeByByteValues.Length = -1 Then
                        ' Example: SetValue "20", Offset 10 and Factor 2 give 5, hex "5", padded
                        ' to "00000005" for Length -1.
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * 4, "0"c)
                    Else
                        ' Example: the same value with Length 1 becomes "05" and writes one byte,
                        ' 0x05.
                        TempStr = Hex((Val(EncodeByByteValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByByteValues.Offset) / EncodeByByteValues.Factor).PadLeft(2 * EncodeByByteValues.Length, "0"c)
                    End If
                End If

                If EncodeByByteValues.ByteOrder = "Motorola" Then

                    If EncodeByByteValues.Start > -1 Then
                        ' Motorola placement puts the first pair at Start.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start + 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) + 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx -= 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                If i <= CInt(TempStr.Length / 2) - 1 Then
                                    ' Example: TempStr "05" at Start 7 with Length 1 writes 0x05
                                    ' at index 7 and leaves the cursor at 7.
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                                Else
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                Else 'Intel

                    If EncodeByByteValues.Start > -1 Then
                        ' Intel placement puts the first pair at Start.
                        EncodeParameters.ByteIdx = EncodeByByteValues.Start - 1
                    ElseIf EncodeByByteValues.Start < -1 Then
                        EncodeParameters.ByteIdx += Math.Abs(EncodeByByteValues.Start) - 1
                    End If
                    If EncodeParameters.EncodeDecodeByType = 2 AndAlso (EncodeParameters.ByteIdx = EncodeParameters.LastByteIdx) Then
                        EncodeParameters.ByteIdx = EncodeParameters.ByteIdx + 1
                    End If

                    If EncodeByByteValues.DLC > 0 Then
                        ReDim Preserve DataBytes(EncodeByByteValues.DLC - 1)
                    ElseIf EncodeByByteValues.Length = -1 AndAlso TempStr.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + TempStr.Length - 1)
                    ElseIf EncodeByByteValues.Length > 0 Then
                        ReDim Preserve DataBytes(EncodeParameters.ByteIdx + 1 + EncodeByByteValues.Length - 1)
                    End If

                    If EncodeByByteValues.Length = -1 Then
                        If TempStr.Length > 0 Then
                            For i = 0 To TempStr.Length - 1 Step 2
                                EncodeParameters.ByteIdx += 1
                                If EncodeParameters.ByteIdx < DataBytes.Length Then
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i, 2))
                                Else
                                    EncodeByByte._Error._Set = True
                                    EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        For i = 0 To EncodeByByteValues.Length - 1
                            EncodeParameters.ByteIdx += 1
                            If EncodeParameters.ByteIdx < DataBytes.Length Then
                                If i <= CInt(TempStr.Length / 2) - 1 Then
                                    ' Example: TempStr "0001" at Start 2 with Length 2 writes 0x00
                                    ' at index 2 and 0x01 at index 3.
                                    DataBytes(EncodeParameters.ByteIdx) = Val("&H" & TempStr.Substring(i * 2, 2))
                                Else
                                    DataBytes(EncodeParameters.ByteIdx) = 0
                                End If
                            Else
                                EncodeByByte._Error._Set = True
                                EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " ByteIdx: " & EncodeParameters.ByteIdx.ToString & " Exceeds DataBytes Array Size: " & DataBytes.Length.ToString
                                Exit For
                            End If
                        Next
                    End If

                    EncodeByByte._Error.Status = False

                End If

            End If

        Catch ex As Exception
            ' Any exception marks the call as failed instead of propagating, whichever branch
            ' threw.
            EncodeByByte._Error._Set = True
            ' In the exception text, commas become semicolons and each line break becomes "|", so
            ' Details stays a single line without commas.
            EncodeByByte._Error.Details += EncodeByByteValues.EncodeAndDecodeType.ToString & " Exception: " & ExceptionToString(ex).Replace(",", ";").Replace(vbCr & vbLf, "|").Replace(vbCr, "|").Replace(vbLf, "|")
        End Try

        ' _Set is the only failure signal: overruns and exceptions both raise it, and it overrides
        ' the Status False written by the branch.
        If EncodeByByte._Error._Set Then
            EncodeByByte._Error.Status = True
        ElseIf Not IsNothing(DataBytes) Then
            For i = 0 To DataBytes.Length - 1
                ' DataBytes(i).ToString hands decimal text to Hex, which reads it back as a
                ' number, so 44 becomes "2C".
                DataEncoded = DataEncoded & Hex(DataBytes(i).ToString).PadLeft(2, "0"c) & " "
            Next
            ' The reported length is the full buffer size after any resizing, including bytes left
            ' from earlier fields.
            DataEncodedLength = DataBytes.Length
        End If

        ' EncodeDecodeByType is reset to 1 on every return, so a caller that wants the LastByteIdx
        ' shift must set 2 again before each call.
        EncodeParameters.EncodeDecodeByType = 1

        ' The cursor in EncodeParameters is left where the last write stopped, which is what Start
        ' = -1 on the next call relies on.
        Return EncodeByByte

    End Function

End Module
