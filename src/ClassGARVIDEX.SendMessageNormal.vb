' Sends one outgoing message on the device's serial port in one of three ways: as a single packet,
' as the whole buffer, or as a first packet followed by numbered consecutive packets paced by a
' flow-control handshake. The handshake runs through the shared RcvExpectedFlowId field of the
' selected channel in Configuration. This method sets that field to the expected receive id, then
' polls until other code resets it to UInteger.MaxValue and supplies a block size and separation
' time. _GARVIDEXIdx above -1 selects the main device table, and otherwise _GARVIDEXExtraIdx
' selects the extra table. Exceptions lead to reconnects up to a configured count, after which the
' device is flagged as disconnected.
Imports System.Threading

Partial Public Class ClassGARVIDEX
	Partial Public Class ClassCOMHandler
		''' <summary>
		''' Returns an ErrorCode whose Code is 0 on success. A missing flow control returns -3005 at
		''' once, with no retry. An exception also sets -3005 but raises RetryCount and goes through
		''' reconnect and retry.
		''' </summary>
		Private Function SendGARVIDEXMessageNormal(COMSND As ClassCOMMessage) As ErrorCode
			Dim Err As ErrorCode
			' Err is created once, outside the retry loop, so RetryCount accumulates over every
			' failed attempt.
			Err = New ErrorCode With {.SubRoutine = "SendGARVIDEXMessageNormal", .MessageFormat = "Error: GARVIDEX Network: {0}", .Code = 0, .Message = "", .RetryCount = 0}
			Dim AltCANIdOffset As Integer
			Dim IdByte As Integer

			Dim XmitIdx As Integer
			' -1 means no block size has been read yet. The per-packet countdown only runs when a
			' flow control reports a positive block size.
			Dim FlowControlPacketsToSend As Integer = -1
			' A multi-frame send rewrites the buffer and the length, so each attempt starts
			' from these copies.
			Dim OrigDataBytes As Byte() = CType(COMSND.Msg.Xmit.GARVIDEXDataBytes.Clone(), Byte())
			Dim OrigDataBytesLength = COMSND.Msg.Xmit.GARVIDEXDataBytesLength
			Do
				Try
					Array.Copy(OrigDataBytes, COMSND.Msg.Xmit.GARVIDEXDataBytes, OrigDataBytes.Length)
					COMSND.Msg.Xmit.GARVIDEXDataBytesLength = OrigDataBytesLength
					XmitIdx = 0
					' XmitIdx is where CAN data starts in the packet: 4 header bytes, 2 more for
					' an id above 11 bits, and 1 more for GARVIDEX423.
					If COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
						' For example, a 29-bit id on a GARVIDEX423 gives 4 + 2 + 1 = 7.
						XmitIdx = 4
						If COMSND.Msg.Xmit.Id > 2047 Then
							XmitIdx += 2
						End If
						If COMSND.Msg.GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then XmitIdx += 1
					ElseIf COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.LIN Then
						XmitIdx = 4
					End If
					' Byte 0 counts the packet bytes after itself, so a buffer whose length equals
					' byte 0 plus 1 fits in one packet; for example, byte 0 = 12 with length 13.
					If COMSND.Msg.Xmit.GARVIDEXDataBytesLength = CShort(COMSND.Msg.Xmit.GARVIDEXDataBytes(0) + 1) Then
						If COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
							' Setting the field to MaxValue means no flow control is awaited for
							' this send.
							If _GARVIDEXIdx > -1 Then
								Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = UInteger.MaxValue
							Else
								Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = UInteger.MaxValue
							End If
						End If
						COMSND.Msg.Xmit.Sent = ""
						' Sent shows at most 8 bytes starting at XmitIdx, as two-digit hex
						' separated by spaces, so 10 becomes "0A". The bound check stops at the
						' end of the array.
						For iIdx As Integer = 0 To 7
							If (XmitIdx + iIdx) >= COMSND.Msg.Xmit.GARVIDEXDataBytes.Length Then Exit For
							COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + iIdx)).PadLeft(2, "0") & " "
						Next
						COMSND.Msg.Xmit.Sent = COMSND.Msg.Xmit.Sent.Trim
						LogCOMMessage(COMSND, True)
						COMSND.Msg.PacketIdx = 0
						_Port.Write(COMSND.Msg.Xmit.GARVIDEXDataBytes, 0, COMSND.Msg.Xmit.GARVIDEXDataBytesLength)
					ElseIf COMSND.Msg.Xmit.GARVIDEXDataBytesLength = Int32.MaxValue Then
						If COMSND.Msg.GARVIDEX.Channel.Type = ChannelTypes.CAN Then
							If _GARVIDEXIdx > -1 Then
								Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = UInteger.MaxValue
							Else
								Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = UInteger.MaxValue
							End If
						End If
						COMSND.Msg.Xmit.Sent = ""
						For iIdx As Integer = 7 To COMSND.Msg.Xmit.GARVIDEXDataBytes.Length - 1
							COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(iIdx)).PadLeft(2, "0") & " "
						Next
						COMSND.Msg.Xmit.Sent = COMSND.Msg.Xmit.Sent.Trim
						LogCOMMessage(COMSND, True)
						COMSND.Msg.PacketIdx = 0
						_Port.Write(COMSND.Msg.Xmit.GARVIDEXDataBytes, 0, COMSND.Msg.Xmit.GARVIDEXDataBytes.Length)
					Else
						' 33 (0x21) is the marker for the first consecutive packet. It counts up
						' to 47 and then wraps to 32, so its low nibble runs 1 to 15 and then 0.
						IdByte = 33
						' The next unsent data byte sits after the 8 bytes the first packet
						' carries. For example, XmitIdx 4 with length 30 gives offset 12 and 18
						' bytes left, sent as 7, 7 and 4.
						AltCANIdOffset = XmitIdx + 8
						COMSND.Msg.Xmit.GARVIDEXDataBytesLength -= (XmitIdx + 8)
						If _GARVIDEXIdx > -1 Then
							' The field is armed before the first write. The wait below treats its
							' reset to UInteger.MaxValue as the arrival of the flow control.
							Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = COMSND.Msg.Rcv.Expected.Id
						Else
							Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = COMSND.Msg.Rcv.Expected.Id
						End If
						COMSND.Msg.Xmit.Sent = ""
						For iIdx As Integer = 0 To 7
							If (XmitIdx + iIdx) >= COMSND.Msg.Xmit.GARVIDEXDataBytes.Length Then
								Exit For
							End If
							COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + iIdx)).PadLeft(2, "0") & " "
						Next iIdx
						COMSND.Msg.PacketIdx = 0
						LogCOMMessage(COMSND, True)
						' Only the first packet is written here, byte 0 plus 1 bytes long.
						_Port.Write(COMSND.Msg.Xmit.GARVIDEXDataBytes, 0, CShort(COMSND.Msg.Xmit.GARVIDEXDataBytes(0) + 1))
						While True
							' Poll every 1 ms until RcvExpectedFlowId reads UInteger.MaxValue
							' again or the timeout in seconds passes. On timeout the rest is not
							' sent and the failure is logged.
							With Stopwatch.StartNew()
								Do
									Thread.Sleep(1)
									If If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId) = UInteger.MaxValue Then Exit Do
								Loop Until .Elapsed.TotalSeconds > DBConfiguration.RcvExpectedIdFlowControlTimeout
								' The field is checked again because the loop above also ends on
								' timeout.
								If If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId) = UInteger.MaxValue Then
									' This is the block size from the flow control. A value of 0
									' sends everything that remains with no further waits.
									FlowControlPacketsToSend = If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend)
									If FlowControlPacketsToSend > 0 Then
										' The field is re-armed only when the block cannot cover
										' the remainder. For example, a block of 2 covers 14
										' bytes, so with 18 left it re-arms and waits again after
										' the second packet.
										If (FlowControlPacketsToSend * 7) < COMSND.Msg.Xmit.GARVIDEXDataBytesLength Then
											If _GARVIDEXIdx > -1 Then
												Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = COMSND.Msg.Rcv.Expected.Id
											Else
												Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowId = COMSND.Msg.Rcv.Expected.Id
											End If
										End If
									End If
									Do
										If COMSND.Msg.Xmit.GARVIDEXDataBytesLength >= 7 Then
											' Each packet reuses the first packet's slots: the
											' marker goes at XmitIdx and 7 data bytes follow it.
											' The data is copied forward from AltCANIdOffset,
											' which stays at least 7 ahead of the destination, so
											' unsent data is read before its position is
											' overwritten.
											COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx) = CByte(IdByte)
											COMSND.Msg.Xmit.Sent = Hex(IdByte).PadLeft(2, "0") & " "
											For bIdx As Integer = 0 To 6
												COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + bIdx + 1) = COMSND.Msg.Xmit.GARVIDEXDataBytes(AltCANIdOffset + bIdx)
												If bIdx < 6 Then
													COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(AltCANIdOffset + bIdx)).PadLeft(2, "0") & " "
												Else
													COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(AltCANIdOffset + bIdx)).PadLeft(2, "0")
												End If
											Next
											AltCANIdOffset += 7
											COMSND.Msg.Xmit.GARVIDEXDataBytesLength -= 7
										Else
											' For the last, partial packet, the remaining bytes
											' are copied and the unused slots zeroed. When padding
											' is enabled, those zeros also appear in Sent.
											COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx) = CByte(IdByte)
											COMSND.Msg.Xmit.Sent = Hex(IdByte).PadLeft(2, "0") & " "
											For bIdx As Integer = 0 To 6
												If bIdx < COMSND.Msg.Xmit.GARVIDEXDataBytesLength Then
													COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + bIdx + 1) = COMSND.Msg.Xmit.GARVIDEXDataBytes(AltCANIdOffset + bIdx)
													If bIdx < COMSND.Msg.Xmit.GARVIDEXDataBytesLength Then
														COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + bIdx + 1)).PadLeft(2, "0") & " "
													Else
														COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + bIdx + 1)).PadLeft(2, "0")
													End If
												Else
													COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + bIdx + 1) = 0
													If If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(COMSND.Msg.GARVIDEX.Idx, COMSND.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).PaddingEnFlg, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).PaddingEnFlg) Then
														If bIdx < 6 Then
															COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + bIdx + 1)).PadLeft(2, "0") & " "
														Else
															COMSND.Msg.Xmit.Sent += Hex(COMSND.Msg.Xmit.GARVIDEXDataBytes(XmitIdx + bIdx + 1)).PadLeft(2, "0")
														End If
													End If
												End If
											Next
											' Without padding, the length byte is reduced by the number of unused
											' slots, so the write below sends fewer bytes. For
											' example, 3 bytes left lowers byte 0 by 4.
											If Not If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(COMSND.Msg.GARVIDEX.Idx, COMSND.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).PaddingEnFlg, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).PaddingEnFlg) Then
												COMSND.Msg.Xmit.GARVIDEXDataBytes(0) = CByte(COMSND.Msg.Xmit.GARVIDEXDataBytes(0) - (7 - COMSND.Msg.Xmit.GARVIDEXDataBytesLength))
											End If
											' Zero ends the Do loop after this write.
											COMSND.Msg.Xmit.GARVIDEXDataBytesLength = 0
										End If
										COMSND.Msg.PacketIdx += 1
										LogCOMMessage(COMSND, True)
										' The write length comes from byte 0, which the unpadded
										' last packet has lowered.
										_Port.Write(COMSND.Msg.Xmit.GARVIDEXDataBytes, 0, CShort(COMSND.Msg.Xmit.GARVIDEXDataBytes(0) + 1))
										IdByte += 1
										If IdByte > 47 Then IdByte = 32
										If FlowControlPacketsToSend > 0 Then FlowControlPacketsToSend -= 1
										' When the block countdown reaches 0 with data left,
										' Continue While starts a new timed wait for the next flow
										' control, which was re-armed above.
										If If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketsToSend) > 0 AndAlso FlowControlPacketsToSend = 0 AndAlso COMSND.Msg.Xmit.GARVIDEXDataBytesLength > 0 Then Continue While
										' A value of 0 or more is in seconds and is converted to
										' milliseconds, so 0.005 gives 5. -1 uses the separation
										' time from the flow control, passed to Thread.Sleep as
										' milliseconds. Any other negative value sends without a
										' pause.
										If DBConfiguration.RcvExpectedIdFlowControlTimeBetweenPackets >= 0.0 Then
											Thread.Sleep(CInt(DBConfiguration.RcvExpectedIdFlowControlTimeBetweenPackets * 1000))
										ElseIf DBConfiguration.RcvExpectedIdFlowControlTimeBetweenPackets = -1.0 Then
											If If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime) > 0 Then
												Thread.Sleep(If(_GARVIDEXIdx > -1, Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime, Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).CAN(COMSND.Msg.GARVIDEX.Port.Idx).RcvExpectedFlowPacketSeparationTime))
											End If
										End If
									Loop Until COMSND.Msg.Xmit.GARVIDEXDataBytesLength <= 0
								Else
									' No flow control: the rest is not sent. Reported; the connection is kept.
									Err.Code = -3005
									Err.Message = "GARVIDEX.Idx: " & _GARVIDEXIdx.ToString & " GARVIDEXOffsetOfDUTIdx: " & _GARVIDEXOffsetOfDUTIdx.ToString & " Description: No flow control received for expected id 0x" & Hex(COMSND.Msg.Rcv.Expected.Id)
									TestForm.TestInfo.LogApplicationError.AddErrorEntry(Err.SubRoutine, Err.Code, Err.MessageFormat, Err.Message)
									Return Err
								End If
								Exit While
							End With
						End While
					End If
					' Every branch that finishes ends here, and clearing Code makes the check
					' below return success.
					Err.Code = 0
					Err.Message = ""
				Catch ex As Exception
					' Only exceptions reach the retry logic below.
					Err.Code = -3005
					Err.Message = "GARVIDEX.Idx: " & _GARVIDEXIdx.ToString & " GARVIDEXOffsetOfDUTIdx: " & _GARVIDEXOffsetOfDUTIdx.ToString & " Description: " & TesterCommonFunctions.ExceptionToString(ex)
					Err.ex = TesterCommonFunctions.ExceptionToString(ex)
					Err.RetryCount += 1
				End Try
				If Err.Code < 0 Then
					' For example, with a limit of 3, the first two exceptions reconnect and
					' retry, and the third leaves the loop.
					If Err.RetryCount < DBConfiguration.ConnectForceCntMaxSeqCounts Then
						' This reconnects the main device when both indexes are set, or otherwise
						' the extra device whose offset is -1. If neither case matches, the loop
						' retries without reconnecting.
						If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
							Dim ResetCmdToSend As New GARVIDEXStruct.CommandsToSendStruct
							With ResetCmdToSend
								.GARVIDEX.Idx = _GARVIDEXIdx
								.GARVIDEX.OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx
								.GARVIDEX.Port.Idx = COMSND.Msg.GARVIDEX.Port.Idx
								.GARVIDEX.Channel.Type = COMSND.Msg.GARVIDEX.Channel.Type
								WriteAVTCMDMessages(.GARVIDEX, "Re-Connect: RetryCount: " & Err.RetryCount.ToString, .Description)
							End With
							Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).COMHandler.Connect()
						Else
							If Configuration.GARVIDEXExtraCnt > 0 Then
								If _GARVIDEXExtraIdx >= 0 Then
									If _GARVIDEXOffsetOfDUTIdx = -1 Then
										Dim ResetCmdToSend As New GARVIDEXStruct.CommandsToSendStruct
										With ResetCmdToSend
											.GARVIDEX.Idx = _GARVIDEXExtraIdx
											.GARVIDEX.OffsetOfDUTIdx = _GARVIDEXOffsetOfDUTIdx
											.GARVIDEX.Port.Idx = COMSND.Msg.GARVIDEX.Port.Idx
											.GARVIDEX.Channel.Type = COMSND.Msg.GARVIDEX.Channel.Type
											WriteAVTCMDMessages(.GARVIDEX, "Re-Connect: RetryCount: " & Err.RetryCount.ToString, .Description)
										End With
										Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).COMHandler.Connect()
									End If
								End If
							End If
						End If
					Else
						Exit Do
					End If
				Else
					Return Err
				End If
			Loop
			' This is reached only after retries are exhausted. The error text and flags go on the
			' device entry, and the error is logged twice: once as the failure and once as -3008
			' for the disconnect.
			If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
				Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorMsg = "Error: " & Err.SubRoutine & " : " & Err.Message
				Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg = True
			End If
			TestForm.TestInfo.LogApplicationError.AddErrorEntry(Err.SubRoutine, Err.Code, Err.MessageFormat, Err.Message)
			If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
				Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DisconnectFlg = True
				TestForm.TestInfo.LogApplicationError.AddErrorEntry(Err.SubRoutine, -3008, "Error: GARVIDEX Network: {0}", Err.ex & " GARVIDEXIdx: " & _GARVIDEXIdx.ToString & " GARVIDEXOffsetOfDUTIdx" & _GARVIDEXOffsetOfDUTIdx.ToString & " was Disconnected")
			Else
				If Configuration.GARVIDEXExtraCnt > 0 Then
					If _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
						Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DisconnectFlg = True
						TestForm.TestInfo.LogApplicationError.AddErrorEntry(Err.SubRoutine, -3008, "Error: GARVIDEX Network: {0}", Err.ex & " GARVIDEXExtraIdx: " & _GARVIDEXExtraIdx.ToString & " was Disconnected")
					End If
				End If
			End If
			' Signals other code that a device's connection state has changed.
			Configuration.NetworkStateChangedFlg = True
			Return Err
		End Function

	End Class

End Class
