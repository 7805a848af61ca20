' Builds the outgoing byte frame for a CAN FD message, and holds the default constants and the
' structures that describe CAN and LIN signals and commands. FixCOMMsgPaddingAndHeaderInfoCANDLCx
' takes a message by reference and builds one hex text in this order: the fixed data, then the
' data bytes not already covered by it, then configured padding, with a header carrying port, flag
' byte and id in front. HexStringToByteForGARVIDEX turns that text into bytes, and the results are
' written back into the message's Xmit fields. The Initialize methods set sentinel starting
' values. XmitMsgParametersStruct.Initialize leaves DLC at 0, which the frame builder treats as a
' request to fill it in.
Imports System.Text
Imports FarPoint.Win.Spread

Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler

        Partial Structure DBConfigurationStruct

            ''' <summary>
            ''' Fills in Msg.Type, Msg.Xmit.DLC when it is 0, and the encoded Xmit fields. The
            ''' length and padding rules come from Msg.TX_DL and from the CAN entry of
            ''' ClassGARVIDEX.Configuration chosen by the message's GARVIDEX indexes. Msg is ByRef,
            ''' so every change lands in the caller's structure.
            ''' </summary>
            Public Sub FixCOMMsgPaddingAndHeaderInfoCANDLCx(ByRef Msg As ClassGARVIDEX.ClassCOMHandler.MsgCommandsAndSignalsParametersStruct, ByVal MsgType As Integer)
                Dim sb As New StringBuilder
                Msg.Type = MsgType
                ' Fixed data is text of two-digit hex tokens with one space between them, so n
                ' tokens take 3n-1 characters. For example, "22 F1 90" is 8 characters, and
                ' (8+1)/3 gives 3.
                Dim FixedData As String = Msg.Xmit.FixedData.Trim()
                Dim FixedDataByteCount As Integer = CInt((FixedData.Length + 1) / 3)
                ' ByteCount starts equal to FixedDataByteCount and then grows with data and
                ' padding. FixedDataByteCount stays fixed as the start index for data bytes.
                Dim ByteCount As Integer = CInt((FixedData.Length + 1) / 3)
                Dim DataBytesString As String = ""
                Dim PaddingString As String
                Dim Flags As Integer
                Dim Bytes() As Byte
                Dim Message As String

                If Not IsNothing(Msg.Xmit.DataBytes) Then
                    sb.Clear()
                    ' Starts at FixedDataByteCount, so data bytes whose positions the fixed text
                    ' already covers are not repeated. With fixed "22 F1" (2 bytes) and
                    ' DataBytesLength 5, bytes 2 to 4 are appended and ByteCount becomes 5.
                    For ByteIdx As Integer = FixedDataByteCount To Msg.Xmit.DataBytesLength - 1
                        sb.Append(" ")
                        ' Hex gives no leading zero, so PadLeft makes each byte a two-character
                        ' token, for example 10 becomes "0A". This keeps the 3-characters-per-byte
                        ' rule used everywhere in this method.
                        sb.Append(Hex(Msg.Xmit.DataBytes(ByteIdx)).PadLeft(2, "0"c))
                    Next
                    DataBytesString = sb.ToString().Trim()
                    ByteCount += (Msg.Xmit.DataBytesLength - FixedDataByteCount)
                Else
                    ByteCount = FixedDataByteCount
                End If

                PaddingString = ""
                ' Padding and the DLC default need a valid configuration entry. With a negative
                ' GARVIDEX or DUT offset index nothing is padded and DLC is left as it is.
                If Msg.GARVIDEX.Idx >= 0 AndAlso Msg.GARVIDEX.OffsetOfDUTIdx >= 0 Then
                    ' A frame shorter than TX_DL is filled up to exactly TX_DL bytes. Each filler
                    ' byte is the configured padding byte when padding is enabled, or 00
                    ' otherwise.
                    If ByteCount < Msg.TX_DL Then
                        sb.Clear()
                        Do While ByteCount < Msg.TX_DL
                            If ClassGARVIDEX.Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).CAN(Msg.GARVIDEX.Port.Idx).PaddingEnFlg Then
                                sb.Append(" ")
                                ' The configured padding byte text goes through ReplaceNamesValues
                                ' and is then read as hex by Val, then formatted back to two hex
                                ' digits.
                                sb.Append(Hex(Val("&H" & ClassGARVIDEX.Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).CAN(Msg.GARVIDEX.Port.Idx).PaddingByte.ReplaceNamesValues)).PadLeft(2, "0"c))
                            Else
                                sb.Append(" 00")
                            End If
                            ByteCount += 1
                        Loop
                        PaddingString = sb.ToString().Trim()
                    ElseIf ClassGARVIDEX.Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).CAN(Msg.GARVIDEX.Port.Idx).PaddingEnFlg Then
                        Dim PadCount As Integer = 0
                        If ByteCount < Msg.TX_DL Then
                            PadCount = Msg.TX_DL - ByteCount
                        ElseIf ByteCount > Msg.TX_DL Then
                            ' Mod binds tighter than subtraction here. The result pads the bytes
                            ' beyond TX_DL up to a whole multiple of TX_DL-1. With TX_DL 8 and
                            ' ByteCount 10, the excess is 2, and (7-2) Mod 7 gives 5 pad bytes,
                            ' for 15 = 8 + 7. With ByteCount 15 or exactly 8, nothing is added.
                            PadCount = (Msg.TX_DL - 1 - (ByteCount - Msg.TX_DL) Mod (Msg.TX_DL - 1)) Mod (Msg.TX_DL - 1)
                        End If
                        If PadCount > 0 Then
                            sb.Clear()
                            For PadIdx As Integer = 0 To PadCount - 1
                                sb.Append(" ")
                                sb.Append(Hex(Val("&H" & ClassGARVIDEX.Configuration.GARVIDEX(Msg.GARVIDEX.Idx, Msg.GARVIDEX.OffsetOfDUTIdx).CAN(Msg.GARVIDEX.Port.Idx).PaddingByte.ReplaceNamesValues)).PadLeft(2, "0"c))
                                ByteCount += 1
                            Next
                            PaddingString = sb.ToString().Trim()
                        End If
                    End If
                    ' A DLC of 0, as left by XmitMsgParametersStruct.Initialize, is replaced with
                    ' the byte count after padding. A nonzero DLC set earlier is kept even when it
                    ' differs from that count.
                    If Msg.Xmit.DLC = 0 Then
                        Msg.Xmit.DLC = ByteCount
                    End If
                End If

                ' Flag bits are 8 for a 29-bit id, 2 for CAN FD (always, on this path) and 1 for
                ' the data-phase bit-rate switch, as in the classic frame. The largest value, B, is
                ' still one hex digit, so the flag byte stays two characters. A 29-bit CAN FD frame
                ' with the switch gives "B0" and an 11-bit one without it gives "20".
                Flags = 0
                If Msg.Xmit.Id29bit Then
                    Flags = Flags Or 8
                End If
                Flags = Flags Or 2
                If Msg.Xmit._423.BRS = BRS.Data_High Then
                    Flags = Flags Or 1
                End If

                ' A leading "XX XX" placeholder is swapped for a two-byte length header built from
                ' DLC. Replace removes every "XX XX" in the text, not only the leading one.
                If FixedData.Length > 5 AndAlso FixedData.ToUpper().Substring(0, 5) = "XX XX" Then
                    FixedData = FixedData.ToUpper().Replace("XX XX", "").Trim()
                    Dim LengthHeader As String = ""
                    If Msg.Xmit.DLC <= 4095 Then
                        ' The header is a 1 followed by DLC as three hex digits. DLC 20 gives
                        ' "1014", which becomes "10 14". DLC 4095 gives "1F FF".
                        LengthHeader = "1" & Hex(Msg.Xmit.DLC).PadLeft(3, "0"c)
                    Else
                        LengthHeader = "10" & Hex(Msg.Xmit.DLC).PadLeft(4, "0"c)
                    End If
                    FixedData = LengthHeader.Substring(0, 2) & " " & LengthHeader.Substring(2, 2) & " " & FixedData
                    ' The frame starts with 11, then a length byte, then "0" plus the port index,
                    ' then the flag byte with a zero low nibble, then the padded id, then the
                    ' data. The length byte counts the tokens of the port, flag and id part plus
                    ' TX_DL, not the real data length. With port 1, flags 20 and IdHexPadded "07
                    ' E0", the text "01 20 07 E0 " has 12 characters, so 4 + 8 gives "0C".
                    FixedData = "11 " & Hex(CInt(("0" & Msg.GARVIDEX.Port.Idx.ToString() & " " & Hex(Flags) & "0 " & Msg.Xmit.IdHexPadded & " ").Length / 3 + Msg.TX_DL)).PadLeft(2, "0"c) & " 0" & Msg.GARVIDEX.Port.Idx.ToString() & " " & Hex(Flags) & "0 " & Msg.Xmit.IdHexPadded & " " & FixedData
                ElseIf FixedData.Length > 11 AndAlso FixedData.ToUpper().Substring(0, 11) = "XX XX XX XX" Then
                    FixedData = FixedData.ToUpper().Replace("XX XX XX XX", "").Trim()
                    Dim LengthHeader As String = "1000" & Hex(Msg.Xmit.DLC).PadLeft(4, "0"c)
                    FixedData = LengthHeader.Substring(0, 2) & " " & LengthHeader.Substring(2, 2) & " " & FixedData
                    FixedData = "11 " & Hex(CInt(("0" & Msg.GARVIDEX.Port.Idx.ToString() & " " & Hex(Flags) & "0 " & Msg.Xmit.IdHexPadded & " ").Length / 3 + Msg.TX_DL)).PadLeft(2, "0"c) & " 0" & Msg.GARVIDEX.Port.Idx.ToString() & " " & Hex(Flags) & "0 " & Msg.Xmit.IdHexPadded & " " & FixedData
                Else
                    ' Without a placeholder, the same header goes in front but no length bytes are
                    ' inserted.
                    FixedData = "11 " & Hex(CInt(("0" & Msg.GARVIDEX.Port.Idx.ToString() & " " & Hex(Flags) & "0 " & Msg.Xmit.IdHexPadded & " ").Length / 3 + Msg.TX_DL)).PadLeft(2, "0"c) & " 0" & Msg.GARVIDEX.Port.Idx.ToString() & " " & Hex(Flags) & "0 " & Msg.Xmit.IdHexPadded & " " & FixedData
                End If

                Bytes = Nothing
                ' The order is fixed data, then data bytes, then padding. The Replace collapses
                ' the double space left when DataBytesString or PaddingString is empty. Any
                ' trailing space is removed by the Trim inside HexStringToByteForGARVIDEX.
                Message = (FixedData.Trim() & " " & DataBytesString.Trim() & " " & PaddingString.Trim()).Replace("  ", " ")
                If Message.Length > 0 Then
                    ' The byte count is passed as an expression to a ByRef parameter, so the count
                    ' the function writes back is dropped. Only the returned array is kept.
                    Bytes = HexStringToByteForGARVIDEX(Message, True, CInt((Message.Length + 1) / 3), Msg.Xmit.Id29bit, Msg.GARVIDEX.ModelType, Msg.TX_DL)
                End If
                ' DataEncoded, GARVIDEXMessage and Sent all end up holding the same string.
                Msg.Xmit.DataEncoded = TesterCommonFunctions.ConvertBytestoString(Bytes, True, 0, -1, -1)
                Msg.Xmit.GARVIDEXMessage = Msg.Xmit.DataEncoded
                ' Here a field is passed ByRef, so GARVIDEXDataBytesLength receives the number of bytes
                ' written.
                Msg.Xmit.GARVIDEXDataBytes = HexStringToByteForGARVIDEX(Msg.Xmit.DataEncoded, True, Msg.Xmit.GARVIDEXDataBytesLength, Msg.Xmit.Id29bit, Msg.GARVIDEX.ModelType, Msg.TX_DL)
                Msg.Xmit.Sent = Msg.Xmit.DataEncoded
            End Sub

            ''' <summary>
            ''' Splits space-separated hex text into bytes. When SetLenByteFlg is set, the first
            ''' token may be replaced by a fixed value chosen by model type, id width and token
            ''' count. NoOfBytesToSend always ends equal to the array length, because a replaced
            ''' first token takes the place of the original and does not add a byte.
            ''' </summary>
            Private Function HexStringToByteForGARVIDEX(ByVal HexString As String, ByVal SetLenByteFlg As Boolean, ByRef NoOfBytesToSend As Integer, ByVal Id29BitFlg As Boolean, ByVal GARVIDEXModelType As ClassGARVIDEX.GARVIDEXModelTypes, Optional ByVal XL_DL As Integer = 8) As Byte()
                Dim Bytes() As Byte = Nothing
                If SetLenByteFlg Then
                    Dim ByteIdx As Integer = 0
                    ' Splitting on single spaces means a run of spaces produces empty tokens. This
                    ' is why callers collapse double spaces first.
                    Dim HexValues() As String = HexString.Trim().Split(" "c)
                    Dim StartIdx As Integer = 0
                    ' The array is sized to the token count in both cases, since the replacement
                    ' byte occupies slot 0 and conversion then starts at token 1.
                    Bytes = New Byte(HexValues.Length - 1) {}
                    NoOfBytesToSend = 0
                    ' For the GARVIDEX423 with an 8-byte data length, a frame of more than 15 tokens
                    ' with a 29-bit id, or more than 13 with an 11-bit id, gets its first token
                    ' replaced by 14 or 12. With any other XL_DL on this model nothing is
                    ' replaced.
                    If GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                        If XL_DL = 8 Then
                            If Id29BitFlg Then
                                If HexValues.Length > 15 Then
                                    Bytes(ByteIdx) = 14
                                    ByteIdx += 1
                                    StartIdx = 1
                                End If
                            ElseIf HexValues.Length > 13 Then
                                Bytes(ByteIdx) = 12
                                ByteIdx += 1
                                StartIdx = 1
                            End If
                        End If
                    ElseIf Id29BitFlg Then
                        If HexValues.Length > 14 Then
                            Bytes(ByteIdx) = 13
                            ByteIdx += 1
                            StartIdx = 1
                        End If
                    ElseIf HexValues.Length > 12 Then
                        Bytes(ByteIdx) = 11
                        ByteIdx += 1
                        StartIdx = 1
                    End If
                    For Idx As Integer = StartIdx To HexValues.Length - 1
                        ' Val reads the token as hex and returns a Double. Convert.ToByte throws
                        ' OverflowException for a value above 255, such as a three-digit token
                        ' like "1FF".
                        Bytes(ByteIdx) = Convert.ToByte(Val("&h" & HexValues(Idx)))
                        ByteIdx += 1
                    Next
                    NoOfBytesToSend = ByteIdx
                Else
                    ' Without the flag, every token is converted as it stands and nothing is
                    ' replaced.
                    Dim HexValues() As String = HexString.Trim().Split(" "c)
                    Bytes = New Byte(HexValues.Length - 1) {}
                    For Idx As Integer = 0 To HexValues.Length - 1
                        Bytes(Idx) = Convert.ToByte(Val("&h" & HexValues(Idx)))
                    Next
                    NoOfBytesToSend = Bytes.Length
                End If
                Return Bytes
            End Function

            ''' <summary>
            ''' Compile-time defaults, grouped as general timing, CAN signals, CAN commands, LIN,
            ''' simulated messages, thread timing, and receive and flow-control values.
            ''' Angle-bracket tokens and '#' inside the file names stay in the constants exactly as
            ''' written.
            ''' </summary>
            Structure Defaults
                Const ConfigurationFileName As String = "COMDBConfiguration.ini"
                Const ReaderSubTime As Double = 0.1
                Const NetworkReadTime As Double = 0.5
                Const NetworkWriteTime As Double = 0.5
                Const ThreadTerminationWaitTime As Double = 1.0

                Const CANSignalsFileName As String = "CANSignals.csv"
                ''' <summary>
                ''' Every error-list name carries a &lt;Guid&gt; token and ends in ".~sv", unlike
                ''' the ".csv" source files it pairs with.
                ''' </summary>
                Const CANSignalsErrorListFileName As String = "CANSignalsErrors_<Guid>.~sv"
                Const CANOutputSignalListFileName As String = "TSE_<PartCPUType>_CANOutputSignalList_<FMT>.ini"
                Const CANSignalSetFileName As String = "Set <PartCPUType> CAN Signal <FMT>.ini"
                Const CANSignalSetDefaultText As String = "Value"
                Const CANSignalLimitListFileName As String = "TSE_<PartCPUType>_CANSignalLimitList_<FMT>.ini"
                Const CANSignalLimitFileName As String = "<PartCPUType> CAN Signal Limit <FMT>.ini"
                Const CANSignalLimitDefaultText As String = "Value"
                Const CANSignalsDefaultIsCANFD As Boolean = False
                Const CANSignalsDefaultIsHighSpeed As Boolean = False
                ''' <summary>
                ''' The Extra_ signal and command files use '#' in their names where the main files
                ''' have none.
                ''' </summary>
                Const Extra_CANSignalsFileName As String = "Extra_CANSignals#.csv"
                Const Extra_CANSignalsErrorListFileName As String = "Extra_CANSignalsErrors_<Guid>.~sv"
                Const Extra_CANOutputSignalListFileName As String = "TSE_<PartCPUType>_Extra_CANOutputSignalList_<FMT>.ini"
                Const Extra_CANSignalSetFileName As String = "Set <PartCPUType> Extra_CAN Signal <FMT>.ini"
                Const Extra_CANSignalSetDefaultText As String = "Value"
                Const Extra_CANSignalLimitListFileName As String = "TSE_<PartCPUType>_Extra_CANSignalLimitList_<FMT>.ini"
                Const Extra_CANSignalLimitFileName As String = "<PartCPUType> Extra_CAN Signal Limit <FMT>.ini"
                Const Extra_CANSignalLimitDefaultText As String = "Value"

                Const CANCommandsFileName As String = "CANCommands.csv"
                Const CANCommandsErrorListFileName As String = "CANCommandsErrors_<Guid>.~sv"
                Const CANCommandListFileName As String = "TSE_<PartCPUType>_CANCommandList_<FMT>.ini"
                Const CANCommandSetFileName As String = "Set <PartCPUType> CAN Command <FMT>.ini"
                Const CANCommandSetDefaultText As String = "Value"
                Const CANCommandLimitListFileName As String = "TSE_<PartCPUType>_CANCommandLimitList_<FMT>.ini"
                Const CANCommandLimitFileName As String = "<PartCPUType> CAN Command Limit <FMT>.ini"
                Const CANCommandLimitDefaultText As String = "Value"
                Const CANCommandsDefaultIsCANFD As Boolean = False
                Const CANCommandsDefaultIsHighSpeed As Boolean = False
                Const Extra_CANCommandsFileName As String = "Extra_CANCommands#.csv"
                Const Extra_CANCommandsErrorListFileName As String = "Extra_CANCommandsErrors_<Guid>.~sv"
                Const Extra_CANCommandListFileName As String = "TSE_<PartCPUType>_Extra_CANCommandList_<FMT>.ini"
                Const Extra_CANCommandSetFileName As String = "Set <PartCPUType> Extra_CAN Command <FMT>.ini"
                Const Extra_CANCommandSetDefaultText As String = "Value"
                Const Extra_CANCommandLimitListFileName As String = "TSE_<PartCPUType>_Extra_CANCommandLimitList_<FMT>.ini"
                Const Extra_CANCommandLimitFileName As String = "<PartCPUType> Extra_CAN Command Limit <FMT>.ini"
                Const Extra_CANCommandLimitDefaultText As String = "Value"
                Const CANCommandXmitTime As Double = 0.01
                Const Extra_CANCommandXmitTime As Double = 0.01

                Const LINSignalsFileName As String = "LINSignals.csv"
                Const LINSignalsErrorListFileName As String = "LINSignalsErrors_<Guid>.~sv"
                ''' <summary>
                ''' The LIN commands file name holds two tokens, &lt;FMT&gt; and &lt;SMT&gt;,
                ''' whereas every CAN source file name here has none.
                ''' </summary>
                Const LINCommandsFileName As String = "LINCommands_<FMT>_<SMT>.csv"
                Const LINCommandsErrorListFileName As String = "LINCommandsErrors_<Guid>.~sv"
                Const LINOutputSignalListFileName As String = "TSE_<PartCPUType>_LINOutputSignalList_<FMT>.ini"
                Const LINSignalSetFileName As String = "Set <PartCPUType> LIN Signal <FMT>.ini"
                Const LINSignalSetDefaultText As String = "Value"
                Const LINSignalLimitListFileName As String = "TSE_<PartCPUType>_LINSignalLimitList_<FMT>.ini"
                Const LINSignalLimitFileName As String = "<PartCPUType> LIN Signal Limit <FMT>.ini"
                Const LINSignalLimitDefaultText As String = "Value"
                Const LINCommandListFileName As String = "TSE_<PartCPUType>_LINCommandList_<FMT>.ini"
                Const LINCommandSetFileName As String = "Set <PartCPUType> LIN Command <FMT>.ini"
                Const LINCommandSetDefaultText As String = "Value"
                Const LINCommandLimitListFileName As String = "TSE_<PartCPUType>_LINCommandLimitList_<FMT>.ini"
                Const LINCommandLimitFileName As String = "<PartCPUType> LIN Command Limit <FMT>.ini"
                Const LINCommandLimitDefaultText As String = "Value"
                Const LINCommandSendMsgIdxDependancyMaxCount As Integer = 7
                Const LINCommandXmitTime As Double = 0.05

                Const CANSimulatedMessagesFileName As String = "CANSimulatedMessages.csv"
                Const CANSimulatedMessagesErrorListFileName As String = "CANSimulatedMessagesErrors_<Guid>.~sv"

                ''' <summary>
                ''' Read and write threads each pair a timeout with an integer factor. The read
                ''' factor is 100 and the write factor is 25.
                ''' </summary>
                Const ReadThreadTimeout As Double = 0.001
                Const ReadThreadFactor As Integer = 100
                Const WriteThreadTimeout As Double = 0.001
                Const WriteThreadFactor As Integer = 25

                Const GARVIDEXResetTime As Double = 0.02

                Const ReceiveTimeOut As Double = 2.0

                ''' <summary>
                ''' The receive id and the termination text are kept together. The termination is
                ''' written as spaced two-digit hex tokens, the same form this file's hex parsing
                ''' expects.
                ''' </summary>
                Const CANDTCbyStatusMaskRcvId As UInt32 = &H545
                Const CANDTCbyStatusMaskTermination As String = "81 00 00 00 13"

                ''' <summary>
                ''' Queue limits for received commands (50) and signals (25) differ.
                ''' </summary>
                Const RcvCANCommandsUseQueueMaxCount As Integer = 50
                Const CANSignalsUseQueueMaxCount As Integer = 25
                Const CANSignalsUseQueueLogAtRate As Double = 1.0
                Const CANSignalsUseQueueLogTimeStamp As Boolean = False

                Const RcvExpectedIdFlowControlTimeout As Double = 0.5
                Const RcvExpectedIdFlowControlTimeBetweenPackets As Double = -1.0
                Const XmitFlowControlDelayTime As Double = 0.02
                Const XmitSentAllowedTime As Double = 0.25

                Const ConnectForceCntMaxSeqCounts As Integer = 0
                Const HasLoggedCANSignals As Boolean = False
                Const HasLoggedLINSignals As Boolean = False
            End Structure

        End Structure

        ''' <summary>
        ''' Holds one signal definition as strings, one f-prefixed field per attribute. Signals
        ''' holds the typed counterpart with matching names, such as fStartbit against StartBit.
        ''' </summary>
        Structure CANSignalStruct
            Dim fID As String
            Dim fDLC As String
            Dim fSignalName As String
            Dim fMessageName As String
            Dim fMultiplex As String
            Dim fStartbit As String
            Dim fLength As String
            Dim fByteOrder As String
            Dim fValueType As String
            Dim fInitialValue As String
            Dim fFactor As String
            Dim fOffset As String
            Dim fMin As String
            Dim fMax As String
            Dim fUnit As String
            Dim fValueDescriptions As String
            Dim fFormula As String
            Dim fFixDecimalPlacesScaled As String
            Dim fXmitByPC_CTL As String
            Dim fXmitByPC_GARVIDEX As String
            Dim fGARVIDEXMsgPortName As String
            Dim fGARVIDEXMsgNo As String
            Dim fGARVIDEXSpecialMsgType As String
            Dim fTime As String
            Dim fAbortLimitLow As String
            Dim fAbortLimitHigh As String
            Dim fLog As String
            Dim fDisplay As String
            Dim fUseQueue As String

            Dim Signals As SignalsParametersStruct

            ''' <summary>
            ''' Replaces Signals with a new structure before initializing it, so any earlier parsed
            ''' values are dropped. The f-prefixed string fields are not touched.
            ''' </summary>
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Signals = New SignalsParametersStruct()
                Signals.Initialize(GARVIDEXIdx)
            End Sub

        End Structure

        ''' <summary>
        ''' Typed parameters and run-time state for one signal: id, bit layout, scaling, limits,
        ''' queueing and read/sent flags.
        ''' </summary>
        Structure SignalsParametersStruct
            Dim MsgSignalsArrayIdx As Integer
            Dim SignalName As String
            Dim MessageName As String
            Dim Id As UInt32
            Dim IdHex As String
            Dim IdHexPadded As String
            Dim Id29Bit As Boolean
            Dim DLC As Integer
            Dim Time As Double
            Dim _423 As _423Struct
            Dim StartBit As Integer
            Dim ValueType As Integer
            Dim Multiplex As Integer
            Dim MultiplexorIdx As Integer
            Dim InitialValue As String
            Dim Length As Integer
            Dim ByteOrder As String
            Dim Factor As Double
            Dim Offset As Double
            Dim Min As Double
            Dim Max As Double
            Dim Unit As String
            Dim ValueDescriptions() As String
            Dim Formula As String
            Dim FixDecimalPlacesScaledString As String
            Dim FixDecimalPlacesScaled As Integer
            Dim GARVIDEXMsgPortName As String
            Dim Log As Boolean
            Dim Display As Boolean
            Dim UseQueue As Boolean
            Dim QueueEnable As Boolean
            Dim QueueWasUsed As Boolean
            Dim GARVIDEX As GARVIDEXParametersStruct
            Dim XmitByPC_CTL As Integer
            Dim XmitByPC_GARVIDEX As Integer
            Dim AvgNoPackets As Integer
            Dim Value As ValueStruct
            Dim ValueTotal() As Double
            Dim ValueTotalIdx As Integer
            ''' <summary>
            ''' ValueQueue and ValueQueueLogAtRateTimer are reference types. A copy of this
            ''' structure shares the same queue and stopwatch with the original.
            ''' </summary>
            Dim ValueQueue As Queue(Of ValueStruct)
            Dim ValueQueueLogAtRateTimer As Stopwatch
            Dim LIN As SignalsParametersLINStruct
            Dim Read As Boolean
            Dim Updated As Boolean
            Dim Sent As Boolean
            Dim WasSent As Boolean
            Dim UpdateSetValue As Boolean

            Structure SignalsParametersLINStruct
                Dim Master As Integer
                Public Sub Initialize()
                    Master = 1
                End Sub
            End Structure

            ''' <summary>
            ''' Sets sentinel values, not zeros, for fields that still need parsing. Length, Factor,
            ''' Offset, Min, Max, Unit and Formula are not assigned here.
            ''' </summary>
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                SignalName = ""
                MessageName = ""

                GARVIDEXMsgPortName = ""

                Log = False
                Display = True
                UseQueue = False

                GARVIDEX = New GARVIDEXParametersStruct
                GARVIDEX.Initialize(GARVIDEXIdx)
                XmitByPC_CTL = 1
                XmitByPC_GARVIDEX = 1
                ValueTotal = Nothing
                ValueTotalIdx = -1

                Value = New ValueStruct
                Value.Initialize()

                ValueQueue = New Queue(Of ValueStruct)
                ValueQueueLogAtRateTimer = Stopwatch.StartNew()

                ' UInt32.MaxValue stands for no id yet and DLC -1 for no length yet, so both can
                ' be told apart from a real 0.
                Id = UInt32.MaxValue
                IdHex = ""
                IdHexPadded = ""
                Id29Bit = False

                DLC = -1

                Time = 0

                ' Both CAN FD options start as NA until a definition sets them.
                _423 = New _423Struct With {
                    .EDL = EDL.NA,
                    .BRS = BRS.NA
                }

                ' StartBit and Multiplex start at -1, while MultiplexorIdx starts at -2, a
                ' different sentinel.
                StartBit = -1
                ValueType = 0
                Multiplex = -1
                MultiplexorIdx = -2

                InitialValue = ""
                FixDecimalPlacesScaled = 0

                ' "#0" is a .NET numeric format with no decimal places, matching
                ' FixDecimalPlacesScaled 0.
                FixDecimalPlacesScaledString = "#0"
                AvgNoPackets = 0

                LIN = New SignalsParametersLINStruct
                LIN.Initialize()

                ' Every per-cycle flag starts cleared, including UpdateSetValue.
                Read = False
                Updated = False
                Sent = False
                WasSent = False
                UpdateSetValue = False
            End Sub

        End Structure

        ''' <summary>
        ''' Wraps a single description string set through the constructor.
        ''' </summary>
        Structure CANSignalsDescriptionStruct
            Dim Description As String

            Public Sub New(ByVal tDescription As String)
                Description = tDescription
            End Sub
        End Structure

        ''' <summary>
        ''' Holds the message-level parameters for a signal's message. Initialize builds a fresh
        ''' message for the given index.
        ''' </summary>
        Structure CANMsgSignalStruct
            Dim Msg As MsgCommandsAndSignalsParametersStruct

            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Msg = New MsgCommandsAndSignalsParametersStruct
                Msg.Initialize(GARVIDEXIdx)
            End Sub
        End Structure

        ''' <summary>
        ''' Holds one command definition as strings: fXmit fields for the transmitted frame, fRcv
        ''' fields for the expected reply, and shared fields after them. The typed form lives in
        ''' Commands.
        ''' </summary>
        Structure CANCommandStruct
            Dim fCommandName As String
            Dim fMessageName As String
            Dim fXmitId As String
            Dim fXmitDLC As String
            Dim fXmitFixedData As String
            Dim fXmitTime As String
            Dim fXmitDefinedinBytes As String
            Dim fXmitStart As String
            Dim fXmitLength As String
            Dim fXmitByteOrder As String
            Dim fXmitEncodeAndDecodeType As String
            Dim fXmitInitialValue As String
            Dim fXmitFactor As String
            Dim fXmitOffset As String
            Dim fXmitMin As String
            Dim fXmitMax As String
            Dim fXmitUnit As String
            Dim fXmitValueDescriptions As String
            Dim fXmitEasyEdit As String
            Dim fRcvID As String
            Dim fRcvFixedData As String
            Dim fRcvTime As String
            Dim fRcvDefinedinBytes As String
            Dim fRcvStart As String
            Dim fRcvLength As String
            Dim fRcvByteOrder As String
            Dim fRcvEncodeAndDecodeType As String
            Dim fRcvInitialValue As String
            Dim fRcvFactor As String
            Dim fRcvOffset As String
            Dim fRcvMin As String
            Dim fRcvMax As String
            Dim fRcvUnit As String
            Dim fRcvValueDescriptions As String
            Dim fRcvEasyEdit As String
            Dim fRcvFormula As String
            Dim fRcvFixDecimalPlacesScaled As String
            Dim fRcvMsgMasks As String
            Dim fRcvFlowControlPacket As String
            Dim fMessageNameDependancy As String
            Dim fGARVIDEXMsgPortName As String
            Dim fDisplay As String
            Dim fUseQueue As String
            Dim fProtect As String
            Dim Commands As CommandsParametersStruct

            ''' <summary>
            ''' Only Commands is reset. The index is passed through to GARVIDEX.Initialize inside
            ''' it.
            ''' </summary>
            Public Sub Initialize(ByVal DUTIdx As Integer)
                Commands = New CommandsParametersStruct()
                Commands.Initialize(DUTIdx)
            End Sub

        End Structure

        Structure CANCommandsDescriptionStruct
            Dim Description As String

            Public Sub New(ByVal tDescription As String)
                Description = tDescription
            End Sub
        End Structure

        ''' <summary>
        ''' Typed command parameters with separate transmit and receive parts, plus dependency,
        ''' display and run-time flags.
        ''' </summary>
        Structure CommandsParametersStruct
            Dim Type As RcvAndXmitMsgTypes
            Dim MsgCommandsArrayIdx As Integer
            Dim CommandName As String
            Dim MessageName As String
            Dim MsgLink As String
            Dim TX_DL As Integer
            Dim Xmit As XmitParametersStruct
            Dim Rcv As RcvParametersStruct
            Dim LIN As CommandsParametersLINStruct
            Dim MessageNameDependancy As String
            Dim MessageIdxDependancy As Integer
            Dim GARVIDEXMsgPortName As String
            Dim Display As Boolean
            Dim UseQueue As Boolean
            Dim Protect As Boolean
            Dim PacketIdx As Integer
            Dim Read As Boolean
            Dim Updated As Boolean
            Dim Sent As Boolean
            Dim WasSent As Boolean
            Dim UpdateSetValue As Boolean
            Dim GARVIDEX As GARVIDEXParametersStruct

            Structure CommandsParametersLINStruct
                Dim Master As Integer

                Public Sub Initialize()
                    Master = 1
                End Sub
            End Structure

            ''' <summary>
            ''' Xmit, Rcv and GARVIDEX are initialized in place without New. Type, TX_DL and
            ''' UpdateSetValue keep whatever values they already had.
            ''' </summary>
            Public Sub Initialize(ByVal DUTIdx As Integer)
                CommandName = ""
                MessageName = ""
                MsgLink = ""

                Xmit.Initialize()
                Rcv.Initialize()
                GARVIDEX.Initialize(DUTIdx)

                LIN = New CommandsParametersLINStruct
                LIN.Initialize()
                MessageNameDependancy = ""
                ' -1 means no dependency index has been resolved, while MessageNameDependancy
                ' starts empty.
                MessageIdxDependancy = -1

                GARVIDEXMsgPortName = ""
                MsgCommandsArrayIdx = -1

                Display = True
                UseQueue = False
                Protect = False
                PacketIdx = 0
                Read = False
                Updated = False
                Sent = False
                WasSent = False
            End Sub

        End Structure

        Structure CANMsgCommandStruct
            Dim Msg As MsgCommandsAndSignalsParametersStruct

            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Msg = New MsgCommandsAndSignalsParametersStruct
                Msg.Initialize(GARVIDEXIdx)
            End Sub
        End Structure

        ''' <summary>
        ''' Message-level record used by both commands and signals, and the type
        ''' FixCOMMsgPaddingAndHeaderInfoCANDLCx rewrites. TX_DL sets both the padding target and
        ''' the header length byte there.
        ''' </summary>
        Structure MsgCommandsAndSignalsParametersStruct

            Dim Type As Integer
            Dim MessageName As String
            Dim TimeStamp As String
            Dim DateStamp As String
            ''' <summary>
            ''' Initialize leaves TX_DL as it was, so it must hold the frame data length before the
            ''' frame builder runs.
            ''' </summary>
            Dim TX_DL As Integer
            Dim Xmit As XmitMsgParametersStruct
            Dim Rcv As RcvMsgParametersStruct
            Dim GARVIDEX As GARVIDEXParametersStruct

            Dim MessageNameDependancy As String
            Dim MessageIdxDependancy As Integer
            Dim Enabled As Boolean
            Dim Updated As Boolean
            Dim Read As Boolean
            Dim Protect As Boolean
            Dim PacketIdx As Integer
            Dim Commands As MsgCommandsAndSignalsCommandsOnlyParametersStruct
            Dim Signals As MsgCommandsAndSignalsSignalsOnlyParametersStruct

            ''' <summary>
            ''' State used only when the message carries a command. CommandsArrayIdx -1 means no
            ''' command is linked.
            ''' </summary>
            Structure MsgCommandsAndSignalsCommandsOnlyParametersStruct
                Dim CommandsArrayIdx As Integer
                Dim EnabledOneShot As Boolean
                Dim Sent As Boolean
                Dim SentFinished As Boolean
                Public Sub Initialize()
                    CommandsArrayIdx = -1
                    EnabledOneShot = False
                    Sent = False
                    SentFinished = False
                End Sub

            End Structure

            ''' <summary>
            ''' State used only when the message carries signals. Its XmitByPC_CTL starts at 0,
            ''' whereas SignalsParametersStruct.Initialize sets its own XmitByPC_CTL to 1.
            ''' </summary>
            Structure MsgCommandsAndSignalsSignalsOnlyParametersStruct
                Dim SignalsArrayIdx As Integer
                Dim XmitByPC_CTL As Integer
                Dim XmitByPC_GARVIDEX As Integer
                Dim Timer As Stopwatch

                Public Sub initialize()
                    SignalsArrayIdx = -1
                    XmitByPC_CTL = 0
                    XmitByPC_GARVIDEX = 1
                    Timer = Stopwatch.StartNew
                End Sub

            End Structure

            ''' <summary>
            ''' Creates new Xmit, Rcv, GARVIDEX, Commands and Signals parts, so nothing from an
            ''' earlier message is carried over apart from TX_DL.
            ''' </summary>
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Type = 0

                MessageName = ""
                MessageNameDependancy = ""
                MessageIdxDependancy = -1

                TimeStamp = ""
                DateStamp = ""
                Xmit = New XmitMsgParametersStruct
                Xmit.Initialize()
                Rcv = New RcvMsgParametersStruct
                Rcv.Initialize()
                GARVIDEX = New GARVIDEXParametersStruct
                GARVIDEX.Initialize(GARVIDEXIdx)

                Enabled = False
                Updated = False
                Read = False
                Protect = False
                PacketIdx = 0
                Commands = New MsgCommandsAndSignalsCommandsOnlyParametersStruct
                Commands.Initialize()
                Signals = New MsgCommandsAndSignalsSignalsOnlyParametersStruct
                Signals.initialize()
            End Sub

        End Structure


        ''' <summary>
        ''' The frame builder reads FixedData, DataBytes and DataBytesLength, Id29bit, IdHexPadded,
        ''' _423.BRS and DLC from here. It writes DataEncoded, GARVIDEXMessage, Sent,
        ''' GARVIDEXDataBytes and GARVIDEXDataBytesLength back.
        ''' </summary>
        Structure XmitMsgParametersStruct

            Dim Id As UInt32
            Dim IdHex As String
            Dim IdHexPadded As String
            Dim Id29bit As Boolean
            Dim DLC As Integer
            Dim Sent As String
            Dim DataBytes() As Byte
            ''' <summary>
            ''' Only the first DataBytesLength entries of DataBytes are read, so the array may be
            ''' longer than the data it holds.
            ''' </summary>
            Dim DataBytesLength As Integer
            Dim DataEncoded As String
            Dim DataEncodedLength As Integer
            Dim GARVIDEXDataBytes() As Byte
            Dim GARVIDEXDataBytesLength As Integer
            Dim GARVIDEXMessage As String
            Dim GARVIDEXMessageLength As Integer

            Dim FixedData As String
            Dim DataToEncodeInMsgFlg As Boolean

            Dim LPCFlg As Boolean
            Dim _423 As _423Struct
            Dim LIN As LINParametersStruct

            Dim Time As Double
            Dim Timer As Stopwatch

            Structure LINParametersStruct
                Dim Master As Integer
                Dim MsgInc As Integer
                Dim MsgIncMax As Integer
                Dim MsgIncByteOffset As Integer
                Dim MsgIncASCIIByteOffset As Integer
                Dim ActualValueMsg As String

                ''' <summary>
                ''' MsgIncMax starts at 1 while the other counters and offsets start at 0.
                ''' </summary>
                Public Sub Initialize()
                    Master = 1
                    MsgInc = 0
                    MsgIncMax = 1
                    MsgIncByteOffset = 0
                    MsgIncASCIIByteOffset = 0
                    ActualValueMsg = ""
                End Sub

            End Structure

            Public Sub Initialize()
                Id = UInt32.MaxValue
                IdHex = ""
                IdHexPadded = ""
                Id29bit = False
                ' A DLC of 0 lets the frame builder set DLC from the padded byte count.
                DLC = 0

                Sent = ""
                DataBytes = Nothing
                DataBytesLength = 0
                DataEncoded = ""
                DataEncodedLength = 0

                FixedData = ""
                DataToEncodeInMsgFlg = False

                GARVIDEXDataBytes = Nothing
                GARVIDEXDataBytesLength = 0

                GARVIDEXMessageLength = 0
                GARVIDEXMessage = ""

                LPCFlg = False
                LIN = New LINParametersStruct
                LIN.Initialize()
                _423.EDL = EDL.NA
                _423.BRS = BRS.NA
                Time = 0
                ' The transmit stopwatch starts running as soon as the structure is initialized.
                Timer = Stopwatch.StartNew
            End Sub

        End Structure

        Partial Structure RcvMsgParametersStruct

            ''' <summary>
            ''' Receive-side message state. Hold and DTCHold share one type, and the received values
            ''' arrive in Data with DataQueue beside it.
            ''' </summary>
            Dim ArrayIdx As Integer

            Dim Hold As RcvMsgHoldStruct
            Dim DTCHold As RcvMsgHoldStruct

            Dim ForceCheckOfAllLimitsFlg As Boolean

            Dim LPCFlg As Boolean
            Dim DataBytes() As Byte
            ''' <summary>
            ''' As on the transmit side, DataBytesLength is kept separately from the DataBytes
            ''' array.
            ''' </summary>
            Dim DataBytesLength As Integer

            Dim Expected As RcvMsgExpectedStruct
            Dim Actual As RcvMsgActualStruct
            Dim Data As ValueStruct
            Dim DataQueue As Queue(Of ValueStruct)

        End Structure

    End Class

End Class
