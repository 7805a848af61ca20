' Decodes one field from a received byte buffer into a ValueStruct result. It picks bytes from an
' absolute or relative position, walks either downward or upward through DecodeData according to
' ByteOrder, and turns them into text, hex, BCD digits, a float, an integer, an enum description
' or a formula result according to the numeric EncodeAndDecodeType. DecodeParameters.ByteIdx is a
' read cursor shared between calls: most branches leave it on the last byte they read, so a later
' call with Start = -1 or another negative Start carries on from there. The result is built in a
' local ValueUpd that starts out as an error record and is copied into Value only at the end. The
' call finishes by setting EncodeDecodeByType back to 1 and StartBit to -1. Formulas are handled
' in one of two ways: mask formulas marked M0x are applied with a bitwise AND, and other formulas
' go to EvaluateEquation after any [A<n>] references have been filled in from ArrayValues.
Partial Module TesterCommonFunctions


    ' Spec Section 8.1.8 Intel=0 Motorola=1
    Public Function DecodeByByte(ByVal DecodeByByteValues As TesterCommonFunctions.DecodeByByteValuesStruct, ByRef DecodeParameters As ClassGARVIDEX.EncodeDecodeParametersStruct, ByRef Value As ClassGARVIDEX.ValueStruct) As Boolean

        ' The function result is also the failure flag for the whole call. Each branch sets it to
        ' True only when a byte index it checks falls outside DecodeData. Types 48/49, the LPC
        ' branch and the ACK path therefore return False, even when ValueUpd still holds error
        ' text.
        DecodeByByte = False 'True for Failure

        ' DataStr collects the field as ASCII characters, hex digits with no separators, or BCD
        ' digits, depending on the branch. Several branches later reuse it for a formatted number
        ' or a formula result.
        Dim DataStr As String = ""
        ' ValueDbl holds the numeric form of the field while scaling, clamping, sign conversion
        ' and description lookup are applied.
        Dim ValueDbl As Double
        ValueDbl = 0.0
        ' Only types 7 and 19 use ValueUQ64. Convert.ToUInt64 keeps the full unsigned 64-bit
        ' range, so "FFFFFFFFFFFFFFFF" becomes 18446744073709551615 instead of passing through a
        ' Double.
        Dim ValueUQ64 As ULong
        ' DataStr1 holds the gathered hex digits in the 64-bit branches. In the other branches it
        ' holds the string that EvaluateEquation returns.
        Dim DataStr1 As String = ""


        'PreSet Value Return Structure for Error
        Dim ValueUpd As New ClassGARVIDEX.ValueStruct
        ' ValueUpd starts as a failure record. Any branch that never reaches an explicit success
        ' keeps the "NOT Performed" decode error; that includes types 48/49 and the float branch
        ' after a bounds failure. Initialize runs first, so the four assignments below override
        ' whatever it sets for those fields.
        ValueUpd.Initialize()
        ' Failure paths append their error text to this prefix rather than replacing it. A failed
        ' BCD decode therefore reads like "Error:DecodeByte:BCD: Data: 12", while success paths
        ' overwrite Actual completely.
        ValueUpd.Actual = "Error:"
        ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Unknown
        ValueUpd._Error.Text = "DecodeByte:NOT Performed"
        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode

        'Save Decode Data into RawData
        Dim DecodeStrBld As New Text.StringBuilder(DecodeByByteValues.DecodeData.Length * 3)
        For Idx As Integer = 0 To DecodeByByteValues.DecodeData.Length - 1
            ' Hex writes no leading zero for bytes below 0x10, so PadLeft keeps each byte two
            ' digits wide; the byte 10 becomes "A" and then "0A".
            DecodeStrBld.Append(Hex(DecodeByByteValues.DecodeData(Idx)).PadLeft(2, "0"))
            DecodeStrBld.Append(" ")
        Next Idx
        ' Trim drops the trailing space, so the bytes {0x0A, 0xFF, 0x01} give "0A FF 01". This
        ' dump always covers the whole buffer, whereas Decoded below lists only the bytes this
        ' field read.
        ValueUpd.PacketDecoded = DecodeStrBld.ToString.Trim

        ' This restore depends on the caller. The function itself always sets EncodeDecodeByType
        ' to 1 before returning, so a value of 2 must be set between calls. When that marker and a
        ' saved LastByteIdx are both present, the cursor is rewound to the saved index, and
        ' LastByteIdx is cleared to -1 so the rewind happens only once.
        If DecodeParameters.EncodeDecodeByType = 2 AndAlso DecodeParameters.LastByteIdx <> -1 Then
            DecodeParameters.ByteIdx = DecodeParameters.LastByteIdx
            DecodeParameters.LastByteIdx = -1
        End If

        ' Type 1 reads exactly Length bytes and turns each one into a character with Chr. A zero
        ' byte does not stop the read; it becomes a NUL character inside the string.
        If DecodeByByteValues.EncodeAndDecodeType = 1 Then  'Decode DataStr<ASCII> Output<- ASCII>

            ' Here ByteOrder is compared with the exact, case-sensitive literal. Any other value,
            ' including the same word in other casing, takes the ascending branch under Else.
            If DecodeByByteValues.ByteOrder = "Motorola" Then            'Motorala
                ' Start has three modes. Zero or more gives the absolute index of the first byte.
                ' -1 continues from the cursor, because neither assignment runs. Below -1 it is a
                ' relative jump. In the descending walk the cursor is set one above the first
                ' index because the loop decrements before each read: Start=5 with Length=3 gives
                ' ByteIdx 6 and reads indices 5, 4 and 3.
                If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                    DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                    ' A relative jump in the descending walk puts the first read at cursor +
                    ' |Start|. With the cursor at 2 and Start = -4, ByteIdx becomes 2 + 4 + 1 = 7,
                    ' and the loop reads 6, then 5, and so on downward.
                    DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                End If
                ' If Length is zero or negative the loop never runs, DataStr stays empty and the
                ' call succeeds with an empty string.
                For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                    DecodeParameters.ByteIdx -= 1
                    ' Both ends of the buffer are checked. Crossing either one aborts the field;
                    ' the bytes read so far stay in Decoded and are quoted in the error text.
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                        Exit For
                    Else
                        ' Characters are appended in read order, so in this descending walk the
                        ' byte at the highest index of the field comes first in the string.
                        DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                        ' Decoded lists only the bytes this field consumed, in read order, with a
                        ' trailing space after each. The error texts append it as "RawData".
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        ' This keeps the index of the first byte read, provided ValueUpd.ByteIdx
                        ' is still -1 when reading starts. In the descending walk that is the
                        ' highest index of the field.
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Next Idx
                ' On success, Actual is replaced outright, so the "Error:" prefix set earlier
                ' disappears.
                If DecodeByByte = False Then
                    ValueUpd.Actual = DataStr
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING     ' Return Byte Byte Array ExtendedData in ASCII String 
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                Else
                    ' On failure, the error text carries the hex of the bytes read before the
                    ' out-of-range index, and it is appended after the "Error:" prefix.
                    ValueUpd._Error.Text = "DecodeByte:ASCII RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text
                End If
            Else 'Intel
                ' In the ascending walk the cursor is set one below the first index because the
                ' loop increments before each read. Start=5 with Length=3 gives ByteIdx 4 and
                ' reads 5, 6 and 7.
                If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                    DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                    ' A relative jump in the ascending walk also puts the first read at cursor +
                    ' |Start|. With the cursor at 3, Start = -3 gives ByteIdx 5 and the first read
                    ' is 6. Start = -1 would read 4, so Start = -n skips n - 1 bytes past the next
                    ' one.
                    DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                End If
                For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                    ' The cursor moves before the bounds check, so after a failure ByteIdx is left
                    ' one step outside the buffer.
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                        Exit For
                    Else
                        ' Bytes are appended from the lowest index upward, so the string keeps
                        ' buffer order.
                        DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Next Idx
                ' The outcome handling matches the descending walk: success sets a STRING value,
                ' and failure appends the ASCII error with the partial raw bytes.
                If DecodeByByte = False Then
                    ValueUpd.Actual = DataStr
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING     ' Return Byte Byte Array ExtendedData in ASCII String 
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                Else
                    ValueUpd._Error.Text = "DecodeByte:ASCII RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text
                End If
            End If

        ElseIf DecodeByByteValues.EncodeAndDecodeType = 31 OrElse DecodeByByteValues.EncodeAndDecodeType = 34 Then  'Decode

            ' DecodeByByte of ASCII Data
            If DecodeByByteValues.ByteOrder = "Motorola" Then            'Motorala
                ' Types 31 and 34 read zero-terminated ASCII. The start position is resolved
                ' exactly as for type 1 before the downward walk begins.
                If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                    DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                    DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                End If
                ' Offset counts characters modulo 4 as they are read; only this loop changes it.
                Dim Offset As Integer = 0
                ' Length = -1 means no fixed size. The loop walks downward until it reads a zero
                ' byte. Reaching index -1 without meeting a zero byte is a failure.
                If DecodeByByteValues.Length = -1 Then
                    Do
                        ' The cursor moves before the test, so it ends on the terminating zero
                        ' byte or one step past the buffer edge.
                        DecodeParameters.ByteIdx -= 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit Do
                        ElseIf DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) = 0 Then
                            Exit Do
                        Else
                            DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                            Offset += 1
                            If Offset >= 4 Then Offset = 0
                        End If
                    Loop
                Else
                    ' With a fixed Length, a zero byte still ends the read early and the call
                    ' succeeds. For example, Length 8 over 'A','B',0,... gives "AB", and the
                    ' cursor rests on the zero byte.
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx -= 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        ElseIf DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) = 0 Then
                            Exit For
                        Else
                            DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                            Offset += 1
                            If Offset >= 4 Then Offset = 0
                        End If
                    Next Idx
                End If
                ' In the descending branch, a completed read, whether ended by Length or by a zero
                ' byte, yields a STRING.
                If DecodeByByte = False Then
                    ValueUpd.Actual = DataStr
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING     ' Return Byte Byte Array ExtendedData in ASCII String 
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None

                Else
                    ' The error label depends on the type: 31 uses the ASCII4ByteNULL label and 34
                    ' the ProfileName one. Both quote the partial text and the raw bytes.
                    If DecodeByByteValues.EncodeAndDecodeType = 31 Then
                        ValueUpd._Error.Text = "DecodeByte:ASCII4ByteNULL: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    Else  'ProfileName
                        ValueUpd._Error.Text = "DecodeByte:ProfileNameASCII4ByteNULL: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If
                End If

            Else 'Intel
                ' This ascending half resolves Start the same way as type 1's ascending walk. The
                ' zero-byte rules match the descending half above.
                If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                    DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                    DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                End If
                Dim Offset As Integer = 0
                ' The unbounded read walks upward until a zero byte appears. For the data 41 42 00
                ' with Start 0 the result is "AB". Running past the last index without meeting a
                ' zero byte is a failure.
                If DecodeByByteValues.Length = -1 Then
                    Do
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit Do
                        ElseIf DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) = 0 Then
                            Exit Do
                        Else
                            DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                            Offset += 1
                            If Offset >= 4 Then Offset = 0
                        End If
                    Loop
                Else
                    ' With a fixed Length, the read stops at Length bytes or at the first zero
                    ' byte, whichever comes first; both count as success.
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        ElseIf DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) = 0 Then
                            Exit For
                        Else

                            DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                            Offset += 1
                            If Offset >= 4 Then Offset = 0
                        End If
                    Next Idx
                End If
                ' Success stores the collected characters as a STRING.
                If DecodeByByte = False Then
                    ValueUpd.Actual = DataStr
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING     ' Return Byte Byte Array ExtendedData in ASCII String 
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None

                Else
                    ' The two error labels are chosen exactly as in the descending half.
                    If DecodeByByteValues.EncodeAndDecodeType = 31 Then
                        ValueUpd._Error.Text = "DecodeByte:ASCII4ByteNULL: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    Else  'ProfileName
                        ValueUpd._Error.Text = "DecodeByte:ProfileNameASCII4ByteNULL: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If
                End If
            End If

        ElseIf DecodeByByteValues.EncodeAndDecodeType = 35 OrElse DecodeByByteValues.EncodeAndDecodeType = 36 OrElse DecodeByByteValues.EncodeAndDecodeType = 37 Then


            ' Types 35, 36 and 37 ignore ByteOrder and always walk upward from the resolved start.
            If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
            ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
            End If
            ' For these types Length = -1 does not scan. It reads exactly one byte at the next
            ' position.
            If DecodeByByteValues.Length = -1 Then
                DecodeParameters.ByteIdx += 1
                If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                    DecodeByByte = True ' Set to true for Error
                Else
                    ' Hex pairs are concatenated with no spaces, and the first byte read becomes
                    ' the most significant. The bytes 01 2C give "012C".
                    DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                    ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                    If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                End If
            Else
                ' A fixed Length gathers that many bytes in buffer order. Crossing either end of
                ' the buffer aborts the field.
                For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                        Exit For
                    Else
                        DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Next Idx
            End If

            If DecodeByByte = False Then
                ' Convert.ToInt64 with base 16 turns the gathered hex into a signed 64-bit value,
                ' so "012C" becomes 300. The result is stored as decimal text with type NumberD.
                Dim ValueLng As Long = Convert.ToInt64(DataStr, 16)
                ValueUpd.Actual = ValueLng.ToString
                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD     ' Return Byte Byte Array ExtendedData in ASCII String
                ValueUpd._Error.Text = ""
                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
            Else
                ' Type 35 reports ProfileDay, 36 reports ProfileMonth and 37 reports ProfileYear.
                ' All three quote the gathered hex and the raw bytes.
                If DecodeByByteValues.EncodeAndDecodeType = 35 Then
                    ValueUpd._Error.Text = "DecodeByte:ETBCProfileDay: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text
                ElseIf DecodeByByteValues.EncodeAndDecodeType = 36 Then
                    ValueUpd._Error.Text = "DecodeByte:ETBCProfileMonth: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text

                Else
                    ValueUpd._Error.Text = "DecodeByte:ETBCProfileYear: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text
                End If
            End If

        ElseIf DecodeByByteValues.EncodeAndDecodeType = 38 Then

            ' Type 38 reads upward ASCII text that ends at a zero byte, with a cap on the
            ' unbounded form.
            If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
            ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
            End If
            If DecodeByByteValues.Length = -1 Then
                ' The unbounded scan runs at most 51 times (0 To 50). Fifty-one non-zero bytes end
                ' the loop without error, so the text is cut to 51 characters. Only running out of
                ' buffer before that is a failure.
                For Offset As Integer = 0 To 50
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                        Exit For
                    ElseIf DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) = 0 Then
                        Exit For
                    Else
                        DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Next Offset
            Else
                ' With a fixed Length, the read ends at Length bytes or at the first zero byte,
                ' both without error.
                For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                        Exit For
                    ElseIf DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) = 0 Then
                        Exit For
                    Else
                        DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Next Idx
            End If

            ' Success stores the text as a STRING.
            If DecodeByByte = False Then
                ValueUpd.Actual = DataStr
                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING     ' Return Byte Byte Array ExtendedData in ASCII String
                ValueUpd._Error.Text = ""
                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
            Else
                ' On failure the ProfileAuthor label quotes the characters read so far and their
                ' raw bytes.
                ValueUpd._Error.Text = "DecodeByte:ProfileAuthor: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                ValueUpd.Actual &= ValueUpd._Error.Text
            End If


        ElseIf DecodeByByteValues.EncodeAndDecodeType = 39 Then


            ' Type 39 works like type 38 but allows far longer text.
            If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
            ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
            End If
            If DecodeByByteValues.Length = -1 Then
                ' Here the unbounded scan allows up to 351 bytes (0 To 350) before stopping
                ' quietly. The zero-byte and buffer-end rules are the same as for type 38.
                For Offset As Integer = 0 To 350
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                        Exit For
                    ElseIf DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) = 0 Then
                        Exit For
                    Else
                        DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Next Offset
            Else
                ' A fixed Length stops at the count or at a zero byte.
                For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                        Exit For
                    ElseIf DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) = 0 Then
                        Exit For
                    Else
                        DataStr &= Chr(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx))
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Next Idx
            End If

            ' Success stores the text as a STRING; failure uses the ProfileNotes label.
            If DecodeByByte = False Then
                ValueUpd.Actual = DataStr
                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING     ' Return Byte Byte Array ExtendedData in ASCII String
                ValueUpd._Error.Text = ""
                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
            Else
                ValueUpd._Error.Text = "DecodeByte:ProfileNotes: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                ValueUpd.Actual &= ValueUpd._Error.Text
            End If

        Else
            ' Nibble holds one 4-bit digit at a time for the BCD and date branches below.
            Dim Nibble As Integer

            If DecodeByByteValues.EncodeAndDecodeType = 45 Then 'Cal Date

                ' The calibration date is always read upward. Length = -1 reads exactly one byte.
                If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                    DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                    DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                End If
                If DecodeByByteValues.Length = -1 Then
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                    Else
                        DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Else
                    ' A fixed Length gathers that many bytes as hex pairs in buffer order.
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        Else
                            DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                End If

                If DecodeByByte = False Then
                    ' The gathered hex is normalised through Int64: Hex drops leading zeros and
                    ' PadLeft brings the text back to 8 digits. "0C1F18BC" survives unchanged. A
                    ' 3-byte field "0C1F18" becomes "000C1F18", so short fields shift right.
                    ' Fields longer than four bytes give longer text, and only the first 8 digits
                    ' are used below.
                    Dim strHexByteArray As String = Hex(Convert.ToInt64(DataStr, 16)).PadLeft(8, "0")
                    ' First the first three byte pairs are shown as decimals joined by "/", with
                    ' type CalDate. With the pairs 0C, 1F and 18 this is "12/31/24". It stays as
                    ' the visible value only when the checksum fails, and then it carries the
                    ' error text appended.
                    ValueUpd.Actual = CInt(Val32("&H" & strHexByteArray.Substring(0, 2))).ToString & "/" & CInt(Val32("&H" & strHexByteArray.Substring(2, 2))).ToString & "/" & CInt(Val32("&H" & strHexByteArray.Substring(4, 2))).ToString
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.CalDate
                    ' ByteSum adds the first three bytes. With 0C, 1F and 18 it is 12 + 31 + 24 =
                    ' 67.
                    Dim ByteSum As Integer
                    ByteSum = CInt(Val32("&H" & strHexByteArray.Substring(0, 2)))
                    ByteSum += CInt(Val32("&H" & strHexByteArray.Substring(2, 2)))
                    ByteSum += CInt(Val32("&H" & strHexByteArray.Substring(4, 2)))
                    ' The fourth byte must equal the sum XOR 255. For a sum of 67 that is 188, or
                    ' BC hex. Any sum above 255 keeps bits above the low byte after the XOR, so it
                    ' can never match a single byte and the checksum fails.
                    If (ByteSum Xor 255) = CInt(Val32("&H" & strHexByteArray.Substring(6, 2))) Then
                        ' A valid checksum replaces the slash form with the raw 8-digit hex, such
                        ' as "0C1F18BC", and switches the type to STRING.
                        ValueUpd.Actual = strHexByteArray
                        ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                        ValueUpd._Error.Text = ""
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                    Else
                        ' The checksum error shows the expected byte as two hex digits, so a
                        ' reader can compare it with the last pair of Data.
                        ValueUpd._Error.Text = "DecodeByte:ETBCCALDate:Cksum: Data: " & strHexByteArray & " Expected: " & Hex(ByteSum Xor 255).PadLeft(2, "0") & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If

                Else
                    ' The bounds failure for the date quotes the hex gathered before the
                    ' out-of-range index.
                    ValueUpd._Error.Text = "DecodeByte:ETBCCALDate: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text
                End If


            ElseIf DecodeByByteValues.EncodeAndDecodeType = 46 Then 'FW Version

                ' The firmware version is read upward like the calibration date; Length = -1 reads
                ' one byte.
                If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                    DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                    DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                End If
                If DecodeByByteValues.Length = -1 Then
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        DecodeByByte = True ' Set to true for Error
                    Else
                        DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    End If
                Else
                    ' A fixed Length gathers that many bytes as hex pairs.
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        Else
                            DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                End If

                If DecodeByByte = False Then
                    ' This uses the same Int64 round trip and left padding to 8 digits as the
                    ' date, so a field shorter than four bytes gains leading zero parts.
                    Dim strHexByteArray As String = Hex(Convert.ToInt64(DataStr, 16)).PadLeft(8, "0")
                    ValueUpd.Actual = CInt(Val32("&H" & strHexByteArray.Substring(0, 2))).ToString & "." & CInt(Val32("&H" & strHexByteArray.Substring(2, 2))).ToString & "." & CInt(Val32("&H" & strHexByteArray.Substring(4, 2))).ToString & "." & CInt(Val32("&H" & strHexByteArray.Substring(6, 2))).ToString
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.FWVERSION
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                Else
                    ' The bounds failure quotes the hex gathered so far under the FWVer label.
                    ValueUpd._Error.Text = "DecodeByte:ETBCFWVer: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 2 Then  'BCD

                ' BCD (type 2) honours ByteOrder, and Start is resolved exactly as in the ASCII
                ' branches.
                If DecodeByByteValues.ByteOrder = "Motorola" Then
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                    End If
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx -= 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        Else
                            ' The high nibble is masked and divided by 16 with integer division.
                            ' For 0x3F, 0x30 \ 0x10 = 3, which gives '3'.
                            Nibble = (DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) And &HF0) \ &H10
                            If Nibble > 9 Then
                                ' Digits above 9 add 0x37, so 10 becomes 0x41 ('A') up to 15
                                ' ('F'). Non-BCD nibbles therefore come through as hex letters,
                                ' and 0x3F gives "3F".
                                DataStr &= Chr(Nibble + &H37)
                            Else
                                DataStr &= Chr(Nibble + &H30)
                            End If
                            ' The low nibble takes the same digit-or-letter path, so every byte
                            ' adds exactly two characters.
                            Nibble = DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) And &HF
                            If Nibble > 9 Then
                                DataStr &= Chr(Nibble + &H37)
                            Else
                                DataStr &= Chr(Nibble + &H30)
                            End If
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    ' Success stores the digit string as a STRING, with the digits of the
                    ' highest-index byte first in this descending walk.
                    If DecodeByByte = False Then
                        ValueUpd.Actual = DataStr
                        ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                        ValueUpd._Error.Text = ""
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None

                    Else
                        ' The BCD error text holds only the digits gathered before the failure and
                        ' does not append RawData.
                        ValueUpd._Error.Text = "DecodeByte:BCD: Data: " & DataStr
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If

                Else 'Intel
                    ' The ascending BCD walk writes digits in buffer order; the conversion is the
                    ' same as above.
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                    End If
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        Else
                            ' The high nibble comes first, so 0x12 followed by 0x3A gives "123A".
                            Nibble = (DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) And &HF0) \ &H10
                            If Nibble > 9 Then
                                DataStr &= Chr(Nibble + &H37)
                            Else
                                DataStr &= Chr(Nibble + &H30)
                            End If
                            Nibble = DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) And &HF
                            If Nibble > 9 Then
                                DataStr &= Chr(Nibble + &H37)
                            Else
                                DataStr &= Chr(Nibble + &H30)
                            End If
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    ' Success and failure are handled the same way as in the descending BCD walk.
                    If DecodeByByte = False Then
                        ValueUpd.Actual = DataStr
                        ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                        ValueUpd._Error.Text = ""
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None

                    Else
                        ValueUpd._Error.Text = "DecodeByte:BCD: Data: " & DataStr
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 5 Then  'DecHEX

                ' Type 5 gathers bytes as hex text. An optional M0x mask or an arithmetic formula
                ' can be applied before output.
                If DecodeByByteValues.ByteOrder = "Motorola" Then
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                    End If
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx -= 1
                        ' In this descending walk, running below index 0 ends the field quietly
                        ' and keeps what was read. Start=1 with Length=4 reads indices 1 and 0 and
                        ' then succeeds with two bytes. Only an index past the end counts as
                        ' failure.
                        If DecodeParameters.ByteIdx < 0 Then
                            Exit For
                        ElseIf DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        End If
                        DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    Next Idx
                    If DecodeByByte = False Then
                        ' A mask formula such as "[M0x0FF0]" loses its brackets and turns into
                        ' "&H0FF0". The AND is applied only when the data fits in 8 hex digits,
                        ' that is a 32-bit Integer; longer data skips it.
                        If DecodeByByteValues.Formula.Length > 0 AndAlso DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            If DataStr.Length <= 8 Then
                                ' PadLeft keeps the original width. "1234" AND 0x0FF0 gives 0x230,
                                ' which is padded back to "0230".
                                DataStr = Hex(CInt(Val("&H" & DataStr)) And CInt(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                            End If
                            ' StripLeadingFsFromHex runs on every M0x formula, whether or not the
                            ' AND above was applied.
                            DataStr = StripLeadingFsFromHex(DataStr)
                        End If
                        ' A non-mask formula receives the field's value as decimal text in element
                        ' 0 of its argument array.
                        If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            Dim DataStr1Array(0) As String
                            ' The hex text becomes a decimal through Val with the &H prefix, so
                            ' "012C" turns into "300".
                            DataStr1Array(0) = Val("&H" & DataStr).ToString
                            ' A token [A<n>] in the formula is replaced by ArrayValues(n) before
                            ' evaluation, but only when ArrayValues is set.
                            If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                ' The upper-cased formula is split on "[". A piece starting with
                                ' "A" is taken as an array reference, so "[A1]+5" splits into ""
                                ' and "A1]+5".
                                Dim EqAry() As String = EvalString.Split("[")
                                Dim Fnd, Idx As Integer
                                For Offset As Integer = 0 To EqAry.Length - 1
                                    If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                        ' InStr is 1-based, so for "A12]*2" Fnd is 4. Substring(1,
                                        ' Fnd - 2) picks "12", the digits between the A and the
                                        ' bracket.
                                        Fnd = InStr(EqAry(Offset), "]")
                                        If Fnd > 0 Then
                                            Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                            ' A non-numeric array entry empties the formula and
                                            ' ends the substitution loop, so EvaluateEquation then
                                            ' receives an empty formula.
                                            If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                ' Replace swaps every occurrence of the token
                                                ' "[A12]" at once, so a reference repeated in the
                                                ' formula needs only one pass.
                                                EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                            Else
                                                EvalString = ""
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next Offset
                                ' The substituted formula is upper-cased text, and that is the
                                ' form EvaluateEquation receives.
                                DecodeByByteValues.Formula = EvalString
                            End If

                            ' Any result containing "error" in any case counts as a failure.
                            ' Otherwise Val reads its leading number.
                            DataStr1 = EvaluateEquation(DecodeByByteValues.Formula, DataStr1Array)
                            If Not DataStr1.ToUpper.Contains(UCase("Error")) Then
                                ValueDbl = Val(DataStr1)
                                ' FixDecimalPlacesScaledString is used as a .NET numeric format
                                ' string for the final text.
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number    ' Return Byte Byte Array ExtendedData in ASCII String
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            Else
                                ValueUpd._Error.Text = "DecodeByte:Intel:Formula: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                ValueUpd.Actual &= ValueUpd._Error.Text
                            End If
                        Else
                            ' With no formula, or with an M0x mask, the output is "0x" plus the
                            ' hex text, such as "0x0230" after the mask example above. The type is
                            ' HEX.
                            ValueUpd.Actual = "0x" & DataStr
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.HEX
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        End If
                    Else
                        ' A bounds failure shows the partial hex with a 0x prefix and the raw
                        ' bytes.
                        ValueUpd._Error.Text = "DecodeByte:HEX: Data: " & "0x" & DataStr & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If

                Else 'Intel
                    ' The ascending type 5 walk reverses the edge rules. A negative index is a
                    ' failure, while reaching the end of the buffer stops the field quietly. With
                    ' 4 data bytes, Start 2 and Length 4, indices 2 and 3 are read and the call
                    ' succeeds.
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                    End If
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        ElseIf DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            Exit For
                        End If
                        DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    Next Idx
                    If DecodeByByte = False Then
                        ' Mask handling matches the descending walk: a 32-bit AND when the data
                        ' has 8 digits or fewer, then leading Fs are stripped.
                        If DecodeByByteValues.Formula.Length > 0 AndAlso DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            If DataStr.Length <= 8 Then
                                DataStr = Hex(CInt(Val("&H" & DataStr)) And CInt(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                            End If
                            DataStr = StripLeadingFsFromHex(DataStr)
                        End If
                        ' The formula path mirrors the descending walk. The hex value goes in as
                        ' decimal text and [A<n>] references are filled from ArrayValues.
                        If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            Dim DataStr1Array(0) As String
                            DataStr1Array(0) = Val("&H" & DataStr).ToString
                            If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                Dim EqAry() As String = EvalString.Split("[")
                                Dim Fnd, Idx As Integer
                                For Offset As Integer = 0 To EqAry.Length - 1
                                    If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                        Fnd = InStr(EqAry(Offset), "]")
                                        If Fnd > 0 Then
                                            Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                            If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                            Else
                                                EvalString = ""
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next Offset
                                DecodeByByteValues.Formula = EvalString
                            End If

                            ' EvaluateEquation's string result decides success the same way as
                            ' above.
                            DataStr1 = EvaluateEquation(DecodeByByteValues.Formula, DataStr1Array)
                            If Not DataStr1.ToUpper.Contains(UCase("Error")) Then
                                ValueDbl = Val(DataStr1)
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number    ' Return Byte Byte Array ExtendedData in ASCII String
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            Else
                                ValueUpd._Error.Text = "DecodeByte:Intel:Formula: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                ValueUpd.Actual &= ValueUpd._Error.Text
                            End If
                        Else
                            ' With no formula or with a mask, the hex text is returned with a 0x
                            ' prefix as type HEX.
                            ValueUpd.Actual = "0x" & DataStr
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.HEX
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        End If
                    Else
                        ValueUpd._Error.Text = "DecodeByte:HEX: Data: " & "0x" & DataStr & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 28 Then 'IEEEFloat
                ' The IEEEFloat branch (type 28) gathers up to four bytes of hex and converts them
                ' with ConvertHex32ToFloat. A mask, scaling, clamping and an optional formula are
                ' then applied to the decimal result.
                Dim WorkStr As String
                Dim FmlaStr() As String

                If DecodeByByteValues.ByteOrder = "Motorola" Then
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                    End If
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx -= 1
                        ' Here too, stepping below index 0 ends the descending read quietly; only
                        ' an index past the end is a failure.
                        If DecodeParameters.ByteIdx < 0 Then
                            Exit For
                        ElseIf DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True    ' Set to true for Error
                            Exit For
                        End If
                        DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    Next Idx
                    ' This If has no Else. After a bounds failure ValueUpd keeps the preset "NOT
                    ' Performed" error while the function returns True.
                    If DecodeByByte = False Then
                        ' More than 8 hex digits means more than four bytes were read, which is
                        ' reported as a length error instead of being converted.
                        If DataStr.Length <= 8 Then
                            ' Hex(Val(...)) drops leading zeros before the text reaches
                            ' ConvertHex32ToFloat, so "0000803F" is passed as "803F".
                            ValueDbl = ConvertHex32ToFloat(Hex(Val("&H" & DataStr)))
                            ' From here on DataStr holds the formatted decimal text of the float,
                            ' not hex, so the mask and Val32 below work on that text.
                            DataStr = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            '  Return Byte Byte Array ExtendedData in ASCII String
                            If DecodeByByteValues.Formula.Length > 0 AndAlso DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                                ' The mask digits lose their leading zeros, and their length picks
                                ' the width. Up to 4 digits means a 16-bit AND on the last
                                ' that-many characters of DataStr, up to 8 means a 32-bit AND, and
                                ' more means 64-bit. "[M0x00FF]" reduces to "FF", so only the last
                                ' two characters take part.
                                WorkStr = StripLeading0sFromHex(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", ""))
                                If WorkStr.Length <= 4 Then
                                    DataStr = DataStr.Substring(DataStr.Length - WorkStr.Length)
                                    DataStr = Hex(CShort(Val("&H" & DataStr)) And CShort(Val("&H" & WorkStr))).ToString.PadLeft(DataStr.Length, "0")
                                ElseIf WorkStr.Length <= 8 Then
                                    DataStr = Hex(CInt(Val("&H" & DataStr)) And CInt(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                                Else
                                    DataStr = Hex(CLng(Val("&H" & DataStr)) And CLng(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                                End If
                                DataStr = StripLeadingFsFromHex(DataStr)
                            End If

                            ' Val32 reads DataStr back into a number for scaling.
                            ValueDbl = Val32(DataStr)
                            ' The value is scaled and then clamped. A raw 200 with Factor 0.5 and
                            ' Offset -40 gives 60, and with Max 50 it is clamped to 50.
                            ValueDbl = ValueDbl * DecodeByByteValues.Factor + DecodeByByteValues.Offset
                            If (ValueDbl < DecodeByByteValues.Min) Then
                                ValueDbl = DecodeByByteValues.Min
                            ElseIf (ValueDbl > DecodeByByteValues.Max) Then
                                ValueDbl = DecodeByByteValues.Max
                            End If
                            ' An arithmetic formula receives the scaled and clamped value as
                            ' decimal text.
                            If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                                ReDim FmlaStr(0)
                                FmlaStr(0) = ValueDbl.ToString
                                If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                    Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                    Dim EqAry() As String = EvalString.Split("[")
                                    Dim Fnd, Idx As Integer
                                    For Offset As Integer = 0 To EqAry.Length - 1
                                        If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                            Fnd = InStr(EqAry(Offset), "]")
                                            If Fnd > 0 Then
                                                Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                                If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                    EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                                Else
                                                    EvalString = ""
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next Offset
                                    DecodeByByteValues.Formula = EvalString
                                End If

                                WorkStr = EvaluateEquation(DecodeByByteValues.Formula, FmlaStr)
                                If Not WorkStr.ToUpper.Contains(UCase("Error")) Then
                                    ValueDbl = Val(WorkStr)
                                    ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number
                                    ValueUpd._Error.Text = ""
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                                Else
                                    ValueUpd._Error.Text = "DecodeByte:IEEEFloat:Formula: " & WorkStr & " RawData: " & ValueUpd.Decoded
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                    ValueUpd.Actual &= ValueUpd._Error.Text
                                End If
                            Else
                                ' With no formula, or with a mask, the scaled and clamped value is
                                ' formatted and returned as Number.
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            End If
                        Else
                            ' The length error quotes the hex that was too long to be a 32-bit
                            ' float.
                            ValueUpd._Error.Text = "DecodeByte:IEEEFloat: Len: Data: " & DataStr
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        End If

                    End If
                Else 'Intel
                    ' In the ascending float read a negative index is a failure, while running off
                    ' the end stops quietly and converts what was gathered.
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                    End If
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 Then
                            DecodeByByte = True    ' Set to true for Error
                            Exit For
                        ElseIf DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            Exit For
                        End If
                        DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                        ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                        If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                    Next Idx
                    ' As in the descending walk, there is no Else. A bounds failure leaves the
                    ' preset "NOT Performed" error while the function returns True.
                    If DecodeByByte = False Then
                        If DataStr.Length <= 8 Then
                            ' The float conversion, mask, scale, clamp and formula steps below
                            ' follow the same order as in the descending walk.
                            ValueDbl = ConvertHex32ToFloat(Hex(Val("&H" & DataStr)))
                            DataStr = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            '  Return Byte Byte Array ExtendedData in ASCII String
                            If DecodeByByteValues.Formula.Length > 0 AndAlso DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                                WorkStr = StripLeading0sFromHex(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", ""))
                                If WorkStr.Length <= 4 Then
                                    DataStr = DataStr.Substring(DataStr.Length - WorkStr.Length)
                                    DataStr = Hex(CShort(Val("&H" & DataStr)) And CShort(Val("&H" & WorkStr))).ToString.PadLeft(DataStr.Length, "0")
                                ElseIf WorkStr.Length <= 8 Then
                                    DataStr = Hex(CInt(Val("&H" & DataStr)) And CInt(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                                Else
                                    DataStr = Hex(CLng(Val("&H" & DataStr)) And CLng(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                                End If
                                DataStr = StripLeadingFsFromHex(DataStr)
                            End If
                            ' Val32 reads the formatted float text, possibly masked, for scaling.
                            ValueDbl = Val32(DataStr)
                            ' Scaling and then clamping to Min and Max happen before any formula
                            ' is applied.
                            ValueDbl = ValueDbl * DecodeByByteValues.Factor + DecodeByByteValues.Offset
                            If (ValueDbl < DecodeByByteValues.Min) Then
                                ValueDbl = DecodeByByteValues.Min
                            ElseIf (ValueDbl > DecodeByByteValues.Max) Then
                                ValueDbl = DecodeByByteValues.Max
                            End If
                            If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                                ReDim FmlaStr(0)

                                FmlaStr(0) = ValueDbl.ToString
                                If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                    Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                    Dim EqAry() As String = EvalString.Split("[")
                                    Dim Fnd, Idx As Integer
                                    For Offset As Integer = 0 To EqAry.Length - 1
                                        If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                            Fnd = InStr(EqAry(Offset), "]")
                                            If Fnd > 0 Then
                                                Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                                If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                    EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                                Else
                                                    EvalString = ""
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next Offset
                                    DecodeByByteValues.Formula = EvalString
                                End If

                                WorkStr = EvaluateEquation(DecodeByByteValues.Formula, FmlaStr)
                                If Not WorkStr.ToUpper.Contains(UCase("Error")) Then
                                    ValueDbl = Val(WorkStr)
                                    ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number
                                    ValueUpd._Error.Text = ""
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                                Else
                                    ValueUpd._Error.Text = "DecodeByte:IEEEFloat:Formula: " & WorkStr & " RawData: " & ValueUpd.Decoded
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                    ValueUpd.Actual &= ValueUpd._Error.Text
                                End If
                            Else
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            End If
                        Else
                            ValueUpd._Error.Text = "DecodeByte:IEEEFloat: Len: Data: " & DataStr
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        End If
                    End If
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 6 OrElse DecodeByByteValues.EncodeAndDecodeType = 7 OrElse DecodeByByteValues.EncodeAndDecodeType = 8 Then

                ' Types 6, 7 and 8 gather raw hex into DataStr1. Type 7 can print the full
                ' unsigned 64-bit value; 6 and 8 print hex.
                If DecodeByByteValues.ByteOrder = "Motorola" Then
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                    End If
                    ' These resets clear DataStr, DataStr1 and the flag before the loop starts
                    ' filling them.
                    DataStr = ""
                    DataStr1 = ""
                    DecodeByByte = False
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx -= 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True    ' Set to true for Error
                            Exit For
                        Else
                            ' The hex goes into DataStr1 so that DataStr stays free for the
                            ' formula result.
                            DataStr1 &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    If DecodeByByte = False Then

                        ' An M0x mask is not applied in this branch. A formula containing M0x
                        ' skips evaluation and falls through to the plain output below.
                        If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            Dim DataStr1Array(0) As String
                            ' Type 7 builds the formula input with ToUInt64 and the format string,
                            ' keeping full 64-bit precision. Types 6 and 8 go through Val, which
                            ' yields a Double.
                            If DecodeByByteValues.EncodeAndDecodeType = 7 Then
                                DataStr1Array(0) = System.Convert.ToUInt64(DataStr1, 16).ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            Else
                                DataStr1Array(0) = Val("&H" & DataStr1).ToString
                            End If
                            If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                Dim EqAry() As String = EvalString.Split("[")
                                Dim Fnd, Idx As Integer
                                For Offset As Integer = 0 To EqAry.Length - 1
                                    If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                        Fnd = InStr(EqAry(Offset), "]")
                                        If Fnd > 0 Then
                                            Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                            If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                            Else
                                                EvalString = ""
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next Offset
                                DecodeByByteValues.Formula = EvalString
                            End If

                            ' EvaluateEquation's result goes into DataStr and is checked for an
                            ' "error" marker before being parsed.
                            DataStr = EvaluateEquation(DecodeByByteValues.Formula, DataStr1Array)
                            If Not DataStr.ToUpper.Contains(UCase("Error")) Then
                                ValueDbl = Val(DataStr)
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            Else
                                ValueUpd._Error.Text = "DecodeByte:Intel:Formula: " & DataStr & " RawData: " & ValueUpd.Decoded
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                ValueUpd.Actual &= ValueUpd._Error.Text
                            End If

                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 7 Then
                            ' Without a formula, type 7 prints the unsigned value in decimal, so
                            ' "0000000100000000" gives 4294967296, with type NumberU64.
                            ValueUQ64 = System.Convert.ToUInt64(DataStr1, 16)
                            ValueUpd.Actual = ValueUQ64.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberU64     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        Else
                            ' Types 6 and 8 return the hex exactly as read, with a 0x prefix, as
                            ' type NumberH; no leading zeros are removed.
                            ValueUpd.Actual = "0x" & DataStr1
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        End If

                    Else
                        ' The error label tells the three types apart and quotes the hex gathered
                        ' so far.
                        If DecodeByByteValues.EncodeAndDecodeType = 6 Then
                            ValueUpd._Error.Text = "DecodeByte:UINT64: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 7 Then
                            ValueUpd._Error.Text = "DecodeByte:UINT64D: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text

                        Else
                            ValueUpd._Error.Text = "DecodeByte:UINT64H: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        End If
                    End If
                Else 'Intel
                    ' In the ascending walk of types 6 to 8 the bytes appear in buffer order. Both
                    ' buffer edges count as failures.
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                    End If
                    DataStr = ""
                    DataStr1 = ""
                    DecodeByByte = False
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True    ' Set to true for Error
                            Exit For
                        Else
                            DataStr1 &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    ' The formula, type 7 decimal and hex outputs match the descending walk.
                    If DecodeByByte = False Then

                        If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            Dim DataStr1Array(0) As String
                            If DecodeByByteValues.EncodeAndDecodeType = 7 Then
                                DataStr1Array(0) = System.Convert.ToUInt64(DataStr1, 16).ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            Else
                                DataStr1Array(0) = Val("&H" & DataStr1).ToString
                            End If
                            If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                Dim EqAry() As String = EvalString.Split("[")
                                Dim Fnd, Idx As Integer
                                For Offset As Integer = 0 To EqAry.Length - 1
                                    If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                        Fnd = InStr(EqAry(Offset), "]")
                                        If Fnd > 0 Then
                                            Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                            If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                            Else
                                                EvalString = ""
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next Offset
                                DecodeByByteValues.Formula = EvalString
                            End If

                            DataStr = EvaluateEquation(DecodeByByteValues.Formula, DataStr1Array)
                            If Not DataStr.ToUpper.Contains(UCase("Error")) Then
                                ValueDbl = Val(DataStr)
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            Else
                                ValueUpd._Error.Text = "DecodeByte:Intel:Formula: " & DataStr & " RawData: " & ValueUpd.Decoded
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                ValueUpd.Actual &= ValueUpd._Error.Text
                            End If

                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 7 Then
                            ValueUQ64 = System.Convert.ToUInt64(DataStr1, 16)
                            ValueUpd.Actual = ValueUQ64.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberU64     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        Else
                            ValueUpd.Actual = "0x" & DataStr1
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        End If
                    Else
                        If DecodeByByteValues.EncodeAndDecodeType = 6 Then
                            ValueUpd._Error.Text = "DecodeByte:UINT64: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 7 Then
                            ValueUpd._Error.Text = "DecodeByte:UINT64D: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text

                        Else
                            ValueUpd._Error.Text = "DecodeByte:UINT64H: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        End If
                    End If
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 18 OrElse DecodeByByteValues.EncodeAndDecodeType = 19 OrElse DecodeByByteValues.EncodeAndDecodeType = 20 Then

                ' Types 18, 19 and 20 work like 6, 7 and 8, except that the gathered bytes are
                ' widened to 8 and their order is reversed before output.
                If DecodeByByteValues.ByteOrder = "Motorola" Then
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                    End If
                    DataStr = ""
                    DataStr1 = ""
                    DecodeByByte = False
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx -= 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True    ' Set to true for Error
                            Exit For
                        Else
                            DataStr1 &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    If DecodeByByte = False Then
                        ' Short data is padded on the right to 16 hex digits. The later reversal
                        ' puts the first byte read in the least significant position: "0102"
                        ' becomes "0102000000000000".
                        If DataStr1.Length < 16 Then
                            DataStr1 = DataStr1.PadRight(16, "0")
                        End If
                        Dim MyDataStr As String = ""
                        ' This loop walks two characters at a time from the end, reversing the
                        ' byte order. "0102000000000000" becomes "0000000000000201", which is 513
                        ' for type 19. Data longer than 16 digits is reversed in full rather than
                        ' truncated.
                        For Offset As Integer = DataStr1.Length - 2 To 0 Step -2
                            MyDataStr &= DataStr1.Substring(Offset, 2)
                        Next Offset

                        DataStr1 = MyDataStr
                        If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            Dim DataStr1Array(0) As String
                            ' Type 19 builds the formula input with ToUInt64; types 18 and 20 use
                            ' Val.
                            If DecodeByByteValues.EncodeAndDecodeType = 19 Then
                                DataStr1Array(0) = System.Convert.ToUInt64(DataStr1, 16).ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            Else
                                DataStr1Array(0) = Val("&H" & DataStr1).ToString
                            End If
                            If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                Dim EqAry() As String = EvalString.Split("[")
                                Dim Fnd, Idx As Integer
                                For Offset As Integer = 0 To EqAry.Length - 1
                                    If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                        Fnd = InStr(EqAry(Offset), "]")
                                        If Fnd > 0 Then
                                            Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                            If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                            Else
                                                EvalString = ""
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next Offset
                                DecodeByByteValues.Formula = EvalString
                            End If

                            DataStr = EvaluateEquation(DecodeByByteValues.Formula, DataStr1Array)
                            If Not DataStr.ToUpper.Contains(UCase("Error")) Then
                                ValueDbl = Val(DataStr)
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            Else
                                ValueUpd._Error.Text = "DecodeByte:Intel:Formula: " & DataStr & " RawData: " & ValueUpd.Decoded
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                ValueUpd.Actual &= ValueUpd._Error.Text
                            End If

                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 19 Then
                            ' Without a formula, type 19 prints the reversed value in unsigned
                            ' decimal.
                            ValueUQ64 = System.Convert.ToUInt64(DataStr1, 16)
                            ValueUpd.Actual = ValueUQ64.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberU64     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        Else
                            ' Types 18 and 20 return the reversed hex with a 0x prefix, such as
                            ' "0x0000000000000201".
                            ValueUpd.Actual = "0x" & DataStr1
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        End If

                    Else
                        ' The error labels add RevOrder to tell these types apart from 6, 7 and 8.
                        ' The data quoted is the unreversed hex gathered before the failure.
                        If DecodeByByteValues.EncodeAndDecodeType = 18 Then
                            ValueUpd._Error.Text = "DecodeByte:UINT64RevOrder: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 19 Then
                            ValueUpd._Error.Text = "DecodeByte:UINT64DRevOrder: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text

                        Else
                            ValueUpd._Error.Text = "DecodeByte:UINT64HRevOrder: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        End If
                    End If
                Else 'Intel
                    ' The ascending walk reads bytes in buffer order; padding and reversal then
                    ' follow as above.
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                    End If
                    DataStr = ""
                    DataStr1 = ""
                    DecodeByByte = False
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True    ' Set to true for Error
                            Exit For
                        Else
                            DataStr1 &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    ' After a successful read, the padding to 16 digits, the pair reversal and the
                    ' output choice repeat the descending walk.
                    If DecodeByByte = False Then
                        If DataStr1.Length < 16 Then
                            DataStr1 = DataStr1.PadRight(16, "0")
                        End If
                        Dim MyDataStr As String = ""
                        For Offset As Integer = DataStr1.Length - 2 To 0 Step -2
                            MyDataStr &= DataStr1.Substring(Offset, 2)
                        Next Offset

                        DataStr1 = MyDataStr
                        If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            Dim DataStr1Array(0) As String
                            If DecodeByByteValues.EncodeAndDecodeType = 19 Then
                                DataStr1Array(0) = System.Convert.ToUInt64(DataStr1, 16).ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            Else
                                DataStr1Array(0) = Val("&H" & DataStr1).ToString
                            End If
                            If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                Dim EqAry() As String = EvalString.Split("[")
                                Dim Fnd, Idx As Integer
                                For Offset As Integer = 0 To EqAry.Length - 1
                                    If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                        Fnd = InStr(EqAry(Offset), "]")
                                        If Fnd > 0 Then
                                            Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                            If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                            Else
                                                EvalString = ""
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next Offset
                                DecodeByByteValues.Formula = EvalString
                            End If

                            DataStr = EvaluateEquation(DecodeByByteValues.Formula, DataStr1Array)
                            If Not DataStr.ToUpper.Contains(UCase("Error")) Then
                                ValueDbl = Val(DataStr)
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            Else
                                ValueUpd._Error.Text = "DecodeByte:Intel:Formula: " & DataStr & " RawData: " & ValueUpd.Decoded
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                ValueUpd.Actual &= ValueUpd._Error.Text
                            End If

                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 19 Then
                            ValueUQ64 = System.Convert.ToUInt64(DataStr1, 16)
                            ValueUpd.Actual = ValueUQ64.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberU64     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        Else
                            ValueUpd.Actual = "0x" & DataStr1
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        End If
                    Else
                        If DecodeByByteValues.EncodeAndDecodeType = 18 Then
                            ValueUpd._Error.Text = "DecodeByte:UINT64RevOrder: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 19 Then
                            ValueUpd._Error.Text = "DecodeByte:UINT64DRevOrder: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text

                        Else
                            ValueUpd._Error.Text = "DecodeByte:UINT64HRevOrder: Data: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                            ValueUpd.Actual &= ValueUpd._Error.Text
                        End If
                    End If
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 50 Then 'DTCbyStatusMask

                ' The DTC list (type 50) sets the cursor to Start itself, not Start - 1, so the
                ' first byte read is Start + 1. Length is ignored and reading runs to the end of
                ' the buffer. With 6 bytes and Start 1, indices 2 to 5 are read; Start = -1 reads
                ' the whole buffer.
                DecodeParameters.ByteIdx = DecodeByByteValues.Start
                DataStr = ""
                DecodeByByte = False
                ' Running the loop as many times as DecodeData has bytes is enough to reach the
                ' end from any Start of -1 or more.
                For Offset As Integer = 0 To DecodeByByteValues.DecodeData.Length - 1
                    DecodeParameters.ByteIdx += 1
                    ' Reaching the end is the normal stop, not a failure, so a Start at or past
                    ' the last index gives an empty string with success.
                    If DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        Exit For
                    End If
                    ' The bytes are joined as hex with no separators, so 12 34 56 gives "123456".
                    DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                    ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                    If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                Next Offset

                If DecodeByByte = False Then

                    ValueUpd.Actual = DataStr
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                Else
                    ValueUpd._Error.Text = "DTCbyStatusMask: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 51 Then 'DTCbyStatusMaskFord

                ' Type 51 reads exactly like type 50; only the label in its error text differs.
                DecodeParameters.ByteIdx = DecodeByByteValues.Start
                DataStr = ""
                DecodeByByte = False
                For Offset As Integer = 0 To DecodeByByteValues.DecodeData.Length - 1
                    DecodeParameters.ByteIdx += 1
                    If DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                        Exit For
                    End If
                    DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                    ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                    If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                Next Offset

                If DecodeByByte = False Then

                    ValueUpd.Actual = DataStr
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                Else
                    ValueUpd._Error.Text = "DTCbyStatusMaskFord: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                    ValueUpd.Actual &= ValueUpd._Error.Text
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 48 OrElse DecodeByByteValues.EncodeAndDecodeType = 49 Then 'nop

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 52 Then 'LPC

                ' The LPC branch (type 52) reads the single byte at the current cursor without
                ' moving it; Start and Length play no part. A byte 0x7E gives "0x7E".
                If DecodeParameters.ByteIdx < DecodeByByteValues.DecodeData.Length Then
                    ValueUpd.Actual = "0x" & Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.HEX
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                Else
                    ' An out-of-range cursor gives Actual = "Error:" followed by the message, but
                    ' the error type is None and the function returns False.
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.HEX
                    ValueUpd._Error.Text = "DecodeByte:LPC ByteIdx" & DecodeParameters.ByteIdx.ToString & " Exceeds DataBytes RawData: " & ValueUpd.Decoded
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                    ValueUpd.Actual &= ValueUpd._Error.Text
                End If

            ElseIf DecodeByByteValues.EncodeAndDecodeType = 4 Then  'Date&Time

                ' Type 4 prints the bytes as BCD digits, honouring ByteOrder, with Start resolved
                ' as in the other branches.
                If DecodeByByteValues.ByteOrder = "Motorola" Then
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                    End If
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx -= 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        Else
                            ' Any nibble above 9 becomes "X" instead of a hex letter, so 0x12
                            ' followed by 0x3A gives "123X".
                            Nibble = (DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) And &HF0) \ &H10
                            If Nibble > 9 Then
                                DataStr &= "X"
                            Else
                                DataStr &= Chr(Nibble + &H30)
                            End If
                            Nibble = DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) And &HF
                            If Nibble > 9 Then
                                DataStr &= "X"
                            Else
                                DataStr &= Chr(Nibble + &H30)
                            End If
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    ' Success stores the digit string as a STRING; failure quotes the digits read
                    ' without RawData.
                    If DecodeByByte = False Then
                        ValueUpd.Actual = DataStr
                        ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                        ValueUpd._Error.Text = ""
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                    Else
                        ValueUpd._Error.Text = "DecodeByte:BCDyyyyMMdd: Data: " & DataStr
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If

                Else 'Intel
                    ' The ascending walk writes the digit pairs in buffer order, with the same "X"
                    ' rule.
                    If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                        DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                    ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                        DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                    End If
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True ' Set to true for Error
                            Exit For
                        Else
                            Nibble = (DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) And &HF0) \ &H10
                            If Nibble > 9 Then
                                DataStr &= "X"
                            Else
                                DataStr &= Chr(Nibble + &H30)
                            End If
                            Nibble = DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx) And &HF
                            If Nibble > 9 Then
                                DataStr &= "X"
                            Else
                                DataStr &= Chr(Nibble + &H30)
                            End If
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    If DecodeByByte = False Then
                        ValueUpd.Actual = DataStr
                        ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                        ValueUpd._Error.Text = ""
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                    Else
                        ValueUpd._Error.Text = "DecodeByte:BCDyyyyMMdd: Data: " & DataStr
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If
                End If

            ElseIf DecodeByByteValues.ByteOrder.ToUpper = UCase("Motorola") Then  'For ASCII ETC


                Dim I, J As Integer
                Dim HexStr As String
                If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                    DecodeParameters.ByteIdx = DecodeByByteValues.Start + 1   'Start at Next Byte becauase DecByte pre inc
                ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                    DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) + 1
                End If
                ' A Length of zero or less reads nothing and returns "ACK" as success. The Start
                ' handling above has already moved the cursor.
                If DecodeByByteValues.Length > 0 Then
                    ValueDbl = 0.0
                    DataStr = ""
                    DecodeByByte = False
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx -= 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True
                            Exit For
                        Else
                            ' The bytes are gathered as hex in read order, with the highest index
                            ' first in this walk.
                            DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    If DecodeByByte = False Then
                        ' Type 25 pads on the right to 16 digits and reverses the byte pairs, so
                        ' the first byte read becomes the least significant of 8 bytes.
                        If DecodeByByteValues.EncodeAndDecodeType = 25 Then ' Make ASCII Byte String 8 Bytes Long
                            If DataStr.Length < 16 Then
                                DataStr = DataStr.PadRight(16, "0")
                            End If
                            HexStr = ""
                            For J = DataStr.Length - 2 To 0 Step -2
                                HexStr &= DataStr.Substring(J, 2)
                            Next J
                            DataStr = HexStr
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 26 OrElse _
                            DecodeByByteValues.EncodeAndDecodeType = 21 OrElse DecodeByByteValues.EncodeAndDecodeType = 22 OrElse DecodeByByteValues.EncodeAndDecodeType = 23 Then 'Make ASCII Byte String 4 Bytes Long
                            ' Types 26 and 21 to 23 force exactly 8 digits before reversing:
                            ' "11223344AA" is cut to "11223344" and becomes "44332211", while
                            ' "1234" is padded to "12340000" and becomes "00003412".
                            If DataStr.Length < 8 Then
                                DataStr = DataStr.PadRight(8, "0")
                            ElseIf DataStr.Length > 8 Then
                                DataStr = DataStr.Substring(0, 8)
                            End If
                            HexStr = ""
                            For J = DataStr.Length - 2 To 0 Step -2
                                HexStr &= DataStr.Substring(J, 2)
                            Next J
                            DataStr = HexStr
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 27 OrElse DecodeByByteValues.EncodeAndDecodeType = 24 Then 'Make ASCII Byte String 2 Bytes Long
                            ' Types 27 and 24 force 4 digits before reversing, so "1234" becomes
                            ' "3412" and "12" becomes "1200" and then "0012".
                            If DataStr.Length < 4 Then
                                DataStr = DataStr.PadRight(4, "0")
                            ElseIf DataStr.Length > 4 Then
                                DataStr = DataStr.Substring(0, 4)
                            End If
                            HexStr = ""
                            For J = DataStr.Length - 2 To 0 Step -2
                                HexStr &= DataStr.Substring(J, 2)
                            Next J
                            DataStr = HexStr
                        End If
                        If DecodeByByteValues.Formula.Length > 0 AndAlso DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            ' This mask uses the same width choice as in the float branch: 16-bit
                            ' on the last digits for masks of 4 significant digits or fewer,
                            ' 32-bit up to 8, otherwise 64-bit. Leading Fs are stripped
                            ' afterwards.
                            HexStr = StripLeading0sFromHex(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", ""))
                            If HexStr.Length <= 4 Then
                                DataStr = DataStr.Substring(DataStr.Length - HexStr.Length)
                                DataStr = Hex(CShort(Val("&H" & DataStr)) And CShort(Val("&H" & HexStr))).ToString.PadLeft(DataStr.Length, "0")
                            ElseIf HexStr.Length <= 8 Then
                                DataStr = Hex(CInt(Val("&H" & DataStr)) And CInt(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                            Else
                                DataStr = Hex(CLng(Val("&H" & DataStr)) And CLng(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                            End If
                            DataStr = StripLeadingFsFromHex(DataStr)
                        End If

                        ' The reshaped and possibly masked hex is read as a number through Val
                        ' with the &H prefix.
                        ValueDbl = Val("&H" & DataStr)

                        ' In this walk, scaling and clamping come before the type-specific
                        ' conversions below, so those conversions act on the scaled value.
                        ValueDbl = ValueDbl * DecodeByByteValues.Factor + DecodeByByteValues.Offset
                        If (ValueDbl < DecodeByByteValues.Min) Then
                            ValueDbl = DecodeByByteValues.Min
                        ElseIf (ValueDbl > DecodeByByteValues.Max) Then
                            ValueDbl = DecodeByByteValues.Max
                        End If

                        ' Types 14/25, 15/26 and 16/27 re-read the value through its Hex text and
                        ' convert it with CLng, CInt and CShort respectively. All three report
                        ' NumberD.
                        If DecodeByByteValues.EncodeAndDecodeType = 14 OrElse DecodeByByteValues.EncodeAndDecodeType = 25 Then
                            ValueDbl = CLng(Val("&H" & Hex(ValueDbl)))
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD      ' ReturnByte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 15 OrElse DecodeByByteValues.EncodeAndDecodeType = 26 Then
                            ValueDbl = CInt(Val("&H" & Hex(ValueDbl)))
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD      ' ReturnByte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 16 OrElse DecodeByByteValues.EncodeAndDecodeType = 27 Then
                            ValueDbl = CShort(Val("&H" & Hex(ValueDbl)))
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD      ' ReturnByte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 17 Then
                            ' Type 17 treats the value as a signed byte: 200 becomes 200 - 256 =
                            ' -56, while values below 128 stay as they are.
                            If ValueDbl >= 128 Then ValueDbl = ValueDbl - 256
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD      ' ReturnByte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None

                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 9 OrElse DecodeByByteValues.EncodeAndDecodeType = 10 OrElse DecodeByByteValues.EncodeAndDecodeType = 11 Then
                            ' Types 9 to 11 and 21 to 23 set ValueDbl from DataStr with
                            ' Convert.ToUInt32, base 16. Types 12, 24 and 13 use Convert.ToUInt16.
                            ' Each of these reports NumberH.
                            ValueDbl = Convert.ToUInt32(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 21 OrElse DecodeByByteValues.EncodeAndDecodeType = 22 OrElse DecodeByByteValues.EncodeAndDecodeType = 23 Then
                            ValueDbl = Convert.ToUInt32(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 12 Then
                            ValueDbl = Convert.ToUInt16(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 24 Then
                            ValueDbl = Convert.ToUInt16(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 13 Then
                            ValueDbl = Convert.ToUInt16(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        End If
                        ' When ValueDescriptions is set, the number is turned into a description
                        ' instead of a formatted value. If the first entry contains "=", entries
                        ' are matched by key; otherwise they are indexed by position.
                        If Not IsNothing(DecodeByByteValues.ValueDescriptions) Then
                            If DecodeByByteValues.ValueDescriptions(0).Contains("=") Then
                                Dim FoundDecDescription As Boolean = False
                                Dim DescParts() As String
                                For I = 0 To DecodeByByteValues.ValueDescriptions.Length - 1
                                    DescParts = DecodeByByteValues.ValueDescriptions(I).Split("=")
                                    ' The key before "=" may use a 0x prefix, which becomes &H
                                    ' before Val32. So "0x0A=Open" matches a value of 10, and
                                    ' Actual receives the whole entry "0x0A=Open".
                                    If ValueDbl = CInt(Val32(DescParts(0).ToUpper.Replace("0X", "&H"))) Then
                                        ' Invert swaps only the first two entries. With
                                        ' {"0=Off","1=On"}, a value of 0 matches entry 0 and
                                        ' reports "1=On". Matches at index 2 and above are
                                        ' unaffected.
                                        If Not DecodeByByteValues.Invert OrElse I > 1 Then
                                            ValueUpd.Actual = DecodeByByteValues.ValueDescriptions(I)
                                        ElseIf I = 0 Then
                                            ValueUpd.Actual = DecodeByByteValues.ValueDescriptions(1)
                                        Else
                                            ValueUpd.Actual = DecodeByByteValues.ValueDescriptions(0)
                                        End If
                                        ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.ENUM      ' Return Byte Byte Array ExtendedData in ASCII String
                                        ValueUpd._Error.Text = ""
                                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                                        FoundDecDescription = True
                                        Exit For
                                    End If
                                Next I
                                ' If no key matches, a "State Not Found" error is raised that
                                ' quotes the value and the number of entries.
                                If Not FoundDecDescription Then
                                    ValueUpd._Error.Text = "DecodeByte:Motorola: State Not Found: Read: " & ValueDbl.ToString & " Expected<" & DecodeByByteValues.ValueDescriptions.Length.ToString & " RawData: " & ValueUpd.Decoded
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                    ValueUpd.Actual &= ValueUpd._Error.Text
                                End If
                            Else
                                ' Indexed descriptions use the value as a position. With
                                ' {"Off","On","Fault"}, 2 gives "Fault", while 3 or any negative
                                ' value is an error.
                                If ValueDbl > DecodeByByteValues.ValueDescriptions.Length - 1 OrElse CInt(ValueDbl) < 0 Then
                                    ValueUpd._Error.Text = "DecodeByte:Motorola: StateIdx exceeds ArrayLength: Read: " & ValueDbl.ToString & " Expected<" & DecodeByByteValues.ValueDescriptions.Length.ToString & " RawData: " & ValueUpd.Decoded
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                    ValueUpd.Actual &= ValueUpd._Error.Text
                                Else
                                    ' In this walk the chosen description has " RawData: " and the
                                    ' raw bytes appended, and the type is ENUM.
                                    ValueUpd.Actual = DecodeByByteValues.ValueDescriptions(CInt(ValueDbl)) & " RawData: " & ValueUpd.Decoded
                                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.ENUM      ' Return Byte Byte Array ExtendedData in ASCII String
                                    ValueUpd._Error.Text = ""
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                                End If
                            End If
                        Else
                            ' Without descriptions, a non-mask formula gets the scaled value as
                            ' its input; otherwise the value is formatted directly.
                            If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                                Dim DataStr1Array(0) As String
                                DataStr1Array(0) = ValueDbl.ToString
                                If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                    Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                    Dim EqAry() As String = EvalString.Split("[")
                                    Dim Fnd, Idx As Integer
                                    For Offset As Integer = 0 To EqAry.Length - 1
                                        If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                            Fnd = InStr(EqAry(Offset), "]")
                                            If Fnd > 0 Then
                                                Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                                If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                    EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                                Else
                                                    EvalString = ""
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next Offset
                                    DecodeByByteValues.Formula = EvalString
                                End If

                                DataStr1 = EvaluateEquation(DecodeByByteValues.Formula, DataStr1Array)
                                If Not DataStr1.ToUpper.Contains(UCase("Error")) Then
                                    ValueDbl = Val(DataStr1)
                                    ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number    ' Return Byte Byte Array ExtendedData in ASCII String
                                    ValueUpd._Error.Text = ""
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                                Else
                                    ValueUpd._Error.Text = "DecodeByte:Motorola: Formula" & DataStr1 & " RawData: " & ValueUpd.Decoded
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                    ValueUpd.Actual &= ValueUpd._Error.Text
                                End If
                            Else
                                ' With no formula, the type is set to Number even if a NumberD or
                                ' NumberH type was chosen above.
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number    ' Return Byte Byte Array ExtendedData in ASCII String
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            End If

                        End If

                    Else
                        ValueUpd._Error.Text = "DecodeByte:Motorola: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If
                Else
                    ' This is the Length <= 0 case. Nothing is read, and "ACK" is returned as a
                    ' successful STRING.
                    ValueUpd.Actual = "ACK"   ' Return Byte Byte Array ExtendedData in ASCII String
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                End If


            Else  'Intel

                ' The ascending fallback reads the bytes upward. It differs from the descending
                ' fallback in the order of scaling and in how descriptions and types are reported.
                Dim I, J As Integer
                Dim HexStr As String
                If DecodeByByteValues.Start > -1 Then 'If size >= 0 then Left Aligned Offset (Start Byte Rel 0)
                    DecodeParameters.ByteIdx = DecodeByByteValues.Start - 1   'Start at Next Byte becauase DecByte pre inc
                ElseIf DecodeByByteValues.Start < -1 Then 'Right Aligned Offset (Start Byte Rels -1 to LastByte)
                    DecodeParameters.ByteIdx += Math.Abs(DecodeByByteValues.Start) - 1
                End If

                ' As in the descending fallback, a Length of zero or less skips reading and
                ' returns "ACK".
                If DecodeByByteValues.Length > 0 Then
                    ValueDbl = 0.0
                    DataStr = ""
                    DecodeByByte = False
                    For Idx As Integer = 0 To DecodeByByteValues.Length - 1
                        DecodeParameters.ByteIdx += 1
                        If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByByteValues.DecodeData.Length Then
                            DecodeByByte = True
                            Exit For
                        Else
                            ' The bytes are gathered in buffer order, with the lowest index first.
                            DataStr &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0")
                            ValueUpd.Decoded &= Hex(DecodeByByteValues.DecodeData(DecodeParameters.ByteIdx)).PadLeft(2, "0") & " "
                            If ValueUpd.ByteIdx = -1 Then ValueUpd.ByteIdx = DecodeParameters.ByteIdx
                        End If
                    Next Idx
                    If DecodeByByte = False Then

                        ' Types 25, 26/21 to 23 and 27/24 are widened or truncated to 16, 8 and 4
                        ' digits and byte-reversed exactly as in the descending fallback.
                        If DecodeByByteValues.EncodeAndDecodeType = 25 Then ' Make ASCII Byte String 8 Bytes Long
                            If DataStr.Length < 16 Then
                                DataStr = DataStr.PadRight(16, "0")
                            End If
                            HexStr = ""
                            For J = DataStr.Length - 2 To 0 Step -2
                                HexStr &= DataStr.Substring(J, 2)
                            Next J
                            DataStr = HexStr

                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 26 OrElse _
                            DecodeByByteValues.EncodeAndDecodeType = 21 OrElse DecodeByByteValues.EncodeAndDecodeType = 22 OrElse DecodeByByteValues.EncodeAndDecodeType = 23 Then 'Make ASCII Byte String 4 Bytes Long
                            If DataStr.Length < 8 Then
                                DataStr = DataStr.PadRight(8, "0")
                            ElseIf DataStr.Length > 8 Then
                                DataStr = DataStr.Substring(0, 8)
                            End If
                            HexStr = ""
                            For J = DataStr.Length - 2 To 0 Step -2
                                HexStr &= DataStr.Substring(J, 2)
                            Next J
                            DataStr = HexStr


                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 27 OrElse DecodeByByteValues.EncodeAndDecodeType = 24 Then 'Make ASCII Byte String 2 Bytes Long
                            If DataStr.Length < 4 Then
                                DataStr = DataStr.PadRight(4, "0")
                            ElseIf DataStr.Length > 4 Then
                                DataStr = DataStr.Substring(0, 4)
                            End If
                            HexStr = ""
                            For J = DataStr.Length - 2 To 0 Step -2
                                HexStr &= DataStr.Substring(J, 2)
                            Next J
                            DataStr = HexStr
                        End If
                        ' The mask width rules are the same as in the descending fallback.
                        If DecodeByByteValues.Formula.Length > 0 AndAlso DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                            HexStr = StripLeading0sFromHex(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", ""))
                            If HexStr.Length <= 4 Then
                                DataStr = DataStr.Substring(DataStr.Length - HexStr.Length)
                                DataStr = Hex(CShort(Val("&H" & DataStr)) And CShort(Val("&H" & HexStr))).ToString.PadLeft(DataStr.Length, "0")
                            ElseIf HexStr.Length <= 8 Then
                                DataStr = Hex(CInt(Val("&H" & DataStr)) And CInt(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                            Else
                                DataStr = Hex(CLng(Val("&H" & DataStr)) And CLng(Val(DecodeByByteValues.Formula.ToUpper.Replace("[", "").Replace("]", "").Replace("M0X", "&H")))).ToString.PadLeft(DataStr.Length, "0")
                            End If
                            DataStr = StripLeadingFsFromHex(DataStr)
                        End If

                        ' ValueDbl is read from the hex before the type conversions below, and
                        ' here those conversions act on the unscaled value.
                        ValueDbl = Val("&H" & DataStr)

                        If DecodeByByteValues.EncodeAndDecodeType = 14 OrElse DecodeByByteValues.EncodeAndDecodeType = 25 Then
                            ValueDbl = CLng(Val("&H" & Hex(ValueDbl)))
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD      ' ReturnByte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 15 OrElse DecodeByByteValues.EncodeAndDecodeType = 26 Then
                            ValueDbl = CInt(Val("&H" & Hex(ValueDbl)))
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD      ' ReturnByte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 16 OrElse DecodeByByteValues.EncodeAndDecodeType = 27 Then
                            ValueDbl = CShort(Val("&H" & Hex(ValueDbl)))
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD      ' ReturnByte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 17 Then
                            ' The signed-byte rule is the same: 0xC8 (200) becomes -56.
                            If ValueDbl >= 128 Then ValueDbl = ValueDbl - 256
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberD      ' ReturnByte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None

                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 9 OrElse DecodeByByteValues.EncodeAndDecodeType = 10 OrElse DecodeByByteValues.EncodeAndDecodeType = 11 Then
                            ValueDbl = Convert.ToUInt32(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 21 OrElse DecodeByByteValues.EncodeAndDecodeType = 22 OrElse DecodeByByteValues.EncodeAndDecodeType = 23 Then
                            ValueDbl = Convert.ToUInt32(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 12 Then
                            ValueDbl = Convert.ToUInt16(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 24 Then
                            ValueDbl = Convert.ToUInt16(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        ElseIf DecodeByByteValues.EncodeAndDecodeType = 13 Then
                            ValueDbl = Convert.ToUInt16(DataStr, 16)
                            ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.NumberH     ' Return Byte Byte Array ExtendedData in ASCII String
                            ValueUpd._Error.Text = ""
                            ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                        End If
                        ' Here scaling and clamping come after the type conversion. For type 17,
                        ' 0xC8 becomes -56 first; Factor 0.5 and Offset 0 then give -28, before
                        ' clamping to Min and Max.
                        ValueDbl = ValueDbl * DecodeByByteValues.Factor + DecodeByByteValues.Offset
                        If (ValueDbl < DecodeByByteValues.Min) Then
                            ValueDbl = DecodeByByteValues.Min
                        ElseIf (ValueDbl > DecodeByByteValues.Max) Then
                            ValueDbl = DecodeByByteValues.Max
                        End If

                        If Not IsNothing(DecodeByByteValues.ValueDescriptions) Then
                            If DecodeByByteValues.ValueDescriptions(0).Contains("=") Then
                                Dim FoundDecDescription As Boolean = False
                                Dim DescParts() As String
                                For I = 0 To DecodeByByteValues.ValueDescriptions.Length - 1
                                    DescParts = DecodeByByteValues.ValueDescriptions(I).Split("=")
                                    ' Key matching works as in the descending fallback: a 0x
                                    ' prefix is accepted, Actual receives the full "key=text"
                                    ' entry, and Invert swaps entries 0 and 1.
                                    If ValueDbl = CInt(Val32(DescParts(0).ToUpper.Replace("0X", "&H"))) Then
                                        If Not DecodeByByteValues.Invert OrElse I > 1 Then
                                            ValueUpd.Actual = DecodeByByteValues.ValueDescriptions(I)
                                        ElseIf I = 0 Then
                                            ValueUpd.Actual = DecodeByByteValues.ValueDescriptions(1)
                                        Else
                                            ValueUpd.Actual = DecodeByByteValues.ValueDescriptions(0)
                                        End If
                                        ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.ENUM     ' Return Byte Byte Array ExtendedDatoa in ASCII String
                                        ValueUpd._Error.Text = ""
                                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                                        FoundDecDescription = True
                                        Exit For
                                    End If
                                Next I
                                If Not FoundDecDescription Then
                                    ValueUpd._Error.Text = "DecodeByte:Intel: State Not Found: Read: " & ValueDbl.ToString & " Expected<" & DecodeByByteValues.ValueDescriptions.Length.ToString & " RawData: " & ValueUpd.Decoded
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                    ValueUpd.Actual &= ValueUpd._Error.Text
                                End If
                            Else
                                ' Indexed descriptions use the scaled value as a position. In this
                                ' walk the description is returned without raw bytes, with type
                                ' Number rather than ENUM.
                                If ValueDbl > DecodeByByteValues.ValueDescriptions.Length - 1 OrElse CInt(ValueDbl) < 0 Then
                                    ValueUpd._Error.Text = "DecodeByte:Intel: StateIdx exceeds ArrayLength: Read: " & ValueDbl.ToString & " Expected<" & DecodeByByteValues.ValueDescriptions.Length.ToString & " RawData: " & ValueUpd.Decoded
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                    ValueUpd.Actual &= ValueUpd._Error.Text
                                Else
                                    ValueUpd.Actual = DecodeByByteValues.ValueDescriptions(CInt(ValueDbl))
                                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number     ' Return Byte Byte Array ExtendedData in ASCII String
                                    ValueUpd._Error.Text = ""
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                                End If
                            End If
                        Else
                            ' The formula path gets the scaled value as decimal text, with [A<n>]
                            ' substitution as elsewhere.
                            If DecodeByByteValues.Formula.Length > 0 AndAlso Not DecodeByByteValues.Formula.ToUpper.Contains(UCase("M0x")) Then
                                Dim DataStr1Array(0) As String
                                DataStr1Array(0) = ValueDbl.ToString
                                If DecodeByByteValues.Formula.ToUpper.Contains("[A") AndAlso Not IsNothing(DecodeByByteValues.ArrayValues) Then
                                    Dim EvalString As String = DecodeByByteValues.Formula.ToUpper
                                    Dim EqAry() As String = EvalString.Split("[")
                                    Dim Fnd, Idx As Integer
                                    For Offset As Integer = 0 To EqAry.Length - 1
                                        If EqAry(Offset).Length > 1 AndAlso EqAry(Offset).Substring(0, 1) = "A" Then
                                            Fnd = InStr(EqAry(Offset), "]")
                                            If Fnd > 0 Then
                                                Idx = Val(EqAry(Offset).Substring(1, Fnd - 2))
                                                If IsNumeric(DecodeByByteValues.ArrayValues(Idx)) Then
                                                    EvalString = EvalString.Replace("[" & EqAry(Offset).Substring(0, Fnd), DecodeByByteValues.ArrayValues(Idx))
                                                Else
                                                    EvalString = ""
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next Offset
                                    DecodeByByteValues.Formula = EvalString
                                End If

                                DataStr1 = EvaluateEquation(DecodeByByteValues.Formula, DataStr1Array)
                                If Not DataStr1.ToUpper.Contains(UCase("Error")) Then
                                    ValueDbl = Val(DataStr1)
                                    ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number    ' Return Byte Byte Array ExtendedData in ASCII String
                                    ValueUpd._Error.Text = ""
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                                Else
                                    ValueUpd._Error.Text = "DecodeByte:Intel:Formula: " & DataStr1 & " RawData: " & ValueUpd.Decoded
                                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                                    ValueUpd.Actual &= ValueUpd._Error.Text
                                End If
                            Else
                                ValueUpd.Actual = ValueDbl.ToString(DecodeByByteValues.FixDecimalPlacesScaledString)
                                ' Without a formula, the NumberD or NumberH type set by the
                                ' conversions above is kept; Number is used only when no
                                ' conversion ran.
                                If ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Unknown Then ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.Number    ' Return Byte Byte Array ExtendedData in ASCII String
                                ValueUpd._Error.Text = ""
                                ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                            End If
                        End If

                    Else
                        ' A bounds failure quotes the hex gathered before the out-of-range index.
                        ValueUpd._Error.Text = "DecodeByte:Intel: Data: " & DataStr & " RawData: " & ValueUpd.Decoded
                        ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
                        ValueUpd.Actual &= ValueUpd._Error.Text
                    End If
                Else
                    ' Nothing was read, and "ACK" is returned as success.
                    ValueUpd.Actual = "ACK"   ' Return Byte Byte Array ExtendedData in ASCII String
                    ValueUpd.Type = ClassGARVIDEX.DataTypeEnum.STRING
                    ValueUpd._Error.Text = ""
                    ValueUpd._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.None
                End If
            End If

        End If

        ' This is the only write to the ByRef Value, made after every branch has finished.
        Value = ValueUpd
        ' EncodeDecodeByType goes back to 1 so the LastByteIdx rewind at the top is skipped on the
        ' next call unless the caller sets 2 again. StartBit is reset to -1 as well.
        DecodeParameters.EncodeDecodeByType = 1 ' end of Multi Byte
        DecodeParameters.StartBit = -1


    End Function
End Module
