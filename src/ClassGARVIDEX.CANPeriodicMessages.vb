' Builds the command packets that start or stop one periodic CAN message on one device, and hands
' them in order to that device's AddToCommandsToSend. To enable a message,
' EnableCANPeriodicMsgByIdx first gets the define packet from GetCANPeriodicPacketToSend. It then
' derives the interval and enable packets through GetAVTCMDUseforCurrentModel and adds hand-built
' counter or CRC packets after them. DisableCANPeriodicMsgByIdx derives only the enable packet
' with flag 00. Both methods pick the target from GARVIDEX.Idx and OffsetOfDUTIdx, set ClassError
' before each hand-off, and write the Enabled flag back through the ByRef GARVIDEX argument.
Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Security.Cryptography
Partial Public Class ClassGARVIDEX
    Partial Public Class ClassCOMHandler
        Partial Public Structure DBConfigurationStruct
            ''' <summary>
            ''' Queues, for one device, the commands that define periodic CAN message GARVIDEX.Msg.No,
            ''' set its interval, enable it and, on GARVIDEX853 or GARVIDEX423, set up counter or CRC
            ''' functions from GARVIDEX.SpecialMsg. XmitTime is converted differently per model. Returns
            ''' -3631 if the packet cannot be built and -3640 on any exception. Otherwise ClassError
            ''' holds the code and message last set for a queued step.
            ''' </summary>
            Public Function EnableCANPeriodicMsgByIdx(ByRef GARVIDEX As GARVIDEXParametersStruct, ByVal XmitId As UInt32, ByVal XmitId29Bit As Boolean, ByVal XmitData As String, ByVal XmitTime As Double) As ErrorCode
                Const SubRoutine As String = "EnableCANPeriodicMsgByIdx"
                Dim Data As Byte() = Nothing
                Dim DataSize As Integer = 0
                ' Starts as the default structure. Until the interval step replaces it, only
                ' CommandString is set, and that is used just for the DataContent text.
                Dim CMD As GARVIDEX_CommandContentStruct = Nothing
                Dim Description As String = ""
                ' Code starts at 0. Each later step overwrites Code and Message before its packet
                ' is handed over, and the Catch overwrites them again on any exception.
                Dim ClassError As New ErrorCode With {.SubRoutine = SubRoutine, .MessageFormat = "Error: GARVIDEX CAN CMD: {0}", .Code = 0, .Message = ""}
                Try
                    'Acquire the CAN Periodic Packet with the specified data
                    If Not GetCANPeriodicPacketToSend(GARVIDEX, XmitId29Bit, XmitId, XmitData, Data, DataSize) Then
                        ClassError.Code = -3631
                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: There was an error obtaining the GARVIDEX periodic packet to send"
                        ' Jumps past the rest of the Try block to the Return. Enabled and
                        ' ContentUpdated are then left as they were, and the caller gets -3631.
                        GoTo FunctionExit
                    End If
                    Description = "Define periodic message"
                    ' The define step's DataContent shows the raw XmitData text, not the bytes in
                    ' Data.
                    CMD.CommandString = XmitData

                    ClassError.Code = -3632
                    ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                    ' A non-negative OffsetOfDUTIdx selects the two-dimensional Configuration.GARVIDEX
                    ' entry; a negative one selects Configuration.GARVIDEXExtra(GARVIDEX.Idx). Every
                    ' queueing call below follows this rule.
                    If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                    Else
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                    End If

                    Description = "Set Periodic message # for an interval count"
                    ' GARVIDEX843 and GARVIDEX853 take the interval as a one-byte count of
                    ' MasterTime ticks. GARVIDEX423 takes a two-byte value of XmitTime times 1000.
                    ' For any other model, CMD still holds the define-step structure when
                    ' GetAVTCMDUseforCurrentModel is called below.
                    If (GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843) OrElse (GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853) Then
                        CMD = Configuration.CAN_CMD.PeriodicInterval_GARVIDEX853
                        ' Hex does not truncate: Msg.No 10 gives "0A", but 300 gives "12C". This
                        ' value is rebuilt unchanged before the interval is appended.
                        CMD.ReplaceNamesValues = Hex(GARVIDEX.Msg.No).PadLeft(2, "0")

                        Dim XmitTime_damped As Integer = 0
                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            ' CInt rounds half to even, so XmitTime 5 with MasterTime 2 gives 2
                            ' ticks, and 7 with 2 gives 4. If MasterTime is 0, the quotient is
                            ' infinite or NaN, CInt throws OverflowException, and the method
                            ' returns -3640.
                            XmitTime_damped = CInt(XmitTime / Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).MasterTime)
                        Else
                            XmitTime_damped = CInt(XmitTime / Configuration.GARVIDEXExtra(GARVIDEX.Idx).MasterTime)
                        End If

                        ' Clamps the tick count to 1..255 so it fits one byte. For example,
                        ' XmitTime 3 with MasterTime 0.01 gives 300, which is sent as 255, and 0
                        ' is sent as 1.
                        If XmitTime_damped <= 0 Then
                            XmitTime_damped = 1
                        ElseIf XmitTime_damped > &HFF Then
                            XmitTime_damped = &HFF
                        End If

                        CMD.ReplaceNamesValues = Hex(GARVIDEX.Msg.No).PadLeft(2, "0")
                        ' With Msg.No 10 and 255 ticks the string becomes "0A,FF". The mask
                        ' changes nothing here because the value is already clamped.
                        CMD.ReplaceNamesValues &= "," & Hex(XmitTime_damped And &HFF).PadLeft(2, "0")

                    ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                        CMD = Configuration.CAN_CMD.PeriodicInterval_GARVIDEX423
                        CMD.ReplaceNamesValues = Hex(GARVIDEX.Msg.No).PadLeft(2, "0")

                        ' Scales by 1000 and rounds, so XmitTime 0.25 gives 250.
                        Dim XmitTime_damped As Integer = CInt(XmitTime * 1000)

                        ' Clamps to 1..65535 so the value fits the two bytes sent below.
                        If XmitTime_damped <= 0 Then
                            XmitTime_damped = 1
                        ElseIf XmitTime_damped > &HFFFF Then
                            XmitTime_damped = &HFFFF
                        End If

                        CMD.ReplaceNamesValues = Hex(GARVIDEX.Msg.No).PadLeft(2, "0")
                        ' The integer division by &H100 runs before the And, so this sends the
                        ' high byte, a space, then the low byte. For example, Msg.No 10 with 1000
                        ' (&H3E8) gives "0A,03 E8", and 250 gives "0A,00 FA".
                        CMD.ReplaceNamesValues &= "," & Hex(XmitTime_damped \ &H100 And &HFF).PadLeft(2, "0") & " " & Hex(XmitTime_damped And &HFF).PadLeft(2, "0")

                    End If

                    ' This call refills Data and DataSize. If it returns False, the interval step
                    ' is skipped without error, and ClassError keeps the define step's -3632.
                    If GetAVTCMDUseforCurrentModel(GARVIDEX, CMD, "", 0, Data, DataSize) Then
                        ClassError.Code = -3633
                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                        Else
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                        End If
                    End If

                    Description = "Enable the periodic message"
                    ' Disable uses the same PeriodicEnable command template. Only its second value
                    ' differs: 01 here, 00 in DisableCANPeriodicMsgByIdx.
                    CMD = Configuration.CAN_CMD.PeriodicEnable

                    CMD.ReplaceNamesValues = Hex(GARVIDEX.Msg.No).PadLeft(2, "0")
                    ' With Msg.No 10 this gives "0A,01".
                    CMD.ReplaceNamesValues &= "," & Hex(&H1).PadLeft(2, "0")
                    ' As with the interval step, a False result skips queueing and leaves the
                    ' previous code in ClassError.
                    If GetAVTCMDUseforCurrentModel(GARVIDEX, CMD, "", 0, Data, DataSize) Then
                        ClassError.Code = -3634
                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                        Else
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                        End If
                    End If

                    ' Counter and CRC functions are set up only for GARVIDEX853 and GARVIDEX423. They are
                    ' queued only after the define, interval and enable commands.
                    If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                        If GARVIDEX.SpecialMsg._Type = ClassGARVIDEX.GARVIDEXSpecialMsgTypes.CAC Then
                            'Enable CAC functions
                            Description = "Enable CAC function"

                            ' Every hand-built packet in this method keeps the first byte's low
                            ' nibble equal to DataSize - 1: 75 for six bytes, 74 for five, 77 for
                            ' eight and 78 for nine. Keep the first byte and DataSize in step when
                            ' changing a packet's length.
                            DataSize = 6
                            ReDim Data(DataSize - 1)

                            Data(0) = Convert.ToByte(&H75)
                            Data(1) = Convert.ToByte(&H4A)
                            ' On this model the port byte is 0 for port index 0 and 4 for any
                            ' other index. The GARVIDEX423 packets below send Port.Idx unchanged.
                            If (GARVIDEX.Port.Idx = 0) Then
                                Data(2) = Convert.ToByte(0)
                            Else
                                Data(2) = Convert.ToByte(4)
                            End If
                            'msg = index
                            Data(3) = Convert.ToByte(GARVIDEX.Msg.No)
                            'changes enabled/disabled
                            Data(4) = &H1
                            'Enable CAC, resend FALSE
                            If GARVIDEX.SpecialMsg.Extra.Trim.Length > 0 Then
                                ' A "0x" prefix is rewritten to VB's "&H" form before Val32 reads
                                ' it, so "0x1F" and "&H1F" are read alike. A result outside 0..255
                                ' overflows on this Byte assignment, which ends in -3640.
                                Data(5) = CInt(TesterCommonFunctions.Val32(GARVIDEX.SpecialMsg.Extra.ToUpper.Replace("0X", "&H")))
                            Else
                                ' An empty or all-blank Extra sends 0 as the last byte.
                                Data(5) = 0
                            End If

                            ' The DataContent text here still shows CMD.CommandString from the
                            ' enable step. The bytes actually handed over are the ones in Data.
                            ClassError.Code = -3635
                            ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                            If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            Else
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            End If

                        ElseIf GARVIDEX.SpecialMsg._Type = ClassGARVIDEX.GARVIDEXSpecialMsgTypes.ARC Then
                            Description = "Enable ARC function"
                            ' A five-byte packet: two header bytes, the port byte, the message
                            ' number and an enable flag of 1.
                            DataSize = 5
                            ReDim Data(DataSize - 1)

                            Data(0) = Convert.ToByte(&H74)
                            Data(1) = Convert.ToByte(&H40)
                            If GARVIDEX.Port.Idx = 0 Then
                                Data(2) = Convert.ToByte(0)
                            Else
                                Data(2) = Convert.ToByte(4)
                            End If
                            'msg = index
                            Data(3) = Convert.ToByte(GARVIDEX.Msg.No)
                            'Enable ARC
                            Data(4) = &H1
                            ClassError.Code = -3636
                            ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                            If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            Else
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            End If

                        ElseIf (GARVIDEX.SpecialMsg._Type = ClassGARVIDEX.GARVIDEXSpecialMsgTypes.RC2) Then

                        ElseIf GARVIDEX.SpecialMsg._Type = ClassGARVIDEX.GARVIDEXSpecialMsgTypes.RC3Manual Then
                            Description = "Enable RC3 function"

                            ' Same five-byte layout as ARC; only the second header byte differs.
                            DataSize = 5
                            ReDim Data(DataSize - 1)

                            Data(0) = Convert.ToByte(&H74)
                            Data(1) = Convert.ToByte(&H51)
                            If GARVIDEX.Port.Idx = 0 Then
                                Data(2) = Convert.ToByte(0)
                            Else
                                Data(2) = Convert.ToByte(4)
                            End If
                            'msg = index
                            Data(3) = Convert.ToByte(GARVIDEX.Msg.No)
                            Data(4) = &H1

                            ClassError.Code = -3637
                            ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                            If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            Else
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            End If

                        ElseIf GARVIDEX.SpecialMsg._Type = ClassGARVIDEX.GARVIDEXSpecialMsgTypes.RC5Manual Then
                            Description = "Enable RC5 function"
                            ' Extra is read as at least four colon-separated fields, and Values(0)
                            ' is not used. For example, "0:1:3:7" gives Data(4) = 1 * 16 + 3 =
                            ' &H13 and Data(5) = 7. Fewer than four fields throws
                            ' IndexOutOfRangeException, which ends in -3640.
                            Dim Values As String() = GARVIDEX.SpecialMsg.Extra.Split(":")

                            DataSize = 6
                            ReDim Data(DataSize - 1)

                            Data(0) = Convert.ToByte(&H75)
                            Data(1) = Convert.ToByte(&H5D)
                            If GARVIDEX.Port.Idx = 0 Then
                                Data(2) = Convert.ToByte(0)
                            Else
                                Data(2) = Convert.ToByte(4)
                            End If
                            'msg = index
                            Data(3) = Convert.ToByte(GARVIDEX.Msg.No)
                            ' The first field goes in the high nibble and the second in the low
                            ' nibble. These bytes are filled before the range checks below, so a
                            ' value too large for a byte overflows here first. Either way the
                            ' method ends at -3640 with nothing from this branch queued.
                            Data(4) = CInt(TesterCommonFunctions.Val32(Values(1))) * &H10
                            Data(4) += CInt(TesterCommonFunctions.Val32(Values(2)))

                            Data(5) = CInt(TesterCommonFunctions.Val32(Values(3)))
                            ' Only upper bounds are tested here: r up to 1, t and v up to 7. The
                            ' define, interval and enable packets are already queued when any of
                            ' these throws.
                            If CInt(TesterCommonFunctions.Val32(Values(1))) > 1 Then
                                Throw New Exception("Error: EnableCANPeriodicMsgByIdx:SendGARVIDEXMessage: " & Description & " - RC5: r: 0: counter is invalid: expected 0-1: actual: " & Values(1))
                            End If
                            If CInt(TesterCommonFunctions.Val32(Values(2))) > 7 Then
                                Throw New Exception("Error: EnableCANPeriodicMsgByIdx:SendGARVIDEXMessage: " & Description & " - RC5: t: byte location of counter is invalid: expected 0-7: actual: " & Values(2))
                            End If
                            If CInt(TesterCommonFunctions.Val32(Values(3))) > 7 Then
                                Throw New Exception("Error: EnableCANPeriodicMsgByIdx:SendGARVIDEXMessage: " & Description & " - RC5: v: byte location of CRC is invalid: expected 0-7: actual: " & Values(3))
                            End If

                            ClassError.Code = -3638
                            ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                            If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            Else
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            End If

                            ' A second, five-byte packet follows the six-byte setup packet. Its
                            ' last byte is 1, and the setup packet is always queued first.
                            DataSize = 5
                            ReDim Data(DataSize - 1)

                            Data(0) = Convert.ToByte(&H74)
                            Data(1) = Convert.ToByte(&H5E)
                            If GARVIDEX.Port.Idx = 0 Then
                                Data(2) = Convert.ToByte(0)
                            Else
                                Data(2) = Convert.ToByte(4)
                            End If
                            'msg = index
                            Data(3) = Convert.ToByte(GARVIDEX.Msg.No)
                            Data(4) = 1
                            ClassError.Code = -3639
                            ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                            If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            Else
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                            End If

                        End If
                    ElseIf (GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423) Then
                        ' On GARVIDEX423, Extra holds colon-separated fields. Each field is read
                        ' at the position given by its RCCRC_Indexes value, and the fields feed
                        ' two independent groups: the counter group and the CRC group.
                        If (GARVIDEX.SpecialMsg._Type = ClassGARVIDEX.GARVIDEXSpecialMsgTypes.RCCRC) Then
                            Dim Values As String() = GARVIDEX.SpecialMsg.Extra.Split(":")

                            ' The field count must equal the number of names in RCCRC_Indexes
                            ' exactly; any other count goes to the throw at the end of this block.
                            If Values.Length = [Enum].GetNames(GetType(RCCRC_Indexes)).Length Then
                                Description = "Enable RCCRC functions: " & GARVIDEX.SpecialMsg.Extra
                                Dim ValidityString As String = ""

                                ' The counter group is set up only when all six of its fields read
                                ' as greater than 0. If any one is 0, the whole group is skipped
                                ' without adding anything to ValidityString.
                                If (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeWidth))) > 0) AndAlso
                               (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.RCCodeIndex))) > 0) AndAlso
                               (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitIndex))) > 0) AndAlso
                               (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeIndex))) > 0) AndAlso
                               (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitValue))) > 0) AndAlso
                               (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCWidth))) > 0) Then

                                    ' Each failed test appends a "|"-prefixed note, so several
                                    ' faults are reported together. For example, CodeWidth 4 and
                                    ' BitIndex 9 give "|ww: ...|b: ...". No counter packet is
                                    ' queued while any note is present.
                                    If CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeWidth))) >= 4 Then
                                        ValidityString &= "|ww: width is invalid: expected < 4 : actual: " & Values(RCCRC_Indexes.CodeWidth)
                                    End If
                                    If CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.RCCodeIndex))) > &HFF Then
                                        ValidityString &= "|BB: byte location of counter is invalid: expected 0-255: actual: " & Values(RCCRC_Indexes.RCCodeIndex)
                                    End If
                                    If (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitIndex))) < 0) OrElse (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitIndex))) > &H7) Then
                                        ValidityString &= "|b: bit index is invalid: expected 0-7: actual: " & Values(RCCRC_Indexes.BitIndex)
                                    End If
                                    If (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeIndex))) < &H0) Then
                                        ValidityString &= "|VVVVVVVV: value is invalid: expected > 0: actual: " & Values(RCCRC_Indexes.CodeIndex)
                                    End If

                                    ' Five packets follow in this fixed order, with sub-commands 0
                                    ' to 4 in the third byte: setup, code value, bit value, CRC
                                    ' width, enable. Unlike the GARVIDEX853 packets, the port byte
                                    ' is Port.Idx unchanged.
                                    If ValidityString.Length = 0 Then
                                        'Begin: Set CMD
                                        DataSize = 8
                                        ReDim Data(DataSize - 1)

                                        Data(0) = Convert.ToByte(&H77)
                                        Data(1) = Convert.ToByte(&H40)
                                        Data(2) = Convert.ToByte(0) 'cmd

                                        Data(3) = Convert.ToByte(GARVIDEX.Port.Idx)
                                        Data(4) = Convert.ToByte(GARVIDEX.Msg.No)
                                        ' The checks above keep CodeWidth at 1..3, RCCodeIndex at
                                        ' 1..255 and BitIndex at 1..7, so these assignments fit in
                                        ' a byte.
                                        Data(5) = CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeWidth)))
                                        Data(6) = CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.RCCodeIndex)))
                                        Data(7) = CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitIndex)))

                                        ' Every RCCRC packet reports -3638 with the same
                                        ' Description, so the returned code does not show which of
                                        ' them was handed over last.
                                        ClassError.Code = -3638
                                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        Else
                                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        End If
                                        'End: Set CMD

                                        'Begin: Set Code
                                        DataSize = 9
                                        ReDim Data(DataSize - 1)

                                        Data(0) = Convert.ToByte(&H78)
                                        Data(1) = Convert.ToByte(&H40)
                                        Data(2) = Convert.ToByte(1) 'Code

                                        Data(3) = Convert.ToByte(GARVIDEX.Port.Idx)
                                        Data(4) = Convert.ToByte(GARVIDEX.Msg.No)
                                        ' Splits the 32-bit value big-endian across Data(5) to
                                        ' Data(8). For example, &H12345678 gives 12 34 56 78.
                                        ' Because the gate above requires a positive value, the
                                        ' top byte is at most 7F.
                                        Data(5) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeIndex))) And &HFF000000) >> &H18
                                        Data(6) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeIndex))) And &HFF0000) >> &H10
                                        Data(7) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeIndex))) And &HFF00) >> &H8
                                        Data(8) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CodeIndex))) And &HFF)
                                        ClassError.Code = -3638
                                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        Else
                                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        End If
                                        'End: Set Code

                                        'Begin: Set BitValue
                                        DataSize = 9
                                        ReDim Data(DataSize - 1)

                                        Data(0) = Convert.ToByte(&H78)
                                        Data(1) = Convert.ToByte(&H40)
                                        Data(2) = Convert.ToByte(2) 'BitValue

                                        Data(3) = Convert.ToByte(GARVIDEX.Port.Idx)
                                        Data(4) = Convert.ToByte(GARVIDEX.Msg.No)
                                        ' Same big-endian split for BitValue. For example, 300
                                        ' (&H12C) gives 00 00 01 2C.
                                        Data(5) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitValue))) And &HFF000000) >> &H18
                                        Data(6) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitValue))) And &HFF0000) >> &H10
                                        Data(7) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitValue))) And &HFF00) >> &H8
                                        Data(8) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.BitValue))) And &HFF)

                                        ClassError.Code = -3638
                                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        Else
                                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        End If
                                        'End: Set BitValue

                                        'Begin: Set BitWidth
                                        DataSize = 9
                                        ReDim Data(DataSize - 1)

                                        Data(0) = Convert.ToByte(&H78)
                                        Data(1) = Convert.ToByte(&H40)
                                        ' Sub-command 3 carries the CRCWidth field split into four
                                        ' bytes.
                                        Data(2) = Convert.ToByte(3)

                                        Data(3) = Convert.ToByte(GARVIDEX.Port.Idx)
                                        Data(4) = Convert.ToByte(GARVIDEX.Msg.No)
                                        Data(5) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCWidth))) And &HFF000000) >> &H18
                                        Data(6) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCWidth))) And &HFF0000) >> &H10
                                        Data(7) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCWidth))) And &HFF00) >> &H8
                                        Data(8) = (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCWidth))) And &HFF)

                                        ClassError.Code = -3638
                                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        Else
                                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        End If
                                        'End: Set BitWidth

                                        'Begin: Set Enable
                                        DataSize = 6
                                        ReDim Data(DataSize - 1)

                                        Data(0) = Convert.ToByte(&H75)
                                        Data(1) = Convert.ToByte(&H40)
                                        ' Sub-command 4 with a final byte of 1 turns the counter
                                        ' function on. It is handed over last, after its
                                        ' parameters.
                                        Data(2) = Convert.ToByte(4) 'cmd

                                        Data(3) = Convert.ToByte(GARVIDEX.Port.Idx)
                                        Data(4) = Convert.ToByte(GARVIDEX.Msg.No)
                                        Data(5) = Convert.ToByte(1)

                                        ClassError.Code = -3638
                                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        Else
                                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        End If
                                        'End: Set Enable
                                    End If ' If Validity.Length=0
                                End If
                                ' The CRC group is tested even when the counter group was skipped.
                                ' It runs only when CRCType, CRCIndex and CRCValue all read as
                                ' greater than 0.
                                If (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCType))) > 0) AndAlso
                               (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCIndex))) > 0) AndAlso
                               (CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCValue))) > 0) Then

                                    ' The highest accepted CRC type is one less than the number of
                                    ' names in RCCRC_CRCTypeSubIndexes. For example, four names
                                    ' allow up to 3.
                                    If CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCType))) > [Enum].GetNames(GetType(RCCRC_CRCTypeSubIndexes)).Length - 1 Then
                                        ValidityString &= "|TT: CRC Type is invalid: expected 0-" & ([Enum].GetNames(GetType(RCCRC_CRCTypeSubIndexes)).Length - 1).ToString & " : actual: " & Values(RCCRC_Indexes.CRCType)
                                    End If
                                    If CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCIndex))) > &HFF Then
                                        ValidityString &= "|CC: byte location of CRC is invalid: expected 0-255: actual: " & Values(RCCRC_Indexes.CRCIndex)
                                    End If

                                    ' ValidityString may already hold counter-group notes. In that
                                    ' case no CRC packet is queued even if the CRC fields are
                                    ' valid.
                                    If ValidityString.Length = 0 Then
                                        'Begin: Set CMD
                                        DataSize = 8
                                        ReDim Data(DataSize - 1)

                                        Data(0) = Convert.ToByte(&H77)
                                        ' The CRC-group packets use 41 as the second header byte,
                                        ' where the counter group uses 40.
                                        Data(1) = Convert.ToByte(&H41)
                                        Data(2) = Convert.ToByte(0) 'Type

                                        Data(3) = Convert.ToByte(GARVIDEX.Port.Idx)
                                        Data(4) = Convert.ToByte(GARVIDEX.Msg.No)
                                        Data(5) = CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCType)))
                                        Data(6) = CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCIndex)))
                                        ' CRCValue has no range test above, so a value over 255
                                        ' overflows on this Byte assignment and ends in -3640.
                                        Data(7) = CInt(TesterCommonFunctions.Val32(Values(RCCRC_Indexes.CRCValue)))

                                        ClassError.Code = -3638
                                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        Else
                                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        End If
                                        'End: Set CMD

                                        'Begin: Set Enable
                                        DataSize = 6
                                        ReDim Data(DataSize - 1)

                                        Data(0) = Convert.ToByte(&H75)
                                        Data(1) = Convert.ToByte(&H41)
                                        ' Sub-command 1 with a final byte of 1 turns the CRC
                                        ' function on, after its setup packet.
                                        Data(2) = Convert.ToByte(1) 'Enable

                                        Data(3) = Convert.ToByte(GARVIDEX.Port.Idx)
                                        Data(4) = Convert.ToByte(GARVIDEX.Msg.No)
                                        Data(5) = Convert.ToByte(1)

                                        ClassError.Code = -3638
                                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        Else
                                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                                        End If
                                        'End: Set Enable
                                    End If ' If Validity.Length=0
                                End If
                                ' ValidityString collects errors from both groups, so this throw
                                ' can come after valid counter-group packets were already queued.
                                ' The Catch then turns it into -3640, and GARVIDEX.Enabled is not set.
                                If ValidityString.Length > 0 Then
                                    Throw New Exception("Error: EnableCANPeriodicMsgByIdx:SendGARVIDEXMessage: " & Description & ValidityString)
                                End If
                            Else
                                ' A wrong field count queues nothing from the RCCRC branch. For
                                ' example, three fields against a longer enum are reported as
                                ' expected N and actual 3.
                                Throw New Exception("Error: EnableCANPeriodicMsgByIdx:SendGARVIDEXMessage: " & Description & " - Incorrect number of parameters: expected: " & ([Enum].GetNames(GetType(RCCRC_Indexes)).Length).ToString & " actual: " & Values.Length.ToString)
                            End If
                        End If
                    End If

                    ' Reached only when no step threw. Because GARVIDEX is passed ByRef, the caller
                    ' sees these flags.
                    GARVIDEX.Enabled = True
                    ' Set only on the success path, together with Enabled. The Disable method does
                    ' not touch this flag.
                    GARVIDEX.ContentUpdated = True

                Catch ex As Exception
                    ' Replaces whatever step code was set. Nothing here takes back packets already
                    ' handed to AddToCommandsToSend.
                    ClassError.Code = -3640
                    ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & TesterCommonFunctions.ExceptionToString(ex)
                End Try
' Reached by the GoTo on the -3631 path, and after the Try or Catch completes.
FunctionExit:
                Return ClassError
            End Function

            ''' <summary>
            ''' Queues the PeriodicEnable command with flag 00 for GARVIDEX.Msg.No on the device chosen
            ''' by OffsetOfDUTIdx. No command is queued here for counter or CRC functions. An
            ''' exception is reported as -3642.
            ''' </summary>
            Public Function DisableCANPeriodicMsgByIdx(ByRef GARVIDEX As GARVIDEXParametersStruct) As ErrorCode
                Const SubRoutine As String = "DisableCANPeriodicMsgByIdx"
                Dim Data As Byte() = Nothing
                Dim DataSize As Integer = 0
                Dim CMD As GARVIDEX_CommandContentStruct
                Dim Description As String = ""
                Dim ClassError As New ErrorCode With {.SubRoutine = SubRoutine, .MessageFormat = "Error: GARVIDEX CAN CMD: {0}", .Code = 0, .Message = ""}
                Try
                    Description = "Disable the periodic message"
                    ' The same template as the enable step, so the command text differs only in
                    ' its flag value.
                    CMD = Configuration.CAN_CMD.PeriodicEnable

                    ' With Msg.No 10 the string becomes "0A,00".
                    CMD.ReplaceNamesValues = Hex(GARVIDEX.Msg.No).PadLeft(2, "0")
                    CMD.ReplaceNamesValues &= "," & Hex(&H0).PadLeft(2, "0")
                    ' If this returns False, nothing is queued and Code stays 0, yet Enabled is
                    ' still set to False below.
                    If GetAVTCMDUseforCurrentModel(GARVIDEX, CMD, "", 0, Data, DataSize) Then
                        ClassError.Code = -3641
                        ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & CMD.CommandString

                        If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                        Else
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, Data, DataSize, Description, ClassError, 0)
                        End If
                    End If

                    ' ContentUpdated is left unchanged here, and no counter or CRC setting is
                    ' reset.
                    GARVIDEX.Enabled = False

                Catch ex As Exception
                    ' Any exception replaces -3641, and the Enabled assignment above is skipped if
                    ' the exception happened before it.
                    ClassError.Code = -3642
                    ClassError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & TesterCommonFunctions.ExceptionToString(ex)
                End Try
                Return ClassError
            End Function

        End Structure

    End Class
End Class
