' Writes the communication handler's timing, queue, CAN and LIN settings to an INI-style text file
' in the application startup folder, and converts CAN and LIN identifiers between typed text and
' numbers. WriteDBConfiguraton writes each setting into a temporary '~' file as a description line
' starting with ';' followed by a 'Name = value' line, then passes the temporary and final paths
' to a shared helper only when every line was written. GetCANIDUInt32 and GetLINIDUint32 parse ID
' text into UInt32, using UInt32.MaxValue as the not-parsed result, and return display strings
' through ByRef arguments. FixLINID and FixLINIDHex are fixed lookup tables from a 0..63 ID to a
' byte value, as a number or as hex text, and CheckLINID maps those byte values back to the ID.
Option Explicit On

Imports System.IO.Ports
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Text


Partial Public Class ClassGARVIDEX


    Partial Public Class ClassCOMHandler
        Partial Public Structure DBConfigurationStruct
            
            'Command Configuration     




            Public Sub WriteDBConfiguraton()
                ' Ret becomes True only after the last line is written, and it gates the final
                ' hand-off, so a file cut short by an exception is never passed on.
                Dim Ret As Boolean = False
                ' w and stream start as Nothing so the cleanup after the Try can tell which of
                ' them were opened before any failure.
                Dim w As System.IO.TextWriter = Nothing
                Dim stream As System.IO.Stream = Nothing
                Dim tempcontent As String
                Dim FileName As String = ""
                Try
                    ' Together the two tests accept any count of zero or more, so only a negative
                    ' GARVIDEXCnt skips the write and leaves Ret False.
                    If Configuration.GARVIDEXCnt > 0 OrElse Configuration.GARVIDEXCnt = 0 Then
                        ' The same FileName builds the temporary path here and both paths passed
                        ' on at the end, so changing it moves both files together.
                        FileName = "COMDBConfiguration.ini"

                        ' FileMode.Create truncates any earlier temporary file, so each run starts
                        ' from empty, and the '~' prefix means this method never opens the live
                        ' COMDBConfiguration.ini itself.
                        stream = New System.IO.FileStream(System.Windows.Forms.Application.StartupPath + "\~" + FileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                        w = New System.IO.StreamWriter(stream)

                        ' Each setting is a pair: a ';' description line with a default, then
                        ' 'Name = value' from the current member. The numbers after "Default:" are
                        ' constants written here, not read from any member. Double.ToString uses
                        ' the current culture, so 0.1 can appear as 0,1 on a system that uses a
                        ' decimal comma.
                        tempcontent = ";ReaderSubTime specifies the time in seconds that the ReaderSub Task will stay in the loop waiting for a response Default: " & (0.1).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "ReaderSubTime = " & ReaderSubTime.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";This specifies the time in seconds to wait for thread termination on close. Default: " & (1).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "ThreadTerminationWaitTime = " & ThreadTerminationWaitTime.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";This specifies the NetworkReadTime in seconds. The time in seconds that is allowed for the network port to block waiting for data Default: " & (0.5).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "NetworkReadTime = " & NetworkReadTime.ToString
                        w.WriteLine(tempcontent)


                        tempcontent = ";This specifies the NetworkWriteTime in seconds. The time in seconds that is allowed for the network port to block waiting for data Default: " & (0.5).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "NetworkWriteTime = " & NetworkWriteTime.ToString
                        w.WriteLine(tempcontent)

                        ' These thread times are in seconds like the other times, so the 0.001
                        ' default is one millisecond; the paired Factor settings are integer
                        ' counts and carry no unit.
                        tempcontent = ";ReadThreadTimeout sets the time in seconds to thread.sleep for the thread Default: " & (0.001).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "ReadThreadTimeout = " & ReadThreadTimeout.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";ReadThreadFactor is an integer and sets how often the ReadThreadTimeout is performed in the reader thread.  Default: " & (100).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "ReadThreadFactor = " & ReadThreadFactor.ToString
                        w.WriteLine(tempcontent)


                        tempcontent = ";WriteThreadTimeout sets the time in seconds to thread.sleep for the thread Default: " & (0.001).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "WriteThreadTimeout = " & WriteThreadTimeout.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";WriteThreadFactor is an integer and sets how often the WriteThreadTimeout is performed in the Writer thread.  Default: " & (25).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "WriteThreadFactor = " & WriteThreadFactor.ToString
                        w.WriteLine(tempcontent)

                        'GARVIDEX RESPONSE 
                        tempcontent = ";This specifies the ReceiveTimeOut in seconds to receive a message from the GARVIDEX Default: " & (2).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "ReceiveTimeOut = " & ReceiveTimeOut.ToString
                        w.WriteLine(tempcontent)
                        tempcontent = ";This specifies the amount of time in seconds to wait after sending the GARVIDEXReset message from the GARVIDEX Default: " & (0.02).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "GARVIDEXResetTime = " & GARVIDEXResetTime.ToString
                        w.WriteLine(tempcontent)

                        'Command Configuration 
                        tempcontent = ";CANSignalSetDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "CANSignalSetDefaultText = " & CANSignalSetDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";CANSignalLimitDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "CANSignalLimitDefaultText = " & CANSignalLimitDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";CANCommandSetDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "CANCommandSetDefaultText = " & CANCommandSetDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";CANCommandLimitDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "CANCommandLimitDefaultText = " & CANCommandLimitDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";Extra_CANSignalSetDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "Extra_CANSignalSetDefaultText = " & Extra_CANSignalSetDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";Extra_CANSignalLimitDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "Extra_CANSignalLimitDefaultText = " & Extra_CANSignalLimitDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";Extra_CANCommandSetDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "Extra_CANCommandSetDefaultText = " & Extra_CANCommandSetDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";Extra_CANCommandLimitDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "Extra_CANCommandLimitDefaultText = " & Extra_CANCommandLimitDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";LINSignalSetDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "LINSignalSetDefaultText = " & LINSignalSetDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";LINSignalLimitDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "LINSignalLimitDefaultText = " & LINSignalLimitDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";LINCommandSetDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "LINCommandSetDefaultText = " & LINCommandSetDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";LINCommandLimitDefaultText sets the text for the drop down Populated cell (If path not specified then will be placed in Application Startup folder)"
                        w.WriteLine(tempcontent)
                        tempcontent = "LINCommandLimitDefaultText = " & LINCommandLimitDefaultText
                        w.WriteLine(tempcontent)

                        tempcontent = ";LINCommandSendMsgIdxDependancyMaxCount sets the count for the number of times a dependancy ID will be sent to obtain the data Default: " & (7).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "LINCommandSendMsgIdxDependancyMaxCount = " & LINCommandSendMsgIdxDependancyMaxCount.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";LINCommandXmitTime specifies the time in seconds that LIN Command interface will wait before sending another command Default: " & (0.05).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "LINCommandXmitTime = " & LINCommandXmitTime.ToString
                        w.WriteLine(tempcontent)

                        ' Hex(&H54D) yields "54D", so the description reads "Default: 0x54D". The
                        ' live value on the following line is formatted the same way, with a
                        ' literal 0x prefix and no zero padding, e.g. 0x7E0.
                        tempcontent = ";CANDTCbyStatusMaskRcvID sets the ID for the CAN DTC Status Mask Frame Default: 0x" & Hex(&H54D).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANDTCbyStatusMaskRcvID = 0x" & Hex(CANDTCbyStatusMaskRcvId).ToString
                        w.WriteLine(tempcontent)

                        ' The termination default is a fixed string of space-separated hex bytes,
                        ' and the current value on the following line is copied as text without
                        ' any reformatting.
                        tempcontent = ";CANDTCbyStatusMaskTermination sets the CAN DTC by Status Mask Termination string Default: 81 00 00 00 13"
                        w.WriteLine(tempcontent)
                        tempcontent = "CANDTCbyStatusMaskTermination = " & CANDTCbyStatusMaskTermination
                        w.WriteLine(tempcontent)

                        tempcontent = ";CANCommandXmitTime specifies the time in seconds that CAN Command interface will wait before sending another command Default: " & (0.01).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANCommandXmitTime = " & CANCommandXmitTime.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";Extra_CANCommandXmitTime specifies the time in seconds that Extra CAN Command interface will wait before sending another command Default: " & (0.01).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "Extra_CANCommandXmitTime = " & Extra_CANCommandXmitTime.ToString
                        w.WriteLine(tempcontent)

                        ' The two queue limits are element counts and are written as plain
                        ' integers.
                        tempcontent = ";RcvCANCommandsUseQueueMaxCount specifies the number of elements that can be queued for a command Default: " & (50).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "RcvCANCommandsUseQueueMaxCount = " & RcvCANCommandsUseQueueMaxCount.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";CANSignalsUseQueueMaxCount specifies the number of elements that can be queued for a Signal Default: " & (25).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANSignalsUseQueueMaxCount = " & CANSignalsUseQueueMaxCount.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";CANSignalsUseQueueLogAtTime specifies the time in Seconds to wait between elements in the queue for a Signal Default: " & (1).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANSignalsUseQueueLogAtRate = " & CANSignalsUseQueueLogAtRate.ToString
                        w.WriteLine(tempcontent)

                        ' Boolean.ToString writes "True" or "False", so this flag and the four
                        ' CAN-FD and high-speed flags below appear as words rather than as 1 or 0.
                        tempcontent = ";CANSignalsUseQueueLogTimeStamp specifies to timestamp elements in the queue for a Signal Default: " & (False).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANSignalsUseQueueLogTimeStamp = " & CANSignalsUseQueueLogTimeStamp.ToString
                        w.WriteLine(tempcontent)

                        'RcvExpectedIdFlowControlTimeout
                        tempcontent = ";This RcvExpectedIdFlowControlTimeout specifies the time in seconds to wait for a flow control id from the part Default: " & (0.5).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "RcvExpectedIdFlowControlTimeout = " & RcvExpectedIdFlowControlTimeout.ToString
                        w.WriteLine(tempcontent)

                        ' A default of -1 is written as "-1". Per the description, a negative
                        ' value means the timing from the received flow control is used, while a
                        ' positive value overrides it.
                        tempcontent = ";This RcvExpectedIdFlowControlTimeBetweenBlocks specifies the time in seconds to wait to send between blocks for a multiframe message to the part. -1 uses Flow Control received. >0 overrides Default: " & (-1).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "RcvExpectedIdFlowControlTimeBetweenPackets = " & RcvExpectedIdFlowControlTimeBetweenPackets.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";This XmitFlowControlDelayTime specifies the time in seconds to wait before sending a flow control command for a multiframe message to the part. Default: " & (0.02).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "XmitFlowControlDelayTime = " & DBConfiguration.XmitFlowControlDelayTime.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";This XmitSentAllowedTime specifies the time in seconds to allow a message to be sent and allow error to occur in the transmisson Default: " & (0.25).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "XmitSentAllowedTime = " & XmitSentAllowedTime.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";This ConnectForceCntMaxSeqCounts specifies the number of times to force the connection if a sent message causes an error in transmission Default: " & (0).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "ConnectForceCntMaxSeqCounts = " & ConnectForceCntMaxSeqCounts.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";This CANCommandsDefaultIsCANFD specifies if the EDL setting is CAN-FD. Default: " & (False).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANCommandsDefaultIsCANFD = " & CANCommandsDefaultIsCANFD.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";This CANCommandsDefaultIsHighSpeed specifies if the BRS setting is Highspeed. Default: " & (False).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANCommandsDefaultIsHighSpeed = " & CANCommandsDefaultIsHighSpeed.ToString
                        w.WriteLine(tempcontent)


                        tempcontent = ";This CANSignalsDefaultIsCANFD specifies if the EDL setting is CAN-FD. Default: " & (False).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANSignalsDefaultIsCANFD = " & CANSignalsDefaultIsCANFD.ToString
                        w.WriteLine(tempcontent)

                        tempcontent = ";This CANSignalsDefaultIsHighSpeed specifies if the EDL setting is CAN-FD. Default: " & (False).ToString
                        w.WriteLine(tempcontent)
                        tempcontent = "CANSignalsDefaultIsHighSpeed = " & CANSignalsDefaultIsHighSpeed.ToString
                        w.WriteLine(tempcontent)

                        ' Reached only when every WriteLine above has succeeded. An exception
                        ' anywhere jumps to the Catch with Ret still False.
                        Ret = True
                    End If
                Catch ex As Exception
                    ' The exception text is kept only in a local and nothing is reported, so a
                    ' failed write shows only as the hand-off below not taking place.
                    Dim msg As String = ex.Message
                End Try

                ' The writer is closed before the stream so that its buffered text is flushed into
                ' the still-open FileStream; closing the stream first would make that flush fail.
                ' StreamWriter.Close also closes the stream, and closing an already closed stream
                ' again has no further effect.
                If Not IsNothing(w) Then
                    w.Close()
                End If
                If Not IsNothing(stream) Then
                    stream.Close()
                End If

                ' The temporary file is fully written and closed by this point, so the helper can
                ' read it. The first argument is the '~' file and the second is the live name in
                ' the same folder. A new TestScriptsContentStatusStruct is passed in, and nothing
                ' in it is read afterwards.
                If Ret Then
                    Dim _DestinationFile As String = System.Windows.Forms.Application.StartupPath + "\~" & FileName
                    Dim _OriginalFile As String = System.Windows.Forms.Application.StartupPath + "\" & FileName
                    Dim TestScriptsContentStatusStruct As New TestForm.PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct
                    TesterCommonFunctions.CompareIfFilesContentsAreTheSameAndSaveIfNot(_DestinationFile, _OriginalFile, TestScriptsContentStatusStruct)
                End If
            End Sub

            Public Function GetCANIDUInt32(ID As String, ByRef Id29Bit As Boolean, ByRef IDHex As String, ByRef IDHexPadded As String) As UInt32
                ' UInt32.MaxValue is the not-parsed result. Empty, non-hex or throwing input
                ' returns it and leaves Id29Bit, IDHex and IDHexPadded as the caller passed them.
                ' An input of FFFFFFFF also yields this value, so a caller cannot tell it apart
                ' from a failure.
                Dim IdUInt32 = UInt32.MaxValue
                Try
                    ' The "+" that marks an extended ID, a 0x or &H prefix and spaces are removed
                    ' before the hex check and the conversion, so "+100" and "07 E0" pass.
                    Dim IdDigits As String = ID.ToUpper.Replace("0X", "").Replace("&H", "").Replace(" ", "").Replace("+", "").Trim
                    ' The emptiness test uses the original ID. IsNumeric checks the cleaned digits
                    ' behind an "&H" prefix, so hex letters such as "7E0" count as numeric.
                    If (ID.Trim.Length > 0 AndAlso IsNumeric("&H" & IdDigits)) Then
                        ' More than eight hex digits overflow UInt32 and throw here, and the Catch
                        ' then leads to the MaxValue return.
                        IdUInt32 = Convert.ToUInt32(IdDigits, 16)
                        ' Values above 2047 cannot be 11-bit IDs, so they are treated as 29-bit. A
                        ' '+' as the first character of the raw text forces 29-bit even for small
                        ' values: "+100" gives 256 with Id29Bit True. A '+' after leading spaces
                        ' is not at position 0 and does not count.
                        If ((IdUInt32 > CType(2047, UInt32)) OrElse (ID.Substring(0, 1) = "+")) Then
                            Id29Bit = True
                            ' IDHex keeps the '+' marker, so passing it back in gives the same
                            ' result: "+0x100" is cleaned to "100", gives 256, and starts with
                            ' '+'.
                            IDHex = "+0x" & Hex(IdUInt32)
                            ' Padding to eight digits and taking four two-character slices (i = 0,
                            ' 2, 4, 6) gives space-separated bytes, e.g. 0x18DAF110 gives "18 DA
                            ' F1 10" and 256 gives "00 00 01 00". Trim then removes the trailing
                            ' space.
                            Dim Idtmp = Hex(IdUInt32).PadLeft(8, "0"c)
                            Dim NewId As New StringBuilder
                            Dim i As Integer = 0
                            Do
                                NewId.Append(Idtmp.Substring(i, 2))
                                NewId.Append(" ")
                                i += 2
                            Loop While i <= 7
                            IDHexPadded = NewId.ToString.Trim
                        Else
                            ' Standard IDs get IDHex with no '+' and no padding, e.g. "7E0" gives
                            ' "0x7E0".
                            Id29Bit = False
                            IDHex = "0x" & Hex(IdUInt32)
                            ' Four digits cover the whole 0..2047 range, so two slices (i = 0, 2)
                            ' give two bytes, e.g. 2016 gives "07 E0" and 5 gives "00 05".
                            Dim Idtmp = Hex(IdUInt32).PadLeft(4, "0"c)
                            Dim NewId As New StringBuilder
                            Dim i As Integer = 0
                            Do
                                NewId.Append(Idtmp.Substring(i, 2))
                                NewId.Append(" ")
                                i += 2
                            Loop While i <= 3
                            IDHexPadded = NewId.ToString.Trim
                        End If
                        Return IdUInt32
                    End If
                Catch ex As Exception
                    ' Any exception, including one from a Nothing ID or an overflow, is swallowed
                    ' here, and control falls through to return MaxValue.
                    Dim msg As String = ex.Message
                End Try
                Return IdUInt32
            End Function
            Public Function GetLINIDUint32(ID As String, ByRef IDHex As String, ByRef IDHexPadded As String) As UInt32
                ' This uses the same MaxValue sentinel as the CAN parser. Unlike that parser, it
                ' always assigns both ByRef strings, so a rejected ID produces "0xFFFFFFFF" and
                ' "FFFFFFFF ".
                Dim IdUInt32 = UInt32.MaxValue
                If (ID.Trim.Length > 0) Then
                    ' Only 0x and 0X prefixes and spaces are removed. Unlike the CAN parser, "&H"
                    ' and '+' are not stripped here.
                    ID = ID.Trim.Replace("0x", "").Replace("0X", "").Replace(" ", "")
                    ' Only 0 to &H3F (63) is accepted, the same range covered by the FixLINID
                    ' table: "3C" gives 60, while "40" (64) leaves MaxValue.
                    If (IsNumeric(("&H" & ID)) AndAlso (Val("&H" & ID) >= 0) AndAlso (Val("&H" & ID) <= &H3F)) Then
                        IdUInt32 = Convert.ToUInt32(ID, 16)
                    End If
                End If
                ' IDHex is unpadded ("0x5" for 5). IDHexPadded is two digits followed by a space,
                ' e.g. "05 ", and unlike the trimmed CAN form it keeps that trailing space.
                IDHex = "0x" & Hex(IdUInt32)
                IDHexPadded = Hex(IdUInt32).PadLeft(2, "0"c) & " "
                Return IdUInt32
            End Function


            ''' <summary>
            ''' Maps an ID from 0 to 63, given as hex text with or without 0x, to hex text from a
            ''' fixed table: "2" or "0x02" gives "42". The parsed value is used only for the Select
            ''' and ID itself is not altered first, so any value above 63 comes back exactly as it
            ''' was passed, prefix included.
            ''' </summary>
            Private Function FixLINIDHex(ID As String) As String

                ' Val stops at the first character that is not a hex digit, so text with no
                ' leading hex digits evaluates to 0, matches Case 0 and returns "80".
                Select Case Val("&H" & ID.ToUpper.Replace("0X", ""))
                    Case 0
                        ID = "80"
                    Case 1
                        ID = "C1"
                    Case 2
                        ID = "42"
                    Case 3
                        ID = "3"
                    Case 4
                        ID = "C4"
                    Case 5
                        ID = "85"
                    Case 6
                        ID = "06"
                    Case 7
                        ID = "47"
                    Case 8
                        ID = "08"
                    Case 9
                        ID = "49"
                    Case 10
                        ID = "CA"
                    Case 11
                        ID = "8B"
                    Case 12
                        ID = "4C"
                    Case 13
                        ID = "0D"
                    Case 14
                        ID = "8E"
                    Case 15
                        ID = "CF"
                    Case 16
                        ID = "50"
                    Case 17
                        ID = "11"
                    Case 18
                        ID = "92"
                    Case 19
                        ID = "D3"
                    Case 20
                        ID = "14"
                    Case 21
                        ID = "55"
                    Case 22
                        ID = "D6"
                    Case 23
                        ID = "97"
                    Case 24
                        ID = "D8"
                    Case 25
                        ID = "99"
                    Case 26
                        ID = "1A"
                    Case 27
                        ID = "5B"
                    Case 28
                        ID = "9C"
                    Case 29
                        ID = "DD"
                    Case 30
                        ID = "5E"
                    Case 31
                        ID = "1F"
                    Case 32
                        ID = "20"
                    Case 33
                        ID = "61"
                    Case 34
                        ID = "E2"
                    Case 35
                        ID = "A3"
                    Case 36
                        ID = "64"
                    Case 37
                        ID = "25"
                    Case 38
                        ID = "A6"
                    Case 39
                        ID = "E7"
                    Case 40
                        ID = "A8"
                    Case 41
                        ID = "E9"
                    Case 42
                        ID = "6A"
                    Case 43
                        ID = "2B"
                    Case 44
                        ID = "EC"
                    Case 45
                        ID = "AD"
                    Case 46
                        ID = "2E"
                    Case 47
                        ID = "6F"
                    Case 48
                        ID = "F0"
                    Case 49
                        ID = "B1"
                    Case 50
                        ID = "32"
                    Case 51
                        ID = "73"
                    Case 52
                        ID = "B4"
                    Case 53
                        ID = "F5"
                    Case 54
                        ID = "76"
                    Case 55
                        ID = "37"
                    Case 56
                        ID = "78"
                    Case 57
                        ID = "39"
                    Case 58
                        ID = "BA"
                    Case 59
                        ID = "FB"
                    Case 60
                        ID = "3C"
                    Case 61
                        ID = "7D"
                    Case 62
                        ID = "FE"
                    Case 63
                        ID = "BF"
                End Select
                Return ID
            End Function

            ''' <summary>
            ''' Numeric form of the mapping in FixLINIDHex, e.g. 2 gives 0x42 (66). Inputs above 63
            ''' are returned unchanged.
            ''' </summary>
            Private Function FixLINID(Id As UInt32) As UInt32
                ' Id is passed ByVal, so the assignments below change only the local copy. The
                ' caller's variable keeps its value, and the mapped ID is available only through
                ' the return value.
                Select Case Id
                    Case 0
                        Id = 128
                    Case 1
                        Id = 193
                    Case 2
                        Id = 66
                    Case 3
                        Id = 3
                    Case 4
                        Id = 196
                    Case 5
                        Id = 133
                    Case 6
                        Id = 6
                    Case 7
                        Id = 71
                    Case 8
                        Id = 8
                    Case 9
                        Id = 73
                    Case 10
                        Id = 202
                    Case 11
                        Id = 139
                    Case 12
                        Id = 76
                    Case 13
                        Id = 13
                    Case 14
                        Id = 142
                    Case 15
                        Id = 207
                    Case 16
                        Id = 80
                    Case 17
                        Id = 17
                    Case 18
                        Id = 146
                    Case 19
                        Id = 211
                    Case 20
                        Id = 20
                    Case 21
                        Id = 85
                    Case 22
                        Id = 214
                    Case 23
                        Id = 151
                    Case 24
                        Id = 216
                    Case 25
                        Id = 153
                    Case 26
                        Id = 26
                    Case 27
                        Id = 91
                    Case 28
                        Id = 156
                    Case 29
                        Id = 221
                    Case 30
                        Id = 94
                    Case 31
                        Id = 31
                    Case 32
                        Id = 32
                    Case 33
                        Id = 97
                    Case 34
                        Id = 226
                    Case 35
                        Id = 163
                    Case 36
                        Id = 100
                    Case 37
                        Id = 37
                    Case 38
                        Id = 166
                    Case 39
                        Id = 231
                    Case 40
                        Id = 168
                    Case 41
                        Id = 233
                    Case 42
                        Id = 106
                    Case 43
                        Id = 43
                    Case 44
                        Id = 236
                    Case 45
                        Id = 173
                    Case 46
                        Id = 46
                    Case 47
                        Id = 111
                    Case 48
                        Id = 240
                    Case 49
                        Id = 177
                    Case 50
                        Id = 50
                    Case 51
                        Id = 115
                    Case 52
                        Id = 180
                    Case 53
                        Id = 245
                    Case 54
                        Id = 118
                    Case 55
                        Id = 55
                    Case 56
                        Id = 120
                    Case 57
                        Id = 57
                    Case 58
                        Id = 186
                    Case 59
                        Id = 251
                    Case 60
                        Id = 60
                    Case 61
                        Id = 125
                    Case 62
                        Id = 254
                    Case 63
                        Id = 191
                End Select
                Return Id
            End Function


            ''' <summary>
            ''' CheckLINID is the inverse of FixLINID: each of its 64 outputs maps back to the 0..63
            ''' value that produced it, so 193 gives 1 and 66 gives 2, and CheckLINID(FixLINID(x)) =
            ''' x for every x from 0 to 63. Any other value is returned unchanged, including 0..63
            ''' values that are not table outputs such as 0 or 2. A result of 63 or less therefore
            ''' does not by itself show that the input was a table value.
            ''' </summary>
            Public Function CheckLINID(Id As UInt32) As UInt32
                ' Table values that map to themselves, such as 3, 6 and 8, appear as identity
                ' cases, so they return the same number as an unmatched input would.
                Select Case Id
                    Case 128
                        Id = 0
                    Case 193
                        Id = 1
                    Case 66
                        Id = 2
                    Case 3
                        Id = 3
                    Case 196
                        Id = 4
                    Case 133
                        Id = 5
                    Case 6
                        Id = 6
                    Case 71
                        Id = 7
                    Case 8
                        Id = 8
                    Case 73
                        Id = 9
                    Case 202
                        Id = 10
                    Case 139
                        Id = 11
                    Case 76
                        Id = 12
                    Case 13
                        Id = 13
                    Case 142
                        Id = 14
                    Case 207
                        Id = 15
                    Case 80
                        Id = 16
                    Case 17
                        Id = 17
                    Case 146
                        Id = 18
                    Case 211
                        Id = 19
                    Case 20
                        Id = 20
                    Case 85
                        Id = 21
                    Case 214
                        Id = 22
                    Case 151
                        Id = 23
                    Case 216
                        Id = 24
                    Case 153
                        Id = 25
                    Case 26
                        Id = 26
                    Case 91
                        Id = 27
                    Case 156
                        Id = 28
                    Case 221
                        Id = 29
                    Case 94
                        Id = 30
                    Case 31
                        Id = 31
                    Case 32
                        Id = 32
                    Case 97
                        Id = 33
                    Case 226
                        Id = 34
                    Case 163
                        Id = 35
                    Case 100
                        Id = 36
                    Case 37
                        Id = 37
                    Case 166
                        Id = 38
                    Case 231
                        Id = 39
                    Case 168
                        Id = 40
                    Case 233
                        Id = 41
                    Case 106
                        Id = 42
                    Case 43
                        Id = 43
                    Case 236
                        Id = 44
                    Case 173
                        Id = 45
                    Case 46
                        Id = 46
                    Case 111
                        Id = 47
                    Case 240
                        Id = 48
                    Case 177
                        Id = 49
                    Case 50
                        Id = 50
                    Case 115
                        Id = 51
                    Case 180
                        Id = 52
                    Case 245
                        Id = 53
                    Case 118
                        Id = 54
                    Case 55
                        Id = 55
                    Case 120
                        Id = 56
                    Case 57
                        Id = 57
                    Case 186
                        Id = 58
                    Case 251
                        Id = 59
                    Case 60
                        Id = 60
                    Case 125
                        Id = 61
                    Case 254
                        Id = 62
                    Case 191
                        Id = 63
                End Select
                Return Id
            End Function

        End Structure

    End Class

End Class
