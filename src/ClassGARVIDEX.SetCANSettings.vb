Option Explicit On
Imports SoldaBex.ClassGARVIDEX.ClassCOMHandler

Partial Public Class ClassGARVIDEX
    Partial Public Class ClassCOMHandler

#Region "Initialize COM Port"
#Region "COM Port Commands"
        ''' <summary>
        ''' Queues the CAN setup commands for one adapter and one CAN port (GARVIDEX.Port.Idx). The
        ''' adapter is Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx) when both indexes are 0 or
        ''' more, or Configuration.GARVIDEXExtra(GARVIDEX.Idx) when OffsetOfDUTIdx is -1 and GARVIDEXExtraCnt is
        ''' above 0. With any other pair of indexes no command is queued. Each step queues only when
        ''' GetAVTCMDUseforCurrentModel returns True. A False result skips the step without setting
        ''' a code.
        ''' </summary>
        Private Function SetAVTCANSettings(ByVal GARVIDEX As GARVIDEXParametersStruct) As ErrorCode
            ' Copied into the result's SubRoutine field at the start, so the returned ErrorCode
            ' names this function whether it ends in success, a step code or -3600.
            Dim SubRoutineName As String = "SetAVTCANSettings" 'Name of this Subroutine
            ' Assigned only through the lookup call's arguments. The array left by the latest True
            ' lookup is what AddToCommandsToSend receives and what the transmit-buffer step reads
            ' byte 3 from. It starts as Nothing, so no bytes exist until a lookup supplies them.
            Dim DataContent() As Byte = Nothing 'Content of command we send
            ' Byte count that travels with DataContent. Like the array, it is set only by the
            ' lookup call and is handed unchanged to AddToCommandsToSend.
            Dim DataCountLeft As Integer = 0 'Total length of command  
            ' Set before each step and used twice: as the description argument to
            ' AddToCommandsToSend and inside Message. The Catch branch does not read it.
            Dim CommandDescription As String = ""

            ' The result starts as success. MessageFormat stays fixed for the whole run, and only
            ' Code and Message change from step to step.
            SetAVTCANSettings = New ErrorCode
            SetAVTCANSettings.SubRoutine = SubRoutineName
            ' Holds one {0} placeholder. This function sets it once and writes each step's details
            ' to Message rather than formatting them into this string.
            SetAVTCANSettings.MessageFormat = "Error: GARVIDEX CAN CMD: {0}"
            SetAVTCANSettings.Code = 0
            SetAVTCANSettings.Message = ""

            ' Every step runs inside this one Try, so the first exception skips all later steps.
            ' Commands already passed to AddToCommandsToSend before the throw are not taken back
            ' by this function.
            Try
                ' Overwritten by each step's selection and never cleared. A selecting If that
                ' matches no adapter branch leaves the previous step's entry in place. The queuing
                ' If then matches no branch either, so nothing is queued for that step.
                Dim AVTCMD As GARVIDEX_CommandContentStruct
                ' Serves the acceptance-ID loops as both the list length and the loop counter, and
                ' serves the mask loops as the counter only.
                Dim Idx As Integer
                ' Holds the list length for the two mask loops, so Idx there is only the counter.
                Dim Idx2 As Integer
                ' The mode switch is the first command queued. It is the same fixed CAN_CMD entry
                ' for every adapter, and the port-specific settings follow it.
                CommandDescription = "Switch to CAN mode"
                ' Because the entry comes from CAN_CMD rather than from an adapter record, the
                ' selection needs no index checks. The indexes matter only when queuing below.
                AVTCMD = Configuration.CAN_CMD.Mode_GARVIDEX853
                ' This lookup gate repeats for every step below. DataContent and DataCountLeft are
                ' reused by all steps. On False nothing is queued and Code and Message keep their
                ' previous values.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    ' Code and Message are filled before queuing, so the ErrorCode handed to
                    ' AddToCommandsToSend identifies this step by code, adapter indexes,
                    ' description and command string. They are cleared again at the end, so on a
                    ' normal return they never reach the caller.
                    SetAVTCANSettings.Code = -3611
                    ' For Idx 2 and OffsetOfDUTIdx 0 this builds "GARVIDEX.Idx: 2
                    ' GARVIDEX.OffsetOfDUTIdx: 0 Description: Switch to CAN mode DataContent: "
                    ' followed by the entry's CommandString. The text after the DataContent label
                    ' is AVTCMD.CommandString, not the DataContent array that is queued.
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    ' The command is queued on the adapter chosen by the same index rule used to
                    ' pick it. An adapter matching neither branch gets nothing.
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        ' With Idx 2 and OffsetOfDUTIdx 0 this reaches Configuration.GARVIDEX(2,
                        ' 0). The result variable goes in with this step's Code and Message
                        ' already set, and the last argument is 0 on every call in this function.
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        ' An OffsetOfDUTIdx of -1 marks an extra adapter, indexed by GARVIDEX.Idx
                        ' alone. With Idx 1 and GARVIDEXExtraCnt 2 this queues on
                        ' GARVIDEXExtra(1). Idx is tested only for being 0 or more here, not
                        ' against GARVIDEXExtraCnt.
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                ' The master time base is read per adapter, not per port, so every port on one
                ' adapter gets the same command.
                CommandDescription = "Set master time base"
                ' The master timer entry is picked from the adapter record by the same two-branch
                ' index rule that the queuing uses.
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' Read from the adapter record itself, not from CAN(Port.Idx), which is why
                    ' every port of this adapter offers the same entry.
                    AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).MasterTimer
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).MasterTimer
                End If
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    ' Codes grow in magnitude with step order, from -3611 for the mode switch to
                    ' -3630 for the last group. A code therefore locates its step, except within
                    ' the list codes -3615 to -3618 and the shared -3630.
                    SetAVTCANSettings.Code = -3612
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                CommandDescription = "Select CAN Baud Rate"
                ' Example: a GARVIDEX423 on port 1 reads BaudRate_Normal, a GARVIDEX423 on port 3
                ' reads BaudRate_CANFD, and a GARVIDEX843 on port 3 reads BaudRate_Normal.
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' GARVIDEX843, GARVIDEX853, and GARVIDEX423 ports 0 and 1 use BaudRate_Normal. GARVIDEX423 ports 2
                    ' and up use BaudRate_CANFD.
                    If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 OrElse (GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 AndAlso GARVIDEX.Port.Idx <= 1) Then
                        ' A GARVIDEX853 on port 3 reads CAN(3).BaudRate_Normal. A GARVIDEX423
                        ' reads this field only on ports 0 and 1.
                        AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).BaudRate_Normal
                    ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 AndAlso GARVIDEX.Port.Idx >= 2 Then
                        ' A GARVIDEX423 on port 2 reads CAN(2).BaudRate_CANFD. The same port on a
                        ' GARVIDEX843 would read BaudRate_Normal instead.
                        AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).BaudRate_CANFD
                    End If
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    ' Applies the same model and port test as the indexed-adapter branch, but to
                    ' the extra adapter's CAN array.
                    If GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX853 OrElse (GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 AndAlso GARVIDEX.Port.Idx <= 1) Then
                        AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).BaudRate_Normal
                    ElseIf GARVIDEX.ModelType = GARVIDEXModelTypes.GARVIDEX423 AndAlso GARVIDEX.Port.Idx >= 2 Then
                        AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).BaudRate_CANFD
                    End If
                End If
                ' The lookup sees only the baud entry picked above. The other baud entry of this
                ' port is not offered.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3613
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                ' The mask mode is read per port. Although it is named for the GARVIDEX853, it goes
                ' through the same lookup for every model.
                CommandDescription = "Select CANx Mask Mode for GARVIDEX853"
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' Each port's own MaskMode_GARVIDEX853 entry is offered, so the lookup can
                    ' accept it for one port of an adapter and reject it for another.
                    AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).MaskMode_GARVIDEX853
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).MaskMode_GARVIDEX853
                End If
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3614
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                ' Both the GARVIDEX853 and the GARVIDEX423 acceptance ID lists are walked for every model.
                ' The lookup accepts or rejects each entry on its own, and all queued entries of
                ' this list share code -3615.
                CommandDescription = "Set Acceptance ID's for GARVIDEX 853"
                ' Setting Idx to 0 means that when neither adapter branch below assigns a length,
                ' the loop gets a bound of -1 and runs no pass.
                Idx = 0
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' The length of this port's GARVIDEX853 acceptance-ID array sets how many
                    ' entries are offered to the lookup.
                    Idx = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX853.Length
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    Idx = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX853.Length
                End If
                ' Idx first holds the list length and then serves as the loop counter. This works
                ' because VB evaluates the To bound once, before Idx is reset to 0. With 3 entries
                ' the bound is 2 and the loop runs 0, 1, 2. An empty list gives a bound of -1 and
                ' no passes. A list that is Nothing throws on .Length and ends in code -3600.
                For Idx = 0 To Idx - 1
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        ' Entry Idx of the list. The bound comes from this same array's length, so
                        ' Idx stays inside it.
                        AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX853(Idx)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX853(Idx)
                    End If
                    ' Each entry is offered to the lookup separately, so a list of 3 can queue 0,
                    ' 1, 2 or 3 commands, in list order.
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                        ' All queued entries share this code, so the CommandString at the end of
                        ' Message is what tells them apart.
                        SetAVTCANSettings.Code = -3615
                        SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                        If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        End If
                    End If
                Next Idx
                CommandDescription = "Set Acceptance ID's for GARVIDEX 423"
                ' After the previous loop, Idx holds one past its last index, for example 3 after
                ' a 3-entry list. The reset keeps that value from becoming this loop's length when
                ' no adapter branch assigns one.
                Idx = 0
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' Reads the length of the port's GARVIDEX423 acceptance-ID array into Idx,
                    ' which the For bound then fixes at Idx - 1.
                    Idx = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX423.Length
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    Idx = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX423.Length
                End If
                ' Same length-then-counter reuse of Idx as in the GARVIDEX853 list, with the bound
                ' fixed at loop entry. Queued entries share code -3616.
                For Idx = 0 To Idx - 1
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        ' Entry Idx of the GARVIDEX423 list for this port, offered to the lookup
                        ' on its own like the GARVIDEX853 entries.
                        AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX423(Idx)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).AcceptID_GARVIDEX423(Idx)
                    End If
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                        ' Every queued GARVIDEX423 acceptance ID carries -3616, and each is told
                        ' apart only by its CommandString in Message.
                        SetAVTCANSettings.Code = -3616
                        SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                        If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        End If
                    End If
                Next Idx
                CommandDescription = "set masks GARVIDEX 853"
                ' The mask loops keep the count in Idx2 and use Idx only as the counter, so the
                ' bound does not rely on evaluation order. An empty mask list queues nothing.
                Idx2 = 0
                ' The same two-branch rule reads the port's GARVIDEX853 mask array length into
                ' Idx2.
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    Idx2 = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX853.Length
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    Idx2 = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX853.Length
                End If
                ' An Idx2 of 3 runs Idx 0, 1, 2. Idx ends at 3, and the next For sets it back to 0
                ' before it is read again.
                For Idx = 0 To Idx2 - 1
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        ' Mask entry Idx of this port, from the adapter chosen by the index rule.
                        AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX853(Idx)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX853(Idx)
                    End If
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                        ' -3617 is shared by every queued GARVIDEX853 mask, so the masks are told
                        ' apart by CommandString.
                        SetAVTCANSettings.Code = -3617
                        SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                        If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        End If
                    End If
                Next Idx
                CommandDescription = "set masks GARVIDEX 423"
                ' Idx2 still holds the GARVIDEX853 mask count here. Resetting it keeps the
                ' GARVIDEX423 count from inheriting that value when no adapter branch assigns one.
                Idx2 = 0
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    Idx2 = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX423.Length
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    Idx2 = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX423.Length
                End If
                ' Runs once per GARVIDEX423 mask entry, from 0 to Idx2 - 1. A count of 0 gives no
                ' passes.
                For Idx = 0 To Idx2 - 1
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX423(Idx)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).Mask_GARVIDEX423(Idx)
                    End If
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                        ' -3618 is shared by every queued GARVIDEX423 mask.
                        SetAVTCANSettings.Code = -3618
                        SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                        If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        End If
                    End If
                Next Idx
                ' The pacing timer is read per port, so ports on one adapter may differ.
                CommandDescription = "set pacing timer - minimum time between CAN Packets"
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' Read from CAN(Port.Idx), unlike the master timer, which is read from the
                    ' adapter record.
                    AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).PacingTimer
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).PacingTimer
                End If
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3619
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                ' Only the disable command is chosen here. No per-port setting selects the enable
                ' variant.
                CommandDescription = "Padding enable or disable GARVIDEX_EnablePad or GARVIDEX_DisablePad"
                AVTCMD = Configuration.CAN_CMD.DisablePad_GARVIDEX853
                ' The disable entry is offered to the lookup like any other step, so for some
                ' models it may not be queued at all.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3620
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If

                ' This port's AEEnableFlg picks between the enable and disable commands, and a
                ' False flag sends disable. Both are GARVIDEX853 entries and pass through the same
                ' lookup as the rest.
                CommandDescription = "AE Enable or Disable GARVIDEX_EnableAE or GARVIDEX_DisableAE"
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    If Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).AEEnableFlg = True Then
                        AVTCMD = Configuration.CAN_CMD.EnableAE_GARVIDEX853
                    Else
                        AVTCMD = Configuration.CAN_CMD.DisableAE_GARVIDEX853
                    End If
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    If Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).AEEnableFlg = True Then
                        AVTCMD = Configuration.CAN_CMD.EnableAE_GARVIDEX853
                    Else
                        AVTCMD = Configuration.CAN_CMD.DisableAE_GARVIDEX853
                    End If
                End If
                ' Whichever of the two AE commands was picked goes through a single lookup. A
                ' False result does not fall back to the other command.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3621
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                ' The receive flow control ID is read per port.
                CommandDescription = "Set Flow Control ID"
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' The flow control ID entry comes from this port's CAN record of the chosen
                    ' adapter.
                    AVTCMD = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).RcvFlowControlID
                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                    AVTCMD = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).RcvFlowControlID
                End If
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3622
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                ' Both periodic groups use fixed commands that do not depend on port settings.
                ' Codes -3623 and -3624 are not used in this function.
                CommandDescription = "Enable CANx, Group 1, for Type 1 operations"
                AVTCMD = Configuration.CAN_CMD.PeriodicGroup1Op_GARVIDEX853
                ' The same fixed Group 1 entry is offered for every adapter and port, so only the
                ' lookup result decides whether it is queued.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3625
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                CommandDescription = "Enable CANx, Group 2, for Type 1 operations"
                ' Queued after Group 1 when both lookups return True. Each group has its own
                ' lookup, so either can be queued without the other.
                AVTCMD = Configuration.CAN_CMD.PeriodicGroup2Op_GARVIDEX853
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3626
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                ' The GARVIDEX423 receive buffers are set up for 11-bit and for 29-bit IDs on every
                ' port, as two separate commands.
                CommandDescription = "Select GARVIDEX423 Buffer Rcv 11Bit Operation"
                AVTCMD = Configuration.CAN_CMD.ConfigObjectCANRcv_11Bit_GARVIDEX423
                ' Offered for every model and port, and the lookup result alone decides whether it
                ' is queued.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3627
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                CommandDescription = "Select GARVIDEX423 Buffer Rcv 29Bit Operation"
                ' The 29-bit receive setup follows the 11-bit one and is gated by its own lookup,
                ' so either may be queued alone.
                AVTCMD = Configuration.CAN_CMD.ConfigObjectCANRcv_29Bit_GARVIDEX423
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    SetAVTCANSettings.Code = -3628
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If
                ' Transmit buffer setup is done only for ports 0 and 1.
                If GARVIDEX.Port.Idx <= 1 Then
                    CommandDescription = "Select GARVIDEX423 Buffer Xmit Operation"
                    ' A fixed CAN_CMD entry, the same for port 0 and port 1. Only the field that
                    ' receives byte 3 depends on the port.
                    AVTCMD = Configuration.CAN_CMD.ConfigObjectCANXmit_GARVIDEX423
                    If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                        ' Byte 3 of the command is stored for this port before AddToCommandsToSend
                        ' runs. The command must hold at least four bytes; a shorter one throws
                        ' and ends in code -3600.
                        If GARVIDEX.Port.Idx = 0 Then
                            ' DataContent(3) is the fourth byte, since the array is zero-based.
                            ' These fields are single values on Configuration, not indexed by
                            ' adapter, so each call for port 0 overwrites the value from the
                            ' previous call. The store also happens before, and apart from, the
                            ' adapter test below.
                            Configuration.GARVIDEX423BufferXmitBufferObjectCAN0 = DataContent(3)
                        Else
                            ' The Else takes every port that passed the <= 1 gate and is not 0,
                            ' and writes the CAN1 field.
                            Configuration.GARVIDEX423BufferXmitBufferObjectCAN1 = DataContent(3)
                        End If
                        SetAVTCANSettings.Code = -3629
                        SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                        If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                            Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                            Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                        End If
                    End If
                End If
                ' Transceiver and physical layer setup is done only for port 1.
                If GARVIDEX.Port.Idx = 1 Then
                    ' A single-wire port gets a transceiver mode, then the single-wire physical
                    ' layer, then the 2-wire transceiver disabled. Any other port type gets the
                    ' 2-wire physical layer and then the 2-wire transceiver enabled.
                    Dim SelectedPortType As CANPortTypes
                    ' Declared without initial values. If neither adapter branch assigns them,
                    ' they hold the default value of their enum types when tested below.
                    Dim SelectedSWTransceiverType As CANPortSWTransceiverTypes
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        ' Port type and single-wire transceiver mode are both read from the port 1
                        ' entry of the chosen adapter.
                        SelectedPortType = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).PortType
                        SelectedSWTransceiverType = Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).CAN(GARVIDEX.Port.Idx).PortSWTransceiverType
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        SelectedPortType = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).PortType
                        SelectedSWTransceiverType = Configuration.GARVIDEXExtra(GARVIDEX.Idx).CAN(GARVIDEX.Port.Idx).PortSWTransceiverType
                    End If
                    ' Only CANPortTypes.SW takes the single-wire sequence. Every other PortType
                    ' value goes to the 2-wire sequence.
                    If SelectedPortType = CANPortTypes.SW Then
                        ' Sleep, Highspeed and Wakeup each map to their own CAN_CMD entry, and the
                        ' description names the chosen mode.
                        If SelectedSWTransceiverType = CANPortSWTransceiverTypes.Sleep Then
                            CommandDescription = "Set SWC transceiver mode: Sleep"
                            AVTCMD = Configuration.CAN_CMD.SWCSleep
                        ElseIf SelectedSWTransceiverType = CANPortSWTransceiverTypes.Highspeed Then
                            CommandDescription = "Set SWC transceiver mode: HighSpeed"
                            AVTCMD = Configuration.CAN_CMD.SWCHighSpeed
                        ElseIf SelectedSWTransceiverType = CANPortSWTransceiverTypes.Wakeup Then
                            CommandDescription = "Set SWC transceiver mode: Wakeup"
                            AVTCMD = Configuration.CAN_CMD.SWCWakeup
                        Else
                            CommandDescription = "Set SWC transceiver mode: Normal"
                            AVTCMD = Configuration.CAN_CMD.SWCNormal
                        End If
                        ' Only the one transceiver command chosen above is offered to the lookup.
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                            ' Every code from here to the end is -3630, so only the Description in
                            ' Message tells these steps apart.
                            SetAVTCANSettings.Code = -3630
                            SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            End If
                        End If
                        ' Queued after the transceiver mode, and queued even if the mode command
                        ' was skipped, since each step has its own lookup.
                        CommandDescription = "Set CAN1 physical layer to single wire CAN"
                        AVTCMD = Configuration.CAN_CMD.CAN1PhysicalLayerSWC
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                            SetAVTCANSettings.Code = -3630
                            SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            End If
                        End If
                        ' Disabling the 2-wire transceiver comes last in the single-wire sequence,
                        ' after the physical layer switch.
                        CommandDescription = "Set operational status of CAN transceiver 2W Disabled."
                        AVTCMD = Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusDisabled
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                            SetAVTCANSettings.Code = -3630
                            SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            End If
                        End If
                    Else
                        ' Any PortType other than SW starts with the 2-wire physical layer.
                        CommandDescription = "Set CAN1 physical layer to 2-wire"
                        AVTCMD = Configuration.CAN_CMD.CAN1PhysicalLayer2WC
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                            SetAVTCANSettings.Code = -3630
                            SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            End If
                        End If
                        ' In the 2-wire sequence the transceiver enable comes after the physical
                        ' layer step.
                        CommandDescription = "Set operational status of CAN transceiver 2W Enabled."
                        AVTCMD = Configuration.CAN_CMD.CAN2WTransceiverOperationalStatusEnabled
                        If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                            SetAVTCANSettings.Code = -3630
                            SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                            If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                                Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                                Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                            End If
                        End If
                    End If
                End If
                ' Normal operation is the last command this function queues, after every setting
                ' above.
                CommandDescription = "Select Normal Operation"
                AVTCMD = Configuration.CAN_CMD.NormalOp
                ' Reached for every port and model once no earlier step has thrown. Like the other
                ' steps, it is gated only by the lookup.
                If DBConfiguration.GetAVTCMDUseforCurrentModel(GARVIDEX, AVTCMD, "", 0, DataContent, DataCountLeft) = True Then
                    ' Shares -3630 with the port 1 transceiver and physical layer steps, so only
                    ' the Description text separates them.
                    SetAVTCANSettings.Code = -3630
                    SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & CommandDescription & " DataContent: " & AVTCMD.CommandString
                    If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then
                        Configuration.GARVIDEX(GARVIDEX.Idx, GARVIDEX.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then
                        Configuration.GARVIDEXExtra(GARVIDEX.Idx).AddToCommandsToSend(GARVIDEX, DataContent, DataCountLeft, CommandDescription, SetAVTCANSettings, 0)
                    End If
                End If

                ' This is reached only if no step threw. The result is success even when the
                ' lookup skipped some or all steps.
                SetAVTCANSettings.Code = 0
                ' Clearing Message as well means a successful return carries no step text, only
                ' the SubRoutine name and MessageFormat.
                SetAVTCANSettings.Message = ""
            Catch ex As Exception
                ' Any exception gives -3600, including an index out of range on the adapter, extra
                ' adapter or port arrays. The message carries the exception text but not the step
                ' description, so the step that failed is not reported.
                SetAVTCANSettings.Code = -3600
                ' The Description label here is followed by the ExceptionToString text. The code
                ' set by the last step before the throw is replaced, so a throw after the mask
                ' loop has set -3617 still reports -3600.
                SetAVTCANSettings.Message = "GARVIDEX.Idx: " & GARVIDEX.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEX.OffsetOfDUTIdx.ToString & " Description: " & TesterCommonFunctions.ExceptionToString(ex)
            End Try
        End Function
#End Region 'COM Port Commands
#End Region 'Initialize COM Port
#Region "Other Routines"

#End Region 'Other Routines
    End Class 'ClassCOMHandler
End Class
