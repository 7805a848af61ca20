' Builds the help text shown beside a spread sheet value, writes one field's value bit by bit into
' a byte array, and checks a typed set value against its descriptions or its range. EncodeByBit is
' called once per field, in order, with the same EncodeParameters passed by reference. ByteIdx,
' StartBit and startByteCnt left by the previous call place the next field when its StartBit is
' negative. DataBytes grows with Preserve, so bits written by earlier fields are kept.
' CheckSetValue applies the same range rule as EncodeByBit's clamp, where Min = Max = 0 sets no
' range.
Imports SoldaBex.ClassGARVIDEX

Partial Module TesterCommonFunctions
#Region "------ Spread Sheet Value Notes ------"
    ''' <summary>
    ''' Value descriptions, when present, take priority over the type. Each description goes on its
    ''' own line, followed by the Initial text if there is one. Otherwise the type chooses between a
    ''' format hint (ASCII, BCD, or hex for a Formula type with a blank formula) and a Min/Max
    ''' block.
    ''' </summary>
    Public Function GetSpreadSheetSetValueNotes(ByVal EncodeByByteValues As EncodeByByteValuesStruct) As String
        Dim Msg As String = ""

        ' A non-Nothing but empty array still enters this branch; the loop adds nothing, so only
        ' the Initial part can appear.
        If Not IsNothing(EncodeByByteValues.ValueDescriptions) Then
            For i As Integer = 0 To EncodeByByteValues.ValueDescriptions.Length - 1
                Msg &= EncodeByByteValues.ValueDescriptions(i) & Environment.NewLine
            Next

            If Not IsNothing(EncodeByByteValues.Initial) Then
                If EncodeByByteValues.Initial.Length > 0 Then
                    ' For descriptions "Off", "On" and Initial "1" the text is "Off", "On", two
                    ' empty lines, then "Inital: 1", each ending in a newline.
                    Msg &= Environment.NewLine & Environment.NewLine & "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
                End If
            End If
        ElseIf EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.ASCII_Chars Then
            Msg = "Format: ASCII Chars" & Environment.NewLine & _
                  "Example: Test Message 1234"
            If Not IsNothing(EncodeByByteValues.Initial) Then
                If EncodeByByteValues.Initial.Length > 0 Then
                    Msg &= Environment.NewLine & Environment.NewLine & "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
                End If
            End If
        ElseIf EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.BCD_Chars Then
            Msg = "Format: BCD Chars 0-9 and A-F" & Environment.NewLine & _
                  "Example: 51AF"
            If Not IsNothing(EncodeByByteValues.Initial) Then
                If EncodeByByteValues.Initial.Length > 0 Then
                    Msg &= Environment.NewLine & Environment.NewLine & "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
                End If
            End If
        ElseIf EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.Formula Then
            ' Formula must not be Nothing for this type, because Trim is called on it directly.
            If EncodeByByteValues.Formula.Trim.Length > 0 Then
                If Not IsNothing(EncodeByByteValues.Initial) AndAlso EncodeByByteValues.Initial.Length > 0 Then
                    Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                          "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine & _
                          "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
                Else
                    Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                          "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine
                End If
            Else
                ' A Formula type with a blank formula is entered as raw hex, so the hint shows the
                ' 0x form instead of a range.
                Msg = "Format: Hex Chars Lead with 0x then Hex chars" & Environment.NewLine & _
                  "Example: 0x1234567890ABCDEF"
            End If
        ElseIf EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedPackedIntNotInvInProLast Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedPackedIntNotInvInProFirst Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedPackedIntNotInvExport Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedPackedIntInvExport Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedPackedIntInvImport Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntExportInvert Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntExportNotInvert Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntImportInvert Then
            ' The branches from here on build the same block: Min and Max lines, plus the Initial
            ' after an empty line only when Initial is non-empty.
            If Not IsNothing(EncodeByByteValues.Initial) AndAlso EncodeByByteValues.Initial.Length > 0 Then
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine & _
                      "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
            Else
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine
            End If
        ElseIf EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.SignedPackedIntMSBFirst Or _
               EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.SignedPackedIntMSBLast Or _
               EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.SignedPackedIntLSBFirst Or _
               EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.SignedPackedIntLSBLast Then
            If Not IsNothing(EncodeByByteValues.Initial) AndAlso EncodeByByteValues.Initial.Length > 0 Then
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine & _
                      "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
            Else
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine
            End If
        ElseIf EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntOfst100MSBValueOfst311LSBToLate Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntOfst100MSBValueOfst311LSBToMarly Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntOfst100MSBValueOfst311LSBReverseToLate Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntOfst100MSBValueOfst311LSBReverseToMarly Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntOfst100LSBValueOfst311MSBToLate Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntOfst100LSBValueOfst311MSBToMarly Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.UnsignedIntOfst100LSBValueOfst311MSBReverseToLate Then
            If Not IsNothing(EncodeByByteValues.Initial) AndAlso EncodeByByteValues.Initial.Length > 0 Then
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine & _
                      "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
            Else
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine
            End If
        ElseIf EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.TTdTyre_mbar Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.TTdTyre_psi Or _
                EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.TTdTyre_kpa Then
            If Not IsNothing(EncodeByByteValues.Initial) AndAlso EncodeByByteValues.Initial.Length > 0 Then
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine & _
                      "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
            Else
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine
            End If
        ElseIf EncodeByByteValues.EncodeAndDecodeType = EncodeAndDecodeTypes.VIN Then
            If Not IsNothing(EncodeByByteValues.Initial) AndAlso EncodeByByteValues.Initial.Length > 0 Then
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine & _
                      "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
            Else
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine
            End If
        ElseIf IsNumeric(EncodeByByteValues.Min) OrElse IsNumeric(vbMaximizedFocus) Then
            If Not IsNothing(EncodeByByteValues.Initial) AndAlso EncodeByByteValues.Initial.Length > 0 Then
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine & _
                      "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
            Else
                Msg = "Min: " & EncodeByByteValues.Min.ToString & Environment.NewLine & _
                      "Max: " & EncodeByByteValues.Max.ToString & Environment.NewLine & Environment.NewLine
            End If
        ElseIf EncodeByByteValues.Initial.Length > 0 Then
            Msg = Environment.NewLine & Environment.NewLine & _
                  "Inital: " & EncodeByByteValues.Initial & Environment.NewLine
        End If

        ' Msg starts as an empty string, so the result is an empty string rather than Nothing when
        ' no branch adds text.
        Return Msg
    End Function
#End Region

#Region "------ EncodeByBit ------"
    ''' <summary>
    ''' Writes one field's bits into DataBytes at the position given by its StartBit or by the
    ''' running position in EncodeParameters. It then returns the whole array as hex text. The
    ''' returned status has _Error.Status False on success and True after an exception.
    ''' </summary>
    Public Function EncodeByBit(ByVal EncodeByBitValues As EncodeByBitValuesStruct, _
                                ByRef EncodeParameters As ClassGARVIDEX.EncodeDecodeParametersStruct, _
                                ByRef DataBytes() As Byte, ByRef DataEncoded As String, ByRef DataEncodedLength As Integer) As EncodeByStatus
        Dim FuncName As String = "EncodeByBit"
        Dim i As Integer
        Dim m As Integer
        Dim DLC As Integer
        Dim BitMask As UInt64
        Dim TempDataBytes() As Byte

        ' The prefix given here comes before the exception text that the Catch appends to Details
        ' with &=.
        EncodeByBit.Initialize("Error: " & FuncName & ": ")
        ' The outputs are reset first, so a failed call leaves empty text and a length of zero.
        DataEncoded = ""
        DataEncodedLength = 0

        ' LastByteIdx keeps the byte position from before this field moves ByteIdx.
        EncodeParameters.LastByteIdx = EncodeParameters.ByteIdx
        Try
            ' This first clamp applies only to fields without descriptions, since a description
            ' field's SetValue is still text at this point. For example, with Min 0, Max 15 and
            ' SetValue "0x1F", Val reads 31, so SetValue becomes "15".
            If IsNothing(EncodeByBitValues.ValueDescriptions) AndAlso (EncodeByBitValues.Min <> EncodeByBitValues.Max OrElse EncodeByBitValues.Min <> 0) Then
                ' An empty SetValue falls back to Min. A "0X" prefix in either case is turned
                ' into "&H" here, which is what lets Val read the value as hex.
                If (Val(EncodeByBitValues.SetValue.ToUpper.Replace("0X", "&H")) < EncodeByBitValues.Min) OrElse EncodeByBitValues.SetValue.Trim.Length = 0 Then
                    EncodeByBitValues.SetValue = EncodeByBitValues.Min.ToString
                ElseIf Val(EncodeByBitValues.SetValue.ToUpper.Replace("0X", "&H")) > EncodeByBitValues.Max Then
                    EncodeByBitValues.SetValue = EncodeByBitValues.Max.ToString
                End If
            End If

            ' A matched description is turned into a number: its own hex value if it starts with
            ' 0x or &H, otherwise its index. Text that matches no description becomes "0".
            If Not IsNothing(EncodeByBitValues.ValueDescriptions) Then
                Dim Found As Boolean = False
                For i = 0 To EncodeByBitValues.ValueDescriptions.Length - 1
                    If EncodeByBitValues.SetValue.Trim.ToUpper = EncodeByBitValues.ValueDescriptions(i).Trim.ToUpper Then
                        ' The Length > 2 test keeps Substring(0, 2) in range. Replacing &H with 0X
                        ' lets both prefixes be detected with one comparison.
                        If EncodeByBitValues.ValueDescriptions(i).Length > 2 AndAlso EncodeByBitValues.ValueDescriptions(i).ToUpper.Replace("&H", "0X").Substring(0, 2) = "0X" Then
                            'Hex Number
                            DLC = CInt(Val32(EncodeByBitValues.ValueDescriptions(i).ToUpper.Replace("0X", "&H")))
                            EncodeByBitValues.SetValue = DLC.ToString
                        ElseIf EncodeByBitValues.ValueDescriptions.Length > 2 OrElse Not EncodeByBitValues.Invert Then
                            EncodeByBitValues.SetValue = i.ToString
                        ElseIf i = 0 Then
                            EncodeByBitValues.SetValue = "1"
                        Else
                            EncodeByBitValues.SetValue = "0"
                        End If
                        Found = True
                        Exit For
                    End If
                Next

                If Not Found Then
                    EncodeByBitValues.SetValue = "0"
                End If
            ElseIf EncodeByBitValues.ValueType <> ValueTypes.HexAscii AndAlso EncodeByBitValues.SetValue.Trim.ToUpper.StartsWith("0X") Then
                EncodeByBitValues.SetValue = Val(EncodeByBitValues.SetValue.Trim.ToUpper.Replace("0X", "&H")).ToString
            End If

            ' A zero Length writes no bits, but the current array is still reported as hex below.
            If EncodeByBitValues.Length > 0 Then
                Dim startByteCnt As Integer = 1
                ' A non-negative StartBit is an absolute bit number. It sets the running StartBit
                ' to -1, so the next relative field counts again from ByteIdx. For example,
                ' StartBit 12 gives ByteIdx 1 and startByteCnt 2.
                If EncodeByBitValues.StartBit > -1 Then
                    EncodeParameters.StartBit = -1
                    EncodeParameters.ByteIdx = EncodeByBitValues.StartBit \ 8
                    startByteCnt = EncodeParameters.ByteIdx + 1
                ElseIf EncodeParameters.StartBit < 0 Then
                    ' With no running position, a negative StartBit -n means bit n-1 counted from
                    ' the current byte. For example, ByteIdx 2 and StartBit -3 give bit 18, which
                    ' is still byte 2.
                    EncodeParameters.StartBit = (EncodeParameters.ByteIdx * 8 + (Math.Abs(EncodeByBitValues.StartBit) - 1))
                    If EncodeParameters.StartBit < 0 Then
                        EncodeParameters.StartBit = 0
                    End If
                    EncodeParameters.ByteIdx = EncodeParameters.StartBit \ 8
                    startByteCnt = EncodeParameters.ByteIdx + 1
                Else
                    ' With a running position, |StartBit| is added to it. For example, 18 plus
                    ' StartBit -4 gives bit 22, which is byte 2.
                    EncodeParameters.StartBit += Math.Abs(EncodeByBitValues.StartBit)
                    EncodeParameters.ByteIdx = EncodeParameters.StartBit \ 8
                    startByteCnt = EncodeParameters.ByteIdx + 1
                End If

                ' Clamp again, because matching a description may have replaced SetValue. As above,
                ' Min = Max = 0 sets no range.
                If EncodeByBitValues.Min = 0 AndAlso EncodeByBitValues.Max = 0 Then
                ElseIf Val32(EncodeByBitValues.SetValue) < EncodeByBitValues.Min Then
                    EncodeByBitValues.SetValue = EncodeByBitValues.Min.ToString
                ElseIf Val32(EncodeByBitValues.SetValue) > EncodeByBitValues.Max Then
                    EncodeByBitValues.SetValue = EncodeByBitValues.Max.ToString
                End If

                If EncodeByBitValues.ValueType = ValueTypes.HexAscii Then
                    EncodeByBitValues.SetValue = EncodeByBitValues.SetValue.ToUpper.Replace("0X", "").Replace("&H", "")
                ElseIf EncodeByBitValues.Factor <> 1 OrElse EncodeByBitValues.Offset <> 0 Then
                    ' Factor and Offset turn the physical value into a raw value, rounded by CInt.
                    ' For example, 25 with Offset -40 and Factor 0.5 gives (25 + 40) / 0.5 = 130.
                    DLC = CInt((Val(EncodeByBitValues.SetValue.ToUpper.Replace("0X", "&H")) - EncodeByBitValues.Offset) / EncodeByBitValues.Factor)
                    EncodeByBitValues.SetValue = DLC.ToString
                End If

                ' A fixed DLC sets the array size. Otherwise the array grows when this field
                ' reaches past every earlier field, or when an Intel field runs past its end.
                ' Preserve keeps the bits written by earlier fields.
                If EncodeByBitValues.DLC > 0 Then
                    ReDim Preserve DataBytes(EncodeByBitValues.DLC - 1)
                Else
                    If startByteCnt > EncodeParameters.startByteCnt Then
                        If (EncodeParameters.ByteIdx + EncodeParameters.startByteCnt) <= 0 Then
                            ' ReDim without Preserve here leaves a single zero byte, and earlier
                            ' contents are dropped.
                            ReDim DataBytes(0)
                        Else
                            ' The upper bound is ByteIdx plus the previous count. For example,
                            ' ByteIdx 3 with a previous count of 1 gives DataBytes(4), which is
                            ' five bytes.
                            ReDim Preserve DataBytes(EncodeParameters.ByteIdx + EncodeParameters.startByteCnt)
                        End If
                        EncodeParameters.startByteCnt = startByteCnt
                    End If
                    ' A Motorola field moves toward lower byte indices, so ByteIdx is the highest
                    ' byte it touches. An Intel field ends in the byte of its last bit: start 12
                    ' with Length 8 gives (12 + 7) \ 8 = 2.
                    Dim endByteIdx As Integer = If(EncodeByBitValues.ByteOrder.ToUpper = UCase("Motorola"), EncodeParameters.ByteIdx, (If(EncodeByBitValues.StartBit > -1, EncodeByBitValues.StartBit, EncodeParameters.StartBit) + EncodeByBitValues.Length - 1) \ 8)
                    If IsNothing(DataBytes) OrElse DataBytes.Length <= endByteIdx Then
                        ReDim Preserve DataBytes(endByteIdx)
                    End If
                End If

                'Calc Start Bit Value
                m = 1
                ' m becomes 2 to the power of the start bit's position within its byte. For
                ' example, start bit 13 in byte 1 needs five doublings, so m = 32.
                For i = 0 To (If(EncodeByBitValues.StartBit > -1, EncodeByBitValues.StartBit, EncodeParameters.StartBit) - (EncodeParameters.ByteIdx * 8)) - 1
                    m += m
                Next i
                ' BitMask walks the value's bits from bit 0 upward, while m walks the target
                ' byte's bits in step with it.
                BitMask = 1
                If EncodeByBitValues.ByteOrder.ToUpper = UCase("Motorola") Then
                    For i = 0 To EncodeByBitValues.Length - 1
                        If EncodeByBitValues.ValueType = ValueTypes.HexAscii Then
                            ' A value bit of 1 sets the byte bit with Or. A value bit of 0 clears
                            ' it with And (65535 - m), which keeps every other bit of the byte.
                            If (BitMask And Convert.ToUInt64(EncodeByBitValues.SetValue, 16)) = BitMask Then
                                DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) Or m)
                            Else
                                DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) And (65535 - m))
                            End If
                        ElseIf Val(EncodeByBitValues.SetValue) < 0 Then

                            ' Negative values are tested as Int64, where the high bits are set by
                            ' two's complement; for example, -1 sets every bit of the field.
                            If (Convert.ToInt64(BitMask) And Convert.ToInt64(CInt(Val32(EncodeByBitValues.SetValue)))) = BitMask Then
                                DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) Or m)
                            Else
                                DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) And (65535 - m))
                            End If
                        ElseIf ((BitMask And Convert.ToUInt64(CInt(Val32(EncodeByBitValues.SetValue)))) = BitMask) Then
                            DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) Or m)
                        Else
                            DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) And (65535 - m))
                        End If
                        m += m
                        ' After bit 7 a Motorola field moves on to the previous byte. It stops
                        ' once it has passed byte 0, and any remaining bits are not written.
                        If m > 128 Then
                            m = 1
                            EncodeParameters.ByteIdx -= 1
                            If EncodeParameters.ByteIdx = -1 Then Exit For
                        End If
                        ' Doubling stops once BitMask reaches 2^63, which keeps it from
                        ' overflowing UInt64. Fields longer than 64 bits therefore reuse the top
                        ' mask.
                        If BitMask < CDbl(Long.MaxValue) Then BitMask += BitMask
                    Next i

                    EncodeByBit._Error.Status = False
                Else
                    ' An Intel field runs toward higher byte indices. The resize above covered
                    ' endByteIdx, so each index reached stays in range.
                    For i = 0 To EncodeByBitValues.Length - 1
                        If EncodeByBitValues.ValueType = ValueTypes.HexAscii Then
                            If (BitMask And Convert.ToUInt64(EncodeByBitValues.SetValue, 16)) = BitMask Then
                                DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) Or m)
                            Else
                                DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) And (65535 - m))
                            End If
                        ElseIf Val(EncodeByBitValues.SetValue) < 0 Then

                            If (Convert.ToInt64(BitMask) And Convert.ToInt64(CInt(Val32(EncodeByBitValues.SetValue)))) = BitMask Then
                                DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) Or m)
                            Else
                                DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) And (65535 - m))
                            End If
                        ElseIf ((BitMask And Convert.ToUInt64(CInt(Val32(EncodeByBitValues.SetValue)))) = BitMask) Then
                            DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) Or m)
                        Else
                            DataBytes(EncodeParameters.ByteIdx) = CByte(DataBytes(EncodeParameters.ByteIdx) And (65535 - m))
                        End If
                        m += m
                        If m > 128 Then
                            m = 1
                            EncodeParameters.ByteIdx += 1
                        End If
                        If BitMask < CDbl(Long.MaxValue) Then BitMask += BitMask
                    Next i

                    EncodeByBit._Error.Status = False
                End If
            Else
                EncodeByBit._Error.Status = False
            End If
        Catch ex As Exception
            ' Commas and line breaks are replaced in the exception text, so Details holds it with
            ' no commas and on a single line.
            EncodeByBit._Error._Set = True
            EncodeByBit._Error.Details &= "Exception: " & ExceptionToString(ex).Replace(",", ";").Replace(vbCrLf, "|").Replace(vbCr, "|").Replace(vbLf, "|")
        End Try

        If EncodeByBit._Error._Set Then
            EncodeByBit._Error.Status = True
        Else
            If Not IsNothing(DataBytes) Then

                ' For HexAscii the whole array is reversed. DataBytes is ByRef, so the caller also
                ' receives the reversed bytes; for example, {01,02,03} gives "03 02 01 ".
                If EncodeByBitValues.ValueType = ValueTypes.HexAscii Then
                    'Reverse the data Bytes
                    ReDim TempDataBytes(DataBytes.Length - 1)
                    Dim j As Integer = DataBytes.Length - 1
                    For i = 0 To DataBytes.Length - 1
                        TempDataBytes(i) = DataBytes(j)
                        j -= 1
                    Next i
                    DataBytes = TempDataBytes
                End If

                For i = 0 To DataBytes.Length - 1
                    ' Each byte becomes two hex digits and a space, so three bytes give nine
                    ' characters. DataEncodedLength counts bytes, not characters.
                    DataEncoded &= Hex(DataBytes(i).ToString).PadLeft(2, "0"c) & " "
                Next i
                DataEncodedLength = DataBytes.Length
            End If
        End If

        ' The type is set to Bit after both success and failure.
        EncodeParameters.EncodeDecodeByType = ClassGARVIDEX.EncodeDecodeByTypes.Bit
    End Function
#End Region

#Region "------ CheckSetValue ------"
    ''' <summary>
    ''' Checks the Actual text of a set value and puts the outcome into SetValue._Error: with
    ''' ValueDescriptions it must be one of them; a numeric type must be a number (0x/&amp;H hex
    ''' allowed) inside Min..Max, where Min = Max = 0 sets no range. True when it fails.
    ''' </summary>
    Public Function CheckSetValue(ByVal CheckSetValues As CheckSetValuesStruct, ByRef SetValue As ClassGARVIDEX.ValueStruct) As Boolean
        ' An Actual of Nothing is treated as empty text.
        Dim Actual As String = If(SetValue.Actual, "").Trim
        ' The error is reset first, so a value that passes leaves Type None.
        SetValue._Error = New ClassGARVIDEX.ValueStruct.ErrorStruct With {.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None, .Text = ""}
        If Not IsNothing(CheckSetValues.ValueDescriptions) AndAlso CheckSetValues.ValueDescriptions.Length > 0 Then
            ' The comparison ignores case and surrounding spaces. A match returns False and keeps
            ' the None error.
            If Array.Exists(CheckSetValues.ValueDescriptions, Function(d) d.Trim.ToUpper = Actual.ToUpper) Then Return False
            SetValue._Error = New ClassGARVIDEX.ValueStruct.ErrorStruct With {.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.CheckSetValue_InvalidValue, .Text = "Error: CheckSetValue: " & Actual & " is not one of " & String.Join(";", CheckSetValues.ValueDescriptions)}
        ElseIf IsDecodeTypeNumeric(CheckSetValues.EncodeDecodeType) Then
            ' "0x1F" becomes "&H1F", which IsNumeric accepts and Val reads as 31.
            Dim Number As String = Actual.ToUpper.Replace("0X", "&H")
            If Not IsNumeric(Number) Then
                SetValue._Error = New ClassGARVIDEX.ValueStruct.ErrorStruct With {.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.CheckSetValue_InvalidValue, .Text = "Error: CheckSetValue: " & Actual & " is not a number"}
            ElseIf (CheckSetValues.Min <> CheckSetValues.Max OrElse CheckSetValues.Min <> 0) AndAlso (Val(Number) < CheckSetValues.Min OrElse Val(Number) > CheckSetValues.Max) Then
                SetValue._Error = New ClassGARVIDEX.ValueStruct.ErrorStruct With {.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.CheckSetValue_MinMax, .Text = "Error: CheckSetValue: " & Actual & " is outside Min " & CheckSetValues.Min.ToString & " Max " & CheckSetValues.Max.ToString}
            End If
        End If
        ' The Boolean result follows from the stored error type, so callers can check either one.
        Return SetValue._Error.Type <> ClassGARVIDEX.ValueStruct.ErrorTypes.None
    End Function
#End Region

End Module
