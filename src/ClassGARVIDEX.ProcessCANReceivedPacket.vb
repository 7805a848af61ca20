' Handles one received CAN frame for the message slot selected by the DUT indices, the frame's
' port and MsgTypeIdx, after it has been matched against the slot's pending expected Id. The
' handler sorts the frame into one of several paths. A multi-frame first frame triggers a
' flow-control transmit and starts a Hold buffer. Consecutive frames are appended to Hold until
' the declared length is reached. DTC-by-status-mask frames accumulate in DTCHold until a
' terminating prefix arrives, and any other frame is decoded as a single response. All paths share
' the configuration slot's EXP and ACT fields, with Expected.Id set to UInt32.MaxValue as the
' "nothing pending" marker and Hold access guarded by RcvMsgHoldSync.
Imports System.Threading
Imports FarPoint.Win.Spread


Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler


#Region "Class functions"


        ''' <summary>
        ''' Returns True only when the frame passed the entry filter and was consumed here, whatever
        ''' path it took afterwards. PacketValidFlg is set to False on the paths that finish or drop
        ''' a response; the caller's timer is restarted on the paths that expect more frames.
        ''' </summary>
        Private Function ProcessCANRcvrPacket(COMRES As ClassCOMMessage, MsgTypeIdx As Integer, ByRef PacketValidFlg As Boolean, ByRef ReaderSubTimer As Stopwatch) As Boolean


            ' Default result: frames that fail the entry filter are left for the caller to handle
            ' elsewhere.
            ProcessCANRcvrPacket = False

            ' The entry filter needs valid indices, a configured EXP message and a pending
            ' expected Id (not the MaxValue sentinel) equal to the received Id. It also needs
            ' CheckFixedBytesForMatch to return False for the trimmed data against the expected
            ' Mask.
            If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 AndAlso Not IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP) AndAlso
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id <> UInt32.MaxValue AndAlso
                                COMRES.Msg.Rcv.Actual.Id = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id AndAlso
                                Not CheckFixedBytesForMatch(COMRES.Msg.Rcv.Data.Actual.Trim, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Mask) Then




                ' An empty payload skips classification and falls to the Else at the end, which
                ' clears the pending Id.
                If COMRES.Msg.Rcv.Data.Actual.Length > 0 Then

                    Dim RcvFlowControlPacket As GARVIDEX_CommandContentStruct
                    Dim FlowControlIdx As Integer = MsgTypeIdx
                    Dim IsFlowControlID As Boolean = False
                    ' Holds the flow-control packet text configured for the matching receive Id;
                    ' stays empty when no entry matches.
                    Dim IsFlowControlPacketToSend As String = ""


                    ' The first RcvFlowControlIDArray entry whose Id equals the received Id wins.
                    ' A packet text of "NONE" (any case) stops the search without marking the
                    ' frame as flow-controlled, so no flow control is sent for that Id.
                    If Not IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvFlowControlIDArray) Then
                        For ctr As Integer = 0 To Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvFlowControlIDArray.Length - 1
                            If COMRES.Msg.Rcv.Actual.Id = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvFlowControlIDArray(ctr).Id Then
                                IsFlowControlPacketToSend = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvFlowControlIDArray(ctr).FlowControlPacket
                                If IsFlowControlPacketToSend.ToUpper = "NONE" Then
                                    Exit For
                                Else
                                    IsFlowControlID = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If


                    ' First-frame test: the data is hex bytes each taking three characters ("10 14
                    ' 62 "), so 24 characters is eight bytes. A leading byte from "10" to "1F",
                    ' compared as text, marks an ISO 15765-2 first frame whose low nibble starts
                    ' the payload length.
                    If Not Configuration.DisableMultiframePacketDetection AndAlso IsFlowControlID AndAlso
                        COMRES.Msg.Rcv.Data.Actual.Length >= 24 AndAlso
                        COMRES.Msg.Rcv.Data.Actual.Substring(0, 2) >= "10" AndAlso
                        COMRES.Msg.Rcv.Data.Actual.Substring(0, 2) <= "1F" Then

                        ' Builds the flow-control reply on the same port and message type, taking
                        ' its Id, extended-Id flag, EDL/BRS flags and TX_DL from the slot's Flow
                        ' and Xmit settings.
                        Dim XmitMesg As New ClassCOMMessage(_GARVIDEXIdx)
                        XmitMesg.Msg.GARVIDEX = COMRES.Msg.GARVIDEX
                        XmitMesg.Msg.Type = MsgTypeIdx
                        XmitMesg.Msg.Xmit.Id = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Flow.Id
                        XmitMesg.Msg.Xmit.IdHex = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Flow.IdHex
                        XmitMesg.Msg.Xmit.IdHexPadded = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Flow.IdHexPadded
                        XmitMesg.Msg.Xmit.Id29bit = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Flow.Id29Bit
                        XmitMesg.Msg.Xmit._423.EDL = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Xmit._423.EDL
                        XmitMesg.Msg.Xmit._423.BRS = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Xmit._423.BRS
                        XmitMesg.Msg.TX_DL = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.TX_DL


                        ' Starts from the shared flow-control command template; the per-Id packet
                        ' text, if any, overrides its ReplaceNamesValues.
                        RcvFlowControlPacket = Configuration.CAN_CMD.RcvFlowControlMsg


                        If IsFlowControlPacketToSend.Length > 0 Then
                            RcvFlowControlPacket.ReplaceNamesValues = IsFlowControlPacketToSend
                        End If

                        ' The reply is only sent, and reassembly only started, if the command
                        ' lookup for the current model fills the transmit message.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(XmitMesg.Msg.GARVIDEX, RcvFlowControlPacket, XmitMesg.Msg.Xmit.GARVIDEXMessage, XmitMesg.Msg.Xmit.GARVIDEXMessageLength, XmitMesg.Msg.Xmit.GARVIDEXDataBytes, XmitMesg.Msg.Xmit.GARVIDEXDataBytesLength) Then


                            ' Seeds the reassembly buffer with the first frame and a trailing
                            ' space so appended frames keep the "XX " spacing. Hold.Idx = 1 means
                            ' the next accepted consecutive frame must start with "21".
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data = COMRES.Msg.Rcv.Data.Actual.Trim + " "
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Idx = 1


                            ' Clears any encoded data so the transmit is built only from the
                            ' looked-up command in FixedData.
                            XmitMesg.Msg.Xmit.DataEncoded = ""
                            XmitMesg.Msg.Xmit.DataEncodedLength = 0
                            XmitMesg.Msg.Xmit.FixedData = XmitMesg.Msg.Xmit.GARVIDEXMessage

                            '--- Set header information for xmit message
                            DBConfiguration.FixCOMMsgPaddingAndHeaderInfo(XmitMesg.Msg, XmitMesg.Msg.Type)

                            XmitMesg.Msg.TimeStamp = Format(Now, "HH:mm:ss.fff")
                            XmitMesg.Msg.DateStamp = Format(Now, "MM/dd/yyyy")


                            ' XmitFlowControlDelayTime is in seconds; multiplying by 1000 gives
                            ' the Sleep argument in milliseconds, e.g. 0.005 becomes 5 ms.
                            Thread.Sleep(Val(DBConfiguration.XmitFlowControlDelayTime * 1000))

                            ' The received first frame is logged as packet 0 before the
                            ' flow-control frame goes out, so the log keeps the on-bus order.
                            COMRES.Msg.Protect = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Protect
                            COMRES.Msg.PacketIdx = 0
                            COMRES.Msg.Rcv.Expected.FixedData = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.FixedData
                            LogCOMMessage(COMRES, False)

                            SendGARVIDEXMessage(XmitMesg)
                        End If

                        ' Restarted even when no flow control was sent, giving the caller a fresh
                        ' wait for the next frame.
                        ReaderSubTimer = Stopwatch.StartNew

                    ElseIf COMRES.Msg.Rcv.Actual.Id = DBConfiguration.CANDTCbyStatusMaskRcvId AndAlso COMRES.Msg.Rcv.Data.Actual.Length >= 2 AndAlso
                            DBConfiguration.CANDTCbyStatusMaskTermination.Length >= 2 AndAlso COMRES.Msg.Rcv.Data.Actual.Substring(0, 2) >= DBConfiguration.CANDTCbyStatusMaskTermination.Substring(0, 2) Then
                        ' The full-prefix test uses the same configured termination that the
                        ' branch condition compared.
                        If COMRES.Msg.Rcv.Data.Actual.Length >= DBConfiguration.CANDTCbyStatusMaskTermination.Length AndAlso
                            COMRES.Msg.Rcv.Data.Actual.Substring(0, DBConfiguration.CANDTCbyStatusMaskTermination.Length) = DBConfiguration.CANDTCbyStatusMaskTermination Then

                            ' A frame with the full termination prefix is appended as the last
                            ' piece. The whole DTCHold text then replaces this frame's data, so
                            ' ACT and the decoder see the joined response.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Data += COMRES.Msg.Rcv.Data.Actual.Trim + " "
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Idx += 1
                            COMRES.Msg.Rcv.Data.Actual = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Data


                            ' Emptied after use so the next DTC request starts a new accumulation.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Data = ""

                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT = COMRES


                            ' Only message type 7 is decoded here; for other types the joined
                            ' response is stored in ACT without decoding.
                            If MsgTypeIdx = 7 Then
                                DecodeCANCommandRcvrPacket(_GARVIDEXIdx, COMRES, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Xmit.DataEncoded, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.ArrayIdx, False)
                            End If

                            ' Clears the pending expectation, so later frames with this Id fail
                            ' the entry filter.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = UInt32.MaxValue

                            PacketValidFlg = False
                        Else
                            ' Frames without the termination prefix are accumulated, and
                            ' Expected.Id stays pending so further frames still pass the entry
                            ' filter. A Nothing buffer is started fresh with Idx 1.
                            If IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Data) Then
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Data = COMRES.Msg.Rcv.Data.Actual.Trim + " "
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Idx = 1
                            Else
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Data += COMRES.Msg.Rcv.Data.Actual.Trim + " "
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.DTCHold.Idx += 1

                            End If
                        End If

                        ' Both DTC sub-cases log the raw frame and restart the caller's wait
                        ' timer.
                        LogCOMMessage(COMRES, False)
                        ReaderSubTimer = Stopwatch.StartNew

                    ElseIf Not IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data) AndAlso Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data.Length > 0 AndAlso
                            COMRES.Msg.Rcv.Data.Actual.Substring(0, 2) = Hex(&H20 + Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Idx) Then

                        ' Consecutive-frame path: the first byte must equal Hex(&H20 + Hold.Idx).
                        ' Hex gives upper-case digits, so Idx 1 expects "21" and Idx 15 expects
                        ' "2F".
                        Dim RcvHoldIdx As Integer = 0
                        Dim RcvHoldData As String = Nothing
                        Dim RcvHoldMsg As ClassCOMMessage = Nothing
                        Dim RcvHoldMsgDataEncoded As String = ""
                        Dim RcvHoldMsgArrayIdx As Integer = -1
                        ' Working copies of the slot's hold state, so the length parsing below
                        ' runs outside the lock.
                        Dim RcvHoldMsgExpectedId As UInt32 = UInt32.MaxValue

                        ' Reads Hold and related fields as one set under RcvMsgHoldSync. A Nothing
                        ' Hold.Data leaves RcvHoldData as Nothing, and the frame is then ignored.
                        SyncLock RcvMsgHoldSync

                            If Not IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data) Then
                                RcvHoldIdx = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Idx
                                RcvHoldData = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data
                                RcvHoldMsg = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT
                                RcvHoldMsgDataEncoded = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Xmit.DataEncoded
                                RcvHoldMsgArrayIdx = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.ArrayIdx
                                RcvHoldMsgExpectedId = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id
                            End If

                        End SyncLock

                        If Not IsNothing(RcvHoldData) Then

                            COMRES.Msg.Protect = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Protect
                            ' Consecutive frames are logged with PacketIdx 1, unlike first or
                            ' single frames, which use 0.
                            COMRES.Msg.PacketIdx = 1
                            COMRES.Msg.Rcv.Expected.FixedData = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.FixedData
                            LogCOMMessage(COMRES, False)
                            ReaderSubTimer = Stopwatch.StartNew


                            ' Advances the expected sequence nibble. After 15 ("2F") it wraps to
                            ' 0, so the frame after "2F" must start with "20".
                            RcvHoldIdx += 1

                            If RcvHoldIdx > 15 Then RcvHoldIdx = 0

                            ' Drops the three-character sequence byte ("21 ") and appends the rest
                            ' with a trailing space.
                            RcvHoldData += COMRES.Msg.Rcv.Data.Actual.Substring(3, COMRES.Msg.Rcv.Data.Actual.Length - 3).Trim + " "

                            ' Twelve-bit length: the low nibble of byte 1 (char 1) plus byte 2
                            ' (chars 3–4). For "10 14 ..." that gives &H014 = 20 bytes. The buffer
                            ' is complete when 20 × 3 characters fit after the six-character
                            ' header.
                            If RcvHoldData.Length > 7 AndAlso Val("&H" + RcvHoldData.Substring(1, 1) + RcvHoldData.Substring(3, 2)) > 0 AndAlso Val("&H" + RcvHoldData.Substring(1, 1) + RcvHoldData.Substring(3, 2)) * 3 <= RcvHoldData.Length - 6 Then

                                ' Cuts off padding beyond the declared length: 20 × 3 + 6 = 66
                                ' characters, which is the two header bytes plus 20 data bytes,
                                ' each followed by a space.
                                COMRES.Msg.Rcv.Data.Actual = RcvHoldData.Substring(0, Val32("&H" + RcvHoldData.Substring(1, 1) + RcvHoldData.Substring(3, 2)) * 3 + 6)
                                RcvHoldData = ""

                                ' The completed frame becomes ACT for this slot; types 7, 6 and 2
                                ' are decoded first, against the snapshot taken under the lock.
                                RcvHoldMsg = COMRES

                                If MsgTypeIdx = 7 OrElse MsgTypeIdx = 6 OrElse MsgTypeIdx = 2 Then
                                    DecodeCANCommandRcvrPacket(_GARVIDEXIdx, COMRES, RcvHoldMsgDataEncoded, RcvHoldMsgArrayIdx, False)
                                End If

                                RcvHoldMsg.Msg.Type = MsgTypeIdx
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT = RcvHoldMsg
                                ' Writes back the Expected.Id read under the lock rather than the
                                ' MaxValue sentinel, so the slot keeps the Id it held at the
                                ' snapshot.
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = RcvHoldMsgExpectedId
                                RcvHoldMsgExpectedId = UInt32.MaxValue
                                PacketValidFlg = False

                            ElseIf RcvHoldData.Length > 10 AndAlso Val("&H" + RcvHoldData.Substring(1, 1)) = 0 AndAlso Val("&H" + RcvHoldData.Substring(3, 2) + RcvHoldData.Substring(6, 2)) > 0 AndAlso Val("&H" + RcvHoldData.Substring(3, 2) + RcvHoldData.Substring(6, 2)) * 3 <= RcvHoldData.Length - 9 Then

                                ' Sixteen-bit form: when byte 1's low nibble is 0, bytes 2 and 3
                                ' (chars 3–4 and 6–7) give the length after a nine-character
                                ' header. For example, "10 01 2C" gives &H012C = 300 bytes, so 909
                                ' characters are kept.
                                COMRES.Msg.Rcv.Data.Actual = RcvHoldData.Substring(0, Val("&H" + RcvHoldData.Substring(3, 2) + RcvHoldData.Substring(6, 2)) * 3 + 9)
                                RcvHoldData = ""

                                RcvHoldMsg = COMRES

                                If MsgTypeIdx = 7 OrElse MsgTypeIdx = 6 OrElse MsgTypeIdx = 2 Then
                                    DecodeCANCommandRcvrPacket(_GARVIDEXIdx, COMRES, RcvHoldMsgDataEncoded, RcvHoldMsgArrayIdx, False)
                                End If

                                RcvHoldMsg.Msg.Type = MsgTypeIdx
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT = RcvHoldMsg
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = RcvHoldMsgExpectedId
                                RcvHoldMsgExpectedId = UInt32.MaxValue
                                PacketValidFlg = False

                            ElseIf RcvHoldData.Length > 19 AndAlso Val("&H" + RcvHoldData.Substring(1, 1) + RcvHoldData.Substring(3, 2)) = 0 AndAlso Val("&H" + RcvHoldData.Substring(6, 2) + RcvHoldData.Substring(9, 2) + RcvHoldData.Substring(12, 2) + RcvHoldData.Substring(15, 2)) * 3 <= RcvHoldData.Length - 18 Then

                                ' Escape form: the 12-bit length is zero and bytes 3 to 6 give a
                                ' 32-bit length after an 18-character header. For example, "10 00
                                ' 00 00 01 00" gives 256 bytes, so 786 characters are kept.
                                COMRES.Msg.Rcv.Data.Actual = RcvHoldData.Substring(0, Val("&H" + RcvHoldData.Substring(6, 2) + RcvHoldData.Substring(9, 2) + RcvHoldData.Substring(12, 2) + RcvHoldData.Substring(15, 2)) * 3 + 18)
                                RcvHoldData = ""

                                RcvHoldMsg = COMRES

                                If MsgTypeIdx = 7 OrElse MsgTypeIdx = 6 OrElse MsgTypeIdx = 2 Then
                                    DecodeCANCommandRcvrPacket(_GARVIDEXIdx, COMRES, RcvHoldMsgDataEncoded, RcvHoldMsgArrayIdx, False)
                                End If

                                RcvHoldMsg.Msg.Type = MsgTypeIdx
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT = RcvHoldMsg
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = RcvHoldMsgExpectedId
                                RcvHoldMsgExpectedId = UInt32.MaxValue
                                PacketValidFlg = False

                            End If


                            ' Stores the advanced index and the buffer, which is emptied on
                            ' completion so this path is not entered again. The write happens only
                            ' if Hold.Data is still non-Nothing at this point; if it became
                            ' Nothing meanwhile, this frame's data is discarded.
                            SyncLock RcvMsgHoldSync
                                If Not IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data) Then
                                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Idx = RcvHoldIdx
                                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data = RcvHoldData
                                End If
                            End SyncLock

                        End If

                    ElseIf Not IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data) AndAlso Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Hold.Data.Trim.Length > 0 AndAlso
                            Not IsNothing(COMRES.Msg.Rcv.Data) AndAlso
                            COMRES.Msg.Rcv.Data.Actual.Length > 3 AndAlso
                            Val("&H" + COMRES.Msg.Rcv.Data.Actual.Substring(0, 2)) >= &H21 AndAlso
                            Val("&H" + COMRES.Msg.Rcv.Data.Actual.Substring(0, 2)) <= &H2F Then

                        ' A consecutive frame (first byte &H21 to &H2F) arrives while a reassembly
                        ' is open but has the wrong sequence number. It is dropped without logging
                        ' or a timer restart, and the buffer is kept.
                        PacketValidFlg = False

                    ElseIf DecodeCANCommandRcvrPacket(_GARVIDEXIdx, COMRES, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Xmit.DataEncoded, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.ArrayIdx, False) > -1 Then

                        ' Single-frame path: the decoder returned an index of 0 or more, so the
                        ' frame is stored as ACT and the pending Id is cleared.
                        COMRES.Msg.Type = MsgTypeIdx
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT = COMRES
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = UInt32.MaxValue
                        PacketValidFlg = False
                        COMRES.Msg.Protect = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Protect
                        COMRES.Msg.PacketIdx = 0
                        COMRES.Msg.Rcv.Expected.FixedData = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.FixedData
                        LogCOMMessage(COMRES, False)
                    Else

                        ' Decoding failed, but the bookkeeping is identical, so a single frame
                        ' ends the wait whether or not it decoded.
                        COMRES.Msg.Type = MsgTypeIdx
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT = COMRES
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = UInt32.MaxValue
                        PacketValidFlg = False
                        COMRES.Msg.Protect = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Protect
                        COMRES.Msg.PacketIdx = 0
                        COMRES.Msg.Rcv.Expected.FixedData = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.FixedData
                        LogCOMMessage(COMRES, False)
                    End If

                Else

                    ' An empty payload still ends the wait for this slot.
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = UInt32.MaxValue
                    PacketValidFlg = False
                End If

                ' True for every frame that passed the entry filter, including frames dropped as
                ' out of sequence.
                Return True

            End If


        End Function
#End Region

    End Class

End Class
