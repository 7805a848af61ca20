' Provides lookups and updates over the per-DUT two-dimensional arrays of CAN and LIN signals,
' commands and messages held in DBConfigurationStruct, each indexed as (DUT, row) with the
' matching 1DimLen field giving the number of rows. The lookup functions scan rows in order and
' return the first matching row index, or -1 when nothing matches or the array is Nothing. The
' header builders read only DUT row 0 and join the names of logged signals with commas, and the
' paired counters count those same rows. Updating a message to transmit takes two steps in order.
' First, a pass encodes every signal of the message into Msg.Xmit.DataBytes through
' TesterCommonFunctions.EncodeByBit. Then the DataBytes pass sets DataBytesLength from that
' buffer, calls FixCOMMsgPaddingAndHeaderInfo and sets GARVIDEX.ContentUpdated.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class ClassGARVIDEX
    Partial Public Class ClassCOMHandler

#Region "Public Structures/Variables"

        Partial Public Structure DBConfigurationStruct

            ''' <summary>
            ''' Walks every row of DUT 0 and appends SignalName for each row whose Log flag is True,
            ''' in array order. The first name is assigned alone, so there is never a leading comma.
            ''' For example, rows A (logged), B (not logged) and C (logged) give "A,C". Returns an
            ''' empty string when CANSignalsArray is Nothing or no row is logged.
            ''' </summary>
            Public Function GetHeaderForCANSignalsLogged() As String
                Dim _Str As String

                _Str = ""
                If Not IsNothing(CANSignalsArray) Then
                    For i As Integer = 0 To CANSignalsArray1DimLen - 1
                        If CANSignalsArray(0, i).Signals.Log = True Then
                            If _Str.Length = 0 Then
                                _Str = CANSignalsArray(0, i).Signals.SignalName
                            Else
                                _Str = _Str & "," & CANSignalsArray(0, i).Signals.SignalName
                            End If
                        End If
                    Next
                End If

                Return _Str
            End Function

            ''' <summary>
            ''' Counts exactly the rows that GetHeaderForCANSignalsLogged joins, so a non-empty
            ''' header has this many comma-separated names. Returns 0 when CANSignalsArray is
            ''' Nothing.
            ''' </summary>
            Public Function GetNumberOfHeadersForCANSignalsLogged() As Integer
                Dim _Cnt As Integer

                _Cnt = 0
                If Not IsNothing(CANSignalsArray) Then
                    For i As Integer = 0 To CANSignalsArray1DimLen - 1
                        If CANSignalsArray(0, i).Signals.Log = True Then
                            _Cnt = _Cnt + 1
                        End If
                    Next
                End If

                Return _Cnt
            End Function

            ''' <summary>
            ''' LIN counterpart of GetHeaderForCANSignalsLogged over LINSignalsArray row 0, with the
            ''' same ordering, separator and empty-string result.
            ''' </summary>
            Public Function GetHeaderForLINSignalsLogged() As String
                Dim _Str As String

                _Str = ""
                If Not IsNothing(LINSignalsArray) Then
                    For i As Integer = 0 To LINSignalsArray1DimLen - 1
                        If LINSignalsArray(0, i).Signals.Log = True Then
                            If _Str.Length = 0 Then
                                _Str = LINSignalsArray(0, i).Signals.SignalName
                            Else
                                _Str = _Str & "," & LINSignalsArray(0, i).Signals.SignalName
                            End If
                        End If
                    Next
                End If

                Return _Str
            End Function

            ''' <summary>
            ''' Counts the LIN rows joined by GetHeaderForLINSignalsLogged, using the same Log test
            ''' on DUT 0. Returns 0 when LINSignalsArray is Nothing.
            ''' </summary>
            Public Function GetNumberOfHeadersForLINSignalsLogged() As Integer
                Dim _Cnt As Integer

                _Cnt = 0
                If Not IsNothing(LINSignalsArray) Then
                    For i As Integer = 0 To LINSignalsArray1DimLen - 1
                        If LINSignalsArray(0, i).Signals.Log = True Then
                            _Cnt = _Cnt + 1
                        End If
                    Next
                End If

                Return _Cnt
            End Function

            ''' <summary>
            ''' Returns the first row of CANMsgSignalsArray for DUTIdx whose port and CAN ID match.
            ''' Which stored ID is compared depends on the row's XmitByPC_CTL value. Rows whose
            ''' XmitByPC_CTL is neither TransmitOptionNoXmit nor TransmitOptionXmit can never match.
            ''' Port names are compared trimmed and uppercased on both sides. Returns -1 when no row
            ''' matches or the array is Nothing.
            ''' </summary>
            Public Function FindCANMsgSignalsArrayIdxByID(ByVal DUTIdx As Integer, ByVal GARVIDEXPortName As String, ByVal Id As UInt32, ByVal Id29Bit As Boolean, ByVal UseMsgName As String) As Integer
                Dim _Idx As Integer

                _Idx = -1
                If Not IsNothing(CANMsgSignalsArray) Then
                    For i As Integer = 0 To CANMsgSignalsArray1DimLen - 1
                        ' For TransmitOptionNoXmit rows the ID and the 29-bit flag come from
                        ' Msg.Xmit. An empty UseMsgName disables the name test, so the first row
                        ' with a matching port and ID wins. Otherwise the trimmed, uppercased
                        ' UseMsgName must equal the stored MessageName uppercased, and the stored
                        ' name is not trimmed.
                        If CANMsgSignalsArray(DUTIdx, i).Msg.Signals.XmitByPC_CTL = ECUTestTxOptions.TransmitOptionNoXmit Then
                            If GARVIDEXPortName.Trim.ToUpper = CANMsgSignalsArray(DUTIdx, i).Msg.GARVIDEX.Port.Name.Trim.ToUpper AndAlso _
                                        Id = CANMsgSignalsArray(DUTIdx, i).Msg.Xmit.Id AndAlso _
                                        Id29Bit = CANMsgSignalsArray(DUTIdx, i).Msg.Xmit.Id29bit AndAlso _
                                        (UseMsgName.Length = 0 OrElse UseMsgName.Trim.ToUpper = CANMsgSignalsArray(DUTIdx, i).Msg.MessageName.ToUpper) Then
                                _Idx = i
                                Exit For
                            End If
                        ElseIf CANMsgSignalsArray(DUTIdx, i).Msg.Signals.XmitByPC_CTL = ECUTestTxOptions.TransmitOptionXmit Then
                            If GARVIDEXPortName.Trim.ToUpper = CANMsgSignalsArray(DUTIdx, i).Msg.GARVIDEX.Port.Name.Trim.ToUpper AndAlso _
                                        Id = CANMsgSignalsArray(DUTIdx, i).Msg.Rcv.Expected.Id AndAlso _
                                        Id29Bit = CANMsgSignalsArray(DUTIdx, i).Msg.Rcv.Expected.Id29Bit Then
                                _Idx = i
                                Exit For
                            End If
                        End If
                    Next
                End If

                Return _Idx
            End Function

            ''' <summary>
            ''' Scans every row for DUTIdx and keeps the highest index whose SignalsArrayIdx is 0 or
            ''' more, so unused rows in between do not stop the scan. For example, SignalsArrayIdx
            ''' values 0, -1, 3, -1 give 2. Returns -1 when no row qualifies or the array is
            ''' Nothing.
            ''' </summary>
            Public Function FindLastCANMsgSignalsArrayIdx(ByVal DUTIdx As Integer) As Integer
                Dim _LastIdx As Integer

                _LastIdx = -1
                If Not IsNothing(CANMsgSignalsArray) Then
                    For i As Integer = 0 To CANMsgSignalsArray1DimLen - 1
                        If CANMsgSignalsArray(DUTIdx, i).Msg.Signals.SignalsArrayIdx >= 0 Then
                            _LastIdx = i
                        End If
                    Next
                End If

                Return _LastIdx
            End Function

            ''' <summary>
            ''' Searches DUTs 0 to NoOfDUTs-1 instead of one fixed DUT. The passed DUTIdx value is
            ''' not used for the search. DUTIdx is ByRef and is overwritten with the DUT where the
            ''' match was found, and it is left unchanged when -1 is returned. A GARVIDEXPortName of
            ''' Nothing returns -1 without searching. Per-row matching follows the same XmitByPC_CTL
            ''' rules as FindCANMsgSignalsArrayIdxByID.
            ''' </summary>
            Public Function FindExtra_CANMsgSignalsArrayIdxByID(ByRef DUTIdx As Integer, ByVal GARVIDEXPortName As String, ByVal Id As UInt32, ByVal Id29Bit As Boolean, ByVal UseMsgName As String) As Integer
                Dim _Idx As Integer

                _Idx = -1
                If Not IsNothing(Extra_CANMsgSignalsArray) AndAlso Not IsNothing(GARVIDEXPortName) Then
                    For J As Integer = 0 To TestForm.TestInfo.NoOfDUTs - 1
                        For i As Integer = 0 To Extra_CANMsgSignalsArray1DimLen - 1
                            ' Rows whose port name is Nothing are skipped, so Trim is never called
                            ' on a missing stored name.
                            If Not IsNothing(Extra_CANMsgSignalsArray(J, i).Msg.GARVIDEX.Port.Name) Then
                                If Extra_CANMsgSignalsArray(J, i).Msg.Signals.XmitByPC_CTL = ECUTestTxOptions.TransmitOptionNoXmit Then
                                    If GARVIDEXPortName.Trim.ToUpper = Extra_CANMsgSignalsArray(J, i).Msg.GARVIDEX.Port.Name.Trim.ToUpper AndAlso _
                                                Id = Extra_CANMsgSignalsArray(J, i).Msg.Xmit.Id AndAlso _
                                                Id29Bit = Extra_CANMsgSignalsArray(J, i).Msg.Xmit.Id29bit AndAlso _
                                                (UseMsgName.Length = 0 OrElse UseMsgName.Trim.ToUpper = Extra_CANMsgSignalsArray(J, i).Msg.MessageName.ToUpper) Then
                                        _Idx = i
                                        Exit For
                                    End If
                                ElseIf Extra_CANMsgSignalsArray(J, i).Msg.Signals.XmitByPC_CTL = ECUTestTxOptions.TransmitOptionXmit Then
                                    If GARVIDEXPortName.Trim.ToUpper = Extra_CANMsgSignalsArray(J, i).Msg.GARVIDEX.Port.Name.Trim.ToUpper AndAlso _
                                                Id = Extra_CANMsgSignalsArray(J, i).Msg.Rcv.Expected.Id AndAlso _
                                                Id29Bit = Extra_CANMsgSignalsArray(J, i).Msg.Rcv.Expected.Id29Bit Then
                                        _Idx = i
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        ' Exit For inside the row loop leaves only that loop. This check ends the
                        ' DUT loop at the first DUT with a match and reports that DUT through the
                        ' ByRef DUTIdx.
                        If _Idx <> -1 Then
                            DUTIdx = J
                            Exit For
                        End If
                    Next
                End If

                Return _Idx
            End Function

            ''' <summary>
            ''' Extra counterpart of FindLastCANMsgSignalsArrayIdx. It returns the highest row for
            ''' DUTIdx with SignalsArrayIdx of 0 or more, or -1.
            ''' </summary>
            Public Function FindLastExtra_CANMsgSignalsArrayIdx(ByVal DUTIdx As Integer) As Integer
                Dim _LastIdx As Integer

                _LastIdx = -1
                If Not IsNothing(Extra_CANMsgSignalsArray) Then
                    For i As Integer = 0 To Extra_CANMsgSignalsArray1DimLen - 1
                        If Extra_CANMsgSignalsArray(DUTIdx, i).Msg.Signals.SignalsArrayIdx >= 0 Then
                            _LastIdx = i
                        End If
                    Next
                End If

                Return _LastIdx
            End Function

            ''' <summary>
            ''' Returns the first row whose message name and signal name match, and also the port
            ''' when at least one GARVIDEX is configured. Caller strings are trimmed and uppercased,
            ''' while stored names are only uppercased before comparing. Returns -1 when nothing
            ''' matches or CANSignalsArray is Nothing.
            ''' </summary>
            Public Function FindCANSignalArrayIdxByPortNameMessageNameAndSignalName(ByVal DUTIdx As Integer, ByVal GARVIDEXPortName As String, ByVal CANMessageName As String, ByVal CANSignalName As String) As Integer
                Dim _Idx As Integer

                _Idx = -1
                If Not IsNothing(CANSignalsArray) Then
                    For i As Integer = 0 To CANSignalsArray1DimLen - 1
                        ' When no GARVIDEX is configured, the port name is ignored and row 0 is
                        ' searched whatever DUTIdx is.
                        If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 Then
                            If CANMessageName.Trim.ToUpper = CANSignalsArray(0, i).Signals.MessageName.ToUpper AndAlso _
                                        CANSignalName.Trim.ToUpper = CANSignalsArray(0, i).Signals.SignalName.ToUpper Then
                                _Idx = i
                                Exit For
                            End If
                        Else
                            ' Only in this branch are the port and the DUTIdx row used, and all
                            ' three names must match for the row to be taken.
                            If GARVIDEXPortName.Trim.ToUpper = CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name.ToUpper AndAlso _
                                        CANMessageName.Trim.ToUpper = CANSignalsArray(DUTIdx, i).Signals.MessageName.ToUpper AndAlso _
                                        CANSignalName.Trim.ToUpper = CANSignalsArray(DUTIdx, i).Signals.SignalName.ToUpper Then
                                _Idx = i
                                Exit For
                            End If
                        End If
                    Next
                End If

                Return _Idx
            End Function

            ''' <summary>
            ''' Unlike the plain CAN lookup, the port name is always compared here, including when
            ''' GARVIDEXCnt is 0.
            ''' </summary>
            Public Function FindExtra_CANSignalArrayIdxByPortNameMessageNameAndSignalName(ByVal DUTIdx As Integer, ByVal GARVIDEXPortName As String, ByVal CANMessageName As String, ByVal CANSignalName As String) As Integer
                Dim _Idx As Integer

                _Idx = -1
                If Not IsNothing(Extra_CANSignalsArray) Then
                    For i As Integer = 0 To Extra_CANSignalsArray1DimLen - 1
                        ' A match requires port, message name and signal name together. The first
                        ' such row in DUTIdx is returned, or -1 when none matches or the array is
                        ' Nothing.
                        If GARVIDEXPortName.Trim.ToUpper = Extra_CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name.ToUpper AndAlso _
                                    CANMessageName.Trim.ToUpper = Extra_CANSignalsArray(DUTIdx, i).Signals.MessageName.ToUpper AndAlso _
                                    CANSignalName.Trim.ToUpper = Extra_CANSignalsArray(DUTIdx, i).Signals.SignalName.ToUpper Then
                            _Idx = i
                            Exit For
                        End If
                    Next
                End If

                Return _Idx
            End Function

            ''' <summary>
            ''' Returns the first command row in DUTIdx whose port, message name and command name
            ''' all match, comparing trimmed, uppercased caller strings against uppercased stored
            ''' names. Returns -1 when none matches or CANCommandsArray is Nothing.
            ''' </summary>
            Public Function FindCANCommandArrayIdxByPortNameMessageNameAndCommandName(ByVal DUTIdx As Integer, ByVal PortName As String, ByVal CANMessageName As String, ByVal CANCommandName As String) As Integer
                Dim _Idx As Integer

                _Idx = -1
                If Not IsNothing(CANCommandsArray) Then
                    For i As Integer = 0 To CANCommandsArray1DimLen - 1
                        If PortName.Trim.ToUpper = CANCommandsArray(DUTIdx, i).Commands.GARVIDEX.Port.Name.ToUpper AndAlso _
                                    CANMessageName.Trim.ToUpper = CANCommandsArray(DUTIdx, i).Commands.MessageName.ToUpper AndAlso _
                                    CANCommandName.Trim.ToUpper = CANCommandsArray(DUTIdx, i).Commands.CommandName.ToUpper Then
                            _Idx = i
                            Exit For
                        End If
                    Next
                End If

                Return _Idx
            End Function

            ''' <summary>
            ''' Extra counterpart of the command lookup over Extra_CANCommandsArray, with the same
            ''' three-name rule and -1 result.
            ''' </summary>
            Public Function FindExtra_CANCommandArrayIdxByPortNameMessageNameAndCommandName(ByVal DUTIdx As Integer, ByVal PortName As String, ByVal Extra_CANMessageName As String, ByVal Extra_CANCommandName As String) As Integer
                Dim _Idx As Integer

                _Idx = -1
                If Not IsNothing(Extra_CANCommandsArray) Then
                    For i As Integer = 0 To Extra_CANCommandsArray1DimLen - 1
                        If PortName.Trim.ToUpper = Extra_CANCommandsArray(DUTIdx, i).Commands.GARVIDEX.Port.Name.ToUpper AndAlso _
                                    Extra_CANMessageName.Trim.ToUpper = Extra_CANCommandsArray(DUTIdx, i).Commands.MessageName.ToUpper AndAlso _
                                    Extra_CANCommandName.Trim.ToUpper = Extra_CANCommandsArray(DUTIdx, i).Commands.CommandName.ToUpper Then
                            _Idx = i
                            Exit For
                        End If
                    Next
                End If

                Return _Idx
            End Function

            '' Reset the RcvActualValueReadFlg of CANCommandsArray.
            Public Sub ResetCANCommandsArray_RcvActualValueReadFlg(ByVal DUTIdx As Integer, ByVal PortName As String, ByVal MessageName As String)
                ' An empty PortName matches every port and an empty MessageName matches every
                ' message, so ("", "") clears every command row of the DUT. For example, PortName
                ' "" with MessageName "M1" clears only rows of M1, on any port. Clearing sets Read
                ' to False and resets the receive error type to None.
                If Not IsNothing(CANCommandsArray) Then
                    For i As Integer = 0 To CANCommandsArray1DimLen - 1
                        If PortName.Length = 0 OrElse CANCommandsArray(DUTIdx, i).Commands.GARVIDEX.Port.Name.ToUpper.Trim = PortName.Trim.ToUpper Then
                            If MessageName.Length = 0 Then
                                CANCommandsArray(DUTIdx, i).Commands.Read = False
                                CANCommandsArray(DUTIdx, i).Commands.Rcv.Value._Error.Type = ValueStruct.ErrorTypes.None
                            ElseIf MessageName.Length > 0 AndAlso MessageName.Trim.ToUpper = CANCommandsArray(DUTIdx, i).Commands.MessageName.ToUpper Then
                                CANCommandsArray(DUTIdx, i).Commands.Read = False
                                CANCommandsArray(DUTIdx, i).Commands.Rcv.Value._Error.Type = ValueStruct.ErrorTypes.None
                            End If
                        End If
                    Next
                End If
            End Sub

            '' Reset the RcvActualValueReadFlg of CANSignalsArray.
            Public Sub ResetCANSignalsArray_ActualValueReadFlg(ByVal DUTIdx As Integer, ByVal PortName As String, ByVal SignalName As String)
                If Not IsNothing(CANSignalsArray) Then
                    For i As Integer = 0 To CANSignalsArray1DimLen - 1
                        ' Unlike the command reset, the port is always compared, so an empty
                        ' PortName matches only rows whose trimmed port name is also empty. An
                        ' empty SignalName clears Read and Updated on every signal of that port.
                        ' Otherwise only rows with that signal name are cleared.
                        If CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name.Trim.ToUpper = PortName.Trim.ToUpper Then
                            If SignalName.Length = 0 Then
                                CANSignalsArray(DUTIdx, i).Signals.Read = False
                                CANSignalsArray(DUTIdx, i).Signals.Updated = False
                            ElseIf SignalName.Length > 0 AndAlso SignalName.Trim.ToUpper = CANSignalsArray(DUTIdx, i).Signals.SignalName.ToUpper Then
                                CANSignalsArray(DUTIdx, i).Signals.Read = False
                                CANSignalsArray(DUTIdx, i).Signals.Updated = False
                            End If
                        End If
                    Next
                End If
            End Sub

            '' Reset the RcvActualValueReadFlg of Extra_CANCommandsArray.
            Public Sub ResetExtra_CANCommandsArray_RcvActualValueReadFlg(ByVal DUTIdx As Integer)
                ' Clears Read and Updated on every command row of the DUT, with no port or message
                ' filter. Unlike ResetCANCommandsArray_RcvActualValueReadFlg, it leaves the
                ' receive error type unchanged.
                If Not IsNothing(Extra_CANCommandsArray) Then
                    For i As Integer = 0 To Extra_CANCommandsArray1DimLen - 1
                        Extra_CANCommandsArray(DUTIdx, i).Commands.Read = False
                        Extra_CANCommandsArray(DUTIdx, i).Commands.Updated = False
                    Next
                End If
            End Sub

            '' Update information within the cres. CANMsgSignalsArray using CANSignalsArray (only for the Signals Value Portion)
            Public Sub UpdateCANMsgSignalsArrayUsingCANSignalsArray(ByVal DUTIdx As Integer, ByVal CANSignalsArrayIdx As Integer)
                ' Identifies this routine in entries written to the application error log.
                Dim _ProcName As String = "UpdateCANMsgSignalsArrayUsingCANSignalsArray"

                ' The chosen signal's ID, 29-bit flag and port identify its message. The message
                ' row is then found by FindCANMsgSignalsArrayIdxByID, which also passes the
                ' signal's message name, so that name must match for TransmitOptionNoXmit rows.
                If Not IsNothing(CANSignalsArray) AndAlso CANSignalsArrayIdx >= 0 AndAlso CANSignalsArrayIdx < CANSignalsArray.Length Then
                    Dim ID As UInt32 = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.Id
                    Dim ID29Bit As Boolean = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.Id29Bit
                    Dim GARVIDEXPortName As String = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.GARVIDEX.Port.Name
                    Dim CANMsgSignalsArrayIdx As Integer = FindCANMsgSignalsArrayIdxByID(DUTIdx, GARVIDEXPortName, ID, ID29Bit, CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.MessageName)
                    Dim _ByteEncodeStatus As TesterCommonFunctions.EncodeByStatus = New TesterCommonFunctions.EncodeByStatus()
                    ' Clearing DataBytes means no bytes from an earlier encode are passed into the
                    ' first EncodeByBit call of the loop below.
                    CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.DataBytes = Nothing '' Just in case
                    '' Add CAN specific code to update the CANMsgSignalsArray
                    Dim _FDSpecific_Taken As Boolean = False
                    ' One Params value is set up here and passed to every EncodeByBit call for
                    ' this message, instead of being re-created for each signal.
                    Dim Params As New EncodeDecodeParametersStruct()
                    Params.ByteIdx = -1
                    Params.StartBit = -1
                    Params.startByteCnt = -1
                    Params.EncodeDecodeByType = 0
                    Params.LastByteIdx = -1
                    ' Re-encodes every signal that shares the ID, 29-bit flag and port, not only
                    ' the one at CANSignalsArrayIdx. Changing one signal therefore rebuilds the
                    ' message bytes from the Value.Actual of all its signals. The port is compared
                    ' exactly and case-sensitively here, and the message name is not compared.
                    For i As Integer = 0 To CANSignalsArray1DimLen - 1
                        If ID = CANSignalsArray(DUTIdx, i).Signals.Id AndAlso ID29Bit = CANSignalsArray(DUTIdx, i).Signals.Id29Bit AndAlso _
                                    GARVIDEXPortName = CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name Then
                            ' The _423 EDL and BRS flags are taken from the first matching signal
                            ' only and copied to both Xmit and GARVIDEX of the message. Later
                            ' signals of the same message do not change them.
                            If _FDSpecific_Taken = False Then
                                CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit._423.EDL = CANSignalsArray(DUTIdx, i).Signals._423.EDL
                                CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit._423.BRS = CANSignalsArray(DUTIdx, i).Signals._423.BRS
                                CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX._423.EDL = CANSignalsArray(DUTIdx, i).Signals._423.EDL
                                CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX._423.BRS = CANSignalsArray(DUTIdx, i).Signals._423.BRS
                                _FDSpecific_Taken = True
                            End If
                            _ByteEncodeStatus = TesterCommonFunctions.EncodeByBit(New TesterCommonFunctions.EncodeByBitValuesStruct() With {.DLC = CANSignalsArray(DUTIdx, i).Signals.DLC, .StartBit = CANSignalsArray(DUTIdx, i).Signals.StartBit, .Length = CANSignalsArray(DUTIdx, i).Signals.Length, .ByteOrder = CANSignalsArray(DUTIdx, i).Signals.ByteOrder, .Factor = CANSignalsArray(DUTIdx, i).Signals.Factor, .Offset = CANSignalsArray(DUTIdx, i).Signals.Offset, .Min = CANSignalsArray(DUTIdx, i).Signals.Min, .Max = CANSignalsArray(DUTIdx, i).Signals.Max, .ValueDescriptions = CANSignalsArray(DUTIdx, i).Signals.ValueDescriptions, .SetValue = CANSignalsArray(DUTIdx, i).Signals.Value.Actual, .ValueType = CANSignalsArray(DUTIdx, i).Signals.ValueType}, Params, CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.DataBytes, CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.DataEncoded, CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.DataEncodedLength)
                            ' A failed encode is logged with the DUT and row, and the loop carries
                            ' on with the remaining signals of the message.
                            If _ByteEncodeStatus._Error.Status = True Then
                                TestForm.TestInfo.LogApplicationError.AddErrorEntry(_ProcName, -9015, "Error : Message {0}", _ByteEncodeStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString & " Row: " & i.ToString)
                            End If
                            ' TX_DL is overwritten after each signal, so its final value is the
                            ' DataEncodedLength left by the last signal encoded.
                            CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.TX_DL = CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.DataEncodedLength
                        End If
                    Next
                End If
            End Sub

            '' Update information within the cres. Extra_CANMsgSignalsArray using Extra_CANSignalsArray (only for the Signals Value Portion)
            Public Sub UpdateExtra_CANMsgSignalsArrayUsingExtra_CANSignalsArray(ByVal DUTIdx As Integer, ByVal Extra_CANSignalsArrayIdx As Integer)
                Dim _ProcName As String = "UpdateExtra_CANMsgSignalsArrayUsingExtra_CANSignalsArray"

                If Not IsNothing(Extra_CANSignalsArray) AndAlso Extra_CANSignalsArrayIdx >= 0 AndAlso Extra_CANSignalsArrayIdx < Extra_CANSignalsArray.Length Then
                    Dim ID As UInt32 = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Id
                    Dim ID29Bit As Boolean = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.Id29Bit
                    Dim GARVIDEXPortName As String = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.GARVIDEX.Port.Name
                    ' Unlike the plain CAN version, the message row is taken directly from the
                    ' signal's stored MsgSignalsArrayIdx instead of being searched by ID.
                    Dim Extra_CANMsgSignalsArrayIdx As Integer = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.MsgSignalsArrayIdx
                    Dim Extra_CANMessageName As String = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.MessageName
                    Dim _ByteEncodeStatus As TesterCommonFunctions.EncodeByStatus = New TesterCommonFunctions.EncodeByStatus()
                    Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit.DataBytes = Nothing '' Just in case
                    '' Add CAN specific code to update the Extra_CANMsgSignalsArray
                    Dim _FDSpecific_Taken As Boolean = False
                    Dim Params As New EncodeDecodeParametersStruct()
                    Params.ByteIdx = -1
                    Params.StartBit = -1
                    Params.startByteCnt = -1
                    Params.EncodeDecodeByType = 0
                    Params.LastByteIdx = -1
                    ' Signals are matched on ID, 29-bit flag, port and message name, all compared
                    ' exactly and case-sensitively.
                    For i As Integer = 0 To Extra_CANSignalsArray1DimLen - 1
                        If ID = Extra_CANSignalsArray(DUTIdx, i).Signals.Id AndAlso ID29Bit = Extra_CANSignalsArray(DUTIdx, i).Signals.Id29Bit AndAlso _
                                    GARVIDEXPortName = Extra_CANSignalsArray(DUTIdx, i).Signals.GARVIDEX.Port.Name AndAlso _
                                    Extra_CANMessageName = Extra_CANSignalsArray(DUTIdx, i).Signals.MessageName Then

                            ' Only the Xmit EDL and BRS flags are set here. The GARVIDEX copies and
                            ' TX_DL are left unchanged, unlike the plain CAN version.
                            If _FDSpecific_Taken = False Then
                                Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit._423.EDL = Extra_CANSignalsArray(DUTIdx, i).Signals._423.EDL
                                Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit._423.BRS = Extra_CANSignalsArray(DUTIdx, i).Signals._423.BRS
                                _FDSpecific_Taken = True
                            End If
                            _ByteEncodeStatus = TesterCommonFunctions.EncodeByBit(New TesterCommonFunctions.EncodeByBitValuesStruct() With {.DLC = Extra_CANSignalsArray(DUTIdx, i).Signals.DLC, .StartBit = Extra_CANSignalsArray(DUTIdx, i).Signals.StartBit, .Length = Extra_CANSignalsArray(DUTIdx, i).Signals.Length, .ByteOrder = Extra_CANSignalsArray(DUTIdx, i).Signals.ByteOrder, .Factor = Extra_CANSignalsArray(DUTIdx, i).Signals.Factor, .Offset = Extra_CANSignalsArray(DUTIdx, i).Signals.Offset, .Min = Extra_CANSignalsArray(DUTIdx, i).Signals.Min, .Max = Extra_CANSignalsArray(DUTIdx, i).Signals.Max, .ValueDescriptions = Extra_CANSignalsArray(DUTIdx, i).Signals.ValueDescriptions, .SetValue = Extra_CANSignalsArray(DUTIdx, i).Signals.Value.Actual, .ValueType = Extra_CANSignalsArray(DUTIdx, i).Signals.ValueType}, Params, Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit.DataBytes, Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit.DataEncoded, Extra_CANMsgSignalsArray(DUTIdx, Extra_CANMsgSignalsArrayIdx).Msg.Xmit.DataEncodedLength)
                            ' An encode error is logged with the DUT and row, and the remaining
                            ' signals are still encoded.
                            If _ByteEncodeStatus._Error.Status = True Then
                                TestForm.TestInfo.LogApplicationError.AddErrorEntry(_ProcName, -9015, "Error : Message {0}", _ByteEncodeStatus._Error.Details & " DUTIdx: " & DUTIdx.ToString & " Row: " & i.ToString)
                            End If
                        End If
                    Next
                End If
            End Sub

            '' Update information within the cres CANMsgSignalsArray using CANMsgSignalsArray(Specifically DataBytes)
            Public Sub UpdateCANMsgSignalsArrayUsingCANSignalsArrayDataBytes(ByVal DUTIdx As Integer, ByVal CANSignalsArrayIdx As Integer, ByVal MsgType As RcvAndXmitMsgTypes)
                ' The message row comes from the signal's MsgSignalsArrayIdx. A negative index
                ' means no message is linked, and nothing is changed.
                If Not IsNothing(CANMsgSignalsArray) AndAlso CANSignalsArrayIdx >= 0 AndAlso CANSignalsArrayIdx < CANSignalsArray.Length Then
                    Dim CANMsgSignalsArrayIdx As Integer = CANSignalsArray(DUTIdx, CANSignalsArrayIdx).Signals.MsgSignalsArrayIdx
                    If CANMsgSignalsArrayIdx >= 0 Then
                        ' DataBytesLength is set from the encoded buffer before
                        ' FixCOMMsgPaddingAndHeaderInfo receives the message. Because
                        ' Xmit.DataBytes.Length is read here, the encode pass
                        ' UpdateCANMsgSignalsArrayUsingCANSignalsArray must have filled DataBytes
                        ' first.
                        CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.DataBytesLength = CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.Xmit.DataBytes.Length
                        FixCOMMsgPaddingAndHeaderInfo(CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg, MsgType)
                        ' ContentUpdated is set only after padding and header information have
                        ' been fixed, which marks the whole message as changed.
                        CANMsgSignalsArray(DUTIdx, CANMsgSignalsArrayIdx).Msg.GARVIDEX.ContentUpdated = True
                    End If
                End If
            End Sub

            '' Update information within the cres Extra_CANMsgSignalsArray using Extra_CANMsgSignalsArray(Specifically DataBytes)
            Public Sub UpdateExtra_CANMsgSignalsArrayUsingExtra_CANSignalsArrayDataBytes(ByVal DUTIdx As Integer, ByVal Extra_CANSignalsArrayIdx As Integer, ByVal MsgType As RcvAndXmitMsgTypes)
                If Not IsNothing(Extra_CANMsgSignalsArray) AndAlso Extra_CANSignalsArrayIdx >= 0 AndAlso Extra_CANSignalsArrayIdx < Extra_CANSignalsArray.Length Then
                    Dim _Extra_CANMsgSignalsArrayIdx As Integer = Extra_CANSignalsArray(DUTIdx, Extra_CANSignalsArrayIdx).Signals.MsgSignalsArrayIdx
                    ' The Extra version skips the whole step when DataBytes is Nothing, so
                    ' DataBytesLength, padding and ContentUpdated stay unchanged in that case.
                    If _Extra_CANMsgSignalsArrayIdx >= 0 AndAlso Not IsNothing(Extra_CANMsgSignalsArray(DUTIdx, _Extra_CANMsgSignalsArrayIdx).Msg.Xmit.DataBytes) Then
                        Extra_CANMsgSignalsArray(DUTIdx, _Extra_CANMsgSignalsArrayIdx).Msg.Xmit.DataBytesLength = Extra_CANMsgSignalsArray(DUTIdx, _Extra_CANMsgSignalsArrayIdx).Msg.Xmit.DataBytes.Length
                        FixCOMMsgPaddingAndHeaderInfo(Extra_CANMsgSignalsArray(DUTIdx, _Extra_CANMsgSignalsArrayIdx).Msg, MsgType)
                        Extra_CANMsgSignalsArray(DUTIdx, _Extra_CANMsgSignalsArrayIdx).Msg.GARVIDEX.ContentUpdated = True
                    End If
                End If
            End Sub

        End Structure

#End Region

    End Class
End Class
