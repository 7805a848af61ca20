' Declares the data structures for GARVIDEX units: value and error records, shared numeric type
' codes, per-unit connection state with a command queue, relay commands, and per-port parameters.
' A caller sets GARVIDEXParametersStruct.Idx through Initialize and then calls FindAVTCOMPortIdx
' with a port name. That method searches Configuration.GARVIDEX for each unit offset of the DUT,
' then Configuration.GARVIDEXExtra. On a match it fills Port, OffsetOfDUTIdx, Channel.Type and
' ModelType, then calls SetChannelNoByPortIdxAndChannelType to turn the port index into a channel
' number for the configured model. AddToCommandsToSend queues work in
' GARVIDEXStruct.CommandsToSend, so that queue must be created before the first call.
Imports FarPoint.Win.Spread
Imports Microsoft.VisualBasic.FileIO

Partial Public Class ClassGARVIDEX

    Partial Public Structure ValueStruct

        ''' <summary>
        ''' The values run from 0 to 10 without gaps, so _Uint64D is 4 and _ETBCFWVer is 10.
        ''' DataTypeEnum and the outer ValueTypes line up with these positions.
        ''' </summary>
        Enum ValueTypes
            _Error
            _Double
            _int64
            _Uint64
            _Uint64D
            _Uint64H
            _String
            _Hex
            _State
            _ETBCCalDate
            _ETBCFWVer
        End Enum

        ''' <summary>
        ''' None is 0, so a default ErrorStruct already reads as no error before Initialize runs.
        ''' </summary>
        Enum ErrorTypes
            None
            FixedDataMismatch
            Decode
            Length
            Equation
            FileNameLength
            CheckSetValue_MinMax
            CheckSetValue_InvalidValue
            NAKReponse
            PLCRead
            PLCWrite
        End Enum

        Public Structure ErrorStruct
            Public Type As ErrorTypes
            Public Text As String
        End Structure

        ''' <summary>
        ''' Resets the value to an empty, unplaced state. ByteIdx and BitIdx use -1 as the
        ''' no-position marker, and Type 0 equals ValueTypes._Error.
        ''' </summary>
        Public Sub Initialize()
            Actual = ""
            PacketDecoded = ""
            Decoded = ""
            ByteIdx = -1
            BitIdx = -1
            Type = 0
            _Time = ""
            _Error = New ErrorStruct With {.Type = ValueStruct.ErrorTypes.None, .Text = ""}
        End Sub

    End Structure

    ' ValueStruct.Type codes at the positions of ValueStruct.ValueTypes (_Double 1, _int64 2, _Uint64 3, _Uint64H 5, _String 6, _State 8).
    Public Enum DataTypeEnum
        Unknown
        Number
        NumberD
        NumberU64
        ''' <summary>
        ''' Setting 5 explicitly leaves no member for 4 (_Uint64D). STRING through FWVERSION then
        ''' follow as 6 to 10, in step with _String through _ETBCFWVer.
        ''' </summary>
        NumberH = 5
        [STRING]
        HEX
        [ENUM]
        CalDate
        FWVERSION
    End Enum
    ' The same codes for DecodeByBit. HexAscii is compared with an EncodeAndDecodeTypes code.
    Public Enum ValueTypes
        Dbl = 1
        [Long]
        ''' <summary>
        ''' Dbl and Long take 1 and 2, 3 is skipped, and UINT64H follows as 5. Str is then 6, the
        ''' same value as ACK, so turning the number 6 back into a name cannot tell the two apart.
        ''' </summary>
        UINT64D = 4
        UINT64H
        Str
        ACK = 6
        Bool = 8
        HexAscii = TesterCommonFunctions.EncodeAndDecodeTypes.HEX
    End Enum

#Region "GARVIDEX"
    ''' <summary>
    ''' Holds the runtime state of one unit: connect and disconnect flags with their timers, the
    ''' outgoing command queue, initialization progress, the network address, and the CAN, LIN,
    ''' K-Line and relay sub-structures.
    ''' </summary>
    Public Structure GARVIDEXStruct

        Public MasterTimer As GARVIDEX_CommandContentStruct
        Public MasterTime As Double

        Public DeviceStatusFlg As Boolean

        Public PowerUpAttempedFlg As Boolean
        Public PowerUpConnectedFlg As Boolean

        Public DisconnectFlg As Boolean
        Public DisconnectedBySystemFlg As Boolean

        Public ConnectFlg As Boolean
        Public ConnectForceFlg As Boolean
        Public ConnectForceCnt As Integer
        Public ConnectForceCntMaxSeq As Integer
        Public isInConnect As Boolean

        Public ErrorMsg As String
        Public ErrorFlg As Boolean

        ''' <summary>
        ''' These Stopwatch fields are reference types and hold Nothing in a new structure, so each
        ''' must be assigned before it is started or read.
        ''' </summary>
        Public ConnectOnPowerupTimer As Stopwatch
        Public DisconnectedTimer As Stopwatch
        Public ConnectBetweenAttemptTimer As Stopwatch

        ''' <summary>
        ''' A non-generic Queue stores each CommandsToSendStruct boxed, so whatever removes items
        ''' must cast them back to CommandsToSendStruct.
        ''' </summary>
        Public CommandsToSend As Queue
        Public CommandsInBetweenTimer As Stopwatch
        ''' <summary>
        ''' One queued transmission: the target port parameters, the raw bytes with the count to
        ''' send, a description, an error code, and a delay to wait after sending.
        ''' </summary>
        Public Structure CommandsToSendStruct

            Public GARVIDEX As GARVIDEXParametersStruct
            Public sendBytes() As Byte
            Public NoOfBytesToSend As Integer
            Public Description As String
            Public ErrCode As ErrorCode
            Public DelayTimeAfterSend As Double

        End Structure

        Public SendInitializeFlg As Boolean
        Public InitializedFlg As Boolean
        Public IsInitializingFlg As Boolean
        Public InitializeRcvMsgFlg As Boolean
        Public InitializeRcvMsgTimer As Stopwatch

        Public Altered As Boolean
        Public SendUpdate As Boolean

        Public IPAddress As String
        Public IPPort As Integer
        Public nwIsCreated As Boolean

        Public COMHandler As ClassCOMHandler

        Public CAN() As CANStruct
        Public LIN() As LINStruct
        Public KLINE As KLINEStruct
        Public Relay As RelayStruct
        ''' <summary>
        ''' Pairs the on and off commands for the relay with its last known state and an Update
        ''' request flag.
        ''' </summary>
        Public Structure RelayStruct

            Public CommandOn As GARVIDEX_CommandContentStruct
            Public CommandOff As GARVIDEX_CommandContentStruct

            Public State As RelayStatetypes

            Public Update As Boolean

            ''' <summary>
            ''' These are default relay command settings: the on and off byte strings differ only in
            ''' the third byte, and both target the GARVIDEX423 model.
            ''' </summary>
            Structure Defaults
                Public Const On_CommandString As String = "53 05 01 00"
                Public Const On_CommandType As CommandTypes = CommandTypes._String
                Public Const On_ModelTypes As String = "GARVIDEX423"
                Public Const On_ReplaceNames As String = ""
                Public Const On_ReplaceNamesValues As String = ""
                Public Const Off_CommandString As String = "53 05 00 00"
                Public Const Off_CommandType As CommandTypes = CommandTypes._String
                Public Const Off_ModelTypes As String = "GARVIDEX423"
                Public Const Off_ReplaceNames As String = ""
                Public Const Off_ReplaceNamesValues As String = ""
            End Structure

            ''' <summary>
            ''' Off is 0, so a newly created RelayStruct reports its relay as off.
            ''' </summary>
            Enum RelayStatetypes
                Off
                [On_]
            End Enum

        End Structure

        Public CommandProcessingTimeout As Boolean
        Public CommandProcessingTimeoutReceived As Boolean
        Public CommandProcessingTimeoutTimer As Stopwatch
        Public CommandProcessingTimeoutTime As Double

        ''' <summary>
        ''' Builds a CommandsToSendStruct and appends it to the end of CommandsToSend, so commands
        ''' leave in the order they were added. A Nothing Description throws at Replace, and a
        ''' Nothing CommandsToSend throws at Enqueue.
        ''' </summary>
        Public Sub AddToCommandsToSend(GARVIDEX As GARVIDEXParametersStruct, sendBytes() As Byte, NoOfBytesToSend As Integer, Description As String, ErrCode As ErrorCode, Optional DelayTimeAfterSend As Double = 0)

            Dim Struct As New CommandsToSendStruct

            Struct.GARVIDEX = GARVIDEX
            ' Only the array reference is stored, so changes the caller makes to sendBytes after
            ' queuing also change the queued command.
            Struct.sendBytes = sendBytes
            Struct.NoOfBytesToSend = NoOfBytesToSend
            ' Commas become semicolons, so "Set CAN, ch 1" is stored as "Set CAN; ch 1" and the
            ' description never contains a comma.
            Struct.Description = Description.Replace(",", ";")
            Struct.ErrCode = ErrCode
            Struct.DelayTimeAfterSend = DelayTimeAfterSend

            CommandsToSend.Enqueue(Struct)

        End Sub

    End Structure

    ''' <summary>
    ''' Describes one port of a unit. Idx indexes the first dimension of Configuration.GARVIDEX, or
    ''' Configuration.GARVIDEXExtra once an extra-unit port matches. OffsetOfDUTIdx is the unit
    ''' offset within the DUT, with -1 for an extra unit or for no match yet.
    ''' </summary>
    Public Structure GARVIDEXParametersStruct

        Public Idx As Integer

        Public OffsetOfDUTIdx As Integer

        Public ModelType As GARVIDEXModelTypes
        Public Msg As MsgStruct
        Public Channel As ChannelStruct

        Public Enabled As Boolean
        Public ContentUpdated As Boolean

        Public SpecialMsg As SpecialMsgStruct

        Public _423 As _423Struct

        Public Port As GARVIDEXParametersPortStruct
        Public Structure GARVIDEXParametersPortStruct

            Public Enabled As Boolean
            Public Idx As Integer
            Public Name As String
            Public Use As Boolean

            Public Sub Initialize()

                Enabled = False
                Idx = -1
                Name = ""
                Use = False

            End Sub

        End Structure

        Public Structure MsgStruct

            Public No As Integer

            Public Sub Initialize()

                No = -1

            End Sub

        End Structure

        Public Structure ChannelStruct

            Public No As Integer
            Public Type As ChannelTypes

            Public Sub Initialize()

                No = -1
                Type = ChannelTypes.NONE

            End Sub

        End Structure

        Public Structure SpecialMsgStruct

            Public _Type As Integer
            Public Extra As String

            Public Sub Initialize()

                _Type = 0
                Extra = ""

            End Sub

        End Structure

        ''' <summary>
        ''' Puts every sub-structure into its not-found state. Port.Idx becomes -1, so a call to
        ''' SetChannelNoByPortIdxAndChannelType before a successful lookup leaves Channel.No at -1.
        ''' </summary>
        Public Sub Initialize(GARVIDEXIdx As Integer)

            Idx = GARVIDEXIdx
            OffsetOfDUTIdx = -1

            Msg = New MsgStruct
            Msg.Initialize()

            ModelType = GARVIDEXModelTypes.None
            Channel = New ChannelStruct
            Channel.Initialize()

            Enabled = False

            ContentUpdated = False

            SpecialMsg = New SpecialMsgStruct
            SpecialMsg.Initialize()

            ' _423 is not replaced with a new structure; only EDL and BRS are reset to NA.
            _423.EDL = EDL.NA
            _423.BRS = BRS.NA

            Port = New GARVIDEXParametersPortStruct
            Port.Initialize()

        End Sub

        Public Sub SetChannelNoByPortIdxAndChannelType(ChannelType As ChannelTypes)

            ' Resetting first means that any model, type and port combination with no entry below
            ' leaves Channel.No at -1.
            Channel.No = -1

            ' OffsetOfDUTIdx picks the branch. A value of 0 or more means a per-DUT unit using
            ' Configuration.GARVIDEXModelType. A value of -1, with extra units configured, means an
            ' extra unit using Configuration.GARVIDEXExtraModelType. Any other case leaves Channel.No
            ' at -1.
            If Idx >= 0 AndAlso OffsetOfDUTIdx >= 0 Then

                ' The same model can map differently here and in the extra-unit branch below: for
                ' GARVIDEX423, LIN port 0 gives channel 7 here but 5 there, and port 1 gives 5 here but
                ' 7 there.
                If Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                    ' For example, on a GARVIDEX843 or GARVIDEX853, CAN port 1 maps to channel 4
                    ' and LIN port 0 maps to channel 5. Any other port index leaves -1.
                    If ChannelType = ChannelTypes.CAN Then
                        If Port.Idx = 0 Then
                            Channel.No = 0
                        ElseIf Port.Idx = 1 Then
                            Channel.No = 4
                        End If
                    ElseIf ChannelType = ChannelTypes.LIN Then
                        If Port.Idx = 0 Then
                            Channel.No = 5
                        ElseIf Port.Idx = 1 Then
                            Channel.No = 7
                        End If
                    ElseIf ChannelType = ChannelTypes.KLINE Then
                        If Port.Idx = 0 Then
                            Channel.No = 6
                        End If
                    End If
                ElseIf Configuration.GARVIDEXModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                    If ChannelType = ChannelTypes.CAN Then
                        ' CAN ports 0 to 3 map straight to channels 0 to 3, so port 2 gives
                        ' channel 2. A Port.Idx of -1 also passes this test but just copies -1.
                        If Port.Idx <= 3 Then
                            Channel.No = Port.Idx
                        End If
                    ElseIf ChannelType = ChannelTypes.LIN Then
                        If Port.Idx = 0 Then
                            Channel.No = 7
                        ElseIf Port.Idx = 1 Then
                            Channel.No = 5
                        ElseIf Port.Idx = 2 Then
                            ' LIN ports 2 to 7 map to channels 10 to 15, which is the port index
                            ' plus 8.
                            Channel.No = 10
                        ElseIf Port.Idx = 3 Then
                            Channel.No = 11
                        ElseIf Port.Idx = 4 Then
                            Channel.No = 12
                        ElseIf Port.Idx = 5 Then
                            Channel.No = 13
                        ElseIf Port.Idx = 6 Then
                            Channel.No = 14
                        ElseIf Port.Idx = 7 Then
                            Channel.No = 15
                        End If
                    ElseIf ChannelType = ChannelTypes.KLINE Then
                        If Port.Idx = 0 Then
                            Channel.No = 6
                        End If
                    End If
                End If
            ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso Idx >= 0 AndAlso OffsetOfDUTIdx = -1 Then
                ' The extra-unit GARVIDEX423 mapping covers only LIN ports 0 and 1. Higher LIN
                ' ports that are valid for a per-DUT unit leave -1 here.
                If Configuration.GARVIDEXExtraModelType = GARVIDEXModelTypes.GARVIDEX843 OrElse Configuration.GARVIDEXExtraModelType = GARVIDEXModelTypes.GARVIDEX853 Then
                    If ChannelType = ChannelTypes.CAN Then
                        If Port.Idx = 0 Then
                            Channel.No = 0
                        ElseIf Port.Idx = 1 Then
                            Channel.No = 4
                        End If
                    ElseIf ChannelType = ChannelTypes.LIN Then
                        If Port.Idx = 0 Then
                            Channel.No = 5
                        ElseIf Port.Idx = 1 Then
                            Channel.No = 7
                        End If
                    ElseIf ChannelType = ChannelTypes.KLINE Then
                        If Port.Idx = 0 Then
                            Channel.No = 6
                        End If
                    End If
                ElseIf Configuration.GARVIDEXExtraModelType = GARVIDEXModelTypes.GARVIDEX423 Then
                    If ChannelType = ChannelTypes.CAN Then
                        If Port.Idx <= 3 Then
                            Channel.No = Port.Idx
                        End If
                    ElseIf ChannelType = ChannelTypes.LIN Then
                        If Port.Idx = 0 Then
                            Channel.No = 5
                        ElseIf Port.Idx = 1 Then
                            Channel.No = 7
                        End If
                    ElseIf ChannelType = ChannelTypes.KLINE Then
                        If Port.Idx = 0 Then
                            Channel.No = 6
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns True at the first port whose name matches. For each unit offset j, it checks
        ''' CAN, then LIN, then K-Line, and extra-unit CAN ports come last. On False, Port.Enabled
        ''' and Port.Use are False and the other fields keep their earlier values.
        ''' </summary>
        Public Function FindAVTCOMPortIdx(PortNameToFind As String) As Boolean

            Port.Enabled = False
            Port.Use = False

            If Configuration.GARVIDEXCnt > 0 Then

                'remove OBDIIEmIss for COMPort
                If PortNameToFind.Contains(";") Then
                    ' InStr is 1-based, so 1 is subtracted. For "COM3;X", InStr gives 5 and
                    ' Substring(0, 4) gives "COM3".
                    PortNameToFind = PortNameToFind.Substring(0, InStr(PortNameToFind, ";") - 1)
                End If

                ' Guards the first dimension of Configuration.GARVIDEX. The test on j below guards
                ' the second, so NoOfAVTsPerDut can exceed the array without an index error.
                If Idx >= 0 AndAlso Not IsNothing(Configuration.GARVIDEX) AndAlso Idx < Configuration.GARVIDEX.GetLength(0) Then

                    For j As Integer = 0 To Configuration.NoOfAVTsPerDut - 1

                        If j < Configuration.GARVIDEX.GetLength(1) Then

                            For i As Integer = 0 To Configuration.NoOfCANPortsPerGARVIDEX - 1

                                ' The Nothing and length checks let NoOfCANPortsPerGARVIDEX exceed
                                ' the actual CAN array without throwing.
                                If Not IsNothing(Configuration.GARVIDEX(Idx, j).CAN) AndAlso i < Configuration.GARVIDEX(Idx, j).CAN.Length AndAlso PortNameToFind = Configuration.GARVIDEX(Idx, j).CAN(i).PortName Then

                                    Port.Name = Configuration.GARVIDEX(Idx, j).CAN(i).PortName
                                    ' OffsetOfDUTIdx and Port.Idx must be set before the call
                                    ' below, because the channel mapping reads both of them.
                                    OffsetOfDUTIdx = j
                                    Port.Idx = i

                                    Channel.Type = ClassGARVIDEX.ChannelTypes.CAN
                                    SetChannelNoByPortIdxAndChannelType(ClassGARVIDEX.ChannelTypes.CAN)
                                    ModelType = Configuration.GARVIDEXModelType

                                    Port.Enabled = Configuration.GARVIDEX(Idx, j).CAN(i).Enabled
                                    Port.Use = Configuration.GARVIDEX(Idx, j).CAN(i).Use

                                    Return True

                                End If

                            Next

                            For i As Integer = 0 To Configuration.NoOfLINPortsPerGARVIDEX - 1

                                If Not IsNothing(Configuration.GARVIDEX(Idx, j).LIN) AndAlso i < Configuration.GARVIDEX(Idx, j).LIN.Length AndAlso PortNameToFind = Configuration.GARVIDEX(Idx, j).LIN(i).PortName Then

                                    Port.Name = Configuration.GARVIDEX(Idx, j).LIN(i).PortName
                                    OffsetOfDUTIdx = j
                                    Port.Idx = i

                                    Channel.Type = ClassGARVIDEX.ChannelTypes.LIN
                                    SetChannelNoByPortIdxAndChannelType(ClassGARVIDEX.ChannelTypes.LIN)
                                    ModelType = Configuration.GARVIDEXModelType

                                    Port.Enabled = Configuration.GARVIDEX(Idx, j).LIN(i).Enabled
                                    Port.Use = Configuration.GARVIDEX(Idx, j).LIN(i).Use

                                    Return True

                                End If

                            Next

                            ' Unlike CAN and LIN, the K-Line entry has no Nothing check, and its
                            ' port index is always 0.
                            If PortNameToFind = Configuration.GARVIDEX(Idx, j).KLINE.PortName Then

                                Port.Name = Configuration.GARVIDEX(Idx, j).KLINE.PortName
                                OffsetOfDUTIdx = j
                                Port.Idx = 0

                                Channel.Type = ClassGARVIDEX.ChannelTypes.KLINE
                                SetChannelNoByPortIdxAndChannelType(ClassGARVIDEX.ChannelTypes.KLINE)
                                ModelType = Configuration.GARVIDEXModelType

                                Port.Enabled = Configuration.GARVIDEX(Idx, j).KLINE.Enabled
                                Port.Use = Configuration.GARVIDEX(Idx, j).KLINE.Use

                                Return True

                            End If

                        End If

                    Next

                End If

                ' Only CAN ports of extra units are matched. This loop runs even when Idx is out
                ' of range for Configuration.GARVIDEX, but only when GARVIDEXCnt > 0.
                For zz As Integer = 0 To Configuration.GARVIDEXExtraCnt - 1

                    For i As Integer = 0 To Configuration.NoOfCANPortsPerExtraGARVIDEX - 1

                        If Not IsNothing(Configuration.GARVIDEXExtra(zz).CAN) AndAlso i < Configuration.GARVIDEXExtra(zz).CAN.Length AndAlso PortNameToFind = Configuration.GARVIDEXExtra(zz).CAN(i).PortName Then

                            Port.Name = Configuration.GARVIDEXExtra(zz).CAN(i).PortName
                            ' Setting -1 before the mapping call sends it to the extra-unit
                            ' branch. That branch is reachable because this loop runs only while
                            ' GARVIDEXExtraCnt is above 0.
                            OffsetOfDUTIdx = -1
                            ' Idx is overwritten with the extra-unit index, so after this match it
                            ' no longer indexes Configuration.GARVIDEX.
                            Idx = zz
                            Port.Idx = i

                            Channel.Type = ClassGARVIDEX.ChannelTypes.CAN
                            SetChannelNoByPortIdxAndChannelType(ClassGARVIDEX.ChannelTypes.CAN)
                            ModelType = Configuration.GARVIDEXExtraModelType

                            Port.Enabled = Configuration.GARVIDEXExtra(zz).CAN(i).Enabled
                            Port.Use = Configuration.GARVIDEXExtra(zz).CAN(i).Use

                            Return True

                        End If

                    Next

                Next

            End If

            ' Reached when GARVIDEXCnt is 0 or no configured port name equals PortNameToFind.
            Return False

        End Function

    End Structure

    ''' <summary>
    ''' The constructor initializes the Msg structure field in place with the given unit index.
    ''' </summary>
    Public Class ClassCOMMessage
        Public Msg As ClassCOMHandler.MsgCommandsAndSignalsParametersStruct
        Public Sub New(GARVIDEXIdx As Integer)
            Msg.Initialize(GARVIDEXIdx)
        End Sub
    End Class

#Region "COMHandler"

    Partial Public Class ClassCOMHandler

        'copy of Index
        Public _GARVIDEXExtraIdx As Integer

        'COm Msg Param
        Public _CAN As MsgCmdParametersStruct
        Public _LIN As MsgCmdParametersStruct

#Region "DisplayMsgCOMMessage"

        Const DisplayMsgCOMQueueMaxCount As Integer = 10000
        Dim DisplayMsgCOMQueue As Queue

#End Region

#Region "DisplayAVTCMDMessageTraffic"

        Const DisplayAVTCMDMessageTrafficQueueMaxCount As Integer = 10000
        Dim DisplayAVTCMDMessageTrafficQueue As Queue

#End Region

        ''' <summary>
        ''' The TCP connection and the network stream taken from it are kept privately, next to the
        ''' read and write thread records.
        ''' </summary>
        Private _Client As System.Net.Sockets.TcpClient
        Private _Port As System.Net.Sockets.NetworkStream

        Private _RThread As RWThreadStruct
        Private _WThread As RWThreadStruct

#Region "DBConfigurationStruct"

#End Region

    End Class
#End Region

#End Region

End Class
