' Turns received CAN replies into decoded command values for one device-under-test index. The
' store methods copy a reply's text into a message slot and parse it into bytes. The update
' methods then scan the command table for entries on the same port and message name. They check
' the reply against each entry's fixed-data pattern, filling X wildcards from the reply, decode
' the value by bit or by byte through TesterCommonFunctions, and mark the entry read. A store call
' must come before the update call for the same slot, because decoding reads the DataBytes that
' the store filled. The Extra_ methods run the same flow on a parallel pair of arrays, and the
' flush methods empty per-entry receive queues.
Imports FarPoint.Win.Spread
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread.Model
Partial Public Class ClassGARVIDEX
    Partial Public Class ClassCOMHandler

        Partial Public Structure DBConfigurationStruct

            ''' <summary>
            ''' Copies the received header and data text from COMRES into slot (DUTIdx, MsgIdx),
            ''' rebuilds that slot's DataBytes from the space-separated hex text, and then flags the
            ''' slot as Updated. Example: data "12 AB 0F" becomes DataBytes {18, 171, 15}. An
            ''' unallocated array or an out-of-range MsgIdx leaves everything untouched. DUTIdx is
            ''' used as given, without a check.
            ''' </summary>
            Public Sub StoreCANMsgCommandsArrayDataByIdx(ByVal DUTIdx As Integer, ByVal MsgIdx As Integer, ByVal COMRES As ClassCOMMessage)
                Dim DataValue As String
                Dim DataStrArray() As String
                Dim BytesArrayCount As Integer

                If Not IsNothing(CANMsgCommandsArray) Then
                    ' MsgIdx is checked against CANMsgCommandsArray1DimLen. A negative or
                    ' too-large index makes the call return without storing anything and without
                    ' raising an error.
                    If (MsgIdx >= 0) AndAlso (MsgIdx < CANMsgCommandsArray1DimLen) Then
                        ' The received header is taken from COMRES here, so the IdHex and _423
                        ' flags that the update method reads later reflect this reply.
                        CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.Actual = COMRES.Msg.Rcv.Actual
                        CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.Data.Actual = COMRES.Msg.Rcv.Data.Actual
                        DataValue = COMRES.Msg.Rcv.Data.Actual
                        ' Trim drops outer blanks before the split on single spaces, so each
                        ' space-separated token becomes one byte. Two spaces in a row produce an
                        ' empty token and an extra array entry.
                        DataStrArray = DataValue.Trim().Split(Chr(32))
                        BytesArrayCount = DataStrArray.Length
                        If BytesArrayCount > 0 Then
                            ReDim CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(BytesArrayCount - 1)
                            For Index1 As Integer = 0 To (BytesArrayCount - 1)
                                ' Each token is read as hexadecimal by prefixing "&h" for Val. A
                                ' token whose value exceeds 255, such as "1FF" (511), makes CByte
                                ' raise an OverflowException, which leaves DataBytes partly filled
                                ' and Updated unset.
                                CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(Index1) = CByte(Val("&h" & DataStrArray(Index1)))
                            Next
                            CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.Actual._423 = COMRES.Msg.Rcv.Actual._423
                        Else
                            ReDim CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(0)
                            CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(0) = 0
                        End If
                        ' Updated tells readers of the slot that fresh reply data has been stored.
                        ' It is set only when the index passed the range check.
                        CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Updated = True
                    End If
                End If

            End Sub

            ''' <summary>
            ''' Parses the reply the same way as StoreCANMsgCommandsArrayDataByIdx, but for
            ''' Extra_CANMsgCommandsArray, and copies only the data text. The slot's received header
            ''' (IdHex and the CAN-FD flags) is not refreshed here, so error texts built later by
            ''' UpdateExtra_CANCommandsArrayUsingReceivedMsg show whatever header the slot already
            ''' held.
            ''' </summary>
            Public Sub StoreExtra_CANMsgCommandsArrayDataByIdx(ByVal DUTIdx As Integer, ByVal MsgIdx As Integer, ByVal COMRES As ClassCOMMessage)
                Dim DataValue As String
                Dim DataStrArray() As String
                Dim BytesArrayCount As Integer

                If Not IsNothing(Extra_CANMsgCommandsArray) Then
                    If (MsgIdx >= 0) AndAlso (MsgIdx < Extra_CANMsgCommandsArray1DimLen) Then
                        Extra_CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.Data.Actual = COMRES.Msg.Rcv.Data.Actual
                        DataValue = COMRES.Msg.Rcv.Data.Actual
                        ' Tokens are parsed exactly as in the main store method, and a token above
                        ' FF overflows CByte in the same way.
                        DataStrArray = DataValue.Trim().Split(Chr(32))
                        BytesArrayCount = DataStrArray.Length
                        If BytesArrayCount > 0 Then
                            ReDim Extra_CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(BytesArrayCount - 1)
                            For Index1 As Integer = 0 To (BytesArrayCount - 1)
                                Extra_CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(Index1) = CByte(Val("&h" & DataStrArray(Index1)))
                            Next
                        Else
                            ReDim Extra_CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(0)
                            Extra_CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(0) = 0
                        End If
                        Extra_CANMsgCommandsArray(DUTIdx, MsgIdx).Msg.Updated = True
                    End If
                End If

            End Sub

            ''' <summary>
            ''' Decodes the message stored in slot CANMsgCommandsArrayIdx into CANCommandsArray
            ''' entries of the same DUT. An entry qualifies when its port name matches exactly, its
            ''' message name matches ignoring case, and its FixedData is shorter than the received
            ''' data text. Each such entry gets a fixed-data verdict, CAN-FD flags, a decoded Value
            ''' or error text, and Read when decoding succeeded. The loop does not stop at the first
            ''' match, so several entries can be filled from one reply.
            ''' </summary>
            Public Sub UpdateCANCommandsArrayUsingReceivedMsg(ByVal DUTIdx As Integer, ByVal CANMsgCommandsArrayIdx As Integer)

                Dim EncodeDecodeParameters As EncodeDecodeParametersStruct = Nothing
                Dim MsgMatched As Boolean

                ' The guard tests only CANCommandsArray. CANMsgCommandsArray is read through the
                ' slot index and has to be allocated by the time this runs.
                If Not IsNothing(CANCommandsArray) Then
                    ' Length of a two-dimensional array counts all its elements, so this bound is
                    ' the DUT count times the slots per DUT, not the slot count alone.
                    If (CANMsgCommandsArrayIdx >= 0) AndAlso (CANMsgCommandsArrayIdx < CANMsgCommandsArray.Length) Then
                        ' The decode parameters start at -1 with the Bit type. They are set once
                        ' before the loop and are not reset between matching entries.
                        EncodeDecodeParameters.ByteIdx = -1
                        EncodeDecodeParameters.StartBit = -1
                        EncodeDecodeParameters.EncodeDecodeByType = ClassGARVIDEX.EncodeDecodeByTypes.Bit
                        EncodeDecodeParameters.LastByteIdx = -1
                        MsgMatched = False
                        For CANCommandsArrayIdx As Integer = 0 To (CANCommandsArray1DimLen - 1)
                            ' The length test guarantees the received text is at least one
                            ' character longer than FixedData. That keeps every Substring below
                            ' inside the received text: for an X at position i, where i is less
                            ' than the FixedData length, i + 2 never exceeds the received length.
                            If (CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.GARVIDEX.Port.Name = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.GARVIDEX.Port.Name) AndAlso (CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.MessageName.ToUpper = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.MessageName.ToUpper) AndAlso (CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Length > CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.FixedData.Length) Then
                                ' Sent is cleared for each matched entry, whatever the fixed-data
                                ' verdict or the decode outcome.
                                CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Sent = False
                                Dim FixedData As String
                                Dim Index2 As Integer

                                ' Uppercasing lets a lowercase x in the configured pattern act as
                                ' a wildcard too.
                                FixedData = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.FixedData.ToUpper
                                Index2 = 0
                                ' When the pattern has any wildcard and is at least five
                                ' characters long, its first five characters are taken from the
                                ' reply, so that prefix always agrees with the reply. Example:
                                ' pattern "62 F1 XX 01" and reply "62 F1 90 01 AA" take "62 F1"
                                ' from the reply and continue with " XX 01".
                                If FixedData.IndexOf("X"c, Index2) <> -1 AndAlso FixedData.Length >= 5 Then
                                    FixedData = CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(0, 5) & FixedData.Substring(5, FixedData.Length - 5)
                                End If
                                ' Each X replaces itself and the character after it with the two
                                ' reply characters at the same position, so "XX" stands for one
                                ' hex byte. Continuing the example, the X at index 6 takes "90"
                                ' from the reply, giving "62 F1 90 01". The next search starts
                                ' again from index 6, finds no X, and ends the loop.
                                Do
                                    Index2 = FixedData.IndexOf("X"c, Index2)
                                    If Index2 <> -1 Then
                                        ' An X in the last position has no character after it. In
                                        ' that case the other branch appends two reply characters,
                                        ' so the pattern grows by one. Example: "62 X" becomes "62
                                        ' " plus reply characters 3 and 4, five characters in all.
                                        If (FixedData.Length - (Index2 + 2)) > 0 Then
                                            FixedData = FixedData.Substring(0, Index2) & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(Index2, 2) & FixedData.Substring(Index2 + 2, FixedData.Length - (Index2 + 2))
                                        Else
                                            FixedData = FixedData.Substring(0, Index2) & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(Index2, 2)
                                        End If
                                    End If
                                Loop While Index2 <> -1

                                ' An empty pattern matches any reply. Otherwise the filled pattern
                                ' must equal the reply's leading characters of the same length.
                                ' With "62 F1 90 01" against "62 F1 90 01 AA", the first 11
                                ' characters agree and MsgMatched is True.
                                If FixedData.Length = 0 Then
                                    MsgMatched = True
                                ElseIf (FixedData.Length > CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Length) Then
                                    MsgMatched = False
                                ElseIf FixedData.Trim = CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(0, FixedData.Length) Then
                                    MsgMatched = True
                                Else
                                    MsgMatched = False
                                End If

                                ' The entry takes the reply's bit-rate-switch and
                                ' extended-data-length flags as received, whether or not the fixed
                                ' data matched.
                                CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv._423.BRS = CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual._423.BRS
                                CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv._423.EDL = CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual._423.EDL
                                ' For the GARVIDEX423 model on a port with index 2 or above, the
                                ' flags are written again when the reply reports non-FD framing or
                                ' the normal data rate.
                                If (CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423) AndAlso (CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.GARVIDEX.Port.Idx >= 2) Then
                                    If CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual._423.EDL = ClassGARVIDEX.EDL.NON_CANFD Then
                                        CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv._423.EDL = ClassGARVIDEX.EDL.NON_CANFD
                                    End If
                                    If CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual._423.BRS = ClassGARVIDEX.BRS.Data_Normal Then
                                        CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv._423.BRS = ClassGARVIDEX.BRS.Data_Normal
                                    End If
                                End If

                                ' DecodeByBitResult is set True by a successful decode on either
                                ' the bit path or the byte path. It is the only thing that sets
                                ' Read below.
                                Dim DecodeByBitResult As Boolean
                                DecodeByBitResult = False
                                ' Entries not defined in bytes are decoded bit-wise from the
                                ' slot's DataBytes, with all multiplex fields passed as -2.
                                ' Rcv.Value is handed to the decoder, and the branches below
                                ' inspect its Actual and _Error fields.
                                If Not CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.DefinedinBytes Then
                                    If Not TesterCommonFunctions.DecodeByBit( _
                                    New TesterCommonFunctions.DecodeByBitValuesStruct With { _
                                    .StartBit = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Start, _
                                    .ValueType = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.EncodeAndDecodeType, _
                                    .Multiplex = -2, _
                                    .MultiplexorIdx = -2, _
                                    .MultiplexStart = -2, _
                                    .MultiplexLength = -2, _
                                    .Length = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Length, _
                                    .ByteOrder = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.ByteOrder, _
                                    .Factor = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Factor, _
                                    .Offset = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Offset, _
                                    .Min = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Min, _
                                    .Max = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Max, _
                                    .ValueDescriptions = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.ValueDescriptions, _
                                    .FixDecimalPlacesScaledString = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.FixDecimalPlacesScaledString, _
                                    .Formula = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Formula, _
                                    .DataBytes = CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.DataBytes} _
                                    , EncodeDecodeParameters, CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value) Then
                                        ' After a successful decode with a matching reply, a
                                        ' decoded value of exactly "ACK" gets ":" and the entry's
                                        ' configured FixedData appended, for example "ACK:62 F1 XX
                                        ' 01". The appended text is the configured pattern, not
                                        ' the wildcard-filled copy.
                                        If MsgMatched Then
                                            If CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value.Actual = UCase("ACK") Then
                                                CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value.Actual &= ":" & CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.FixedData
                                            End If
                                        Else
                                            ' A decode still counts as success when the fixed data
                                            ' disagreed. The error type is set and the text is
                                            ' replaced with the transmit and receive IDs and data,
                                            ' yet Read is still set below.
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text = "XmitMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                        DecodeByBitResult = True
                                    Else
                                        ' On decode failure, a mismatch overwrites the error text.
                                        ' With a matching reply, the IDs and data are appended to
                                        ' whatever text the error already holds.
                                        If Not MsgMatched Then
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text = "XmitMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        Else
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ":XmitMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                    End If
                                Else
                                    ' Entries defined in bytes go through DecodeByByte, which also
                                    ' receives the fixed-data verdict and the port name. The bytes
                                    ' come from the same DataBytes array as on the bit path.
                                    If Not TesterCommonFunctions.DecodeByByte( _
                            New TesterCommonFunctions.DecodeByByteValuesStruct With { _
                            .RcvFixedDataValid = MsgMatched, _
                            .DUTIdx = DUTIdx, _
                            .Start = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Start, _
                            .Length = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Length, _
                            .ByteOrder = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.ByteOrder, _
                            .EncodeAndDecodeType = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.EncodeAndDecodeType, _
                            .Factor = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Factor, _
                            .Offset = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Offset, _
                            .Min = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Min, _
                            .Max = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Max, _
                            .ValueDescriptions = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.ValueDescriptions, _
                            .Formula = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Formula, _
                            .FixDecimalPlacesScaledString = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.FixDecimalPlacesScaledString, _
                            .PortName = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.GARVIDEX.Port.Name, _
                            .DecodeData = CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.DataBytes} _
                        , EncodeDecodeParameters, CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value) Then
                                        If MsgMatched Then
                                            ' Adds the same ACK suffix as the bit path, but joined
                                            ' with ": " (a colon and a space).
                                            If CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value.Actual = UCase("ACK") Then
                                                CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value.Actual &= ": " & CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.FixedData
                                            End If
                                        Else
                                            ' Unlike the bit path, a mismatch after a successful
                                            ' byte decode appends the IDs and data to the existing
                                            ' error text behind ": " rather than replacing it.
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                        DecodeByBitResult = True
                                    Else
                                        ' On byte-decode failure the IDs and data are appended in
                                        ' both cases. Only the mismatch case also sets the error
                                        ' type.
                                        If Not MsgMatched Then
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        Else
                                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                    End If
                                End If
                                ' Read is set only after a successful decode. A failed decode
                                ' leaves Read as it was, although Sent was already cleared for the
                                ' entry.
                                If DecodeByBitResult Then
                                    CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Read = True
                                End If

                            End If
                        Next
                    End If
                End If


            End Sub

            ''' <summary>
            ''' Runs the same scan as UpdateCANCommandsArrayUsingReceivedMsg, but over the Extra_
            ''' arrays. Port and message names are compared trimmed and ignoring case, no CAN-FD
            ''' flags are copied, no ACK suffix is added, and error texts on the bit path are
            ''' replaced rather than appended.
            ''' </summary>
            Public Sub UpdateExtra_CANCommandsArrayUsingReceivedMsg(ByVal DUTIdx As Integer, ByVal Extra_CANMsgCommandsArrayIdx As Integer)

                Dim DecodeByBitResult As Boolean
                Dim EncodeDecodeParameters As EncodeDecodeParametersStruct
                Dim FixedData As String
                Dim Index2 As Integer
                Dim MsgMatched As Boolean

                If Not IsNothing(Extra_CANCommandsArray) Then
                    ' As in the main method, Length is the total element count of the
                    ' two-dimensional Extra_CANMsgCommandsArray.
                    If (Extra_CANMsgCommandsArrayIdx >= 0) AndAlso (Extra_CANMsgCommandsArrayIdx < Extra_CANMsgCommandsArray.Length) Then
                        MsgMatched = False
                        EncodeDecodeParameters.ByteIdx = -1
                        EncodeDecodeParameters.StartBit = -1
                        EncodeDecodeParameters.EncodeDecodeByType = ClassGARVIDEX.EncodeDecodeByTypes.Bit
                        EncodeDecodeParameters.LastByteIdx = -1
                        ' EncodeDecodeParameters is set before the loop and is not reset between
                        ' matching entries. MsgMatched is reassigned by the verdict for each
                        ' match.
                        For Extra_CANCommandsArrayIdx As Integer = 0 To (Extra_CANCommandsArray1DimLen - 1)
                            ' Trimming and uppercasing both names lets " port1" match "PORT1"
                            ' here, which the main method's exact port comparison would reject.
                            If (Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.GARVIDEX.Port.Name.Trim.ToUpper = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.GARVIDEX.Port.Name.Trim.ToUpper) AndAlso (Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.MessageName.Trim.ToUpper = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.MessageName.Trim.ToUpper) AndAlso (Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Length > Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.FixedData.Length) Then
                                Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Sent = False
                                FixedData = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.FixedData.ToUpper
                                Index2 = 0
                                ' Wildcard filling and the verdict follow the same rules as the
                                ' main method. These include the five-character prefix taken from
                                ' the reply and the two-character replacement for each X.
                                If FixedData.IndexOf("X"c, Index2) <> -1 AndAlso FixedData.Length >= 5 Then
                                    FixedData = Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(0, 5) & FixedData.Substring(5, FixedData.Length - 5)
                                End If
                                Do
                                    Index2 = FixedData.IndexOf("X"c, Index2)
                                    If Index2 <> -1 Then
                                        If (FixedData.Length - (Index2 + 2)) > 0 Then
                                            FixedData = FixedData.Substring(0, Index2) & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(Index2, 2) & FixedData.Substring(Index2 + 2, FixedData.Length - (Index2 + 2))
                                        Else
                                            FixedData = FixedData.Substring(0, Index2) & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(Index2, 2)
                                        End If
                                    End If
                                Loop While Index2 <> -1

                                If FixedData.Length = 0 Then
                                    MsgMatched = True
                                ElseIf (FixedData.Length > Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Length) Then
                                    MsgMatched = False
                                ElseIf FixedData.Trim = Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual.Substring(0, FixedData.Length) Then
                                    MsgMatched = True
                                Else
                                    MsgMatched = False
                                End If

                                ' DecodeByBitResult is reset for each matching entry, so one
                                ' entry's success never sets Read on another.
                                DecodeByBitResult = False
                                ' Bit-wise decoding uses the same arguments as the main method,
                                ' with all multiplex fields set to -2.
                                If Not Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.DefinedinBytes Then
                                    If Not TesterCommonFunctions.DecodeByBit( _
                            New TesterCommonFunctions.DecodeByBitValuesStruct With { _
                            .StartBit = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Start, _
                            .ValueType = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.EncodeAndDecodeType, _
                            .Multiplex = -2, _
                            .MultiplexorIdx = -2, _
                            .MultiplexStart = -2, _
                            .MultiplexLength = -2, _
                            .Length = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Length, _
                            .ByteOrder = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.ByteOrder, _
                            .Factor = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Factor, _
                            .Offset = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Offset, _
                            .Min = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Min, _
                            .Max = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Max, _
                            .ValueDescriptions = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.ValueDescriptions, _
                            .FixDecimalPlacesScaledString = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.FixDecimalPlacesScaledString, _
                            .Formula = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Formula, _
                            .DataBytes = Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.DataBytes} _
                            , EncodeDecodeParameters, Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value) Then
                                        ' After a successful decode, a mismatch sets the error
                                        ' type and replaces the text. A matching reply leaves
                                        ' Value as the decoder produced it, with no ACK suffix.
                                        If Not MsgMatched Then
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text = "XmitMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                        DecodeByBitResult = True
                                    Else
                                        If Not MsgMatched Then
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text = "XmitMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        Else
                                            ' On decode failure with a matching reply the text is
                                            ' also replaced, so the IDs and data take the place of
                                            ' any text already there. The main method appends in
                                            ' this case.
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text = "XmitMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                    End If
                                Else
                                    ' Byte-wise decoding receives the fixed-data verdict and the
                                    ' port name, as in the main method.
                                    If Not TesterCommonFunctions.DecodeByByte( _
                        New TesterCommonFunctions.DecodeByByteValuesStruct With { _
                        .RcvFixedDataValid = MsgMatched, _
                            .DUTIdx = DUTIdx, _
                            .Start = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Start, _
                            .Length = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Length, _
                            .ByteOrder = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.ByteOrder, _
                            .EncodeAndDecodeType = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.EncodeAndDecodeType, _
                            .Factor = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Factor, _
                            .Offset = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Offset, _
                            .Min = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Min, _
                            .Max = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Max, _
                            .ValueDescriptions = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.ValueDescriptions, _
                            .Formula = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Formula, _
                            .FixDecimalPlacesScaledString = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.FixDecimalPlacesScaledString, _
                            .PortName = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.GARVIDEX.Port.Name, _
                            .DecodeData = Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.DataBytes} _
                        , EncodeDecodeParameters, Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value) Then
                                        ' On mismatch the byte path appends behind ": ", the same
                                        ' as the main method's byte path.
                                        If Not MsgMatched Then
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                        DecodeByBitResult = True
                                    Else
                                        If Not MsgMatched Then
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Type = ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        Else
                                            Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Rcv.Value._Error.Text &= ": XmitMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.IdHex & " XmitData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Xmit.Sent & " : RcvMsgID: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Actual.IdHex & " RcvData: " & Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Rcv.Data.Actual
                                        End If
                                    End If
                                End If
                                ' Read is set only after a successful decode by either decoder.
                                If DecodeByBitResult Then
                                    Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Read = True
                                End If
                            End If
                        Next
                    End If
                End If

            End Sub
            ''' <summary>
            ''' Empties the receive value queue of each CANCommandsArray entry for the DUT that has
            ''' UseQueue set, skipping entries without queues. An unallocated array makes the call
            ''' do nothing.
            ''' </summary>
            Public Sub FlushAllCANCommandsRcvQueues(ByVal DUTIdx As Integer)
                If Not IsNothing(CANCommandsArray) Then
                    For CANCommandsArrayIdx As Integer = 0 To (CANCommandsArray1DimLen - 1)
                        If CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.UseQueue Then
                            CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Rcv.ValueQueue.Clear()
                        End If
                    Next
                End If
            End Sub
            ''' <summary>
            ''' Empties the queued values of each queue-using CANSignalsArray entry for the DUT.
            ''' Entries without UseQueue are skipped, and an unallocated array makes the call do
            ''' nothing.
            ''' </summary>
            Public Sub FlushAllCANSignalsRcvQueues(ByVal DUTIdx As Integer)
                If Not IsNothing(CANSignalsArray) Then
                    For CANSignalsArrayIdx As Integer = 0 To (CANSignalsArray1DimLen - 1)
                        If CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.UseQueue Then
                            CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.ValueQueue.Clear()
                            ' Clearing QueueWasUsed here has no counterpart in the command flush,
                            ' which only empties the queues.
                            CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.QueueWasUsed = False
                        End If
                    Next
                End If
            End Sub


        End Structure

    End Class
End Class
