' Sends CAN messages through a GARVIDEX box's port and sets up the box's LIN, CAN and K-line ports
' and its relay. A handler's _GARVIDEXIdx and _GARVIDEXOffsetOfDUTIdx select its entry in
' Configuration.GARVIDEX; in the send path a _GARVIDEXIdx below 0 selects
' Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx) instead, and every method reads and writes these
' shared entries. Long CAN payloads go out as a first frame followed by numbered consecutive
' frames, paced by the port's RcvExpectedFlowId, RcvExpectedFlowPacketsToSend and
' RcvExpectedFlowPacketSeparationTime. Failures come back as ErrorCode values and are also written
' to TestForm.TestInfo.LogApplicationError.
Imports System.Net.Sockets
Imports System.Threading

Partial Public Class ClassGARVIDEX


    Partial Public Class ClassCOMHandler

        '##################################################################################################

        Private Function SendGARVIDEXMessageCANDLCx(ByVal COMSND As ClassCOMMessage) As ErrorCode
            ' Sends the prepared buffer in COMSND.Msg.Xmit either as one write or as a first frame
            ' plus consecutive frames, and after an exception reconnects the box and sends again.
            ' It returns at once on success or on a flow-control timeout; after
            ' ConnectForceCntMaxSeqCounts failed attempts it logs the error, sets the box's
            ' DisconnectFlg and returns the last error.
            Dim ErrorMessage As New ErrorCode
            ErrorMessage.SubRoutine = "SendGARVIDEXMessageCANDLCx"
            ErrorMessage.MessageFormat = "Error: GARVIDEX Network: {0}"
            ErrorMessage.Code = ErrorCodes.NoError_
            ErrorMessage.Message = String.Empty
            ErrorMessage.RetryCount = 0

            Dim RelayBitCount As Integer
            ' The send path overwrites the buffer's bytes and its length in place, so a separate
            ' copy of both is kept and restored at the start of each retry.
            Dim OrigDataBytes As Byte() = CType(COMSND.Msg.Xmit.GARVIDEXDataBytes.Clone(), Byte())
            Dim OrigDataBytesLength = COMSND.Msg.Xmit.GARVIDEXDataBytesLength

            ' Each pass is one complete send attempt; the loop ends only by a return or once the
            ' retry limit is reached.
            While True
                Try
                    ' Restoring here makes each attempt start from the caller's frame, even when a
                    ' failed attempt had already shifted payload bytes forward and reduced the
                    ' length.
                    Array.Copy(OrigDataBytes, COMSND.Msg.Xmit.GARVIDEXDataBytes, OrigDataBytes.Length)
                    COMSND.Msg.Xmit.GARVIDEXDataBytesLength = OrigDataBytesLength
                    ' RelayBitCount is the offset of the first payload byte: 4 header bytes for an
                    ' id up to 2047, the 11-bit range, or 6 above it, plus 2, giving 6 or 8.
                    RelayBitCount = 4
                    If COMSND.Msg.Xmit.Id > 2047 Then
                        RelayBitCount = 6
                    End If
                    RelayBitCount += 2

                    ' The message fits in one frame when DLC does not exceed TX_DL (the COM tab
                    ' sets TX_DL to the number of bytes typed). Anything else takes the
                    ' multi-packet path.
                    If COMSND.Msg.Xmit.DLC <= COMSND.Msg.TX_DL Then

                        ' No flow control is expected for a single frame. An _GARVIDEXIdx of -1 or less
                        ' means this handler drives an extra box.
                        If _GARVIDEXIdx > -1 Then
                            ' UInt32.MaxValue is the value that the multi-frame wait below also
                            ' treats as its release signal; setting it here clears any id left
                            ' armed by an earlier send on this port.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = UInt32.MaxValue
                        Else
                            Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = UInt32.MaxValue
                        End If

                        ' Sent is a log text of the payload bytes in two-digit hex separated by
                        ' spaces; it lists at most TX_DL bytes and does not affect what is
                        ' written.
                        COMSND.Msg.Xmit.Sent = ""
                        For i As Integer = 0 To COMSND.Msg.TX_DL - 1 Step 1
                            ' Stops the hex text at the end of the buffer when TX_DL would reach
                            ' past it.
                            If RelayBitCount + i >= COMSND.Msg.Xmit.GARVIDEXDataBytes.Length Then
                                Exit For
                            End If
                            COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + i)).PadLeft(2, "0"c) + " "
                        Next
                        COMSND.Msg.Xmit.Sent = COMSND.Msg.Xmit.Sent.Trim()
                        ' PacketIdx 0 marks the single or first frame for LogCOMMessage;
                        ' consecutive frames count up from 1.
                        COMSND.Msg.PacketIdx = 0
                        LogCOMMessage(COMSND, True)
                        ' This writes exactly GARVIDEXDataBytesLength bytes, header included.
                        _Port.Write(COMSND.Msg.Xmit.GARVIDEXDataBytes, 0, COMSND.Msg.Xmit.GARVIDEXDataBytesLength)
                    Else
                        ' FirstByte is the control byte put in front of each consecutive frame:
                        ' 0x21 for the first, counting up to 0x2F and then wrapping to 0x20, so
                        ' its low nibble is a sequence number modulo 16.
                        Dim FirstByte As Integer = &H21
                        ' NextDataByte indexes the first payload byte not yet sent, in the same
                        ' buffer each consecutive frame is rebuilt in; it always lies past the
                        ' frame area the bytes are copied into, so copying forward never
                        ' overwrites bytes still to be sent.
                        Dim NextDataByte As Integer = RelayBitCount + COMSND.Msg.TX_DL
                        ' From here on GARVIDEXDataBytesLength counts only payload bytes not yet sent.
                        ' Example: a standard id, TX_DL 8 and 30 bytes in the buffer give a first
                        ' write of 14 bytes, NextDataByte 14 and 16 bytes remaining.
                        COMSND.Msg.Xmit.GARVIDEXDataBytesLength -= (RelayBitCount + COMSND.Msg.TX_DL)
                        ' iPacketCount holds how many consecutive frames may still go out before
                        ' the next flow-control wait; 0 or less places no limit.
                        Dim iPacketCount As Integer = -1

                        '---- Set Rcv.Expected.Id to catch the ResponseFromECU -------
                        If _GARVIDEXIdx > -1 Then
                            ' Arming RcvExpectedFlowId with the expected response id before the
                            ' first frame is written makes the wait below block until that value
                            ' is reset to UInt32.MaxValue, which nothing in this method does while
                            ' waiting.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = COMSND.Msg.Rcv.Expected.Id
                        Else
                            Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = COMSND.Msg.Rcv.Expected.Id
                        End If

                        COMSND.Msg.Xmit.Sent = ""
                        For i As Integer = 0 To COMSND.Msg.TX_DL - 1
                            If RelayBitCount + i >= COMSND.Msg.Xmit.GARVIDEXDataBytes.Length Then
                                Exit For
                            End If
                            COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + i)).PadLeft(2, "0"c) + " "
                        Next
                        COMSND.Msg.PacketIdx = 0
                        LogCOMMessage(COMSND, True)
                        ' Only the header plus TX_DL bytes go out here; the remaining payload
                        ' follows in consecutive frames once flow control has been seen.
                        _Port.Write(COMSND.Msg.Xmit.GARVIDEXDataBytes, 0, RelayBitCount + COMSND.Msg.TX_DL)

                        '>> Sleep or WaitForResponse here

MultiPacket:

                        ' Polls every millisecond, for at most RcvExpectedIdFlowControlTimeout
                        ' seconds, until RcvExpectedFlowId is back at UInt32.MaxValue. The jump to
                        ' MultiPacket re-enters here after each granted block, restarting the
                        ' timer.
                        Dim tw = Stopwatch.StartNew
                        Do
                            Thread.Sleep(1)
                            ' The inline If picks the main-box or extra-box entry by the same
                            ' _GARVIDEXIdx rule as above; that choice is repeated at every read of
                            ' the flow-control fields.
                            If If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId) = UInt32.MaxValue Then
                                Exit Do
                            End If

                        Loop Until tw.Elapsed.TotalSeconds > DBConfiguration.RcvExpectedIdFlowControlTimeout

                        ' If the wait timed out, the rest is not sent and the failure is logged.
                        If If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId) = UInt32.MaxValue Then
                            ' RcvExpectedFlowPacketsToSend is the number of consecutive frames
                            ' allowed before another flow control is needed; 0 lets the whole rest
                            ' go out without further waits.
                            iPacketCount = If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend)
                            If iPacketCount > 0 Then
                                ' Each consecutive frame carries TX_DL - 1 payload bytes. The flow
                                ' id is armed again only when the granted block cannot hold the
                                ' remaining bytes, which is exactly when the jump back to the wait
                                ' will be taken; for example 2 frames of 7 bytes cannot hold 16
                                ' bytes, so it is re-armed before they are sent.
                                If iPacketCount * (COMSND.Msg.TX_DL - 1) < COMSND.Msg.Xmit.GARVIDEXDataBytesLength Then
                                    If _GARVIDEXIdx > -1 Then
                                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = COMSND.Msg.Rcv.Expected.Id '---- Set Rcv.Expected.FlowId to catch the Flow from ECU -------
                                    Else
                                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = COMSND.Msg.Rcv.Expected.Id
                                    End If
                                End If
                            End If

                            Do
                                ' A full frame needs TX_DL - 1 payload bytes; with fewer left, the
                                ' else branch builds the last, zero-padded frame.
                                If COMSND.Msg.Xmit.GARVIDEXDataBytesLength >= COMSND.Msg.TX_DL - 1 Then
                                    ' The control byte takes the first payload position, and the
                                    ' header bytes before it are left unchanged, so every
                                    ' consecutive frame reuses the same header.
                                    COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount) = CByte(FirstByte)
                                    COMSND.Msg.Xmit.Sent = Hex(FirstByte).PadLeft(2, "0"c) + " "
                                    For b As Integer = 0 To COMSND.Msg.TX_DL - 2
                                        ' Shifts the next TX_DL - 1 payload bytes down to sit
                                        ' right after the control byte.
                                        COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + b + 1) = COMSND.Msg.Xmit.GARVIDEXDataBytes(NextDataByte + b)
                                        If b < COMSND.Msg.TX_DL - 2 Then
                                            COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(NextDataByte + b)).PadLeft(2, "0"c) + " "
                                        Else
                                            COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(NextDataByte + b)).PadLeft(2, "0"c)
                                        End If
                                    Next
                                    ' Continuing the 30-byte example with TX_DL 8: 16 bytes
                                    ' remain, so frames 0x21 and 0x22 take 7 each, leaving 2 bytes
                                    ' for a last frame 0x23 padded with 5 zero bytes.
                                    NextDataByte += COMSND.Msg.TX_DL - 1
                                    COMSND.Msg.Xmit.GARVIDEXDataBytesLength -= COMSND.Msg.TX_DL - 1
                                Else
                                    COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount) = CByte(FirstByte)
                                    COMSND.Msg.Xmit.Sent = Hex(FirstByte).PadLeft(2, "0"c) + " "
                                    For b As Integer = 0 To COMSND.Msg.TX_DL - 2
                                        ' Copies only the bytes still remaining and fills the rest
                                        ' of the TX_DL - 1 data area with zeros, so every
                                        ' consecutive frame has the same length on the wire.
                                        If b < COMSND.Msg.Xmit.GARVIDEXDataBytesLength Then
                                            COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + b + 1) = COMSND.Msg.Xmit.GARVIDEXDataBytes(NextDataByte + b)
                                            If b < COMSND.Msg.Xmit.GARVIDEXDataBytesLength Then
                                                COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + b + 1)).PadLeft(2, "0"c) + " "
                                            Else
                                                COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + b + 1)).PadLeft(2, "0"c)
                                            End If
                                        Else
                                            COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + b + 1) = 0
                                            If b < COMSND.Msg.TX_DL - 2 Then
                                                COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + b + 1)).PadLeft(2, "0"c) + " "
                                            Else
                                                COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(RelayBitCount + b + 1)).PadLeft(2, "0"c)
                                            End If
                                        End If
                                    Next
                                    ' Setting the length to 0 ends the frame loop after this frame
                                    ' is written.
                                    COMSND.Msg.Xmit.GARVIDEXDataBytesLength = 0
                                End If

                                COMSND.Msg.PacketIdx += 1
                                LogCOMMessage(COMSND, True)
                                ' Every consecutive frame is written as header plus TX_DL bytes:
                                ' the control byte and TX_DL - 1 data bytes.
                                _Port.Write(COMSND.Msg.Xmit.GARVIDEXDataBytes, 0, RelayBitCount + COMSND.Msg.TX_DL)

                                ' incr FirstByte
                                FirstByte += &H1
                                ' After 0x2F the counter restarts at 0x20, keeping the upper
                                ' nibble fixed.
                                If FirstByte > &H2F Then
                                    FirstByte = &H20
                                End If
                                If iPacketCount > 0 Then
                                    iPacketCount -= 1
                                End If

                                ' When the granted block is used up and bytes remain, control
                                ' jumps back to wait for the next flow control; this jump skips
                                ' the pause below.
                                If If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend) > 0 Then
                                    If iPacketCount = 0 AndAlso COMSND.Msg.Xmit.GARVIDEXDataBytesLength > 0 Then
                                        GoTo MultiPacket
                                    End If
                                End If

                                ' RcvExpectedIdFlowControlTimeBetweenPackets is in seconds when 0
                                ' or more (0.005 gives Thread.Sleep(5)); -1 selects the separation
                                ' time from the flow-control fields, applied only when above 0;
                                ' any other negative value sends without pause. The pause also
                                ' follows the last frame.
                                If DBConfiguration.RcvExpectedIdFlowControlTimeBetweenPackets >= 0 Then
                                    Thread.Sleep(CInt(DBConfiguration.RcvExpectedIdFlowControlTimeBetweenPackets * 1000))
                                Else
                                    If DBConfiguration.RcvExpectedIdFlowControlTimeBetweenPackets = -1 AndAlso If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime) > 0 Then
                                        Thread.Sleep(If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime))
                                    End If
                                End If
                            Loop While COMSND.Msg.Xmit.GARVIDEXDataBytesLength > 0
                        Else
                            ' A flow-control timeout returns immediately without the retry and
                            ' reconnect below, and leaves RcvExpectedFlowId armed with the
                            ' expected id.
                            ErrorMessage.Code = ErrorCodes.ErrorWriteSocket
                            ErrorMessage.Message = "GARVIDEX.Idx: " & _GARVIDEXIdx.ToString & " GARVIDEXOffsetOfDUTIdx: " & _GARVIDEXOffsetOfDUTIdx.ToString & " Description: No flow control received for expected id 0x" & Hex(COMSND.Msg.Rcv.Expected.Id)
                            TestForm.TestInfo.LogApplicationError.AddErrorEntry(ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
                            Return ErrorMessage
                        End If
                    End If
                    ' Reaching this line means every write went through, so an error left from an
                    ' earlier failed attempt is cleared before the check below returns.
                    ErrorMessage.Code = ErrorCodes.NoError_
                    ErrorMessage.Message = String.Empty
                Catch ex As Exception
                    ' Any exception in an attempt counts as one failed attempt; the code and text
                    ' are kept for the final log if the retry limit is reached.
                    ErrorMessage.Code = ErrorCodes.ErrorWriteSocket
                    ErrorMessage.Message = "GARVIDEX.Idx: " & _GARVIDEXIdx.ToString & " GARVIDEXOffsetOfDUTIdx: " & _GARVIDEXOffsetOfDUTIdx.ToString & " Description: " & ExceptionToString(ex)
                    ErrorMessage.ex = ExceptionToString(ex)
                    ErrorMessage.RetryCount += 1
                End Try
                ' Returns whenever the code ranks at or above NoError_, which covers success; the
                ' retry path is reached only while ErrorWriteSocket ranks below NoError_.
                If ErrorMessage.Code >= ErrorCodes.NoError_ Then
                    Return (ErrorMessage)
                End If
                ' Once RetryCount reaches ConnectForceCntMaxSeqCounts no reconnect is tried; with
                ' a limit of 3 the message is sent at most 3 times.
                If ErrorMessage.RetryCount >= DBConfiguration.ConnectForceCntMaxSeqCounts Then
                    Exit While
                End If
                ' Reconnect before the next attempt. A main box is recognized by both indices
                ' being 0 or more, and an extra box by _GARVIDEXOffsetOfDUTIdx = -1. If neither
                ' matches, the send is repeated without reconnecting.
                If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                    ' The command struct carries the box and port identity to WriteAVTCMDMessages
                    ' along with a reconnect text and the current retry count, before Connect is
                    ' called on the box's own handler.
                    Dim COMSNDAVT As New GARVIDEXStruct.CommandsToSendStruct
                    COMSNDAVT.GARVIDEX.Idx = _GARVIDEXIdx
                    COMSNDAVT.GARVIDEX.OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx
                    COMSNDAVT.GARVIDEX.Port.Idx = COMSND.Msg.GARVIDEX.Port.Idx
                    COMSNDAVT.GARVIDEX.Channel.Type = COMSND.Msg.GARVIDEX.Channel.Type
                    WriteAVTCMDMessages(COMSNDAVT.GARVIDEX, "Re-Connect: RetryCount: " & ErrorMessage.RetryCount.ToString, COMSNDAVT.Description)
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).COMHandler.Connect()
                Else
                    If Configuration.GARVIDEXExtraCnt > 0 Then
                        If _GARVIDEXExtraIdx >= 0 Then
                            If _GARVIDEXOffsetOfDUTIdx = -1 Then
                                Dim COMSNDAVT As New GARVIDEXStruct.CommandsToSendStruct
                                ' For an extra box the extra index goes in the Idx field, and
                                ' OffsetOfDUTIdx stays -1 to mark it as extra.
                                COMSNDAVT.GARVIDEX.Idx = _GARVIDEXExtraIdx
                                COMSNDAVT.GARVIDEX.OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx
                                COMSNDAVT.GARVIDEX.Port.Idx = COMSND.Msg.GARVIDEX.Port.Idx
                                COMSNDAVT.GARVIDEX.Channel.Type = COMSND.Msg.GARVIDEX.Channel.Type
                                WriteAVTCMDMessages(COMSNDAVT.GARVIDEX, "Re-Connect: RetryCount: " & ErrorMessage.RetryCount.ToString, COMSNDAVT.Description)
                                Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).COMHandler.Connect()
                            End If
                        End If
                    End If
                End If
            End While

            ' Retries are used up: the last error is logged, and the box is flagged through
            ' DisconnectFlg with a second entry under ErrorReconnectGARVIDEX.
            TestForm.TestInfo.LogApplicationError.AddErrorEntry(ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
            If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DisconnectFlg = True
                TestForm.TestInfo.LogApplicationError.AddErrorEntry(ErrorMessage.SubRoutine, ErrorCodes.ErrorReconnectGARVIDEX, "Error: GARVIDEX Network: {0}", ErrorMessage.ex & " GARVIDEXIdx: " & _GARVIDEXIdx.ToString & " GARVIDEXOffsetOfDUTIdx" & _GARVIDEXOffsetOfDUTIdx.ToString & " was Disconnected")
            Else
                If Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 Then
                    If _GARVIDEXOffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DisconnectFlg = True
                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(ErrorMessage.SubRoutine, ErrorCodes.ErrorReconnectGARVIDEX, "Error: GARVIDEX Network: {0}", ErrorMessage.ex & " GARVIDEXExtraIdx: " & _GARVIDEXExtraIdx.ToString & " was Disconnected")
                    End If
                End If
            End If
            Return (ErrorMessage)
        End Function


        ''' <summary>
        ''' Resets the box and then sends the settings of each enabled LIN port, each enabled CAN
        ''' port and the K-line, in that order. A failing port is logged and does not stop the
        ''' others; because ErrorMessage is replaced by each call, the return value reflects only
        ''' the last port configured, or ErrorInitializeCom if an exception ended the sequence.
        ''' </summary>
        Private Function InitializeGARVIDEX() As ErrorCode
            Dim SUBNAME As String = "InitializeGARVIDEX"

            Dim ErrorMessage As New ErrorCode With {
                .SubRoutine = SUBNAME,
                .MessageFormat = "Error: GARVIDEX Network: {0}",
                .Code = ErrorCodes.NoError_,
                .Message = String.Empty
            }
            Try

                If Configuration.GARVIDEXCnt > 0 Then
                    ' One reset is sent for each offset 0 to NoOfAVTsPerDut - 1, all through this
                    ' handler's own slot, with OffsetOfDUTIdx naming the target offset.
                    For i As Integer = 0 To Configuration.NoOfAVTsPerDut - 1
                        Dim garvidexParameters As New GARVIDEXParametersStruct
                        garvidexParameters.Initialize(_GARVIDEXIdx)
                        garvidexParameters.Idx = _GARVIDEXIdx
                        garvidexParameters.OffsetOfDUTIdx = i
                        garvidexParameters.ModelType = Configuration.GARVIDEXModelType
                        Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).COMHandler.SendGARVIDEXReset(garvidexParameters)
                    Next
                End If

                For i As Integer = 0 To Configuration.NoOfLINPortsPerGARVIDEX - 1
                    If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(i).Enabled Then

                        Dim garvidexParameters As New GARVIDEXParametersStruct With {.Idx = _GARVIDEXIdx, .OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx, .ModelType = Configuration.GARVIDEXModelType}
                        garvidexParameters.Port.Idx = i
                        garvidexParameters.Channel.Type = ChannelTypes.LIN

                        ' A failing port is logged with this method's name prefixed to the
                        ' callee's SubRoutine, and the loop moves on to the next port.
                        ErrorMessage = SetAVTLINSettings(garvidexParameters)
                        If ErrorMessage.Code <> ErrorCodes.NoError_ Then
                            TestForm.TestInfo.LogApplicationError.AddErrorEntry(SUBNAME & ":" & ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
                        End If
                    End If
                Next

                For i As Integer = 0 To Configuration.NoOfCANPortsPerGARVIDEX - 1
                    If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(i).Enabled Then
                        Dim garvidexParameters As New GARVIDEXParametersStruct With {.Idx = _GARVIDEXIdx, .OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx, .ModelType = Configuration.GARVIDEXModelType}
                        garvidexParameters.Port.Idx = i
                        garvidexParameters.Channel.Type = ChannelTypes.CAN

                        ErrorMessage = SetAVTCANSettings(garvidexParameters)
                        If ErrorMessage.Code <> ErrorCodes.NoError_ Then
                            TestForm.TestInfo.LogApplicationError.AddErrorEntry(SUBNAME & ":" & ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
                        End If
                    End If
                Next

                ' The K-line is a single channel, so it is always addressed as port 0.
                If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).KLINE.Enabled Then
                    Dim garvidexParameters As New GARVIDEXParametersStruct With {.Idx = _GARVIDEXIdx, .OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx, .ModelType = Configuration.GARVIDEXModelType}
                    garvidexParameters.Port.Idx = 0
                    garvidexParameters.Channel.Type = ChannelTypes.KLINE

                    ErrorMessage = SetAVTKLineSettings(garvidexParameters)
                    If ErrorMessage.Code <> ErrorCodes.NoError_ Then
                        TestForm.TestInfo.LogApplicationError.AddErrorEntry(SUBNAME & ":" & ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
                    End If
                End If

            Catch ex As Exception
                ErrorMessage.SubRoutine = SUBNAME
                ErrorMessage.Code = ErrorCodes.ErrorInitializeCom
                ErrorMessage.Message = ExceptionToString(ex)
                TestForm.TestInfo.LogApplicationError.AddErrorEntry(ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
            End Try
            Return (ErrorMessage)
        End Function


        ''' <summary>
        ''' Sends settings again only for enabled LIN and CAN ports whose Update flag is set, so
        ''' repeated calls do nothing until a flag is set. As in InitializeGARVIDEX, the return
        ''' value reflects the last port applied.
        ''' </summary>
        Private Function UpdateGARVIDEXPort() As ErrorCode
            Dim SUBNAME As String = "UpdateGARVIDEXPort"

            Dim ErrorMessage As New ErrorCode With {
                .SubRoutine = SUBNAME,
                .MessageFormat = "Error: GARVIDEX Network: {0}",
                .Code = ErrorCodes.NoError_,
                .Message = String.Empty
            }
            Try

                For i As Integer = 0 To Configuration.NoOfLINPortsPerGARVIDEX - 1
                    If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(i).Enabled Then
                        If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(i).Update Then
                            ' The flag is cleared before the settings are sent, so a port whose
                            ' update fails is not tried again on a later call unless Update is set
                            ' again.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(i).Update = False
                            Dim garvidexParameters As New GARVIDEXParametersStruct With {.Idx = _GARVIDEXIdx, .OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx, .ModelType = Configuration.GARVIDEXModelType}
                            garvidexParameters.Port.Idx = i
                            garvidexParameters.Channel.Type = ChannelTypes.LIN

                            ErrorMessage = SetAVTLINSettings(garvidexParameters)
                            If ErrorMessage.Code <> ErrorCodes.NoError_ Then
                                TestForm.TestInfo.LogApplicationError.AddErrorEntry(SUBNAME & ":" & ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
                            End If
                        End If
                    End If
                Next

                For i As Integer = 0 To Configuration.NoOfCANPortsPerGARVIDEX - 1
                    If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(i).Enabled Then
                        If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(i).Update Then
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(i).Update = False
                            Dim garvidexParameters As New GARVIDEXParametersStruct With {.Idx = _GARVIDEXIdx, .OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx, .ModelType = Configuration.GARVIDEXModelType}
                            garvidexParameters.Port.Idx = i
                            garvidexParameters.Channel.Type = ChannelTypes.CAN

                            ErrorMessage = SetAVTCANSettings(garvidexParameters)
                            If ErrorMessage.Code <> ErrorCodes.NoError_ Then
                                TestForm.TestInfo.LogApplicationError.AddErrorEntry(SUBNAME & ":" & ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                ErrorMessage.SubRoutine = SUBNAME
                ErrorMessage.Code = ErrorCodes.ErrorInitializeCom
                ErrorMessage.Message = ExceptionToString(ex)
                TestForm.TestInfo.LogApplicationError.AddErrorEntry(ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
            End Try
            Return (ErrorMessage)
        End Function

        ''' <summary>
        ''' Queues the relay command matching Relay.State instead of writing it directly; any state
        ''' other than On_ selects the off command.
        ''' </summary>
        Private Function UpdateGARVIDEXRelay() As ErrorCode
            Dim SUBNAME As String = "UpdateGARVIDEXRelay"
            Dim GARVIDEXBuffer As Byte() = Nothing
            Dim GARVIDEXBufferLength As Integer = 0
            Dim Data As GARVIDEX_CommandContentStruct
            Dim Command As String = ""

            Dim ErrorMessage As New ErrorCode With {
                .SubRoutine = SUBNAME,
                .MessageFormat = "Error: GARVIDEX Network: {0}",
                .Code = ErrorCodes.NoError_,
                .Message = String.Empty
            }
            Try
                Dim garvidexParameters As New GARVIDEXParametersStruct With {.Idx = _GARVIDEXIdx, .OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx, .ModelType = Configuration.GARVIDEXModelType}
                ' The relay is not tied to a port, so Port.Idx is -1 and the channel type is NONE.
                garvidexParameters.Port.Idx = -1
                garvidexParameters.Channel.Type = ChannelTypes.NONE
                Try

                    If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).Relay.State = GARVIDEXStruct.RelayStruct.RelayStatetypes.On_ Then
                        Command = "Set GARVIDEX Relay On"
                        Data = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).Relay.CommandOn
                        ' Only when GetAVTCMDUseforCurrentModel returns True is the buffer it was
                        ' given queued; otherwise no relay command is sent.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(garvidexParameters, Data, "", 0, GARVIDEXBuffer, GARVIDEXBufferLength) Then
                            ' The error code and text are filled in before queuing and handed over
                            ' with the command, then reset after both branches, so this method
                            ' reports success once the command is queued.
                            ErrorMessage.Code = ErrorCodes.ErrorSetGARVIDEXRelay
                            ErrorMessage.Message = "GARVIDEX.Idx: " & garvidexParameters.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & garvidexParameters.OffsetOfDUTIdx.ToString & " Description: " & Command & " DataContent: " & Data.CommandString
                            If garvidexParameters.Idx >= 0 AndAlso garvidexParameters.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(garvidexParameters.Idx, garvidexParameters.OffsetOfDUTIdx).AddToCommandsToSend(garvidexParameters, GARVIDEXBuffer, GARVIDEXBufferLength, Command, ErrorMessage, 0)
                            Else
                                If Configuration.GARVIDEXExtraCnt > 0 AndAlso garvidexParameters.Idx >= 0 AndAlso garvidexParameters.OffsetOfDUTIdx = -1 Then
                                    Configuration.GARVIDEXExtra(garvidexParameters.Idx).AddToCommandsToSend(garvidexParameters, GARVIDEXBuffer, GARVIDEXBufferLength, Command, ErrorMessage, 0)
                                End If
                            End If
                        End If
                    Else
                        Command = "Set GARVIDEX Relay Off"
                        Data = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).Relay.CommandOff
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(garvidexParameters, Data, "", 0, GARVIDEXBuffer, GARVIDEXBufferLength) Then
                            ErrorMessage.Code = ErrorCodes.ErrorSetGARVIDEXRelay
                            ErrorMessage.Message = "GARVIDEX.Idx: " & garvidexParameters.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & garvidexParameters.OffsetOfDUTIdx.ToString & " Description: " & Command & " DataContent: " & Data.CommandString
                            If garvidexParameters.Idx >= 0 AndAlso garvidexParameters.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(garvidexParameters.Idx, garvidexParameters.OffsetOfDUTIdx).AddToCommandsToSend(garvidexParameters, GARVIDEXBuffer, GARVIDEXBufferLength, Command, ErrorMessage, 0)
                            Else
                                If Configuration.GARVIDEXExtraCnt > 0 AndAlso garvidexParameters.Idx >= 0 AndAlso garvidexParameters.OffsetOfDUTIdx = -1 Then
                                    Configuration.GARVIDEXExtra(garvidexParameters.Idx).AddToCommandsToSend(garvidexParameters, GARVIDEXBuffer, GARVIDEXBufferLength, Command, ErrorMessage, 0)
                                End If
                            End If
                        End If
                    End If

                    ErrorMessage.Code = ErrorCodes.NoError_
                    ErrorMessage.Message = String.Empty
                Catch ex As Exception
                    ' Exceptions in the relay step give ErrorSetGARVIDEXRelay; an exception while
                    ' building the parameters reaches the outer handler and gives
                    ' ErrorInitializeCom.
                    ErrorMessage.Code = ErrorCodes.ErrorSetGARVIDEXRelay
                    ErrorMessage.Message = "GARVIDEX.Idx: " & garvidexParameters.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & garvidexParameters.OffsetOfDUTIdx.ToString & " Description: " & ExceptionToString(ex)
                End Try
                If ErrorMessage.Code <> ErrorCodes.NoError_ Then
                    TestForm.TestInfo.LogApplicationError.AddErrorEntry(SUBNAME & ":" & ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
                End If
            Catch ex As Exception
                ErrorMessage.SubRoutine = SUBNAME
                ErrorMessage.Code = ErrorCodes.ErrorInitializeCom
                ErrorMessage.Message = ExceptionToString(ex)
                TestForm.TestInfo.LogApplicationError.AddErrorEntry(ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
            End Try
            Return (ErrorMessage)
        End Function

        ''' <summary>
        ''' Tells whether the command-processing timeouts on this box's slots have run out. Among
        ''' slots with CommandProcessingTimeout set it finds the largest
        ''' CommandProcessingTimeoutTime, restarts a slot's timer when
        ''' CommandProcessingTimeoutReceived is set and clears that flag, and returns True once the
        ''' largest-time slot's timer passes that time plus 1.1 seconds. It also returns True when
        ''' no slot is flagged, when GARVIDEXCnt is 0, or on any exception.
        ''' </summary>
        Private Function WaitForCommandProcessingTimeoutFinished() As Boolean
            Try
                If Configuration.GARVIDEXCnt > 0 Then
                    Dim exist As Boolean = False
                    Dim MaxCommandProcessingTimeoutTime As Double = 0.0
                    Dim MaxIdx As Integer = 0
                    For i As Integer = 0 To Configuration.NoOfAVTsPerDut - 1
                        If Configuration.GARVIDEX(_GARVIDEXIdx, i).CommandProcessingTimeout Then
                            exist = True
                            ' Using >= lets a later slot with an equal time take MaxIdx. Example:
                            ' slots 0 and 1 flagged with 2.0 and 3.5 seconds give MaxIdx 1, and
                            ' the result turns True once slot 1's timer shows more than 4.6
                            ' seconds.
                            If Configuration.GARVIDEX(_GARVIDEXIdx, i).CommandProcessingTimeoutTime >= MaxCommandProcessingTimeoutTime Then
                                MaxCommandProcessingTimeoutTime = Configuration.GARVIDEX(_GARVIDEXIdx, i).CommandProcessingTimeoutTime
                                MaxIdx = i
                            End If
                            ' Restarting the timer on each received notice means repeated calls
                            ' measure the wait from the latest notice, not the first.
                            If Configuration.GARVIDEX(_GARVIDEXIdx, i).CommandProcessingTimeoutReceived Then
                                Configuration.GARVIDEX(_GARVIDEXIdx, i).CommandProcessingTimeoutTimer = Stopwatch.StartNew()
                                Configuration.GARVIDEX(_GARVIDEXIdx, i).CommandProcessingTimeoutReceived = False
                            End If
                        End If
                    Next
                    If Not exist OrElse Configuration.GARVIDEX(_GARVIDEXIdx, MaxIdx).CommandProcessingTimeoutTimer.Elapsed.TotalSeconds > MaxCommandProcessingTimeoutTime + 1.1 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If

            Catch ex As Exception
            End Try
            ' Reached only after an exception was caught, so an exception is reported the same as
            ' finished.
            Return True
        End Function


        ''' <summary>
        ''' Counterpart of InitializeGARVIDEX for an extra box: sends one reset and then the
        ''' settings of each enabled CAN port, with no LIN or K-line setup. Idx set to
        ''' _GARVIDEXExtraIdx and OffsetOfDUTIdx -1 identify the extra box throughout.
        ''' </summary>
        Public Function InitializeGARVIDEXExtra() As ErrorCode
            Dim SUBNAME As String = "InitializeGARVIDEXExtra"

            Dim ErrorMessage As New ErrorCode With {
                .SubRoutine = SUBNAME,
                .MessageFormat = "Error: GARVIDEX Network: {0}",
                .Code = ErrorCodes.NoError_,
                .Message = String.Empty
            }
            Try
                Dim garvidexParameters As New GARVIDEXParametersStruct
                garvidexParameters.Initialize(_GARVIDEXExtraIdx)
                garvidexParameters.Idx = _GARVIDEXExtraIdx
                garvidexParameters.OffsetOfDUTIdx = -1
                garvidexParameters.ModelType = Configuration.GARVIDEXExtraModelType
                ' The reset goes through the extra box's own handler in
                ' Configuration.GARVIDEXExtra.
                Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).COMHandler.SendExtraGARVIDEXReset(garvidexParameters)

                For i As Integer = 0 To Configuration.NoOfCANPortsPerExtraGARVIDEX - 1
                    If Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(i).Enabled Then
                        Dim garvidexParameters2 As New GARVIDEXParametersStruct With {.Idx = _GARVIDEXExtraIdx, .OffsetOfDUTIdx = -1, .ModelType = Configuration.GARVIDEXExtraModelType}
                        garvidexParameters2.Port.Idx = i
                        garvidexParameters2.Channel.Type = ChannelTypes.CAN

                        ' As in InitializeGARVIDEX, a failing port is logged and skipped, and only
                        ' the last port's result is returned unless an exception gives
                        ' ErrorInitializeExtraCom.
                        ErrorMessage = SetAVTCANSettings(garvidexParameters2)
                        If ErrorMessage.Code <> ErrorCodes.NoError_ Then
                            TestForm.TestInfo.LogApplicationError.AddErrorEntry(SUBNAME & ":" & ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
                        End If
                    End If
                Next

            Catch ex As Exception
                ErrorMessage.SubRoutine = SUBNAME
                ErrorMessage.Code = ErrorCodes.ErrorInitializeExtraCom
                ErrorMessage.Message = ExceptionToString(ex)
                TestForm.TestInfo.LogApplicationError.AddErrorEntry(ErrorMessage.SubRoutine, ErrorMessage.Code, ErrorMessage.MessageFormat, ErrorMessage.Message)
            End Try
            Return (ErrorMessage)
        End Function


    End Class

End Class
