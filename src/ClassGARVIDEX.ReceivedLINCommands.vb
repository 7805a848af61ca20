' Maintains the received-message side of the LIN and CAN configuration tables, which are
' two-dimensional arrays indexed first by DUT and then by entry, with loop bounds taken from the
' matching 1DimLen fields. The methods here toggle CAN signal receive queues and turn a
' space-separated hex response string into a message entry's DataBytes. They also find LIN message
' entries by received ID and fixed data, or LIN commands by a "message/command" link.
' UpdateLINCommandsArrayUsingReceivedMsg decodes a stored LIN message into every LIN command that
' shares its port and message name. It reads Msg.Rcv.DataBytes, so
' StoreLINMsgCommandsArrayDataByIdx must fill that array for the same entry first. RcvCOMMessage
' copies the last response held in Configuration into a result message and raises its validity
' flags step by step.
Imports System.IO.Ports
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.DrawingSpace
Imports FarPoint.Win.Spread.Model
Imports System.Net.Sockets

Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler

        Partial Public Structure DBConfigurationStruct

            ''' <summary>
            ''' Does nothing when CANSignalsArray is Nothing. Otherwise it visits every signal slot
            ''' for the DUT and changes only signals with UseQueue set, setting QueueEnable to
            ''' EnableFlag on each of them.
            ''' </summary>
            Sub EnableOrDisableAllCANSignalsRcvQueues(ByVal DUTIdx As Integer, ByVal EnableFlag As Boolean)
                If Not IsNothing(CANSignalsArray) Then
                    For SignalsArrayIdx As Integer = 0 To CANSignalsArray1DimLen - 1
                        If CANSignalsArray(DUTIdx, SignalsArrayIdx).Signals.UseQueue Then
                            CANSignalsArray(DUTIdx, SignalsArrayIdx).Signals.QueueEnable = EnableFlag
                            ' QueueWasUsed is latched: enabling sets it, but disabling leaves it
                            ' as it was, so it records whether the queue was ever enabled.
                            If EnableFlag Then
                                CANSignalsArray(DUTIdx, SignalsArrayIdx).Signals.QueueWasUsed = True
                            End If
                        End If
                    Next
                End If
            End Sub

            ''' <summary>
            ''' Replaces the message entry's DataBytes with one element per space-separated token of
            ''' the trimmed response text. An out-of-range MsgIdx or a Nothing array leaves
            ''' everything unchanged.
            ''' </summary>
            Sub StoreLINMsgSignalsArrayDataByIdx(ByVal DUTIdx As Integer, ByVal MsgIdx As Integer, ByVal COMRES As ClassCOMMessage)
                If Not IsNothing(LINMsgSignalsArray) Then
                    If MsgIdx >= 0 AndAlso MsgIdx < LINMsgSignalsArray1DimLen Then
                        Dim RcvDataBytesSplit As String() = COMRES.Msg.Rcv.Data.Actual.Trim.Split(" ")
                        ' ReDim without Preserve discards the previous bytes, so the array length
                        ' always equals the token count of this response.
                        ReDim LINMsgSignalsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(RcvDataBytesSplit.Length - 1)
                        For DataBytesIdx As Integer = 0 To RcvDataBytesSplit.Length - 1
                            ' Each token is read as hexadecimal through the "&h" prefix; for
                            ' example "01 A2 FF" gives three elements holding 1, 162 and 255.
                            LINMsgSignalsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(DataBytesIdx) = Val("&h" & RcvDataBytesSplit(DataBytesIdx))
                        Next
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Returns the first entry for the DUT whose expected receive ID equals Id and whose
            ''' fixed data fits the received message, or -1 when none does. Earlier entries
            ''' therefore win over later ones with the same ID.
            ''' </summary>
            Function FindLINMsgCommandsArrayIdxByRcvIDAndData(ByVal DUTIdx As Integer, ByVal Id As UInteger, ByVal RcvData As String, ByVal RcvMsgLIN As RcvMsgStruct) As Integer
                FindLINMsgCommandsArrayIdxByRcvIDAndData = -1
                For LINMsgCommandArrayItem As Integer = 0 To LINMsgCommandsArray1DimLen - 1
                    If LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Rcv.Expected.Id = Id Then
                        ' First rule: when the entry has transmit fixed data, it must be a prefix
                        ' of RcvMsgLIN's expected transmit fixed data. For example, "22 F1"
                        ' (length 5) matches "22 F1 90" through Substring(0, 5). Only the received
                        ' side is upper-cased, so the stored text matches only if it is upper case
                        ' too.
                        If LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Xmit.FixedData.Trim.Length > 0 AndAlso LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Xmit.FixedData.Trim.Length <= RcvMsgLIN.EXP.Msg.Xmit.FixedData.Trim.Length AndAlso RcvMsgLIN.EXP.Msg.Xmit.FixedData.Trim.ToUpper.Substring(0, LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Xmit.FixedData.Trim.Length) = LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Xmit.FixedData.Trim Then
                            ' An entry whose transmit fixed data does not match is skipped
                            ' entirely. The ElseIf branches below need empty transmit fixed data,
                            ' so they cannot catch it.
                            Return LINMsgCommandArrayItem
                        ElseIf LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Xmit.FixedData.Trim.Length = 0 AndAlso LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Rcv.Expected.FixedData.Trim.Length > 0 AndAlso LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Rcv.Expected.FixedData.Trim.Length <= RcvData.Trim.Length AndAlso RcvData.Trim.ToUpper.Substring(0, LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Rcv.Expected.FixedData.Trim.Length) = LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Rcv.Expected.FixedData.Trim Then
                            ' Second rule: with no transmit fixed data, the entry's expected
                            ' receive fixed data must instead be a prefix of the received data
                            ' string.
                            Return LINMsgCommandArrayItem
                        ElseIf LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Xmit.FixedData.Trim.Length = 0 AndAlso LINMsgCommandsArray(DUTIdx, LINMsgCommandArrayItem).Msg.Rcv.Expected.FixedData.Trim.Length = 0 Then
                            ' No fixed data on both xmitted and received messages then just assume any data is ok
                            Return LINMsgCommandArrayItem
                        End If
                    End If
                Next
            End Function

            ''' <summary>
            ''' Scans every entry for the DUT and keeps overwriting the result, so it returns the
            ''' highest index whose CommandsArrayIdx is zero or more. It returns -1 when there is
            ''' none or the array is Nothing.
            ''' </summary>
            Function FindLastLINMsgsCommandsArrayIdx(ByVal DUTIdx As Integer) As Integer
                FindLastLINMsgsCommandsArrayIdx = -1
                If Not IsNothing(LINMsgCommandsArray) Then
                    For ArrayIdx As Integer = 0 To LINMsgCommandsArray1DimLen - 1
                        If LINMsgCommandsArray(DUTIdx, ArrayIdx).Msg.Commands.CommandsArrayIdx >= 0 Then
                            FindLastLINMsgsCommandsArrayIdx = ArrayIdx
                        End If
                    Next
                End If
            End Function

            ''' <summary>
            ''' Works like StoreLINMsgSignalsArrayDataByIdx but writes into the LIN message-commands
            ''' table. UpdateLINCommandsArrayUsingReceivedMsg later decodes from the DataBytes
            ''' filled here.
            ''' </summary>
            Sub StoreLINMsgCommandsArrayDataByIdx(ByVal DUTIdx As Integer, ByVal MsgIdx As Integer, ByVal COMRES As ClassCOMMessage)
                If Not IsNothing(LINMsgCommandsArray) Then
                    If MsgIdx >= 0 AndAlso MsgIdx < LINMsgCommandsArray1DimLen Then
                        Dim RcvDataBytesSplit As String() = COMRES.Msg.Rcv.Data.Actual.Trim.Split(" ")
                        If RcvDataBytesSplit.Length > 0 Then
                            ' The old byte array is discarded; after this call its length equals
                            ' the number of space-separated tokens in the response.
                            ReDim LINMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(RcvDataBytesSplit.Length - 1)
                            For DataBytesIdx As Integer = 0 To RcvDataBytesSplit.Length - 1
                                LINMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(DataBytesIdx) = Val("&h" & RcvDataBytesSplit(DataBytesIdx))
                            Next
                        Else ' Default to 1 byte of 0 if no data was returned
                            ReDim LINMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(0)
                            LINMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(0) = 0
                        End If

                    End If
                End If
            End Sub

            ''' <summary>
            ''' For every LIN command that shares the received message's port name and message name
            ''' (trimmed and case-insensitive), this rebuilds the expected fixed data from the
            ''' actual response, checks it, and decodes the command's value from the message's
            ''' DataBytes into Commands.Rcv.Value. The decode is by bit or by byte depending on
            ''' DefinedinBytes.
            ''' </summary>
            Sub UpdateLINCommandsArrayUsingReceivedMsg(ByVal DUTIdx As Integer, ByVal LINMsgCommandsArrayIdx As Integer)
                If Not IsNothing(LINCommandsArray) Then
                    If LINMsgCommandsArrayIdx >= 0 AndAlso LINMsgCommandsArrayIdx < LINMsgCommandsArray.Length Then
                        ' Built once before the loop, so every matching command's decode call
                        ' receives this same structure, starting with -1 byte and bit positions.
                        Dim LINCommandsReadStruct As New EncodeDecodeParametersStruct With {.ByteIdx = -1, .StartBit = -1, .EncodeDecodeByType = EncodeDecodeByTypes.Normal, .LastByteIdx = -1}
                        For LINCommandsArrayIdx As Integer = 0 To LINCommandsArray1DimLen - 1
                            ' The received text must be strictly longer than the command's fixed
                            ' data. If it is equal or shorter, the command is skipped and none of
                            ' its flags or values change.
                            If LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.GARVIDEX.Port.Name.Trim.ToUpper = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.GARVIDEX.Port.Name.Trim.ToUpper AndAlso LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.MessageName.Trim.ToUpper = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.MessageName.Trim.ToUpper AndAlso LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Length > LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.FixedData.Length Then
                                ' Cleared before any check or decode, so it stays False even when
                                ' the fixed data mismatches or decoding fails.
                                LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Sent = False ' This will indicate that this command had been combined with other similar IDs so do not attempt to send this command
                                Dim RcvFixedDataStr As String = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.FixedData.ToUpper  ' Rcv fixed data string may have X to signify bytes that can be anything and so the original message data must be used to comppare these bytes
                                Dim StartIdx As Integer = 0
                                Dim XIdx As Integer = RcvFixedDataStr.IndexOf("X"c, StartIdx)
                                ' When the pattern contains any X, its first five characters (the
                                ' first two hex bytes in "HH HH" form) are taken from the actual
                                ' response. The rest of the pattern is kept.
                                If XIdx <> -1 AndAlso RcvFixedDataStr.Length >= 5 Then
                                    RcvFixedDataStr = LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(0, 5) + RcvFixedDataStr.Substring(5, RcvFixedDataStr.Length - 5)
                                End If
                                ' Each X found is replaced, together with the character after it,
                                ' by the two characters at the same position in the actual
                                ' response, so "XX" stands for one wildcard byte. For example,
                                ' pattern "62 F1 XX" with response "62 F1 07 88" becomes "62 F1
                                ' 07".
                                Do
                                    StartIdx = RcvFixedDataStr.IndexOf("X"c, StartIdx)
                                    If StartIdx <> -1 Then
                                        ' When the X pair is not at the end, the rest of the
                                        ' pattern after the pair is appended. When it is at the
                                        ' end, nothing follows it.
                                        If RcvFixedDataStr.Length - (StartIdx + 2) > 0 Then
                                            RcvFixedDataStr = RcvFixedDataStr.Substring(0, StartIdx) + LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(StartIdx, 2) + RcvFixedDataStr.Substring(StartIdx + 2, RcvFixedDataStr.Length - (StartIdx + 2))
                                        Else
                                            RcvFixedDataStr = RcvFixedDataStr.Substring(0, StartIdx) + LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(StartIdx, 2)
                                        End If
                                    End If
                                Loop While StartIdx <> -1

                                ' An empty pattern always passes. A pattern longer than the
                                ' response always fails. Otherwise the trimmed pattern must equal
                                ' the response's leading characters of the same length.
                                Dim RcvFixedDataOK As Boolean = False
                                If RcvFixedDataStr.Length = 0 Then
                                    RcvFixedDataOK = True
                                ElseIf RcvFixedDataStr.Length > LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Length Then
                                    RcvFixedDataOK = False
                                Else
                                    If RcvFixedDataStr.Trim = LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(0, RcvFixedDataStr.Length) Then
                                        RcvFixedDataOK = True
                                    End If
                                End If

                                ' Set only when a decode call returns True. A fixed-data mismatch
                                ' still counts as updated, because the value was decoded while the
                                ' error is also recorded.
                                Dim ParamUpdated As Boolean = False ' This flag will be set true if any of the signals defined by the command are updated
                                ' Bit-defined commands pass their start bit, length, byte order,
                                ' scaling, limits and formula to DecodeByBit, with every multiplex
                                ' field set to -2.
                                If Not LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.DefinedinBytes Then
                                    If Not DecodeByBit(New DecodeByBitValuesStruct With {.StartBit = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Start _
                                                    , .ValueType = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.EncodeAndDecodeType _
                                                    , .Multiplex = -2 _
                                                    , .MultiplexorIdx = -2 _
                                                    , .MultiplexStart = -2 _
                                                    , .MultiplexLength = -2 _
                                                    , .Length = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Length _
                                                    , .ByteOrder = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.ByteOrder _
                                                    , .Factor = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Factor _
                                                    , .Offset = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Offset _
                                                    , .Min = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Min _
                                                    , .Max = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Max _
                                                    , .ValueDescriptions = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.ValueDescriptions _
                                                    , .FixDecimalPlacesScaledString = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.FixDecimalPlacesScaledString _
                                                    , .Formula = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Formula _
                                                    , .DataBytes = LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.DataBytes} _
                                                    , LINCommandsReadStruct _
                                                    , LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value) Then
                                        ' After a successful decode, a fixed-data mismatch is
                                        ' flagged as FixedDataMismatch and the text records the
                                        ' transmitted and received IDs and data for diagnosis.
                                        If Not RcvFixedDataOK Then
                                            LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ValueStruct.ErrorTypes.FixedDataMismatch
                                            LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Text = "XmitMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                        ParamUpdated = True
                                    ElseIf Not RcvFixedDataOK Then
                                        ' Decode failed and the fixed data also mismatched: the
                                        ' mismatch type and the context text are still written.
                                        LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ValueStruct.ErrorTypes.FixedDataMismatch
                                        LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Text = "XmitMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                    Else
                                        ' Decode failed but the fixed data matched: only the text
                                        ' is replaced, and the error type is left as the decode
                                        ' set it.
                                        LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Text = "XmitMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                    End If
                                Else
                                    ' Byte-defined commands pass the fixed-data result, DUT index
                                    ' and port name to DecodeByByte along with the message bytes.
                                    If Not DecodeByByte(New DecodeByByteValuesStruct With {.RcvFixedDataValid = RcvFixedDataOK _
                                                    , .DUTIdx = DUTIdx _
                                                    , .Start = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Start _
                                                    , .Length = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Length _
                                                    , .ByteOrder = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.ByteOrder _
                                                    , .EncodeAndDecodeType = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.EncodeAndDecodeType _
                                                    , .Factor = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Factor _
                                                    , .Offset = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Offset _
                                                    , .Min = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Min _
                                                    , .Max = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Max _
                                                    , .ValueDescriptions = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.ValueDescriptions _
                                                    , .Formula = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Formula _
                                                    , .FixDecimalPlacesScaledString = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.FixDecimalPlacesScaledString _
                                                    , .PortName = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.GARVIDEX.Port.Name _
                                                    , .DecodeData = LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.DataBytes _
                                                    } _
                                                    , LINCommandsReadStruct _
                                                    , LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value) Then
                                        If Not RcvFixedDataOK Then
                                            LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ValueStruct.ErrorTypes.FixedDataMismatch
                                            ' In this branch the context is appended with "&="
                                            ' rather than assigned, so it follows whatever text is
                                            ' already in _Error.Text.
                                            LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                        ParamUpdated = True
                                    ElseIf Not RcvFixedDataOK Then
                                        LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ValueStruct.ErrorTypes.FixedDataMismatch
                                        ' Decode failed with a fixed-data mismatch: the type is
                                        ' forced to FixedDataMismatch and the context is appended.
                                        LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                    Else
                                        ' Decode failed but the fixed data matched: the type is
                                        ' left alone and only the context is appended.
                                        LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                    End If
                                End If
                                ' Read is only ever set to True here, never cleared, so an earlier
                                ' True survives a later failed decode.
                                If ParamUpdated Then
                                    LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Read = True
                                End If
                            End If
                        Next
                    End If
                End If
            End Sub

            ''' <summary>
            ''' MsgLink must have the form "message/command". For example, "EngineMsg/Speed" splits
            ''' into "ENGINEMSG" and "SPEED", and these are compared to the upper-cased MessageName
            ''' and CommandName. The first matching command index is returned.
            ''' </summary>
            Function FindLINCommandsArrayIdxByMsgLink(ByVal DUTIdx As Integer, ByVal MsgLink As String) As Integer
                Dim MsgLinkSplit As String() = MsgLink.Trim.ToUpper.Split("/")
                FindLINCommandsArrayIdxByMsgLink = -1
                ' A link with no slash, or with more than one (such as "A/B/C"), yields a part
                ' count other than two, so the result stays -1.
                If MsgLinkSplit.Length = 2 Then
                    For LINCommandsArrayIdx As Integer = 0 To LINCommandsArray1DimLen - 1
                        If LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.MessageName.ToUpper = MsgLinkSplit(0) AndAlso LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.CommandName.ToUpper = MsgLinkSplit(1) Then
                            FindLINCommandsArrayIdxByMsgLink = LINCommandsArrayIdx
                            Exit Function
                        End If
                    Next
                End If
            End Function

            ''' <summary>
            ''' This reads the last response stored in Configuration for the GARVIDEX, DUT offset and
            ''' port held by COMRES, in the slot for the sent message type. COMRES must therefore
            ''' carry these indices before the call. The flags are only ever set to True here, so a
            ''' reused COMRES keeps earlier True values. The result is IdResponseFlg, and it is
            ''' returned unchanged when no response is stored or the channel is neither CAN nor LIN.
            ''' </summary>
            Function RcvCOMMessage(ByRef COMRES As ClassCOMMessage _
                                   , ByVal COMSND As ClassCOMMessage) As Boolean

                ' The CAN and LIN branches run the same checks and differ only in whether the
                ' stored response comes from the CAN or the LIN collection of the port.
                If COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                    ' The stored response is found by GARVIDEX index, DUT offset and port index
                    ' from COMRES, and by the sent message's Type. When nothing is stored, COMRES
                    ' is left untouched.
                    If Not IsNothing(Configuration.GARVIDEX(COMRES.Msg.GARVIDEX.Idx, COMRES.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(COMSND.Msg.Type).ACT) Then
                        COMRES.Msg.Rcv.Actual.Id = Configuration.GARVIDEX(COMRES.Msg.GARVIDEX.Idx, COMRES.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(COMSND.Msg.Type).ACT.Msg.Rcv.Actual.Id
                        COMRES.Msg.Rcv.Data.Actual = Configuration.GARVIDEX(COMRES.Msg.GARVIDEX.Idx, COMRES.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(COMSND.Msg.Type).ACT.Msg.Rcv.Data.Actual
                        ' An expected ID of UInteger.MaxValue passes this test for any received
                        ' ID; any other expected ID must equal the received one.
                        If COMSND.Msg.Rcv.Expected.Id = UInteger.MaxValue OrElse COMRES.Msg.Rcv.Actual.Id = COMSND.Msg.Rcv.Expected.Id Then
                            COMRES.Msg.Rcv.Actual.IdResponseFlg = True
                            ' The fixed data is valid in three cases: the IDs match and no fixed
                            ' data is expected; the IDs match and the fixed bytes validate; or the
                            ' expected ID is MaxValue, the received ID equals the value parsed
                            ' from IdHex, and the fixed bytes validate. For example, IdHex "0x3C"
                            ' becomes "&H3C", which Val32 reads as 60.
                            If (COMRES.Msg.Rcv.Actual.Id = COMSND.Msg.Rcv.Expected.Id AndAlso COMSND.Msg.Rcv.Expected.FixedData.Length = 0) OrElse _
                                        (COMRES.Msg.Rcv.Actual.Id = COMSND.Msg.Rcv.Expected.Id AndAlso ValidateCanMessageResponseFixBytes(COMSND.Msg.Rcv.Expected.FixedData, COMRES.Msg.Rcv.Data.Actual)) OrElse _
                                        (COMSND.Msg.Rcv.Expected.Id = UInteger.MaxValue AndAlso COMRES.Msg.Rcv.Actual.Id = CUInt(Val32(COMSND.Msg.Rcv.Expected.IdHex.Replace("0x", "&H"))) AndAlso ValidateCanMessageResponseFixBytes(COMSND.Msg.Rcv.Expected.FixedData, COMRES.Msg.Rcv.Data.Actual)) Then
                                COMRES.Msg.Rcv.Actual.IdFixedDataResponseValidFlg = True
                                ' The variable-data limit check runs only after the ID and fixed
                                ' data have passed, so IdVariableDataResponseValidFlg implies
                                ' IdFixedDataResponseValidFlg.
                                If ValidateCOMMessageLimits(COMSND.Msg.Rcv.Expected.FixedData, COMRES.Msg.Rcv.Data.Actual, COMRES.Msg.Rcv.Data.Failed, COMRES.Msg.Rcv.Data.ConvertedLimits, COMSND.Msg.Rcv.ForceCheckOfAllLimitsFlg) Then
                                    COMRES.Msg.Rcv.Actual.IdVariableDataResponseValidFlg = True
                                End If
                            End If
                        End If
                    End If
                ElseIf COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                    If Not IsNothing(Configuration.GARVIDEX(COMRES.Msg.GARVIDEX.Idx, COMRES.Msg.GARVIDEX.OffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(COMSND.Msg.Type).ACT) Then
                        COMRES.Msg.Rcv.Actual.Id = Configuration.GARVIDEX(COMRES.Msg.GARVIDEX.Idx, COMRES.Msg.GARVIDEX.OffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(COMSND.Msg.Type).ACT.Msg.Rcv.Actual.Id
                        COMRES.Msg.Rcv.Data.Actual = Configuration.GARVIDEX(COMRES.Msg.GARVIDEX.Idx, COMRES.Msg.GARVIDEX.OffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(COMSND.Msg.Type).ACT.Msg.Rcv.Data.Actual
                        ' Same ID test as the CAN branch, applied to the LIN response.
                        If COMSND.Msg.Rcv.Expected.Id = UInteger.MaxValue OrElse COMRES.Msg.Rcv.Actual.Id = COMSND.Msg.Rcv.Expected.Id Then
                            COMRES.Msg.Rcv.Actual.IdResponseFlg = True
                            ' Same three fixed-data cases as the CAN branch, using the same
                            ' fixed-byte check on the LIN data.
                            If (COMRES.Msg.Rcv.Actual.Id = COMSND.Msg.Rcv.Expected.Id AndAlso COMSND.Msg.Rcv.Expected.FixedData.Length = 0) OrElse _
                                        (COMRES.Msg.Rcv.Actual.Id = COMSND.Msg.Rcv.Expected.Id AndAlso ValidateCanMessageResponseFixBytes(COMSND.Msg.Rcv.Expected.FixedData, COMRES.Msg.Rcv.Data.Actual)) OrElse _
                                        (COMSND.Msg.Rcv.Expected.Id = UInteger.MaxValue AndAlso COMRES.Msg.Rcv.Actual.Id = CUInt(Val32(COMSND.Msg.Rcv.Expected.IdHex.Replace("0x", "&H"))) AndAlso ValidateCanMessageResponseFixBytes(COMSND.Msg.Rcv.Expected.FixedData, COMRES.Msg.Rcv.Data.Actual)) Then
                                COMRES.Msg.Rcv.Actual.IdFixedDataResponseValidFlg = True
                                ' Limits are checked only after the fixed data has passed, as in
                                ' the CAN branch.
                                If ValidateCOMMessageLimits(COMSND.Msg.Rcv.Expected.FixedData, COMRES.Msg.Rcv.Data.Actual, COMRES.Msg.Rcv.Data.Failed, COMRES.Msg.Rcv.Data.ConvertedLimits, COMSND.Msg.Rcv.ForceCheckOfAllLimitsFlg) Then
                                    COMRES.Msg.Rcv.Actual.IdVariableDataResponseValidFlg = True
                                End If
                            End If
                        End If
                    End If
                End If

                ' Only the ID-level flag is returned. Callers read the fixed-data and
                ' variable-data flags from COMRES itself.
                Return COMRES.Msg.Rcv.Actual.IdResponseFlg

            End Function

        End Structure

    End Class

End Class
