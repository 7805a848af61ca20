' Builds and queues the raw device commands that start and stop a LIN periodic message on one
' GARVIDEX device, and also builds CAN periodic packets. EnableLINPeriodicMsgByIdx builds the
' packet with GetLINPeriodicPacketToSend, then an interval packet, then the enable command from
' GetAVTCMDUseforCurrentModel. Each is queued on Configuration.GARVIDEX(Idx, OffsetOfDUTIdx)
' through AddToCommandsToSend, so queue order follows call order. Byte layouts depend on the model
' type: 843, 853 or 423. The packet builders return a Boolean and turn any exception into False,
' while the public methods report through an ErrorCode whose Code and Message are reassigned
' before each step.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.ComponentModel

Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler

#Region "FUNCTIONS: RECONSTITUTED (32-bit) DBConfigurationStruct"
        Partial Public Structure DBConfigurationStruct
            ''' <summary>
            ''' Queues, in order, the LIN periodic packet, its send interval, the enable command
            ''' and, on an 853 with SpecialMsg._Type 1, the ROL enable. A failed packet build or a
            ''' command not found stops the sequence and leaves Enabled and ContentUpdated
            ''' unchanged. GARVIDEX is ByRef, so the caller sees them set.
            ''' </summary>
            Public Function EnableLINPeriodicMsgByIdx(ByRef GARVIDEX As GARVIDEXParametersStruct, XmitId As UInteger, XmitData As String, MasterSlave As Integer, XmitTime As Double) As ErrorCode                                 '9-11-2014
                Dim SubName As String = "EnableLINPeriodicMsgByIdx"
                Dim sendBytes() As Byte = Nothing
                Dim subNoOfBytesToSend As Integer = 0
                Dim CommandFound As Boolean
                Dim whichModule As String = ""
                Dim CMDtoSend As GARVIDEX_CommandContentStruct

                ' Starts as Code 0 with an empty Message. Each later step overwrites both before
                ' its AddToCommandsToSend call and passes this same object in. Whatever it holds
                ' when CleanUp is reached, by falling through or by GoTo, becomes the return
                ' value.
                Dim tmpGARVIDEXErrCode As New ErrorCode
                tmpGARVIDEXErrCode.SubRoutine = SubName
                tmpGARVIDEXErrCode.MessageFormat = "Error: GARVIDEX LIN CMD: {0}"
                tmpGARVIDEXErrCode.Code = 0
                tmpGARVIDEXErrCode.Message = ""

                Try
                    whichModule = "GetLINPeriodicPacketToSend"
                    ' The first two steps' messages show the raw XmitData text. From the enable
                    ' step on, CMDtoSend is replaced by the PeriodicEnable template, so later
                    ' messages show that template's CommandString instead.
                    CMDtoSend.CommandString = XmitData
                    ' sendBytes is still Nothing here, so the builder sizes the array itself. On
                    ' False nothing has been queued yet, and the GoTo skips the setting of Enabled
                    ' and ContentUpdated.
                    If GetLINPeriodicPacketToSend(GARVIDEX, XmitId, XmitData, MasterSlave, sendBytes) = False Then
                        tmpGARVIDEXErrCode.Code = -3122
                        tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: There was an error obtaining the GARVIDEX periodic packet to send"
                        GoTo CleanUp
                    End If
                    ' Every ReDim in the builder sets the exact length, so the array length is the
                    ' byte count to queue. For a one-byte ID and data "01 02 03" that is 5 + 1 + 3
                    ' = 9.
                    subNoOfBytesToSend = sendBytes.Length
                    tmpGARVIDEXErrCode.Code = -3123
                    tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & whichModule & " DataContent: " & CMDtoSend.CommandString
                    Call Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, sendBytes, subNoOfBytesToSend, whichModule, tmpGARVIDEXErrCode, 0)

                    whichModule = "Set Periodic message interval count"
                    ' The type byte follows the same rule as the packet builders, &H70 plus the
                    ' length minus one. The 5-byte 843/853 packet gets &H74 and the 6-byte 423
                    ' packet gets &H75.
                    If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Or
                            GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                        subNoOfBytesToSend = 4 + 1
                        ReDim sendBytes(subNoOfBytesToSend - 1)
                        sendBytes(0) = Convert.ToByte(&H74)
                    ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                        subNoOfBytesToSend = 5 + 1
                        ReDim sendBytes(subNoOfBytesToSend - 1)
                        sendBytes(0) = Convert.ToByte(&H75)
                    End If
                    ' Byte 1 is the same for both layouts. Bytes 2 and 3 carry the LIN channel
                    ' number and the message number.
                    sendBytes(1) = Convert.ToByte(&H1B)
                    Dim linGARVIDEX As GARVIDEXParametersStruct = GARVIDEX
                    ' The channel is chosen for the LIN channel type from the port index on
                    ' linGARVIDEX. The value written to byte 2 is read from it after that call.
                    linGARVIDEX.SetChannelNoByPortIdxAndChannelType(ChannelTypes.LIN)
                    sendBytes(2) = Convert.ToByte(linGARVIDEX.Channel.No)
                    sendBytes(3) = Convert.ToByte(GARVIDEX.Msg.No)
                    If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Or
                            GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                        Dim intervalsBase10 As Integer
                        ' On 843/853 the interval is a count of MasterTime periods, rounded on the
                        ' implicit Double-to-Integer conversion. For example, XmitTime 0.1 with
                        ' MasterTime 0.01 gives 10. If MasterTime is 0 the quotient is infinite or
                        ' NaN, so the conversion throws and the catch returns -3121, after the LIN
                        ' packet has already been queued.
                        intervalsBase10 = XmitTime / Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).MasterTime
                        ' The count must fit one byte and not be zero, so it is clamped to 1..255.
                        ' A result of 0 or a negative one becomes 1, and 300 becomes 255.
                        If intervalsBase10 <= 0 Then
                            intervalsBase10 = 1
                        ElseIf intervalsBase10 > 255 Then
                            intervalsBase10 = 255
                        End If
                        sendBytes(4) = Convert.ToByte(intervalsBase10 And &HFF)
                    ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                        Dim intervalsBase10 As Integer
                        ' On a 423 the interval is XmitTime times 1000, clamped to 1..65535 and
                        ' sent high byte first. For example, 0.25 gives 250, sent as 00 FA, and
                        ' 1.5 gives 1500, sent as 05 DC.
                        intervalsBase10 = XmitTime * 1000.0
                        If intervalsBase10 <= 0 Then
                            intervalsBase10 = 1
                        ElseIf intervalsBase10 > 65535 Then
                            intervalsBase10 = 65535
                        End If
                        sendBytes(4) = Convert.ToByte((intervalsBase10 \ 256) And &HFF)
                        sendBytes(5) = Convert.ToByte(intervalsBase10 And &HFF)
                    End If
                    tmpGARVIDEXErrCode.Code = -3124
                    tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & whichModule & " DataContent: " & CMDtoSend.CommandString
                    Call Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, sendBytes, subNoOfBytesToSend, whichModule, tmpGARVIDEXErrCode, 0)

                    whichModule = "Enable the periodic message"
                    ' Cleared so that the interval packet array is not handed to the command
                    ' lookup, which fills sendBytes and subNoOfBytesToSend for the current model.
                    sendBytes = Nothing
                    ' LIN reuses the CAN PeriodicEnable template. Its replace values are the
                    ' message number and the on/off flag as two-digit hex joined by a comma:
                    ' Msg.No 10 gives "0A,01".
                    CMDtoSend = Configuration.CAN_CMD.PeriodicEnable
                    CMDtoSend.ReplaceNamesValues = Hex(GARVIDEX.Msg.No).PadLeft(2, "0"c)
                    CMDtoSend.ReplaceNamesValues &= "," & Hex(1).PadLeft(2, "0"c)
                    CommandFound = GetAVTCMDUseforCurrentModel(GARVIDEX, CMDtoSend, "", 0, sendBytes, subNoOfBytesToSend)
                    ' A missing template for this model stops here with -3125. The LIN packet and
                    ' interval packet have already been queued at this point.
                    If CommandFound = False Then
                        tmpGARVIDEXErrCode.Code = -3125
                        tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & whichModule & " DataContent: " & CMDtoSend.CommandString
                        GoTo CleanUp
                    End If
                    tmpGARVIDEXErrCode.Code = -3126
                    tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & whichModule & " DataContent: " & CMDtoSend.CommandString
                    Call Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, sendBytes, subNoOfBytesToSend, whichModule, tmpGARVIDEXErrCode, 0)

                    ' The ROL enable is an 853-only 5-byte packet: 74 49 05 msg 01. Its third byte
                    ' is fixed at 5 rather than taken from GARVIDEX.Channel.
                    If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                        If GARVIDEX.SpecialMsg._Type = 1 Then
                            whichModule = "Enable ROL function"
                            subNoOfBytesToSend = 4 + 1
                            ReDim sendBytes(subNoOfBytesToSend - 1)
                            sendBytes(0) = Convert.ToByte(&H74)
                            sendBytes(1) = Convert.ToByte(&H49)
                            sendBytes(2) = Convert.ToByte(5)
                            sendBytes(3) = Convert.ToByte(GARVIDEX.Msg.No)
                            sendBytes(4) = 1
                            tmpGARVIDEXErrCode.Code = -3127
                            tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & whichModule & " DataContent: " & CMDtoSend.CommandString
                            Call Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, sendBytes, subNoOfBytesToSend, whichModule, tmpGARVIDEXErrCode, 0)
                        End If
                    End If
                    ' Reached only when every queued step ran without a GoTo or an exception.
                    GARVIDEX.Enabled = True
                    GARVIDEX.ContentUpdated = True
                Catch ex As Exception
                    ' Any exception, including one from a byte conversion or the interval
                    ' division, lands here with -3121, and Enabled and ContentUpdated keep their
                    ' earlier values.
                    tmpGARVIDEXErrCode.Code = -3121
                    tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & TesterCommonFunctions.ExceptionToString(ex)
                End Try
' Both the failure GoTo jumps and the normal end of the Try arrive here, so the single assignment
' below is the only exit.
CleanUp:
                EnableLINPeriodicMsgByIdx = tmpGARVIDEXErrCode
            End Function

            ''' <summary>
            ''' Queues the PeriodicEnable template with flag 00 for GARVIDEX.Msg.No and clears
            ''' Enabled. GARVIDEX is ByRef, so the caller sees Enabled go False.
            ''' </summary>
            Public Function DisableLINPeriodicMsgByIdx(ByRef GARVIDEX As GARVIDEXParametersStruct) As ErrorCode                              '9-11-2014
                Dim SubName As String = "DisableLINPeriodicMsgByIdx"
                Dim sendBytes() As Byte = Nothing
                Dim subNoOfBytesToSend As Integer = 0
                Dim CommandFound As Boolean
                Dim whichModule As String = ""
                Dim CMDtoSend As GARVIDEX_CommandContentStruct

                Dim tmpGARVIDEXErrCode As New ErrorCode
                tmpGARVIDEXErrCode.SubRoutine = SubName
                tmpGARVIDEXErrCode.MessageFormat = "Error: GARVIDEX LIN CMD: {0}"
                tmpGARVIDEXErrCode.Code = 0
                tmpGARVIDEXErrCode.Message = ""

                Try
                    whichModule = "Disable the periodic message"
                    CMDtoSend = Configuration.CAN_CMD.PeriodicEnable
                    CMDtoSend.ReplaceNamesValues = Hex(GARVIDEX.Msg.No).PadLeft(2, "0"c)
                    ' Same template as the enable step in EnableLINPeriodicMsgByIdx, differing
                    ' only in the second value. Msg.No 10 gives "0A,00".
                    CMDtoSend.ReplaceNamesValues &= "," & Hex(0).PadLeft(2, "0"c)
                    CommandFound = GetAVTCMDUseforCurrentModel(GARVIDEX, CMDtoSend, "", 0, sendBytes, subNoOfBytesToSend)
                    ' When no command is found for the model, nothing is queued and Code stays 0.
                    ' Enabled is still set to False below.
                    If CommandFound Then
                        tmpGARVIDEXErrCode.Code = -3128
                        tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & whichModule & " DataContent: " & CMDtoSend.CommandString
                        Call Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, sendBytes, subNoOfBytesToSend, whichModule, tmpGARVIDEXErrCode, 0)
                    End If
                    GARVIDEX.Enabled = False
                Catch ex As Exception
                    ' The exception path returns -3127, a code EnableLINPeriodicMsgByIdx also uses
                    ' for its ROL step.
                    tmpGARVIDEXErrCode.Code = -3127
                    tmpGARVIDEXErrCode.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & TesterCommonFunctions.ExceptionToString(ex)
                End Try
                DisableLINPeriodicMsgByIdx = tmpGARVIDEXErrCode
            End Function

            ''' <summary>
            ''' Builds a CAN periodic packet with type, &amp;H18, DATAID and CHANNEL bytes (the last
            ''' two swapped on a 423), followed by the data. It switches to a long form once the
            ''' packet would pass 16 bytes. It returns False on any exception.
            ''' </summary>
            Private Function GetCANPeriodicPacketToSend(GARVIDEX As GARVIDEXParametersStruct, CANId29Bit As Boolean, CANXmitId As UInteger, CANXmitData As String, ByRef sendBytes() As Byte, ByRef NoOfBytesToSend As Integer) As Boolean      '10-10-2014
                Dim i As Integer
                Const TYPE_LOC As Integer = 0
                Const DLC_LOC As Integer = 1
                Dim DATAID_LOC As Integer = 2
                Dim CHANNEL_LOC As Integer = 3
                Dim dataBytesIndex As Integer = 0
                Dim dataBytesCount As Integer = 0
                Dim dataBytesLen As Integer = 0

                Try
                    If GARVIDEX.Idx >= 0 AndAlso
                            GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        ' The main model type applies when the entry has a DUT offset. The extra
                        ' model type applies when OffsetOfDUTIdx is -1 and extra devices exist.
                        If Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            DATAID_LOC = 3
                            CHANNEL_LOC = 2
                            ' Only on the main 423 path, data longer than 9 characters keeps its
                            ' first two characters and everything from the tenth character on.
                            ' Characters 2 to 8 are dropped, and a space is put in their place.
                            If CANXmitData.Length > 9 Then                                                                      '5-8-2020
                                CANXmitData = CANXmitData.Substring(0, 2) & " " & CANXmitData.Substring(9)                      '5-8-2020
                            End If                                                                                                  '5-8-2020
                        End If
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso
                            GARVIDEX.Idx >= 0 AndAlso
                            GARVIDEX.OffsetOfDUTIdx = -1 Then
                        If Configuration.GARVIDEXExtraModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            DATAID_LOC = 3
                            CHANNEL_LOC = 2
                        End If
                    End If
                    ' Tokens are written from DATAID_LOC onward. On non-423 models the first two
                    ' tokens fill places 2 and 3, which the message number and channel overwrite.
                    ' On a 423 only the first token, at place 3, is overwritten.
                    dataBytesIndex = DATAID_LOC
                    ' Splitting on single spaces yields an empty token for each doubled space, and
                    ' every token becomes a byte. A token whose value does not fit a byte makes
                    ' Convert.ToByte throw, so the function returns False.
                    Dim strArray() As String = CANXmitData.Trim.Split(New Char() {" "c})
                    For i = 0 To strArray.Length - 1
                        ReDim Preserve sendBytes(dataBytesIndex + dataBytesLen)
                        sendBytes(dataBytesIndex + dataBytesLen) = Convert.ToByte(Val("&H" & strArray(i).Trim))
                        dataBytesLen += 1
                        dataBytesCount += 1
                    Next i
                    ' Short form: type is &H70 plus the length minus one. For example, six tokens
                    ' on a non-423 give length 8, type &H77 and NoOfBytesToSend 8.
                    If (dataBytesIndex + dataBytesLen) <= 16 Then
                        sendBytes(TYPE_LOC) = Convert.ToByte(&H70 + sendBytes.Length - 1)
                        NoOfBytesToSend = Convert.ToByte(dataBytesIndex + dataBytesLen)
                        sendBytes(DLC_LOC) = Convert.ToByte(&H18)
                        sendBytes(DATAID_LOC) = Convert.ToByte(GARVIDEX.Msg.No)
                        ' A 29-bit ID sets &H80 in the channel byte. On a main-device 423, BRS
                        ' Data_High adds &H10 and EDL CANFD adds &H20. Channel 2 with all three
                        ' flags gives &H80 + 2 + &H30 = &HB2.
                        If CANId29Bit Then
                            If GARVIDEX.OffsetOfDUTIdx >= 0 AndAlso
                                    Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                                Dim temp As Byte = 0
                                If GARVIDEX._423.BRS = BRS.Data_High Then
                                    temp = temp Or &H10
                                End If
                                If GARVIDEX._423.EDL = EDL.CANFD Then
                                    temp = temp Or &H20
                                End If
                                sendBytes(CHANNEL_LOC) = Convert.ToByte(&H80 + GARVIDEX.Channel.No + temp)
                            Else
                                sendBytes(CHANNEL_LOC) = Convert.ToByte(&H80 + GARVIDEX.Channel.No)
                            End If
                        Else
                            If GARVIDEX.OffsetOfDUTIdx >= 0 AndAlso
                                   Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                                Dim temp As Byte = 0
                                If GARVIDEX._423.BRS = BRS.Data_High Then
                                    temp = temp Or &H10
                                End If
                                If GARVIDEX._423.EDL = EDL.CANFD Then
                                    temp = temp Or &H20
                                End If
                                ' Same flag bits as the 29-bit case above, without &H80. Channel 1
                                ' with only CANFD gives &H21.
                                sendBytes(CHANNEL_LOC) = Convert.ToByte(GARVIDEX.Channel.No + temp)
                            Else
                                sendBytes(CHANNEL_LOC) = Convert.ToByte(GARVIDEX.Channel.No)
                            End If
                        End If
                    Else
                        ' Long form for more than 16 bytes: type &H11, and byte 1 holds the data
                        ' byte count plus one. The channel moves to byte 2 as &H20 plus the
                        ' channel. Byte 3 carries only the 29-bit, bit-rate and FD flags, and byte
                        ' 4 holds the message number. These overwrite the data tokens at those
                        ' places.
                        Dim DATAID_LOC_Extended As Integer = 2
                        ' These reassignments set the long-form places. The data tokens already
                        ' written at those indices are lost.
                        CHANNEL_LOC = 3
                        DATAID_LOC = 4
                        sendBytes(TYPE_LOC) = Convert.ToByte(&H11)
                        ' Twenty tokens on a non-423 give length 22, so this byte is 21 and
                        ' NoOfBytesToSend is 22. A length above 255 makes the byte conversion
                        ' throw and the function return False.
                        sendBytes(DLC_LOC) = Convert.ToByte(dataBytesLen + 1)
                        NoOfBytesToSend = Convert.ToByte(dataBytesIndex + dataBytesLen)
                        sendBytes(DATAID_LOC_Extended) = Convert.ToByte(&H20 + GARVIDEX.Channel.No)
                        sendBytes(DATAID_LOC) = Convert.ToByte(GARVIDEX.Msg.No)
                        If CANId29Bit Then
                            If GARVIDEX.OffsetOfDUTIdx >= 0 AndAlso
                                   Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                                Dim temp As Byte = 0
                                If GARVIDEX._423.BRS = BRS.Data_High Then
                                    temp = temp Or &H10
                                End If
                                If GARVIDEX._423.EDL = EDL.CANFD Then                                                                    '7-8-2020
                                    temp = temp Or &H20                                                                             '7-8-2020
                                End If                                                                                              '7-8-2020
                                ' The extra-device path and non-423 models get only &H80 here,
                                ' with no bit-rate or FD bits.
                                sendBytes(CHANNEL_LOC) = Convert.ToByte(&H80 + temp)
                            Else
                                sendBytes(CHANNEL_LOC) = Convert.ToByte(&H80)
                            End If
                        Else
                            If GARVIDEX.OffsetOfDUTIdx >= 0 AndAlso
                                 Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                                Dim temp As Byte = 0
                                If GARVIDEX._423.BRS = BRS.Data_High Then                                                                '10-10-2018
                                    temp = temp Or &H10                                                                             '10-10-2018
                                End If                                                                                              '10-10-2018
                                If GARVIDEX._423.EDL = EDL.CANFD Then                                                                    '7-8-2020
                                    temp = temp Or &H20                                                                             '7-8-2020
                                End If                                                                                              '7-8-2020
                                ' Without a 29-bit ID the byte holds only the bit-rate and FD
                                ' bits, or 0 when neither applies or the model is not a
                                ' main-device 423.
                                sendBytes(CHANNEL_LOC) = Convert.ToByte(temp)
                            Else
                                sendBytes(CHANNEL_LOC) = Convert.ToByte(&H0)
                            End If
                        End If
                    End If
                    GetCANPeriodicPacketToSend = True
                Catch ex As Exception
                    GetCANPeriodicPacketToSend = False
                End Try
            End Function

            ''' <summary>
            ''' Builds the LIN periodic packet in this order: type, &amp;H18, DATAID and CHANNEL
            ''' (swapped on a 423), the master/slave flag, the LIN ID bytes, then the data bytes. It
            ''' returns False on any exception, including the GARVIDEXExtra case.
            ''' </summary>
            Private Function GetLINPeriodicPacketToSend(GARVIDEX As GARVIDEXParametersStruct, LINId As UInteger, LINData As String, MasterSlave As Integer, ByRef sendBytes() As Byte) As Boolean      '10-10-2014
                Dim i As Integer
                Const TYPE_LOC As Integer = 0
                Const DLC_LOC As Integer = 1
                Dim DATAID_LOC As Integer = 2
                Dim CHANNEL_LOC As Integer = 3
                Const MASTER_SLAVE_LOC As Integer = 4
                Const LINID_LOC As Integer = 5
                Dim LINDataLen As Integer = 0
                Dim LINDataIdx As Integer = 0
                Dim dataBytesIndex As Integer = 0
                Dim dataBytesCount As Integer = 0
                Dim dataBytesLen As Integer = 0

                Try
                    If GARVIDEX.Idx >= 0 AndAlso
                            GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        If Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            DATAID_LOC = 3
                            CHANNEL_LOC = 2
                        End If
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso
                            GARVIDEX.Idx >= 0 AndAlso
                            GARVIDEX.OffsetOfDUTIdx = -1 Then
                        ' Throwing sends this case to the catch, so the caller only sees False.
                        Throw New Exception("LIN NOT supported for GARVIDEXExtra")
                    End If
                    ' The channel byte written below comes from this LIN-typed lookup rather than
                    ' the caller's channel.
                    GARVIDEX.SetChannelNoByPortIdxAndChannelType(ChannelTypes.LIN)
                    ' The ID becomes at least two hex digits and is then cut into pairs, one byte
                    ' per pair. An odd-length result longer than two digits makes Substring throw,
                    ' which returns False.
                    Dim strId As String = Hex(FixLINID(LINId)).PadLeft(2, "0"c)
                    ' With a Nothing array this allocates places 0 to 5. Later ReDim Preserve
                    ' calls extend the array one byte at a time.
                    If IsNothing(sendBytes) Then ReDim sendBytes(LINID_LOC)
                    dataBytesIndex = LINID_LOC
                    Dim idx As Integer
                    For idx = 0 To strId.Length - 1 Step 2
                        ReDim Preserve sendBytes(dataBytesIndex + dataBytesLen)
                        sendBytes(dataBytesIndex + dataBytesLen) = Convert.ToByte(Val("&H" & strId.Substring(idx, 2)))
                        dataBytesLen += 1
                    Next idx
                    ' Data bytes start right after the last ID byte, so a one-byte ID puts the
                    ' first data byte at place 6.
                    LINDataIdx = dataBytesIndex + dataBytesLen
                    Dim strArray() As String = LINData.Trim.Split(New Char() {" "c})
                    For i = 0 To strArray.Length - 1
                        ' Unlike the CAN builder, empty tokens from doubled spaces are skipped.
                        ' Empty LINData therefore adds no data bytes, and the packet is 6 bytes
                        ' with type &H75.
                        If strArray(i).Trim.Length > 0 Then
                            ReDim Preserve sendBytes(LINDataIdx + dataBytesCount)
                            sendBytes(LINDataIdx + dataBytesCount) = Convert.ToByte(Val("&H" & strArray(i).Trim))
                            dataBytesCount += 1
                            LINDataLen += 1
                        End If
                    Next i
                    ' Equals &H70 plus the length minus one, matching the other packets. With a
                    ' one-byte ID and three data bytes the length is 9, giving &H78. MasterSlave
                    ' outside 0..255 makes the conversion below throw, which returns False.
                    sendBytes(TYPE_LOC) = Convert.ToByte(&H74 + dataBytesLen + dataBytesCount)
                    sendBytes(DLC_LOC) = Convert.ToByte(&H18)
                    sendBytes(DATAID_LOC) = Convert.ToByte(GARVIDEX.Msg.No)
                    sendBytes(MASTER_SLAVE_LOC) = Convert.ToByte(MasterSlave)
                    ' Written after DATAID, so on a 423 the channel lands in place 2 and the
                    ' message number in place 3.
                    sendBytes(CHANNEL_LOC) = Convert.ToByte(GARVIDEX.Channel.No)
                    GetLINPeriodicPacketToSend = True
                Catch ex As Exception
                    GetLINPeriodicPacketToSend = False
                End Try
            End Function

            ''' <summary>
            ''' Loads the DB configuration first and then writes it, always in that order.
            ''' </summary>
            Public Sub SetupInfo(ByRef TestScriptsContentStatus As TestForm.PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct)
                Call LoadDBConfiguraton()
                Call WriteDBConfiguraton()
            End Sub
        End Structure
#End Region
    End Class

End Class
