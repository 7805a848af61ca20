' Turns the LIN and K-Line settings in Configuration into adapter command bytes, queues them on a
' GARVIDEX entry, and writes queued commands to the port with retry and reconnect.
' SetAVTLINSettings and SetAVTKLineSettings run a fixed series of steps. Each step picks a
' GARVIDEX_CommandContentStruct, resolves it to bytes with
' DBConfiguration.GetAVTCMDUseforCurrentModel, and passes the bytes to AddToCommandsToSend
' together with a step error code. SendAVTCMDMessage writes one queued command through _Port,
' using the handler's _GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx and _GARVIDEXExtraIdx to find which
' entry to reconnect or mark as disconnected. GetAVTLINSettings resolves three of the LIN commands
' for adapter 0 only and returns them as display text.
Imports System.Threading
Imports System.IO.Ports
Imports System.Net.Dns
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler

        '-3100
        Private Function SetAVTLINSettings(ByVal GARVIDEX As GARVIDEXParametersStruct) As ErrorCode
            ' Set GARVIDEX LIN settings
            Dim SubRtnName As String = "SetAVTLINSettings"

            ' Each GetAVTCMDUseforCurrentModel call fills CmdBytes and NoOfBytes, and every step
            ' reuses them. NoOfBytes is the count handed to AddToCommandsToSend with the array.
            Dim CmdBytes() As Byte = Nothing
            Dim NoOfBytes As Integer = 0 'Has to be an integer
            Dim currentCMD As GARVIDEX_CommandContentStruct
            Dim Description As String = ""

            ' myError has two jobs. It carries each step's code into AddToCommandsToSend, and it
            ' is the value returned to the caller. Only -3101 and -3100 reach the caller, because
            ' the step codes are cleared again before a normal return.
            Dim myError As ErrorCode = New ErrorCode() With {
                .SubRoutine = SubRtnName,
                .MessageFormat = "Error: GARVIDEX LIN CMD: {0}",
                .Code = 0,
                .Message = ""
            }


            ' An offset of -1 marks an GARVIDEXExtra adapter. LIN setup returns -3101 for it and queues
            ' nothing.
            If GARVIDEX.OffsetOfDUTIdx = -1 Then
                ' Nothing is queued on this path. The caller sees -3101, and the Try block below
                ' is never entered.
                myError.Code = -3101
                myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                              " Description: " & " Currently does NOT support GARVIDEXExtra for LIN"
            Else
                Try
                    ' The LIN entry for this port decides everything. When Enabled is False, no
                    ' step runs and the method still returns 0. A bad Idx, offset or port index
                    ' throws inside the Try and ends as -3100.
                    If Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).Enabled Then
                        Description = "Switch to CAN mode"
                        ' The mode command comes from the shared Configuration.CAN_CMD and not
                        ' from the per-port LIN entry. Every enabled port therefore queues the
                        ' same mode bytes first.
                        currentCMD = Configuration.CAN_CMD.Mode_GARVIDEX853

                        ' CmdBytes and NoOfBytes are used only when the call returns True. On
                        ' False this step queues nothing and the sequence moves on to the next
                        ' step.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            ' Steps use -3110 through -3120 in order, one code per step, and each
                            ' is handed to AddToCommandsToSend with the bytes. When a write fails,
                            ' SendAVTCMDMessage reports the queued command's ErrCode.Code. Every
                            ' step here passes 0.0 as the last argument.
                            myError.Code = -3110
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                          " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSendArray. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If

                        ' The master timer is read per GARVIDEX, not per LIN port. Every port on the
                        ' same GARVIDEX queues the same timer command.
                        Description = "Set master time base"
                        currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).MasterTimer

                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3111
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                          " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSendArray. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If

                        ' Enable LIN operations 423

                        Description = "Enable LIN operations 423"
                        ' For GARVIDEX843 and GARVIDEX853 this step passes a new empty struct, so
                        ' only GARVIDEX423 uses a configured command. With a model type outside
                        ' these three, currentCMD keeps the master timer command from the step
                        ' above.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            ' $ZAC = turn on or off entire device
                            currentCMD = New GARVIDEX_CommandContentStruct()
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            ' $ZAC = turn on or off entire device
                            currentCMD = New GARVIDEX_CommandContentStruct()
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).EnableLINOperations_GARVIDEX423
                        End If

                        ' Step code -3112. Whether the empty struct produces any bytes depends
                        ' entirely on GetAVTCMDUseforCurrentModel's result.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3112
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSendArray. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If

                        ' As in every model switch below, a model type outside the three listed
                        ' leaves currentCMD holding the previous step's command.
                        Description = "Select LIN Baud Rate"
                        ' GARVIDEX843 and GARVIDEX853 take the same LIN commands in every step, including
                        ' the fields whose names end in _GARVIDEX853.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            ' STEP 4 $ZAXnnnn  Synchronous Master baud rate where nnnn is bit clock
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).BaudRate_GARVIDEX853
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            ' STEP 4 $ZAXnnnn  Synchronous Master baud rate where nnnn is bit clock
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).BaudRate_GARVIDEX853
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            ' $ZAT = Set transmission speed
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).BaudRate_GARVIDEX423
                        End If

                        ' Step code -3113. The baud rate is queued after the enable step, so the
                        ' adapter receives them in that order.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3113
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If

                        Description = "Select LIN ChecksumType"
                        ' All three branches read the same ChecksumType field. The model check
                        ' only changes the result for other model types, which keep the baud rate
                        ' command.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            ' STEP 5 $ZARn Rcv protocol checksum type
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).ChecksumType
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            ' STEP 5 $ZARn Rcv protocol checksum type
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).ChecksumType
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            ' STEP 5 $ZAR0 Checksum type is ignored
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).ChecksumType
                        End If

                        ' Step code -3114.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3114
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If

                        ' STEP 6 $ZAFn Set max frame time in milliseconds. Not Applicable for GARVIDEX423.
                        ' Specifies signal transmission time given periodic
                        ' operation for synchronous and asynchronous LIN frames, depending on baud rate and (potentially large) response data length.
                        Description = "Set maximum frame time in milliseconds"
                        ' The GARVIDEX843 and GARVIDEX853 paths use the Channel5 frame time field. GARVIDEX423
                        ' gets an empty command.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).SetMaximumFrameTime_GARVIDEX853_Channel5
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).SetMaximumFrameTime_GARVIDEX853_Channel5
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            ' GARVIDEX423 gets an empty struct, so any frame time in its LIN entry
                            ' is not used here.
                            currentCMD = New GARVIDEX_CommandContentStruct()
                        End If

                        ' Step code -3115.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3115
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSendArray. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If

                        Description = "Disable Receive ID byte processing"
                        ' Only GARVIDEX843 and GARVIDEX853 take the configured command.
                        ' GARVIDEX423 falls through to an empty struct below.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            ' STEP 7 $ZADn Disable receive ID byte processing
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).DisableReceiveIDbytePositioning_GARVIDEX853
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            ' STEP 7 $ZADn Disable receive ID byte processing
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).DisableReceiveIDbytePositioning_GARVIDEX853
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            currentCMD = New GARVIDEX_CommandContentStruct()
                        End If

                        ' Step code -3116.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3116
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If


                        Description = "Set LIN Query for ID byte only"
                        ' All three model types use the same EnableInformIDOnlyByte field.
                        ' GetAVTLINSettings also lists this command.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            ' STEP 8 $ZAK0 Inform ID only app for bus
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).EnableInformIDOnlyByte
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            ' STEP 8 $ZAK0 Inform ID only app for bus
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).EnableInformIDOnlyByte
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).EnableInformIDOnlyByte
                        End If

                        ' Step code -3117.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3117
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description, myError, 0.0)
                            '************************************************************************************************
                        End If

                        Description = "SetP4Time"
                        ' GARVIDEX843 and GARVIDEX853 share the Channel5 P4 time field, and
                        ' GARVIDEX423 gets an empty struct.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).SetP4Time_GARVIDEX853_Channel5
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).SetP4Time_GARVIDEX853_Channel5
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            currentCMD = New GARVIDEX_CommandContentStruct()
                        End If

                        ' Step code -3118.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3118
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description, myError, 0.0)
                            '************************************************************************************************
                        End If

                        Description = "SetRcvBufferTimeout"
                        ' All three model types read the same SetRcvBufferTimeout field, which
                        ' GetAVTLINSettings lists as well.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).SetRcvBufferTimeout
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).SetRcvBufferTimeout
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).SetRcvBufferTimeout
                        End If

                        ' Step code -3119.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3119
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If

                        Description = "type  processing"
                        ' This step sends the PeriodicGroup1Op_GARVIDEX853 command for GARVIDEX843
                        ' and GARVIDEX853. GARVIDEX423 gets an empty struct.
                        If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).PeriodicGroup1Op_GARVIDEX853
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                            currentCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).LIN(GARVIDEX.Port.Idx).PeriodicGroup1Op_GARVIDEX853
                        ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                            currentCMD = New GARVIDEX_CommandContentStruct()
                        End If
                        ' Step code -3120, the last LIN step. A port that resolves every step
                        ' queues up to eleven commands for this GARVIDEX.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                            myError.Code = -3120
                            myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                            '************************************************************************************************
                            ' Add cmd to CommandsToSendArray. This will be send by SendAVTCMDMessage
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                            '************************************************************************************************
                        End If

                        ' This clears the last step code, so a fully processed port returns 0.
                        myError.Code = 0
                        myError.Message = ""
                    End If
                    ' Reached whether or not the port was enabled. In both cases the caller gets
                    ' 0.
                    myError.Code = 0
                    myError.Message = ""
                Catch ex As Exception
                    ' Any exception, including an index out of range on Configuration.GARVIDEX or
                    ' LIN, ends here. Commands queued in earlier steps are not removed.
                    myError.Code = -3100
                    myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                      " Description: " & ExceptionToString(ex)
                End Try
            End If
            ' Returns 0 for a processed or disabled port, -3101 for an GARVIDEXExtra entry and
            ' -3100 after an exception.
            Return myError
        End Function

        ''' <summary>
        ''' Lists the LIN commands as hex text for display. It covers only GARVIDEX 0, offset 0, port 0
        ''' and the configured model type. Only the checksum, ID-byte query and receive buffer
        ''' timeout commands are listed.
        ''' </summary>
        Public Function GetAVTLINSettings() As List(Of String)
            ' The list starts with a "LIN" title and a blank line. Each section then adds a blank
            ' line (except the first, which follows the title blank), a heading and a dashed rule,
            ' plus one hex line when its command resolves.
            Dim Commands As New List(Of String)
            Dim NoOfBytes As Integer
            Dim CmdBytes() As Byte = Nothing

            ' Starts as an empty struct. If the model type matches none of the branches below,
            ' this empty value, or a previous section's command, is what gets resolved.
            Dim currentCMD As New GARVIDEX_CommandContentStruct()
            ' The indices are fixed at adapter 0, offset 0 and port 0. The model type is the
            ' global Configuration.GARVIDEXModelType, not the type of a particular adapter.
            Dim GARVIDEXParameters As GARVIDEXParametersStruct = New GARVIDEXParametersStruct() With {
                .Idx = 0,
                .OffsetOfDUTIdx = 0,
                .ModelType = Configuration.GARVIDEXModelType
            }
            GARVIDEXParameters.Port.Idx = 0
            ' Channel.Type is set to CAN before the parameters are handed to
            ' GetAVTCMDUseforCurrentModel.
            GARVIDEXParameters.Channel.Type = ChannelTypes.CAN


            Commands.Add("LIN")
            Commands.Add("")
            Commands.Add("LIN ChecksumType")
            Commands.Add("------------------------------------------------------")
            ' Both branches read the same ChecksumType field. The split only matters for model
            ' types outside the three listed.
            If GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                currentCMD = Configuration.GARVIDEX(GARVIDEXParameters.Idx, GARVIDEXParameters.OffsetOfDUTIdx).LIN(GARVIDEXParameters.Port.Idx).ChecksumType
            ElseIf GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                currentCMD = Configuration.GARVIDEX(GARVIDEXParameters.Idx, GARVIDEXParameters.OffsetOfDUTIdx).LIN(GARVIDEXParameters.Port.Idx).ChecksumType
            End If
            ' On False the section keeps its heading and rule but gets no hex line.
            If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEXParameters, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                ' CmdBytes is the buffer just filled by the call above. It is shared by all three
                ' sections.
                Commands.Add(ConvertBytestoString(CmdBytes, True, 3))
            End If

            Commands.Add("")
            Commands.Add("Set LIN Query for ID byte only")
            Commands.Add("------------------------------------------------------")
            If GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                ' Same field for every listed model type. It mirrors the ID-byte query step in
                ' SetAVTLINSettings.
                currentCMD = Configuration.GARVIDEX(GARVIDEXParameters.Idx, GARVIDEXParameters.OffsetOfDUTIdx).LIN(GARVIDEXParameters.Port.Idx).EnableInformIDOnlyByte
            ElseIf GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                currentCMD = Configuration.GARVIDEX(GARVIDEXParameters.Idx, GARVIDEXParameters.OffsetOfDUTIdx).LIN(GARVIDEXParameters.Port.Idx).EnableInformIDOnlyByte
            End If
            ' On False this section has no hex line.
            If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEXParameters, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                Commands.Add(ConvertBytestoString(CmdBytes, True, 3))
            End If

            Commands.Add("")
            Commands.Add("SetRcvBufferTimeout")
            Commands.Add("------------------------------------------------------")
            If GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                ' Same field for every listed model type. It mirrors the receive buffer timeout
                ' step in SetAVTLINSettings.
                currentCMD = Configuration.GARVIDEX(GARVIDEXParameters.Idx, GARVIDEXParameters.OffsetOfDUTIdx).LIN(GARVIDEXParameters.Port.Idx).SetRcvBufferTimeout
            ElseIf GARVIDEXParameters.ModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                currentCMD = Configuration.GARVIDEX(GARVIDEXParameters.Idx, GARVIDEXParameters.OffsetOfDUTIdx).LIN(GARVIDEXParameters.Port.Idx).SetRcvBufferTimeout
            End If
            ' On False this section has no hex line.
            If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEXParameters, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                Commands.Add(ConvertBytestoString(CmdBytes, True, 3))
            End If

            ' Nothing is sent to the adapter here. The list is display text only.
            Return Commands
        End Function


        ''' <summary>
        ''' Queues five K-Line commands on one GARVIDEX: mode, baud rate, transmit checksum, receive
        ''' checksum and receive buffer timeout. All five come from the shared
        ''' Configuration.KLINE_CMD. Unlike the LIN method, there is no Enabled check, so every call
        ''' for a non-extra entry tries all five steps.
        ''' </summary>
        Private Function SetAVTKLineSettings(ByVal GARVIDEX As GARVIDEXParametersStruct) As ErrorCode
            ' Set GARVIDEX KLine settings
            Dim SubRtnName As String = "SetAVTKLineSettings"

            ' Filled by each GetAVTCMDUseforCurrentModel call and reused by every step, as in the
            ' LIN method.
            Dim CmdBytes() As Byte = Nothing
            Dim NoOfBytes As Integer = 0 'Has to be an integer
            Dim currentCMD As GARVIDEX_CommandContentStruct
            Dim Description As String = ""

            Dim myError As ErrorCode = New ErrorCode() With {
                .SubRoutine = SubRtnName,
                .MessageFormat = "Error: GARVIDEX KLINE CMD: {0}",
                .Code = 0,
                .Message = ""
            }

            ' An offset of -1 marks an GARVIDEXExtra adapter. K-Line setup rejects it with -3301 and
            ' queues nothing.
            If GARVIDEX.OffsetOfDUTIdx = -1 Then
                ' -3301 is also the mode step's code below. A caller only ever sees it from this
                ' rejection, because step codes are cleared before a normal return.
                myError.Code = -3301
                myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                              " Description: " & " Currently does NOT support GARVIDEXExtra for LIN"
            Else
                Try
                    ' Steps run in a fixed order, so the queue holds the mode command before the
                    ' baud and checksum settings.
                    Description = "Switch to KLine mode"
                    ' All K-Line commands come from the single Configuration.KLINE_CMD. Every GARVIDEX
                    ' set up here gets the same K-Line settings.
                    currentCMD = Configuration.KLINE_CMD.Mode
                    ' Step code -3301, then -3310 through -3313 for the following steps. A step
                    ' whose lookup returns False queues nothing.
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                        myError.Code = -3301
                        myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                        '************************************************************************************************
                        ' Add cmd to CommandsToSendArray. This will be send by SendAVTCMDMessage
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                        '************************************************************************************************
                    End If

                    Description = "Select Baud Rate"
                    ' Step code -3310.
                    currentCMD = Configuration.KLINE_CMD.BaudRate
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                        myError.Code = -3310
                        myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                        '************************************************************************************************
                        ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                        '************************************************************************************************
                    End If
                    Description = "Transmit Cksum State"
                    ' Step code -3311.
                    currentCMD = Configuration.KLINE_CMD.XmitCKSumState
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                        myError.Code = -3311
                        myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                        '************************************************************************************************
                        ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                        '************************************************************************************************
                    End If
                    Description = "Receive Cksum State"
                    ' Step code -3312.
                    currentCMD = Configuration.KLINE_CMD.RcvrCKSumState
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                        myError.Code = -3312
                        myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                        '************************************************************************************************
                        ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                        '************************************************************************************************
                    End If
                    Description = "Receive Buffer timeout Command"
                    ' Step code -3313, the last K-Line step.
                    currentCMD = Configuration.KLINE_CMD.RcvBuffTimeoutCmd
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, currentCMD, "", 0, CmdBytes, NoOfBytes) Then
                        myError.Code = -3313
                        myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                              " Description: " & Description & " DataContent: " & currentCMD.CommandString
                        '************************************************************************************************
                        ' Add cmd to CommandsToSend Array. This will be send by SendAVTCMDMessage
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CmdBytes, NoOfBytes, Description,
                                                                                               myError, 0.0)
                        '************************************************************************************************
                    End If

                    ' Clears the last step code, so success returns 0.
                    myError.Code = 0
                    myError.Message = ""
                Catch ex As Exception
                    ' Any exception ends here with -3300. Commands queued before the exception
                    ' stay queued.
                    myError.Code = -3300
                    myError.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString &
                                      " Description: " & ExceptionToString(ex)
                End Try
            End If
            Return myError
        End Function

        ''' <summary>
        ''' Writes one queued command to _Port and returns 0 when the write succeeds. On failure it
        ''' reconnects this handler's GARVIDEX or GARVIDEXExtra entry and tries again. When the
        ''' retry limit is reached, it logs the error, sets DisconnectFlg on that entry, and returns
        ''' the queued command's error code.
        ''' </summary>
        Private Function SendAVTCMDMessage(ByVal CommandToSend As GARVIDEXStruct.CommandsToSendStruct) As ErrorCode
            Dim SubRtnName As String = "ClassGARVIDEX.SendAVTCMDMessage"

            ' RetryCount counts failed writes within this call only. It starts at 0 each time the
            ' method is called.
            Dim myError As ErrorCode = New ErrorCode() With {
                .SubRoutine = SubRtnName,
                .MessageFormat = "Error: GARVIDEX Network: {0}",
                .Code = 0,
                .Message = "",
                .RetryCount = 0
            }

            ' Each pass logs the command, writes it, and optionally traces and waits. Leaving the
            ' loop through Exit Do means the retries are used up.
            Do
                Try
                    ' Called before each write attempt, so a retried command is logged once per
                    ' attempt.
                    LogAVTCMDMessage(CommandToSend)

                    ' Only the first NoOfBytesToSend bytes are written, starting at offset 0. Any
                    ' bytes in sendBytes beyond that count are ignored.
                    _Port.Write(CommandToSend.sendBytes, 0, CommandToSend.NoOfBytesToSend)
                    If Configuration.Write_AVTCMDMessages Then
                        Dim sb As StringBuilder = New StringBuilder()
                        ' The trace covers the same NoOfBytesToSend bytes that were written. Each
                        ' byte's ByteToHex text is followed by one space.
                        For i As Integer = 0 To CommandToSend.NoOfBytesToSend - 1
                            sb.Append(ByteToHex(CommandToSend.sendBytes(i)))
                            sb.Append(" ")
                        Next
                        WriteAVTCMDMessages(CommandToSend.GARVIDEX, sb.ToString(), CommandToSend.Description)
                    End If
                    ' DelayTimeAfterSend is in seconds and is converted to milliseconds. For
                    ' example, 0.25 becomes a 250 ms sleep. CType rounds to the nearest integer,
                    ' and zero or negative values skip the sleep.
                    If CommandToSend.DelayTimeAfterSend > 0.0 Then
                        Thread.Sleep(CType(CommandToSend.DelayTimeAfterSend * 1000.0, Integer))
                    End If

                    ' Success. The check below returns this at once.
                    myError.Code = 0
                    myError.Message = ""
                Catch ex As System.Exception
                    myError.SubRoutine = SubRtnName
                    ' The failure code is the step code stored with the queued command, such as
                    ' -3113 for a LIN baud rate step.
                    myError.Code = CommandToSend.ErrCode.Code
                    myError.Message = "GARVIDEX.Idx: " & _GARVIDEXIdx.ToString & " GARVIDEXOffsetOfDUTIdx: " & _GARVIDEXOffsetOfDUTIdx.ToString &
                                  " Description: " & ExceptionToString(ex)
                    myError.ex = ExceptionToString(ex)
                    ' One increment per failed write.
                    myError.RetryCount += 1
                End Try

                ' This returns on success. It also returns on a failure whose queued code is zero
                ' or positive; in that case there is no retry and no disconnect flag.
                If (myError.Code >= 0) Then Return myError
                ' With ConnectForceCntMaxSeqCounts = 3, failures 1 and 2 each trigger a reconnect,
                ' and failure 3 exits. That makes three writes and two reconnects. With a limit of
                ' 0 or less, the first failure exits without reconnecting.
                If (myError.RetryCount >= DBConfiguration.ConnectForceCntMaxSeqCounts) Then Exit Do

                ' Reconnect the main GARVIDEX when both indices are set. Otherwise reconnect the
                ' GARVIDEXExtra entry, which needs an offset of -1. If neither matches, the next pass
                ' writes to the same stream again without reconnecting.
                If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                    ' The reconnect trace goes to the same output as the hex traces, with the
                    ' current RetryCount.
                    If Configuration.Write_AVTCMDMessages Then
                        WriteAVTCMDMessages(CommandToSend.GARVIDEX, "Re-Connect: RetryCount: " & myError.RetryCount.ToString, CommandToSend.Description)
                    End If
                    ' Connect is called outside the Try, so an exception from it leaves this
                    ' method instead of counting as a failed write.
                    Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).COMHandler.Connect()
                ElseIf Configuration.GARVIDEXExtraCnt > 0 Then
                    ' An extra entry is reconnected only when its index is set and the offset is
                    ' -1, the same marker the settings methods reject.
                    If _GARVIDEXExtraIdx >= 0 Then
                        If _GARVIDEXOffsetOfDUTIdx = -1 Then
                            If Configuration.Write_AVTCMDMessages Then
                                WriteAVTCMDMessages(CommandToSend.GARVIDEX, "Re-Connect: RetryCount: " & myError.RetryCount.ToString, CommandToSend.Description)
                            End If
                            ' Reconnects the extra entry, then the loop writes again through
                            ' _Port.
                            Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).COMHandler.Connect()
                        End If
                    End If
                End If
            Loop

            ' Reached only after the retry limit. The last failure's code and message are logged,
            ' and the same code is returned below.
            TestForm.TestInfo.LogApplicationError.AddErrorEntry(myError.SubRoutine, myError.Code, myError.MessageFormat, myError.Message)
            ' The same index tests as the reconnect choice decide which entry is flagged. If
            ' neither matches, only the error above is logged.
            If _GARVIDEXIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx >= 0 Then
                ' DisconnectFlg marks this GARVIDEX as lost for the rest of the program. Nothing here
                ' clears it.
                Configuration.GARVIDEX(_GARVIDEXIdx, _GARVIDEXOffsetOfDUTIdx).DisconnectFlg = True
                ' A second log entry, with fixed code -3008, records the disconnect and includes
                ' the exception text from the last failure.
                TestForm.TestInfo.LogApplicationError.AddErrorEntry(SubRtnName, -3008, "Error: GARVIDEX Network: {0}",
                    myError.ex & " GARVIDEXIdx: " & _GARVIDEXIdx.ToString & " GARVIDEXOffsetOfDUTIdx" & _GARVIDEXOffsetOfDUTIdx.ToString & " was Disconnected")
            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso _GARVIDEXExtraIdx >= 0 AndAlso _GARVIDEXOffsetOfDUTIdx = -1 Then
                ' Same flag for the extra entry, followed by its own -3008 entry.
                Configuration.GARVIDEXExtra(_GARVIDEXExtraIdx).DisconnectFlg = True
                TestForm.TestInfo.LogApplicationError.AddErrorEntry(SubRtnName, -3008,
                             "Error: GARVIDEX Network: {0}", myError.ex & " GARVIDEXExtraIdx: " & _GARVIDEXExtraIdx.ToString & " was Disconnected")
            End If

            ' Carries the queued step code, the exception text in ex, and the final RetryCount.
            Return myError
        End Function

    End Class

End Class
