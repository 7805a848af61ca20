' Encodes the transmit payload of one LIN, CAN or Extra_CAN message entry from the signal rows
' that feed it, and looks up message entries by port and message name. Each
' Update...UsingCommandsArray method takes one command row and finds its message entry through the
' matching Find function. It then walks every command row of the DUT that shares that row's key
' and encodes each one into the message's DataBytes with EncodeByByte or EncodeByBit. One
' EncodeDecodeParameters value and one Formula string are threaded through that walk, so row order
' in the commands array affects the encoding. After encoding, the byte length is recorded,
' FixCOMMsgPaddingAndHeaderInfo adjusts the message, and the enable flags are applied unless
' DontSetEnable is set.
Option Explicit On

Imports FarPoint.Win
Imports FarPoint.Win.Spread

Imports SoldaBex.TesterCommonFunctions


Partial Public Class ClassGARVIDEX
    Partial Public Class ClassCOMHandler
        Partial Structure DBConfigurationStruct

            ''' <summary>
            ''' Encodes every signal row belonging to the same LIN message as row
            ''' LINCommandsArrayIdx into that message's transmit bytes, and returns the message
            ''' entry's row through MsgCommandsArrayIdx. MsgCommandsArrayIdx is assigned before any
            ''' encoding, so the caller receives the lookup result even when DataToEncodeInMsgFlg is
            ''' False and nothing is encoded.
            ''' </summary>
            Public Sub UpdateLINMsgCommandsArrayUsingLINCommandsArray(ByVal DUTIdx As Integer, ByVal LINCommandsArrayIdx As Integer, ByVal DontSetEnable As Boolean, ByVal EnableFlg As Boolean, ByVal EnableOneShotFlg As Boolean, ByRef MsgCommandsArrayIdx As Integer, ByVal MsgType As RcvAndXmitMsgTypes)
                ' Used only as the source label in the error log entries written when an encode
                ' call reports an error.
                Dim subName As String = "UpdateLINMsgCommandsArrayUsingLINCommandsArray"

                If Not IsNothing(LINCommandsArray) _
                    AndAlso LINCommandsArrayIdx >= 0 AndAlso LINCommandsArrayIdx < LINCommandsArray.Length Then

                    ' Port name, message name, id and 29-bit flag of the source row form the key
                    ' that every row is compared against in the loop below; port and message name
                    ' also select the message entry.
                    Dim id As UInt32 = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Xmit.Id
                    Dim id29bit As Boolean = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.Xmit.Id29Bit
                    Dim GARVIDEXPortName As String = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.GARVIDEX.Port.Name
                    Dim messageName As String = LINCommandsArray(DUTIdx, LINCommandsArrayIdx).Commands.MessageName

                    ' The lookup trims and upper-cases both names, while the row loop below
                    ' compares the untrimmed values directly.
                    MsgCommandsArrayIdx = FindLINMsgsCommandsArrayIdxByPortNameAndMessageName(DUTIdx, GARVIDEXPortName, messageName)

                    ' EncodedStatus is overwritten by each encode call and checked right after it,
                    ' so an error on one row is logged and the loop goes on to the next row.
                    Dim EncodedStatus As TesterCommonFunctions.EncodeByStatus = New TesterCommonFunctions.EncodeByStatus
                    ' Every position field starts at -1 and the type at Unknown, giving each call
                    ' a fresh state; the same value is then handed to every encode call in the
                    ' loop, so matching rows share it.
                    Dim EncodeDecodeParameters As EncodeDecodeParametersStruct
                    EncodeDecodeParameters.ByteIdx = -1
                    EncodeDecodeParameters.StartBit = -1
                    EncodeDecodeParameters.startByteCnt = -1
                    EncodeDecodeParameters.EncodeDecodeByType = EncodeDecodeTypes.Unknown
                    EncodeDecodeParameters.LastByteIdx = -1


                    ' Only messages flagged with DataToEncodeInMsgFlg are encoded; otherwise the
                    ' existing DataBytes stay as they are and only the length, header fix and
                    ' enable steps run.
                    If LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataToEncodeInMsgFlg Then
                        ' Formula is passed to EncodeByByte on each byte-defined row and cleared
                        ' only when a non-matching row is met, so consecutive matching rows share
                        ' one value.
                        Dim Formula As String = ""
                        ' Scans all rows of the DUT from 0, not only those after the source row,
                        ' so the source row itself is encoded too when it lies below
                        ' LINCommandsArray1DimLen.
                        For row As Integer = 0 To LINCommandsArray1DimLen - 1
                            ' A row belongs to this message only when all four key fields equal
                            ' the source row's; a row with the same name but a different id or
                            ' 29-bit flag goes to the gap branch below.
                            If GARVIDEXPortName = LINCommandsArray(DUTIdx, row).Commands.GARVIDEX.Port.Name _
                                AndAlso messageName = LINCommandsArray(DUTIdx, row).Commands.MessageName _
                                AndAlso id = LINCommandsArray(DUTIdx, row).Commands.Xmit.Id _
                                AndAlso id29bit = LINCommandsArray(DUTIdx, row).Commands.Xmit.Id29Bit Then

                                ' DefinedinBytes selects byte-oriented encoding; otherwise Start
                                ' is taken as a bit position and EncodeByBit is used.
                                If LINCommandsArray(DUTIdx, row).Commands.Xmit.DefinedinBytes Then

                                    Dim encodeByByteValuesStruct As EncodeByByteValuesStruct
                                    ' Only the byte path fills DUTIdx and a blank Formula field in
                                    ' the struct, and it copies no Min or Max.
                                    With encodeByByteValuesStruct
                                        .DUTIdx = DUTIdx
                                        .DLC = LINCommandsArray(DUTIdx, row).Commands.Xmit.DLC
                                        .Start = LINCommandsArray(DUTIdx, row).Commands.Xmit.Start
                                        .Length = LINCommandsArray(DUTIdx, row).Commands.Xmit.Length
                                        .ByteOrder = LINCommandsArray(DUTIdx, row).Commands.Xmit.ByteOrder
                                        .EncodeAndDecodeType = LINCommandsArray(DUTIdx, row).Commands.Xmit.EncodeAndDecodeType
                                        .Factor = LINCommandsArray(DUTIdx, row).Commands.Xmit.Factor
                                        .Offset = LINCommandsArray(DUTIdx, row).Commands.Xmit.Offset
                                        .ValueDescriptions = LINCommandsArray(DUTIdx, row).Commands.Xmit.ValueDescriptions
                                        .Formula = ""
                                        .SetValue = LINCommandsArray(DUTIdx, row).Commands.Xmit.Value.Actual
                                    End With
                                    ' The message entry's DataBytes, DataEncoded and
                                    ' DataEncodedLength are the encoder's targets, together with
                                    ' the shared encoding state and Formula that carry over to the
                                    ' next matching row.
                                    EncodedStatus = TesterCommonFunctions.EncodeByByte(encodeByByteValuesStruct, _
                                        EncodeDecodeParameters, _
                                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes, _
                                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncoded, _
                                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncodedLength, _
                                        Formula)
                                    ' A failed encode is logged with its DUT and row, and the loop
                                    ' does not stop. For example, a failure on row 3 of DUT 1 logs
                                    ' details ending in "DUTIdx: 1 Row: 3", and later rows still
                                    ' encode into the same bytes.
                                    If EncodedStatus._Error.Status Then
                                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(subName, _
                                            ClassErrorLog.MiscErrorCodes.ApplicationError, _
                                            "Error : Message {0}", EncodedStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString & " Row: " & row.ToString)
                                    End If
                                Else
                                    ' Bit path: Start becomes StartBit and the encode type becomes
                                    ' ValueType. Min and Max are passed here but not on the byte
                                    ' path, and no Formula is used.
                                    Dim encodeByBitValuesStruct As EncodeByBitValuesStruct
                                    With encodeByBitValuesStruct
                                        .DLC = LINCommandsArray(DUTIdx, row).Commands.Xmit.DLC
                                        .StartBit = LINCommandsArray(DUTIdx, row).Commands.Xmit.Start
                                        .Length = LINCommandsArray(DUTIdx, row).Commands.Xmit.Length
                                        .ByteOrder = LINCommandsArray(DUTIdx, row).Commands.Xmit.ByteOrder
                                        .Factor = LINCommandsArray(DUTIdx, row).Commands.Xmit.Factor
                                        .Offset = LINCommandsArray(DUTIdx, row).Commands.Xmit.Offset
                                        .Min = LINCommandsArray(DUTIdx, row).Commands.Xmit.Min
                                        .Max = LINCommandsArray(DUTIdx, row).Commands.Xmit.Max
                                        .ValueDescriptions = LINCommandsArray(DUTIdx, row).Commands.Xmit.ValueDescriptions
                                        .SetValue = LINCommandsArray(DUTIdx, row).Commands.Xmit.Value.Actual
                                        .ValueType = LINCommandsArray(DUTIdx, row).Commands.Xmit.EncodeAndDecodeType
                                    End With
                                    EncodedStatus = TesterCommonFunctions.EncodeByBit(encodeByBitValuesStruct, _
                                        EncodeDecodeParameters, _
                                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes, _
                                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncoded, _
                                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncodedLength)
                                    If EncodedStatus._Error.Status Then
                                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(subName, _
                                            ClassErrorLog.MiscErrorCodes.ApplicationError, _
                                            "Error : Message {0}", EncodedStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString & " Row: " & row.ToString)
                                    End If
                                End If
                            Else
                                ' Runs for every row outside this message. A startByteCnt above -1
                                ' can only come from an encode call, and it is folded into
                                ' ByteIdx: ByteIdx 2 with startByteCnt 3 becomes 5. startByteCnt
                                ' then returns to -1, so a second gap row adds nothing more.
                                If EncodeDecodeParameters.startByteCnt > -1 Then
                                    EncodeDecodeParameters.ByteIdx += EncodeDecodeParameters.startByteCnt
                                End If
                                EncodeDecodeParameters.startByteCnt = -1
                                Formula = ""
                            End If
                        Next
                    End If

                    ' DataBytesLength is taken after the loop, so it reflects the array as the
                    ' encoders left it, and before FixCOMMsgPaddingAndHeaderInfo receives the
                    ' message; a Nothing array gives 0.
                    If IsNothing(LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes) Then
                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytesLength = 0
                    Else
                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytesLength = LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes.Length
                    End If

                    ' Called after encoding and the length update whether or not any row was
                    ' encoded; MsgType is passed through unchanged.
                    FixCOMMsgPaddingAndHeaderInfo(LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg, MsgType)

                    ' When DontSetEnable is True, Enabled, EnabledOneShot and MsgInc keep their
                    ' values. Otherwise all three are set, and this LIN method is the only update
                    ' here that resets a message counter.
                    If Not DontSetEnable Then
                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Enabled = EnableFlg
                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Commands.EnabledOneShot = EnableOneShotFlg
                        LINMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.LIN.MsgInc = 0
                    End If
                End If

            End Sub

            ''' <summary>
            ''' Sets only Enabled and EnabledOneShot on an existing LIN message entry, with no
            ''' encoding, header fix or MsgInc reset. Nothing changes when DontSetEnable is True, or
            ''' when the index is negative or not below LINMsgCommandsArray.Length.
            ''' </summary>
            Public Sub UpdateLINMsgCommandsArrayUsingEnable(ByVal DUTIdx As Integer, ByVal LINMsgCommandsArrayIdx As Integer, ByVal DontSetEnable As Boolean, ByVal EnableFlg As Boolean, ByVal EnableOneShotFlg As Boolean)
                If Not IsNothing(LINCommandsArray) _
                    AndAlso LINMsgCommandsArrayIdx >= 0 _
                    AndAlso LINMsgCommandsArrayIdx < LINMsgCommandsArray.Length Then

                    If Not DontSetEnable Then
                        LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Enabled = EnableFlg
                        LINMsgCommandsArray(DUTIdx, LINMsgCommandsArrayIdx).Msg.Commands.EnabledOneShot = EnableOneShotFlg
                    End If
                End If
            End Sub
            ''' <summary>
            ''' CAN counterpart of the LIN update, with two differences. It writes SetCANCommandEDL
            ''' and SetCANCommandBRS into the message's _423 EDL and BRS fields, and it resets no
            ''' message counter when enabling. MsgCommandsArrayIdx returns the entry found by port
            ''' and message name.
            ''' </summary>
            Public Sub UpdateCANMsgCommandsArrayUsingCANCommandsArray(ByVal DUTIdx As Integer, ByVal CANCommandsArrayIdx As Integer, ByVal DontSetEnable As Boolean, ByVal EnableFlg As Boolean, ByVal EnableOneShotFlg As Boolean, ByVal SetCANCommandEDL As ClassGARVIDEX.EDL, ByVal SetCANCommandBRS As ClassGARVIDEX.BRS, ByRef MsgCommandsArrayIdx As Integer, ByVal MsgType As RcvAndXmitMsgTypes)
                Dim subName As String = "UpdateCANMsgCommandsArrayUsingCANCommandsArray"

                If Not IsNothing(CANCommandsArray) AndAlso CANCommandsArrayIdx >= 0 AndAlso CANCommandsArrayIdx < CANCommandsArray.Length Then
                    Dim id As UInt32 = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Xmit.Id
                    Dim id29bit As Boolean = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.Xmit.Id29Bit
                    Dim GARVIDEXPortName As String = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.GARVIDEX.Port.Name
                    Dim messageName As String = CANCommandsArray(DUTIdx, CANCommandsArrayIdx).Commands.MessageName

                    ' In this lookup a blank port name matches only a blank port. The source row's
                    ' port name must therefore equal the entry's port apart from case and
                    ' surrounding spaces.
                    MsgCommandsArrayIdx = FindCANMsgsCommandsArrayIdxByPortNameAndMessageName(DUTIdx, GARVIDEXPortName, messageName)

                    Dim EncodedStatus As TesterCommonFunctions.EncodeByStatus = New TesterCommonFunctions.EncodeByStatus
                    Dim EncodeDecodeParameters As EncodeDecodeParametersStruct
                    EncodeDecodeParameters.ByteIdx = -1
                    EncodeDecodeParameters.StartBit = -1
                    EncodeDecodeParameters.startByteCnt = -1
                    EncodeDecodeParameters.EncodeDecodeByType = EncodeDecodeTypes.Unknown
                    EncodeDecodeParameters.LastByteIdx = -1

                    If CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataToEncodeInMsgFlg Then
                        Dim Formula As String = ""
                        ' setEDLandBRS makes the EDL and BRS writes happen once, on the first
                        ' matching row. When no row matches, the message keeps its previous EDL
                        ' and BRS.
                        Dim setEDLandBRS = False
                        For row As Integer = 0 To CANCommandsArray1DimLen - 1
                            If GARVIDEXPortName = CANCommandsArray(DUTIdx, row).Commands.GARVIDEX.Port.Name _
                                AndAlso messageName = CANCommandsArray(DUTIdx, row).Commands.MessageName _
                                AndAlso id = CANCommandsArray(DUTIdx, row).Commands.Xmit.Id _
                                AndAlso id29bit = CANCommandsArray(DUTIdx, row).Commands.Xmit.Id29Bit Then

                                If Not setEDLandBRS Then
                                    CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit._423.EDL = SetCANCommandEDL
                                    CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit._423.BRS = SetCANCommandBRS
                                    setEDLandBRS = True

                                End If
                                ' The byte and bit paths below fill the same fields from
                                ' CANCommandsArray as the LIN method does from its own array.
                                If CANCommandsArray(DUTIdx, row).Commands.Xmit.DefinedinBytes Then
                                    Dim encodeByByteValuesStruct As EncodeByByteValuesStruct
                                    With encodeByByteValuesStruct
                                        .DUTIdx = DUTIdx
                                        .DLC = CANCommandsArray(DUTIdx, row).Commands.Xmit.DLC
                                        .Start = CANCommandsArray(DUTIdx, row).Commands.Xmit.Start
                                        .Length = CANCommandsArray(DUTIdx, row).Commands.Xmit.Length
                                        .ByteOrder = CANCommandsArray(DUTIdx, row).Commands.Xmit.ByteOrder
                                        .EncodeAndDecodeType = CANCommandsArray(DUTIdx, row).Commands.Xmit.EncodeAndDecodeType
                                        .Factor = CANCommandsArray(DUTIdx, row).Commands.Xmit.Factor
                                        .Offset = CANCommandsArray(DUTIdx, row).Commands.Xmit.Offset
                                        .ValueDescriptions = CANCommandsArray(DUTIdx, row).Commands.Xmit.ValueDescriptions
                                        .Formula = ""
                                        .SetValue = CANCommandsArray(DUTIdx, row).Commands.Xmit.Value.Actual
                                    End With
                                    EncodedStatus = TesterCommonFunctions.EncodeByByte(encodeByByteValuesStruct, _
                                        EncodeDecodeParameters, _
                                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes, _
                                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncoded, _
                                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncodedLength, _
                                        Formula)
                                    ' As in the LIN method, an encode error is logged with its DUT
                                    ' and row, and the loop continues with the next row.
                                    If EncodedStatus._Error.Status Then
                                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(subName, _
                                            ClassErrorLog.MiscErrorCodes.ApplicationError, _
                                            "Error : Message {0}", EncodedStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString & " Row: " & row.ToString)
                                    End If
                                Else
                                    Dim encodeByBitValuesStruct As EncodeByBitValuesStruct
                                    With encodeByBitValuesStruct
                                        .DLC = CANCommandsArray(DUTIdx, row).Commands.Xmit.DLC
                                        .StartBit = CANCommandsArray(DUTIdx, row).Commands.Xmit.Start
                                        .Length = CANCommandsArray(DUTIdx, row).Commands.Xmit.Length
                                        .ByteOrder = CANCommandsArray(DUTIdx, row).Commands.Xmit.ByteOrder
                                        .Factor = CANCommandsArray(DUTIdx, row).Commands.Xmit.Factor
                                        .Offset = CANCommandsArray(DUTIdx, row).Commands.Xmit.Offset
                                        .Min = CANCommandsArray(DUTIdx, row).Commands.Xmit.Min
                                        .Max = CANCommandsArray(DUTIdx, row).Commands.Xmit.Max
                                        .ValueDescriptions = CANCommandsArray(DUTIdx, row).Commands.Xmit.ValueDescriptions
                                        .SetValue = CANCommandsArray(DUTIdx, row).Commands.Xmit.Value.Actual
                                        .ValueType = CANCommandsArray(DUTIdx, row).Commands.Xmit.EncodeAndDecodeType
                                    End With
                                    EncodedStatus = TesterCommonFunctions.EncodeByBit(encodeByBitValuesStruct, _
                                        EncodeDecodeParameters, _
                                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes, _
                                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncoded, _
                                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncodedLength)
                                    If EncodedStatus._Error.Status Then
                                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(subName, _
                                            ClassErrorLog.MiscErrorCodes.ApplicationError, _
                                            "Error : Message {0}", EncodedStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString & " Row: " & row.ToString)
                                    End If
                                End If
                            Else
                                ' Same gap handling as the LIN loop: a pending startByteCnt is
                                ' added to ByteIdx and reset to -1, and Formula is cleared.
                                If EncodeDecodeParameters.startByteCnt > -1 Then
                                    EncodeDecodeParameters.ByteIdx += EncodeDecodeParameters.startByteCnt
                                End If
                                EncodeDecodeParameters.startByteCnt = -1
                                Formula = ""
                            End If
                        Next
                    Else
                        ' When the message has no data to encode, this loop still applies EDL and
                        ' BRS from the first row matching message name, id and 29-bit flag. The
                        ' port name is not compared here, so a same-named row on another port also
                        ' qualifies.
                        For row As Integer = 0 To CANCommandsArray1DimLen - 1
                            If messageName = CANCommandsArray(DUTIdx, row).Commands.MessageName _
                                AndAlso id = CANCommandsArray(DUTIdx, row).Commands.Xmit.Id _
                                AndAlso id29bit = CANCommandsArray(DUTIdx, row).Commands.Xmit.Id29Bit Then
                                CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit._423.EDL = SetCANCommandEDL
                                CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit._423.BRS = SetCANCommandBRS
                                ' The first match is enough, because every later match would write
                                ' the same two parameter values.
                                Exit For
                            End If
                        Next
                    End If

                    ' Same length rule as the LIN method: a Nothing DataBytes gives 0, otherwise
                    ' the array's current length.
                    If IsNothing(CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes) Then
                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytesLength = 0
                    Else
                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytesLength = CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes.Length
                    End If

                    FixCOMMsgPaddingAndHeaderInfo(CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg, MsgType)

                    ' Only Enabled and EnabledOneShot change here; no counter is reset for CAN
                    ' entries.
                    If Not DontSetEnable Then
                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Enabled = EnableFlg
                        CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Commands.EnabledOneShot = EnableOneShotFlg
                    End If
                End If
            End Sub
            ''' <summary>
            ''' Extra_CAN counterpart of the CAN update, without EDL or BRS handling. The message
            ''' entry is found by message name alone in DUT row 0 of Extra_CANMsgCommandsArray,
            ''' while command rows are read and encoded for DUTIdx. Byte-defined ASCII rows may
            ''' first seed byte 0 from FixedData.
            ''' </summary>
            Public Sub UpdateExtra_CANMsgCommandsArrayUsingExtra_CANCommandsArray(ByVal DUTIdx As Integer, ByVal Extra_CANCommandsArrayIdx As Integer, ByVal DontSetEnable As Boolean, ByVal EnableFlg As Boolean, ByVal EnableOneShotFlg As Boolean, ByRef MsgCommandsArrayIdx As Integer, ByVal MsgType As RcvAndXmitMsgTypes)
                Dim subName As String = "UpdateExtra_CANMsgCommandsArrayUsingExtra_CANCommandsArray"

                If Not IsNothing(Extra_CANCommandsArray) AndAlso Extra_CANCommandsArrayIdx >= 0 AndAlso Extra_CANCommandsArrayIdx < Extra_CANCommandsArray.Length Then
                    Dim id As UInt32 = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Xmit.Id
                    Dim id29bit As Boolean = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.Xmit.Id29Bit
                    ' The port name plays no part in the lookup below, but it still has to match
                    ' in the row loop.
                    Dim GARVIDEXPortName As String = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.GARVIDEX.Port.Name
                    Dim messageName As String = Extra_CANCommandsArray(DUTIdx, Extra_CANCommandsArrayIdx).Commands.MessageName

                    ' MessageName is the only key here; port, id and DUTIdx do not take part in
                    ' choosing the entry.
                    MsgCommandsArrayIdx = FindExtra_CANMsgsCommandsArrayIdxByMessageName(messageName)

                    Dim EncodedStatus As TesterCommonFunctions.EncodeByStatus = New TesterCommonFunctions.EncodeByStatus
                    Dim EncodeDecodeParameters As EncodeDecodeParametersStruct
                    EncodeDecodeParameters.ByteIdx = -1
                    EncodeDecodeParameters.StartBit = -1
                    EncodeDecodeParameters.startByteCnt = -1
                    EncodeDecodeParameters.EncodeDecodeByType = EncodeDecodeTypes.Unknown
                    EncodeDecodeParameters.LastByteIdx = -1

                    ' Messages flagged with DataToEncodeInMsgFlg are encoded. Unlike CAN, there is
                    ' no separate branch for the False case.
                    If Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataToEncodeInMsgFlg Then
                        Dim Formula As String = ""
                        For row As Integer = 0 To Extra_CANCommandsArray1DimLen - 1
                            If GARVIDEXPortName = Extra_CANCommandsArray(DUTIdx, row).Commands.GARVIDEX.Port.Name _
                                AndAlso messageName = Extra_CANCommandsArray(DUTIdx, row).Commands.MessageName _
                                AndAlso id = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Id _
                                AndAlso id29bit = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Id29Bit Then

                                If Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.DefinedinBytes Then
                                    Dim encodeByByteValuesStruct As EncodeByByteValuesStruct
                                    With encodeByByteValuesStruct
                                        .DUTIdx = DUTIdx
                                        .DLC = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.DLC
                                        .Start = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Start
                                        .Length = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Length
                                        .ByteOrder = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.ByteOrder
                                        .EncodeAndDecodeType = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.EncodeAndDecodeType
                                        .Factor = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Factor
                                        .Offset = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Offset
                                        .ValueDescriptions = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.ValueDescriptions
                                        .Formula = ""
                                        .SetValue = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Value.Actual

                                    End With
                                    ' Before an ASCII byte-defined row is encoded, byte 0 of a
                                    ' non-Nothing DataBytes is overwritten from FixedData when
                                    ' FixedData trims to exactly two characters. A FixedData of
                                    ' one or three characters, or a Nothing DataBytes, skips this
                                    ' step.
                                    If encodeByByteValuesStruct.EncodeAndDecodeType = EncodeDecodeTypes.ASCII _
                                        AndAlso Not IsNothing(Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes) _
                                        AndAlso Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.FixedData.Trim.Length = 2 Then
                                        ' The two characters get the &H prefix, the VB notation
                                        ' for hexadecimal, pass through Val32 and are narrowed
                                        ' with CByte. This runs again for every ASCII byte row of
                                        ' the message and writes the same byte each time.
                                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes(0) = CByte(Val32("&H" & Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.FixedData.Trim))
                                    End If

                                    ' EncodeByByte runs as in the other methods, after byte 0 may
                                    ' have been set from FixedData.
                                    EncodedStatus = TesterCommonFunctions.EncodeByByte(encodeByByteValuesStruct, _
                                        EncodeDecodeParameters, _
                                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes, _
                                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncoded, _
                                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncodedLength, _
                                        Formula)
                                    ' Errors are logged per row and the loop continues, as in the
                                    ' LIN and CAN methods.
                                    If EncodedStatus._Error.Status Then
                                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(subName, _
                                            ClassErrorLog.MiscErrorCodes.ApplicationError, _
                                            "Error : Message {0}", EncodedStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString & " Row: " & row.ToString)
                                    End If
                                Else
                                    Dim encodeByBitValuesStruct As EncodeByBitValuesStruct
                                    With encodeByBitValuesStruct
                                        .DLC = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.DLC
                                        .StartBit = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Start
                                        .Length = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Length
                                        .ByteOrder = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.ByteOrder
                                        .Factor = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Factor
                                        .Offset = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Offset
                                        .Min = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Min
                                        .Max = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Max
                                        .ValueDescriptions = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.ValueDescriptions
                                        .SetValue = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.Value.Actual
                                        .ValueType = Extra_CANCommandsArray(DUTIdx, row).Commands.Xmit.EncodeAndDecodeType
                                    End With
                                    EncodedStatus = TesterCommonFunctions.EncodeByBit(encodeByBitValuesStruct, _
                                        EncodeDecodeParameters, _
                                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes, _
                                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncoded, _
                                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataEncodedLength)
                                    If EncodedStatus._Error.Status Then
                                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(subName, _
                                            ClassErrorLog.MiscErrorCodes.ApplicationError, _
                                            "Error : Message {0}", EncodedStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString & " Row: " & row.ToString)
                                    End If
                                End If
                            Else
                                ' Same gap handling as the LIN loop: a pending startByteCnt is
                                ' folded into ByteIdx, and Formula is cleared.
                                If EncodeDecodeParameters.startByteCnt > -1 Then
                                    EncodeDecodeParameters.ByteIdx += EncodeDecodeParameters.startByteCnt
                                End If
                                EncodeDecodeParameters.startByteCnt = -1
                                Formula = ""
                            End If
                        Next
                    End If

                    ' The length is recorded after the FixedData seeding and all encoding; it is 0
                    ' when DataBytes is Nothing.
                    If IsNothing(Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes) Then
                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytesLength = 0
                    Else
                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytesLength = Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Xmit.DataBytes.Length
                    End If

                    FixCOMMsgPaddingAndHeaderInfo(Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg, MsgType)

                    ' Only Enabled and EnabledOneShot change here; no counter is reset for
                    ' Extra_CAN entries.
                    If Not DontSetEnable Then
                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Enabled = EnableFlg
                        Extra_CANMsgCommandsArray(DUTIdx, MsgCommandsArrayIdx).Msg.Commands.EnabledOneShot = EnableOneShotFlg
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Sets only Enabled and EnabledOneShot on an existing CAN entry, skipping encoding,
            ''' EDL and BRS, and the header fix. Nothing changes when DontSetEnable is True, or when
            ''' the index is negative or not below CANMsgCommandsArray.Length.
            ''' </summary>
            Public Sub UpdateCANMsgCommandsArrayUsingEnable(ByVal DUTIdx As Integer, ByVal CANMsgCommandsArrayIdx As Integer, ByVal DontSetEnable As Boolean, ByVal EnableFlg As Boolean, ByVal EnableOneShotFlg As Boolean)
                If Not IsNothing(CANCommandsArray) _
                    AndAlso CANMsgCommandsArrayIdx >= 0 _
                    AndAlso CANMsgCommandsArrayIdx < CANMsgCommandsArray.Length Then

                    If Not DontSetEnable Then
                        CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Enabled = EnableFlg
                        CANMsgCommandsArray(DUTIdx, CANMsgCommandsArrayIdx).Msg.Commands.EnabledOneShot = EnableOneShotFlg

                    End If
                End If
            End Sub
            ''' <summary>
            ''' Enable-only update for an Extra_CAN entry at row Extra_CANMsgCommandsArrayIdx of
            ''' DUTIdx. Nothing changes when DontSetEnable is True or the index is out of the
            ''' checked range.
            ''' </summary>
            Public Sub UpdateExtra_CANMsgCommandsArrayUsingEnable(ByVal DUTIdx As Integer, ByVal Extra_CANMsgCommandsArrayIdx As Integer, ByVal DontSetEnable As Boolean, ByVal EnableFlg As Boolean, ByVal EnableOneShotFlg As Boolean)
                If Not IsNothing(Extra_CANCommandsArray) _
                    AndAlso Extra_CANMsgCommandsArrayIdx >= 0 _
                    AndAlso Extra_CANMsgCommandsArrayIdx < Extra_CANMsgCommandsArray.Length Then

                    If Not DontSetEnable Then
                        Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Enabled = EnableFlg
                        Extra_CANMsgCommandsArray(DUTIdx, Extra_CANMsgCommandsArrayIdx).Msg.Commands.EnabledOneShot = EnableOneShotFlg
                    End If
                End If
            End Sub
            ''' <summary>
            ''' Returns the first row whose message name, and port name when one is given, match
            ''' after trimming and upper-casing, or -1 when the array is Nothing or no row matches.
            ''' For example, a port name of "  " with message "abc" returns the first row named ABC
            ''' on any port.
            ''' </summary>
            Public Function FindLINMsgsCommandsArrayIdxByPortNameAndMessageName(ByVal DUTIdx As Integer, ByVal GARVIDEXPortName As String, ByVal LINMessageName As String) As Integer
                ' The function name is assigned directly, so -1 stands unless a matching row
                ' overwrites it.
                FindLINMsgsCommandsArrayIdxByPortNameAndMessageName = -1
                If Not IsNothing(LINMsgCommandsArray) Then
                    For row As Integer = 0 To LINMsgCommandsArray1DimLen - 1
                        ' When GARVIDEXCnt is 0, only DUT row 0 is searched and the port name is
                        ' ignored, so DUTIdx has no effect.
                        If Configuration.GARVIDEXCnt = 0 Then
                            If LINMessageName.Trim.ToUpper = LINMsgCommandsArray(0, row).Msg.MessageName.Trim.ToUpper Then
                                FindLINMsgsCommandsArrayIdxByPortNameAndMessageName = row
                                Exit For
                            End If
                        Else
                            ' A port name that trims to empty matches every port, leaving the
                            ' message name to decide alone.
                            If GARVIDEXPortName.Trim.Length = 0 OrElse GARVIDEXPortName.Trim.ToUpper = LINMsgCommandsArray(DUTIdx, row).Msg.GARVIDEX.Port.Name.Trim.ToUpper Then
                                If LINMessageName.Trim.ToUpper = LINMsgCommandsArray(DUTIdx, row).Msg.MessageName.Trim.ToUpper Then
                                    FindLINMsgsCommandsArrayIdxByPortNameAndMessageName = row
                                    Exit For
                                End If
                            End If
                        End If
                    Next row
                End If
            End Function
            ''' <summary>
            ''' Returns the first row whose port name and message name both match after trimming and
            ''' upper-casing, or -1 when the array is Nothing or nothing matches. With GARVIDEXCnt
            ''' above 0, the row for DUTIdx is searched.
            ''' </summary>
            Public Function FindCANMsgsCommandsArrayIdxByPortNameAndMessageName(ByVal DUTIdx As Integer, ByVal GARVIDEXPortName As String, ByVal CANMessageName As String) As Integer
                FindCANMsgsCommandsArrayIdxByPortNameAndMessageName = -1
                If Not IsNothing(CANMsgCommandsArray) Then
                    For row As Integer = 0 To CANMsgCommandsArray1DimLen - 1
                        If Configuration.GARVIDEXCnt = 0 Then
                            ' With GARVIDEXCnt at 0, only DUT row 0 is searched, but the port must
                            ' still match. Unlike the LIN lookup, a blank port name matches only a
                            ' blank port.
                            If GARVIDEXPortName.Trim.ToUpper <> CANMsgCommandsArray(0, row).Msg.GARVIDEX.Port.Name.Trim.ToUpper Then Continue For
                            ' Continue For moves on to the next row, so only a row matching both
                            ' port and name reaches the assignment.
                            If CANMessageName.Trim.ToUpper <> CANMsgCommandsArray(0, row).Msg.MessageName.Trim.ToUpper Then Continue For
                            FindCANMsgsCommandsArrayIdxByPortNameAndMessageName = row
                            Exit For
                        Else
                            If GARVIDEXPortName.Trim.ToUpper = CANMsgCommandsArray(DUTIdx, row).Msg.GARVIDEX.Port.Name.Trim.ToUpper AndAlso _
                                CANMessageName.Trim.ToUpper = CANMsgCommandsArray(DUTIdx, row).Msg.MessageName.Trim.ToUpper Then
                                FindCANMsgsCommandsArrayIdxByPortNameAndMessageName = row
                                Exit For
                            End If
                        End If
                    Next row
                End If
            End Function
            ''' <summary>
            ''' Scans every row of this DUT. Returns -1 when the array is Nothing, when the row
            ''' count is 0, or when no row's CommandsArrayIdx is zero or more.
            ''' </summary>
            Public Function FindLastCANMsgsCommandsArrayIdx(ByVal DUTIdx As Integer) As Integer
                Dim LastCANMsgCommandsArrayIdx As Integer = -1

                If Not IsNothing(CANMsgCommandsArray) Then
                    For row As Integer = 0 To CANMsgCommandsArray1DimLen - 1
                        ' Later qualifying rows overwrite earlier ones and negative ones are
                        ' ignored. For example, values -1, 4, -1, 7, -1 in rows 0 to 4 give 3.
                        If CANMsgCommandsArray(DUTIdx, row).Msg.Commands.CommandsArrayIdx >= 0 Then
                            LastCANMsgCommandsArrayIdx = row
                        End If
                    Next row
                End If

                FindLastCANMsgsCommandsArrayIdx = LastCANMsgCommandsArrayIdx
            End Function
            ''' <summary>
            ''' Searches only DUT row 0 and returns the first row whose trimmed, upper-cased message
            ''' name equals MessageName, or -1 when the array is Nothing or no row matches. For
            ''' example, " msg1 " matches a row named MSG1.
            ''' </summary>
            Public Function FindExtra_CANMsgsCommandsArrayIdxByMessageName(ByVal MessageName As String) As Integer
                FindExtra_CANMsgsCommandsArrayIdxByMessageName = -1
                If Not IsNothing(Extra_CANMsgCommandsArray) Then

                    For row As Integer = 0 To Extra_CANMsgCommandsArray1DimLen - 1
                        If MessageName.Trim.ToUpper <> Extra_CANMsgCommandsArray(0, row).Msg.MessageName.Trim.ToUpper Then Continue For
                        FindExtra_CANMsgsCommandsArrayIdxByMessageName = row
                        Exit For
                    Next row

                End If
            End Function
            ''' <summary>
            ''' Same scan as FindLastCANMsgsCommandsArrayIdx, over Extra_CANMsgCommandsArray. The
            ''' result is the highest row of this DUT whose CommandsArrayIdx is zero or more, and -1
            ''' when the array is Nothing, has no rows, or has no such row.
            ''' </summary>
            Public Function FindLastExtra_CANMsgsCommandsArrayIdx(ByVal DUTIdx As Integer) As Integer
                Dim LastExtra_CANMsgCommandsArrayIdx As Integer = -1

                If Not IsNothing(Extra_CANMsgCommandsArray) Then
                    For row As Integer = 0 To Extra_CANMsgCommandsArray1DimLen - 1
                        ' The scan never stops early, so the whole row range is read and the last
                        ' qualifying row wins.
                        If Extra_CANMsgCommandsArray(DUTIdx, row).Msg.Commands.CommandsArrayIdx >= 0 Then
                            LastExtra_CANMsgCommandsArrayIdx = row
                        End If
                    Next row
                End If

                FindLastExtra_CANMsgsCommandsArrayIdx = LastExtra_CANMsgCommandsArrayIdx
            End Function
        End Structure
    End Class
End Class
