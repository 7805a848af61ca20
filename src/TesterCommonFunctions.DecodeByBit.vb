' Extracts one bit field from a packet's data bytes and turns it into a ValueStruct: raw hex, a
' typed value, and optionally a scaled and clamped number, a state text or a formula result.
' DecodeParameters holds a bit cursor that persists between calls, so a run of calls with negative
' StartBit values walks through a packet one field after another. A ByteOrder of "Motorola" in any
' case moves to lower byte indexes after bit 7, while any other ByteOrder moves to higher ones.
' When MultiplexorIdx is 0 or more, a selector field is read first and the signal is decoded only
' if it equals Multiplex; otherwise the caller's Value comes back unchanged. The result is written
' through Value, and the function returns True only when a bit position fell outside DataBytes.
Imports System.Text

Partial Module TesterCommonFunctions
	''' <summary>
	''' DecodeByBitValues is only read. DecodeParameters is the cursor shared with the previous and
	''' the next call and is changed on every path. Value is overwritten on every path, with the
	''' caller's own copy when a selector does not match. The return value is the flag d.
	''' </summary>
	Public Function DecodeByBit(ByVal DecodeByBitValues As DecodeByBitValuesStruct,
	 ByRef DecodeParameters As ClassGARVIDEX.EncodeDecodeParametersStruct, ByRef Value As ClassGARVIDEX.ValueStruct) _
	 As Boolean

		Dim i As Integer
		Dim TmpIdx As Integer
		' Failure flag and return value. It is set only when a byte index leaves DataBytes, and it
		' is cleared again before each later read pass, so the last pass that ran decides it.
		Dim d As Boolean
		' Mask for the current bit inside a byte, from 1 for bit 0 to 128 for bit 7; doubling past
		' 128 wraps it to 1 and moves the byte cursor.
		Dim BitMask As Integer = 1
		' Accumulates the field's bits as an unsigned number, with bit k of the field worth 2^k.
		Dim tmpUInt64 As UInt64
		' Bit offset 0 to 7 of the start bit inside its byte, used by both byte orders.
		Dim BitMappingByteOrderMotorola As Integer
		Dim tmpDbl As Double
		Dim tmpDecimal As Decimal
		' Selector value built from MultiplexLength bits starting at MultiplexStart; it is
		' compared with Multiplex before the signal is decoded.
		Dim tmpMultiplexValue As Integer
		Dim MultiplexMask As Integer
		' Weight of the next bit added to tmpUInt64: 1, 2, 4 and so on, one doubling per bit read.
		Dim BitMultiplexMask As UInt64 = 1

		' Saved start byte and bit of the signal, so that the second pass can read it again from
		' its first bit.
		Dim tmpMultiplexByteIdx As Integer
		Dim tmpMultiplexBitIdx As Integer

		Dim DescriptionFound As Boolean
		' Built up here and copied into Value only at the end, so the caller's Value stays
		' untouched until the decode finishes.
		Dim ValueTemp As ClassGARVIDEX.ValueStruct

		' Each decode starts from ValueStruct's initial state instead of from the caller's Value.
		ValueTemp.Initialize()

		' Add original Packet Data to the Value
		Dim sb As New StringBuilder(DecodeByBitValues.DataBytes.Length * 3)
		' Each byte becomes two uppercase hex digits plus a space, so bytes 0x0A and 0xFF give "0A
		' FF" after the trailing space is trimmed; three characters per byte is the exact capacity
		' this needs.
		For i = 0 To DecodeByBitValues.DataBytes.Length - 1
			sb.Append(Hex(DecodeByBitValues.DataBytes(i)).PadLeft(2, "0"c))
			sb.Append(" ")
		Next i
		ValueTemp.PacketDecoded = sb.ToString.Trim

		' check if DecodeParameters.ByteIdx for a if it is repeated
		If DecodeParameters.EncodeDecodeByType = ClassGARVIDEX.EncodeDecodeByTypes.ByField _
		 AndAlso DecodeParameters.LastByteIdx <> -1 Then

			' A ByField call that finds LastByteIdx set only clears it here. ByteIdx is left
			' alone, and the start-bit rules below decide the position.
			DecodeParameters.LastByteIdx = -1	' We have already using the last Byte

		ElseIf DecodeParameters.EncodeDecodeByType = ClassGARVIDEX.EncodeDecodeByTypes.ByPosition Then

			' ByPosition moves the cursor one byte on before decoding. The end of the function
			' always sets the type back to ByField, so this step happens only on the first call
			' after a caller selects ByPosition.
			DecodeParameters.ByteIdx += 1

		End If

		' Only "Motorola" in any letter case takes this branch, and every other ByteOrder falls to
		' the Else branch. ByteOrder must not be Nothing, since ToUpper is called on it. In this
		' branch a field runs from its start bit upward inside a byte and then into the next lower
		' byte.
		If DecodeByBitValues.ByteOrder.ToUpper = UCase("Motorola") Then

			' Check if we have a Multiplex the set the MultiplexValue
			If DecodeByBitValues.MultiplexorIdx >= 0 Then

				' The selector is read LSB first from bit 0 of byte MultiplexStart, because
				' BitMask still holds its initial 1. Each set bit adds the current weight, so a
				' 4-bit selector over a byte of 0x05 gives 5.
				tmpMultiplexValue = 0
				MultiplexMask = 1
				tmpMultiplexByteIdx = DecodeByBitValues.MultiplexStart

				' MultiplexStart must index an existing byte, because the first read is not
				' range-checked. Later bytes are checked only when the cursor leaves the array
				' with selector bits still to read.
				For TmpIdx = 0 To DecodeByBitValues.MultiplexLength - 1

					If (DecodeByBitValues.DataBytes(tmpMultiplexByteIdx) And BitMask) = BitMask Then _
					 tmpMultiplexValue += MultiplexMask

					' Until the weight reaches half of UInt64.MaxValue, both the weight and the
					' bit mask double. The Else branch moves the bit position one last time and
					' ends the loop.
					If MultiplexMask < UInt64.MaxValue / 2 Then
						MultiplexMask *= 2
						BitMask *= 2
						' After bit 7 the mask wraps to bit 0 of the next lower byte, the Motorola
						' direction. LastByteIdx keeps the byte just finished.
						If BitMask > 128 Then
							BitMask = 1
							DecodeParameters.LastByteIdx = tmpMultiplexByteIdx
							tmpMultiplexByteIdx -= 1
							' Dropping below byte 0 is a failure only when more selector bits
							' remain. A selector that ends exactly on byte 0 is fine.
							If tmpMultiplexByteIdx < 0 AndAlso TmpIdx < DecodeByBitValues.MultiplexLength - 1 Then
								d = True
								Exit For
							End If
						End If
					Else
						BitMask *= 2
						If BitMask > 128 Then
							BitMask = 1
							DecodeParameters.LastByteIdx = tmpMultiplexByteIdx
							tmpMultiplexByteIdx -= 1
							If tmpMultiplexByteIdx < 0 AndAlso TmpIdx < DecodeByBitValues.MultiplexLength - 1 Then
								d = True
							End If
						End If
						Exit For
					End If
				Next TmpIdx

				' When the selector ran out of bytes, the whole decode is skipped. ValueTemp then
				' carries only PacketDecoded, with no error text, and d is returned as True.
				If Not d Then

					'----------------------------------------------------------------------------------
					' Now Decode the Value
					'----------------------------------------------------------------------------------

					If DecodeByBitValues.StartBit > -1 Then
						' A StartBit of 0 or more is absolute: the byte is StartBit \ 8 and the
						' bit is StartBit mod 8, so 19 gives byte 2, bit 3. The cursor is pinned
						' to that bit, so each call gives the same position.
						DecodeParameters.StartBit = -1	' So we get the same result everytime

						DecodeParameters.ByteIdx = DecodeByBitValues.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeByBitValues.StartBit - DecodeParameters.ByteIdx * 8
						DecodeParameters.StartBit = DecodeByBitValues.StartBit ' So that StartBit stays constant
					ElseIf DecodeParameters.StartBit < 0 Then
						If DecodeParameters.ByteIdx < 0 Then DecodeParameters.ByteIdx = 0

						' A negative StartBit is relative. With no cursor yet (StartBit below 0),
						' the field starts |StartBit| − 1 bits into the cursor byte. ByteIdx 1 and
						' StartBit −3 give absolute bit 10, which is byte 1, bit 2.
						DecodeParameters.StartBit = (DecodeParameters.ByteIdx * 8) + (Math.Abs(DecodeByBitValues.StartBit) - 1)
						If DecodeParameters.StartBit < 0 Then DecodeParameters.StartBit = 0
						DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
					Else
						' With a cursor already set, the absolute bit moves on by |StartBit|. From
						' bit 10, a StartBit of −4 lands on bit 14, which is byte 1, bit 6. This
						' stored value is what chains fields from one call to the next.
						DecodeParameters.StartBit += Math.Abs(DecodeByBitValues.StartBit)
						DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
					End If

					' Saves the signal's starting byte and bit position. tmpMultiplexBitIdx
					' holds the position 0–7, so the mask is rebuilt by doubling after the
					' restore.
					tmpMultiplexByteIdx = DecodeParameters.ByteIdx
					tmpMultiplexBitIdx = BitMappingByteOrderMotorola

					BitMask = 1

					' The mask is built as 2^bit by repeated doubling, so bit 3 gives 8 and bit 0
					' leaves it at 1.
					For TmpIdx = 0 To BitMappingByteOrderMotorola - 1
						BitMask *= 2
					Next TmpIdx

					' The field's start byte and bit are recorded only while BitIdx still holds
					' −1. The recorded position is the signal's start, not the selector's.
					If ValueTemp.BitIdx = -1 Then
						ValueTemp.ByteIdx = DecodeParameters.ByteIdx
						ValueTemp.BitIdx = BitMappingByteOrderMotorola
					End If

					' Now go through the Byte
					tmpUInt64 = 0 ' Used to Added up all the data
					' The first pass reads MultiplexLength bits, not Length, from the signal start
					' toward lower bytes. Its total is put into Decoded only until the second pass
					' overwrites it, and its d decides whether the second pass runs.
					BitMultiplexMask = 1

					d = False

					For TmpIdx = 0 To DecodeByBitValues.MultiplexLength - 1

						' This read has no range check, so the signal's start byte must lie within
						' DataBytes.
						If (DecodeByBitValues.DataBytes(DecodeParameters.ByteIdx) And BitMask) = BitMask Then tmpUInt64 += BitMultiplexMask

						' When the weight has reached 2^63, the 64th bit has just been added. The
						' Else branch then ends the loop, so no more than 64 bits are summed.
						If BitMultiplexMask < UInt64.MaxValue / 2 Then
							BitMultiplexMask *= 2UL
							BitMask *= 2
							If BitMask > 128 Then
								BitMask = 1
								DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
								DecodeParameters.ByteIdx -= 1
								' Leaving byte 0 with bits still to read marks the pass as failed
								' and stops it at once.
								If DecodeParameters.ByteIdx < 0 AndAlso TmpIdx < DecodeByBitValues.MultiplexLength - 1 Then
									d = True
									Exit For
								End If
							End If
						Else
							BitMask *= 2
							If BitMask > 128 Then
								BitMask = 1
								DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
								DecodeParameters.ByteIdx -= 1
								If DecodeParameters.ByteIdx < 0 AndAlso TmpIdx < DecodeByBitValues.MultiplexLength - 1 Then
									d = True
								End If
							End If
							Exit For
						End If
					Next TmpIdx

					If Not d Then
						' Check to see if the Multiplexor matchs or if it is not set
						If tmpMultiplexValue = DecodeByBitValues.Multiplex Then
							' The first pass's hex is kept in Decoded; it stays there if the
							' second pass fails.
							ValueTemp.Decoded = Hex(tmpUInt64)

							'----------------------------------------------------------------------------------
							' Now rest all to the start of the Multiplex Decode
							'----------------------------------------------------------------------------------
							DecodeParameters.ByteIdx = tmpMultiplexByteIdx
							' Both passes start from the same byte and bit, so the second pass
							' reads the signal from its first bit again, this time Length bits
							' long.
							BitMappingByteOrderMotorola = tmpMultiplexBitIdx

							BitMask = 1

							For TmpIdx = 0 To BitMappingByteOrderMotorola - 1
								BitMask *= 2
							Next TmpIdx

							' Now go through the Byte
							tmpUInt64 = 0 ' Used to Added up all the data
							BitMultiplexMask = 1

							d = False
							' Every byte index is checked before it is read, and leaving DataBytes
							' in either direction sets d and stops the pass.
							For TmpIdx = 0 To DecodeByBitValues.Length - 1

								' This multiplexed path bounds ByteIdx to 0..7, an eight-byte
								' frame, rather than to DataBytes.Length.
								If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByBitValues.DataBytes.Length Then
									d = True
									Exit For
								End If

								' The second pass keeps the weighting rule of the first pass and
								' again moves to the next lower byte after bit 7.
								If (DecodeByBitValues.DataBytes(DecodeParameters.ByteIdx) And BitMask) = BitMask Then tmpUInt64 += BitMultiplexMask

								' The same 64-bit cap as in the first pass: at weight 2^63 the
								' Else branch takes the bit and ends the loop.
								If BitMultiplexMask < UInt64.MaxValue / 2 Then
									BitMultiplexMask *= 2UL
									BitMask *= 2
									If BitMask > 128 Then
										BitMask = 1
										DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
										DecodeParameters.ByteIdx -= 1
									End If
								Else
									BitMask *= 2
									If BitMask > 128 Then
										BitMask = 1
										DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
										DecodeParameters.ByteIdx -= 1
									End If
									Exit For
								End If
							Next TmpIdx


							If Not d Then
								' On success, Decoded holds the raw hex and Actual its unsigned
								' decimal text with Type UINT64H. ValueType then picks any
								' reinterpretation of these.
								ValueTemp.Decoded = Hex(tmpUInt64)
								ValueTemp.Actual = tmpUInt64.ToString
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.UINT64H

								If DecodeByBitValues.ValueType = 28 Then
									' ValueType 28 hands the raw bits to ConvertHex32ToFloat as
									' hex text. This path skips the factor, offset and clamp step
									' below.
									tmpDbl = ConvertHex32ToFloat(Hex(tmpUInt64))
									ValueTemp.Actual = tmpDbl.ToString
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
								Else
									If DecodeByBitValues.ValueType = 14 Then	' INT64
										' The signed types are converted from hex text with Val
										' and then CLng, CInt or CShort; the result goes through a
										' Double before it becomes text.
										tmpDbl = CLng(Val("&H" & Hex(tmpUInt64)))
										ValueTemp.Actual = tmpDbl.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									ElseIf DecodeByBitValues.ValueType = 15 Then	' INT32
										tmpDbl = CInt(Val("&H" & Hex(tmpUInt64)))
										ValueTemp.Actual = tmpDbl.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									ElseIf DecodeByBitValues.ValueType = 16 Then	' INT16
										tmpDbl = CShort(Val("&H" & Hex(tmpUInt64)))
										ValueTemp.Actual = tmpDbl.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									ElseIf DecodeByBitValues.ValueType = 17 Then	' INT8
										' If Signed then calculate the negative vaule from the original value
										If tmpUInt64 >= 128 Then
											tmpDecimal = tmpUInt64 - 256
											ValueTemp.Actual = tmpDecimal.ToString
											ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
										End If
									ElseIf DecodeByBitValues.ValueType = 96 Then	' ENUM
										tmpDbl = CLng(Val("&H" & Hex(tmpUInt64)))
										ValueTemp.Actual = tmpDbl.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									ElseIf DecodeByBitValues.ValueType = 5 Then	' String
										' String type shows the raw value as "0x" plus hex, so 31
										' becomes "0x1F".
										ValueTemp.Actual = "0x" & Hex(tmpUInt64)
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Str
									End If

									' Change the value using the factor and offset
									If (DecodeByBitValues.Factor <> 1 OrElse DecodeByBitValues.Offset <> 0) Then

										' Physical value = raw × Factor + Offset: raw 200 with
										' Factor 0.5 and Offset −40 gives 60. Min and Max clamp
										' the result only when scaling applies, and the clamped
										' bound's text replaces Actual.
										tmpDbl = (Val(ValueTemp.Actual) * DecodeByBitValues.Factor) + DecodeByBitValues.Offset
										ValueTemp.Actual = tmpDbl.ToString

										' Check to see if the Value is between the Min and Max values
										If Val(ValueTemp.Actual) < DecodeByBitValues.Min Then
											ValueTemp.Actual = DecodeByBitValues.Min.ToString()
										ElseIf Val(ValueTemp.Actual) > DecodeByBitValues.Max Then
											ValueTemp.Actual = DecodeByBitValues.Max.ToString()
										End If

										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
									End If
								End If

								' Now check and see if the Value is a State
								If Not IsNothing(DecodeByBitValues.ValueDescriptions) Then

									' With a description list, the number becomes a state text and
									' Type becomes Bool, whatever the field width.
									' ValueDescriptions must hold at least one entry, because
									' entry 0 is read.
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Bool

									' If the first entry contains "=", each entry is read as
									' key=text and searched by key. Otherwise the number itself is
									' used as the array index.
									If DecodeByBitValues.ValueDescriptions(0).Contains("=") Then
										DescriptionFound = False
										For i = 0 To DecodeByBitValues.ValueDescriptions.Length - 1
											Dim tmp() As String = DecodeByBitValues.ValueDescriptions(i).Split("="c)
											' The key before "=" is parsed by Val32 after "0x" is
											' turned into "&H", so "0x1F=Fault" matches 31. The
											' whole entry, key included, becomes Actual.
											If Val(ValueTemp.Actual) = CInt(Val32(tmp(0).ToUpper.Replace("0X", "&H"))) Then
												' Invert swaps only the first two entries: a match
												' on entry 0 returns entry 1, and a match on entry 1
												' returns entry 0. Matches on entry 2 and later are
												' returned as they are.
												If Not DecodeByBitValues.Invert OrElse i > 1 Then
													ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(i)
												ElseIf i = 0 Then
													ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(1)
												Else
													ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(0)
												End If
												DescriptionFound = True
												Exit For
											End If
										Next i
										If Not DescriptionFound Then
											' No key matched. Actual and the error text both
											' report the value read and the number of entries.
											ValueTemp.Actual = "Error: State Not Found: Read: " & ValueTemp.Actual _
											 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
											ValueTemp._Error.Text = "DecodeByBit:Motorola.Multiplex.Stage2: State Not Found: Read: " & ValueTemp.Actual _
											 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
											ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
										End If
									ElseIf Val(ValueTemp.Actual) < 0 OrElse Val(ValueTemp.Actual) > DecodeByBitValues.ValueDescriptions.Length - 1 Then
										' Index mode: a value below 0 or past the last entry is
										' reported as a decode error and is never used to index
										' the array.
										ValueTemp.Actual = "Error: StateIdx exceeds ArrayLength: Read: " & ValueTemp.Actual _
										 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
										ValueTemp._Error.Text = "DecodeByBit:Motorola.Multiplex.Stage2: StateIdx exceeds ArrayLength: Read: " _
										 & ValueTemp.Actual & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
										ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
									ElseIf DecodeByBitValues.Invert AndAlso CInt(Val32(ValueTemp.Actual)) <= 1 Then
										' Index mode with Invert maps 0 to entry 1 and 1 to entry
										' 0, so {"Off","On"} shows "On" for 0. Values of 2 and
										' more fall through to the direct lookup.
										If CInt(Val32(ValueTemp.Actual)) = 0 Then
											ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(1)
										Else
											ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(0)
										End If
									Else
										' Direct lookup: with {"Off","On","Fault"}, a value of 2
										' gives "Fault".
										ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(CInt(Val32(ValueTemp.Actual)))
									End If
								Else
									' Add the Formula to the Actual value if field
									If DecodeByBitValues.Formula.Length > 0 _
									AndAlso Not DecodeByBitValues.Formula.ToUpper.Contains(UCase("M0x")) Then
										' With no state texts, a non-empty Formula that does not
										' contain "M0x" in any case is evaluated, with Actual
										' passed as the single variable value. Formula must not be
										' Nothing, since its Length is read.
										Dim VarValues(0) As String
										VarValues(0) = ValueTemp.Actual
										Dim NewActual As String = EvaluateEquation(DecodeByBitValues.Formula, VarValues)
										' Result text containing "ERROR" in any case is stored as
										' it stands. Any other result is parsed, negated when
										' Invert is set, and formatted with
										' FixDecimalPlacesScaledString.
										If Not NewActual.ToUpper.Contains(UCase("Error")) Then
											If Not DecodeByBitValues.Invert Then
												tmpDbl = Val(NewActual)
												ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
											Else
												tmpDbl = -Val(NewActual)
												ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
											End If
										Else
											ValueTemp.Actual = NewActual
										End If
									ElseIf ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl Then
										' Without a formula, only Dbl values (float or scaled) are
										' negated for Invert and reformatted. Integer and hex
										' texts are left as they are.
										If Not DecodeByBitValues.Invert Then
											tmpDbl = Val(ValueTemp.Actual)
											ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
										Else
											tmpDbl = -Val(ValueTemp.Actual)
											ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
										End If
									End If
									' On this path Type always ends as Dbl, even when Actual holds
									' formula error text or an unscaled integer.
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
								End If
							Else
								' The second pass left DataBytes. Only the error is recorded here,
								' and Decoded still shows the first pass's hex.
								ValueTemp._Error.Text = "DecodeByBit:Motorola.Multiplex.Stage2"
								ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
							End If
						Else
							' Set the Value to the Original value so it returns an ACK ie no data has been read
							ValueTemp = Value
						End If
					Else
						' The first pass over the signal ran below byte 0, so the selector was
						' never compared.
						ValueTemp._Error.Text = "DecodeByBit:Motorola.Multiplex.Stage1"
						ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
					End If
				End If
			Else	' No Multiplexor
				' The same three start-bit rules as in the multiplexed path apply: absolute, first
				' relative field, or relative field that continues from the last one.
				If DecodeByBitValues.StartBit > -1 Then
					DecodeParameters.StartBit = -1	' So we get the same result everytime

					DecodeParameters.ByteIdx = DecodeByBitValues.StartBit \ 8
					BitMappingByteOrderMotorola = DecodeByBitValues.StartBit - DecodeParameters.ByteIdx * 8
					DecodeParameters.StartBit = DecodeByBitValues.StartBit ' So that StartBit stays constant
				ElseIf DecodeParameters.StartBit < 0 Then
					If DecodeParameters.ByteIdx < 0 Then DecodeParameters.ByteIdx = 0

					DecodeParameters.StartBit = (DecodeParameters.ByteIdx * 8) + (Math.Abs(DecodeByBitValues.StartBit) - 1)
					If DecodeParameters.StartBit < 0 Then DecodeParameters.StartBit = 0
					DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
					BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
				Else
					DecodeParameters.StartBit += Math.Abs(DecodeByBitValues.StartBit)
					DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
					BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
				End If

				' Now go through the Byte
				BitMask = 1
				' Turns the bit offset into a single-bit mask, so offset 5 gives 32.
				For TmpIdx = 0 To BitMappingByteOrderMotorola - 1
					BitMask *= 2
				Next TmpIdx

				' The start position is recorded only while BitIdx still holds −1.
				If ValueTemp.BitIdx = -1 Then
					ValueTemp.ByteIdx = DecodeParameters.ByteIdx
					ValueTemp.BitIdx = BitMappingByteOrderMotorola
				End If

				' A Length of 0 reads no bits and reports "ACK" with Type ACK.
				If DecodeByBitValues.Length > 0 Then

					' Now go through the Byte
					tmpUInt64 = 0 ' Used to Added up all the data
					BitMultiplexMask = 1

					d = False

					' Bits are read from the start bit upward inside a byte and then on into the
					' next lower byte, and the index is checked before each read.
					For TmpIdx = 0 To DecodeByBitValues.Length - 1

						If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByBitValues.DataBytes.Length Then
							d = True
							Exit For
						End If

						' Example: start byte 3, bit 0, Length 12, with byte 3 = 0x34 and the low
						' nibble of byte 2 = 0x2. Bits 0–7 come from byte 3 and bits 8–11 from
						' byte 2, which gives 0x234 = 564.
						If (DecodeByBitValues.DataBytes(DecodeParameters.ByteIdx) And BitMask) = BitMask Then tmpUInt64 += BitMultiplexMask

						' At weight 2^63 the 64th bit has been added, and the Else branch steps
						' once more and leaves the loop.
						If BitMultiplexMask < UInt64.MaxValue / 2 Then
							BitMultiplexMask *= 2UL
							BitMask *= 2
							If BitMask > 128 Then
								BitMask = 1
								DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
								DecodeParameters.ByteIdx -= 1
							End If
						Else
							BitMask *= 2
							If BitMask > 128 Then
								BitMask = 1
								DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
								DecodeParameters.ByteIdx -= 1
							End If
							Exit For
						End If
					Next TmpIdx

					If Not d Then
						' The conversions are the same as in the multiplexed path: raw hex,
						' unsigned decimal, and then a ValueType-specific reinterpretation.
						ValueTemp.Decoded = Hex(tmpUInt64)
						ValueTemp.Actual = tmpUInt64.ToString
						ValueTemp.Type = ClassGARVIDEX.ValueTypes.UINT64H

						If DecodeByBitValues.ValueType = 28 Then
							' The float reinterpretation bypasses scaling and clamping here as
							' well.
							tmpDbl = ConvertHex32ToFloat(Hex(tmpUInt64))
							ValueTemp.Actual = tmpDbl.ToString
							ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
						Else
							If DecodeByBitValues.ValueType = 14 Then	' INT64
								tmpDbl = CLng(Val("&H" & Hex(tmpUInt64)))
								ValueTemp.Actual = tmpDbl.ToString
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
							ElseIf DecodeByBitValues.ValueType = 15 Then	' INT32
								tmpDbl = CInt(Val("&H" & Hex(tmpUInt64)))
								ValueTemp.Actual = tmpDbl.ToString
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
							ElseIf DecodeByBitValues.ValueType = 16 Then	' INT16
								tmpDbl = CShort(Val("&H" & Hex(tmpUInt64)))
								ValueTemp.Actual = tmpDbl.ToString
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
							ElseIf DecodeByBitValues.ValueType = 17 Then	' INT8
								' If Signed then calculate the negative vaule from the original value
								If tmpUInt64 >= 128 Then
									' Same two's-complement fold as above: 255 becomes −1, and 127
									' stays as the unsigned text.
									tmpDecimal = tmpUInt64 - 256
									ValueTemp.Actual = tmpDecimal.ToString
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
								End If
							ElseIf DecodeByBitValues.ValueType = 96 Then	' ENUM
								tmpDbl = CLng(Val("&H" & Hex(tmpUInt64)))
								ValueTemp.Actual = tmpDbl.ToString
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
							ElseIf DecodeByBitValues.ValueType = 5 Then	' String
								ValueTemp.Actual = "0x" & Hex(tmpUInt64)
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Str
							End If

							' Change the value using the factor and offset
							If (DecodeByBitValues.Factor <> 1 OrElse DecodeByBitValues.Offset <> 0) Then

								' Example: raw 1000 with Factor 0.1 and Offset 0 gives 100, which
								' is then held within Min and Max.
								tmpDbl = (Val(ValueTemp.Actual) * DecodeByBitValues.Factor) + DecodeByBitValues.Offset
								ValueTemp.Actual = tmpDbl.ToString

								' Check to see if the Value is between the Min and Max values
								If Val(ValueTemp.Actual) < DecodeByBitValues.Min Then
									ValueTemp.Actual = DecodeByBitValues.Min.ToString()
								ElseIf Val(ValueTemp.Actual) > DecodeByBitValues.Max Then
									ValueTemp.Actual = DecodeByBitValues.Max.ToString()
								End If

								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
							End If
						End If

						' Now check and see if the Value is a State
						If Not IsNothing(DecodeByBitValues.ValueDescriptions) Then

							' A state lookup overrides any numeric type set above.
							ValueTemp.Type = ClassGARVIDEX.ValueTypes.Bool

							If DecodeByBitValues.ValueDescriptions(0).Contains("=") Then
								DescriptionFound = False
								For i = 0 To DecodeByBitValues.ValueDescriptions.Length - 1
									Dim tmp() As String = DecodeByBitValues.ValueDescriptions(i).Split("="c)
									' Keys may be decimal or "0x" hex. The comparison uses Val of
									' Actual, so scaled or signed text is matched by its numeric
									' value.
									If Val(ValueTemp.Actual) = CInt(Val32(tmp(0).ToUpper.Replace("0X", "&H"))) Then
										If Not DecodeByBitValues.Invert OrElse i > 1 Then
											ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(i)
										ElseIf i = 0 Then
											ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(1)
										Else
											ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(0)
										End If
										DescriptionFound = True
										Exit For
									End If
								Next i
								If Not DescriptionFound Then
									ValueTemp.Actual = "Error: State Not Found: Read: " & ValueTemp.Actual _
									 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
									ValueTemp._Error.Text = "DecodeByBit:Motorola: State Not Found: Read: " & ValueTemp.Actual _
									  & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
									ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
								End If
							ElseIf Val(ValueTemp.Actual) < 0 OrElse Val(ValueTemp.Actual) > DecodeByBitValues.ValueDescriptions.Length - 1 Then
								' An index outside the list is reported, and the lookup is not
								' attempted.
								ValueTemp.Actual = "Error: StateIdx exceeds ArrayLength: Read: " & ValueTemp.Actual _
								 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
								ValueTemp._Error.Text = "DecodeByBit:Motorola: StateIdx exceeds ArrayLength: Read: " _
								 & ValueTemp.Actual & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
								ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
							ElseIf DecodeByBitValues.Invert AndAlso CInt(Val32(ValueTemp.Actual)) <= 1 Then
								If CInt(Val32(ValueTemp.Actual)) = 0 Then
									' An inverted two-state field shows entry 1 for 0 and entry 0
									' for 1.
									ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(1)
								Else
									ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(0)
								End If
							Else
								ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(CInt(Val32(ValueTemp.Actual)))
							End If
						Else
							' Add the Formula to the Actual value if field
							If DecodeByBitValues.Formula.Length > 0 _
							AndAlso Not DecodeByBitValues.Formula.ToUpper.Contains(UCase("M0x")) Then
								' The formula gets Actual as its only variable value. Unlike the
								' multiplexed branch, Type is not set to Dbl afterwards on this
								' path.
								Dim VarValues(0) As String
								VarValues(0) = ValueTemp.Actual
								Dim NewActual As String = EvaluateEquation(DecodeByBitValues.Formula, VarValues)
								' Error text from the evaluator is passed through unformatted.
								If Not NewActual.ToUpper.Contains(UCase("Error")) Then
									If Not DecodeByBitValues.Invert Then
										tmpDbl = Val(NewActual)
										ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
									Else
										tmpDbl = -Val(NewActual)
										ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
									End If
								Else
									ValueTemp.Actual = NewActual
								End If
							ElseIf ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl Then
								' Without a formula, only Dbl results are reformatted and, for
								' Invert, negated.
								If Not DecodeByBitValues.Invert Then
									tmpDbl = Val(ValueTemp.Actual)
									ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
								Else
									tmpDbl = -Val(ValueTemp.Actual)
									ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
								End If
							End If
						End If
					Else
						' A byte index left DataBytes during the read.
						ValueTemp._Error.Text = "DecodeByBit:Motorola"
						ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
					End If
				Else	' = 0
					' A zero-length field only acknowledges and reads no bits.
					ValueTemp.Actual = "ACK"
					ValueTemp.Type = ClassGARVIDEX.ValueTypes.ACK
				End If
			End If
		Else

			' Check if we have a Multiplex the set the MultiplexValue
			If DecodeByBitValues.MultiplexorIdx >= 0 Then

				' In the Intel layout the selector is read LSB first from bit 0 of MultiplexStart
				' and continues into the next higher byte after bit 7.
				tmpMultiplexValue = 0
				MultiplexMask = 1
				tmpMultiplexByteIdx = DecodeByBitValues.MultiplexStart

				For TmpIdx = 0 To DecodeByBitValues.MultiplexLength - 1

					If (DecodeByBitValues.DataBytes(tmpMultiplexByteIdx) And BitMask) = BitMask Then _
					tmpMultiplexValue += MultiplexMask

					If MultiplexMask < UInt64.MaxValue / 2 Then
						MultiplexMask *= 2
						BitMask *= 2
						If BitMask > 128 Then
							BitMask = 1
							tmpMultiplexByteIdx += 1
							' Passing the last byte with selector bits still to read sets d and
							' stops the loop.
							If tmpMultiplexByteIdx >= DecodeByBitValues.DataBytes.Length AndAlso TmpIdx < DecodeByBitValues.MultiplexLength - 1 Then
								d = True
								Exit For
							End If
						End If
					Else
						BitMask *= 2
						If BitMask > 128 Then
							BitMask = 1
							tmpMultiplexByteIdx += 1
							If tmpMultiplexByteIdx >= DecodeByBitValues.DataBytes.Length AndAlso TmpIdx < DecodeByBitValues.MultiplexLength - 1 Then
								d = True
							End If
						End If
						Exit For
					End If
				Next TmpIdx

				'----------------------------------------------------------------------------------
				' Now Decode the Value
				'----------------------------------------------------------------------------------

				If DecodeByBitValues.StartBit > -1 Then
					' The start-bit rules here match the Motorola paths; only the direction of
					' byte movement differs.
					DecodeParameters.StartBit = -1	' So that we get the same result everytime
					DecodeParameters.ByteIdx = DecodeByBitValues.StartBit \ 8
					BitMappingByteOrderMotorola = DecodeByBitValues.StartBit - DecodeParameters.ByteIdx * 8
					DecodeParameters.StartBit = DecodeByBitValues.StartBit ' So that StartBit stays constant
				ElseIf DecodeParameters.StartBit < 0 Then
					If DecodeParameters.ByteIdx < 0 Then DecodeParameters.ByteIdx = 0

					DecodeParameters.StartBit = (DecodeParameters.ByteIdx * 8) + (Math.Abs(DecodeByBitValues.StartBit) - 1)
					If DecodeParameters.StartBit < 0 Then DecodeParameters.StartBit = 0
					DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
					BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
				Else
					DecodeParameters.StartBit += Math.Abs(DecodeByBitValues.StartBit)
					DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
					BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
				End If

				' Saves the signal's start byte and bit so the second pass can begin again from
				' the same point.
				tmpMultiplexByteIdx = DecodeParameters.ByteIdx
				tmpMultiplexBitIdx = BitMappingByteOrderMotorola

				BitMask = 1

				For TmpIdx = 0 To BitMappingByteOrderMotorola - 1
					BitMask *= 2
				Next TmpIdx

				' The signal start is recorded only while BitIdx still holds −1.
				If ValueTemp.BitIdx = -1 Then
					ValueTemp.ByteIdx = DecodeParameters.ByteIdx
					ValueTemp.BitIdx = BitMappingByteOrderMotorola
				End If

				' Now go through the Byte
				tmpUInt64 = 0 ' Used to Added up all the data
				BitMultiplexMask = 1

				d = False

				' The first pass reads MultiplexLength bits upward from the signal start, and it
				' does not update LastByteIdx. Its d decides whether the selector is compared at
				' all.
				For TmpIdx = 0 To DecodeByBitValues.MultiplexLength - 1

					If (DecodeByBitValues.DataBytes(DecodeParameters.ByteIdx) And BitMask) = BitMask Then _
					tmpUInt64 += BitMultiplexMask

					If BitMultiplexMask < UInt64.MaxValue / 2 Then
						BitMultiplexMask *= 2UL
						BitMask *= 2
						If BitMask > 128 Then
							BitMask = 1
							DecodeParameters.ByteIdx += 1
							' Moving past the last byte with bits still pending marks the pass as
							' failed.
							If DecodeParameters.ByteIdx >= DecodeByBitValues.DataBytes.Length AndAlso TmpIdx < DecodeByBitValues.MultiplexLength - 1 Then
								d = True
								Exit For
							End If
						End If
					Else
						BitMask *= 2
						If BitMask > 128 Then
							BitMask = 1
							DecodeParameters.ByteIdx += 1
							If DecodeParameters.ByteIdx >= DecodeByBitValues.DataBytes.Length AndAlso TmpIdx < DecodeByBitValues.MultiplexLength - 1 Then
								d = True
							End If
						End If
						Exit For
					End If
				Next TmpIdx

				If Not d Then
					' Check to see if the Multiplexor matchs or if it is not set
					If tmpMultiplexValue = DecodeByBitValues.Multiplex Then
						' The first pass's hex stays in Decoded unless the second pass succeeds.
						ValueTemp.Decoded = Hex(tmpUInt64)

						'----------------------------------------------------------------------------------
						' Now rest all to the start of the Multiplex Decode
						'----------------------------------------------------------------------------------
						DecodeParameters.ByteIdx = tmpMultiplexByteIdx
						' Rewinds to the signal's first bit for the second pass.
						BitMappingByteOrderMotorola = tmpMultiplexBitIdx

						BitMask = 1

						For TmpIdx = 0 To BitMappingByteOrderMotorola - 1
							BitMask *= 2
						Next TmpIdx

						' With a Length of 0 this branch sets neither Actual nor ACK; only the
						' preliminary Decoded is kept.
						If DecodeByBitValues.Length > 0 Then


							' Now go through the Byte
							tmpUInt64 = 0 ' Used to Added up all the data
							BitMultiplexMask = 1

							d = False

							' Reads Length bits toward higher bytes, and each index is checked
							' against DataBytes before it is used.
							For TmpIdx = 0 To DecodeByBitValues.Length - 1

								' Bounded by the frame length, DataBytes.Length.
								If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByBitValues.DataBytes.Length Then
									d = True
									Exit For
								End If

								' Example: start byte 1, bit 4, Length 8, with byte 1 = 0xA0 and
								' byte 2 = 0x0B. The high nibble of byte 1 supplies bits 0–3 and
								' the low nibble of byte 2 supplies bits 4–7, which gives 0xBA =
								' 186.
								If (DecodeByBitValues.DataBytes(DecodeParameters.ByteIdx) And BitMask) = BitMask Then tmpUInt64 += BitMultiplexMask

								' The 64-bit cap is the same as in the other read loops.
								If BitMultiplexMask < UInt64.MaxValue / 2 Then
									BitMultiplexMask *= 2UL
									BitMask *= 2
									If BitMask > 128 Then
										BitMask = 1
										DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
										DecodeParameters.ByteIdx += 1
									End If
								Else
									BitMask *= 2
									If BitMask > 128 Then
										BitMask = 1
										DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
										DecodeParameters.ByteIdx += 1
									End If
									Exit For
								End If
							Next TmpIdx

							If Not d Then
								' On success the raw and unsigned forms are stored before
								' ValueType reinterprets them. This path has no case for ValueType
								' 5.
								ValueTemp.Decoded = Hex(tmpUInt64)
								ValueTemp.Actual = tmpUInt64.ToString
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.UINT64H

								If DecodeByBitValues.ValueType = 28 Then
									' The float path skips scaling and clamping.
									tmpDbl = ConvertHex32ToFloat(Hex(tmpUInt64))
									ValueTemp.Actual = tmpDbl.ToString
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
								Else
									If DecodeByBitValues.ValueType = 14 Then	' INT64
										tmpDbl = CLng(Val("&H" & Hex(tmpUInt64)))
										ValueTemp.Actual = tmpDbl.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									ElseIf DecodeByBitValues.ValueType = 15 Then	' INT32
										tmpDbl = CInt(Val("&H" & Hex(tmpUInt64)))
										ValueTemp.Actual = tmpDbl.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									ElseIf DecodeByBitValues.ValueType = 16 Then	' INT16
										tmpDbl = CShort(Val("&H" & Hex(tmpUInt64)))
										ValueTemp.Actual = tmpDbl.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									ElseIf DecodeByBitValues.ValueType = 17 Then	' INT8
										' If Signed then calculate the negative vaule from the original value
										If tmpUInt64 >= 128 Then
											' INT8 fold: 128 becomes −128 through Decimal
											' arithmetic.
											tmpDecimal = tmpUInt64 - 256
											ValueTemp.Actual = tmpDecimal.ToString
											ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
										End If
									ElseIf DecodeByBitValues.ValueType = 96 Then	' ENUM
										tmpDbl = CLng(Val("&H" & Hex(tmpUInt64)))
										ValueTemp.Actual = tmpDbl.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									End If

									' Change the value using the factor and offset
									If (DecodeByBitValues.Factor <> 1 OrElse DecodeByBitValues.Offset <> 0) Then

										' Scaling happens only when Factor is not 1 or Offset is
										' not 0, and clamping only follows scaling.
										tmpDbl = (Val(ValueTemp.Actual) * DecodeByBitValues.Factor) + DecodeByBitValues.Offset
										ValueTemp.Actual = tmpDbl.ToString

										' Check to see if the Value is between the Min and Max values
										If Val(ValueTemp.Actual) < DecodeByBitValues.Min Then
											ValueTemp.Actual = DecodeByBitValues.Min.ToString()
										ElseIf Val(ValueTemp.Actual) > DecodeByBitValues.Max Then
											ValueTemp.Actual = DecodeByBitValues.Max.ToString()
										End If

										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
									End If
								End If

								' Now check and see if the Value is a State
								If Not IsNothing(DecodeByBitValues.ValueDescriptions) Then

									' A state lookup replaces the numeric result with a
									' description entry.
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Bool

									If DecodeByBitValues.ValueDescriptions(0).Contains("=") Then
										DescriptionFound = False
										For i = 0 To DecodeByBitValues.ValueDescriptions.Length - 1
											Dim tmp() As String = DecodeByBitValues.ValueDescriptions(i).Split("="c)
											' Keys are matched numerically, and "0x" keys are read
											' as hex.
											If Val(ValueTemp.Actual) = CInt(Val32(tmp(0).ToUpper.Replace("0X", "&H"))) Then
												' With Invert, matches on entries 0 and 1 swap
												' texts, and later entries are returned unchanged.
												If Not DecodeByBitValues.Invert OrElse i > 1 Then
													ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(i)
												ElseIf i = 0 Then
													ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(1)
												Else
													ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(0)
												End If
												DescriptionFound = True
												Exit For
											End If
										Next i
										If Not DescriptionFound Then
											ValueTemp.Actual = "Error: State Not Found: Read: " & ValueTemp.Actual _
											 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
											ValueTemp._Error.Text = "DecodeByBit:Motorola.Multiplex.Stage2: State Not Found: Read: " & ValueTemp.Actual _
											 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
											ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
										End If
									ElseIf Val(ValueTemp.Actual) < 0 OrElse Val(ValueTemp.Actual) > DecodeByBitValues.ValueDescriptions.Length - 1 Then
										' An index outside the list is reported, and the lookup is
										' not attempted.
										ValueTemp.Actual = "Error: StateIdx exceeds ArrayLength: Read: " & ValueTemp.Actual _
										 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
										ValueTemp._Error.Text = "DecodeByBit:Motorola.Multiplex.Stage2: StateIdx exceeds ArrayLength: Read: " _
										 & ValueTemp.Actual & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
										ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
									ElseIf DecodeByBitValues.Invert AndAlso CInt(Val32(ValueTemp.Actual)) <= 1 Then
										' An inverted two-state index swaps entries 0 and 1.
										If CInt(Val32(ValueTemp.Actual)) = 0 Then
											ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(1)
										Else
											ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(0)
										End If
									Else
										ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(CInt(Val32(ValueTemp.Actual)))
									End If
								Else
									' Add the Formula to the Actual value if field
									If DecodeByBitValues.Formula.Length > 0 _
									AndAlso Not DecodeByBitValues.Formula.ToUpper.Contains(UCase("M0x")) Then
										Dim VarValues(0) As String
										VarValues(0) = ValueTemp.Actual
										' The formula result replaces Actual unless its text
										' contains "ERROR".
										Dim NewActual As String = EvaluateEquation(DecodeByBitValues.Formula, VarValues)
										If Not NewActual.ToUpper.Contains(UCase("Error")) Then
											If Not DecodeByBitValues.Invert Then
												tmpDbl = Val(NewActual)
												ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
											Else
												tmpDbl = -Val(NewActual)
												ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
											End If
										Else
											ValueTemp.Actual = NewActual
										End If
									ElseIf ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl Then
										' Reformats only Dbl results when there is no formula.
										If Not DecodeByBitValues.Invert Then
											tmpDbl = Val(ValueTemp.Actual)
											ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
										Else
											tmpDbl = -Val(ValueTemp.Actual)
											ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
										End If
									End If
									' Type ends as Dbl here, as in the Motorola multiplexed
									' branch.
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
								End If
							Else
								' The second pass left DataBytes; the error is recorded and
								' Decoded keeps the first pass's hex.
								ValueTemp._Error.Text = "DecodeByBit:Motorola.Multiplex.Stage2"
								ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
							End If
						End If
					Else
						' Set the Value to the Original value so it returns an ACK ie no data has been read
						ValueTemp = Value
					End If
				Else
					' The first pass over the signal ran past the last byte.
					ValueTemp._Error.Text = "DecodeByBit:Motorola.Multiplex.Stage1"
					ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
				End If
			Else	' No Multiplexor

				' The unsigned 64-bit types 6, 7 and 8 skip reinterpretation, scaling and state
				' lookup, and are shown only as decimal or hex.
				If DecodeByBitValues.ValueType = 6 _
				OrElse DecodeByBitValues.ValueType = 7 _
				OrElse DecodeByBitValues.ValueType = 8 Then	' UINT64B, UINT64D, UINT64H

					'----------------------------------------------------------------------------------
					' Now Decode the Value
					'----------------------------------------------------------------------------------

					If DecodeByBitValues.StartBit > -1 Then
						' Same start-bit rules as every other path: absolute position, first
						' relative field, or continuation from the previous cursor.
						DecodeParameters.StartBit = -1	' So we get the same result everytime
						DecodeParameters.ByteIdx = DecodeByBitValues.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeByBitValues.StartBit - DecodeParameters.ByteIdx * 8
						DecodeParameters.StartBit = DecodeByBitValues.StartBit ' So that StartBit stays constant
					ElseIf DecodeParameters.StartBit < 0 Then
						If DecodeParameters.ByteIdx < 0 Then DecodeParameters.ByteIdx = 0

						DecodeParameters.StartBit = (DecodeParameters.ByteIdx * 8) + (Math.Abs(DecodeByBitValues.StartBit) - 1)
						If DecodeParameters.StartBit < 0 Then DecodeParameters.StartBit = 0
						DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
					Else
						DecodeParameters.StartBit += Math.Abs(DecodeByBitValues.StartBit)
						DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
					End If

					' Now go through the Byte
					BitMask = 1
					' Builds the mask for the start bit by doubling once per bit offset.
					For TmpIdx = 0 To BitMappingByteOrderMotorola - 1
						BitMask *= 2
					Next TmpIdx

					' The start position is recorded only while BitIdx still holds −1.
					If ValueTemp.BitIdx = -1 Then
						ValueTemp.ByteIdx = DecodeParameters.ByteIdx
						ValueTemp.BitIdx = BitMappingByteOrderMotorola
					End If

					' A Length of 0 gives "ACK" without reading any bits.
					If DecodeByBitValues.Length > 0 Then

						' Now go through the Byte
						tmpUInt64 = 0 ' Used to Added up all the data
						BitMultiplexMask = 1

						d = False

						' Reads up to Length bits toward higher bytes, and stops early at the
						' 64-bit cap or when an index leaves DataBytes.
						For TmpIdx = 0 To DecodeByBitValues.Length - 1

							If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByBitValues.DataBytes.Length Then
								d = True
								Exit For
							End If

							' Each set bit adds its weight, so an 8-bit field of 0xFF sums to 255.
							If (DecodeByBitValues.DataBytes(DecodeParameters.ByteIdx) And BitMask) = BitMask Then _
							tmpUInt64 += BitMultiplexMask

							If BitMultiplexMask < UInt64.MaxValue / 2 Then
								BitMultiplexMask *= 2UL
								BitMask *= 2
								If BitMask > 128 Then
									BitMask = 1
									DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
									DecodeParameters.ByteIdx += 1
								End If
							Else
								BitMask *= 2
								If BitMask > 128 Then
									BitMask = 1
									DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
									DecodeParameters.ByteIdx += 1
								End If
								Exit For
							End If
						Next TmpIdx

						If Not d Then
							' ValueType 7 gives decimal text formatted with
							' FixDecimalPlacesScaledString. Types 6 and 8 both give "0x" plus hex,
							' so 255 becomes "0xFF".
							ValueTemp.Decoded = Hex(tmpUInt64)
							If DecodeByBitValues.ValueType = 7 Then	' UINT64D
								ValueTemp.Actual = tmpUInt64.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.UINT64D
							Else
								ValueTemp.Actual = "0x" & Hex(tmpUInt64)
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.UINT64H
							End If
						ElseIf DecodeByBitValues.ValueType = 6 _
						OrElse DecodeByBitValues.ValueType = 7 _
						OrElse DecodeByBitValues.ValueType = 8 Then
							' The read left DataBytes, and the failure is recorded as a decode
							' error.
							ValueTemp._Error.Text = "DecodeByBit:Intel:UINT64"
							ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
						ElseIf DecodeByBitValues.ValueType = 7 Then
							ValueTemp._Error.Text = "DecodeByBit:Intel:UINT64D"
							ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
						Else
							ValueTemp._Error.Text = "DecodeByBit:Intel:UINT64H"
							ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
						End If
					Else
						' A zero-length field only acknowledges.
						ValueTemp.Actual = "ACK"
						ValueTemp.Type = ClassGARVIDEX.ValueTypes.ACK
					End If
				Else

					'----------------------------------------------------------------------------------
					' Now Decode the Value
					'----------------------------------------------------------------------------------

					If DecodeByBitValues.StartBit > -1 Then
						' Start-bit rules for the general Intel decode, the same as on the other
						' paths.
						DecodeParameters.StartBit = -1	' So we get the same result everytime
						DecodeParameters.ByteIdx = DecodeByBitValues.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeByBitValues.StartBit - DecodeParameters.ByteIdx * 8
						DecodeParameters.StartBit = DecodeByBitValues.StartBit ' So that StartBit stays constant
					ElseIf DecodeParameters.StartBit < 0 Then
						If DecodeParameters.ByteIdx < 0 Then DecodeParameters.ByteIdx = 0

						DecodeParameters.StartBit = (DecodeParameters.ByteIdx * 8) + (Math.Abs(DecodeByBitValues.StartBit) - 1)
						If DecodeParameters.StartBit < 0 Then DecodeParameters.StartBit = 0
						DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
					Else
						DecodeParameters.StartBit += Math.Abs(DecodeByBitValues.StartBit)
						DecodeParameters.ByteIdx = DecodeParameters.StartBit \ 8
						BitMappingByteOrderMotorola = DecodeParameters.StartBit - DecodeParameters.ByteIdx * 8
					End If

					' Now go through the Byte
					BitMask = 1
					' Mask for the start bit, 2^offset.
					For TmpIdx = 0 To BitMappingByteOrderMotorola - 1
						BitMask *= 2
					Next TmpIdx

					' The start position is recorded only while BitIdx still holds −1.
					If ValueTemp.BitIdx = -1 Then
						ValueTemp.ByteIdx = DecodeParameters.ByteIdx
						ValueTemp.BitIdx = BitMappingByteOrderMotorola
					End If

					' A Length of 0 gives "ACK" with Type ACK.
					If DecodeByBitValues.Length > 0 Then

						' Now go through the Byte
						tmpUInt64 = 0 ' Used to Added up all the data
						BitMultiplexMask = 1

						d = False

						' Reads Length bits from the start bit upward, moving to the next higher
						' byte after bit 7, and checks the index before each read.
						For TmpIdx = 0 To DecodeByBitValues.Length - 1

							If DecodeParameters.ByteIdx < 0 OrElse DecodeParameters.ByteIdx >= DecodeByBitValues.DataBytes.Length Then
								d = True
								Exit For
							End If

							' Example: start byte 0, bit 0, Length 16, with bytes 0x34 and 0x12.
							' Byte 0 supplies the low eight bits and byte 1 the high eight, which
							' gives 0x1234 = 4660.
							If (DecodeByBitValues.DataBytes(DecodeParameters.ByteIdx) And BitMask) = BitMask Then _
							tmpUInt64 += BitMultiplexMask

							If BitMultiplexMask < UInt64.MaxValue / 2 Then
								BitMultiplexMask *= 2UL
								BitMask *= 2
								If BitMask > 128 Then
									BitMask = 1
									DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
									DecodeParameters.ByteIdx += 1
								End If
							Else
								BitMask *= 2
								If BitMask > 128 Then
									BitMask = 1
									DecodeParameters.LastByteIdx = DecodeParameters.ByteIdx
									DecodeParameters.ByteIdx += 1
								End If
							End If

						Next TmpIdx

						' On success the raw hex and unsigned decimal are stored, and ValueType
						' then refines them.
						If Not d Then
							ValueTemp.Decoded = Hex(tmpUInt64)
							ValueTemp.Actual = tmpUInt64.ToString
							ValueTemp.Type = ClassGARVIDEX.ValueTypes.UINT64H

							If DecodeByBitValues.ValueType = 28 Then
								' The float path leaves the value unscaled and unclamped.
								tmpDbl = ConvertHex32ToFloat(Hex(tmpUInt64))
								ValueTemp.Actual = tmpDbl.ToString
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
							Else
								If DecodeByBitValues.ValueType = 14 Then	' INT64
									' Signed widths go through hex text and Val before CLng, CInt
									' or CShort.
									tmpDbl = CLng(Val("&H" & Hex(tmpUInt64)))
									ValueTemp.Actual = tmpDbl.ToString
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
								ElseIf DecodeByBitValues.ValueType = 15 Then	' INT32
									tmpDbl = CInt(Val("&H" & Hex(tmpUInt64)))
									ValueTemp.Actual = tmpDbl.ToString
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
								ElseIf DecodeByBitValues.ValueType = 16 Then	' INT16
									tmpDbl = CShort(Val("&H" & Hex(tmpUInt64)))
									ValueTemp.Actual = tmpDbl.ToString
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
								ElseIf DecodeByBitValues.ValueType = 17 Then	' INT8
									' If Signed then calculate the negative vaule from the original value
									If tmpUInt64 >= 128 Then
										' Two's-complement fold for 8-bit values of 128 and more,
										' computed as Decimal.
										tmpDecimal = tmpUInt64 - 256
										ValueTemp.Actual = tmpDecimal.ToString
										ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
									End If
								ElseIf DecodeByBitValues.ValueType = 96 Then	' ENUM
									tmpDbl = CLng(Val("&H" & Hex(tmpUInt64)))
									ValueTemp.Actual = tmpDbl.ToString
									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Long
								End If

								' Change the value using the factor and offset
								If (DecodeByBitValues.Factor <> 1 OrElse DecodeByBitValues.Offset <> 0) Then

									' Applies raw × Factor + Offset, then holds the result between
									' Min and Max.
									tmpDbl = (Val(ValueTemp.Actual) * DecodeByBitValues.Factor) + DecodeByBitValues.Offset
									ValueTemp.Actual = tmpDbl.ToString

									' Check to see if the Value is between the Min and Max values
									If Val(ValueTemp.Actual) < DecodeByBitValues.Min Then
										ValueTemp.Actual = DecodeByBitValues.Min.ToString()
									ElseIf Val(ValueTemp.Actual) > DecodeByBitValues.Max Then
										ValueTemp.Actual = DecodeByBitValues.Max.ToString()
									End If

									ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
								End If
							End If

							' Now check and see if the Value is a State
							If Not IsNothing(DecodeByBitValues.ValueDescriptions) Then

								' A state lookup makes the type Bool and replaces the number with
								' a description entry.
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Bool

								' Key=text mode is chosen only by whether the first entry contains
								' "=".
								If DecodeByBitValues.ValueDescriptions(0).Contains("=") Then
									DescriptionFound = False
									For i = 0 To DecodeByBitValues.ValueDescriptions.Length - 1
										Dim tmp() As String = DecodeByBitValues.ValueDescriptions(i).Split("="c)
										' Val32 parses the key, with "0x" turned into "&H", so hex
										' keys match their numeric value.
										If Val(ValueTemp.Actual) = CInt(Val32(tmp(0).ToUpper.Replace("0X", "&H"))) Then
											' Invert affects only entries 0 and 1, whose texts are
											' swapped on a match.
											If Not DecodeByBitValues.Invert OrElse i > 1 Then
												ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(i)
											ElseIf i = 0 Then
												ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(1)
											Else
												ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(0)
											End If
											DescriptionFound = True
											Exit For
										End If
									Next i
									If Not DescriptionFound Then
										' No key matched the value; the message reports the value
										' read and the entry count.
										ValueTemp.Actual = "Error: State Not Found: Read: " & ValueTemp.Actual _
										 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
										ValueTemp._Error.Text = "DecodeByBit:Intel: State Not Found: Read: " & ValueTemp.Actual _
										 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
										ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
									End If
								ElseIf Val(ValueTemp.Actual) < 0 OrElse Val(ValueTemp.Actual) > DecodeByBitValues.ValueDescriptions.Length - 1 Then
									' An index outside the list is reported, and no entry is read.
									ValueTemp.Actual = "Error: StateIdx exceeds ArrayLength: Read: " & ValueTemp.Actual _
									 & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
									ValueTemp._Error.Text = "DecodeByBit:Intel: StateIdx exceeds ArrayLength: Read: " _
									 & ValueTemp.Actual & " Expected<" & DecodeByBitValues.ValueDescriptions.Length.ToString
									ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
								ElseIf DecodeByBitValues.Invert AndAlso CInt(Val32(ValueTemp.Actual)) <= 1 Then
									' An inverted two-state index swaps entries 0 and 1.
									If CInt(Val32(ValueTemp.Actual)) = 0 Then
										ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(1)
									Else
										ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(0)
									End If
								Else
									' A plain index lookup into the description list.
									ValueTemp.Actual = DecodeByBitValues.ValueDescriptions(CInt(Val32(ValueTemp.Actual)))
								End If
							Else
								' Add the Formula to the Actual value if field
								If DecodeByBitValues.Formula.Length > 0 _
								AndAlso Not DecodeByBitValues.Formula.ToUpper.Contains(UCase("M0x")) Then
									' The formula is evaluated with Actual as its single variable
									' value.
									Dim VarValues(0) As String
									VarValues(0) = ValueTemp.Actual
									Dim NewActual As String = EvaluateEquation(DecodeByBitValues.Formula, VarValues)
									' Evaluator text containing "ERROR" is stored unformatted.
									If Not NewActual.ToUpper.Contains(UCase("Error")) Then
										If Not DecodeByBitValues.Invert Then
											tmpDbl = Val(NewActual)
											ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
										Else
											tmpDbl = -Val(NewActual)
											ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
										End If
									Else
										ValueTemp.Actual = NewActual
									End If
								ElseIf ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl Then
									' Without a formula, only Dbl values are reformatted and, for
									' Invert, negated.
									If Not DecodeByBitValues.Invert Then
										tmpDbl = Val(ValueTemp.Actual)
										ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
									Else
										tmpDbl = -Val(ValueTemp.Actual)
										ValueTemp.Actual = tmpDbl.ToString(DecodeByBitValues.FixDecimalPlacesScaledString)
									End If
								End If
								' Type ends as Dbl on this path, whatever text Actual holds.
								ValueTemp.Type = ClassGARVIDEX.ValueTypes.Dbl
							End If
						Else
							' A byte index left DataBytes during the read.
							ValueTemp._Error.Text = "DecodeByBit:Intel"
							ValueTemp._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.Decode
						End If
					Else
						' A zero-length field only acknowledges.
						ValueTemp.Actual = "ACK"
						ValueTemp.Type = ClassGARVIDEX.ValueTypes.ACK
					End If
				End If
			End If
		End If

		' Set the Value to the Decoded Data
		Value = ValueTemp

		' Resetting the type after every decode means the next call does not add another byte
		' before applying its start-bit rules.
		DecodeParameters.EncodeDecodeByType = ClassGARVIDEX.EncodeDecodeByTypes.ByField

		' Returns the flag from the last read pass that ran: True only when that pass needed a
		' byte outside DataBytes.
		DecodeByBit = d
	End Function '>> DecodeByBit
End Module
