' Runs one pass of the outgoing side of one device link, picked out by the two index fields into
' Configuration.GARVIDEX. Each pass does one kind of work, in priority order: send one queued
' command, start initialization, send a port update, send a relay update, or else move bus
' traffic, one message per CAN and LIN port. Stopwatches and flags on the device entry pace
' commands and track initialization across passes, so progress depends on the routine being called
' repeatedly. Requests set elsewhere (initialize, update, relay, the queues) decide what each pass
' does.
Imports System.Threading
Imports System.Runtime.Serialization.Formatters.Binary
Partial Public Class ClassGARVIDEX
    Partial Public Class ClassCOMHandler
        ''' <summary>
        ''' Row index into Configuration.GARVIDEX; a negative value makes WriterSub return at once
        ''' without touching any state.
        ''' </summary>
        Public _GARVIDEXIdx As Integer
        ''' <summary>
        ''' Column index paired with _GARVIDEXIdx; a negative value also disables the writer, and
        ''' both must lie within the array bounds or the access throws and the Catch below traces
        ''' it.
        ''' </summary>
        Public _GARVIDEXOffsetOfDUTIdx As Integer
        ''' <summary>
        ''' One instance for the whole class: WriterSub reads its CANMsgCommandsArray to flag sent
        ''' interval starts and calls its FixCOMMsgPaddingAndHeaderInfo to rebuild LIN follow-up
        ''' headers.
        ''' </summary>
        Public Shared DBConfiguration As DBConfigurationStruct

        ''' <summary>
        ''' Does one unit of writing and returns; apart from the 20 ms LIN pause it never waits, so
        ''' pacing comes from the stopwatches and from how often the caller runs it.
        ''' </summary>
        Private Sub WriterSub()

            Dim ClassAVTCOMMSgToSend As ClassCOMMessage = Nothing

            Try
                If _GARVIDEXIdx < 0 Then
                    Exit Sub
                Else
                    If _GARVIDEXOffsetOfDUTIdx < 0 Then
                        Exit Sub
                    Else
                        ' A device whose status flag is off gets no commands and no bus traffic.
                        If Not (Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DeviceStatusFlg) Then Exit Sub
                    End If
                End If

                ' Queued commands outrank all other work: while this queue holds anything,
                ' initialization, updates and CAN/LIN traffic wait.
                If Not (IsNothing(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CommandsToSend)) AndAlso Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CommandsToSend.Count > 0 Then
                    ' The flag waives the InitializeRcvMsgTime wait for the next command. It is set
                    ' by the initialization request and, while initializing, by each reply of the
                    ' device (LogCOMMessage). It is cleared on the next line even if the
                    ' between-commands check then exits, so it is used up once.
                    If Not Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializeRcvMsgFlg AndAlso Not Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializeRcvMsgTimer.Elapsed.TotalSeconds > Configuration.InitializeRcvMsgTime Then Exit Sub
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializeRcvMsgFlg = False

                    ' Strict greater-than: with CommandsInBetweenTime at 0.5, a pass 0.4 s after
                    ' the last send exits and the command stays queued for a later pass.
                    If Not Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CommandsInBetweenTimer.Elapsed.TotalSeconds > Configuration.CommandsInBetweenTime Then Exit Sub
                    ' Only one command leaves the queue per pass.
                    Dim ComMsgToSend As GARVIDEXStruct.CommandsToSendStruct = Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CommandsToSend.Dequeue

                    SendAVTCMDMessage(ComMsgToSend)

                    ' Checked right after the dequeue, so the pass that sends the last command is
                    ' the one that ends initialization.
                    If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CommandsToSend.Count = 0 Then
                        'NOTE: The commands have been sent, but may not necessarily be done processing yet.
                        If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IsInitializingFlg Then
                            'Finished with initialization
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IsInitializingFlg = False
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializedFlg = True
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).Altered = False
                            ' The change is signalled outward through the network flag and the
                            ' test form's update flag.
                            Configuration.NetworkStateChangedFlg = True

                            TestForm.PIF.GARVIDEX.GARVIDEXUpdateCom = True
                        End If
                    End If

                    ' Both timers restart after every sent command, so the next command waits for
                    ' both intervals measured from this send.
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializeRcvMsgTimer = Stopwatch.StartNew
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CommandsInBetweenTimer = Stopwatch.StartNew
                Else
                    If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).SendInitializeFlg Then
                        ' Initialization starts only once WaitForCommandProcessingTimeoutFinished
                        ' reports the wait over; until then SendInitializeFlg stays set and the
                        ' request is retried on later passes.
                        If WaitForCommandProcessingTimeoutFinished() Then
                            ' InitializedFlg is cleared before InitializeGARVIDEX runs, so the
                            ' device reads as uninitialized while its setup commands are queued.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializedFlg = False
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).SendInitializeFlg = False
                            InitializeGARVIDEX()

                            ' InitializeGARVIDEX may queue nothing. In that case the device counts as
                            ' initialized at once; otherwise the last queued command completes
                            ' initialization.
                            If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CommandsToSend.Count = 0 Then
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializedFlg = True
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).Altered = False
                                Exit Sub
                            Else
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).IsInitializingFlg = True
                            End If

                            ' The pass exits after queuing, so the first setup command goes out on
                            ' a later pass, skipping the InitializeRcvMsgTime wait but still
                            ' subject to CommandsInBetweenTime.
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializeRcvMsgFlg = True
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializeRcvMsgTimer = Stopwatch.StartNew
                            Configuration.NetworkStateChangedFlg = True
                            Exit Sub
                        Else
                            ' While an initialize request waits, a device never initialized gets
                            ' no bus traffic; an already initialized one keeps moving CAN and LIN
                            ' messages meanwhile.
                            If Not (Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).InitializedFlg) Then Exit Sub
                        End If
                    Else
                        If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).SendUpdate Then
                            ' Unlike the initialize branch, a waiting update request blocks bus
                            ' traffic, and SendUpdate stays set until the wait ends.
                            If Not (WaitForCommandProcessingTimeoutFinished()) Then Exit Sub
                            Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).SendUpdate = False
                            UpdateGARVIDEXPort()
                            Exit Sub
                        Else
                            ' Relay updates need no processing wait and are sent at once.
                            If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).Relay.Update Then
                                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).Relay.Update = False
                                UpdateGARVIDEXRelay()
                                Exit Sub
                            End If
                        End If
                    End If

                    ' Each CAN port sends at most one message per pass: Exit For leaves only the
                    ' message-type loop, so the outer loop goes on to the next port.
                    For CanPortIdx As Integer = 0 To Configuration.NoOfCANPortsPerGARVIDEX - 1
                        ' Types are scanned in index order and the first non-empty queue wins;
                        ' with messages waiting in queues 0 and 2, only queue 0 gives one this
                        ' pass.
                        For MsgTypeIdx As Integer = 0 To System.Enum.GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1
                            If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(CanPortIdx).XmitMsg(MsgTypeIdx).Count > 0 Then
                                ClassAVTCOMMSgToSend = DirectCast(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(CanPortIdx).XmitMsg(MsgTypeIdx).Dequeue, ClassCOMMessage)
                                ' Stamps are set at send time, overwriting any values set when the
                                ' message was queued.
                                ClassAVTCOMMSgToSend.Msg.TimeStamp = Format(Now, "HH:mm:ss.fff")
                                ClassAVTCOMMSgToSend.Msg.DateStamp = Format(Now, "MM/dd/yyyy")

                                SendGARVIDEXMessage(ClassAVTCOMMSgToSend)
                                ' Sending an interval-start message marks its entry in
                                ' CANMsgCommandsArray as sent, found through this device's row and
                                ' the message's Rcv.ArrayIdx.
                                If ClassAVTCOMMSgToSend.Msg.Type = RcvAndXmitMsgTypes.TxIntervalStart Then
                                    DBConfiguration.CANMsgCommandsArray(_GARVIDEXIdx, ClassAVTCOMMSgToSend.Msg.Rcv.ArrayIdx).Msg.Commands.SentFinished = True
                                End If
                                Exit For
                            End If
                        Next
                    Next

                    ' LIN ports are served after CAN in the same pass, again one queued message
                    ' per port.
                    For LinPortIdx As Integer = 0 To Configuration.NoOfLINPortsPerGARVIDEX - 1
                        For MsgTypeIdx As Integer = 0 To System.Enum.GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1
                            If Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(LinPortIdx).XmitMsg(MsgTypeIdx).Count > 0 Then
                                ClassAVTCOMMSgToSend = DirectCast(Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).LIN(LinPortIdx).XmitMsg(MsgTypeIdx).Dequeue, ClassCOMMessage)
                                ClassAVTCOMMSgToSend.Msg.TimeStamp = Format(Now, "HH:mm:ss.fff")
                                ClassAVTCOMMSgToSend.Msg.DateStamp = Format(Now, "MM/dd/yyyy")
                                SendGARVIDEXMessage(ClassAVTCOMMSgToSend)

                                ' UInteger.MaxValue marks no expected reply, and a reply expected
                                ' on the sent frame's own id needs no second frame either.
                                If ClassAVTCOMMSgToSend.Msg.Rcv.Expected.Id = UInteger.MaxValue OrElse ClassAVTCOMMSgToSend.Msg.Rcv.Expected.Id = ClassAVTCOMMSgToSend.Msg.Xmit.Id Then Exit For

                                ' Otherwise the same message object goes out again 20 ms later on
                                ' the expected reply id with its data cleared, after
                                ' FixCOMMsgPaddingAndHeaderInfo rebuilds padding and header for
                                ' that id.
                                Threading.Thread.Sleep(20)
                                ClassAVTCOMMSgToSend.Msg.Xmit.Id = ClassAVTCOMMsgToSend.Msg.Rcv.Expected.Id
                                ClassAVTCOMMsgToSend.Msg.Xmit.IdHex = ClassAVTCOMMsgToSend.Msg.Rcv.Expected.IdHex
                                ClassAVTCOMMsgToSend.Msg.Xmit.IdHexPadded = ClassAVTCOMMsgToSend.Msg.Rcv.Expected.IdHexPadded
                                ClassAVTCOMMsgToSend.Msg.Xmit.Id29Bit = ClassAVTCOMMsgToSend.Msg.Rcv.Expected.Id29Bit
                                ClassAVTCOMMsgToSend.Msg.Xmit.DataEncoded = ""
                                ClassAVTCOMMsgToSend.Msg.Xmit.DataEncodedLength = 0
                                DBConfiguration.FixCOMMsgPaddingAndHeaderInfo(ClassAVTCOMMsgToSend.Msg, ClassAVTCOMMsgToSend.Msg.Type)
                                ClassAVTCOMMsgToSend.Msg.TimeStamp = Format(Now, "HH:mm:ss.fff")
                                ClassAVTCOMMsgToSend.Msg.DateStamp = Format(Now, "MM/dd/yyyy")
                                SendGARVIDEXMessage(ClassAVTCOMMsgToSend)
                                Exit For
                            End If
                        Next
                    Next
                End If

            Catch ex As Exception
                ' Errors, such as out-of-range indexes, are only traced; the next pass starts from
                ' whatever flags this one had already changed.
                System.Diagnostics.Trace.TraceError(ex.ToString())
            End Try

        End Sub

    End Class

End Class
