' Builds diagnostic CAN and LIN messages from the control's text boxes and queues them, and keeps
' the message list file and the response display. Saved entries in DiagnosticCOMCommands are
' written to a CSV file beside the executable, and they are looked up by name to fill the send
' fields when one is selected. A send normalises the hex text and resolves the selected port in
' the shared ClassGARVIDEX.Configuration table, for the current unit or an extra unit. It then
' records the expected response in the port's RcvMsg slot and enqueues the message on the port's
' XmitMsg queue. Responses reach DisplayReceivedPacket, possibly from another thread, and are
' appended to the receive box that a send clears; the float button then reinterprets that text.
Imports System.IO
Imports System.IO.Ports

Partial Public Class COMAVTControl
    Inherits System.Windows.Forms.UserControl


    '--------- WriteDiagnosticCOMMsgsDefault --------------------------------------------------------
    Sub WriteDiagnosticCOMMsgsDefault()

        Dim CmdstoSaveById As String
        Dim FilenameIn As String = ""

        Dim Success As Boolean = False

        Dim text_out As TextWriter = Nothing
        Dim FileStreamOut As Stream = Nothing

        Try
            FilenameIn = "DiagnosticCOMAVTmsgs.csv"
            ' Output goes first to a "~"-prefixed file beside the executable; FileMode.Create
            ' truncates any earlier temp copy, so only this run's lines are compared at the end.
            FileStreamOut = New FileStream(Application.StartupPath & "\~" & FilenameIn, FileMode.Create, FileAccess.Write)
            text_out = New StreamWriter(FileStreamOut)

            '===== Write Header Info
            CmdstoSaveById = ";Name,Transmit ID,Transmit Data,Receive ID,Port Name"
            ' Every header line starts with ";", which the header itself describes as comment
            ' text; the column line is written here and again just before the records.
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";"
            text_out.WriteLine(CmdstoSaveById)

            CmdstoSaveById = ";This file contains the list of Diagnostic CAN/LIN Messages that are selectable in the Diagnostic CAN/LIN Control"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";"
            text_out.WriteLine(CmdstoSaveById)

            CmdstoSaveById = ";The records are formatted as follows (separated by commas):"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";  Name; Transmit ID;Transmit Data; Receive ID; Port Name"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";"
            text_out.WriteLine(CmdstoSaveById)

            CmdstoSaveById = ";  Note: ID format: [N][+][0x]#"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";                   N = Normal (Optional - Turn off ISO15765 processing)"
            text_out.WriteLine(CmdstoSaveById)

            CmdstoSaveById = ";                   + = 29bit (Optional)"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";                   0x = Hex (Optional - all ID's are in Hex: Excel Safe)"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";                   # = Hex Number"
            text_out.WriteLine(CmdstoSaveById)

            CmdstoSaveById = ";"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";  Examples:"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";Tester Present;0x25D;01 3E 00 00 00 00 00 00;0x65D;PTCAN"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";Test;0x3C;01 3E 00 00 00 00 00 00;0x3D;LIN"
            text_out.WriteLine(CmdstoSaveById)

            CmdstoSaveById = ";"
            text_out.WriteLine(CmdstoSaveById)
            CmdstoSaveById = ";"
            CmdstoSaveById = ";Name,Transmit ID,Transmit Data,Receive ID,Port Name"
            text_out.WriteLine(CmdstoSaveById)

            ' Only entries whose Valid flag is set are written, in array order; when
            ' DiagnosticCOMCommands is Nothing the file holds just the header.
            If Not IsNothing(DiagnosticCOMCommands) Then
                For idx = 0 To DiagnosticCOMCommands.Length - 1
                    If DiagnosticCOMCommands(idx).Valid Then
                        ' Fields are joined with bare commas and no quoting, so a comma inside any
                        ' field adds a column when the file is read back.
                        CmdstoSaveById = DiagnosticCOMCommands(idx).Name & "," &
                                     DiagnosticCOMCommands(idx).XmitId & "," &
                                     DiagnosticCOMCommands(idx).XmitData & "," &
                                     DiagnosticCOMCommands(idx).RcvId & "," &
                                     DiagnosticCOMCommands(idx).PortName
                        text_out.WriteLine(CmdstoSaveById)
                    End If
                Next
            End If
            ' Reached only if every write succeeded; any exception skips this line, leaves Success
            ' False and is otherwise ignored.
            Success = True
        Catch ex As Exception
        End Try

        ' The writers are closed before the comparison, so the temp file is flushed and no longer
        ' held open when it is read.
        If Not IsNothing(text_out) Then text_out.Close()
        If Not IsNothing(FileStreamOut) Then FileStreamOut.Close()

        ' The comparison runs only after a complete write; the temp path is passed first and the
        ' real path, the same name without "~", second, so a failed write never reaches the real
        ' file.
        If Success Then
            Dim StartupPathTmp As String = Application.StartupPath & "\~" & FilenameIn
            Dim StartupPath As String = Application.StartupPath & "\" & FilenameIn
            ' A fresh, empty status structure is passed because this routine tracks no test-script
            ' status of its own.
            Dim TestScriptsContentStatus As New TestForm.PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct
            CompareIfFilesContentsAreTheSameAndSaveIfNot(StartupPathTmp, StartupPath, TestScriptsContentStatus)
        End If

    End Sub

    '****************************************************************************************************************************
    '*
    '*     FindKeyForDiagnosticCOMMsgByName
    '*
    '****************************************************************************************************************************
    Function FindKeyForDiagnosticCOMMsgByName(ByVal Name As String) As DiagnosticCOMCommandStruct
        ' Ans starts as a newly constructed default value and is returned unchanged when nothing
        ' matches or the list is Nothing.
        Dim Ans As New DiagnosticCOMCommandStruct

        If Not IsNothing(DiagnosticCOMCommands) Then
            For idx = 0 To DiagnosticCOMCommands.Length - 1
                ' This is a linear scan with plain string equality; with duplicate names the first
                ' entry in array order wins because of Exit For.
                If Name = DiagnosticCOMCommands(idx).Name Then
                    Ans = DiagnosticCOMCommands(idx)
                    Exit For
                End If
            Next
        End If
        Return Ans
    End Function

    '--------- btnSend_Click ---------------------------------------------------------------------------
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        ' DisplayCOMEnabled runs first, so the port state is refreshed before BtnSendCommand reads
        ' cbCOMPortName.
        DisplayCOMEnabled() 'Check if COM port has changed
        BtnSendCommand()
    End Sub

    '--------- BtnSendCommand ---------------------------------------------------------------------------
    Private Sub BtnSendCommand()
        Dim XmitMsg As String
        Dim MessageByteLen As Integer = 0

        Dim CANMessage As ClassGARVIDEX.ClassCOMMessage

        ' Error highlights from a previous attempt are cleared; each failed check below re-colours
        ' only the field it rejected.
        tbSendID.BackColor = TesterParameters.TextNormal
        tbRcvID.BackColor = TesterParameters.TextNormal
        tbSendMessage.BackColor = TesterParameters.TextNormal

        CANMessage = New ClassGARVIDEX.ClassCOMMessage(_DUTidx)

        Try
            ' Normalisation upper-cases the text and drops every "0X" and all spaces, e.g. "0x01
            ' 3e" becomes "013E".
            XmitMsg = tbSendMessage.Text.ToUpper.Replace("0X", "").Replace(" ", "")
            ' This is an even-length test. "/" yields a Double and "\" an integer quotient, so the
            ' two match only for even lengths: "013" gives 1.5 against 1 and is rejected, with the
            ' message field coloured red. An empty string passes.
            If XmitMsg.Length / 2 = XmitMsg.Length \ 2 Then
                Dim bytes() As Byte = Nothing
                ConvertHexStringToBytes(XmitMsg, bytes)
                ' The bytes are re-rendered and written back to the text box, so the field shows
                ' the form used by every later step. The byte counts below compute (Length + 1) /
                ' 3, which treats each byte as three characters; e.g. "01 3E 00" is 8 characters
                ' and gives 9 / 3 = 3 bytes.
                XmitMsg = ConvertBytestoString(bytes, True)
                tbSendMessage.Text = XmitMsg
                ' Only an index inside 0 to GARVIDEXCnt - 1 may be used with Configuration.GARVIDEX.
                ' Anything else falls to the extra-unit branch below.
                If _DUTidx >= 0 AndAlso _DUTidx < ClassGARVIDEX.Configuration.GARVIDEXCnt Then

                    ' A new parameter set is initialised for this unit index. FindAVTCOMPortIdx
                    ' then resolves the selected port name into Channel.Type and Port.Idx; a False
                    ' result ends the send with no message shown.
                    CANMessage.Msg.GARVIDEX = New ClassGARVIDEX.GARVIDEXParametersStruct
                    CANMessage.Msg.GARVIDEX.Initialize(_DUTidx)

                    If CANMessage.Msg.GARVIDEX.FindAVTCOMPortIdx(cbCOMPortName.SelectedItem.ToString) Then

                        ' The CAN path needs both a CAN channel type and the port enabled in the
                        ' shared configuration at [_DUTidx, _GARVIDEXOffsetOfDUTIdx]; otherwise
                        ' LIN is tried, then the disabled-port message box.
                        If CANMessage.Msg.GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.CAN AndAlso ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).Enabled Then
                            ' The button is disabled here and re-enabled in the Finally block
                            ' whatever the outcome.
                            btnSend.Enabled = False
                            ' The payload limit depends on the port: ports 0 and 1 allow 4096
                            ' bytes, and any other index allows 8192.
                            If CANMessage.Msg.GARVIDEX.Port.Idx = 0 OrElse CANMessage.Msg.GARVIDEX.Port.Idx = 1 Then
                                MessageByteLen = 4096
                            Else
                                MessageByteLen = 8192
                            End If

                            ' The receive box is emptied and repainted before queuing, so
                            ' DisplayReceivedPacket finds no header and starts a fresh one for
                            ' this send.
                            tbRcvMessage.Text = ""
                            tbRcvMessage.Refresh()
                            tbRcvID.Refresh()
                            ' GetCANIDUInt32 also fills the 29-bit flag and the hex forms through
                            ' its ByRef arguments; UInt32.MaxValue is treated below as a rejected
                            ' ID and colours the send ID red.
                            CANMessage.Msg.Xmit.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32(tbSendID.Text.Trim, CANMessage.Msg.Xmit.Id29bit, CANMessage.Msg.Xmit.IdHex, CANMessage.Msg.Xmit.IdHexPadded)
                            If CANMessage.Msg.Xmit.Id <> UInt32.MaxValue Then
                                ' This re-reads the text box, which already holds the re-rendered
                                ' form written back earlier.
                                XmitMsg = tbSendMessage.Text.Trim

                                If CANMessage.Msg.GARVIDEX.Port.Idx = 0 Then
                                    ' The selected transmit buffer object is parsed as hex through
                                    ' the "&H" prefix, e.g. "1A" becomes 26, and is stored in the
                                    ' shared slot for ports 0 to 3 only; any other port index
                                    ' leaves all four slots unchanged.
                                    ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN0 = Val("&H" & cbXmitObjectNumber.SelectedItem.ToString)
                                ElseIf CANMessage.Msg.GARVIDEX.Port.Idx = 1 Then
                                    ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN1 = Val("&H" & cbXmitObjectNumber.SelectedItem.ToString)
                                ElseIf CANMessage.Msg.GARVIDEX.Port.Idx = 2 Then
                                    ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN2 = Val("&H" & cbXmitObjectNumber.SelectedItem.ToString)
                                ElseIf CANMessage.Msg.GARVIDEX.Port.Idx = 3 Then
                                    ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN3 = Val("&H" & cbXmitObjectNumber.SelectedItem.ToString)
                                End If
                                CANMessage.Msg.Xmit.DLC = CInt((CANMessage.Msg.Xmit.DataEncoded.Trim.Length + 1) / 3)

                                '======================================================= CANFD
                                If cbCANFD.Visible AndAlso cbCANFD.Checked Then
                                    CANMessage.Msg.Xmit._423.EDL = ClassGARVIDEX.EDL.CANFD
                                    If cbHigh_NormalSpeed.Checked Then
                                        CANMessage.Msg.Xmit._423.BRS = ClassGARVIDEX.BRS.Data_High
                                    Else
                                        CANMessage.Msg.Xmit._423.BRS = ClassGARVIDEX.BRS.Data_Normal
                                    End If
                                ElseIf cbCANFD.Visible AndAlso Not cbCANFD.Checked Then
                                    CANMessage.Msg.Xmit._423.EDL = ClassGARVIDEX.EDL.NON_CANFD
                                    CANMessage.Msg.Xmit._423.BRS = ClassGARVIDEX.BRS.Data_Normal
                                Else
                                    CANMessage.Msg.Xmit._423.EDL = ClassGARVIDEX.EDL.NA
                                    CANMessage.Msg.Xmit._423.BRS = ClassGARVIDEX.BRS.NA
                                End If                '======================================================= END CANFD

                                ' The same Type value selects the RcvMsg slot and the XmitMsg
                                ' queue used below, and is passed to
                                ' FixCOMMsgPaddingAndHeaderInfo.
                                CANMessage.Msg.Type = ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands
                                ' The length check uses the trimmed text: on port 0, 4096 bytes is
                                ' the largest accepted, and one more colours the message field
                                ' red.
                                If CInt((XmitMsg.Trim.Length + 1) / 3) <= MessageByteLen Then
                                    CANMessage.Msg.Rcv.Expected.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32(tbRcvID.Text.Trim, CANMessage.Msg.Rcv.Expected.Id29Bit, CANMessage.Msg.Rcv.Expected.IdHex, CANMessage.Msg.Rcv.Expected.IdHexPadded)
                                    ' A blank receive ID is accepted, as is any ID that parsed;
                                    ' only a non-blank, rejected ID stops here.
                                    If tbRcvID.Text.Trim.Length = 0 OrElse CANMessage.Msg.Rcv.Expected.Id <> UInt32.MaxValue Then
                                        ' The expected-response mask comes from the port's
                                        ' configured RcvrMsgMask, and the flow ID copies the
                                        ' transmit ID in all three forms.
                                        CANMessage.Msg.Rcv.Expected.Mask = ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvrMsgMask
                                        CANMessage.Msg.Rcv.Expected.Flow.Id = CANMessage.Msg.Xmit.Id
                                        CANMessage.Msg.Rcv.Expected.Flow.IdHex = CANMessage.Msg.Xmit.IdHex
                                        CANMessage.Msg.Rcv.Expected.Flow.IdHexPadded = CANMessage.Msg.Xmit.IdHexPadded

                                        ' The port-wide flow-control list is cleared on every CAN
                                        ' send, so an entry from an earlier send does not carry
                                        ' over; it is refilled only below.
                                        ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvFlowControlIDArray = Nothing
                                        ' A single flow-control entry is installed only when all
                                        ' three hold: multi-frame responses are expected, ISO15765
                                        ' handling is off, and the flow packet text has an even
                                        ' number of hex digits. An odd count leaves the list empty
                                        ' without flagging an error.
                                        If cbRcvExpectMF.Checked AndAlso Not cbAVTISO15765.Checked Then
                                            Dim XmitFlowPacket As String = tbXmitFlowPacket.Text.ToUpper.Replace("0X", "").Replace(" ", "")
                                            If XmitFlowPacket.Length / 2 = XmitFlowPacket.Length \ 2 Then
                                                Dim FlowBytes() As Byte = Nothing
                                                ConvertHexStringToBytes(XmitFlowPacket, FlowBytes)
                                                XmitFlowPacket = ConvertBytestoString(FlowBytes, True)
                                                Dim RcvFlowControlIDArraytmp As New ClassGARVIDEX.CANStruct.RcvFlowControlIDArrayStruct
                                                RcvFlowControlIDArraytmp.Id = CANMessage.Msg.Rcv.Expected.Id
                                                RcvFlowControlIDArraytmp.FlowControlPacket = XmitFlowPacket
                                                ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvFlowControlIDArray = {RcvFlowControlIDArraytmp}
                                            End If
                                        End If

                                        ' The expected message is stored in the RcvMsg slot for
                                        ' this Type and the actual slot is reset to Nothing, both
                                        ' before the message is queued. The slot therefore holds
                                        ' no response from an earlier send when the message enters
                                        ' the queue.
                                        ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvMsg(CANMessage.Msg.Type).EXP = CANMessage
                                        ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvMsg(CANMessage.Msg.Type).ACT = Nothing
                                        CANMessage.Msg.Xmit.FixedData = XmitMsg
                                        CANMessage.Msg.Xmit.DataToEncodeInMsgFlg = True
                                        ' TX_DL is set only for CAN FD payloads above 8 bytes;
                                        ' e.g. 35 characters give 36 / 3 = 12 bytes. Classic CAN
                                        ' and short FD frames keep the default TX_DL.
                                        If CANMessage.Msg.Xmit._423.EDL = ClassGARVIDEX.EDL.CANFD AndAlso CInt((XmitMsg.Length + 1) / 3) > 8 Then
                                            CANMessage.Msg.TX_DL = CInt((XmitMsg.Length + 1) / 3)
                                        End If

                                        ' On the ISO15765 path, the padded bytes are grown by two
                                        ' and given a three-byte header in front.
                                        If cbAVTISO15765.Checked Then
                                            ClassGARVIDEX.ClassCOMHandler.DBConfiguration.FixCOMMsgPaddingAndHeaderInfo(CANMessage.Msg, ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands)  'Pad if necessary
                                            Dim GARVIDEXDataBytesTmp() As Byte = CANMessage.Msg.Xmit.GARVIDEXDataBytes
                                            ' ReDim Preserve with upper bound Length + 1 yields
                                            ' Length + 2 elements, e.g. 5 bytes become 7. If
                                            ' GARVIDEXDataBytes is Nothing, reading Length throws
                                            ' and the outer Catch shows the error.
                                            ReDim Preserve GARVIDEXDataBytesTmp(GARVIDEXDataBytesTmp.Length + 1)
                                            Dim LastIdx As Integer
                                            ' The copies run from the top down, so no byte is
                                            ' overwritten before it is moved: with 7 elements,
                                            ' 6←4, 5←3, 4←2 and 3←1. Positions 0 to 2 are then
                                            ' rewritten, so the original byte 0 is replaced by the
                                            ' header.
                                            For dloop = GARVIDEXDataBytesTmp.Length - 1 To 3 Step -1
                                                GARVIDEXDataBytesTmp(dloop) = GARVIDEXDataBytesTmp(dloop - 2)
                                            Next
                                            GARVIDEXDataBytesTmp(0) = &H12 'Request ISO15765 Packet processing
                                            LastIdx = GARVIDEXDataBytesTmp.Length - 1
                                            ' Bytes 1 and 2 hold, high byte first, the count of
                                            ' bytes after the three-byte header. With 7 elements
                                            ' LastIdx is 6 and the count is 4, giving 0x00 and
                                            ' 0x04.
                                            GARVIDEXDataBytesTmp(1) = ((LastIdx - 2) >> 8) And &HFF
                                            GARVIDEXDataBytesTmp(2) = (LastIdx - 2) And &HFF
                                            CANMessage.Msg.Xmit.GARVIDEXDataBytes = GARVIDEXDataBytesTmp
                                            CANMessage.Msg.Xmit.GARVIDEXDataBytesLength = Int32.MaxValue
                                            ' The hex text and DataEncoded are rebuilt from the
                                            ' final array, so all three representations agree.
                                            CANMessage.Msg.Xmit.GARVIDEXMessage = ConvertBytestoString(GARVIDEXDataBytesTmp, True)
                                            CANMessage.Msg.Xmit.DataEncoded = CANMessage.Msg.Xmit.GARVIDEXMessage
                                        Else
                                            ' Without ISO15765, the message as prepared by
                                            ' FixCOMMsgPaddingAndHeaderInfo is used unchanged.
                                            ClassGARVIDEX.ClassCOMHandler.DBConfiguration.FixCOMMsgPaddingAndHeaderInfo(CANMessage.Msg, ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands)  'Setup GARVIDEXMessage
                                        End If
                                        TestForm.TestInfo.GARVIDEXDebugCOMSND = CANMessage
                                        ' Enqueuing is the final step, after the expected-receive
                                        ' slot and every transmit field are set; this method
                                        ' itself never writes to a port.
                                        ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).XmitMsg(CANMessage.Msg.Type).Enqueue(CANMessage)
                                    Else
                                        tbRcvID.BackColor = TesterParameters.TextError
                                    End If
                                Else
                                    tbSendMessage.BackColor = TesterParameters.TextError
                                End If
                            Else
                                tbSendID.BackColor = TesterParameters.TextError
                            End If
                        ElseIf CANMessage.Msg.GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.LIN AndAlso ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).LIN(CANMessage.Msg.GARVIDEX.Port.Idx).Enabled Then
                            btnSend.Enabled = False
                            MessageByteLen = 8
                            tbRcvMessage.Text = ""
                            tbRcvMessage.Refresh()
                            tbRcvID.Refresh()
                            CANMessage.Msg.Xmit.Id29bit = False
                            CANMessage.Msg.Xmit.Id29bit = False
                            ' GetLINIDUint32 takes no 29-bit argument, so Id29bit is forced False
                            ' beforehand; UInt32.MaxValue again marks a rejected ID.
                            CANMessage.Msg.Xmit.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetLINIDUint32(tbSendID.Text.Trim, CANMessage.Msg.Xmit.IdHex, CANMessage.Msg.Xmit.IdHexPadded)
                            If CANMessage.Msg.Xmit.Id <> UInt32.MaxValue Then
                                ' LIN uses XmitMsg as normalised from the text box, and derives
                                ' DLC with the same three-characters-per-byte count.
                                CANMessage.Msg.Xmit.FixedData = XmitMsg
                                CANMessage.Msg.Xmit.DLC = CInt((CANMessage.Msg.Xmit.FixedData.Length + 1) / 3)
                                CANMessage.Msg.Xmit._423.EDL = ClassGARVIDEX.EDL.NA
                                CANMessage.Msg.Xmit._423.BRS = ClassGARVIDEX.BRS.NA
                                CANMessage.Msg.Type = ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands
                                CANMessage.Msg.Xmit.LIN.Master = 1  'Master
                                If CInt((XmitMsg.Trim.Length + 1) / 3) <= MessageByteLen Then
                                    CANMessage.Msg.Rcv.Expected.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetLINIDUint32(tbRcvID.Text.Trim, CANMessage.Msg.Rcv.Expected.IdHex, CANMessage.Msg.Rcv.Expected.IdHexPadded)
                                    If tbRcvID.Text.Trim.Length = 0 OrElse CANMessage.Msg.Rcv.Expected.Id <> UInt32.MaxValue Then
                                        CANMessage.Msg.Rcv.Expected.Mask = ""
                                        CANMessage.Msg.Rcv.Expected.Flow.Id = CANMessage.Msg.Xmit.Id
                                        CANMessage.Msg.Rcv.Expected.Flow.IdHex = CANMessage.Msg.Xmit.IdHex
                                        CANMessage.Msg.Rcv.Expected.Flow.IdHexPadded = CANMessage.Msg.Xmit.IdHexPadded
                                        ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).LIN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvMsg(CANMessage.Msg.Type).EXP = CANMessage
                                        ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).LIN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvMsg(CANMessage.Msg.Type).ACT = Nothing
                                        TestForm.TestInfo.GARVIDEXDebugCOMSND = CANMessage
                                        CANMessage.Msg.Xmit.DataToEncodeInMsgFlg = True
                                        ' Unlike the CAN path, the expected-receive slot and debug
                                        ' field are set before padding; the message is still
                                        ' queued last.
                                        ClassGARVIDEX.ClassCOMHandler.DBConfiguration.FixCOMMsgPaddingAndHeaderInfo(CANMessage.Msg, ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands)  'Pad if necessary and Setup GARVIDEXMessage
                                        ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).LIN(CANMessage.Msg.GARVIDEX.Port.Idx).XmitMsg(CANMessage.Msg.Type).Enqueue(CANMessage)
                                    Else
                                        tbRcvID.BackColor = TesterParameters.TextError
                                    End If
                                Else
                                    tbSendMessage.BackColor = TesterParameters.TextError
                                End If
                            Else
                                tbSendID.BackColor = TesterParameters.TextError
                            End If
                        Else
                            ' Reached when the port is found but is neither an enabled CAN port
                            ' nor an enabled LIN port.
                            MessageBox.Show("Error: Port: " & cbCOMPortName.SelectedItem.ToString & " Disabled: ", "Send Message Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If

                ElseIf _ExtraGARVIDEXNo >= 0 Then

                    ' This branch runs when _DUTidx lies outside the configured unit range and an
                    ' extra unit number is set; port state then comes from
                    ' GARVIDEXExtra(_ExtraGARVIDEXNo). With neither condition, nothing is sent.
                    CANMessage.Msg.GARVIDEX = New ClassGARVIDEX.GARVIDEXParametersStruct
                    CANMessage.Msg.GARVIDEX.Initialize(_DUTidx)

                    If CANMessage.Msg.GARVIDEX.FindAVTCOMPortIdx(cbCOMPortName.SelectedItem.ToString) Then

                        If CANMessage.Msg.GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.CAN AndAlso ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).Enabled Then
                            btnSend.Enabled = False

                            tbRcvMessage.Text = ""
                            tbRcvMessage.Refresh()
                            tbRcvID.Refresh()
                            ' Unlike the primary CAN path, no byte-length limit, ID rejection
                            ' check, CAN FD flags or flow-control setup are applied here, and only
                            ' CAN is handled for extra units.
                            CANMessage.Msg.Xmit.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32(tbSendID.Text.Trim, CANMessage.Msg.Xmit.Id29bit, CANMessage.Msg.Xmit.IdHex, CANMessage.Msg.Xmit.IdHexPadded)
                            CANMessage.Msg.Xmit.DataEncoded = XmitMsg
                            CANMessage.Msg.Xmit.DLC = CInt((CANMessage.Msg.Xmit.DataEncoded.Trim.Length + 1) / 3)
                            CANMessage.Msg.Type = ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands
                            ' The expected-receive and queue steps run only when the send ID text
                            ' is non-blank; a blank send ID ends the call with nothing queued and
                            ' no field coloured.
                            If tbSendID.Text.Trim.Length > 0 Then
                                CANMessage.Msg.Rcv.Expected.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32(tbRcvID.Text.Trim, CANMessage.Msg.Rcv.Expected.Id29Bit, CANMessage.Msg.Rcv.Expected.IdHex, CANMessage.Msg.Rcv.Expected.IdHexPadded)
                                CANMessage.Msg.Rcv.Expected.Mask = ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvrMsgMask
                                CANMessage.Msg.Rcv.Expected.Flow.Id = CANMessage.Msg.Xmit.Id
                                CANMessage.Msg.Rcv.Expected.Flow.IdHex = CANMessage.Msg.Xmit.IdHex
                                CANMessage.Msg.Rcv.Expected.Flow.IdHexPadded = CANMessage.Msg.Xmit.IdHexPadded
                                ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvMsg(CANMessage.Msg.Type).EXP = CANMessage
                                ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).RcvMsg(CANMessage.Msg.Type).ACT = Nothing
                                CANMessage.Msg.Xmit.FixedData = XmitMsg
                                CANMessage.Msg.Xmit.DataToEncodeInMsgFlg = True
                                ClassGARVIDEX.ClassCOMHandler.DBConfiguration.FixCOMMsgPaddingAndHeaderInfo(CANMessage.Msg, ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands)  'Setup GARVIDEXMessage
                                TestForm.TestInfo.GARVIDEXDebugCOMSND = CANMessage
                                ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).CAN(CANMessage.Msg.GARVIDEX.Port.Idx).XmitMsg(CANMessage.Msg.Type).Enqueue(CANMessage)
                            End If
                        Else
                            MessageBox.Show("Error: Port: " & cbCOMPortName.SelectedItem.ToString & " Disabled: ", "Send Message Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                End If
            Else
                ' Reached when the message has an odd number of hex digits.
                tbSendMessage.BackColor = TesterParameters.TextError
            End If
        Catch ex As Exception
            ' Any exception from parsing, lookup or queuing is shown in a message box, and Finally
            ' still runs.
            MessageBox.Show("An exception as occurred in the 'Send' routine: " & ExceptionToString(ex), "Send CAN Message Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The Finally block re-enables Send on every path, including early exits and
            ' exceptions. It returns focus to the message list if a selection there set
            ' _HasFocusTabIndex.
            btnSend.Enabled = True
            If _HasFocusTabIndex = cbDiagnosticCOMMsg.TabIndex Then
                cbDiagnosticCOMMsg.Focus()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Selecting a saved message copies its fields into the send form.
    ''' </summary>
    Private Sub cbDiagnosticCOMMsg_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDiagnosticCOMMsg.SelectedIndexChanged


        If cbDiagnosticCOMMsg.SelectedIndex >= 0 Then
            Dim DiagnosticCOMCmds As New DiagnosticCOMCommandStruct
            ' The lookup uses the combo's display text; a name with no entry yields the default
            ' structure.
            DiagnosticCOMCmds = FindKeyForDiagnosticCOMMsgByName(cbDiagnosticCOMMsg.Text)
            If Not IsNothing(DiagnosticCOMCmds) Then
                ' A blank stored send ID keeps whatever ID is already typed, while the data field
                ' is always replaced, even by an empty value.
                If DiagnosticCOMCmds.XmitId.Length > 0 Then
                    tbSendID.Text = DiagnosticCOMCmds.XmitId
                    tbSendID.BackColor = TesterParameters.TextNormal
                End If
                tbSendMessage.Text = DiagnosticCOMCmds.XmitData
                ' The receive ID is filled only when FoundAVTCANPortIdx is zero or more, and is
                ' cleared otherwise; a blank stored receive ID leaves the field as it was.
                If Configuration.FoundAVTCANPortIdx >= 0 Then
                    If DiagnosticCOMCmds.RcvId.Length > 0 Then
                        tbRcvID.Text = DiagnosticCOMCmds.RcvId
                        tbRcvID.BackColor = TesterParameters.TextNormal
                    End If
                Else
                    tbRcvID.Text = ""
                End If

                ' Recorded so that the Finally block in BtnSendCommand returns focus here after a
                ' send.
                _HasFocusTabIndex = cbDiagnosticCOMMsg.TabIndex
            End If
        End If

    End Sub


    ''' <summary>
    ''' Converts the received hex text into a float, after first storing any changed offset or
    ''' byte-order setting.
    ''' </summary>
    Private Sub btnToFloat_Click(sender As Object, e As EventArgs) Handles btnToFloat.Click

        Dim SaveConfigInfoFile As Boolean = False

        ' Val32 parses the offset text; a negative result is rejected and the box is reset to the
        ' stored offset. Any change to offset or byte order sets SaveConfigInfoFile, so the file
        ' is written at most once per click.
        If CInt(Val32(tbByteOffset.Text)) >= 0 Then
            If Configuration.FloatByteOffset <> CInt(Val32(tbByteOffset.Text)) Then
                Configuration.FloatByteOffset = CInt(Val32(tbByteOffset.Text))
                SaveConfigInfoFile = True
            End If
        Else
            tbByteOffset.Text = Configuration.FloatByteOffset.ToString
        End If

        If cbFloatReverseByteOrder.Checked <> Configuration.FloatReverseByteOrder Then
            Configuration.FloatReverseByteOrder = cbFloatReverseByteOrder.Checked
            SaveConfigInfoFile = True
        End If

        If SaveConfigInfoFile Then SaveConfigInformationFile()

        Dim Message As String = tbRcvMessage.Text.Trim
        ' InStr is 1-based: if the blank line before "To ASCII" starts at character p,
        ' Substring(0, p - 1) keeps the p - 1 characters before it and drops the ASCII section.
        Dim Pos As Integer = InStr(Message, Environment.NewLine & Environment.NewLine & "To ASCII")
        If Pos > 0 Then
            Dim Message2 As String = Message.Substring(Pos)
            Message = Message.Substring(0, Pos - 1)
        End If

        If Message.Length > 0 Then
            ' With cbRemoveCRLF checked, line breaks between received packets are removed, so the
            ' hex runs as one string before the offset is applied.
            If cbRemoveCRLF.Checked Then
                tbFloatNumber.Text = ConvertHexStringToFloat(Message.Replace(Environment.NewLine, ""), Configuration.FloatByteOffset, Configuration.FloatReverseByteOrder)
            Else
                tbFloatNumber.Text = ConvertHexStringToFloat(Message, Configuration.FloatByteOffset, Configuration.FloatReverseByteOrder)
            End If
        End If


    End Sub

    '--------- DisplayReceivedPacket ------------------------------------------------------------------
    Public Sub DisplayReceivedPacket(ByVal RcvMessage As String)
        ' Calls from another thread are re-posted to the UI thread through Invoke with the same
        ' argument; any exception from Invoke is ignored, and the packet is then not shown.
        If Me.InvokeRequired Then
            Dim d As New dDisplayReceivedPacket(AddressOf DisplayReceivedPacket)
            Try
                Invoke(d, New Object() {RcvMessage})
            Catch ex As Exception
            End Try
        Else
            ' The column header and total length are added only when the box lacks the header,
            ' which after the clear at send time means the first packet. The length is (Length +
            ' 1) \ 3; e.g. "01 3E 00" gives 9 \ 3 = 3, shown as "3 (0x3)". Later packets are
            ' appended without updating it.
            If Not tbRcvMessage.Text.Contains("d0 d1 d2 d3 d4 d5 d6 d7 Total Len = ") Then tbRcvMessage.Text = "d0 d1 d2 d3 d4 d5 d6 d7 Total Len = " & ((RcvMessage.Length + 1) \ 3).ToString & " (0x" & Hex((RcvMessage.Length + 1) \ 3) & ")" & Environment.NewLine
            tbRcvMessage.Text += RcvMessage
        End If
    End Sub



    ''' <summary>
    ''' Changing the port reloads the message list for that port. The controls are then enabled
    ''' unless the port name contains "DISABLED" in any letter case, and a missing selection
    ''' disables them.
    ''' </summary>
    Private Sub cbCOMPortName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCOMPortName.SelectedIndexChanged

        If Not IsNothing(cbCOMPortName.SelectedItem) Then
            SetupcbDiagnosticCOMMsgForPortName(cbCOMPortName.SelectedItem.ToString)
            If Not IsNothing(cbCOMPortName.SelectedItem) AndAlso
                    cbCOMPortName.SelectedItem.ToString.Trim.ToUpper.Contains(UCase("Disabled")) Then
                SetCOMEnDis(False)
            Else
                SetCOMEnDis(True)
            End If
        Else
            SetCOMEnDis(False)
        End If

    End Sub

End Class
