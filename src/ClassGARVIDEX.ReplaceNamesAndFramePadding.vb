' Turns GARVIDEX interface commands and transmit messages into spaced hex text and byte arrays.
' GetAVTCMDUseforCurrentModel checks that a command template applies to the current model and adds
' channel placeholders whose values come from GetChannelReplaceStringsByGARVIDEXPortIdx.
' FixCommandStringUsingReplaceNames then substitutes those placeholders and fills a length digit
' before the text becomes bytes. FixCOMMsgPaddingAndHeaderInfo sends long CAN FD frames to a
' separate routine and every other message to FixCOMMsgPaddingAndHeaderInfoNormal, which joins
' fixed data, data bytes and padding, puts a model-specific header in front and writes the encoded
' frame back into the message. Padding settings and transmit buffer objects are read from the
' shared Configuration tables, chosen by the message's index, DUT offset and port.
Imports System.IO.Ports
Imports System.Text

Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler

        Partial Public Structure DBConfigurationStruct
            ''' <summary>
            ''' Every path sets both outputs. The first is a single hex digit for the interface
            ''' channel, and the second is the same digit padded to two characters, as
            ''' GetAVTCMDUseforCurrentModel uses for "&lt;Channel_5&gt;" and "&lt;Channel1&gt;". A
            ''' combination that is not listed falls back to a default for its channel type, and a
            ''' model other than the three named gets "0" and "00".
            ''' </summary>
            Private Sub GetChannelReplaceStringsByGARVIDEXPortIdx(GARVIDEX As GARVIDEXParametersStruct, ByRef ChannelReplaceString_5 As String, ByRef ChannelReplaceString1 As String)
                ' GARVIDEX843 and GARVIDEX853 share one table: CAN ports 0 and 1 map to 0 and 4,
                ' LIN ports 0 and 1 map to 5 and 7, and K-Line maps to 6.
                If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                    If GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                        If GARVIDEX.Port.Idx = 0 Then
                            ChannelReplaceString_5 = "0"
                            ChannelReplaceString1 = "00"
                        ElseIf GARVIDEX.Port.Idx = 1 Then
                            ChannelReplaceString_5 = "4"
                            ChannelReplaceString1 = "04"
                        Else
                            'NA
                            ChannelReplaceString_5 = "0"
                            ChannelReplaceString1 = "00"
                        End If
                    ElseIf GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                        If GARVIDEX.Port.Idx = 0 Then
                            ChannelReplaceString_5 = "5"
                            ChannelReplaceString1 = "05"
                        ElseIf GARVIDEX.Port.Idx = 1 Then
                            ChannelReplaceString_5 = "7"
                            ChannelReplaceString1 = "07"
                        Else
                            'NA
                            ChannelReplaceString_5 = "5"
                            ChannelReplaceString1 = "05"
                        End If
                    ElseIf GARVIDEX.Channel.Type = ChannelTypes.KLINE Then
                        ' K-Line always gives 6 whatever the port index, because both branches set
                        ' the same pair.
                        If GARVIDEX.Port.Idx = 0 Then
                            ChannelReplaceString_5 = "6"
                            ChannelReplaceString1 = "06"
                        Else
                            'NA
                            ChannelReplaceString_5 = "6"
                            ChannelReplaceString1 = "06"
                        End If
                    Else
                        'NA
                        ChannelReplaceString_5 = "0"
                        ChannelReplaceString1 = "00"
                    End If
                ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                    If GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                        ' CAN ports 0 to 3 use the port index itself as the digit, so port 2 gives
                        ' "2" and "02"; a larger index falls back to "0".
                        If GARVIDEX.Port.Idx <= 3 Then
                            ChannelReplaceString_5 = GARVIDEX.Port.Idx.ToString
                            ChannelReplaceString1 = GARVIDEX.Port.Idx.ToString.PadLeft(2, "0")
                        Else
                            'NA
                            ChannelReplaceString_5 = "0"
                            ChannelReplaceString1 = "00"
                        End If
                    ElseIf GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                        ' On this model LIN port 0 is 7 and port 1 is 5, the reverse of the
                        ' GARVIDEX843/GARVIDEX853 order above.
                        If GARVIDEX.Port.Idx = 0 Then
                            ChannelReplaceString_5 = "7"
                            ChannelReplaceString1 = "07"
                        ElseIf GARVIDEX.Port.Idx = 1 Then
                            ChannelReplaceString_5 = "5"
                            ChannelReplaceString1 = "05"
                        ElseIf GARVIDEX.Port.Idx = 2 Then
                            ' Ports 2 to 7 take the digits A to F in order, so each LIN port keeps
                            ' a single hex digit and the padded form stays two characters.
                            ChannelReplaceString_5 = "A"
                            ChannelReplaceString1 = "0A"
                        ElseIf GARVIDEX.Port.Idx = 3 Then
                            ChannelReplaceString_5 = "B"
                            ChannelReplaceString1 = "0B"
                        ElseIf GARVIDEX.Port.Idx = 4 Then
                            ChannelReplaceString_5 = "C"
                            ChannelReplaceString1 = "0C"
                        ElseIf GARVIDEX.Port.Idx = 5 Then
                            ChannelReplaceString_5 = "D"
                            ChannelReplaceString1 = "0D"
                        ElseIf GARVIDEX.Port.Idx = 6 Then
                            ChannelReplaceString_5 = "E"
                            ChannelReplaceString1 = "0E"
                        ElseIf GARVIDEX.Port.Idx = 7 Then
                            ChannelReplaceString_5 = "F"
                            ChannelReplaceString1 = "0F"
                        Else
                            'NA
                            ChannelReplaceString_5 = "7"
                            ChannelReplaceString1 = "07"
                        End If
                    ElseIf GARVIDEX.Channel.Type = ChannelTypes.KLINE Then
                        If GARVIDEX.Port.Idx = 0 Then
                            ChannelReplaceString_5 = "6"
                            ChannelReplaceString1 = "06"
                        Else
                            'NA
                            ChannelReplaceString_5 = "6"
                            ChannelReplaceString1 = "06"
                        End If
                    Else
                        'NA
                        ChannelReplaceString_5 = "0"
                        ChannelReplaceString1 = "00"
                    End If
                Else
                    ' Any other model gets the CAN defaults whatever its channel type.
                    ChannelReplaceString_5 = "0"
                    ChannelReplaceString1 = "00"
                End If
            End Sub

            ''' <summary>
            ''' Names and values are comma-separated lists paired by position. Each trimmed name is
            ''' replaced everywhere in CommandString by the trimmed value at the same position,
            ''' working through the lists in order, so a value inserted earlier can be matched by a
            ''' later name.
            ''' </summary>
            Public Function FixCommandStringUsingReplaceNames(CommandString As String, ReplaceNames As String, ReplaceValues As String) As String
                Dim ReplaceNamesArray() As String = ReplaceNames.Split(",")
                Dim ReplaceNamesValuesArray() As String = ReplaceValues.Split(",")
                ' If the two lists have different counts, no substitution is made at all, but the
                ' length step below still runs.
                If ReplaceNamesArray.Length = ReplaceNamesValuesArray.Length Then
                    For i As Integer = 0 To ReplaceNamesArray.Length - 1
                        CommandString = CommandString.Replace(ReplaceNamesArray(i).Trim, ReplaceNamesValuesArray(i).Trim)
                    Next
                End If
                ' A command of at least five characters that starts with "7x" or "5x", in either
                ' case, has its second character replaced by the hex count of bytes after the
                ' first. To get the count, spaces are removed, two characters are dropped for the
                ' first byte and the rest is halved. For "7x 01 02 03" the stripped text
                ' "7x010203" has 8 characters, (8 - 2) / 2 is 3, and the result is "73 01 02 03".
                If CommandString.Length >= 5 AndAlso CommandString.Substring(0, 2).ToUpper = UCase("7x") Then
                    CommandString = "7" & Hex((CommandString.Replace(" ", "").Length - 2) / 2) & CommandString.Substring(2, CommandString.Length - 2)
                ElseIf CommandString.Length >= 5 AndAlso CommandString.Substring(0, 2).ToUpper = UCase("5x") Then
                    CommandString = "5" & Hex((CommandString.Replace(" ", "").Length - 2) / 2) & CommandString.Substring(2, CommandString.Length - 2)
                End If
                Return CommandString
            End Function

            ''' <summary>
            ''' Returns True only when the command content and its CommandString are set and the
            ''' content's ModelTypes text contains the current model name. Only in that case are
            ''' sendData, sendBytes and sendDataLength assigned.
            ''' </summary>
            Public Function GetAVTCMDUseforCurrentModel(GARVIDEX As GARVIDEXParametersStruct, GARVIDEX_CommandContent As GARVIDEX_CommandContentStruct, ByRef sendData As String, ByRef sendDataLength As Integer, ByRef sendBytes() As Byte, ByRef NoOfBytesToSend As Integer) As Boolean
                Dim Channel_5 As String, Channel1 As String
                GetAVTCMDUseforCurrentModel = False
                Channel_5 = ""
                Channel1 = ""
                If Not IsNothing(GARVIDEX_CommandContent) AndAlso Not IsNothing(GARVIDEX_CommandContent.CommandString) Then
                    ' Channel_5 and Channel1 start empty, but
                    ' GetChannelReplaceStringsByGARVIDEXPortIdx sets both on every path, so the
                    ' values appended below are never blank.
                    GetChannelReplaceStringsByGARVIDEXPortIdx(GARVIDEX, Channel_5, Channel1)
                    ' The model check is a case-insensitive substring test, so a ModelTypes text
                    ' such as "GARVIDEX843,GARVIDEX423" matches either of those models.
                    If GARVIDEX_CommandContent.ModelTypes.ToUpper.Contains(GARVIDEX.ModelType.ToString.ToUpper) Then
                        ' The two channel placeholders go at the end of both lists, so names
                        ' already present are replaced first. A leading comma is added only when a
                        ' list already has entries, which keeps names and values paired one to one
                        ' for FixCommandStringUsingReplaceNames.
                        If GARVIDEX_CommandContent.ReplaceNames.Length = 0 Then
                            GARVIDEX_CommandContent.ReplaceNames &= "<Channel_5>,<Channel1>"
                        Else
                            GARVIDEX_CommandContent.ReplaceNames &= ",<Channel_5>,<Channel1>"
                        End If
                        If GARVIDEX_CommandContent.ReplaceNamesValues.Length = 0 Then
                            GARVIDEX_CommandContent.ReplaceNamesValues &= Channel_5 & "," & Channel1
                        Else
                            GARVIDEX_CommandContent.ReplaceNamesValues &= "," & Channel_5 & "," & Channel1
                        End If
                        sendData = FixCommandStringUsingReplaceNames(GARVIDEX_CommandContent.CommandString, GARVIDEX_CommandContent.ReplaceNames, GARVIDEX_CommandContent.ReplaceNamesValues)
                        ' The substituted text is converted with the current model type, and
                        ' sendDataLength is then copied from NoOfBytesToSend after that call.
                        sendBytes = HexStringToByteForGARVIDEX(sendData, True, NoOfBytesToSend, False, GARVIDEX.ModelType, 8)
                        sendDataLength = NoOfBytesToSend
                        GetAVTCMDUseforCurrentModel = True
                    End If
                End If
            End Function

            ''' <summary>
            ''' Frames longer than 8 bytes that are marked CAN FD in the 423 settings go to
            ''' FixCOMMsgPaddingAndHeaderInfoCANDLCx. All other messages, LIN included, go to
            ''' FixCOMMsgPaddingAndHeaderInfoNormal. Msg is passed by reference so the routine's
            ''' changes reach the caller.
            ''' </summary>
            Public Sub FixCOMMsgPaddingAndHeaderInfo(ByRef Msg As MsgCommandsAndSignalsParametersStruct, MsgType As Integer)
                If Msg.TX_DL > 8 AndAlso Msg.Xmit._423.EDL = EDL.CANFD Then
                    FixCOMMsgPaddingAndHeaderInfoCANDLCx(Msg, MsgType)
                Else
                    FixCOMMsgPaddingAndHeaderInfoNormal(Msg, MsgType)
                End If
            End Sub
            ''' <summary>
            ''' Builds the transmit text for one message from the fixed data, the remaining data
            ''' bytes and any padding, in that order. It then puts a model-specific header in front
            ''' of the fixed data and writes the result into Msg.Xmit as text and bytes. Lengths are
            ''' counted throughout in "HH " groups of three characters.
            ''' </summary>
            Public Sub FixCOMMsgPaddingAndHeaderInfoNormal(ByRef Msg As MsgCommandsAndSignalsParametersStruct, MsgType As Integer)
                Dim sb As New StringBuilder
                Msg.Type = MsgType
                Dim FixedData As String = Msg.Xmit.FixedData.Trim
                ' This is the number of space-separated hex bytes in the fixed data: "01 02 03"
                ' has 8 characters, and (8 + 1) / 3 gives 3.
                Dim FixedDataLength As Integer = (FixedData.Length + 1) / 3
                Dim sentLength As Integer = (FixedData.Length + 1) / 3
                Dim DV As String = ""
                If Not IsNothing(Msg.Xmit.DataBytes) Then
                    ' Convert DataValue to GARVIDEX Data Values and fix it
                    sb.Clear()
                    ' The loop skips the first FixedDataLength entries of DataBytes, so DV and the
                    ' count cover only later bytes. With 3 fixed bytes and DataBytesLength 8,
                    ' entries 3 to 7 form DV and sentLength becomes 8.
                    For i As Integer = FixedDataLength To Msg.Xmit.DataBytesLength - 1
                        sb.Append(" ")
                        sb.Append(Hex(Msg.Xmit.DataBytes(i)).PadLeft(2, "0"))
                    Next
                    DV = sb.ToString.Trim
                    sentLength += Msg.Xmit.DataBytesLength - FixedDataLength
                Else
                    sentLength = FixedDataLength
                End If
                Dim padding As String = ""
                ' Both indexes at 0 or above select the per-DUT table in Configuration.GARVIDEX. An
                ' offset of -1 selects Configuration.GARVIDEXExtra instead.
                If Msg.GARVIDEX.Idx >= 0 AndAlso Msg.GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' Per-DUT settings are addressed by Msg.GARVIDEX.Idx, OffsetOfDUTIdx and the
                    ' port index, and each padding rule below reads the CAN or LIN list for that
                    ' port.
                    If Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                        'CAN
                        If sentLength < Msg.Xmit.DLC Then
                            'add paddings to this message for the transmit
                            sb.Clear()

                            ' A payload shorter than DLC is always filled up to DLC, one byte per
                            ' pass. The configured byte is used when padding is enabled for the
                            ' port, and 00 otherwise. The loop body runs at least once, and the
                            ' enclosing test guarantees that at least one byte is missing: 5 bytes
                            ' with DLC 8 get three more.
                            Do
                                If Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).CAN(Msg.GARVIDEX.Port.Idx).PaddingEnFlg = True Then
                                    sb.Append(" ")
                                    ' The padding byte is the text in
                                    ' PaddingByte.ReplaceNamesValues, read as hex through Val("&H"
                                    ' ...) and written back as at least two uppercase hex digits,
                                    ' so "a" becomes "0A".
                                    sb.Append(Hex(Val("&H" & Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).CAN(Msg.GARVIDEX.Port.Idx).PaddingByte.ReplaceNamesValues)).PadLeft(2, "0"c))
                                Else
                                    sb.Append(" 00")
                                End If
                                sentLength += 1
                            Loop Until sentLength >= Msg.Xmit.DLC
                            padding = sb.ToString.Trim
                        Else
                            ' Once the payload reaches DLC, padding is added only when it is
                            ' enabled for the port, and it rounds the length up rather than
                            ' filling to DLC. Below 8 bytes it fills to 8, so 5 bytes with DLC 4
                            ' get 3 more.
                            If Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).CAN(Msg.GARVIDEX.Port.Idx).PaddingEnFlg = True Then
                                Dim PaddingBytes As Integer = 0
                                If sentLength < 8 Then
                                    PaddingBytes = 8 - sentLength
                                ElseIf sentLength > 8 Then
                                    ' Above 8 bytes, padding fills to 8 plus a multiple of 7: 10
                                    ' bytes get 5 more for 15, and 16 bytes get 6 more for 22. A
                                    ' length already at 8 plus a multiple of 7, such as 15, gets
                                    ' none, as does exactly 8.
                                    PaddingBytes = (7 - ((sentLength - 8) - (((sentLength - 8) \ 7) * 7))) Mod 7
                                End If

                                If PaddingBytes > 0 Then
                                    sb.Clear()
                                    For i As Integer = 0 To PaddingBytes - 1
                                        sb.Append(" ")
                                        sb.Append(Hex(Val("&H" & Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).CAN(Msg.GARVIDEX.Port.Idx).PaddingByte.ReplaceNamesValues)).PadLeft(2, "0"c))
                                        sentLength += 1
                                    Next
                                    padding = sb.ToString.Trim
                                End If
                            End If
                        End If
                    ElseIf Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                        'LIN
                        If sentLength < Msg.Xmit.DLC Then
                            'add paddings to this message for the transmit
                            sb.Clear()

                            Do
                                ' Below DLC, LIN follows the same rule as CAN, reading the LIN
                                ' padding settings for the same port index.
                                If Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).LIN(Msg.GARVIDEX.Port.Idx).PaddingEnFlg = True Then
                                    sb.Append(" ")
                                    sb.Append(Hex(Val("&H" & Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).LIN(Msg.GARVIDEX.Port.Idx).PaddingByte.ReplaceNamesValues)).PadLeft(2, "0"c))
                                Else
                                    sb.Append(" 00")
                                End If
                                sentLength += 1
                            Loop Until sentLength >= Msg.Xmit.DLC
                            padding = sb.ToString.Trim
                        Else
                            ' At or above DLC with padding enabled, the number of bytes added is
                            ' the remainder of sentLength divided by 8, plus one when sentLength
                            ' is over 8. So 3 bytes get 3 more for 6, 10 bytes get 3 more for 13,
                            ' and a multiple of 8 gets none, since the integer and floating
                            ' divisions agree only then.
                            If Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).LIN(Msg.GARVIDEX.Port.Idx).PaddingEnFlg = True Then
                                If (sentLength \ 8) <> sentLength / 8.0# Then
                                    Dim paddingSize As Integer = sentLength - ((sentLength \ 8) * 8)
                                    If sentLength > 8 Then paddingSize += 1
                                    If paddingSize > 0 Then
                                        sb.Clear()
                                        For i As Integer = 0 To paddingSize - 1
                                            sb.Append(" ")
                                            sb.Append(Hex(Val("&H" & Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).LIN(Msg.GARVIDEX.Port.Idx).PaddingByte.ReplaceNamesValues)).PadLeft(2, "0"c))
                                            sentLength += 1
                                        Next
                                        padding = sb.ToString.Trim
                                    End If

                                End If
                            End If
                        End If
                    End If
                Else
                    'GARVIDEXExtra
                    If Configuration.GARVIDEXExtraCnt > 0 AndAlso Msg.GARVIDEX.Idx >= 0 AndAlso Msg.GARVIDEX.OffsetOfDUTIdx = -1 Then
                        ' The extra table is indexed by Msg.GARVIDEX.Idx alone and is used only
                        ' when it has entries and the offset is exactly -1. Only CAN messages are
                        ' padded here, and a negative Idx gets no padding from either table.
                        If Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                            If sentLength < Msg.Xmit.DLC Then
                                'add paddings to this message for the transmit
                                sb.Clear()

                                Do
                                    If Configuration.GARVIDEXExtra(Msg.GARVIDEX.Idx).CAN(Msg.GARVIDEX.Port.Idx).PaddingEnFlg = True Then
                                        sb.Append(" ")
                                        sb.Append(Hex(Val("&H" & Configuration.GARVIDEXExtra(Msg.GARVIDEX.Idx).CAN(Msg.GARVIDEX.Port.Idx).PaddingByte.ReplaceNamesValues)).PadLeft(2, "0"c))
                                    Else
                                        sb.Append(" 00")
                                    End If
                                    sentLength += 1
                                Loop Until sentLength >= Msg.Xmit.DLC
                                padding = sb.ToString.Trim
                            Else
                                ' At or above DLC this branch uses the remainder rule from the LIN
                                ' branch, not the 8-plus-multiple-of-7 rule of the per-DUT CAN
                                ' branch, so 10 bytes get 3 more for 13.
                                If Configuration.GARVIDEXExtra(Msg.GARVIDEX.Idx).CAN(Msg.GARVIDEX.Port.Idx).PaddingEnFlg = True Then
                                    If (sentLength \ 8) <> sentLength / 8.0# Then
                                        Dim paddingSize As Integer = sentLength - ((sentLength \ 8) * 8)
                                        If sentLength > 8 Then paddingSize += 1
                                        If paddingSize > 0 Then
                                            sb.Clear()
                                            For i As Integer = 0 To paddingSize - 1
                                                sb.Append(" ")
                                                sb.Append(Hex(Val("&H" & Configuration.GARVIDEXExtra(Msg.GARVIDEX.Idx).CAN(Msg.GARVIDEX.Port.Idx).PaddingByte.ReplaceNamesValues)).PadLeft(2, "0"c))
                                                sentLength += 1
                                            Next
                                            padding = sb.ToString.Trim
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A non-empty part keeps one trailing space, while an empty part becomes " " and
                ' TrimStart removes it. So FixedData "01 02", DV "03" and no padding give "01 02
                ' 03 ", one space after each byte, which the header length sums below rely on.
                Dim cmdData As String = (FixedData & " ").TrimStart & (DV & " ").TrimStart & (padding & " ").TrimStart
                Dim GARVIDEXCmdData As String = cmdData.Replace("  ", " ")
                Dim FullCmd As String = (FixedData & " ").TrimStart & (DV & " ").TrimStart
                FullCmd = FullCmd.Replace("  ", " ")
                ' For CAN, bit 8 of FlgsByte marks a 29-bit identifier. The header is built in
                ' front of FixedData only, while DV and padding are appended later, but its length
                ' byte is counted over the complete payload in GARVIDEXCmdData.
                If Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                    Dim FlgsByte As Integer = &H0
                    If Msg.Xmit.Id29bit = True Then FlgsByte = FlgsByte Or &H8
                    If Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                        ' On these models the flag value is written in decimal, followed by a
                        ' channel digit: 0 for port 0, and 4 for any other port. A 29-bit ID on
                        ' port 1 therefore gives the byte "84".
                        If Msg.GARVIDEX.Port.Idx = 0 Then
                            ' The placeholder test needs more than five characters, so fixed data
                            ' that is only "XX XX" is left unchanged.
                            If FixedData.Length > 5 AndAlso FixedData.ToUpper.Substring(0, 5) = "XX XX" Then
                                Dim lenData As String
                                FixedData = FixedData.ToUpper.Replace("XX XX", "").Trim
                                ' Every "XX XX" is removed, and two bytes go in front of what
                                ' remains: "1" followed by DLC as three hex digits, split in two.
                                ' DLC 20 is hex 14, which gives "1014" and the bytes "10 14".
                                lenData = "1" & Hex(Msg.Xmit.DLC).PadLeft(3, "0"c)
                                FixedData = lenData.Substring(0, 2) & " " & lenData.Substring(2, 2) & " " & FixedData
                                ' The length byte counts the "HH " groups in the flag, ID and
                                ' GARVIDEXCmdData text, not the length byte itself. GARVIDEXCmdData ends in
                                ' a space, so five groups make 15 characters and give "05". It is
                                ' counted before "XX XX" is swapped, which holds only because the
                                ' swap puts back two bytes for two.
                                FixedData = Hex(CInt((FlgsByte.ToString & "0 " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & FlgsByte.ToString & "0 " & Msg.Xmit.IdHexPadded & " " & FixedData 'CAN0 XX XX
                            Else
                                FixedData = Hex(CInt((FlgsByte.ToString & "0 " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & FlgsByte.ToString & "0 " & Msg.Xmit.IdHexPadded & " " & FixedData
                            End If
                        Else ''Port Idx=1
                            ' Any port other than 0 follows the same steps as port 0, using
                            ' channel digit 4.
                            If FixedData.Length > 5 AndAlso FixedData.ToUpper.Substring(0, 5) = "XX XX" Then
                                Dim lenData As String
                                FixedData = FixedData.ToUpper.Replace("XX XX", "").Trim
                                lenData = "1" & Hex(Msg.Xmit.DLC).PadLeft(3, "0"c)
                                FixedData = lenData.Substring(0, 2) & " " & lenData.Substring(2, 2) & " " & FixedData
                                FixedData = Hex(CInt((FlgsByte.ToString & "4 " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & FlgsByte.ToString & "4 " & Msg.Xmit.IdHexPadded & " " & FixedData 'CAN4 XX XX
                            Else
                                FixedData = Hex(CInt((FlgsByte.ToString & "4 " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & FlgsByte.ToString & "4 " & Msg.Xmit.IdHexPadded & " " & FixedData
                            End If
                        End If
                    ElseIf Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then

                        ' GARVIDEX423 sets two more flag bits: 2 for a CAN FD frame and 1 for a
                        ' high data bit rate. The flags are written as one hex digit followed by
                        ' the port's transmit buffer object in hex. A 29-bit CAN FD frame with the
                        ' high data rate and buffer object 3 gives 8 Or 2 Or 1 = 11, which is
                        ' written "B3".
                        If Msg.Xmit._423.EDL = EDL.CANFD Then FlgsByte = FlgsByte Or &H2
                        If Msg.Xmit._423.BRS = BRS.Data_High Then FlgsByte = FlgsByte Or &H1

                        ' The header order on this model is length, the port written as "0" plus
                        ' its index, the flag and buffer byte, the ID, then the fixed data. Ports
                        ' 0 to 3 each read their own buffer object setting, and a port index above
                        ' 3 leaves FixedData with no header.
                        If Msg.GARVIDEX.Port.Idx = 0 Then
                            If FixedData.Length > 5 AndAlso FixedData.ToUpper.Substring(0, 5) = "XX XX" Then
                                Dim lenData As String
                                FixedData = FixedData.ToUpper.Replace("XX XX", "").Trim
                                lenData = "1" & Hex(Msg.Xmit.DLC).PadLeft(3, "0"c)
                                FixedData = lenData.Substring(0, 2) & " " & lenData.Substring(2, 2) & " " & FixedData
                                ' The length counts the port, flag, ID and payload text but not
                                ' the length byte. With a two-group ID and a four-byte payload
                                ' that is 1 + 1 + 2 + 4 = 8 groups, or 24 characters, written as
                                ' "08".
                                FixedData = Hex(CInt((("0" & Msg.GARVIDEX.Port.Idx.ToString) & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN0) & " " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & "0" & Msg.GARVIDEX.Port.Idx.ToString & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN0) & " " & Msg.Xmit.IdHexPadded & " " & FixedData
                            Else
                                FixedData = Hex(CInt((("0" & Msg.GARVIDEX.Port.Idx.ToString) & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN0) & " " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & "0" & Msg.GARVIDEX.Port.Idx.ToString & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN0) & " " & Msg.Xmit.IdHexPadded & " " & FixedData
                            End If
                        ElseIf Msg.GARVIDEX.Port.Idx = 1 Then
                            If FixedData.Length > 5 AndAlso FixedData.ToUpper.Substring(0, 5) = "XX XX" Then
                                Dim lenData As String
                                FixedData = FixedData.ToUpper.Replace("XX XX", "").Trim
                                lenData = "1" & Hex(Msg.Xmit.DLC).PadLeft(3, "0"c)
                                FixedData = lenData.Substring(0, 2) & " " & lenData.Substring(2, 2) & " " & FixedData
                                FixedData = Hex(CInt((("0" & Msg.GARVIDEX.Port.Idx.ToString) & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN1) & " " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & "0" & Msg.GARVIDEX.Port.Idx.ToString & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN1) & " " & Msg.Xmit.IdHexPadded & " " & FixedData
                            Else
                                FixedData = Hex(CInt((("0" & Msg.GARVIDEX.Port.Idx.ToString) & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN1) & " " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & "0" & Msg.GARVIDEX.Port.Idx.ToString & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN1) & " " & Msg.Xmit.IdHexPadded & " " & FixedData
                            End If
                        ElseIf Msg.GARVIDEX.Port.Idx = 2 Then
                            If FixedData.Length > 5 AndAlso FixedData.ToUpper.Substring(0, 5) = "XX XX" Then
                                Dim lenData As String
                                FixedData = FixedData.ToUpper.Replace("XX XX", "").Trim
                                lenData = "1" & Hex(Msg.Xmit.DLC).PadLeft(3, "0"c)
                                FixedData = lenData.Substring(0, 2) & " " & lenData.Substring(2, 2) & " " & FixedData
                                FixedData = Hex(CInt((("0" & Msg.GARVIDEX.Port.Idx.ToString) & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN2) & " " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & "0" & Msg.GARVIDEX.Port.Idx.ToString & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN2) & " " & Msg.Xmit.IdHexPadded & " " & FixedData
                            Else
                                FixedData = Hex(CInt((("0" & Msg.GARVIDEX.Port.Idx.ToString) & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN2) & " " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & "0" & Msg.GARVIDEX.Port.Idx.ToString & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN2) & " " & Msg.Xmit.IdHexPadded & " " & FixedData
                            End If
                        ElseIf Msg.GARVIDEX.Port.Idx = 3 Then
                            If FixedData.Length > 5 AndAlso FixedData.ToUpper.Substring(0, 5) = "XX XX" Then
                                Dim lenData As String
                                FixedData = FixedData.ToUpper.Replace("XX XX", "").Trim
                                lenData = "1" & Hex(Msg.Xmit.DLC).PadLeft(3, "0"c)
                                FixedData = lenData.Substring(0, 2) & " " & lenData.Substring(2, 2) & " " & FixedData
                                FixedData = Hex(CInt((("0" & Msg.GARVIDEX.Port.Idx.ToString) & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN3) & " " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & "0" & Msg.GARVIDEX.Port.Idx.ToString & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN3) & " " & Msg.Xmit.IdHexPadded & " " & FixedData
                            Else
                                FixedData = Hex(CInt((("0" & Msg.GARVIDEX.Port.Idx.ToString) & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN3) & " " & Msg.Xmit.IdHexPadded & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0") & " " & "0" & Msg.GARVIDEX.Port.Idx.ToString & " " & Hex(FlgsByte) & Hex(Configuration.GARVIDEX423BufferXmitBufferObjectCAN3) & " " & Msg.Xmit.IdHexPadded & " " & FixedData
                            End If
                        End If
                    End If
                ElseIf Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                    ' LIN headers are built only for the per-DUT table. The ID is first passed
                    ' through FixLINID and stored back in Msg.Xmit.Id, so the caller sees the new
                    ' value. GARVIDEX843 and GARVIDEX853 send LIN fixed data with no header.
                    If Msg.GARVIDEX.Idx >= 0 AndAlso Msg.GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        'Msg
                        Msg.Xmit.Id = FixLINID(Msg.Xmit.Id)
                        If Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            'Nothing to do
                        ElseIf Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            ' The header is a length byte followed by the channel number, Master
                            ' value and ID, each as two hex digits. The length counts those three
                            ' bytes plus GARVIDEXCmdData, not itself.
                            FixedData = Hex(CInt((Hex(Msg.GARVIDEX.Channel.No).PadLeft(2, "0"c) & " " & Hex(Msg.Xmit.LIN.Master).PadLeft(2, "0"c) & " " & Hex(Msg.Xmit.Id).PadLeft(2, "0"c) & " " & GARVIDEXCmdData).Length / 3)).PadLeft(2, "0"c) & " " & Hex(Msg.GARVIDEX.Channel.No).PadLeft(2, "0"c) & " " & Hex(Msg.Xmit.LIN.Master).PadLeft(2, "0"c) & " " & Hex(Msg.Xmit.Id).PadLeft(2, "0"c) & " " & FixedData
                        End If
                    Else
                        'GARVIDEXExtra
                        If Configuration.GARVIDEXExtraCnt > 0 AndAlso Msg.GARVIDEX.Idx >= 0 Then
                            If Msg.GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Else
                            End If
                        End If
                    End If
                End If
                Dim FullCmdBytes As Byte() = Nothing
                ' This text also holds the header built above, since FixedData now carries it. The
                ' parts are joined with single spaces, and a doubled space left by an empty part
                ' is collapsed. The byte count passed on is (length + 1) / 3, the same group count
                ' used for FixedDataLength.
                Dim FullCmdEncodedWOHeaders As String = (FixedData.Trim & " " & DV.Trim & " " & padding.Trim).Replace("  ", " ")
                If FullCmdEncodedWOHeaders.Length > 0 Then
                    If Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                        ' CAN passes True and the 29-bit flag, while LIN passes False for both.
                        ' For any other channel type, or for empty text, FullCmdBytes stays
                        ' Nothing when it reaches ConvertBytestoString.
                        FullCmdBytes = HexStringToByteForGARVIDEX(FullCmdEncodedWOHeaders, True, (FullCmdEncodedWOHeaders.Length + 1) / 3, Msg.Xmit.Id29bit, Msg.GARVIDEX.ModelType, 8)
                    ElseIf Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                        FullCmdBytes = HexStringToByteForGARVIDEX(FullCmdEncodedWOHeaders, False, (FullCmdEncodedWOHeaders.Length + 1) / 3, False, Msg.GARVIDEX.ModelType, 8)
                    End If
                End If
                ' GARVIDEXMessage and Sent copy the same text, and GARVIDEXDataBytes is parsed back from it,
                ' so all four describe the same frame.
                Msg.Xmit.DataEncoded = TesterCommonFunctions.ConvertBytestoString(FullCmdBytes, True, 0, -1, -1)
                Msg.Xmit.GARVIDEXMessage = Msg.Xmit.DataEncoded
                If Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                    ' GARVIDEXDataBytesLength is passed as the count argument, and CAN and LIN use
                    ' the same settings here as in the first conversion above.
                    Msg.Xmit.GARVIDEXDataBytes = HexStringToByteForGARVIDEX(Msg.Xmit.DataEncoded, True, Msg.Xmit.GARVIDEXDataBytesLength, Msg.Xmit.Id29bit, Msg.GARVIDEX.ModelType, 8)
                ElseIf Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                    Msg.Xmit.GARVIDEXDataBytes = HexStringToByteForGARVIDEX(Msg.Xmit.DataEncoded, False, Msg.Xmit.GARVIDEXDataBytesLength, False, Msg.GARVIDEX.ModelType, 8)
                End If
                Msg.Xmit.Sent = Msg.Xmit.DataEncoded
            End Sub

        End Structure
    End Class
End Class
