' Receives framed byte packets from a network connection, decodes each one into a ClassCOMMessage
' and matches received CAN and LIN messages against the command and signal tables held in
' DBConfiguration. GetBytes collects one frame into a buffer. GetReceivePacket turns that buffer
' into channel, port, ID and space-separated hex data fields. The decode functions read those same
' fields (Rcv.Actual.Id, Rcv.Data.Actual, GARVIDEX.Port.Idx) to find a table entry, store the
' message there and refresh the values derived from it. The fields _GARVIDEXIdx,
' _GARVIDEXOffsetOfDUTIdx and _GARVIDEXExtraIdx select which configuration slot and model type
' apply. An expected LIN ID of UInteger.MaxValue marks a slot with no pending expectation.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.IO.Ports
Imports System.Math
Imports System.Net.Sockets
Imports Microsoft.VisualBasic.FileIO

Partial Public Class ClassGARVIDEX

#Region "Class Methods"
    Partial Public Class ClassCOMHandler
#Region "Receiver"

        ''' <summary>
        ''' Matches a received CAN message to an entry in either the main table or the Extra_ table,
        ''' chosen by GARVIDEXExtraFlg, and stores it there. It returns the table index it used, or
        ''' a value of -1 or less when nothing matched.
        ''' </summary>
        Private Function DecodeCANCommandRcvrPacket(ByVal DUTIdx As Integer, ByVal COMRES As ClassCOMMessage, XmitData As String, MsgCommandArrayIdx As Integer, GARVIDEXExtraFlg As Boolean) As Integer
            If GARVIDEXExtraFlg = False Then
                If MsgCommandArrayIdx <= -1 Then
                    ' A caller that already knows the entry passes its index and skips the lookup.
                    ' Only a value of -1 or less triggers a search by receive ID, 29-bit flag,
                    ' data and transmitted data.
                    MsgCommandArrayIdx = DBConfiguration.FindCANMsgCommandsArrayIdxByRcvIDAndData(DUTIdx, COMRES.Msg.Rcv.Actual.Id, COMRES.Msg.Rcv.Actual.Id29Bit, COMRES.Msg.Rcv.Data.Actual, XmitData)
                End If
            Else
                If MsgCommandArrayIdx <= -1 Then
                    MsgCommandArrayIdx = DBConfiguration.FindExtra_CANMsgCommandsArrayIdxByRcvIDAndData(DUTIdx, COMRES.Msg.Rcv.Actual.Id, COMRES.Msg.Rcv.Actual.Id29Bit, COMRES.Msg.Rcv.Data.Actual, XmitData)
                End If
            End If
            ' The main table is used only when the flag is False. Any index above -1 with the flag
            ' True falls to the Extra_ branch below.
            If MsgCommandArrayIdx > -1 AndAlso GARVIDEXExtraFlg = False Then
                Dim Flg As Boolean = False
                ' With LPCFlg set, the message is accepted only if it has exactly 8 bytes and the
                ' last byte matches the checksum of the first seven. Messages of any other length
                ' are silently dropped.
                If DBConfiguration.CANMsgCommandsArray(DUTIdx, MsgCommandArrayIdx).Msg.Rcv.LPCFlg Then
                    Dim StrArr As String() = COMRES.Msg.Rcv.Data.Actual.Trim.Split(" ")
                    If StrArr.Length = 8 Then
                        Dim ByteArr(StrArr.Length - 1) As Byte
                        For cnt As Integer = 0 To StrArr.Length - 1
                            ' Each space-separated token is read as hex, so "1A" becomes 26.
                            ByteArr(cnt) = Val("&h" & StrArr(cnt))
                        Next
                        Dim chkSum As Integer = 0
                        For cnt As Integer = 0 To 6
                            chkSum += ByteArr(cnt)
                        Next
                        ' The checksum is the low byte of the sum, inverted. For example, 01 02 03
                        ' 04 05 06 07 sums to 0x1C, and 0x1C Xor 0xFF gives 0xE3, so byte 7 must
                        ' be E3.
                        chkSum = (chkSum And &HFF) Xor &HFF
                        If ByteArr(7) = chkSum Then
                            Flg = True
                        End If
                    End If
                Else
                    ' Without LPCFlg, any matched message is accepted unchecked.
                    Flg = True
                End If
                If Flg Then
                    ' The received data is stored first, so that
                    ' UpdateCANCommandsArrayUsingReceivedMsg works from the new message. Updated
                    ' marks the entry as freshly received.
                    DBConfiguration.StoreCANMsgCommandsArrayDataByIdx(DUTIdx, MsgCommandArrayIdx, COMRES)
                    DBConfiguration.CANMsgCommandsArray(DUTIdx, MsgCommandArrayIdx).Msg.Updated = True
                    DBConfiguration.UpdateCANCommandsArrayUsingReceivedMsg(DUTIdx, MsgCommandArrayIdx)
                End If
            ElseIf MsgCommandArrayIdx > -1 Then
                ' This is the Extra_ table path. It also follows the same store-then-update steps.
                Dim Flg As Boolean = False
                If DBConfiguration.Extra_CANMsgCommandsArray(DUTIdx, MsgCommandArrayIdx).Msg.Rcv.LPCFlg Then
                    Dim StrArr As String() = COMRES.Msg.Rcv.Data.Actual.Trim.Split(" ")
                    ' Here any length of 7 or more bytes is allowed. The checksum covers every
                    ' byte except the last, and the last byte carries it.
                    If StrArr.Length >= 7 Then
                        Dim ByteArr(StrArr.Length - 1) As Byte
                        For cnt As Integer = 0 To StrArr.Length - 1
                            ByteArr(cnt) = Val("&h" & StrArr(cnt))
                        Next
                        Dim chkSum As Integer = 0
                        For cnt As Integer = 0 To StrArr.Length - 2
                            chkSum += ByteArr(cnt)
                        Next
                        chkSum = (chkSum And &HFF) Xor &HFF
                        If ByteArr(StrArr.Length - 1) = chkSum Then
                            Flg = True
                        End If
                    End If
                Else
                    Flg = True
                End If
                If Flg Then
                    DBConfiguration.StoreExtra_CANMsgCommandsArrayDataByIdx(DUTIdx, MsgCommandArrayIdx, COMRES)
                    DBConfiguration.UpdateExtra_CANCommandsArrayUsingReceivedMsg(DUTIdx, MsgCommandArrayIdx)
                    DBConfiguration.Extra_CANMsgCommandsArray(DUTIdx, MsgCommandArrayIdx).Msg.Updated = True
                End If
            End If
            ' This is the index found or passed in, even when the checksum failed and nothing was
            ' stored.
            Return (MsgCommandArrayIdx)
        End Function

        ''' <summary>
        ''' Matches a received LIN message against the expectation held for its port and message
        ''' type in the active GARVIDEX slot. It returns True when it consumed the message. On a
        ''' match it records the message as ACT, logs it, clears the expectation and sets
        ''' PacketValidFlg to False.
        ''' </summary>
        Private Function ProcessLINRcvrPacket(ByVal COMRES As ClassCOMMessage, ByVal MsgTypeIdx As Integer, ByRef PacketValidFlg As Boolean, ByRef ReaderSubTimer As Stopwatch) As Boolean
            Dim LINFoundFlg As Boolean = False
            ' Both slot indices must be set. Otherwise no LIN expectation is consulted and the
            ' result is False.
            If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                If IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP) = False Then
                    ' An expected ID of UInteger.MaxValue means nothing is awaited, so no message
                    ' can match until a new ID is written there.
                    If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id <> UInteger.MaxValue AndAlso COMRES.Msg.Rcv.Actual.Id = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id Then
                        ' The code goes on only when CheckFixedBytesForMatch returns False for the
                        ' trimmed data and the expected mask.
                        If TesterCommonFunctions.CheckFixedBytesForMatch(COMRES.Msg.Rcv.Data.Actual.Trim, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Mask) = False Then
                            ' Only the Received type is also decoded into the LIN command table.
                            ' Other types are just stored and logged.
                            If MsgTypeIdx = LinRcvTypes.Received Then
                                DecodeLINCommandRcvrPacket(COMRES.Msg.Rcv.Actual.Id, COMRES, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx))
                                ' An empty data string is not stored or logged, yet the
                                ' expectation is still cleared below.
                                If COMRES.Msg.Rcv.Data.Actual.Length > 0 Then
                                    COMRES.Msg.Type = MsgTypeIdx
                                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT = COMRES
                                    LogCOMMessage(COMRES, False)
                                End If
                                ' This resets the expectation, so a repeat of the same frame is
                                ' not taken as a second answer.
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = UInteger.MaxValue
                                PacketValidFlg = False
                            Else
                                If COMRES.Msg.Rcv.Data.Actual.Length > 0 Then
                                    COMRES.Msg.Type = MsgTypeIdx
                                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).ACT = COMRES
                                    LogCOMMessage(COMRES, False)
                                End If
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(COMRES.Msg.GARVIDEX.Port.Idx).RcvMsg(MsgTypeIdx).EXP.Msg.Rcv.Expected.Id = UInteger.MaxValue
                                PacketValidFlg = False
                            End If
                            ' The message counts as found whenever the ID and mask test passed,
                            ' whether or not it had data.
                            LINFoundFlg = True
                        End If
                    End If
                End If
            End If
            Return (LINFoundFlg)
        End Function

        ''' <summary>
        ''' Finds the LIN signal entry by port name, ID and message number, then stores the message
        ''' there and recomputes that ID's signals. It returns the entry index, or -1 or less when
        ''' nothing matched and nothing was stored.
        ''' </summary>
        Public Function DecodeLINRcvrPacket(ByVal COMRES As ClassCOMMessage) As Integer
            Dim MsgSignalsArrayIdx As Integer = DBConfiguration.FindLINMsgSignalsArrayIdxByID(_GARVIDEXIdx, COMRES.Msg.GARVIDEX.Port.Name, COMRES.Msg.Rcv.Actual.Id, COMRES.Msg.GARVIDEX.Msg.No)
            If MsgSignalsArrayIdx > -1 Then
                DBConfiguration.StoreLINMsgSignalsArrayDataByIdx(_GARVIDEXIdx, MsgSignalsArrayIdx, COMRES)
                DBConfiguration.UpdateLINSignalsArrayForIDUsingReceivedMsg(_GARVIDEXIdx, MsgSignalsArrayIdx)
            End If
            Return (MsgSignalsArrayIdx)
        End Function

        ''' <summary>
        ''' Finds the LIN command entry that matches the ID, the data and the expectation in
        ''' RcvMsgLIN. The raw data is copied before StoreLINMsgCommandsArrayDataByIdx runs, and
        ''' Updated is set before the derived values are refreshed.
        ''' </summary>
        Public Function DecodeLINCommandRcvrPacket(ByVal Id As UInteger, ByVal COMRES As ClassCOMMessage, ByVal RcvMsgLIN As RcvMsgStruct) As Integer
            Dim MsgCommandArrayIdx As Integer = DBConfiguration.FindLINMsgCommandsArrayIdxByRcvIDAndData(_GARVIDEXIdx, Id, COMRES.Msg.Rcv.Data.Actual, RcvMsgLIN)
            If MsgCommandArrayIdx > -1 Then
                DBConfiguration.LINMsgCommandsArray(_GARVIDEXIdx, MsgCommandArrayIdx).Msg.Rcv.Data.Actual = COMRES.Msg.Rcv.Data.Actual
                DBConfiguration.StoreLINMsgCommandsArrayDataByIdx(_GARVIDEXIdx, MsgCommandArrayIdx, COMRES)
                DBConfiguration.LINMsgCommandsArray(_GARVIDEXIdx, MsgCommandArrayIdx).Msg.Updated = True
                DBConfiguration.UpdateLINCommandsArrayUsingReceivedMsg(_GARVIDEXIdx, MsgCommandArrayIdx)
            End If
            Return (MsgCommandArrayIdx)
        End Function

        ''' <summary>
        ''' Always gives two uppercase hex digits, for example 10 becomes "0A" and 255 becomes "FF".
        ''' </summary>
        Private Function ByteToHex(ByVal ch As Byte) As String
            Return Hex(ch).PadLeft(2, "0")
        End Function

        Private Function Int16ToHex(ByVal i16 As Int16) As String
            ' Gives the high and low bytes separated by a space. 4660 (0x1234) gives "12 34".
            ' Masking with &HFFFF turns negatives into their 16-bit form, so -2 gives "FF FE".
            Return ByteToHex((i16 And &HFFFF) \ 256) & " " & ByteToHex((i16 And &HFFFF) Mod 256)
        End Function

        ''' <summary>
        ''' Reads one frame byte by byte into myBytes. It returns True once the declared number of
        ''' payload bytes has arrived. It returns False when the port, client or connection is
        ''' missing, when no data is waiting, when reading fails, when the timeout passes or when
        ''' the read thread stops. The count and IgnorePacketFlg outputs tell GetReceivePacket how
        ''' to parse the frame.
        ''' </summary>
        Private Function GetBytes(ByRef myBytes As Byte(), ByRef count As Integer, ReceiveTimeOut As Double, ByRef IgnorePacketFlg As Boolean) As Boolean
            If IsNothing(_Port) = False Then
                If _Port.DataAvailable = True Then
                    If IsNothing(_Client) = False Then
                        If _Client.Connected Then
                            Dim Idx As Integer = 0
                            Dim rc As Integer = 0
                            Dim sw As Stopwatch = Stopwatch.StartNew
                            ' The loop also ends when no more data is available and no frame is in
                            ' progress. Inside a frame it waits for further bytes until the timeout.
                            Do While sw.Elapsed.TotalSeconds < ReceiveTimeOut AndAlso _RThread.isActive = True AndAlso (_Port.DataAvailable = True OrElse Idx > 0 OrElse count > 0)
                                ' While a frame is in progress, the loop waits for more bytes. The
                                ' stopwatch is not restarted here, so ReceiveTimeOut bounds the
                                ' silence since the last byte.
                                If _Port.DataAvailable = False Then
                                    If DBConfiguration.ReadThreadTimeoutInt > 0 Then
                                        Thread.Sleep(DBConfiguration.ReadThreadTimeoutInt)
                                    End If
                                    Continue Do
                                End If
                                Try
                                    rc = _Port.ReadByte()
                                Catch ex As Exception
                                    ' A read error abandons the frame, and the function returns
                                    ' False.
                                    Idx = 0 : rc = 0
                                    Exit Do
                                End Try
                                If rc <> -1 Then
                                    If Idx > myBytes.Length Then
                                        ReDim Preserve myBytes(myBytes.Length + 1024)
                                    End If
                                    myBytes(Idx) = rc
                                    ' Second byte after a 0x11 prefix: it is the payload length.
                                    ' Idx steps back and the increment below brings it to 1 again,
                                    ' so the payload overwrites this length byte. That leaves 0x11
                                    ' in myBytes(0) and the payload in myBytes(1) to
                                    ' myBytes(count).
                                    If Idx = 1 AndAlso myBytes(0) = 17 AndAlso count = 0 Then   'New Response Packet
                                        count = myBytes(Idx)
                                        Idx -= 1
                                    ElseIf Idx = 0 AndAlso rc = 17 AndAlso count = 0 Then
                                        Idx += 1
                                    ElseIf Idx = 0 AndAlso rc > 1 AndAlso rc <= 15 Then     'New Response Packet
                                        ' A first byte from 2 to 15 is itself the payload length
                                        ' and stays in myBytes(0). For example, 02 59 00 gives
                                        ' count 2 with 59 00 in slots 1 and 2. A first byte of
                                        ' 0x11 is only a prefix, and the length follows it.
                                        count = myBytes(Idx)        'Set the number of bytes expected
                                    ElseIf Idx = 0 Then
                                        ' First bytes in these ranges set the length from their
                                        ' low nibble and flag the frame for the short-packet path
                                        ' in GetReceivePacket. For example, 0x23 expects 3 more
                                        ' bytes. Bytes with a zero low nibble, such as 0x30, are
                                        ' excluded.
                                        If (rc > 32 AndAlso rc <= &H2F) OrElse (rc > &H30 AndAlso rc <= &H3F) OrElse (rc > &H60 AndAlso rc <= &H6F) OrElse (rc > &H80 AndAlso rc <= &H8F) OrElse (rc > &H90 AndAlso rc <= &H9F) Then
                                            count = myBytes(Idx) And &HF
                                            IgnorePacketFlg = True
                                        End If
                                    End If
                                    ' A first byte that sets no count leaves Idx at 0, so the next
                                    ' byte overwrites it and the stray byte is dropped.
                                    If count > 0 Then
                                        Idx += 1            'Increment the index as one byte is received
                                        ' Idx has passed count, so slots 1 to count are filled.
                                        If Idx > count Then    'Check if whole packet is received
                                            Return (True)
                                        End If
                                    End If
                                Else
                                    ' A result of -1 means the stream returned no byte. The loop
                                    ' pauses before trying again.
                                    If DBConfiguration.ReadThreadTimeoutInt > 0 Then
                                        Thread.Sleep(DBConfiguration.ReadThreadTimeoutInt)
                                    End If
                                End If
                                ' Each byte read restarts the stopwatch, so the timeout applies
                                ' per gap between bytes, not to the whole frame.
                                sw = Stopwatch.StartNew
                            Loop
                        End If
                    End If
                End If
            End If
            Return (False)
        End Function

        ''' <summary>
        ''' Fetches one frame with GetBytes and fills COMRES. Short or flagged frames become a raw
        ''' GARVIDEX-channel message with no ID. Other frames are split into channel, port, CAN or
        ''' LIN ID and data according to the model type. It returns False when no complete frame
        ''' arrived.
        ''' </summary>
        Private Function GetReceivePacket(ByRef COMRES As ClassCOMMessage) As Boolean
            ' Slot 0 holds the header byte, and the payload starts at slot 1.
            Dim myBytes(1024) As Byte            'Receive Buffer
            Dim count As Integer = 0
            Dim ExtraOffset2 As Integer = 0
            ' The channel byte is the first payload byte. The ID follows it, after the status byte
            ' when one is present.
            Dim CHOffset As Integer = 1
            Dim ExtraOffset As Integer = 0
            Dim IgnorePacketFlg As Boolean = False

            If GetBytes(myBytes, count, DBConfiguration.ReceiveTimeOut, IgnorePacketFlg) Then    'Get the entire Packet
                ' Flagged frames and 2-byte payloads are passed on whole instead of being parsed
                ' as CAN or LIN.
                If IgnorePacketFlg = True OrElse count = 2 Then
                    '59 00
                    COMRES.Msg.GARVIDEX.Channel.No = myBytes(CHOffset)
                    ' Here the channel number is the whole byte, with no nibble mask as in the
                    ' branch below.
                    COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.GARVIDEX
                    ' A port index of -1 means no CAN or LIN port applies.
                    COMRES.Msg.GARVIDEX.Port.Idx = -1
                    ' The main slot's model type applies when it is selected. The Extra_ model
                    ' type applies only when Extra_ devices exist and no DUT offset is set.
                    ' Otherwise the type is None.
                    If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                        COMRES.Msg.GARVIDEX.ModelType = Configuration.GARVIDEXModelType
                    Else
                        If Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                            COMRES.Msg.GARVIDEX.ModelType = Configuration.GARVIDEXExtraModelType
                        Else
                            COMRES.Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.None
                        End If
                    End If
                    COMRES.Msg.GARVIDEX.Port.Name = ChannelTypes.GARVIDEX.ToString()
                    ' UInteger.MaxValue stands for "no ID" on these frames.
                    COMRES.Msg.Rcv.Actual.Id = UInteger.MaxValue
                    Dim DataStr As New StringBuilder
                    ' The loop runs from 0, so the header byte is included. For example, 02 59 00
                    ' becomes "02 59 00".
                    For cnt As Integer = 0 To count
                        DataStr.Append(ByteToHex(myBytes(cnt)))
                        If cnt <> count Then DataStr.Append(" ")
                    Next
                    COMRES.Msg.Rcv.Data.Actual = DataStr.ToString
                    COMRES.Msg.TimeStamp = Format(Now, "HH:mm:ss.fff")
                    COMRES.Msg.DateStamp = Format(Now, "MM/dd/yyyy")
                    Return (True)
                ElseIf count > 0 Then
                    '11 xx xx xx 
                    COMRES.Msg.GARVIDEX.Channel.No = myBytes(CHOffset) And &HF
                    If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                        COMRES.Msg.GARVIDEX.ModelType = Configuration.GARVIDEXModelType
                    Else
                        If Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                            COMRES.Msg.GARVIDEX.ModelType = Configuration.GARVIDEXExtraModelType
                        Else
                            COMRES.Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.None
                        End If
                    End If

                    ' Each model type maps channel numbers to a port and bus in its own way. For
                    ' any other model type, including None, the channel type, port and 29-bit flag
                    ' keep whatever values COMRES already held.
                    If COMRES.Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse COMRES.Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                        ' On these models, channels 0 and 4 are CAN ports 0 and 1, channels 5 and
                        ' 7 are LIN ports 0 and 1, and channel 6 is K-Line. Any other channel
                        ' falls back to CAN port 0.
                        If COMRES.Msg.GARVIDEX.Channel.No = 0 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 0 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 4 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 1 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 5 Then
                            'LIN
                            COMRES.Msg.GARVIDEX.Port.Idx = 0 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 6 Then
                            'KLINE
                            COMRES.Msg.GARVIDEX.Port.Idx = 0 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.KLINE
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 7 Then
                            'LIN
                            COMRES.Msg.GARVIDEX.Port.Idx = 1 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        Else
                            COMRES.Msg.GARVIDEX.Port.Idx = 0 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN
                        End If
                        ' On GARVIDEX843/GARVIDEX853 the 29-bit flag is bit 7 of the channel byte, and the
                        ' channel number is its low nibble. Bit 7 counts only for CAN channels.
                        If (myBytes(CHOffset) And &H80) = &H80 AndAlso COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                            COMRES.Msg.Rcv.Actual.Id29Bit = True
                        Else
                            COMRES.Msg.Rcv.Actual.Id29Bit = False
                        End If
                        ' These models carry no CAN FD status, so EDL and BRS are marked not
                        ' applicable.
                        COMRES.Msg.Rcv.Actual._423.EDL = EDL.NA : COMRES.Msg.Rcv.Actual._423.BRS = BRS.NA
                        ExtraOffset = 0
                    ElseIf COMRES.Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                        ' On GARVIDEX423 a status byte follows the channel byte. Bit 7 marks a 29-bit
                        ' ID, bit 5 CAN FD and bit 4 bit-rate switch. ExtraOffset = 1 moves the ID
                        ' and data one byte later.
                        Dim StatusOffset As Integer = 2
                        ' Channels 0 to 3 map straight to CAN ports 0 to 3. Channels 10 to 15 map
                        ' to LIN ports 2 to 7. Unlisted channels fall back to CAN port 0.
                        If COMRES.Msg.GARVIDEX.Channel.No <= 3 Then
                            'CAN
                            COMRES.Msg.GARVIDEX.Port.Idx = COMRES.Msg.GARVIDEX.Channel.No : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 5 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 1 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 6 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 0 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.KLINE
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 7 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 0 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 10 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 2 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 11 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 3 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 12 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 4 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 13 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 5 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 14 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 6 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        ElseIf COMRES.Msg.GARVIDEX.Channel.No = 15 Then
                            COMRES.Msg.GARVIDEX.Port.Idx = 7 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN
                        Else
                            COMRES.Msg.GARVIDEX.Port.Idx = 0 : COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN
                        End If
                        'Decode Rcv status
                        If (myBytes(StatusOffset) And &H80) = &H80 AndAlso COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                            ' All three status bits are honoured only on CAN channels. On LIN and
                            ' K-Line they read as 11-bit, non-FD and normal rate.
                            COMRES.Msg.Rcv.Actual.Id29Bit = True
                        Else
                            COMRES.Msg.Rcv.Actual.Id29Bit = False
                        End If
                        If (myBytes(StatusOffset) And &H20) = &H20 AndAlso COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                            COMRES.Msg.Rcv.Actual._423.EDL = EDL.CANFD
                        Else
                            COMRES.Msg.Rcv.Actual._423.EDL = EDL.NON_CANFD
                        End If
                        If (myBytes(StatusOffset) And &H10) = &H10 AndAlso COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                            COMRES.Msg.Rcv.Actual._423.BRS = BRS.Data_High
                        Else
                            COMRES.Msg.Rcv.Actual._423.BRS = BRS.Data_Normal
                        End If
                        ExtraOffset = 1
                    End If

                    ' K-Line frames take neither branch below, so their ID and data fields keep
                    ' their earlier values.
                    If COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                        If COMRES.Msg.Rcv.Actual.Id29Bit = False Then
                            ' The two bytes after the channel byte, and after the status byte when
                            ' present, form the ID. For example, 07 DF gives 0x7DF and IdHex
                            ' "0x7DF". ExtraOffset2 records how many ID bytes to skip.
                            COMRES.Msg.Rcv.Actual.Id = Convert.ToUInt32(ByteToHex(myBytes(CHOffset + ExtraOffset + 1)) & ByteToHex(myBytes(CHOffset + ExtraOffset + 2)), 16)
                            COMRES.Msg.Rcv.Actual.IdHex = "0x" & Hex(COMRES.Msg.Rcv.Actual.Id)
                            ExtraOffset2 = 2
                        ElseIf COMRES.Msg.Rcv.Actual.Id29Bit = True Then
                            ' Four ID bytes form the extended ID. The "+0x" prefix marks it as
                            ' 29-bit in IdHex.
                            COMRES.Msg.Rcv.Actual.Id = Convert.ToUInt32(ByteToHex(myBytes(CHOffset + ExtraOffset + 1)) & ByteToHex(myBytes(CHOffset + ExtraOffset + 2)) & ByteToHex(myBytes(CHOffset + ExtraOffset + 3)) & ByteToHex(myBytes(CHOffset + ExtraOffset + 4)), 16)
                            COMRES.Msg.Rcv.Actual.IdHex = "+0x" & Hex(COMRES.Msg.Rcv.Actual.Id)
                            ExtraOffset2 = 4
                        End If
                        ' When the first transmitted byte plus one does not equal
                        ' DataEncodedLength, a length byte counting the received data bytes is put
                        ' in front. For example, GARVIDEX843 11-bit with count 11 gives 11 - (1 + 2 +
                        ' 0) = 8, so the data starts with "08 ".
                        If COMRES.Msg.Xmit.DataEncodedLength > 1 AndAlso COMRES.Msg.Xmit.DataEncodedLength <> Val("&H" & COMRES.Msg.Xmit.DataEncoded.Substring(0, 2)) + 1 Then
                            Dim DataStr As New StringBuilder
                            ' The length byte counts the data bytes as the count minus the
                            ' channel, status and ID bytes. For example, GARVIDEX423 29-bit with
                            ' count 14 gives 14 - (1 + 4 + 1) = 8.
                            DataStr.Append(ByteToHex(count - (1 + ExtraOffset2 + ExtraOffset)))
                            DataStr.Append(" ")
                            ' The loop runs count - ExtraOffset2 - ExtraOffset - 1 times and ends
                            ' at myBytes(count). Each byte is followed by a space, so the string
                            ' has a trailing space, which the decoders remove with Trim.
                            For cnt As Integer = 0 To count - (ExtraOffset2 + ExtraOffset + 2)
                                DataStr.Append(ByteToHex(myBytes(CHOffset + ExtraOffset + cnt + ExtraOffset2 + 1)))
                                DataStr.Append(" ")
                            Next
                            COMRES.Msg.Rcv.Data.Actual = DataStr.ToString
                        Else
                            Dim DataStr As New StringBuilder
                            For cnt As Integer = 0 To count - (ExtraOffset2 + ExtraOffset + 2)
                                DataStr.Append(ByteToHex(myBytes(CHOffset + ExtraOffset + cnt + ExtraOffset2 + 1)))
                                DataStr.Append(" ")
                            Next
                            COMRES.Msg.Rcv.Data.Actual = DataStr.ToString
                        End If
                    ElseIf COMRES.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                        ' The LIN ID is the single byte after the channel byte, or after the
                        ' status byte on GARVIDEX423.
                        COMRES.Msg.Rcv.Actual.Id = myBytes(CHOffset + ExtraOffset + 1)
                        COMRES.Msg.Rcv.Actual.IdHex = "0x" & Hex(DBConfiguration.CheckLINID(COMRES.Msg.Rcv.Actual.Id))
                        ExtraOffset2 = 1
                        Dim DataStr As New StringBuilder
                        ' The loop starts at the ID byte itself, so the LIN data string begins
                        ' with the ID. For example, GARVIDEX843 with count 5 takes slots 2 to 5,
                        ' which is the ID plus three data bytes.
                        For cnt As Integer = 0 To count - (ExtraOffset2 + ExtraOffset) - 1
                            DataStr.Append(ByteToHex(myBytes(CHOffset + ExtraOffset + cnt + ExtraOffset2)))
                            DataStr.Append(" ")
                        Next
                        COMRES.Msg.Rcv.Data.Actual = DataStr.ToString

                    End If
                    ' The receive time is stamped here, after parsing, not when the first byte
                    ' arrived.
                    COMRES.Msg.TimeStamp = Format(Now, "HH:mm:ss.fff")
                    COMRES.Msg.DateStamp = Format(Now, "MM/dd/yyyy")
                    Return (True)
                End If
            End If
            ' Frames that end with a count of 0 are not returned.
            Return (False)
        End Function

        ''' <summary>
        ''' Picks how to send a message. Only CAN FD messages with more than 8 data bytes take the
        ''' extended-length sender. For example, TX_DL 12 with EDL.CANFD takes it, while TX_DL 8
        ''' with CANFD, or 12 without CANFD, uses the normal sender. The sender's ErrorCode is
        ''' passed back unchanged.
        ''' </summary>
        Private Function SendGARVIDEXMessage(ByVal COMSND As ClassCOMMessage) As ErrorCode
            Dim Result As ErrorCode = Nothing
            If COMSND.Msg.TX_DL > 8 AndAlso COMSND.Msg.Xmit._423.EDL = EDL.CANFD Then
                Result = SendGARVIDEXMessageCANDLCx(COMSND)
            Else
                Result = SendGARVIDEXMessageNormal(COMSND)
            End If
            Return (Result)
        End Function

#End Region

    End Class

#End Region

End Class
