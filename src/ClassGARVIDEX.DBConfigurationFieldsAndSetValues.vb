' Holds the per-DUT CAN, LIN and extra-CAN signal and command tables of the COM handler, plus a
' small thread-tracking record and a CSV logger for interface commands. The tables are
' two-dimensional arrays indexed as (DUTIdx, row), and each matching 1DimLen field gives the row
' count that every loop here uses as its bound. The update methods put a new text value into a
' row's Value.Actual (Xmit.Value.Actual for LIN commands). They then pass the row's factor,
' offset, min, max, encoding type, value descriptions, formula and fixed-decimal string to
' TesterCommonFunctions.CheckSetValue, together with that Value. The Find methods scan rows in
' order and return a row index or -1, and WriteAVTCMDMessages appends one timestamped row per
' command to a log file under the application's startup folder. Because DBConfigurationStruct is a
' structure, copying it copies its counters and flags, while the copies still share the same
' arrays, since arrays are reference types.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.IO.File

Imports System.Threading
Imports System.Net.Sockets
Imports SoldaBex.ClassGARVIDEX.ClassCOMHandler

Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler

        ''' <summary>
        ''' Per-thread bookkeeping record that holds the thread object, an active flag and a kill
        ''' flag.
        ''' </summary>
        Public Structure RWThreadStruct

            Dim Thread As System.Threading.Thread 'keeps track of the thread object
            Dim isActive As Boolean 'true if the thread has been started and has not terminated!
            ''' <summary>
            ''' Neither this structure nor anything else in this file reads Kill or sets it to True;
            ''' only Initialize writes it, clearing it.
            ''' </summary>
            Dim Kill As Boolean

            ''' <summary>
            ''' Prepares the record for reuse: the thread reference and Kill are cleared, while
            ''' isActive is set True even though no thread object has been assigned yet.
            ''' </summary>
            Public Sub Initialize()
                Thread = Nothing
                Kill = False
                isActive = True
            End Sub

        End Structure

        Partial Public Structure DBConfigurationStruct

            ''' <summary>
            ''' These timing values are stored as Double, and no method in this structure reads
            ''' them.
            ''' </summary>
            Dim ReaderSubTime As Double
            Dim NetworkReadTime As Double
            Dim NetworkWriteTime As Double

            Dim ReadThreadTimeout As Double
            Dim WriteThreadTimeout As Double

            ''' <summary>
            ''' Integer forms of the read and write timeouts, each paired with a factor; nothing in
            ''' this structure reads or sets them.
            ''' </summary>
            Dim ReadThreadTimeoutInt As Integer
            Dim ReadThreadFactor As Integer
            Dim WriteThreadTimeoutInt As Integer
            Dim WriteThreadFactor As Integer

            Dim ThreadTerminationWaitTime As Double 'When terminating the read and write threads, wait for this period of time.

            Dim GARVIDEXResetTime As Double 'number used to reset the GARVIDEX's

            Dim ReceiveTimeOut As Double 'Receive threads timeout value


            Dim CANSignalSetDefaultText As String
            Dim CANSignalLimitDefaultText As String

            ''' <summary>
            ''' Indexed as (DUTIdx, row); CANSignalsArray1DimLen, not the array's own bounds, limits
            ''' every row loop and range check below.
            ''' </summary>
            Dim CANSignalsArray(,) As CANSignalStruct
            Dim CANSignalsArray1DimLen As Integer

            Dim CANSignalsArrayValid As Boolean

            ''' <summary>
            ''' The SMT-found flags for CAN and LIN signals and commands are read by
            ''' WriteAVTCMDMessages when it picks the log file name.
            ''' </summary>
            Dim CANSignalsSMTFound As Boolean

            ''' <summary>
            ''' Message-level rows that go with CANSignalsArray; SetCANSignalsArrayToInitValues
            ''' refreshes them one signal row at a time.
            ''' </summary>
            Dim CANMsgSignalsArray(,) As CANMsgSignalStruct
            Dim CANMsgSignalsArray1DimLen As Integer

            Dim HasLoggedCANSignals As Boolean
            Dim CANSignalsDefaultIsCANFD As Boolean
            Dim CANSignalsDefaultIsHighSpeed As Boolean

            Dim Extra_CANSignalSetDefaultText As String
            Dim Extra_CANSignalLimitDefaultText As String

            Dim Extra_CANSignalsArray(,) As Extra_CANSignalStruct

            Dim Extra_CANSignalsArrayValid As Boolean

            Dim Extra_CANSignalsArray1DimLen As Integer

            Dim Extra_CANSignalsSMTFound As Boolean

            Dim Extra_CANMsgSignalsArray(,) As Extra_CANMsgSignalStruct
            Dim Extra_CANMsgSignalsArray1DimLen As Integer

            Dim CANCommandSetDefaultText As String
            Dim CANCommandLimitDefaultText As String

            Dim CANCommandsArray(,) As CANCommandStruct

            Dim CANCommandsArrayValid As Boolean
            Dim CANCommandsArray1DimLen As Integer

            Dim CANCommandsSMTFound As Boolean

            Dim CANCommandsIsXmitEasyEdit As Boolean
            Dim CANCommandsIsRcvEasyEdit As Boolean

            Dim CANCommandsDefaultIsCANFD As Boolean
            Dim CANCommandsDefaultIsHighSpeed As Boolean

            Dim CANMsgCommandsArray(,) As CANMsgCommandStruct
            Dim CANMsgCommandsArray1DimLen As Integer
            Dim CANMsgCommandsSendEnabledFlg As Boolean

            Dim Extra_CANCommandSetDefaultText As String
            Dim Extra_CANCommandLimitDefaultText As String

            Dim Extra_CANCommandsArray(,) As Extra_CANCommandStruct

            Dim Extra_CANCommandsArrayValid As Boolean
            Dim Extra_CANCommandsArray1DimLen As Integer

            Dim Extra_CANCommandsSMTFound As Boolean


            Dim Extra_CANMsgCommandsArray(,) As Extra_CANMsgCommandStruct
            Dim Extra_CANMsgCommandsArray1DimLen As Integer
            Dim Extra_CANMsgCommandsSendEnabledFlg As Boolean

            Dim CANCommandXmitTime As Double
            Dim Extra_CANCommandXmitTime As Double


            Dim LINSignalSetDefaultText As String
            Dim LINSignalLimitDefaultText As String

            Dim LINCommandSetDefaultText As String
            Dim LINCommandLimitDefaultText As String

            Dim LINSignalsArray(,) As LINSignalStruct

            Dim LINSignalsArrayValid As Boolean
            Dim LINSignalsArray1DimLen As Integer

            Dim LINSignalsSMTFound As Boolean
            Dim LINSignalsSlaveMsgFound As Boolean


            ''' <summary>
            ''' Each row carries Msg.Signals.XmitByPC_CTL, SignalsArrayIdx, the port name, the
            ''' message number and the transmit and expected-receive Ids used by the LIN lookups
            ''' below.
            ''' </summary>
            Dim LINMsgSignalsArray(,) As LINMsgSignalStruct
            Dim LINMsgSignalsArray1DimLen As Integer

            Dim HasLoggedLINSignals As Boolean

            ''' <summary>
            ''' Rows carry Commands.Read and Commands.Updated, which
            ''' ResetLINCommandsArray_RcvActualValueReadFlg clears for a whole DUT.
            ''' </summary>
            Dim LINCommandsArray(,) As LINCommandStruct

            Dim LINCommandsArrayValid As Boolean
            Dim LINCommandsArray1DimLen As Integer

            Dim LINCommandsSMTFound As Boolean
            Dim LINCommandsSlaveMsgFound As Boolean

            Dim LINCommandsIsXmitEasyEdit As Boolean
            Dim LINCommandsIsRcvEasyEdit As Boolean

            Dim LINMsgCommandsArray(,) As LINMsgCommandStruct
            Dim LINMsgCommandsArray1DimLen As Integer
            Dim LINCommandSendMsgIdxDependancyMaxCount As Integer

            Dim LINCommandXmitTime As Double

            Dim CANDTCbyStatusMaskRcvId As UInteger
            Dim CANDTCbyStatusMaskTermination As String

            Dim RcvCANCommandsUseQueueMaxCount As Double
            Dim CANSignalsUseQueueMaxCount As Double
            Dim CANSignalsUseQueueLogAtRate As Double
            Dim CANSignalsUseQueueLogTimeStamp As Boolean

            Dim RcvExpectedIdFlowControlTimeout As Double
            Dim RcvExpectedIdFlowControlTimeBetweenPackets As Double

            Dim XmitFlowControlDelayTime As Double
            Dim XmitSentAllowedTime As Double
            Dim ConnectForceCntMaxSeqCounts As Integer

            ''' <summary>
            ''' One-dimensional list of Ids; no method in this file reads it.
            ''' </summary>
            Dim CANIDsUsedArray() As UInteger

            ''' <summary>
            ''' Resets every CAN signal row of one DUT to its InitialValue. Nothing happens when the
            ''' array is Nothing or the row count is 0. DUTIdx is not checked, so a value beyond the
            ''' first dimension throws IndexOutOfRangeException.
            ''' </summary>
            Public Sub SetCANSignalsArrayToInitValues(DUTIdx As Integer)

                Dim SignalsGroupArrayIdx As Integer

                If Not IsNothing(CANSignalsArray) Then
                    For SignalsGroupArrayIdx = 0 To CANSignalsArray1DimLen - 1
                        ' The row's own current EDL and BRS are passed back in, so only the value
                        ' changes. The message-array update on the next line runs only after this
                        ' row has been reset.
                        UpdateCANSignalsArrayUsingCANSignalArrayIdx(DUTIdx, SignalsGroupArrayIdx, CANSignalsArray(DUTIdx, SignalsGroupArrayIdx).Signals.InitialValue, CANSignalsArray(DUTIdx, SignalsGroupArrayIdx).Signals._423.EDL, CANSignalsArray(DUTIdx, SignalsGroupArrayIdx).Signals._423.BRS)
                        UpdateCANMsgSignalsArrayUsingCANSignalsArray(DUTIdx, SignalsGroupArrayIdx)
                    Next
                End If
            End Sub

            ''' <summary>
            ''' Extra-CAN counterpart of SetCANSignalsArrayToInitValues; extra signals carry no EDL
            ''' or BRS, so only InitialValue is reapplied before the message row is refreshed.
            ''' </summary>
            Public Sub SetExtra_CANSignalsArrayToInitValues(DUTIdx As Integer)

                Dim SignalsGroupArrayIdx As Integer

                If Not IsNothing(Extra_CANSignalsArray) Then
                    For SignalsGroupArrayIdx = 0 To Extra_CANSignalsArray1DimLen - 1
                        UpdateExtra_CANSignalsArrayUsingExtra_CANSignalArrayIdx(DUTIdx, SignalsGroupArrayIdx, Extra_CANSignalsArray(DUTIdx, SignalsGroupArrayIdx).Signals.InitialValue)
                        UpdateExtra_CANMsgSignalsArrayUsingExtra_CANSignalsArray(DUTIdx, SignalsGroupArrayIdx)
                    Next
                End If
            End Sub

            ''' <summary>
            ''' Sets a CAN signal row by its row index, together with its EDL and BRS. An index
            ''' outside 0 to CANSignalsArray1DimLen - 1 is ignored silently. With a length of 5,
            ''' index 5 or -1 does nothing, while index 4 is updated.
            ''' </summary>
            Public Sub UpdateCANSignalsArrayUsingCANSignalArrayIdx(DUTIdx As Integer, CANSignalsArrayIdx As Integer, SetValue As String, SetEDL As EDL, SetBRS As BRS)

                If Not IsNothing(CANSignalsArray) AndAlso CANSignalsArrayIdx >= 0 AndAlso CANSignalsArrayIdx < CANSignalsArray1DimLen Then
                    CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals._423.EDL = SetEDL
                    CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals._423.BRS = SetBRS
                    CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.Value.Actual = SetValue
                    ' Formula is passed as an empty string here, while
                    ' UpdateCANSignalsArrayUsingSetValue passes the row's Formula, so the same row
                    ' reaches CheckSetValue differently depending on which method set it.
                    TesterCommonFunctions.CheckSetValue(New TesterCommonFunctions.CheckSetValuesStruct With {.DUTIdx = DUTIdx, .DefinedinBytes = False, .Factor = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.Factor, .Offset = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.Offset, .Min = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.Min, .Max = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.Max,
                                  .EncodeDecodeType = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.ValueType, .ValueDescriptions = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.ValueDescriptions, .Formula = "", .FixDecimalPlacesScaledString = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.FixDecimalPlacesScaledString}, CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.Value)
                End If
            End Sub

            ''' <summary>
            ''' Extra-CAN counterpart of the index-based CAN update, without EDL or BRS. Unlike the
            ''' CAN and LIN index-based updates, it passes the row's own Formula.
            ''' </summary>
            Public Sub UpdateExtra_CANSignalsArrayUsingExtra_CANSignalArrayIdx(DUTIdx As Integer, Extra_CANSignalsArrayIdx As Integer, SetValue As String)

                If Not IsNothing(Extra_CANSignalsArray) AndAlso Extra_CANSignalsArrayIdx >= 0 AndAlso Extra_CANSignalsArrayIdx < Extra_CANSignalsArray1DimLen Then
                    Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Value.Actual = SetValue
                    TesterCommonFunctions.CheckSetValue(New TesterCommonFunctions.CheckSetValuesStruct With {.DUTIdx = DUTIdx, .DefinedinBytes = False, .Factor = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Factor, .Offset = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Offset, .Min = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Min, .Max = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Max,
                                  .EncodeDecodeType = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.ValueType, .ValueDescriptions = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.ValueDescriptions, .Formula = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Formula, .FixDecimalPlacesScaledString = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.FixDecimalPlacesScaledString}, Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Value)
                End If

            End Sub
            ''' <summary>
            ''' Sets a CAN signal row only if CurrentMsgName equals the row's MessageName under a
            ''' plain = comparison, with none of the Trim or ToUpper used by the Find methods.
            ''' RowIdx is not range-checked. The result is set to False and never changed, so
            ''' callers always get False.
            ''' </summary>
            Public Function UpdateCANSignalsArrayUsingSetValue(DUTIdx As Integer, RowIdx As Integer, CurrentMsgName As String, SetValueString As String) As Boolean
                UpdateCANSignalsArrayUsingSetValue = False

                If Not IsNothing(CANSignalsArray) AndAlso CurrentMsgName = CANSignalsArray(DUTIdx, RowIdx).Signals.MessageName Then

                    ' Under Option Strict Off the Length is converted to Boolean, so any non-zero
                    ' length counts as True. A Nothing or empty string leaves the stored Actual
                    ' unchanged, but CheckSetValue below still runs on it.
                    If Not IsNothing(SetValueString) AndAlso SetValueString.Length Then
                        CANSignalsArray(DUTIdx, RowIdx).Signals.Value.Actual = SetValueString
                    End If

                    TesterCommonFunctions.CheckSetValue(New TesterCommonFunctions.CheckSetValuesStruct With {.DUTIdx = DUTIdx, .DefinedinBytes = False, .Factor = CANSignalsArray(DUTIdx, RowIdx).Signals.Factor, .Offset = CANSignalsArray(DUTIdx, RowIdx).Signals.Offset, .Min = CANSignalsArray(DUTIdx, RowIdx).Signals.Min, .Max = CANSignalsArray(DUTIdx, RowIdx).Signals.Max,
                                  .EncodeDecodeType = CANSignalsArray(DUTIdx, RowIdx).Signals.ValueType, .ValueDescriptions = CANSignalsArray(DUTIdx, RowIdx).Signals.ValueDescriptions, .Formula = CANSignalsArray(DUTIdx, RowIdx).Signals.Formula, .FixDecimalPlacesScaledString = CANSignalsArray(DUTIdx, RowIdx).Signals.FixDecimalPlacesScaledString}, CANSignalsArray(DUTIdx, RowIdx).Signals.Value)
                End If

            End Function
            ''' <summary>
            ''' Extra-CAN counterpart of UpdateCANSignalsArrayUsingSetValue, with the same
            ''' message-name guard, the same empty-value rule and the same constant False result.
            ''' </summary>
            Public Function UpdateExtra_CANSignalsArrayUsingSetValue(DUTIdx As Integer, RowIdx As Integer, CurrentMsgName As String, SetValueString As String) As Boolean
                UpdateExtra_CANSignalsArrayUsingSetValue = False

                If Extra_CANSignalsArray IsNot Nothing AndAlso CurrentMsgName = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.MessageName Then

                    If SetValueString IsNot Nothing AndAlso SetValueString.Length Then
                        Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.Value.Actual = SetValueString
                    End If

                    TesterCommonFunctions.CheckSetValue(New TesterCommonFunctions.CheckSetValuesStruct With {.DUTIdx = DUTIdx, .DefinedinBytes = False, .Factor = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.Factor, .Offset = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.Offset, .Min = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.Min, .Max = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.Max,
                          .EncodeDecodeType = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.ValueType, .ValueDescriptions = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.ValueDescriptions, .Formula = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.Formula, .FixDecimalPlacesScaledString = Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.FixDecimalPlacesScaledString}, Extra_CANSignalsArray(DUTIdx, RowIdx).Signals.Value)

                End If

            End Function
            ''' <summary>
            ''' LIN counterpart of the index-based CAN update: the index is range-checked against
            ''' LINSignalsArray1DimLen, there are no EDL or BRS fields, and Formula is passed empty.
            ''' </summary>
            Public Sub UpdateLINSignalsArrayUsingLINSignalArrayIdx(DUTIdx As Integer, LINSignalsArrayIdx As Integer, SetValue As String)

                If Not IsNothing(LINSignalsArray) AndAlso LINSignalsArrayIdx >= 0 AndAlso LINSignalsArrayIdx < LINSignalsArray1DimLen Then
                    LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.Value.Actual = SetValue
                    TesterCommonFunctions.CheckSetValue(New TesterCommonFunctions.CheckSetValuesStruct With {.DUTIdx = DUTIdx, .DefinedinBytes = False, .Factor = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.Factor, .Offset = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.Offset, .Min = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.Min, .Max = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.Max,
                                  .EncodeDecodeType = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.ValueType, .ValueDescriptions = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.ValueDescriptions, .Formula = "", .FixDecimalPlacesScaledString = LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.FixDecimalPlacesScaledString}, LINSignalsArray(DUTIdx, LINSignalsArrayIdx).Signals.Value)
                End If

            End Sub

            ''' <summary>
            ''' Clears Read and Updated on every LIN command row of one DUT; it does nothing when
            ''' the array is Nothing.
            ''' </summary>
            Public Sub ResetLINCommandsArray_RcvActualValueReadFlg(DUTIdx As Integer)

                Dim CmdGrpArrayIdx As Integer

                If Not IsNothing(LINCommandsArray) Then

                    For CmdGrpArrayIdx = 0 To LINCommandsArray1DimLen - 1

                        LINCommandsArray(DUTIdx, CmdGrpArrayIdx).Commands.Read = False
                        LINCommandsArray(DUTIdx, CmdGrpArrayIdx).Commands.Updated = False

                    Next
                End If
            End Sub
            ''' <summary>
            ''' LIN counterpart of UpdateCANSignalsArrayUsingSetValue: the message name must match
            ''' exactly, an empty value keeps the stored Actual, the row's Formula is passed, and
            ''' the result is always False.
            ''' </summary>
            Public Function UpdateLINSignalsArrayUsingSetValue(DUTIdx As Integer, RowIdx As Integer, CurrentMsgName As String, SetValueString As String) As Boolean
                UpdateLINSignalsArrayUsingSetValue = False

                If Not IsNothing(LINSignalsArray) AndAlso CurrentMsgName = LINSignalsArray(DUTIdx, RowIdx).Signals.MessageName Then

                    If Not IsNothing(SetValueString) AndAlso SetValueString.Length Then
                        LINSignalsArray(DUTIdx, RowIdx).Signals.Value.Actual = SetValueString
                    End If

                    TesterCommonFunctions.CheckSetValue(New TesterCommonFunctions.CheckSetValuesStruct With {.DUTIdx = DUTIdx, .DefinedinBytes = False, .Factor = LINSignalsArray(DUTIdx, RowIdx).Signals.Factor, .Offset = LINSignalsArray(DUTIdx, RowIdx).Signals.Offset, .Min = LINSignalsArray(DUTIdx, RowIdx).Signals.Min, .Max = LINSignalsArray(DUTIdx, RowIdx).Signals.Max,
                                  .EncodeDecodeType = LINSignalsArray(DUTIdx, RowIdx).Signals.ValueType, .ValueDescriptions = LINSignalsArray(DUTIdx, RowIdx).Signals.ValueDescriptions, .Formula = LINSignalsArray(DUTIdx, RowIdx).Signals.Formula, .FixDecimalPlacesScaledString = LINSignalsArray(DUTIdx, RowIdx).Signals.FixDecimalPlacesScaledString}, LINSignalsArray(DUTIdx, RowIdx).Signals.Value)
                End If

            End Function
            ''' <summary>
            ''' Returns the first message row on the given DUT that matches, or -1 if none matches
            ''' or the array is Nothing. Port names are trimmed and compared without regard to case.
            ''' A Nothing GARVIDEXPortName throws on Trim.
            ''' </summary>
            Public Function FindLINMsgSignalsArrayIdxByID(DUTIdx As Integer, GARVIDEXPortName As String, Id As UInteger, Optional GARVIDEXMsgNo As Integer = 0) As Integer
                FindLINMsgSignalsArrayIdxByID = -1

                If Not IsNothing(LINMsgSignalsArray) Then

                    ' Rows are checked in order, and the first hit returns at once, so an earlier
                    ' matching row takes priority over later ones.
                    For i = 0 To LINMsgSignalsArray1DimLen - 1
                        ' PC-transmitted rows (XmitByPC_CTL = 0) must match the port, the GARVIDEX
                        ' message number and the transmit Id.
                        If LINMsgSignalsArray(DUTIdx, i).Msg.Signals.XmitByPC_CTL = 0 Then
                            If GARVIDEXPortName.Trim.ToUpper <> LINMsgSignalsArray(DUTIdx, i).Msg.GARVIDEX.Port.Name.Trim.ToUpper OrElse GARVIDEXMsgNo <> LINMsgSignalsArray(DUTIdx, i).Msg.GARVIDEX.Msg.No OrElse Id <> LINMsgSignalsArray(DUTIdx, i).Msg.Xmit.Id Then
                                Continue For
                            End If

                            Return i
                        ElseIf LINMsgSignalsArray(DUTIdx, i).Msg.Signals.XmitByPC_CTL = 1 Then
                            ' For receive rows (XmitByPC_CTL = 1), only the port and the expected
                            ' receive Id must match, and GARVIDEXMsgNo is ignored. With port
                            ' "LIN1", Id 16 and MsgNo 3, a row on port " lin1 " expecting Id 16
                            ' still matches. Rows with any other XmitByPC_CTL value never match.
                            If GARVIDEXPortName.Trim.ToUpper = LINMsgSignalsArray(DUTIdx, i).Msg.GARVIDEX.Port.Name.Trim.ToUpper AndAlso Id = LINMsgSignalsArray(DUTIdx, i).Msg.Rcv.Expected.Id Then
                                Return i
                            End If
                        End If
                    Next
                End If
            End Function
            ''' <summary>
            ''' Returns the highest row index whose SignalsArrayIdx is 0 or more. For
            ''' SignalsArrayIdx values [0, -1, 3, -1] it returns 2, and it returns -1 when no row
            ''' qualifies or the array is Nothing.
            ''' </summary>
            Public Function FindLastLINMsgSignalsArrayIdx(DUTIdx As Integer) As Integer
                FindLastLINMsgSignalsArrayIdx = -1

                If Not IsNothing(LINMsgSignalsArray) Then

                    For i = 0 To LINMsgSignalsArray1DimLen - 1

                        If LINMsgSignalsArray(DUTIdx, i).Msg.Signals.SignalsArrayIdx >= 0 Then
                            FindLastLINMsgSignalsArrayIdx = i
                        End If
                    Next

                End If

            End Function
            ''' <summary>
            ''' Looks only at DUT row 0 of the first dimension, so the result does not depend on a
            ''' DUT. The arguments are trimmed and upper-cased but the stored names are only
            ''' upper-cased, so a stored "Msg1 " never matches, while an argument " Msg1 " does
            ''' match a stored "msg1". A Nothing argument throws on Trim.
            ''' </summary>
            Public Function FindLINSignalArrayIdxByMessageNameAndSignalName(LINMessageName As String, LINSignalName As String) As Integer
                FindLINSignalArrayIdxByMessageNameAndSignalName = -1

                If Not IsNothing(LINSignalsArray) Then

                    For i = 0 To LINSignalsArray1DimLen - 1

                        If LINMessageName.Trim.ToUpper = LINSignalsArray(0, i).Signals.MessageName.ToUpper AndAlso LINSignalName.Trim.ToUpper = LINSignalsArray(0, i).Signals.SignalName.ToUpper Then
                            FindLINSignalArrayIdxByMessageNameAndSignalName = i
                            Exit Function
                        End If
                    Next

                End If

            End Function

            ''' <summary>
            ''' Per-DUT search that also requires the port name. As in the search above, only the
            ''' arguments are trimmed, so the stored port, message and signal names must have no
            ''' surrounding spaces to match.
            ''' </summary>
            Public Function FindLINSignalArrayIdxByPortNameMessageNameAndSignalName(DUTIdx As Integer, GARVIDEXPortName As String, LINMessageName As String, LINSignalName As String) As Integer
                FindLINSignalArrayIdxByPortNameMessageNameAndSignalName = -1

                If Not IsNothing(LINSignalsArray) Then

                    For i = 0 To LINSignalsArray1DimLen - 1

                        If GARVIDEXPortName.Trim.ToUpper = LINSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name.ToUpper AndAlso LINMessageName.Trim.ToUpper = LINSignalsArray(DUTIdx, i).Signals.MessageName.ToUpper() AndAlso LINSignalName.Trim.ToUpper = LINSignalsArray(DUTIdx, i).Signals.SignalName.ToUpper Then
                            FindLINSignalArrayIdxByPortNameMessageNameAndSignalName = i
                            Exit Function
                        End If
                    Next

                End If

            End Function
            ''' <summary>
            ''' Command-table version of the message-and-signal search: it looks only at DUT row 0,
            ''' trims the arguments but not the stored names, returns the first match and returns -1
            ''' otherwise.
            ''' </summary>
            Public Function FindLINCommandArrayIdxByMessageNameAndCommandName(LINMessageName As String, LINCommandName As String) As Integer
                FindLINCommandArrayIdxByMessageNameAndCommandName = -1

                If Not IsNothing(LINCommandsArray) Then

                    For i = 0 To LINCommandsArray1DimLen - 1

                        If LINMessageName.Trim.ToUpper = LINCommandsArray(0, i).Commands.MessageName.ToUpper AndAlso LINCommandName.Trim.ToUpper = LINCommandsArray(0, i).Commands.CommandName.ToUpper Then
                            FindLINCommandArrayIdxByMessageNameAndCommandName = i
                            Exit Function
                        End If
                    Next

                End If

            End Function
            ''' <summary>
            ''' Sets a LIN command's transmit value. Unlike the signal updates, it passes the
            ''' command's own DefinedinBytes and EncodeAndDecodeType, with Formula empty. The
            ''' message-name guard, the empty-value rule and the constant False result are the same
            ''' as for signals.
            ''' </summary>
            Public Function UpdateLINCommandsArrayUsingSetValue(DUTIdx As Integer, RowIdx As Integer, CurrentMsgName As String, SetValueString As String) As Boolean

                UpdateLINCommandsArrayUsingSetValue = False

                If Not IsNothing(LINCommandsArray) AndAlso CurrentMsgName = LINCommandsArray(DUTIdx, RowIdx).Commands.MessageName Then

                    If Not IsNothing(SetValueString) AndAlso SetValueString.Length Then
                        LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.Value.Actual = SetValueString
                    End If

                    TesterCommonFunctions.CheckSetValue(New TesterCommonFunctions.CheckSetValuesStruct With {.DUTIdx = DUTIdx, .DefinedinBytes = LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.DefinedinBytes, .Factor = LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.Factor, .Offset = LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.Offset, .Min = LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.Min, .Max = LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.Max,
                                  .EncodeDecodeType = LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.EncodeAndDecodeType, .ValueDescriptions = LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.ValueDescriptions, .Formula = "", .FixDecimalPlacesScaledString = LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.FixDecimalPlacesScaledString}, LINCommandsArray(DUTIdx, RowIdx).Commands.Xmit.Value)
                End If


            End Function

        End Structure

        ''' <summary>
        ''' Appends one CSV row per interface command. A non-negative OffsetOfDUTIdx uses the
        ''' configured file name pattern. A negative offset uses a fixed extra-GARVIDEX file name. Errors
        ''' are logged and not rethrown.
        ''' </summary>
        Public Sub WriteAVTCMDMessages(GARVIDEX As GARVIDEXParametersStruct, AVTCMDMessage As String, AVTCMDDescription As String)

            ' The writer and stream start as Nothing so that the close steps after the Try can
            ' tell whether each one was ever created.
            Dim sw As System.IO.TextWriter = Nothing
            Dim fs As System.IO.Stream = Nothing
            Dim AVTCMDLogFileName As String = Nothing
            Dim HeaderString As String = ""
            Dim OutputString As String = ""

            Try

                If GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' Both branches of this SMT test assign the same pattern, so the name depends
                    ' only on Idx and OffsetOfDUTIdx, whichever flags are set.
                    If DBConfiguration.CANCommandsSMTFound OrElse DBConfiguration.CANSignalsSMTFound OrElse DBConfiguration.LINCommandsSMTFound OrElse DBConfiguration.LINSignalsSMTFound Then
                        ' For example, Idx 2 and OffsetOfDUTIdx 1 turn <GARVIDEX#> into GARVIDEX2_1.
                        AVTCMDLogFileName = TestForm.PIF.GARVIDEX.GARVIDEXControl.Info.AVTCMDLogFileName.Replace("<GARVIDEX#>", "GARVIDEX" & GARVIDEX.Idx.ToString & "_" & GARVIDEX.OffsetOfDUTIdx.ToString)
                    Else
                        AVTCMDLogFileName = TestForm.PIF.GARVIDEX.GARVIDEXControl.Info.AVTCMDLogFileName.Replace("<GARVIDEX#>", "GARVIDEX" & GARVIDEX.Idx.ToString & "_" & GARVIDEX.OffsetOfDUTIdx.ToString)
                    End If
                Else
                    ' As with the DUT-bound case, both branches give the same name, and the
                    ' extra-CAN SMT flags do not change it.
                    If DBConfiguration.Extra_CANCommandsSMTFound OrElse DBConfiguration.Extra_CANSignalsSMTFound Then
                        ' For example, Idx 2 gives GARVIDEXExtra2_GARVIDEXExtraCMDMessages_Log.csv in the
                        ' same log folder.
                        AVTCMDLogFileName = "<GARVIDEXExtra#>_GARVIDEXExtraCMDMessages_Log.csv".Replace("<GARVIDEXExtra#>", "GARVIDEXExtra" & GARVIDEX.Idx.ToString)
                    Else
                        AVTCMDLogFileName = "<GARVIDEXExtra#>_GARVIDEXExtraCMDMessages_Log.csv".Replace("<GARVIDEXExtra#>", "GARVIDEXExtra" & GARVIDEX.Idx.ToString)
                    End If
                End If

                'Check to see if the log file exists

                If Not Exists(Application.StartupPath & "\" & TestForm.PIF.GARVIDEX.GARVIDEXControl.Info.AVTCMDLogFileFolder & "\" & AVTCMDLogFileName) Then        'If the log file doesn't exist, then add the header information

                    ' The header is written only when the file did not exist at this check. It has
                    ' eight columns, in the same order as the eight fields of each row below.
                    HeaderString = "Date,Time,GARVIDEXIdx,GARVIDEX.OffsetOfDUTIdx,GARVIDEX.Port.Idx, GARVIDEX.Channel.Type,GARVIDEX Command,CMD Description"

                End If

                ' Rows are built only for a DUT-bound GARVIDEX, or for an extra GARVIDEX whose offset is
                ' exactly -1 when extra AVTs are configured. In any other case OutputString stays
                ' empty. The file is still opened below, and a new file still gets its header, but
                ' no row is written.
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then

                    ' Date is formatted as MM/dd/yyyy and time as 24-hour HH:mm:ss.fff.
                    ' AVTCMDMessage and AVTCMDDescription are joined without quoting, so each
                    ' comma inside them starts another column.
                    OutputString = Format(Now(), "MM/dd/yyyy") & "," & Format(Now(), "HH:mm:ss.fff") & "," & GARVIDEX.Idx.ToString & "," & GARVIDEX.OffsetOfDUTIdx.ToString & "," & GARVIDEX.Port.Idx.ToString & "," & GARVIDEX.Channel.Type.ToString & "," & AVTCMDMessage & "," & AVTCMDDescription

                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then

                    ' Extra AVTs are marked by prefixing their index with "Extra:" in the GARVIDEXIdx
                    ' column.
                    OutputString = Format(Now(), "MM/dd/yyyy") & "," & Format(Now(), "HH:mm:ss.fff") & ",Extra:" & GARVIDEX.Idx.ToString & "," & GARVIDEX.OffsetOfDUTIdx.ToString & "," & GARVIDEX.Port.Idx.ToString & "," & GARVIDEX.Channel.Type.ToString & "," & AVTCMDMessage & "," & AVTCMDDescription

                End If

                ' FileMode.Append creates the file if it is missing and positions writes at its
                ' end, and it must be paired with FileAccess.Write. A missing log folder makes
                ' this throw, and the Catch below logs it.
                fs = New IO.FileStream(Application.StartupPath & "\" & TestForm.PIF.GARVIDEX.GARVIDEXControl.Info.AVTCMDLogFileFolder & "\" & AVTCMDLogFileName, IO.FileMode.Append, IO.FileAccess.Write)
                ' StreamWriter built on a stream without an encoding argument writes UTF-8 with no
                ' byte-order mark.
                sw = New IO.StreamWriter(fs)

                If HeaderString.Length > 0 Then
                    sw.WriteLine(HeaderString)
                End If

                ' Same conditions as the ones that built OutputString, so a row is written only
                ' when one was built.
                If GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx >= 0 Then

                    sw.WriteLine(OutputString)

                ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEX.Idx >= 0 AndAlso GARVIDEX.OffsetOfDUTIdx = -1 Then

                    sw.WriteLine(OutputString)

                End If

            Catch ex As Exception

                ' Failures are logged with code -9037 and the row text, which is empty if the
                ' failure came before the row was built. The exception is not rethrown, so the
                ' caller never sees it.
                TestForm.TestInfo.LogApplicationError.AddErrorEntry("WriteAVTCMDMessages", -9037, "Error : Message {0}", ExceptionToString(ex) & " : Line: " & OutputString)

            End Try

            ' Reached on success and after a caught exception alike, because the Catch does not
            ' rethrow. Closing sw flushes its buffered text into fs, and fs is closed on its own
            ' as well for the case where the writer was never created.
            If Not IsNothing(sw) Then
                sw.Close()
            End If
            If Not IsNothing(fs) Then
                fs.Close()
            End If

        End Sub

    End Class

End Class
