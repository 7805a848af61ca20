' Loads the COM handler's settings from COMDBConfiguration.ini in the executable's folder. The
' settings cover timing values, default texts for CAN and LIN signals and commands, queue sizes,
' flow-control timing and CAN defaults. Every setting first gets a default. Then each 'key =
' value' line of the file is matched, case-insensitively, against two independent If chains that
' parse the value and apply range checks. After reading, two integer timeouts are derived from the
' final values whether or not the file was read. The Boolean result reports whether the file was
' found and read to its end.
Option Strict Off
Option Explicit On

Imports FarPoint.CalcEngine
Imports FarPoint.Win.Spread.Model

Imports System.Drawing.Printing
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports System.Collections.Concurrent
Imports System.Runtime.InteropServices

Partial Public Class ClassGARVIDEX

#Region "------------------------------------ SUB ClassCOMHandler -------------------------------------------------------------------------------------------------------------------------------------------------------------"
    '-----------------------------------------------------------------------------------------------------------------------------------------------
    '----------------------------------------------------- SUB ClassCOMHandler -----------------------------------------------------------------------------
    '--- PURPOSE:
    '------------------------------------------------------------------------------------------------------------------------------------------------
    Partial Public Class ClassCOMHandler

#Region "--------------------------- DB Structures ---------------------------------------------------------------------------------------------------------------------------------------------------------"
        '#######################################################################
        '------------------------------------ DBConfigurationStruct ------------------------------------
        '#######################################################################
        '--- PURPOSE: contains info broken down individually for ease of loading and access in code
        '--- PARAMETERS:
        '--- RETURN: 
        '#######################################################################
        Partial Public Structure DBConfigurationStruct
            'Added2021Feb18Begin -----------------------------------------------------------------------------------------------------------------------------------------------------------
            'Added2021Feb18End -------------------------------------------------------------------------------------------------------------------------------------------------------------

            '#######################################################################
            '------------------------------------ LoadDBConfiguraton ------------------------------------
            '#######################################################################
            '--- PURPOSE: Loads misc data type info from COMDBConfiguration.ini
            '--- PARAMETERS:
            ' RETURN: 
            '#######################################################################
            Public Function LoadDBConfiguraton() As Boolean
                ' The reader and stream start as Nothing so the cleanup after the Try can tell
                ' whether each was ever opened.
                Dim oReadFileStream As System.IO.Stream = Nothing
                Dim oReader As System.IO.TextReader = Nothing
                Dim strBuf As String = Nothing
                Dim strSplit() As String
                ' Stays False unless the file exists and every line is read without an exception;
                ' the defaults below are applied either way.
                Dim blnOK As Boolean = False    'return status
                Dim strFile As String = ""

                ' The empty Catch swallows any exception while opening, reading or parsing. Keys
                ' handled before the failure keep their parsed values, and all later keys keep the
                ' defaults set here.
                Try
                    'default values
                    ReaderSubTime = 0.1
                    ' Defaults are assigned before the file is opened, so any key missing from the
                    ' file, or the whole file when absent, leaves these values in place. Several
                    ' range checks below fall back to these same numbers.
                    NetworkReadTime = 0.5
                    NetworkWriteTime = 0.5
                    ReadThreadTimeout = 0.001
                    ReadThreadFactor = 100     '0.100 sec
                    WriteThreadTimeout = 0.001
                    WriteThreadFactor = 25     '0.025 sec
                    GARVIDEXResetTime = 0.02
                    ThreadTerminationWaitTime = 1.0
                    CANCommandXmitTime = 0.01
                    CANSignalSetDefaultText = "Value"
                    CANSignalLimitDefaultText = "Value"
                    CANSignalsDefaultIsCANFD = False
                    CANSignalsDefaultIsHighSpeed = False
                    CANCommandSetDefaultText = "Value"
                    CANCommandLimitDefaultText = "Value"
                    CANCommandsDefaultIsCANFD = False
                    CANCommandsDefaultIsHighSpeed = False
                    Extra_CANSignalSetDefaultText = "Value"
                    Extra_CANSignalLimitDefaultText = "Value"
                    Extra_CANCommandSetDefaultText = "Value"
                    Extra_CANCommandLimitDefaultText = "Value"
                    'Added2021Feb18Begin -----------------------------------------------------------------------------------------------------------------------------------------------------------
                    CANDTCbyStatusMaskRcvId = &H545         '$rxId Read DTC Info Fault ASCII text field for DTC Information by Status Mask ($12~02~18~XX~08) (in hex).
                    ' The termination bytes are held as space-separated hex text, and a value read
                    ' from the file is uppercased before it replaces this one.
                    CANDTCbyStatusMaskTermination = "81 00 00 00 13"    '$Tester Present Subfunction = 0x00 ASCII text field for DTC Information by Status Mask($12~02~18~XX~08) (in Hex).
                    'Added2021Feb18End -------------------------------------------------------------------------------------------------------------------------------------------------------------
                    Extra_CANCommandXmitTime = 0.01
                    LINSignalSetDefaultText = "Value"
                    LINSignalLimitDefaultText = "Value"
                    LINCommandSetDefaultText = "Value"
                    LINCommandLimitDefaultText = "Value"
                    LINCommandSendMsgIdxDependancyMaxCount = 7
                    CANSignalsUseQueueMaxCount = 25
                    CANSignalsUseQueueLogAtRate = 1.0
                    CANSignalsUseQueueLogTimeStamp = False
                    RcvCANCommandsUseQueueMaxCount = 50
                    RcvExpectedIdFlowControlTimeout = 0.5
                    RcvExpectedIdFlowControlTimeBetweenPackets = -1.0  'if < 0 then use the frame's time between packets value
                    XmitFlowControlDelayTime = 0.02
                    XmitSentAllowedTime = 0.25
                    ConnectForceCntMaxSeqCounts = 0
                    ReceiveTimeOut = 2.0
                    HasLoggedCANSignals = False
                    HasLoggedLINSignals = False

                    'open the file for reading
                    strFile = "COMDBConfiguration.ini"

                    ' The file is looked up only in Application.StartupPath. When it is missing,
                    ' reading is skipped, the defaults stay and the method returns False.
                    If System.IO.File.Exists(Application.StartupPath & "\" & strFile) Then
                        oReadFileStream = New System.IO.FileStream(Application.StartupPath & "\" & strFile, IO.FileMode.Open, IO.FileAccess.Read)
                        ' This StreamReader overload still honours a byte-order mark at the start
                        ' of the file; the given encoding is used only when none is found.
                        oReader = New System.IO.StreamReader(oReadFileStream, System.Text.Encoding.Default)

                        'read through the file
                        Do
                            ' ReadLine returns Nothing at the end of the stream. Because the Do
                            ' body runs at least once, an empty file yields one Nothing line,
                            ' which the next test skips.
                            strBuf = oReader.ReadLine
                            ' Comparing with vbNullString treats Nothing and the empty string
                            ' alike in VB, so blank lines are skipped here too.
                            If strBuf <> vbNullString Then
                                ' Lines without an equals sign, such as INI section headers, are
                                ' ignored.
                                If strBuf.Contains("=") = True Then
                                    'skip comment lines that start with a semicolon
                                    If strBuf.Substring(0, 1) <> ";" Then
                                        ' The semicolon test above looks only at the raw first
                                        ' character, before any trimming. Splitting on every '='
                                        ' keeps only the first two pieces as key and value, so
                                        ' 'Key = a=b' yields the value 'a'.
                                        strSplit = strBuf.Split(New Char() {CChar("=")})
                                        ' Trimming every piece lets the key match regardless of
                                        ' spaces around the '=', and strips leading and trailing
                                        ' spaces from the value.
                                        For i As Integer = 0 To strSplit.Length - 1
                                            strSplit(i) = strSplit(i).Trim
                                        Next

                                        'assign 
                                        If strSplit(0).ToUpper = UCase("ReaderSubTime") Then
                                            ' Keys match case-insensitively because both sides are
                                            ' uppercased, e.g. 'readersubtime = 0.2' sets 0.2. Val
                                            ' reads the leading number, always with a period as
                                            ' decimal separator, and yields 0 for non-numeric
                                            ' text. This key has no range check, so 0 or a
                                            ' negative value is stored as is.
                                            ReaderSubTime = Val(strSplit(1))
                                        ElseIf strSplit(0).ToUpper = UCase("ThreadTerminationWaitTime") Then
                                            ' ThreadTerminationWaitTime takes whatever Val32
                                            ' returns, with no fallback, unlike the timing keys
                                            ' that follow.
                                            ThreadTerminationWaitTime = Val32(strSplit(1))
                                        ElseIf strSplit(0).ToUpper = UCase("NetworkReadTime") Then
                                            NetworkReadTime = Val32(strSplit(1))
                                            ' A result of zero or less, e.g. 'NetworkReadTime =
                                            ' 0', restores the 0.5 default. The following timing
                                            ' keys through ReceiveTimeOut use the same pattern
                                            ' with their own defaults.
                                            If NetworkReadTime <= 0 Then NetworkReadTime = 0.5
                                        ElseIf strSplit(0).ToUpper = UCase("NetworkWriteTime") Then
                                            NetworkWriteTime = Val32(strSplit(1))
                                            If NetworkWriteTime <= 0 Then NetworkWriteTime = 0.5
                                        ElseIf strSplit(0).ToUpper = UCase("ReadThreadTimeout") Then
                                            ReadThreadTimeout = Val32(strSplit(1))
                                            If ReadThreadTimeout <= 0 Then ReadThreadTimeout = 0.001
                                        ElseIf strSplit(0).ToUpper = UCase("ReadThreadFactor") Then
                                            ReadThreadFactor = Val32(strSplit(1))
                                            If ReadThreadFactor <= 0 Then ReadThreadFactor = 100
                                        ElseIf strSplit(0).ToUpper = UCase("WriteThreadTimeout") Then
                                            WriteThreadTimeout = Val32(strSplit(1))
                                            If WriteThreadTimeout <= 0 Then WriteThreadTimeout = 0.001
                                        ElseIf strSplit(0).ToUpper = UCase("WriteThreadFactor") Then
                                            WriteThreadFactor = Val32(strSplit(1))
                                            If WriteThreadFactor <= 0 Then WriteThreadFactor = 25
                                        ElseIf strSplit(0).ToUpper = UCase("GARVIDEXResetTime") Then
                                            GARVIDEXResetTime = Val32(strSplit(1))
                                            If GARVIDEXResetTime <= 0 Then GARVIDEXResetTime = 0.02
                                        ElseIf strSplit(0).ToUpper = UCase("ReceiveTimeOut") Then
                                            ReceiveTimeOut = Val32(strSplit(1))
                                            If ReceiveTimeOut <= 0 Then ReceiveTimeOut = 2.0
                                        ElseIf strSplit(0).ToUpper = UCase("CANSignalSetDefaultText") Then
                                            ' Text keys store the trimmed value exactly as
                                            ' written, keeping its letter case.
                                            CANSignalSetDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("CANSignalLimitDefaultText") Then
                                            CANSignalLimitDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("CANCommandSetDefaultText") Then
                                            CANCommandSetDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("CANCommandLimitDefaultText") Then
                                            CANCommandLimitDefaultText = strSplit(1)

                                        ElseIf strSplit(0).ToUpper = UCase("Extra_CANSignalSetDefaultText") Then
                                            Extra_CANSignalSetDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("Extra_CANSignalLimitDefaultText") Then
                                            Extra_CANSignalLimitDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("Extra_CANCommandSetDefaultText") Then
                                            Extra_CANCommandSetDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("Extra_CANCommandLimitDefaultText") Then
                                            Extra_CANCommandLimitDefaultText = strSplit(1)

                                        ElseIf strSplit(0).ToUpper = UCase("CANCommandXmitTime") Then
                                            ' The transmit times use Val with no range check, so
                                            ' any parsed number, including 0 or a negative one, is
                                            ' kept.
                                            CANCommandXmitTime = Val(strSplit(1))
                                        ElseIf strSplit(0).ToUpper = UCase("Extra_CANCommandXmitTime") Then
                                            Extra_CANCommandXmitTime = Val(strSplit(1))
                                        ElseIf strSplit(0).ToUpper = UCase("LINSignalSetDefaultText") Then
                                            LINSignalSetDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("LINSignalLimitDefaultText") Then
                                            LINSignalLimitDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("LINCommandSetDefaultText") Then
                                            LINCommandSetDefaultText = strSplit(1)
                                        ElseIf strSplit(0).ToUpper = UCase("LINCommandLimitDefaultText") Then
                                            LINCommandLimitDefaultText = strSplit(1)

                                        ElseIf strSplit(0).ToUpper = UCase("LINCommandSendMsgIdxDependancyMaxCount") Then
                                            LINCommandSendMsgIdxDependancyMaxCount = Val32(strSplit(1))

                                        ElseIf strSplit(0).ToUpper = UCase("LINCommandXmitTime") Then
                                            ' LINCommandXmitTime is not given a default above, so
                                            ' without this key it keeps whatever value it held
                                            ' before the call.
                                            LINCommandXmitTime = Val(strSplit(1))

                                        ElseIf strSplit(0).ToUpper = UCase("CANDTCbyStatusMaskRcvID") Then
                                            ' Uppercasing first lets one Replace handle both '0x'
                                            ' and '0X'. After the '0X' and '&H' markers are
                                            ' removed, the rest is parsed as base 16, e.g. '0x545'
                                            ' becomes '545' and then 1349. Text that is not valid
                                            ' hex throws, which ends the whole read through the
                                            ' Catch and leaves the method returning False.
                                            CANDTCbyStatusMaskRcvId = Convert.ToUInt32(strSplit(1).ToUpper.Replace("0X", "").Replace("&H", "").Trim, 16)

                                        ElseIf strSplit(0).ToUpper = UCase("CANDTCbyStatusMaskTermination") Then
                                            ' Uppercasing normalizes the hex letters, e.g. '7f 00'
                                            ' is stored as '7F 00'.
                                            CANDTCbyStatusMaskTermination = strSplit(1).ToUpper

                                        End If

                                        'AddedDec2018Begin
                                        If strSplit(0).ToUpper = UCase("RcvCANCommandsUseQueueMaxCount") Then
                                            ' This second If chain is tested for every key line,
                                            ' independently of the first chain's outcome. Because
                                            ' the key names differ, a key matches in at most one
                                            ' of the two chains.
                                            RcvCANCommandsUseQueueMaxCount = CInt(Val32(strSplit(1)))

                                        ElseIf strSplit(0).ToUpper = UCase("CANSignalsUseQueueMaxCount") Then
                                            CANSignalsUseQueueMaxCount = CInt(Val32(strSplit(1)))
                                        ElseIf strSplit(0).ToUpper = UCase("CANSignalsUseQueueLogAtRate") Then
                                            CANSignalsUseQueueLogAtRate = Val(strSplit(1))
                                            ' Negative rates are clamped to 0.0 while 0.0 itself
                                            ' is accepted, e.g. -2 becomes 0.0.
                                            If CANSignalsUseQueueLogAtRate < 0.0 Then CANSignalsUseQueueLogAtRate = 0.0
                                        ElseIf strSplit(0).ToUpper = UCase("CANSignalsUseQueueLogTimeStamp") Then
                                            ' Only the word FALSE, in any letter case, turns the
                                            ' flag off. Every other value, including '0', 'No' or
                                            ' nothing after the '=', sets it True. The three flag
                                            ' keys below follow the same rule.
                                            If strSplit(1).ToUpper = "FALSE" Then
                                                CANSignalsUseQueueLogTimeStamp = False
                                            Else
                                                CANSignalsUseQueueLogTimeStamp = True
                                            End If

                                        ElseIf strSplit(0).ToUpper = UCase("RcvExpectedIdFlowControlTimeout") Then
                                            RcvExpectedIdFlowControlTimeout = Val(strSplit(1))
                                            ' Zero or below restores 0.5, so after a matching line
                                            ' this timeout is always positive.
                                            If RcvExpectedIdFlowControlTimeout <= 0.0 Then RcvExpectedIdFlowControlTimeout = 0.5

                                        ElseIf strSplit(0).ToUpper = UCase("RcvExpectedIdFlowControlTimeBetweenPackets") Then
                                            RcvExpectedIdFlowControlTimeBetweenPackets = Val(strSplit(1))
                                            ' Values below -1.0 are raised to -1.0, e.g. -5
                                            ' becomes -1.0, while -0.5 stays -0.5.
                                            If RcvExpectedIdFlowControlTimeBetweenPackets < -1.0 Then RcvExpectedIdFlowControlTimeBetweenPackets = -1.0  'if < 0 then use the frame's time between packets value

                                        ElseIf strSplit(0).ToUpper = UCase("XmitFlowControlDelayTime") Then
                                            XmitFlowControlDelayTime = Val(strSplit(1))
                                            ' Here a value below -1.0 falls back to the 0.02
                                            ' default instead of being clamped, and values from
                                            ' -1.0 up to 0 are stored unchanged. For example, -3
                                            ' gives 0.02 but -0.5 stays -0.5.
                                            If XmitFlowControlDelayTime < -1.0 Then XmitFlowControlDelayTime = 0.02

                                        ElseIf strSplit(0).ToUpper = UCase("XmitSentAllowedTime") Then
                                            XmitSentAllowedTime = Val(strSplit(1))
                                            ' A negative value restores 0.25, while 0 is accepted.
                                            If XmitSentAllowedTime < 0.0 Then XmitSentAllowedTime = 0.25

                                        ElseIf strSplit(0).ToUpper = UCase("ConnectForceCntMaxSeqCounts") Then
                                            ' Negative counts are reset to 0, and zero itself is
                                            ' kept.
                                            ConnectForceCntMaxSeqCounts = Val(strSplit(1))
                                            If ConnectForceCntMaxSeqCounts < 0 Then ConnectForceCntMaxSeqCounts = 0

                                        ElseIf strSplit(0).ToUpper = UCase("CANCommandsDefaultIsHighSpeed") Then
                                            If strSplit(1).ToUpper = "FALSE" Then
                                                CANCommandsDefaultIsHighSpeed = False
                                            Else
                                                CANCommandsDefaultIsHighSpeed = True
                                            End If

                                        ElseIf strSplit(0).ToUpper = UCase("CANCommandsDefaultIsCANFD") Then
                                            If strSplit(1).ToUpper = "FALSE" Then
                                                CANCommandsDefaultIsCANFD = False
                                            Else
                                                CANCommandsDefaultIsCANFD = True
                                            End If

                                        ElseIf strSplit(0).ToUpper = UCase("CANSignalsDefaultIsCANFD") Then
                                            If strSplit(1).ToUpper = "FALSE" Then
                                                CANSignalsDefaultIsCANFD = False
                                            Else
                                                CANSignalsDefaultIsCANFD = True
                                            End If

                                        ElseIf strSplit(0).ToUpper = UCase("CANSignalsDefaultIsHighSpeed") Then
                                            If strSplit(1).ToUpper = "FALSE" Then
                                                CANSignalsDefaultIsHighSpeed = False
                                            Else
                                                CANSignalsDefaultIsHighSpeed = True
                                            End If

                                        End If
                                        'AddedDec2018End

                                    End If 'Skip comment lines that start with a semicolon
                                End If
                            End If
                        Loop Until oReader.Peek = -1
                        ' Reached only when the loop ends because Peek reports -1 at the end of
                        ' the stream, with no exception on any line.
                        blnOK = True
                    End If

                Catch ex As Exception
                End Try

                'close everything
                If IsNothing(oReader) = False Then oReader.Close()
                ' Closing the StreamReader already closes the FileStream it wraps, and a second
                ' Close on the closed FileStream does nothing. The stream is still closed directly
                ' for the case where the FileStream opened but the reader was never created.
                If IsNothing(oReadFileStream) = False Then oReadFileStream.Close()

                'assign some special values
                ReadThreadTimeoutInt = ReadThreadTimeout * 1000.0
                ' Both derived timeouts, including ReadThreadTimeoutInt just above, are computed
                ' whether or not the file was read. They hold the current values scaled by 1000,
                ' e.g. the default 0.001 becomes 1 and a file value of 0.005 becomes 5.
                WriteThreadTimeoutInt = WriteThreadTimeout * 1000.0

                ' True means the file was found and read to its end. False covers both a missing
                ' file and an exception while reading, with defaults or partly loaded values left
                ' in place either way.
                Return blnOK
            End Function

        End Structure

#End Region 'DB Structures

    End Class 'ClassCOMHandler

#End Region 'ClassCOMHandler

End Class
