' Logs COM traffic and runs the receive and send polling loops for one adapter handler, which
' serves either a main adapter (both indices at least 0) or an extra adapter (offset of DUT index
' -1). ReaderThread repeatedly calls ReaderSub to read a burst of packets, then checks each port's
' COM-loss timer. ReaderSub stamps each packet with the handler's indices and restarts that port's
' loss timer. It then passes the packet to the CAN or LIN type handlers or to the adapter-command
' checks, and logs it through LogCOMMessage when nothing else claims it. LogCOMMessage records
' unexpected received IDs, masks protected payloads and writes CSV rows to the log files and the
' bounded display queues while holding CANWriteSync. WriterThread drives WriterSub with the same
' sleep throttling, and each thread clears its isActive flag when its loop ends.
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel
Imports System.IO.File

Partial Public Class ClassGARVIDEX

    Partial Class ClassCOMHandler

        ''' <summary>
        ''' XmitFlg True formats the Xmit side of the message and False the Rcv side. The method has
        ''' two jobs: adding received IDs missing from an enabled RcvMsgIDList, and building and
        ''' routing log rows. Both run inside SyncLock CANWriteSync, so callers that take the same
        ''' lock touch the ID lists and log output one at a time.
        ''' </summary>
        Private Sub LogCOMMessage(ByVal COMSND As ClassCOMMessage, ByVal XmitFlg As Boolean)
            Dim KeepCollecting As Integer = 0
            Dim logstring As New Text.StringBuilder
            Dim header As New Text.StringBuilder
            Dim data As New Text.StringBuilder
            ' Character offset into data where the next output row starts; the Do loop advances it
            ' until it reaches data.Length.
            Dim byteidx As Integer = 0

            SyncLock CANWriteSync
                ' A main adapter has both indices at least 0. The ElseIf below handles an extra
                ' adapter, which is marked by an offset of -1.
                If COMSND.Msg.GARVIDEX.Idx >= 0 AndAlso COMSND.Msg.GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    If COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                        If Configuration.GARVIDEX(COMSND.Msg.GARVIDEX.Idx, COMSND.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDListEnableflg Then
                            If Not XmitFlg Then
                                'Catch All Unexpected Messages

                                If Not Configuration.GARVIDEX(COMSND.Msg.GARVIDEX.Idx, COMSND.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDList.Contains(COMSND.Msg.Rcv.Actual.Id) Then

                                    ' An ID is added only when Contains misses, so each unexpected
                                    ' received ID appears in the list once however often it
                                    ' arrives.
                                    Configuration.GARVIDEX(COMSND.Msg.GARVIDEX.Idx, COMSND.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDList.Add(COMSND.Msg.Rcv.Actual.Id)

                                End If

                            End If
                        End If
                    ElseIf COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                        ' LIN ports follow the same collect-once rule as CAN ports, using the LIN
                        ' port array.
                        If Configuration.GARVIDEX(COMSND.Msg.GARVIDEX.Idx, COMSND.Msg.GARVIDEX.OffsetOfDUTIdx).LIN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDListEnableflg Then
                            If Not XmitFlg Then
                                'Catch All Unexpected Messages

                                If Not Configuration.GARVIDEX(COMSND.Msg.GARVIDEX.Idx, COMSND.Msg.GARVIDEX.OffsetOfDUTIdx).LIN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDList.Contains(COMSND.Msg.Rcv.Actual.Id) Then

                                    Configuration.GARVIDEX(COMSND.Msg.GARVIDEX.Idx, COMSND.Msg.GARVIDEX.OffsetOfDUTIdx).LIN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDList.Add(COMSND.Msg.Rcv.Actual.Id)

                                End If

                            End If
                        End If
                    ElseIf COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.GARVIDEX Then
                        ' Any received adapter-channel message during initialisation raises
                        ' InitializeRcvMsgFlg. The adapter is chosen by this handler's own
                        ' indices, not by the indices carried in the message.
                        If Not XmitFlg Then
                            If Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).IsInitializingFlg Then

                                ' Since we have already setup the definitions for the messages we want to Xmit/Rcv lets clear the messages
                                Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).InitializeRcvMsgFlg = True

                            End If
                        End If
                    End If
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso COMSND.Msg.GARVIDEX.Idx >= 0 AndAlso COMSND.Msg.GARVIDEX.OffsetOfDUTIdx = -1 Then
                    If COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
                        ' Extra-adapter messages always use GARVIDEXExtra(0), whatever the
                        ' message's Idx holds. LIN messages for extra adapters are not collected.
                        If Configuration.GARVIDEXExtra(0).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDListEnableflg Then
                            If Not XmitFlg Then
                                'Catch All Unexpected Messages

                                If Not Configuration.GARVIDEXExtra(0).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDList.Contains(COMSND.Msg.Rcv.Actual.Id) Then

                                    Configuration.GARVIDEXExtra(0).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvMsgIDList.Add(COMSND.Msg.Rcv.Actual.Id)

                                End If

                            End If
                        End If
                    ElseIf COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then

                    ElseIf COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.GARVIDEX Then
                        If Not XmitFlg Then
                            If Configuration.GARVIDEXExtra(0).IsInitializingFlg Then

                                ' Since we have already setup the definitions for the messages we want to Xmit/Rcv lets clear the messages
                                Configuration.GARVIDEXExtra(0).InitializeRcvMsgFlg = True

                            End If
                        End If
                    End If
                End If
                ' Rows are built when file logging is on for the matching adapter kind or when
                ' either display option is on, so formatting still happens with file logging off.
                If (COMSND.Msg.GARVIDEX.Idx >= 0 AndAlso COMSND.Msg.GARVIDEX.OffsetOfDUTIdx >= 0 AndAlso LogCOMTraffic) OrElse
                                (COMSND.Msg.GARVIDEX.Idx >= 0 AndAlso COMSND.Msg.GARVIDEX.OffsetOfDUTIdx = -1 AndAlso LogExtraCOMTraffic) OrElse
                                    DisplayCOMTraffic OrElse
                                        Configuration.DisplayAVTCMDMessageTraffic Then
                    If XmitFlg = True Then
                        If COMSND.Msg.Protect AndAlso Not LogProtectedItems Then
                            ' Protected first packets keep the FixedData prefix as text and
                            ' replace every later byte with XX. Example: Sent "27 01 AA BB CC"
                            ' with FixedData "27 01" (5 chars) gives "27 01 ", then "2701AABBCC"
                            ' minus its first 4 chars leaves 6 chars, or 3 bytes, giving "27 01 XX
                            ' XX XX ".
                            If COMSND.Msg.PacketIdx = 0 AndAlso COMSND.Msg.Xmit.FixedData.Length > 0 Then
                                If COMSND.Msg.Xmit.Sent.Trim.Length > COMSND.Msg.Xmit.FixedData.Length Then
                                    data.Append(COMSND.Msg.Xmit.Sent.Trim.Substring(0, COMSND.Msg.Xmit.FixedData.Length))
                                    data.Append(" ")
                                    For i = 0 To COMSND.Msg.Xmit.Sent.Replace(" ", "").Substring(COMSND.Msg.Xmit.FixedData.Replace(" ", "").Length).Length \ 2 - 1
                                        data.Append("XX ")
                                    Next
                                Else
                                    ' When the sent text is not longer than FixedData, the
                                    ' 11-character length of "10 45 31 01" is used as the kept
                                    ' prefix instead. Text no longer than 11 characters is
                                    ' appended whole.
                                    If COMSND.Msg.Xmit.Sent.Trim.Length > "10 45 31 01".Length Then
                                        data.Append(COMSND.Msg.Xmit.Sent.Trim.Substring(0, "10 45 31 01".Length))
                                        data.Append(" ")
                                        For i = 0 To COMSND.Msg.Xmit.Sent.Replace(" ", "").Substring("10 45 31 01".Replace(" ", "").Length).Length \ 2 - 1
                                            data.Append("XX ")
                                        Next
                                    Else
                                        data.Append(COMSND.Msg.Xmit.Sent.Trim)
                                        data.Append(" ")
                                    End If
                                End If

                            ElseIf COMSND.Msg.PacketIdx > 0 AndAlso COMSND.Msg.Xmit.FixedData.Length > 0 Then
                                ' Later packets keep their first three characters (the first byte
                                ' and its space, such as "21 "). Substring(2) on the space-free
                                ' text skips that byte, so "21 11 22 33" becomes "21 XX XX XX ".
                                data.Append(COMSND.Msg.Xmit.Sent.Substring(0, 3))
                                For i = 0 To COMSND.Msg.Xmit.Sent.Replace(" ", "").Substring(2).Length \ 2 - 1
                                    data.Append("XX ")
                                Next
                            Else
                                ' Protected messages with no FixedData show every byte as XX, one
                                ' per two hex digits after spaces are removed.
                                For i = 0 To COMSND.Msg.Xmit.Sent.Replace(" ", "").Length \ 2 - 1
                                    data.Append("XX ")
                                Next

                            End If
                        Else
                            ' The trailing space keeps data in the "hex space" pattern the row
                            ' splitter below relies on.
                            data.Append(COMSND.Msg.Xmit.Sent.Trim)
                            data.Append(" ")
                        End If
                        ' The header starts with CRLF and is prepended to every chunk row, so each
                        ' row begins on a new line with the full context. The columns are date,
                        ' time, adapter indices (or "ExtraCAN" and -1), port name, direction, ID,
                        ' EDL and BRS.
                        header.Append(vbCrLf)
                        header.Append(COMSND.Msg.DateStamp)
                        header.Append(",")
                        header.Append(COMSND.Msg.TimeStamp)
                        header.Append(",")
                        If COMSND.Msg.GARVIDEX.OffsetOfDUTIdx = -1 Then
                            header.Append("ExtraCAN")
                            header.Append(",")
                            header.Append(COMSND.Msg.GARVIDEX.OffsetOfDUTIdx.ToString)
                            header.Append(",")
                        Else
                            header.Append(COMSND.Msg.GARVIDEX.Idx.ToString)
                            header.Append(",")
                            header.Append(COMSND.Msg.GARVIDEX.OffsetOfDUTIdx.ToString)
                            header.Append(",")
                        End If

                        header.Append(COMSND.Msg.GARVIDEX.Port.Name)
                        header.Append(",Xmit,")
                        header.Append(COMSND.Msg.Xmit.IdHex)
                        ' LIN IDs also show the numeric ID as two-digit hex, so Id 5 appends "
                        ' (0x05)".
                        If COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                            header.Append(" (0x")
                            header.Append(Hex(COMSND.Msg.Xmit.Id).PadLeft(2, "0"))
                            header.Append(")")
                        End If
                        header.Append(",")
                        header.Append(COMSND.Msg.Xmit._423.EDL.ToString)
                        header.Append(",")
                        header.Append(COMSND.Msg.Xmit._423.BRS.ToString)
                        header.Append(",")
                    Else
                        If COMSND.Msg.Protect AndAlso Not LogProtectedItems Then
                            ' Receive masking also requires the actual data to be at least as long
                            ' as FixedData. A first packet that fails this test falls to the Else
                            ' branch, and every byte is masked.
                            If COMSND.Msg.PacketIdx = 0 AndAlso COMSND.Msg.Rcv.Expected.FixedData.Length > 0 AndAlso COMSND.Msg.Rcv.Data.Actual.Trim.Length >= COMSND.Msg.Rcv.Expected.FixedData.Length Then
                                data.Append(COMSND.Msg.Rcv.Data.Actual.Trim.Substring(0, COMSND.Msg.Rcv.Expected.FixedData.Length))
                                data.Append(" ")
                                For i = 0 To COMSND.Msg.Rcv.Data.Actual.Replace(" ", "").Substring(COMSND.Msg.Rcv.Expected.FixedData.Replace(" ", "").Length).Length \ 2 - 1
                                    data.Append("XX ")
                                Next

                            ElseIf COMSND.Msg.PacketIdx > 0 AndAlso COMSND.Msg.Rcv.Expected.FixedData.Length > 0 Then
                                ' As on the Xmit side, consecutive packets keep only their first
                                ' byte visible.
                                data.Append(COMSND.Msg.Rcv.Data.Actual.Substring(0, 3))
                                For i = 0 To COMSND.Msg.Rcv.Data.Actual.Replace(" ", "").Substring(2).Length \ 2 - 1
                                    data.Append("XX ")
                                Next
                            Else
                                For i = 0 To COMSND.Msg.Rcv.Data.Actual.Replace(" ", "").Length \ 2 - 1
                                    data.Append("XX ")
                                Next

                            End If
                        Else
                            data.Append(COMSND.Msg.Rcv.Data.Actual.Trim)
                            data.Append(" ")
                        End If
                        ' The receive header has the same columns as the transmit header, but
                        ' takes its ID, EDL and BRS from Rcv.Actual.
                        header.Append(vbCrLf)
                        header.Append(COMSND.Msg.DateStamp)
                        header.Append(",")
                        header.Append(COMSND.Msg.TimeStamp)
                        header.Append(",")
                        If COMSND.Msg.GARVIDEX.OffsetOfDUTIdx = -1 Then
                            header.Append("ExtraCAN")
                            header.Append(",")
                            header.Append(COMSND.Msg.GARVIDEX.OffsetOfDUTIdx.ToString)
                            header.Append(",")
                        Else
                            header.Append(COMSND.Msg.GARVIDEX.Idx.ToString)
                            header.Append(",")
                            header.Append(COMSND.Msg.GARVIDEX.OffsetOfDUTIdx.ToString)
                            header.Append(",")
                        End If
                        header.Append(COMSND.Msg.GARVIDEX.Port.Name)
                        header.Append(",Rcv,")
                        header.Append(COMSND.Msg.Rcv.Actual.IdHex)

                        If COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
                            header.Append(" (0x")
                            header.Append(Hex(COMSND.Msg.Rcv.Actual.Id).PadLeft(2, "0"))
                            header.Append(")")
                        End If
                        header.Append(",")
                        header.Append(COMSND.Msg.Rcv.Actual._423.EDL.ToString)
                        header.Append(",")
                        header.Append(COMSND.Msg.Rcv.Actual._423.BRS.ToString)
                        header.Append(",")
                    End If
                    ' Splits data into rows of whole bytes, each byte being three characters.
                    ' Classic rows take 24 characters (8 bytes) and CAN FD rows take 192 (64
                    ' bytes). Example: 20 classic bytes are 60 chars, giving rows at offsets 0 and
                    ' 24 of 24 chars each and a final row of 12 chars, after which byteidx = 60
                    ' ends the loop.
                    Do
                        logstring.Clear()
                        ' The frame format comes from whichever side XmitFlg selected, so a CAN FD
                        ' frame gets the wider rows.
                        If (XmitFlg = True AndAlso COMSND.Msg.Xmit._423.EDL = EDL.CANFD) OrElse (XmitFlg = False AndAlso COMSND.Msg.Rcv.Actual._423.EDL = EDL.CANFD) Then
                            If (data.Length - byteidx) > 192 Then
                                logstring.Append(header.ToString)
                                ' Taking 23 characters drops the chunk's trailing space, and
                                ' appending one restores it. Replacing spaces then makes each byte
                                ' a CSV field ending in a comma.
                                logstring.Append((data.ToString(byteidx, 191) & " ").Replace(" ", ","))
                                byteidx += 192
                            Else
                                logstring.Append(header.ToString)
                                ' The last chunk is everything left, so when exactly 24 or 192
                                ' characters remain they go out as one final row rather than two.
                                logstring.Append(data.ToString(byteidx, data.Length - byteidx).Replace(" ", ","))
                                byteidx = data.Length
                            End If
                        Else
                            If (data.Length - byteidx) > 24 Then
                                logstring.Append(header.ToString)
                                logstring.Append((data.ToString(byteidx, 23) & " ").Replace(" ", ","))
                                byteidx += 24
                            Else
                                logstring.Append(header.ToString)
                                logstring.Append(data.ToString(byteidx, data.Length - byteidx).Replace(" ", ","))
                                byteidx = data.Length
                            End If
                        End If
                        ' The row's length after removing commas and trimming the ends. Only rows
                        ' with a non-zero count are written to file or queued.
                        KeepCollecting = logstring.ToString.Replace(",", "").Trim().Length
                        If COMSND.Msg.GARVIDEX.Idx >= 0 AndAlso COMSND.Msg.GARVIDEX.OffsetOfDUTIdx >= 0 AndAlso (LogCOMTraffic) AndAlso KeepCollecting > 0 Then
                            ' Main-adapter rows go to the COM traffic file selected by this
                            ' handler's adapter index with HeaderCOMLog. Extra-adapter rows go to
                            ' the ExtraCAN_ file selected by the message's Idx.
                            ClassFileHandlerForLogs.WriteFile(Me._GARVIDEXIdx, 0, ClassFileHandlerForLogs.FileIdentification.DiagnosticTrafficCOM, True, logstring.ToString, Configuration.GARVIDEX(Me._GARVIDEXIdx, 0).COMHandler.HeaderCOMLog, True)
                        ElseIf COMSND.Msg.GARVIDEX.Idx >= 0 AndAlso COMSND.Msg.GARVIDEX.OffsetOfDUTIdx = -1 AndAlso (LogExtraCOMTraffic) AndAlso KeepCollecting > 0 Then
                            ClassFileHandlerForLogs.WriteFile(COMSND.Msg.GARVIDEX.Idx, 0, ClassFileHandlerForLogs.LogFileTypes.ExtraCAN_, True, logstring.ToString, Configuration.GARVIDEXExtra(COMSND.Msg.GARVIDEX.Idx).COMHandler.HeaderCOMLog, True)
                        End If
                        'Breakup the data into pieces
                        'Create header for every piece of data
                        If KeepCollecting > 0 Then
                            ' Both display queues are capped. Once Count reaches its maximum, new
                            ' rows are dropped instead of queued until the consumer drains the
                            ' queue.
                            If DisplayCOMTraffic AndAlso DisplayMsgCOMQueue.Count < DisplayMsgCOMQueueMaxCount Then DisplayMsgCOMQueue.Enqueue(logstring.ToString)
                            'Display GARVIDEX Msgs
                            If Configuration.DisplayAVTCMDMessageTraffic AndAlso COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.GARVIDEX AndAlso DisplayAVTCMDMessageTrafficQueue.Count < DisplayAVTCMDMessageTrafficQueueMaxCount Then DisplayAVTCMDMessageTrafficQueue.Enqueue(logstring.ToString)
                        End If
                    Loop While byteidx < data.Length
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Builds one row for an outgoing adapter command, in the same column layout as
        ''' LogCOMMessage. The timestamp is the current time, EDL and BRS are "NA", and each of the
        ''' first NoOfBytesToSend bytes is written as hex followed by a comma. The row is built, and
        ''' therefore written to file, only when one of the display options is on.
        ''' </summary>
        Private Sub LogAVTCMDMessage(ByVal CommandToSend As GARVIDEXStruct.CommandsToSendStruct)

            If DisplayCOMTraffic OrElse
                    Configuration.DisplayAVTCMDMessageTraffic Then

                Dim data As New Text.StringBuilder
                data.Append(vbCrLf)
                data.Append(Format(Now(), "MM/dd/yyyy"))
                data.Append(",")
                data.Append(Format(Now(), "HH:mm:ss.fff"))
                data.Append(",")
                If CommandToSend.GARVIDEX.OffsetOfDUTIdx = -1 Then
                    data.Append("ExtraCAN")
                    data.Append(",")
                    data.Append(CommandToSend.GARVIDEX.OffsetOfDUTIdx.ToString)
                    data.Append(",")
                Else
                    data.Append(CommandToSend.GARVIDEX.Idx.ToString)
                    data.Append(",")
                    data.Append(CommandToSend.GARVIDEX.OffsetOfDUTIdx.ToString)
                    data.Append(",")
                End If
                data.Append(ChannelTypes.GARVIDEX.ToString)
                data.Append(",Xmit,")
                data.Append(CommandToSend.Description)
                data.Append(",")
                data.Append("NA")
                data.Append(",")
                data.Append("NA")
                data.Append(",")
                For i = 0 To CommandToSend.NoOfBytesToSend - 1
                    data.Append(ByteToHex(CommandToSend.sendBytes(i)))
                    data.Append(",")
                Next
                ' File logging goes to one file at most. The main COM log takes precedence over
                ' the extra log, and both use GARVIDEXHeaderCOMLog rather than HeaderCOMLog.
                If LogCOMTraffic Then
                    ClassFileHandlerForLogs.WriteFile(Me._GARVIDEXIdx, 0, ClassFileHandlerForLogs.FileIdentification.DiagnosticTrafficCOM, True, data.ToString, Configuration.GARVIDEX(Me._GARVIDEXIdx, 0).COMHandler.GARVIDEXHeaderCOMLog, True)
                ElseIf LogExtraCOMTraffic Then
                    ' Unlike LogCOMMessage, the extra file here is chosen by this handler's extra
                    ' index.
                    ClassFileHandlerForLogs.WriteFile(Me._GARVIDEXExtraIdx, 0, ClassFileHandlerForLogs.LogFileTypes.ExtraCAN_, True, data.ToString, Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).COMHandler.GARVIDEXHeaderCOMLog, True)
                End If

                ' The same row goes to the general display queue and to the adapter-command queue
                ' when each is enabled and below its cap.
                If DisplayCOMTraffic AndAlso DisplayMsgCOMQueue.Count < DisplayMsgCOMQueueMaxCount Then DisplayMsgCOMQueue.Enqueue(data.ToString)
                'Display GARVIDEX Msgs
                If Configuration.DisplayAVTCMDMessageTraffic AndAlso DisplayAVTCMDMessageTrafficQueue.Count < DisplayAVTCMDMessageTrafficQueueMaxCount Then DisplayAVTCMDMessageTrafficQueue.Enqueue(data.ToString)

            End If
        End Sub
        ''' <summary>
        ''' Polls until isActive is cleared or Kill is set. A positive ReadThreadTimeoutInt sleeps
        ''' once every ReadThreadFactor+1 passes. Example: factor 3 lets SleepCount run 0, 1, 2 and
        ''' 3, then sleeps and resets, so every fourth pass sleeps. A timeout of 0 or less never
        ''' sleeps.
        ''' </summary>
        Private Sub ReaderThread()
            Dim SleepCount As Integer = 0
            Do While Me._RThread.isActive AndAlso Not Me._RThread.Kill
                If DBConfiguration.ReadThreadTimeoutInt > 0 Then
                    If SleepCount >= DBConfiguration.ReadThreadFactor Then
                        Threading.Thread.Sleep(DBConfiguration.ReadThreadTimeoutInt)
                        SleepCount = 0
                    Else
                        SleepCount += 1
                    End If
                End If
                ' Main-adapter handler; reading begins only once the adapter is initialising or
                ' initialised.
                If Me._GARVIDEXIdx >= 0 AndAlso Me._GARVIDEXOffsetOfDUTIdx >= 0 Then

                    ' AndAlso checks GARVIDEXCnt before the array is indexed. Reading starts while the
                    ' adapter is still initializing, not only once it is initialized.
                    If Me._GARVIDEXIdx < Configuration.GARVIDEXCnt AndAlso (Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).InitializedFlg OrElse
                                Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).IsInitializingFlg) Then
                        ' A burst of reads comes first, so packets that just arrived restart their
                        ' loss timers before the loss checks below run.
                        ReaderSub()

                        ' A port with a positive COMLossTime is flagged lost once its timer passes
                        ' that many seconds. Example: COMLossTime 2 with no packet for 2.1 s sets
                        ' COMLoss, and it stays set until ReaderSub sees the next packet on that
                        ' port.
                        For i = 0 To Configuration.NoOfCANPortsPerGARVIDEX - 1
                            If Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(i).COMLossTime > 0 AndAlso Not Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(i).COMLoss Then
                                If Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(i).COMLossTimer.Elapsed.TotalSeconds >
                                Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(i).COMLossTime Then
                                    Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(i).COMLoss = True
                                End If

                            End If

                        Next
                        ' LIN loss is checked only when the database defines LIN slave signals or
                        ' commands.
                        If DBConfiguration.LINSignalsSlaveMsgFound OrElse
                    DBConfiguration.LINCommandsSlaveMsgFound Then
                            For i = 0 To Configuration.NoOfLINPortsPerGARVIDEX - 1
                                If Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(i).COMLossTime > 0 AndAlso Not Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(i).COMLoss Then
                                    If Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(i).COMLossTimer.Elapsed.TotalSeconds >
                                Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(i).COMLossTime Then
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(i).COMLoss = True
                                    End If

                                End If

                            Next
                        End If

                    End If

                ElseIf Me._GARVIDEXExtraIdx >= 0 AndAlso Configuration.GARVIDEXExtraCnt > 0 AndAlso Me._GARVIDEXOffsetOfDUTIdx = -1 Then

                    ' Extra-adapter handler: only its CAN ports are read and checked for loss.
                    If Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).InitializedFlg OrElse
                                Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).IsInitializingFlg Then
                        ReaderSub()

                        ' Extra adapters use their own CAN port count and the same loss rule as
                        ' the main CAN ports.
                        For i = 0 To Configuration.NoOfCANPortsPerExtraGARVIDEX - 1
                            If Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).CAN(i).COMLossTime > 0 AndAlso Not Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).CAN(i).COMLoss Then
                                If Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).CAN(i).COMLossTimer.Elapsed.TotalSeconds >
                                Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).CAN(i).COMLossTime Then
                                    Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).CAN(i).COMLoss = True
                                End If

                            End If

                        Next
                    End If

                ElseIf Me._GARVIDEXIdx = -1 AndAlso Me._GARVIDEXExtraIdx = -1 Then
                    ' With both indices -1 the thread stops. Any other unmatched state leaves the
                    ' loop idling and sleeping until Kill or isActive ends it.
                    Exit Do
                End If
            Loop
            ' Runs on every normal exit from the loop, so code watching isActive can see the
            ' reader has finished.
            Me._RThread.isActive = False

        End Sub

        ''' <summary>
        ''' Reads packets until GetReceivePacket returns False or ReaderSubTime seconds pass since
        ''' entry. An exception ends the burst, and the Catch discards it, so ReaderThread simply
        ''' calls again on its next pass.
        ''' </summary>
        Private Sub ReaderSub()

            Dim GetReceivePacketStillRcving As Boolean = True
            Dim myStopWatch As Stopwatch = Stopwatch.StartNew
            Dim PacketProcessed As Boolean = False
            Try
                Do

                    ' A new message object for each packet, so a message stored elsewhere (such as
                    ' the LIN Unknown slot) is not changed by later reads.
                    Dim ComSnd As New ClassCOMMessage(Me._GARVIDEXIdx)
                    GetReceivePacketStillRcving = GetReceivePacket(ComSnd)

                    ' For an extra-adapter handler the loop only reads packets and restarts the
                    ' CAN loss timer of the receiving port.
                    If GetReceivePacketStillRcving AndAlso Me._GARVIDEXIdx >= 0 AndAlso Me._GARVIDEXOffsetOfDUTIdx >= 0 Then
                        ' Stamps the handler's indices on the message, because LogCOMMessage and
                        ' the type handlers use them to find the adapter configuration.
                        ComSnd.Msg.GARVIDEX.Idx = Me._GARVIDEXIdx
                        ComSnd.Msg.GARVIDEX.OffsetOfDUTIdx = Me._GARVIDEXOffsetOfDUTIdx

                        Select Case ComSnd.Msg.GARVIDEX.Channel.Type
                            Case ChannelTypes.CAN
                                ' Packets for an out-of-range or disabled port are dropped without
                                ' logging or any timer reset.
                                If ComSnd.Msg.GARVIDEX.Port.Idx < Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN.Length AndAlso Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).Enabled Then
                                    'Reset COMLoss detection
                                    Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).COMLoss = False
                                    Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).COMLossTimer = Stopwatch.StartNew
                                    ComSnd.Msg.GARVIDEX.Port.Name = Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).PortName
                                    ' A pending flow-control wait matches a frame with the
                                    ' expected ID, at least 8 characters of data and first byte
                                    ' 0x30. Bytes 2 and 3 (characters 3-4 and 6-7) give
                                    ' packets-to-send and separation time, so "30 08 14" yields 8
                                    ' and 0x14 = 20.
                                    If Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId >= 0 AndAlso
                                            Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = ComSnd.Msg.Rcv.Actual.Id AndAlso
                                                ComSnd.Msg.Rcv.Data.Actual.Length >= 8 AndAlso Val("&H" & ComSnd.Msg.Rcv.Data.Actual.Substring(0, 2)) = &H30 Then
                                        ' Setting the expected ID to UInteger.MaxValue consumes
                                        ' the wait, so only the first matching frame is used.
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = UInteger.MaxValue
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend = Val32("&H" & ComSnd.Msg.Rcv.Data.Actual.Substring(3, 2))
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime = Val32("&H" & ComSnd.Msg.Rcv.Data.Actual.Substring(6, 2))
                                        LogCOMMessage(ComSnd, False)
                                        ' The flow-control frame ends the burst at once, and later
                                        ' packets wait for the next ReaderThread pass.
                                        Exit Sub
                                    End If
                                    PacketProcessed = False

                                    ' Offers the packet to the CAN handler once per name in
                                    ' RcvAndXmitMsgTypes, in enum order; the first handler that
                                    ' returns True claims it.
                                    For i = 0 To [Enum].GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1

                                        If ProcessCANRcvrPacket(ComSnd, i, GetReceivePacketStillRcving, myStopWatch) Then
                                            PacketProcessed = True
                                            Exit For

                                        End If

                                    Next
                                    ' Unclaimed packets with data are logged as received, which
                                    ' also adds their ID to an enabled unexpected-ID list.
                                    If Not PacketProcessed AndAlso ComSnd.Msg.Rcv.Data.Actual.Length > 0 Then
                                        LogCOMMessage(ComSnd, False)

                                    End If
                                End If

                            Case ChannelTypes.LIN

                                If ComSnd.Msg.GARVIDEX.Port.Idx < Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN.Length AndAlso Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(ComSnd.Msg.GARVIDEX.Port.Idx).Enabled Then
                                    ComSnd.Msg.GARVIDEX.Port.Name = Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(ComSnd.Msg.GARVIDEX.Port.Idx).PortName
                                    'remove preceding ID

                                    If ComSnd.Msg.Rcv.Data.Actual.Length >= 2 Then
                                        ' Drops the first two characters (the ID byte) and trims,
                                        ' so "3C 01 02" becomes "01 02". Data of exactly two
                                        ' characters becomes empty.
                                        ComSnd.Msg.Rcv.Data.Actual = ComSnd.Msg.Rcv.Data.Actual.Substring(2, ComSnd.Msg.Rcv.Data.Actual.Length - 2).Trim

                                    End If
                                    ' The loss timer restarts only when payload remains after the
                                    ' ID is removed, so an ID-only frame does not count as
                                    ' activity.
                                    If ComSnd.Msg.Rcv.Data.Actual.Length >= 1 Then
                                        'Reset COMLoss detection
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(ComSnd.Msg.GARVIDEX.Port.Idx).COMLoss = False
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(ComSnd.Msg.GARVIDEX.Port.Idx).COMLossTimer = Stopwatch.StartNew
                                    End If
                                    PacketProcessed = False

                                    For i = 0 To [Enum].GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1

                                        If ProcessLINRcvrPacket(ComSnd, i, GetReceivePacketStillRcving, myStopWatch) Then
                                            PacketProcessed = True
                                            Exit For

                                        End If

                                    Next
                                    If Not PacketProcessed AndAlso ComSnd.Msg.Rcv.Data.Actual.Length > 0 Then
                                        'catch unexpected
                                        ComSnd.Msg.Type = RcvAndXmitMsgTypes.Unknown
                                        ' Unclaimed LIN packets become the ACT of the Unknown
                                        ' receive slot, replacing whatever was stored there
                                        ' before.
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).LIN(ComSnd.Msg.GARVIDEX.Port.Idx).RcvMsg(ComSnd.Msg.Type).ACT = ComSnd
                                        LogCOMMessage(ComSnd, False)

                                    End If
                                End If
                            Case ChannelTypes.GARVIDEX
                                ' Every adapter message with data is logged after the prefix
                                ' checks below.
                                If ComSnd.Msg.Rcv.Data.Actual.Length > 0 Then

                                    ' A message starting with "22 20" starts the
                                    ' command-processing timer only when the flag is False, so
                                    ' repeats do not restart it; each one still sets
                                    ' CommandProcessingTimeoutReceived. A message starting with
                                    ' "02 02 A0" clears the flag.
                                    If ComSnd.Msg.Rcv.Data.Actual.Trim.Length >= "22 20".Length AndAlso
                                        ComSnd.Msg.Rcv.Data.Actual.Substring(0, "22 20".Length) = "22 20" Then

                                        If Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CommandProcessingTimeout = False Then
                                            Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CommandProcessingTimeoutTimer = Stopwatch.StartNew
                                            Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CommandProcessingTimeout = True
                                        End If
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CommandProcessingTimeoutReceived = True

                                    ElseIf ComSnd.Msg.Rcv.Data.Actual.Trim.Length >= "02 02 A0".Length AndAlso ComSnd.Msg.Rcv.Data.Actual.Substring(0, "02 02 A0".Length) = "02 02 A0" Then
                                        Configuration.GARVIDEX(Me._GARVIDEXIdx, Me._GARVIDEXOffsetOfDUTIdx).CommandProcessingTimeout = False
                                    End If
                                    LogCOMMessage(ComSnd, False)

                                End If
                        End Select

                    ElseIf GetReceivePacketStillRcving AndAlso Me._GARVIDEXExtraIdx >= 0 AndAlso Me._GARVIDEXOffsetOfDUTIdx = -1 AndAlso
                            ComSnd.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN AndAlso ComSnd.Msg.GARVIDEX.Port.Idx < Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).CAN.Length Then
                        'Reset COMLoss detection
                        Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).COMLoss = False
                        ' An extra adapter only restarts the loss timer of the receiving CAN port;
                        ' its packets are neither processed nor logged here.
                        Configuration.GARVIDEXExtra(Me._GARVIDEXExtraIdx).CAN(ComSnd.Msg.GARVIDEX.Port.Idx).COMLossTimer = Stopwatch.StartNew
                    End If

                Loop Until myStopWatch.Elapsed.TotalSeconds > DBConfiguration.ReaderSubTime OrElse GetReceivePacketStillRcving = False
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Uses the same throttling as ReaderThread with the write settings. WriterSub is called
        ''' only for a main adapter whose index is below GARVIDEXCnt. Any other handler, unless both
        ''' indices are -1, just loops and sleeps until Kill or isActive stops it.
        ''' </summary>
        Private Sub WriterThread()


            Dim SleepCount As Integer = 0
            Dim myStopWatch As Stopwatch = Stopwatch.StartNew

            Do While Me._WThread.isActive AndAlso Not Me._WThread.Kill

                If DBConfiguration.WriteThreadTimeoutInt > 0 Then
                    If SleepCount >= DBConfiguration.WriteThreadFactor Then
                        Threading.Thread.Sleep(DBConfiguration.WriteThreadTimeoutInt)
                        SleepCount = 0
                    Else
                        SleepCount += 1
                    End If
                End If

                If Me._GARVIDEXIdx >= 0 AndAlso Me._GARVIDEXOffsetOfDUTIdx >= 0 Then

                    ' The GARVIDEXCnt bound is checked before WriterSub touches this adapter.
                    If Me._GARVIDEXIdx < Configuration.GARVIDEXCnt Then
                        ' The index was bounds-checked in the line above, so WriterSub is reached
                        ' only for a configured main adapter.
                        WriterSub()


                    End If
                ElseIf Me._GARVIDEXIdx = -1 AndAlso Me._GARVIDEXExtraIdx = -1 Then
                    ' Both indices -1 ends the writer the same way as the reader.
                    Exit Do
                End If

            Loop

            ' Clearing isActive on exit lets other code see that the writer loop has stopped.
            Me._WThread.isActive = False

        End Sub

        End Class
End Class
