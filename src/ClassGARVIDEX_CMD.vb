' Declares the data shapes used to drive GARVIDEX devices over LIN and K-Line: command slots,
' per-link settings, error codes and indexing enums. Default LIN commands sit in
' Defaults_LIN_CMDStruct in groups of five constants that share a prefix: a command string with
' angle-bracket placeholders, its command type, the models it applies to, the placeholder names to
' fill and their default fill values. ReplaceNamesStruct holds the placeholder text as constants,
' so code can match placeholders without literals. LIN_CMDStruct and LINStruct hold
' GARVIDEX_CommandContentStruct slots named after those prefixes, while several enums take their
' numbers from other enums, so their values must stay in step.
Partial Public Class ClassGARVIDEX
    ''' <summary>
    ''' Each field holds one device command. The GARVIDEX853 Channel5 and GARVIDEX423 baud variants are kept
    ''' apart because their command strings have different layouts.
    ''' </summary>
    Public Structure LIN_CMDStruct
        ''' <summary>
        ''' Four baud slots per model family (2400, 9600, 19200 and a user divisor) match the BAUD_*
        ''' constant groups in Defaults_LIN_CMDStruct; the PeriodicEnable group there has no slot in
        ''' this structure.
        ''' </summary>
        Dim BAUD_2400_GARVIDEX853_Channel5 As GARVIDEX_CommandContentStruct
        Dim BAUD_9600_GARVIDEX853_Channel5 As GARVIDEX_CommandContentStruct
        Dim BAUD_19200_GARVIDEX853_Channel5 As GARVIDEX_CommandContentStruct
        Dim BAUD_USER_GARVIDEX853_Channel5 As GARVIDEX_CommandContentStruct
        Dim BAUD_2400_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim BAUD_9600_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim BAUD_19200_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim BAUD_USER_GARVIDEX423 As GARVIDEX_CommandContentStruct
        ''' <summary>
        ''' Slots without a model suffix (ChecksumType, EnableInformIDOnlyByte, SendRcvCksumToHost,
        ''' SetRcvBufferTimeout, PaddingByte) map to constant groups whose ModelTypes name all three
        ''' models.
        ''' </summary>
        Dim ChecksumType As GARVIDEX_CommandContentStruct
        Dim SetMaximumFrameTime_GARVIDEX853_Channel5 As GARVIDEX_CommandContentStruct
        Dim SetP4time_GARVIDEX853_Channel5 As GARVIDEX_CommandContentStruct
        Dim DisableReceiveIDbytePositioning_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim EnableInformIDOnlyByte As GARVIDEX_CommandContentStruct
        Dim SendRcvCksumToHost As GARVIDEX_CommandContentStruct
        Dim SetRcvBufferTimeout As GARVIDEX_CommandContentStruct
        Dim PeriodicGroup1Op_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim EnableLINOperations_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim PaddingByte As GARVIDEX_CommandContentStruct
    End Structure
    ''' <summary>
    ''' K-Line has a single BaudRate slot rather than one per rate. RcvBuffTimeoutms keeps the
    ''' timeout as a plain Integer beside its command slot. ReplaceNamesStruct has KLINE_BaudRate2
    ''' and KLINE_RcvBuffTimeoutCmd1 placeholders whose names match these two commands.
    ''' </summary>
    Public Structure KLINE_CMDStruct
        Dim Mode As GARVIDEX_CommandContentStruct
        Dim BaudRate As GARVIDEX_CommandContentStruct
        Dim RcvBuffTimeoutCmd As GARVIDEX_CommandContentStruct
        Dim RcvBuffTimeoutms As Integer
        Dim XmitCKSumState As GARVIDEX_CommandContentStruct
        Dim RcvrCKSumState As GARVIDEX_CommandContentStruct
    End Structure
    ''' <summary>
    ''' Every CommandType here is CommandTypes._String. ModelTypes joins model names with " , ", but
    ''' the one multi-name ReplaceNames value uses a bare comma, so splitting either on the comma
    ''' and trimming handles both.
    ''' </summary>
    Public Structure Defaults_LIN_CMDStruct
        ''' <summary>
        ''' The GARVIDEX853 baud commands carry no &lt;Channel1&gt;. The rate code follows "50" directly,
        ''' unlike the GARVIDEX423 forms further down.
        ''' </summary>
        Const BAUD_2400_GARVIDEX853_Channel5_CommandString As String = "5x 50 01"
        Const BAUD_2400_GARVIDEX853_Channel5_CommandType As CommandTypes = CommandTypes._String
        Const BAUD_2400_GARVIDEX853_Channel5_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Const BAUD_2400_GARVIDEX853_Channel5_ReplaceNames As String = ""
        Const BAUD_2400_GARVIDEX853_Channel5_ReplaceNamesValues_Default As String = ""
        Const BAUD_9600_GARVIDEX853_Channel5_CommandString As String = "5x 50 02"
        Const BAUD_9600_GARVIDEX853_Channel5_CommandType As CommandTypes = CommandTypes._String
        Const BAUD_9600_GARVIDEX853_Channel5_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Const BAUD_9600_GARVIDEX853_Channel5_ReplaceNames As String = ""
        Const BAUD_9600_GARVIDEX853_Channel5_ReplaceNamesValues_Default As String = ""
        Const BAUD_19200_GARVIDEX853_Channel5_CommandString As String = "5x 50 03"
        Const BAUD_19200_GARVIDEX853_Channel5_CommandType As CommandTypes = CommandTypes._String
        Const BAUD_19200_GARVIDEX853_Channel5_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Const BAUD_19200_GARVIDEX853_Channel5_ReplaceNames As String = ""
        Const BAUD_19200_GARVIDEX853_Channel5_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' This is the only GARVIDEX853 baud form that takes a value. Rate code 04 is followed by
        ''' the divisor placeholder, whose default is empty, so the placeholder stays unfilled
        ''' unless a divisor is supplied.
        ''' </summary>
        Const BAUD_USER_GARVIDEX853_Channel5_CommandString As String = "5x 50 04 <LINBaudDivisorLoad2>"
        Const BAUD_USER_GARVIDEX853_Channel5_CommandType As CommandTypes = CommandTypes._String
        Const BAUD_USER_GARVIDEX853_Channel5_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Const BAUD_USER_GARVIDEX853_Channel5_ReplaceNames As String = "<LINBaudDivisorLoad2>"
        Const BAUD_USER_GARVIDEX853_Channel5_ReplaceNamesValues_Default As String = ""

        ''' <summary>
        ''' This is the only GARVIDEX853-only command with a non-empty default ("2E"), so it can be
        ''' filled without user input.
        ''' </summary>
        Const SetMaximumFrameTime_GARVIDEX853_Channel5_CommandString As String = "5x 52 <LIN_SetMaximumFrameTime1>"
        Const SetMaximumFrameTime_GARVIDEX853_Channel5_CommandType As CommandTypes = CommandTypes._String
        Const SetMaximumFrameTime_GARVIDEX853_Channel5_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Const SetMaximumFrameTime_GARVIDEX853_Channel5_ReplaceNames As String = "<LIN_SetMaximumFrameTime1>"
        Const SetMaximumFrameTime_GARVIDEX853_Channel5_ReplaceNamesValues_Default As String = "2E"

        Const SetP4time_GARVIDEX853_Channel5_CommandString As String = "5x 27 02"
        Const SetP4time_GARVIDEX853_Channel5_CommandType As CommandTypes = CommandTypes._String
        Const SetP4time_GARVIDEX853_Channel5_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Const SetP4time_GARVIDEX853_Channel5_ReplaceNames As String = ""
        Const SetP4time_GARVIDEX853_Channel5_ReplaceNamesValues_Default As String = ""

        ''' <summary>
        ''' The string contains &lt;Channel1&gt;, yet ReplaceNames is empty. Nowhere in this
        ''' structure do &lt;Channel1&gt; or &lt;Channel_5&gt; appear in a ReplaceNames value, so
        ''' code that fills only the listed names leaves the channel placeholders in place.
        ''' </summary>
        Const DisableReceiveIDbytePositioning_GARVIDEX853_CommandString As String = "5x 28 <Channel1> 00"
        Const DisableReceiveIDbytePositioning_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Const DisableReceiveIDbytePositioning_GARVIDEX853_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Const DisableReceiveIDbytePositioning_GARVIDEX853_ReplaceNames As String = ""
        Const DisableReceiveIDbytePositioning_GARVIDEX853_ReplaceNamesValues_Default As String = ""

        ''' <summary>
        ''' Despite the GARVIDEX853 suffix, ModelTypes here also lists GARVIDEX423.
        ''' </summary>
        Const PeriodicGroup1Op_GARVIDEX853_CommandString As String = "7x 0C <Channel1> 01 01"
        Const PeriodicGroup1Op_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Const PeriodicGroup1Op_GARVIDEX853_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Const PeriodicGroup1Op_GARVIDEX853_ReplaceNames As String = ""
        Const PeriodicGroup1Op_GARVIDEX853_ReplaceNamesValues_Default As String = ""

        ''' <summary>
        ''' The GARVIDEX423 forms insert &lt;Channel1&gt; before the rate code, so they take one more
        ''' token than the matching GARVIDEX853 strings.
        ''' </summary>
        Const BAUD_2400_GARVIDEX423_CommandString As String = "5x 50 <Channel1> 01"
        Const BAUD_2400_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Const BAUD_2400_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Const BAUD_2400_GARVIDEX423_ReplaceNames As String = ""
        Const BAUD_2400_GARVIDEX423_ReplaceNamesValues_Default As String = ""
        Const BAUD_9600_GARVIDEX423_CommandString As String = "5x 50 <Channel1> 02"
        Const BAUD_9600_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Const BAUD_9600_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Const BAUD_9600_GARVIDEX423_ReplaceNames As String = ""
        Const BAUD_9600_GARVIDEX423_ReplaceNamesValues_Default As String = ""
        Const BAUD_19200_GARVIDEX423_CommandString As String = "5x 50 <Channel1> 03"
        Const BAUD_19200_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Const BAUD_19200_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Const BAUD_19200_GARVIDEX423_ReplaceNames As String = ""
        Const BAUD_19200_GARVIDEX423_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' Here the divisor takes the place of the rate code byte, whereas the GARVIDEX853 user form
        ''' puts it after "04".
        ''' </summary>
        Const BAUD_USER_GARVIDEX423_CommandString As String = "5x 50 <Channel1> <LINBaudDivisorLoad2>"
        Const BAUD_USER_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Const BAUD_USER_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Const BAUD_USER_GARVIDEX423_ReplaceNames As String = "<LINBaudDivisorLoad2>"
        Const BAUD_USER_GARVIDEX423_ReplaceNamesValues_Default As String = ""

        ''' <summary>
        ''' Listed for GARVIDEX423 alone, like the four GARVIDEX423 baud groups above it.
        ''' </summary>
        Const EnableLINOperations_GARVIDEX423_CommandString As String = "5x 69 <Channel1> 01"
        Const EnableLINOperations_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Const EnableLINOperations_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Const EnableLINOperations_GARVIDEX423_ReplaceNames As String = ""
        Const EnableLINOperations_GARVIDEX423_ReplaceNamesValues_Default As String = ""

        ''' <summary>
        ''' The three groups from here share one layout: an opcode, then &lt;Channel1&gt;, then a
        ''' fixed 01 or 03 argument. All three list every model and need no fill value beyond the
        ''' channel.
        ''' </summary>
        Const EnableInformIDOnlyByte_CommandString As String = "5x 66 <Channel1> 01"
        Const EnableInformIDOnlyByte_CommandType As CommandTypes = CommandTypes._String
        Const EnableInformIDOnlyByte_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Const EnableInformIDOnlyByte_ReplaceNames As String = ""
        Const EnableInformIDOnlyByte_ReplaceNamesValues_Default As String = ""
        Const SendRcvCksumToHost_CommandString As String = "5x 01 <Channel1> 01"
        Const SendRcvCksumToHost_CommandType As CommandTypes = CommandTypes._String
        Const SendRcvCksumToHost_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Const SendRcvCksumToHost_ReplaceNames As String = ""
        Const SendRcvCksumToHost_ReplaceNamesValues_Default As String = ""
        Const SetRcvBufferTimeout_CommandString As String = "5x 02 <Channel1> 03"
        Const SetRcvBufferTimeout_CommandType As CommandTypes = CommandTypes._String
        Const SetRcvBufferTimeout_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Const SetRcvBufferTimeout_ReplaceNames As String = ""
        Const SetRcvBufferTimeout_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' The whole command is the placeholder itself, so filling it with the 00 default gives
        ''' just 00. LINStruct keeps PaddingEnFlg beside the matching PaddingByte slot.
        ''' </summary>
        Const PaddingByte_CommandString As String = "<PaddingByte1>"
        Const PaddingByte_CommandType As CommandTypes = CommandTypes._String
        Const PaddingByte_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Const PaddingByte_ReplaceNames As String = "<PaddingByte1>"
        Const PaddingByte_ReplaceNamesValues_Default As String = "00"
        ''' <summary>
        ''' &lt;Channel_5&gt; follows a literal 0 with no space, so the channel value joins that 0
        ''' into one token. It is not in ReplaceNames. The two names that are listed share one empty
        ''' default rather than having one default each.
        ''' </summary>
        Const PeriodicEnable_CommandString As String = "7x 1A 0<Channel_5> <PeriodicMsgNo1> <PeriodicMode1>"
        Const PeriodicEnable_CommandType As CommandTypes = CommandTypes._String
        Const PeriodicEnable_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Const PeriodicEnable_ReplaceNames As String = "<PeriodicMsgNo1>,<PeriodicMode1>"
        Const PeriodicEnable_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' Apart from PaddingByte, this is the only group without a model suffix that has a
        ''' non-empty default. Filling with 01 gives "5x 5A &lt;Channel1&gt; 01", which is complete
        ''' once the channel is filled.
        ''' </summary>
        Const ChecksumType_CommandString As String = "5x 5A <Channel1> <LINCheckSumType1>"
        Const ChecksumType_CommandType As CommandTypes = CommandTypes._String
        Const ChecksumType_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Const ChecksumType_ReplaceNames As String = "<LINCheckSumType1>"
        Const ChecksumType_ReplaceNamesValues_Default As String = "01"
        ''' <summary>
        ''' The one constant outside the five-per-command pattern, held as a Double with no unit
        ''' given.
        ''' </summary>
        Const COMTimeout_Default As Double = 30
    End Structure
    ''' <summary>
    ''' NA comes first with value 0, then NON_CANFD = 1 and CANFD = 2.
    ''' </summary>
    Public Enum EDL
        NA
        NON_CANFD
        CANFD
    End Enum
    ''' <summary>
    ''' EncodeDecodeByType is an Integer rather than an EncodeDecodeByTypes, so any number can be
    ''' stored; a new instance holds 0, which is Normal.
    ''' </summary>
    Public Structure EncodeDecodeParametersStruct
        Dim ByteIdx As Integer
        Dim StartBit As Integer
        Dim startByteCnt As Integer
        Dim EncodeDecodeByType As Integer
        Dim LastByteIdx As Integer
    End Structure
    ' EncodeDecodeByType values: the encoders test 2 and leave 1, as TesterCommonFunctions.EncodeDecodeByTypes.
    Public Enum EncodeDecodeByTypes
        Normal
        ByPosition
        Bit
        ByField = 2
    End Enum
    Public Enum EncodeDecodeBy
        Undefined
    End Enum
    ''' <summary>
    ''' ASCII takes its number from TesterCommonFunctions.EncodeAndDecodeTypes, so casts between the
    ''' two enums keep ASCII aligned, while Unknown is 0 here.
    ''' </summary>
    Public Enum EncodeDecodeTypes
        Unknown
        ASCII = TesterCommonFunctions.EncodeAndDecodeTypes.ASCII
    End Enum
    ''' <summary>
    ''' Carries one error report: the routine name, a message format and message text, the numeric
    ''' code, a retry count and the exception as a String.
    ''' </summary>
    Public Structure ErrorCode
        Dim SubRoutine As String
        Dim MessageFormat As String
        Dim Code As Integer
        Dim Message As String
        Dim RetryCount As Integer
        Dim ex As String
    End Structure
    ' Codes of ErrorMessages Code.Ctrl.GARVIDEX: E30xx "GARVIDEX Network" (as SendGARVIDEXMessageNormal), E36xx "CAN CMD".
    Public Enum ErrorCodes
        NONE = 0
        NoError_ = 0
        ErrorSetGARVIDEXRelay = -3004
        ErrorClearCounters = -3004
        ErrorWriteSocket = -3005
        ErrorInitializeCom = -3006
        ErrorInitializeExtraCom = -3007
        ErrorReconnectGARVIDEX = -3008
        GARVIDEXSendCommand = -3630
    End Enum
    ''' <summary>
    ''' Kept apart from ErrorCodes but numbered in the same negative E36xx range as
    ''' GARVIDEXSendCommand.
    ''' </summary>
    Public Enum GARVIDEXErrorCodes
        CAN_Comm_Err_Master = -3645
        CAN_BadArgument = -3646
    End Enum
    ''' <summary>
    ''' COMLossTimer is a Stopwatch reference and is Nothing in a new instance until one is created.
    ''' Copying the structure copies that reference, so both copies time with the same Stopwatch.
    ''' </summary>
    Public Structure KLINEStruct
        Dim Use As Boolean
        Dim Enabled As Boolean
        Dim PortName As String
        Dim BaudRateCMD As String
        Dim COMLoss As Boolean
        Dim COMLossTimer As Stopwatch
        Dim COMLossTime As Double
    End Structure
    ''' <summary>
    ''' Holds one baud slot per model family, against four rate variants per family in
    ''' LIN_CMDStruct, plus most of that structure's other command slots; SendRcvCksumToHost has no
    ''' slot here.
    ''' </summary>
    Public Structure LINStruct
        Dim Use As Boolean
        Dim Enabled As Boolean
        Dim Update As Boolean
        Dim PortName As String
        Dim BaudRate_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim BaudRate_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim ChecksumType As GARVIDEX_CommandContentStruct
        Dim SetMaximumFrameTime_GARVIDEX853_Channel5 As GARVIDEX_CommandContentStruct
        Dim DisableReceiveIDbytePositioning_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim EnableInformIDOnlyByte As GARVIDEX_CommandContentStruct
        Dim SetP4time_GARVIDEX853_Channel5 As GARVIDEX_CommandContentStruct
        Dim SetRcvBufferTimeout As GARVIDEX_CommandContentStruct
        Dim PeriodicGroup1Op_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim EnableLINOperations_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim PaddingEnFlg As Boolean
        Dim PaddingByte As GARVIDEX_CommandContentStruct
        ''' <summary>
        ''' COMLossEnable is a switch that KLINEStruct lacks. The Stopwatch copy rule noted for
        ''' KLINEStruct applies to COMLossTimer here too.
        ''' </summary>
        Dim COMLossEnable As Boolean
        Dim COMLoss As Boolean
        Dim COMLossTimer As Stopwatch
        Dim COMLossTime As Double
        ''' <summary>
        ''' XmitMsg and RcvMsg are arrays that stay Nothing in a new instance until they are sized.
        ''' Each XmitMsg entry is a non-generic Queue that is also Nothing until created.
        ''' </summary>
        Dim XmitMsg() As Queue
        Dim RcvMsg() As RcvMsgStruct
        ''' <summary>
        ''' RcvMsgIDList is Nothing until a List is created, and RcvMsgIDListEnableflg starts False.
        ''' </summary>
        Dim RcvMsgIDList As List(Of UInteger)
        Dim RcvMsgIDListEnableflg As Boolean
    End Structure
    Public Enum RCCRC_CRCTypeSubIndexes
        SAEJ1850
        SAEJ1850_ZERO
        Quavoto3346
    End Enum
    ''' <summary>
    ''' Values run from Name = 0 to CRCValue = 9 in declaration order, so inserting or reordering a
    ''' member shifts every index after it.
    ''' </summary>
    Public Enum RCCRC_Indexes
        Name
        CodeWidth
        RCCodeIndex
        BitIndex
        CodeIndex
        BitValue
        CRCWidth
        CRCType
        CRCIndex
        CRCValue
    End Enum
    ''' <summary>
    ''' Numbered 0 to 11 in declaration order. Commands is 7, and LinRcvTypes.Received copies it, so
    ''' inserting a member before Commands changes Received too.
    ''' </summary>
    Public Enum RcvAndXmitMsgTypes
        Unknown
        MeasurementThreadCommands
        TestThreadCommands
        TestThreadExtraCommands
        TestThreadSignals
        TestThreadExtraSignals
        DiagnosticsCommands
        Commands
        ExtraCommands
        Signals
        ExtraSignals
        TxIntervalStart
    End Enum
    Public Enum LinRcvTypes
        Received = RcvAndXmitMsgTypes.Commands
    End Enum
    Public Structure RcvMsgStruct
        Dim EXP As ClassCOMMessage
        Dim ACT As ClassCOMMessage
    End Structure
    ''' <summary>
    ''' Each constant's value is its own name wrapped in angle brackets and matches the
    ''' command-string placeholders character for character, so renaming either side breaks the
    ''' match.
    ''' </summary>
    Public Structure ReplaceNamesStruct
        Const BufferEnXmitRcv_5 As String = "<BufferEnXmitRcv_5>"
        Const Buffer_5 As String = "<Buffer_5>"
        Const _11_29Bit_RTR_5 As String = "<_11_29Bit_RTR_5>"
        Const _11_29Bit_RTRMask_5 As String = "<_11_29Bit_RTRMask_5>"
        Const Channel_5 As String = "<Channel_5>"
        Const Channel1 As String = "<Channel1>"
        Const ACCEPT_ID_5 As String = "<ACCEPT_ID_5>"
        Const ACCEPT_Value4 As String = "<ACCEPT_Value4>"
        Const Pacing_Interval1 As String = "<Pacing_Interval1>"
        Const PeriodicMsgNo1 As String = "<PeriodicMsgNo1>"
        Const PeriodicMode1 As String = "<PeriodicMode1>"
        Const PeriodicIntervalCount1 As String = "<PeriodicIntervalCount1>"
        Const PeriodicIntervalCount2 As String = "<PeriodicIntervalCount2>"
        Const FlowControlID4 As String = "<FlowControlID4>"
        Const PaddingByte1 As String = "<PaddingByte1>"
        Const MM1 As String = "<MM1>"
        Const AEEnableBool As String = "<AEEnableBool>"
        Const FlowControlMsg8 As String = "<FlowControlMsg8>"
        Const GARVIDEX423_PortIdx2_3BaudRateSecondary1 As String = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Const LINBaudDivisorLoad2 As String = "<LINBaudDivisorLoad2>"
        Const LINCheckSumType1 As String = "<LINCheckSumType1>"
        Const LIN_SetMaximumFrameTime1 As String = "<LIN_SetMaximumFrameTime1>"
        Const KLINE_BaudRate2 As String = "<KLINE_BaudRate2>"
        Const KLINE_RcvBuffTimeoutCmd1 As String = "<KLINE_RcvBuffTimeoutCmd1>"
    End Structure
    ''' <summary>
    ''' A new instance starts with EDL set to NA.
    ''' </summary>
    Public Structure _423Struct
        Dim EDL As EDL
        Dim BRS As BRS
    End Structure
End Class
