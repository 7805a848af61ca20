' Builds the CAN settings for a GARVIDEX unit in two ways: a text report of the acceptance-ID and
' mask commands, and a queue of setup commands for one port. Both methods pick where to read
' configuration by the same rule. If Idx and OffsetOfDUTIdx are both zero or more, they read
' Configuration.GARVIDEX(Idx, OffsetOfDUTIdx). If extra units exist, Idx is zero or more and
' OffsetOfDUTIdx is exactly -1, they read Configuration.GARVIDEXExtra(Idx). Every command
' descriptor goes through DBConfiguration.GetAVTCMDUseforCurrentModel, and its bytes are used only
' when that call returns True. The update method queues its commands in a fixed order: baud rate,
' periodic groups 1 and 2, the port-1 transceiver and physical layer, then normal operation.
Partial Public Class ClassGARVIDEX
    Partial Public Class ClassCOMHandler

        Public Function GetAVTCANSettings() As List(Of String)

            ' The report is "CAN", a blank line, the acceptance heading and rule, one line per
            ' accepted ID, a blank line, then the mask heading, rule and one line per mask. For
            ' example, two IDs and one mask that all pass the lookup give 10 lines.
            Dim ResultList As New List(Of String)
            ' Every lookup receives these two variables, and CMDBytes is read only after a lookup
            ' has returned True.
            Dim CMDBytes() As Byte = Nothing
            Dim CMDBytesLen As Integer = 0

            Dim AVTCMD As New GARVIDEX_CommandContentStruct
            ' The report is fixed to unit 0, DUT offset 0 and port 0, whatever values a caller
            ' might want.
            Dim GARVIDEX As New GARVIDEXParametersStruct With {
                .Idx = 0,
                .OffsetOfDUTIdx = 0,
                .ModelType = Configuration.GARVIDEXModelType
            }
            GARVIDEX.Port.Idx = 0
            GARVIDEX.Channel.Type = ChannelTypes.CAN

            ResultList.Add("CAN")
            ResultList.Add("")

            ResultList.Add("Acceptance ID's")
            ResultList.Add("------------------------------------------------------")
            Dim AccIDCount As Integer = 0
            ' Idx and OffsetOfDUTIdx are both set to 0 above, so this first branch is the one
            ' taken, and the counts come from Configuration.GARVIDEX(0, 0).
            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                AccIDCount = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX423.Length
            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                AccIDCount = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX423.Length
            End If

            ' If no branch matched, the count stays 0, so the loop body never runs and the section
            ' is only its heading and rule.
            For i As Integer = 0 To AccIDCount - 1

                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX423(i)
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX423(i)
                End If

                ' An entry whose lookup returns False adds no line, so a section can be shorter
                ' than its table.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                    ResultList.Add(ConvertBytestoString(CMDBytes, True, 2, -1, -1))
                End If

            Next

            ' Blank line between the acceptance-ID section and the mask section.
            ResultList.Add("")

            ResultList.Add("Masks")
            ResultList.Add("------------------------------------------------------")

            ' Counted with the same source rule as the acceptance IDs, so both sections come from
            ' the same configuration entry.
            Dim MaskCount As Integer = 0
            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                MaskCount = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX423.Length
            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                MaskCount = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX423.Length
            End If

            For i As Integer = 0 To MaskCount - 1

                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX423(i)
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX423(i)
                End If

                ' As in the acceptance loop, a mask adds a line only when its lookup succeeds.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                    ResultList.Add(ConvertBytestoString(CMDBytes, True, 2, -1, -1))
                End If

            Next

            Return ResultList

        End Function

        ''' <summary>
        ''' Queues the CAN setup commands for the unit and port in GARVIDEX and returns an
        ''' ErrorCode. The code is 0 when every step runs without an exception, and -3600 with the
        ''' exception text when one is thrown.
        ''' </summary>
        Private Function UpdateAVTCANSettings(GARVIDEX As GARVIDEXParametersStruct) As ErrorCode

            Const SubName As String = "UpdateAVTCANSettings"
            Dim CMDBytes() As Byte = Nothing
            Dim CMDBytesLen As Integer = 0
            Dim AVTCMD As New GARVIDEX_CommandContentStruct
            Dim Description As String = ""
            ' Before each step queues its command, Err gets that step's code and a message built
            ' from Idx, OffsetOfDUTIdx, Description and the command string. That Err goes to
            ' AddToCommandsToSend with the command.
            Dim Err As New ErrorCode With {
                .SubRoutine = SubName,
                .MessageFormat = "Error: GARVIDEX CAN CMD: {0}",
                .Code = 0,
                .Message = ""
            }

            ' An exception in any step skips all later steps. Nothing here removes commands that
            ' earlier steps already queued.
            Try

                ' Description is set before the command is chosen, so both the error message and
                ' the queued entry carry the step name.
                Description = "Select CAN Baud Rate"
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' GARVIDEX843, GARVIDEX853 and GARVIDEX423 ports 0-1 take the normal baud rate, and GARVIDEX423
                    ' ports 2 and up take the CAN FD rate. For any other model AVTCMD keeps its
                    ' default value, and the lookup below decides whether anything is queued.
                    If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 OrElse (GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 AndAlso GARVIDEX.Port.Idx <= 1) Then
                        AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).BaudRate_Normal
                    ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 AndAlso GARVIDEX.Port.Idx >= 2 Then
                        ' For example, a GARVIDEX423 at port 2 with OffsetOfDUTIdx 0 gets
                        ' BaudRate_CANFD from Configuration.GARVIDEX(Idx, 0).
                        AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).BaudRate_CANFD
                    End If
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 OrElse (GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 AndAlso GARVIDEX.Port.Idx <= 1) Then
                        AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).BaudRate_Normal
                    ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 AndAlso GARVIDEX.Port.Idx >= 2 Then
                        AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).BaudRate_CANFD
                    End If
                End If
                ' When the lookup returns True, the bytes go to the same unit the baud-rate entry
                ' was read from, tagged with code -3613.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                    With Err
                        .Code = -3613
                        .Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & AVTCMD.CommandString
                    End With
                    ' The queue target is chosen with the same two conditions as the source. If
                    ' neither matches, nothing is queued even though the lookup succeeded.
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                    End If
                End If

                Description = "Enable CANx, Group 1, for Type 1 operations"
                ' Both periodic-group commands come from the shared Configuration.CAN_CMD, not
                ' from the port's entry. Whether either is queued here depends only on the lookup
                ' result.
                AVTCMD = Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                    With Err
                        .Code = -3625
                        .Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & AVTCMD.CommandString
                    End With
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                    End If
                End If

                Description = "Enable CANx, Group 2, for Type 1 operations"
                AVTCMD = Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853
                ' Group 2 follows group 1 and has its own code, -3626, so a failure report can
                ' tell the two apart.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                    With Err
                        .Code = -3626
                        .Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & AVTCMD.CommandString
                    End With
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                    End If
                End If

                ' This block reads Configuration.GARVIDEX when OffsetOfDUTIdx is 0 or more, and
                ' Configuration.GARVIDEXExtra otherwise. A failed read lands in the catch with -3600.
                If GARVIDEX.Port.Idx = 1 Then
                    ' If() evaluates only the branch it picks, so GARVIDEXExtra is read only when
                    ' OffsetOfDUTIdx is negative. For example, with Wakeup the first two
                    ' comparisons are False and SWCWakeup is chosen. Any value other than Sleep,
                    ' Highspeed or Wakeup falls through to SWCNormal.
                    If If(GARVIDEX.OffsetOfDUTIdx >= 0, Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).PortSWTransceiverType, Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).PortSWTransceiverType) = CANPortSWTransceiverTypes.Sleep Then
                        Description = "Set SWC transceiver mode: Sleep"
                        AVTCMD = Configuration.CAN_CMD.SWCSleep
                    ElseIf If(GARVIDEX.OffsetOfDUTIdx >= 0, Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).PortSWTransceiverType, Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).PortSWTransceiverType) = CANPortSWTransceiverTypes.Highspeed Then
                        Description = "Set SWC transceiver mode: HighSpeed"
                        AVTCMD = Configuration.CAN_CMD.SWCHighSpeed
                    ElseIf If(GARVIDEX.OffsetOfDUTIdx >= 0, Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).PortSWTransceiverType, Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).PortSWTransceiverType) = CANPortSWTransceiverTypes.Wakeup Then
                        Description = "Set SWC transceiver mode: Wakeup"
                        AVTCMD = Configuration.CAN_CMD.SWCWakeup
                    Else
                        Description = "Set SWC transceiver mode: Normal"
                        AVTCMD = Configuration.CAN_CMD.SWCNormal
                    End If
                    ' Code -3630 is shared by the transceiver, physical-layer and normal-operation
                    ' steps. The Description in the message is what tells them apart.
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                        With Err
                            .Code = -3630
                            .Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & AVTCMD.CommandString
                        End With
                        If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                        ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                        End If
                    End If

                    ' A port type of SW selects single-wire CAN, and every other port type gets
                    ' the 2-wire command. Port 1 therefore always attempts exactly one
                    ' physical-layer command after its transceiver mode.
                    If If(GARVIDEX.OffsetOfDUTIdx >= 0, Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).PortType, Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).PortType) = CANPortTypes.SW Then
                        Description = "Set CAN1 physical layer to single wire CAN"
                        AVTCMD = Configuration.CAN_CMD.CAN1PhysicalLayerSWC
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                            With Err
                                .Code = -3630
                                .Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & AVTCMD.CommandString
                            End With
                            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                            End If
                        End If
                    Else
                        Description = "Set CAN1 physical layer to 2-wire"
                        AVTCMD = Configuration.CAN_CMD.CAN1PhysicalLayer2WC
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                            With Err
                                .Code = -3630
                                .Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & AVTCMD.CommandString
                            End With
                            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                            End If
                        End If
                    End If
                End If

                ' Normal operation is attempted last for every port, after the port-1 steps when
                ' they apply.
                Description = "Select Normal Operation"
                AVTCMD = Configuration.CAN_CMD.NormalOp
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, CMDBytes, CMDBytesLen) Then
                    With Err
                        .Code = -3630
                        .Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & Description & " DataContent: " & AVTCMD.CommandString
                    End With
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, CMDBytes, CMDBytesLen, Description, Err, 0)
                    End If
                End If
                ' Reaching this line means no step threw. Err still holds the last queued step's
                ' code and message, so both are cleared to report success.
                Err.Code = 0
                Err.Message = ""

            Catch ex As Exception
                ' The step Description is replaced by the exception text, so the returned message
                ' does not name the step that failed.
                Err.Code = -3600
                Err.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & ExceptionToString(ex)
            End Try

            ' Returns either the cleared success value or the -3600 failure set in the catch.
            Return Err

        End Function

    End Class
End Class
