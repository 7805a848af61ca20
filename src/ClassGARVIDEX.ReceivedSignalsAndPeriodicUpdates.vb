' Keeps per-DUT signal tables and message tables in step with bus traffic, with every table
' indexed as (DUTIdx, row). Received CAN, extra CAN and LIN frames are decoded into each signal
' row that shares the frame's port and ID. In the other direction, signal values are encoded into
' a LIN message's transmit bytes, and the periodic-update methods push data and the enable state
' to the hardware periodic transmissions. The Store methods turn received hex text into the
' DataBytes and FD flags that the decode methods later read, so a frame must be stored before it
' is decoded. The Find methods pick a command row by ID, ID format and fixed data prefixes.
Option Explicit On
Option Strict On

Imports SoldaBex.ClassGARVIDEX.ClassCOMHandler
Imports SoldaBex.ClassGARVIDEX.Ports
Imports SoldaBex.TestForm.TestInfo

Partial Public Class ClassGARVIDEX
    Partial Public Class ClassCOMHandler
        Partial Public Structure DBConfigurationStruct

            'Enable UseQueue

            Public Sub UpdateCANSignalsArrayUsingReceivedMsg(DUTIdx As Integer, CANMsgSignalsArrayIdx As Integer)
                ' The received message is identified by its configured ID, ID format and port
                ' name. A signal row is decoded from this message only when all three match.
                Dim ID As UInteger
                Dim Id29BitFlg As Boolean
                Dim PortName As String

                ' With no signal table loaded the method does nothing. A message index outside the
                ' checked range is also silently ignored.
                If Not IsNothing(CANSignalsArray) Then

                    If CANMsgSignalsArrayIdx >= 0 AndAlso CANMsgSignalsArrayIdx < CANMsgSignalsArray.Length Then
                        ' The match uses the Expected ID configured for the message row, not an ID
                        ' read from the frame.
                        ID = CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Rcv.Expected.Id
                        Id29BitFlg = CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Rcv.Expected.Id29Bit
                        PortName = CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX.Port.Name

                        ' One parameter struct is built per call, starting with -1 and Undefined
                        ' markers. The same instance is handed to every DecodeByBit call in the
                        ' loop below rather than being rebuilt for each row.
                        Dim EncodeDecodeParameters As New EncodeDecodeParametersStruct With {
                    .ByteIdx = -1,
                    .StartBit = -1,
                    .EncodeDecodeByType = EncodeDecodeBy.Undefined,
                    .LastByteIdx = -1
                }

                        ' Scans every signal row of this DUT, so a message that carries several
                        ' signals updates all of them in a single pass. Rows on another port are
                        ' skipped even when the ID is equal.
                        For i = 0 To CANSignalsArray1DimLen - 1
                            If PortName = CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name Then
                                If ID = CANSignalsArray(DUTIdx, i).Signals.Id Then 'Bug 1535 - fix to support same CAN messages with extended and std
                                    ' A standard and an extended frame can share the same numeric
                                    ' ID, for example &H100 in both formats. This flag keeps their
                                    ' signals apart.
                                    If Id29BitFlg = CANSignalsArray(DUTIdx, i).Signals.Id29Bit Then
                                        Dim Multiplex As Integer = CANSignalsArray(DUTIdx, i).Signals.Multiplex
                                        Dim MultiplexorIdx As Integer = CANSignalsArray(DUTIdx, i).Signals.MultiplexorIdx
                                        ' -2 marks "no multiplexor". Only when MultiplexorIdx is 0
                                        ' or more are the start bit and length read from that row
                                        ' of the same DUT's signal table, which holds the
                                        ' multiplexor signal.
                                        Dim MultiplexStart As Integer = -2
                                        Dim MultiplexLength As Integer = -2

                                        If CANSignalsArray(DUTIdx, i).Signals.MultiplexorIdx >= 0 Then
                                            MultiplexStart = CANSignalsArray(DUTIdx, CANSignalsArray(DUTIdx, i).Signals.MultiplexorIdx).Signals.StartBit
                                            MultiplexLength = CANSignalsArray(DUTIdx, CANSignalsArray(DUTIdx, i).Signals.MultiplexorIdx).Signals.Length
                                        End If

                                        'Bug 3016
                                        CANSignalsArray(DUTIdx, i).Signals._423.BRS = CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Rcv.Actual._423.BRS
                                        ' Together with the BRS copy above, this puts the FD flags
                                        ' that StoreCANMsgSignalsArrayDataByIdx saved from the
                                        ' received frame onto each matching signal before its
                                        ' value is decoded.
                                        CANSignalsArray(DUTIdx, i).Signals._423.EDL = CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Rcv.Actual._423.EDL

                                        'Bug 3015
                                        If (CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423) Then
                                            ' On an GARVIDEX423 port with Idx 2 or above, flags still
                                            ' NA after the copy become NON_CANFD and Data_Normal.
                                            ' Other models and ports keep NA.
                                            If (CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Idx >= 2) Then
                                                ' Because the copy happens first, NA here means the
                                                ' received frame itself carried NA for this flag.
                                                If CANSignalsArray(DUTIdx, i).Signals._423.EDL = EDL.NA Then
                                                    CANSignalsArray(DUTIdx, i).Signals._423.EDL = EDL.NON_CANFD
                                                End If
                                                If CANSignalsArray(DUTIdx, i).Signals._423.BRS = BRS.NA Then
                                                    CANSignalsArray(DUTIdx, i).Signals._423.BRS = BRS.Data_Normal
                                                End If
                                            End If
                                        End If

                                        ' A False result from DecodeByBit is the only path to
                                        ' queuing and marking the row Read. A True result leaves
                                        ' Read and the queue unchanged.
                                        If DecodeByBit(New DecodeByBitValuesStruct With {
                                        .StartBit = CANSignalsArray(DUTIdx, i).Signals.StartBit,
                                        .ValueType = CANSignalsArray(DUTIdx, i).Signals.ValueType,
                                        .Multiplex = Multiplex,
                                        .MultiplexorIdx = MultiplexorIdx,
                                        .MultiplexStart = MultiplexStart,
                                        .MultiplexLength = MultiplexLength,
                                        .Length = CANSignalsArray(DUTIdx, i).Signals.Length,
                                        .ByteOrder = CANSignalsArray(DUTIdx, i).Signals.ByteOrder,
                                        .Factor = CANSignalsArray(DUTIdx, i).Signals.Factor,
                                        .Offset = CANSignalsArray(DUTIdx, i).Signals.Offset,
                                        .Min = CANSignalsArray(DUTIdx, i).Signals.Min,
                                        .Max = CANSignalsArray(DUTIdx, i).Signals.Max,
                                        .ValueDescriptions = CANSignalsArray(DUTIdx, i).Signals.ValueDescriptions,
                                        .FixDecimalPlacesScaledString = CANSignalsArray(DUTIdx, i).Signals.FixDecimalPlacesScaledString,
                                        .Formula = CANSignalsArray(DUTIdx, i).Signals.Formula,
                                        .DataBytes = CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Rcv.DataBytes
                                        }, EncodeDecodeParameters, CANSignalsArray(DUTIdx, i).Signals.Value) = False Then

                                            'Enable UseQueue
                                            If CANSignalsArray(DUTIdx, i).Signals.UseQueue Then
                                                ' A value is queued only when UseQueue and
                                                ' QueueEnable are both set, the queue holds fewer
                                                ' than CANSignalsUseQueueMaxCount entries, and the
                                                ' rate timer has run at least
                                                ' CANSignalsUseQueueLogAtRate seconds.
                                                If CANSignalsArray(DUTIdx, i).Signals.QueueEnable Then
                                                    ' This method never removes entries. Once the queue
                                                    ' reaches the maximum count, further decoded values
                                                    ' are not queued until the queue is drained
                                                    ' elsewhere.
                                                    If CANSignalsArray(DUTIdx, i).Signals.ValueQueue.Count < CANSignalsUseQueueMaxCount Then
                                                        ' This check thins the queued values. For example,
                                                        ' with a rate of 0.5 and frames arriving every 100
                                                        ' ms, roughly every fifth decoded value is queued.
                                                        If CANSignalsArray(DUTIdx, i).Signals.ValueQueueLogAtRateTimer.Elapsed.TotalSeconds >= CANSignalsUseQueueLogAtRate Then
                                                            ' The local time is stamped with millisecond
                                                            ' precision onto Value just before it is enqueued,
                                                            ' so the queued value carries the time of the decode
                                                            ' that produced it.
                                                            CANSignalsArray(DUTIdx, i).Signals.Value._Time = Format(Now, "yyyy-MM-dd HH:mm:ss.fff")
                                                            CANSignalsArray(DUTIdx, i).Signals.ValueQueue.Enqueue(CANSignalsArray(DUTIdx, i).Signals.Value)
                                                            ' Restarting the stopwatch makes the next rate
                                                            ' interval count from this enqueue, not from the
                                                            ' previous one.
                                                            CANSignalsArray(DUTIdx, i).Signals.ValueQueueLogAtRateTimer = Stopwatch.StartNew
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' Read is set after every decode that returns False,
                                            ' whether or not the value was queued.
                                            CANSignalsArray(DUTIdx, i).Signals.Read = True
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If

                End If

            End Sub

            ''' <summary>
            ''' Applies the same port, ID and ID-format matching and decoding as the main CAN
            ''' method, but on the Extra tables. It does not copy FD flags and has no value queue,
            ''' so only Value and Read change.
            ''' </summary>
            Public Sub UpdateExtra_CANSignalsArrayForIDUsingReceivedMsg(DUTIdx As Integer, Extra_CANMsgSignalsArrayIdx As Integer)
                Dim ID As UInteger
                Dim Id29BitFlg As Boolean
                Dim PortName As String

                If Not IsNothing(Extra_CANSignalsArray) Then

                    ' The lower-bound and length check guards the reads below. Nothing is done
                    ' when the index fails it.
                    If Extra_CANMsgSignalsArrayIdx >= 0 AndAlso Extra_CANMsgSignalsArrayIdx < Extra_CANMsgSignalsArray.Length Then
                        ID = Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Rcv.Expected.Id
                        Id29BitFlg = Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Rcv.Expected.Id29Bit
                        PortName = Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.GARVIDEX.Port.Name

                        Dim EncodeDecodeParameters As New EncodeDecodeParametersStruct With {
                    .ByteIdx = -1,
                    .StartBit = -1,
                    .EncodeDecodeByType = EncodeDecodeBy.Undefined,
                    .LastByteIdx = -1
                }

                        ' Each Extra signal row whose port, ID and ID format match the received
                        ' message is decoded from that message's stored DataBytes.
                        For i = 0 To Extra_CANSignalsArray1DimLen - 1
                            If PortName = Extra_CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name Then
                                If ID = Extra_CANSignalsArray(DUTIdx, i).Signals.Id Then 'Bug 1535 - fix to support same CAN messages with extended and std
                                    If Id29BitFlg = Extra_CANSignalsArray(DUTIdx, i).Signals.Id29Bit Then
                                        Dim Multiplex As Integer = Extra_CANSignalsArray(DUTIdx, i).Signals.Multiplex
                                        Dim MultiplexorIdx As Integer = Extra_CANSignalsArray(DUTIdx, i).Signals.MultiplexorIdx
                                        Dim MultiplexStart As Integer = -2
                                        Dim MultiplexLength As Integer = -2

                                        ' As in the CAN method, the multiplexor's start bit and
                                        ' length are read from the row that MultiplexorIdx names
                                        ' in the same DUT's Extra table, and stay -2 otherwise.
                                        If Extra_CANSignalsArray(DUTIdx, i).Signals.MultiplexorIdx >= 0 Then
                                            MultiplexStart = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArray(DUTIdx, i).Signals.MultiplexorIdx).Signals.StartBit
                                            MultiplexLength = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArray(DUTIdx, i).Signals.MultiplexorIdx).Signals.Length
                                        End If

                                        If DecodeByBit(New DecodeByBitValuesStruct With {
                                        .StartBit = Extra_CANSignalsArray(DUTIdx, i).Signals.StartBit,
                                        .ValueType = Extra_CANSignalsArray(DUTIdx, i).Signals.ValueType,
                                        .Multiplex = Multiplex,
                                        .MultiplexorIdx = MultiplexorIdx,
                                        .MultiplexStart = MultiplexStart,
                                        .MultiplexLength = MultiplexLength,
                                        .Length = Extra_CANSignalsArray(DUTIdx, i).Signals.Length,
                                        .ByteOrder = Extra_CANSignalsArray(DUTIdx, i).Signals.ByteOrder,
                                        .Factor = Extra_CANSignalsArray(DUTIdx, i).Signals.Factor,
                                        .Offset = Extra_CANSignalsArray(DUTIdx, i).Signals.Offset,
                                        .Min = Extra_CANSignalsArray(DUTIdx, i).Signals.Min,
                                        .Max = Extra_CANSignalsArray(DUTIdx, i).Signals.Max,
                                        .ValueDescriptions = Extra_CANSignalsArray(DUTIdx, i).Signals.ValueDescriptions,
                                        .FixDecimalPlacesScaledString = Extra_CANSignalsArray(DUTIdx, i).Signals.FixDecimalPlacesScaledString,
                                        .Formula = Extra_CANSignalsArray(DUTIdx, i).Signals.Formula,
                                        .DataBytes = Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Rcv.DataBytes
                                        }, EncodeDecodeParameters, Extra_CANSignalsArray(DUTIdx, i).Signals.Value) = False Then
                                            ' Read is set only when DecodeByBit returns False.
                                            Extra_CANSignalsArray(DUTIdx, i).Signals.Read = True
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If

                End If

            End Sub

            ''' <summary>
            ''' Decodes LIN signals from a received LIN message. No ID-format flag takes part in the
            ''' matching; port name and ID decide.
            ''' </summary>
            Public Sub UpdateLINSignalsArrayForIDUsingReceivedMsg(DUTIdx As Integer, LINMsgSignalsArrayIdx As Integer)
                Dim ID As UInteger
                Dim PortName As String

                If Not IsNothing(LINSignalsArray) Then

                    If LINMsgSignalsArrayIdx >= 0 AndAlso LINMsgSignalsArrayIdx < LINMsgSignalsArray.Length Then
                        ID = LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Rcv.Expected.Id
                        PortName = LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.GARVIDEX.Port.Name

                        Dim EncodeDecodeParameters As New EncodeDecodeParametersStruct With {
                    .ByteIdx = -1,
                    .StartBit = -1,
                    .EncodeDecodeByType = EncodeDecodeBy.Undefined,
                    .LastByteIdx = -1
                }

                        For i = 0 To LINSignalsArray1DimLen - 1
                            If PortName = LINSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name Then
                                ' Both the message ID and the signal ID pass through FixLINID
                                ' before they are compared, so rows match on that function's
                                ' result rather than on the raw stored values.
                                If FixLINID(ID) = FixLINID(LINSignalsArray(DUTIdx, i).Signals.Id) Then
                                    Dim Multiplex As Integer = LINSignalsArray(DUTIdx, i).Signals.Multiplex
                                    Dim MultiplexorIdx As Integer = LINSignalsArray(DUTIdx, i).Signals.MultiplexorIdx
                                    Dim MultiplexStart As Integer = -2
                                    Dim MultiplexLength As Integer = -2

                                    ' The multiplexor start bit and length come from the LIN row
                                    ' that MultiplexorIdx names, and stay -2 when the index is
                                    ' negative.
                                    If LINSignalsArray(DUTIdx, i).Signals.MultiplexorIdx >= 0 Then
                                        MultiplexStart = LINSignalsArray(DUTIdx, LINSignalsArray(DUTIdx, i).Signals.MultiplexorIdx).Signals.StartBit
                                        MultiplexLength = LINSignalsArray(DUTIdx, LINSignalsArray(DUTIdx, i).Signals.MultiplexorIdx).Signals.Length
                                    End If

                                    If DecodeByBit(New DecodeByBitValuesStruct With {
                                        .StartBit = LINSignalsArray(DUTIdx, i).Signals.StartBit,
                                        .ValueType = LINSignalsArray(DUTIdx, i).Signals.ValueType,
                                        .Multiplex = Multiplex,
                                        .MultiplexorIdx = MultiplexorIdx,
                                        .MultiplexStart = MultiplexStart,
                                        .MultiplexLength = MultiplexLength,
                                        .Length = LINSignalsArray(DUTIdx, i).Signals.Length,
                                        .ByteOrder = LINSignalsArray(DUTIdx, i).Signals.ByteOrder,
                                        .Factor = LINSignalsArray(DUTIdx, i).Signals.Factor,
                                        .Offset = LINSignalsArray(DUTIdx, i).Signals.Offset,
                                        .Min = LINSignalsArray(DUTIdx, i).Signals.Min,
                                        .Max = LINSignalsArray(DUTIdx, i).Signals.Max,
                                        .ValueDescriptions = LINSignalsArray(DUTIdx, i).Signals.ValueDescriptions,
                                        .FixDecimalPlacesScaledString = LINSignalsArray(DUTIdx, i).Signals.FixDecimalPlacesScaledString,
                                        .Formula = LINSignalsArray(DUTIdx, i).Signals.Formula,
                                        .DataBytes = LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Rcv.DataBytes
                                        }, EncodeDecodeParameters, LINSignalsArray(DUTIdx, i).Signals.Value) = False Then
                                        ' Read is set only when DecodeByBit returns False, as for
                                        ' CAN.
                                        LINSignalsArray(DUTIdx, i).Signals.Read = True
                                    End If
                                End If
                            End If
                        Next

                    End If

                End If

            End Sub

            ''' <summary>
            ''' Builds the transmit frame of the LIN message that owns the given signal row. Every
            ''' signal row sharing that row's ID, ID-format flag and port is encoded into the same
            ''' byte array. The byte length is then recorded and the message is flagged as changed.
            ''' </summary>
            Public Sub UpdateLINMsgSignalsArrayUsingLINSignalsArray(DUTIdx As Integer, LINSignalsArrayIdx As Integer, MsgType As RcvAndXmitMsgTypes)
                Dim MyProcedureName As String = "UpdateLINMsgSignalsArrayUsingLINSignalsArray"
                Dim ID As UInteger
                Dim Id29BitFlg As Boolean
                Dim PortName As String
                Dim MsgNo As Integer
                Dim LINMsgSignalsArrayIdx As Integer

                If Not IsNothing(LINSignalsArray) Then

                    If LINSignalsArrayIdx >= 0 AndAlso LINSignalsArrayIdx < LINSignalsArray.Length Then
                        ID = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.Id
                        Id29BitFlg = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.Id29Bit
                        PortName = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.GARVIDEX.Port.Name
                        MsgNo = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.GARVIDEX.Msg.No
                        ' The owning message row is searched by port, ID and the signal's message
                        ' number, not taken from the signal's MsgSignalsArrayIdx field.
                        LINMsgSignalsArrayIdx = FindLINMsgSignalsArrayIdxByID(DUTIdx, PortName, ID, MsgNo)

                        Dim EncodeByStatus As TesterCommonFunctions.EncodeByStatus = Nothing
                        ' Clearing the transmit bytes makes the frame hold only what the loop
                        ' below encodes. If no row encodes anything, the bytes stay Nothing and
                        ' the length becomes 0.
                        LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataBytes = Nothing

                        Dim SetFlg As Boolean = False
                        ' One parameter struct is shared by all encode calls of this frame, the
                        ' same way the decode methods share theirs.
                        Dim EncodeDecodeParameters As New EncodeDecodeParametersStruct With {
                    .ByteIdx = -1,
                    .StartBit = -1,
                    .startByteCnt = -1,
                    .EncodeDecodeByType = EncodeDecodeBy.Undefined,
                    .LastByteIdx = -1
                }

                        For i = 0 To LINSignalsArray1DimLen - 1
                            If ID = LINSignalsArray(DUTIdx, i).Signals.Id Then
                                If Id29BitFlg = LINSignalsArray(DUTIdx, i).Signals.Id29Bit Then
                                    If PortName = LINSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name Then
                                        ' SetFlg makes the first matching signal row the only
                                        ' source of the message's EDL and BRS transmit flags.
                                        ' Later rows of the same frame do not override them.
                                        If SetFlg = False Then
                                            LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit._423.EDL = LINSignalsArray(DUTIdx, i).Signals._423.EDL
                                            LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit._423.BRS = LINSignalsArray(DUTIdx, i).Signals._423.BRS
                                            SetFlg = True
                                        End If
                                        ' Each matching row encodes its Value.Actual into the
                                        ' shared transmit bytes. The encoded data and its length
                                        ' are passed in the same call, so all three are filled
                                        ' from the same signals.
                                        EncodeByStatus = EncodeByBit(New EncodeByBitValuesStruct With {
                                            .DLC = LINSignalsArray(DUTIdx, i).Signals.DLC,
                                            .StartBit = LINSignalsArray(DUTIdx, i).Signals.StartBit,
                                            .Length = LINSignalsArray(DUTIdx, i).Signals.Length,
                                            .ByteOrder = LINSignalsArray(DUTIdx, i).Signals.ByteOrder,
                                            .Factor = LINSignalsArray(DUTIdx, i).Signals.Factor,
                                            .Offset = LINSignalsArray(DUTIdx, i).Signals.Offset,
                                            .Min = LINSignalsArray(DUTIdx, i).Signals.Min,
                                            .Max = LINSignalsArray(DUTIdx, i).Signals.Max,
                                            .ValueDescriptions = LINSignalsArray(DUTIdx, i).Signals.ValueDescriptions,
                                            .SetValue = LINSignalsArray(DUTIdx, i).Signals.Value.Actual,
                                            .ValueType = LINSignalsArray(DUTIdx, i).Signals.ValueType
                                        }, EncodeDecodeParameters, LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataBytes,
                                            LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataEncoded,
                                            LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataEncodedLength)
                                        ' An encode failure is logged with code -9015, the DUT
                                        ' index and the signal row. The loop then continues, so
                                        ' the remaining signals are still encoded.
                                        If EncodeByStatus._Error.Status Then
                                            LogApplicationError.AddErrorEntry(MyProcedureName, -9015, "Error : Message {0}", EncodeByStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString() & " Row: " & i.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' DataBytesLength follows the array: 0 when it is Nothing, otherwise its
                        ' element count. For example, an 8-byte frame gives 8.
                        If IsNothing(LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataBytes) Then
                            LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataBytesLength = 0
                        Else
                            LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataBytesLength = LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataBytes.Length
                        End If
                        ' ContentUpdated is set even when some rows failed to encode. The
                        ' periodic-update methods treat this flag as a reason to enable the
                        ' hardware periodic again.
                        LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.GARVIDEX.ContentUpdated = True
                    End If

                End If

            End Sub

            ''' <summary>
            ''' Optionally re-encodes the LIN message that owns the signal row, optionally sets its
            ''' software enable flag, and then starts, refreshes or stops the hardware periodic
            ''' transmission to match.
            ''' </summary>
            Public Sub UpdateGARVIDEXPeriodicsUsingLINMsgSignalsArrayAndLINSignalsArrayIdx(DUTIdx As Integer, GARVIDEXClass As ClassGARVIDEX, LINSignalsArrayIdx As Integer, UpdateData As Boolean, DontSetEnable As Boolean, EnableFlg As Boolean, MsgType As RcvAndXmitMsgTypes)
                Dim LINMsgSignalsArrayIdx As Integer = -1

                If Not IsNothing(LINMsgSignalsArray) Then

                    If LINSignalsArrayIdx >= 0 AndAlso LINSignalsArrayIdx < LINSignalsArray.Length Then
                        ' The message row is read directly from the signal's MsgSignalsArrayIdx
                        ' field rather than searched.
                        LINMsgSignalsArrayIdx = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.MsgSignalsArrayIdx

                        ' When UpdateData is set, the encoding runs before the enable decision
                        ' below, so a content change it flags is acted on in this same call.
                        If UpdateData Then
                            UpdateLINMsgSignalsArrayUsingLINSignalsArray(DUTIdx, LINSignalsArrayIdx, MsgType)
                        End If

                        ' With DontSetEnable set, the stored Enabled state is kept and EnableFlg
                        ' is ignored.
                        If Not DontSetEnable Then
                            LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Enabled = EnableFlg
                        End If

                        ' Only messages with XmitByPC_CTL = 0 and XmitByPC_GARVIDEX = 1 are started or
                        ' stopped here. Any other combination leaves the hardware periodic
                        ' untouched.
                        If LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Signals.XmitByPC_CTL = 0 AndAlso LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Signals.XmitByPC_GARVIDEX = 1 Then
                            ' Enabled software state starts the hardware periodic. For example, a
                            ' message already running with ContentUpdated False makes no call,
                            ' while the same message with ContentUpdated True is enabled again
                            ' with the new DataEncoded.
                            If LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Enabled = True Then
                                If LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.GARVIDEX.Enabled = False OrElse LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.GARVIDEX.ContentUpdated = True Then
                                    EnableLINPeriodicMsgByIdx(LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.GARVIDEX, LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.Id, LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.DataEncoded, LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.LIN.Master, LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.Xmit.Time)
                                End If
                            Else
                                ' Disabled software state stops the hardware periodic only if it
                                ' is currently running.
                                If LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.GARVIDEX.Enabled = True Then
                                    DisableLINPeriodicMsgByIdx(LINMsgSignalsArray(DUTIdx, LINMsgSignalsArrayIdx).Msg.GARVIDEX)
                                End If
                            End If
                        End If
                    End If

                End If

            End Sub

            ''' <summary>
            ''' CAN counterpart of the LIN periodic update. It uses the same MsgSignalsArrayIdx
            ''' lookup, enable handling and start/stop decision, with the ID-format flag passed to
            ''' the hardware call.
            ''' </summary>
            Public Sub UpdateGARVIDEXPeriodicsUsingCANMsgSignalsArrayAndCANSignalsArrayIdx(DUTIdx As Integer, GARVIDEXClass As ClassGARVIDEX, CANSignalsArrayIdx As Integer, UpdateData As Boolean, DontSetEnable As Boolean, EnableFlg As Boolean, MsgType As RcvAndXmitMsgTypes)
                Dim CANMsgSignalsArrayIdx As Integer = -1

                If Not IsNothing(CANMsgSignalsArray) Then

                    If CANSignalsArrayIdx >= 0 AndAlso CANSignalsArrayIdx < CANSignalsArray.Length Then
                        CANMsgSignalsArrayIdx = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.MsgSignalsArrayIdx

                        If UpdateData Then
                            ' With UpdateData set, the message is first refreshed from the signal
                            ' row and only then is its data-byte step run with MsgType. The enable
                            ' decision below always sees the result of both steps.
                            UpdateCANMsgSignalsArrayUsingCANSignalsArray(DUTIdx, CANSignalsArrayIdx)
                            UpdateCANMsgSignalsArrayUsingCANSignalsArrayDataBytes(DUTIdx, CANSignalsArrayIdx, MsgType)
                        End If

                        If Not DontSetEnable Then
                            ' Skipped when DontSetEnable is True, which keeps the stored enable
                            ' state.
                            CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Enabled = EnableFlg
                        End If

                        ' Same gating as for LIN: only XmitByPC_CTL = 0 with XmitByPC_GARVIDEX = 1, and
                        ' enable again only when not running or when the content changed.
                        If CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Signals.XmitByPC_CTL = 0 AndAlso CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Signals.XmitByPC_GARVIDEX = 1 Then
                            If CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Enabled = True Then
                                If CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX.Enabled = False OrElse CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX.ContentUpdated = True Then
                                    ' The hardware periodic is started with the transmit ID,
                                    ' ID-format flag, encoded data and period held in the message
                                    ' row.
                                    EnableCANPeriodicMsgByIdx(CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX, CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.Id, CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.Id29bit, CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.DataEncoded, CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.Time)
                                End If
                            Else
                                If CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX.Enabled = True Then
                                    DisableCANPeriodicMsgByIdx(CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX)
                                End If
                            End If
                        End If
                    End If

                End If

            End Sub

            ''' <summary>
            ''' Same flow as the CAN periodic update, applied to the Extra tables and their own
            ''' update methods.
            ''' </summary>
            Public Sub UpdateGARVIDEXPeriodicsUsingExtra_CANMsgSignalsArrayAndExtra_CANSignalsArrayIdx(DUTIdx As Integer, GARVIDEXClass As ClassGARVIDEX, Extra_CANSignalsArrayIdx As Integer, UpdateData As Boolean, DontSetEnable As Boolean, EnableFlg As Boolean, MsgType As RcvAndXmitMsgTypes)
                Dim Extra_CANMsgSignalsArrayIdx As Integer = -1

                If Not IsNothing(Extra_CANMsgSignalsArray) Then

                    If Extra_CANSignalsArrayIdx >= 0 AndAlso Extra_CANSignalsArrayIdx < Extra_CANSignalsArray.Length Then
                        Extra_CANMsgSignalsArrayIdx = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.MsgSignalsArrayIdx

                        If UpdateData Then
                            ' Both Extra update steps run in this order before the enable
                            ' decision, mirroring the CAN method.
                            UpdateExtra_CANMsgSignalsArrayUsingExtra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx)
                            UpdateExtra_CANMsgSignalsArrayUsingExtra_CANSignalsArrayDataBytes(DUTIdx, Extra_CANSignalsArrayIdx, MsgType)
                        End If

                        If Not DontSetEnable Then
                            Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Enabled = EnableFlg
                        End If

                        ' Only XmitByPC_CTL = 0 with XmitByPC_GARVIDEX = 1 reaches the hardware
                        ' calls. Any other pair leaves the Extra periodic untouched.
                        If Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Signals.XmitByPC_CTL = 0 AndAlso Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Signals.XmitByPC_GARVIDEX = 1 Then
                            If Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Enabled = True Then
                                ' Re-enable when the hardware side is not running or the content
                                ' changed, as for CAN.
                                If Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.GARVIDEX.Enabled = False OrElse Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.GARVIDEX.ContentUpdated = True Then
                                    EnableCANPeriodicMsgByIdx(Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.GARVIDEX, Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit.Id, Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit.Id29bit, Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit.DataEncoded, Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit.Time)
                                End If
                            Else
                                If Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.GARVIDEX.Enabled = True Then
                                    DisableCANPeriodicMsgByIdx(Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.GARVIDEX)
                                End If
                            End If
                        End If
                    End If

                End If

            End Sub

            ''' <summary>
            ''' Converts the received data text into bytes for a CAN message row. The text is
            ''' trimmed, split on single spaces, and each token is read as hex. For example, "01 A2
            ''' FF" becomes three bytes: 1, 162 and 255.
            ''' </summary>
            Public Sub StoreCANMsgSignalsArrayDataByIdx(DUTIdx As Integer, MsgIdx As Integer, COMRES As ClassCOMMessage)
                If Not IsNothing(CANMsgSignalsArray) Then
                    ' The index is checked against the per-DUT row count. Nothing is stored when
                    ' it falls outside that count.
                    If MsgIdx >= 0 AndAlso MsgIdx < CANMsgSignalsArray1DimLen Then
                        Dim DataStringByte() As String = COMRES.Msg.Rcv.Data.Actual.Trim.Split(" "c)
                        ' The byte array is resized to the token count, so the previous frame's
                        ' length never carries over.
                        ReDim CANMsgSignalsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(DataStringByte.Length - 1)
                        For i = 0 To DataStringByte.Length - 1
                            CANMsgSignalsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(i) = CByte(Val("&h" & DataStringByte(i)))
                        Next
                        ' The received FD flags are saved next to the bytes.
                        ' UpdateCANSignalsArrayUsingReceivedMsg later copies them onto each
                        ' decoded signal.
                        CANMsgSignalsArray(DUTIdx, MsgIdx).Msg.Rcv.Actual._423 = COMRES.Msg.Rcv.Actual._423
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Extra-table copy of the CAN store: it converts the same hex text into DataBytes and
            ''' saves the received FD flags the same way.
            ''' </summary>
            Public Sub StoreExtra_CANMsgSignalsArrayDataByIdx(DUTIdx As Integer, MsgIdx As Integer, COMRES As ClassCOMMessage)
                If Not IsNothing(Extra_CANMsgSignalsArray) Then
                    If MsgIdx >= 0 AndAlso MsgIdx < Extra_CANMsgSignalsArray1DimLen Then
                        Dim DataStringByte() As String = COMRES.Msg.Rcv.Data.Actual.Trim.Split(" "c)
                        ' The array is resized to the token count before it is filled, as in the
                        ' CAN version.
                        ReDim Extra_CANMsgSignalsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(DataStringByte.Length - 1)
                        For i = 0 To DataStringByte.Length - 1
                            Extra_CANMsgSignalsArray(DUTIdx, MsgIdx).Msg.Rcv.DataBytes(i) = CByte(Val("&h" & DataStringByte(i)))
                        Next
                        Extra_CANMsgSignalsArray(DUTIdx, MsgIdx).Msg.Rcv.Actual._423 = COMRES.Msg.Rcv.Actual._423
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Returns the first command row whose expected ID and ID format match, and which
            ''' either has both fixed-data prefixes matching the start of the trimmed, upper-cased
            ''' data or has both fixed-data fields empty. Returns -1 when no row qualifies.
            ''' </summary>
            Public Function FindCANMsgCommandsArrayIdxByRcvIDAndData(DUTIdx As Integer, Id As UInteger, Id29BitFlg As Boolean,
                                                                    ByVal RcvData As String, ByVal XmitData As String) As Integer
                Dim i As Integer
                Dim CANMsgCommandsArrayItem As CANMsgCommandStruct

                ' -1 stays the result unless the loop exits early.
                FindCANMsgCommandsArrayIdxByRcvIDAndData = -1 'Not found
                For i = 0 To CANMsgCommandsArray1DimLen - 1
                    CANMsgCommandsArrayItem = CANMsgCommandsArray(DUTIdx, i)
                    If CANMsgCommandsArrayItem.Msg.Rcv.Expected.Id = Id AndAlso CANMsgCommandsArrayItem.Msg.Rcv.Expected.Id29Bit = Id29BitFlg Then
                        ' Worked example: Xmit FixedData "10 01" with XmitData "10 01 00" compares
                        ' Substring(0, 5) = "10 01" and matches. The length checks come first, so
                        ' Substring is never asked for more characters than the data holds.
                        If CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Length > 0 AndAlso CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Length <= XmitData.Trim.Length AndAlso XmitData.Trim.ToUpper.Substring(0, CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Length) = CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Trim AndAlso CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Length > 0 AndAlso CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Length <= RcvData.Trim.Length AndAlso RcvData.Trim.ToUpper.Substring(0, CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Length) = CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Trim Then
                            Exit For
                        ElseIf (CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Length = 0) AndAlso (CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Trim.Length = 0) Then
                            Exit For
                        End If
                    End If
                Next
                ' After Exit For, i points at the matching row. When the loop runs to the end, i
                ' equals the row count and the result stays -1; that includes a row count of 0.
                If i < CANMsgCommandsArray1DimLen Then
                    FindCANMsgCommandsArrayIdxByRcvIDAndData = i
                End If
            End Function

            ''' <summary>
            ''' Same search over the Extra command table, except that the fixed-data fields are
            ''' trimmed before every length check and before the Substring length is taken.
            ''' </summary>
            Public Function FindExtra_CANMsgCommandsArrayIdxByRcvIDAndData(DUTIdx As Integer, Id As UInteger, Id29BitFlg As Boolean,
                                                                    ByVal RcvData As String, ByVal XmitData As String) As Integer
                Dim i As Integer
                Dim Extra_CANMsgCommandsArrayItem As Extra_CANMsgCommandStruct

                FindExtra_CANMsgCommandsArrayIdxByRcvIDAndData = -1 'Not found
                For i = 0 To Extra_CANMsgCommandsArray1DimLen - 1
                    Extra_CANMsgCommandsArrayItem = Extra_CANMsgCommandsArray(DUTIdx, i)
                    If Extra_CANMsgCommandsArrayItem.Msg.Rcv.Expected.Id = Id AndAlso Extra_CANMsgCommandsArrayItem.Msg.Rcv.Expected.Id29Bit = Id29BitFlg Then
                        ' Both prefixes must be non-empty after trimming, no longer than the
                        ' trimmed data, and equal to its upper-cased start.
                        If Extra_CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Trim.Length > 0 AndAlso Extra_CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Trim.Length <= XmitData.Trim.Length AndAlso XmitData.Trim.ToUpper.Substring(0, Extra_CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Trim.Length) = Extra_CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Trim AndAlso Extra_CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Trim.Length > 0 AndAlso Extra_CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Trim.Length <= RcvData.Trim.Length AndAlso RcvData.Trim.ToUpper.Substring(0, Extra_CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Trim.Length) = Extra_CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Trim Then
                            Exit For
                        ElseIf (Extra_CANMsgCommandsArrayItem.Msg.Xmit.FixedData.Trim.Length = 0) AndAlso (Extra_CANMsgCommandsArrayItem.Msg.Rcv.Expected.FixedData.Trim.Length = 0) Then
                            Exit For
                        End If
                    End If
                Next
                ' i is below the row count only after Exit For. Otherwise the -1 default is
                ' returned.
                If i < Extra_CANMsgCommandsArray1DimLen Then
                    FindExtra_CANMsgCommandsArrayIdxByRcvIDAndData = i
                End If
            End Function

        End Structure
    End Class

End Class
