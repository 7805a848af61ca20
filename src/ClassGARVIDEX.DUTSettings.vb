' Builds the default in-memory setup for each GARVIDEX of one DUT, stored in the shared
' two-dimensional Configuration.GARVIDEX array indexed by DUT and GARVIDEX.
' GARVIDEXInitializeSettingsForDUT has to run first. It starts the stopwatches, stores the
' master-timeout and relay command templates, and sizes four CAN ports and eight LIN ports, giving
' each port one synchronized transmit queue and one receive record per RcvAndXmitMsgTypes name.
' GARVIDEXInitializeParametersForDUT then fills those same ports, plus the single K-line port,
' with default flags and command templates. Each template is a GARVIDEX_CommandContentStruct
' holding a space-separated command string with angle-bracket placeholders, a model list and
' comma-separated placeholder names and values. Both methods cover only GARVIDEX indexes 0 to
' NoOfAVTsPerDut - 1 of the DUT given and leave other DUTs untouched.
Partial Public Class ClassGARVIDEX

    Partial Public Structure ConfigurationStruct

        ''' <summary>
        ''' Prepares timers, master timeout, relay commands, and the CAN and LIN message arrays for
        ''' each GARVIDEX of one DUT. Configuration.GARVIDEX must already be sized to hold DUTIdx in the first
        ''' dimension and NoOfAVTsPerDut - 1 in the second, or indexing throws.
        ''' </summary>
        Sub GARVIDEXInitializeSettingsForDUT(DUTIdx As Integer)

            'GUI start code - Setup timeouts on each GARVIDEX object, 1 per GARVIDEX instance
            Dim NewGARVIDEXMasterTimeoutObject As GARVIDEX_CommandContentStruct
            Dim NewGARVIDEXMasterTimeoutTimeObject As Double
            ' The master-timeout template and its time are built once, before the loop, and then
            ' stored on every GARVIDEX of this DUT.
            NewGARVIDEXMasterTimeoutObject.CommandString = "52 63 05"
            NewGARVIDEXMasterTimeoutObject.CommandType = CommandTypes._String
            ' ModelTypes is a comma-separated model list; this template names GARVIDEX843 and
            ' GARVIDEX853 but not GARVIDEX423, the only model the relay commands below name.
            NewGARVIDEXMasterTimeoutObject.ModelTypes = "GARVIDEX843,GARVIDEX853"
            ' Both replace lists stay empty because the command string holds no angle-bracket
            ' placeholder.
            NewGARVIDEXMasterTimeoutObject.ReplaceNames = ""
            NewGARVIDEXMasterTimeoutObject.ReplaceNamesValues = ""
            NewGARVIDEXMasterTimeoutTimeObject = 0.00512   'default to 5.12 ms (in seconds)

            ' With NoOfAVTsPerDut = 2 this touches GARVIDEX(DUTIdx, 0) and GARVIDEX(DUTIdx, 1);
            ' with 0 the body never runs and nothing is set up for the DUT.
            For GARVIDEXIdx As Integer = 0 To Configuration.NoOfAVTsPerDut - 1

                'GUI start code - Set timer objects in the defaults table, so that they are not null in the GUI
                'GUI start code - Setup timeouts on each GARVIDEX object, 1 per GARVIDEX instance
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).InitializeRcvMsgTimer = Stopwatch.StartNew()
                ' Stopwatch.StartNew returns an already running stopwatch, so each of these timers
                ' counts from this call, not from first use; a second call of this method replaces
                ' them and their elapsed time restarts at zero.
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).ConnectOnPowerupTimer = Stopwatch.StartNew()
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).DisconnectedTimer = Stopwatch.StartNew()
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).ConnectBetweenAttemptTimer = Stopwatch.StartNew()
                ' The timeout flag is cleared together with a new running stopwatch, so calling
                ' this on an already initialized GARVIDEX drops any earlier timeout state.
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CommandProcessingTimeout = False
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CommandProcessingTimeoutTimer = Stopwatch.StartNew()
                ' A plain Double, 1.1 for every GARVIDEX; nothing in this method compares it with
                ' the stopwatch above.
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CommandProcessingTimeoutTime = 1.1

                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).MasterTimer = NewGARVIDEXMasterTimeoutObject
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).MasterTime = NewGARVIDEXMasterTimeoutTimeObject

                ' Off and On differ only in the third byte of the command string, 00 versus 01;
                ' every other field of the two templates is the same.
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOff.CommandString = "53 05 00 00"
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOff.CommandType = CommandTypes._String
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOff.ModelTypes = "GARVIDEX423"
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOff.ReplaceNames = ""
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOff.ReplaceNamesValues = ""
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOn.CommandString = "53 05 01 00"
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOn.CommandType = CommandTypes._String
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOn.ModelTypes = "GARVIDEX423"
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOn.ReplaceNames = ""
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.CommandOn.ReplaceNamesValues = ""
                ' Only records the Off state; nothing here sends CommandOff. Both relay commands
                ' are tagged for GARVIDEX423 only.
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).Relay.State = GARVIDEXStruct.RelayStruct.RelayStatetypes.Off

                ' ReDim Preserve sets the upper bound to 3, giving four CAN ports indexed 0 to 3,
                ' and keeps port entries already present; a longer array is cut back to four, and
                ' a missing one is created.
                ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(3)

                ' The literal 3 here has to match the bound in the ReDim above; a larger literal
                ' would index past the array and throw.
                For CanPortIdx As Integer = 0 To 3

                    ' The size comes from the count of names in RcvAndXmitMsgTypes minus one for
                    ' the upper bound: an enum with 5 names gives slots 0 to 4, one per message
                    ' type, so adding an enum member grows these arrays on the next call.
                    ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).XmitMsg([Enum].GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1)
                    ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).RcvMsg([Enum].GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1)
                    ' Filter arrays are sized to match what GARVIDEXInitializeParametersForDUT
                    ' fills: two entries for the GARVIDEX853 sets and four for the GARVIDEX423
                    ' sets.
                    ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).AcceptID_GARVIDEX853(1)
                    ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).Mask_GARVIDEX853(1)
                    ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).AcceptID_GARVIDEX423(3)
                    ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).Mask_GARVIDEX423(3)

                    ' Every slot is rebuilt even where Preserve kept the old array, so after this
                    ' loop each message type on the port has a new queue and a new receive record.
                    For CommandIdx As Integer = 0 To [Enum].GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1

                        ' Queue.Synchronized wraps a new Queue for thread-safe access; replacing
                        ' the reference means anything left on an earlier queue can no longer be
                        ' reached through this slot.
                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).XmitMsg(CommandIdx) = Queue.Synchronized(New System.Collections.Queue)

                        ' The new RcvMsgStruct is assigned before EXP and ACT; doing it after them
                        ' would overwrite both messages with the new record's defaults.
                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).RcvMsg(CommandIdx) = New RcvMsgStruct

                        ' EXP and ACT are two separate ClassCOMMessage objects built with the same
                        ' DUT index, so each receive record gets its own pair.
                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).RcvMsg(CommandIdx).EXP = New ClassCOMMessage(DUTIdx)
                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).RcvMsg(CommandIdx).ACT = New ClassCOMMessage(DUTIdx)

                    Next

                Next

                ' Same pattern as the CAN block, with upper bound 7 for eight LIN ports, 0 to 7.
                ' With an enum of N names each GARVIDEX ends up with (4 + 8) × N transmit queues
                ' and twice that many ClassCOMMessage objects, for example 36 queues and 72
                ' messages when N is 3.
                ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(7)

                ' This literal 7 has to match the bound in the LIN ReDim above, as with the CAN
                ' loop.
                For LinPortIdx As Integer = 0 To 7

                    ' LIN ports get only transmit and receive arrays; this method sizes no
                    ' accept-ID or mask arrays for them.
                    ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).XmitMsg([Enum].GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1)
                    ReDim Preserve Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).RcvMsg([Enum].GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1)

                    For CommandIdx As Integer = 0 To [Enum].GetNames(GetType(RcvAndXmitMsgTypes)).Length - 1

                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).XmitMsg(CommandIdx) = Queue.Synchronized(New System.Collections.Queue)

                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).RcvMsg(CommandIdx) = New RcvMsgStruct

                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).RcvMsg(CommandIdx).EXP = New ClassCOMMessage(DUTIdx)
                        Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).RcvMsg(CommandIdx).ACT = New ClassCOMMessage(DUTIdx)

                    Next

                Next

                'GUI start code End
            Next

        End Sub

        ''' <summary>
        ''' Resets every CAN port, LIN port and the K-line port of each GARVIDEX for this DUT to
        ''' defaults, overwriting any earlier values. Expects CAN to hold at least four ports and
        ''' LIN at least eight, as GARVIDEXInitializeSettingsForDUT sizes them; otherwise the indexing
        ''' below throws.
        ''' </summary>
        Sub GARVIDEXInitializeParametersForDUT(DUTIdx As Integer)

            'initialize the parameters

            '***********************************************************************************************************
            'temporary variables for each GARVIDEX to use for this test script
            '--- CAN
            Dim u_Use_CAN_Port As Boolean = False
            Dim u_Enabled As Boolean = False
            Dim u_PortName As String = ""
            Dim u_PortType As CANPortTypes = CANPortTypes.HS
            Dim u_AEEnableFlg As Boolean = False
            Dim u_PaddingEnFlg As Boolean = False
            ' These template locals are declared once for the method and rewritten on each pass;
            ' all five fields set on each of them are assigned again for every port, so no value
            ' is carried from one port to the next.
            Dim uBaudRate_CAN_Port_Normal As New GARVIDEX_CommandContentStruct
            Dim uBaudRate_CAN_Port_CANFD As New GARVIDEX_CommandContentStruct
            Dim uMaskMode_CAN_Port_GARVIDEX853 As New GARVIDEX_CommandContentStruct
            ' The four filter arrays start as Nothing and get a new array by plain ReDim inside
            ' the port loop, so each port receives its own array instance rather than sharing one.
            Dim uAcceptID_CAN_Port_GARVIDEX853() As GARVIDEX_CommandContentStruct = Nothing
            Dim uMask_CAN_Port_GARVIDEX853() As GARVIDEX_CommandContentStruct = Nothing
            Dim uAcceptID_CAN_Port_GARVIDEX423() As GARVIDEX_CommandContentStruct = Nothing
            Dim uMask_CAN_Port_GARVIDEX423() As GARVIDEX_CommandContentStruct = Nothing
            Dim uPacingTimer As New GARVIDEX_CommandContentStruct
            Dim uRcv_Flow_Control_ID As New GARVIDEX_CommandContentStruct
            Dim uPaddingByte As New GARVIDEX_CommandContentStruct
            Dim uRcvrMsgMask As String = Nothing
            ' Assigning Nothing to a Double gives 0; the value actually stored, 30, is set inside
            ' the loop.
            Dim uCOMLossTime As Double = Nothing

            ' Same loop bound as GARVIDEXInitializeSettingsForDUT; an GARVIDEX beyond NoOfAVTsPerDut - 1 is
            ' not reset.
            For GARVIDEXIdx As Integer = 0 To Configuration.NoOfAVTsPerDut - 1

                'Initialize all settings for each port on each GARVIDEX to their defaults
                '----------------------------------------------------------------
                'CAN
                For CanPortIdx As Integer = 0 To 3

                    ' Every CAN port gets the same defaults apart from its name: CanPortIdx 2
                    ' gives PortName CAN2. All four ports are used and enabled, with type HS and
                    ' the AE and padding flags off.
                    u_Use_CAN_Port = True
                    u_Enabled = True
                    u_PortName = "CAN" + CanPortIdx.ToString
                    u_PortType = CANPortTypes.HS
                    u_AEEnableFlg = False
                    u_PaddingEnFlg = False
                    ' Plain ReDim without Preserve makes a new array on each pass; the array
                    ' handed to the previous port stays with that port, and this one starts from
                    ' default entries.
                    ReDim uAcceptID_CAN_Port_GARVIDEX853(1)
                    ReDim uMask_CAN_Port_GARVIDEX853(1)
                    ' Only entries 0 and 1 of the two GARVIDEX423 arrays are filled below; entries 2
                    ' and 3 keep their default values.
                    ReDim uAcceptID_CAN_Port_GARVIDEX423(3)
                    ReDim uMask_CAN_Port_GARVIDEX423(3)

                    ' <Channel1> is not listed in ReplaceNames, so this template supplies no value
                    ' for it; the same holds for every <Channel1> and <Channel_5> placeholder
                    ' below.
                    uBaudRate_CAN_Port_Normal.CommandString = "7x 0A <Channel1> 02"
                    uBaudRate_CAN_Port_Normal.CommandType = CommandTypes._String
                    uBaudRate_CAN_Port_Normal.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    uBaudRate_CAN_Port_Normal.ReplaceNames = ""
                    uBaudRate_CAN_Port_Normal.ReplaceNamesValues = ""

                    ' The CAN FD baud command is tagged for GARVIDEX423 only and fills its one
                    ' placeholder with 0C.
                    uBaudRate_CAN_Port_CANFD.CommandString = "7x 0A <Channel1> 02 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                    uBaudRate_CAN_Port_CANFD.CommandType = CommandTypes._String
                    uBaudRate_CAN_Port_CANFD.ModelTypes = "GARVIDEX423"
                    uBaudRate_CAN_Port_CANFD.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                    uBaudRate_CAN_Port_CANFD.ReplaceNamesValues = "0C"

                    ' Mask mode is tagged only for GARVIDEX843 and GARVIDEX853, and its single
                    ' placeholder <MM1> is listed with the value 02.
                    uMaskMode_CAN_Port_GARVIDEX853.CommandString = "7x 2B <Channel1> <MM1>"
                    uMaskMode_CAN_Port_GARVIDEX853.CommandType = CommandTypes._String
                    uMaskMode_CAN_Port_GARVIDEX853.ModelTypes = "GARVIDEX843,GARVIDEX853"
                    uMaskMode_CAN_Port_GARVIDEX853.ReplaceNames = "<MM1>"
                    uMaskMode_CAN_Port_GARVIDEX853.ReplaceNamesValues = "02"

                    ' ReplaceNames holds three names and ReplaceNamesValues three values in the
                    ' same order; for entry 0 these are 4 for <_11_29Bit_RTR_5>, 0 for
                    ' <ACCEPT_ID_5> and 07 FF for <ACCEPT_Value4>. In the string, <ACCEPT_ID_5>
                    ' follows a literal 0.
                    uAcceptID_CAN_Port_GARVIDEX853(0).CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                    uAcceptID_CAN_Port_GARVIDEX853(0).CommandType = CommandTypes._String
                    uAcceptID_CAN_Port_GARVIDEX853(0).ModelTypes = "GARVIDEX843 , GARVIDEX853"
                    uAcceptID_CAN_Port_GARVIDEX853(0).ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                    uAcceptID_CAN_Port_GARVIDEX853(0).ReplaceNamesValues = "4,0,07 FF"
                    ' Entry 1 differs from entry 0 only in its values: C instead of 4 first, 1 for
                    ' the ID placeholder, and the four-byte 1F FF FF FF instead of the two-byte 07
                    ' FF.
                    uAcceptID_CAN_Port_GARVIDEX853(1).CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                    uAcceptID_CAN_Port_GARVIDEX853(1).CommandType = CommandTypes._String
                    uAcceptID_CAN_Port_GARVIDEX853(1).ModelTypes = "GARVIDEX843 , GARVIDEX853"
                    uAcceptID_CAN_Port_GARVIDEX853(1).ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                    uAcceptID_CAN_Port_GARVIDEX853(1).ReplaceNamesValues = "C,1,1F FF FF FF"

                    ' The GARVIDEX423 accept-ID templates reuse the same command string and names;
                    ' entry 0 differs from GARVIDEX853 entry 0 only by a first value of 0 instead
                    ' of 4, and entry 1 by 0 instead of C.
                    uAcceptID_CAN_Port_GARVIDEX423(0).CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                    uAcceptID_CAN_Port_GARVIDEX423(0).CommandType = CommandTypes._String
                    uAcceptID_CAN_Port_GARVIDEX423(0).ModelTypes = "GARVIDEX423"
                    uAcceptID_CAN_Port_GARVIDEX423(0).ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                    uAcceptID_CAN_Port_GARVIDEX423(0).ReplaceNamesValues = "0,0,07 FF"
                    uAcceptID_CAN_Port_GARVIDEX423(1).CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                    uAcceptID_CAN_Port_GARVIDEX423(1).CommandType = CommandTypes._String
                    uAcceptID_CAN_Port_GARVIDEX423(1).ModelTypes = "GARVIDEX423"
                    uAcceptID_CAN_Port_GARVIDEX423(1).ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                    uAcceptID_CAN_Port_GARVIDEX423(1).ReplaceNamesValues = "0,1,1F FF FF FF"

                    ' Mask templates use command byte 2C and the name <_11_29Bit_RTRMask_5> where
                    ' the accept-ID templates use 2A and <_11_29Bit_RTR_5>; both GARVIDEX853
                    ' entries take C as their first value.
                    uMask_CAN_Port_GARVIDEX853(0).CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                    uMask_CAN_Port_GARVIDEX853(0).CommandType = CommandTypes._String
                    uMask_CAN_Port_GARVIDEX853(0).ModelTypes = "GARVIDEX843 , GARVIDEX853"
                    uMask_CAN_Port_GARVIDEX853(0).ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                    uMask_CAN_Port_GARVIDEX853(0).ReplaceNamesValues = "C,0,07 FF"
                    uMask_CAN_Port_GARVIDEX853(1).CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                    uMask_CAN_Port_GARVIDEX853(1).CommandType = CommandTypes._String
                    uMask_CAN_Port_GARVIDEX853(1).ModelTypes = "GARVIDEX843 , GARVIDEX853"
                    uMask_CAN_Port_GARVIDEX853(1).ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                    uMask_CAN_Port_GARVIDEX853(1).ReplaceNamesValues = "C,1,1F FF FF FF"

                    uMask_CAN_Port_GARVIDEX423(0).CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                    uMask_CAN_Port_GARVIDEX423(0).CommandType = CommandTypes._String
                    uMask_CAN_Port_GARVIDEX423(0).ModelTypes = "GARVIDEX423"
                    uMask_CAN_Port_GARVIDEX423(0).ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                    ' The GARVIDEX423 masks default to all zeros, unlike the GARVIDEX853 masks above, which
                    ' carry 07 FF and 1F FF FF FF.
                    uMask_CAN_Port_GARVIDEX423(0).ReplaceNamesValues = "0,0,00 00"
                    uMask_CAN_Port_GARVIDEX423(1).CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                    uMask_CAN_Port_GARVIDEX423(1).CommandType = CommandTypes._String
                    uMask_CAN_Port_GARVIDEX423(1).ModelTypes = "GARVIDEX423"
                    uMask_CAN_Port_GARVIDEX423(1).ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                    uMask_CAN_Port_GARVIDEX423(1).ReplaceNamesValues = "0,1,00 00 00 00"

                    ' The pacing template is tagged only for GARVIDEX843 and GARVIDEX853, and its
                    ' one placeholder is listed with 00.
                    uPacingTimer.CommandString = "7x 3F <Channel1> <Pacing_Interval1>"
                    uPacingTimer.CommandType = CommandTypes._String
                    uPacingTimer.ModelTypes = "GARVIDEX843,GARVIDEX853"
                    uPacingTimer.ReplaceNames = "<Pacing_Interval1>"
                    uPacingTimer.ReplaceNamesValues = "00"

                    ' Also tagged only for GARVIDEX843 and GARVIDEX853; its one placeholder takes
                    ' the two-byte value 07 E0.
                    uRcv_Flow_Control_ID.CommandString = "7x 0F <Channel1> <FlowControlID4>"
                    uRcv_Flow_Control_ID.CommandType = CommandTypes._String
                    uRcv_Flow_Control_ID.ModelTypes = "GARVIDEX843,GARVIDEX853"
                    uRcv_Flow_Control_ID.ReplaceNames = "<FlowControlID4>"
                    uRcv_Flow_Control_ID.ReplaceNamesValues = "07 E0"

                    ' The command string consists only of its placeholder <PaddingByte1>, listed
                    ' with 00, unlike the other templates, which start with a command prefix.
                    uPaddingByte.CommandString = "<PaddingByte1>"
                    uPaddingByte.CommandType = CommandTypes._String
                    uPaddingByte.ModelTypes = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
                    uPaddingByte.ReplaceNames = "<PaddingByte1>"
                    uPaddingByte.ReplaceNamesValues = "00"

                    uRcvrMsgMask = ""
                    uCOMLossTime = 30 'sec

                    ' Each port field is taken from the locals just set, so changing a CAN default
                    ' means editing the local's assignment above, not this block.
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).Use = u_Use_CAN_Port
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).Enabled = u_Enabled
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).PortName = u_PortName
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).PortType = u_PortType
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).BaudRate_Normal = uBaudRate_CAN_Port_Normal
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).BaudRate_CANFD = uBaudRate_CAN_Port_CANFD
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).AEEnableFlg = u_AEEnableFlg
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).PaddingEnFlg = u_PaddingEnFlg
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).MaskMode_GARVIDEX853 = uMaskMode_CAN_Port_GARVIDEX853
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).AcceptID_GARVIDEX853 = uAcceptID_CAN_Port_GARVIDEX853
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).Mask_GARVIDEX853 = uMask_CAN_Port_GARVIDEX853
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).AcceptID_GARVIDEX423 = uAcceptID_CAN_Port_GARVIDEX423
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).Mask_GARVIDEX423 = uMask_CAN_Port_GARVIDEX423
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).PacingTimer = uPacingTimer
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).RcvFlowControlID = uRcv_Flow_Control_ID
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).PaddingByte = uPaddingByte
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).RcvrMsgMask = uRcvrMsgMask

                    'always derived**************************
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).COMLoss = False
                    ' A port reset here starts with COMLoss False and a stopwatch at zero next to
                    ' a COMLossTime of 30, whatever loss state it had before.
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).COMLossTimer = Stopwatch.StartNew()
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).COMLossTime = uCOMLossTime
                    '*************************************************

                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).RcvExpectedFlowId = UInt32.MaxValue
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).CAN(CanPortIdx).RcvExpectedFlowPacketsToSend = -1
                Next

                'LIN
                Dim u_Use_LIN_Port As Boolean
                ' The LIN and K-line locals are declared inside the GARVIDEX loop but outside the
                ' port loop; as with CAN, every field assigned to them is rewritten on each pass.
                Dim u_Enabled_LIN As Boolean
                Dim u_LINPortName As String = ""
                Dim uBaudRate_LIN_Port_GARVIDEX853 As New GARVIDEX_CommandContentStruct
                Dim uBaudRate_LIN_Port_GARVIDEX423 As New GARVIDEX_CommandContentStruct
                Dim uCheckSumType As New GARVIDEX_CommandContentStruct

                Dim uD4SetMaximumFrameTime_GARVIDEX853_Channel5 As New GARVIDEX_CommandContentStruct
                Dim uD4DisableReceiveIDbytePositioning_GARVIDEX853 As New GARVIDEX_CommandContentStruct
                Dim uD4EnableInformIDOnlyByte As New GARVIDEX_CommandContentStruct
                Dim uD4SetP4time_GARVIDEX853_Channel5 As New GARVIDEX_CommandContentStruct
                Dim uD4SetRcvBufferTimeout As New GARVIDEX_CommandContentStruct
                Dim uD4PeriodicGroup1Op_GARVIDEX853 As New GARVIDEX_CommandContentStruct
                Dim uD8EnableLINOperations_GARVIDEX423 As New GARVIDEX_CommandContentStruct
                Dim uCOMLossTime_LIN As Double = Nothing
                Dim uPaddingEnFlg_LIN As Boolean
                Dim uPaddingByte_LIN As New GARVIDEX_CommandContentStruct

                'KLINE
                Dim uKLINE_PortName As String
                Dim uKLINE_BaudRateCMD As String
                Dim uCOMLossTime_KLINE As Double
                Dim u_Use_KLINE_Port As Boolean
                Dim u_Enabled_KLINE As Boolean

                ' Every LIN port gets the same templates; only the name varies, so LinPortIdx 5
                ' gives LIN5. All eight ports are used and enabled, with padding off.
                For LinPortIdx As Integer = 0 To 7
                    u_Use_LIN_Port = True
                    u_Enabled_LIN = True
                    u_LINPortName = "LIN" + LinPortIdx.ToString
                    uPaddingEnFlg_LIN = False

                    ' Among the templates tagged only for GARVIDEX843 and GARVIDEX853, the baud
                    ' rate, maximum frame time and P4 time strings carry no <Channel1>; the
                    ' receive-ID positioning string does.
                    uBaudRate_LIN_Port_GARVIDEX853.CommandString = "5x 50 03"
                    uBaudRate_LIN_Port_GARVIDEX853.CommandType = CommandTypes._String
                    uBaudRate_LIN_Port_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                    uBaudRate_LIN_Port_GARVIDEX853.ReplaceNames = ""
                    uBaudRate_LIN_Port_GARVIDEX853.ReplaceNamesValues = ""
                    ' Unlike the GARVIDEX853 command above, this one carries <Channel1>. Neither lists
                    ' any ReplaceNames.
                    uBaudRate_LIN_Port_GARVIDEX423.CommandString = "5x 50 <Channel1> 03"
                    uBaudRate_LIN_Port_GARVIDEX423.CommandType = CommandTypes._String
                    uBaudRate_LIN_Port_GARVIDEX423.ModelTypes = "GARVIDEX423"
                    uBaudRate_LIN_Port_GARVIDEX423.ReplaceNames = ""
                    uBaudRate_LIN_Port_GARVIDEX423.ReplaceNamesValues = ""
                    ' The checksum template applies to all three models and lists 01 for
                    ' <LINCheckSumType1>.
                    uCheckSumType.CommandString = "5x 5A <Channel1> <LINCheckSumType1>"
                    uCheckSumType.CommandType = CommandTypes._String
                    uCheckSumType.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    uCheckSumType.ReplaceNames = "<LINCheckSumType1>"
                    uCheckSumType.ReplaceNamesValues = "01"
                    uD4SetMaximumFrameTime_GARVIDEX853_Channel5.CommandString = "5x 52 <LIN_SetMaximumFrameTime1>"
                    uD4SetMaximumFrameTime_GARVIDEX853_Channel5.CommandType = CommandTypes._String
                    uD4SetMaximumFrameTime_GARVIDEX853_Channel5.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                    uD4SetMaximumFrameTime_GARVIDEX853_Channel5.ReplaceNames = "<LIN_SetMaximumFrameTime1>"
                    uD4SetMaximumFrameTime_GARVIDEX853_Channel5.ReplaceNamesValues = "2E"
                    uD4DisableReceiveIDbytePositioning_GARVIDEX853.CommandString = "5x 28 <Channel1> 00"
                    uD4DisableReceiveIDbytePositioning_GARVIDEX853.CommandType = CommandTypes._String
                    uD4DisableReceiveIDbytePositioning_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                    uD4DisableReceiveIDbytePositioning_GARVIDEX853.ReplaceNames = ""
                    uD4DisableReceiveIDbytePositioning_GARVIDEX853.ReplaceNamesValues = ""
                    uD4EnableInformIDOnlyByte.CommandString = "5x 66 <Channel1> 01"
                    uD4EnableInformIDOnlyByte.CommandType = CommandTypes._String
                    uD4EnableInformIDOnlyByte.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    uD4EnableInformIDOnlyByte.ReplaceNames = ""
                    uD4EnableInformIDOnlyByte.ReplaceNamesValues = ""
                    uD4SetP4time_GARVIDEX853_Channel5.CommandString = "5x 27 02"
                    uD4SetP4time_GARVIDEX853_Channel5.CommandType = CommandTypes._String
                    uD4SetP4time_GARVIDEX853_Channel5.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                    uD4SetP4time_GARVIDEX853_Channel5.ReplaceNames = ""
                    uD4SetP4time_GARVIDEX853_Channel5.ReplaceNamesValues = ""
                    uD4SetRcvBufferTimeout.CommandString = "5x 02 <Channel1> 03"
                    uD4SetRcvBufferTimeout.CommandType = CommandTypes._String
                    uD4SetRcvBufferTimeout.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    uD4SetRcvBufferTimeout.ReplaceNames = ""
                    uD4SetRcvBufferTimeout.ReplaceNamesValues = ""
                    ' This string starts with 7x like the CAN commands, not 5x like the other LIN
                    ' ones, and its ModelTypes includes GARVIDEX423 even though the local's name
                    ' ends in GARVIDEX853.
                    uD4PeriodicGroup1Op_GARVIDEX853.CommandString = "7x 0C <Channel1> 01 01"
                    uD4PeriodicGroup1Op_GARVIDEX853.CommandType = CommandTypes._String
                    uD4PeriodicGroup1Op_GARVIDEX853.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    uD4PeriodicGroup1Op_GARVIDEX853.ReplaceNames = ""
                    uD4PeriodicGroup1Op_GARVIDEX853.ReplaceNamesValues = ""
                    ' Besides the GARVIDEX423 baud rate, this is the only LIN template tagged for
                    ' GARVIDEX423 alone.
                    uD8EnableLINOperations_GARVIDEX423.CommandString = "5x 69 <Channel1> 01"
                    uD8EnableLINOperations_GARVIDEX423.CommandType = CommandTypes._String
                    uD8EnableLINOperations_GARVIDEX423.ModelTypes = "GARVIDEX423"
                    uD8EnableLINOperations_GARVIDEX423.ReplaceNames = ""
                    uD8EnableLINOperations_GARVIDEX423.ReplaceNamesValues = ""
                    uCOMLossTime_LIN = 30 'sec
                    ' LIN padding uses the same placeholder-only form as the CAN padding, with
                    ' value 00.
                    uPaddingByte_LIN.CommandString = "<PaddingByte1>"
                    uPaddingByte_LIN.CommandType = CommandTypes._String
                    uPaddingByte_LIN.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    uPaddingByte_LIN.ReplaceNames = "<PaddingByte1>"
                    uPaddingByte_LIN.ReplaceNamesValues = "00"

                    ' As for CAN, each LIN field comes from the locals above; this method sets no
                    ' accept-ID, mask or flow-control fields on LIN ports.
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).Use = u_Use_LIN_Port
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).Enabled = u_Enabled_LIN
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).PortName = u_LINPortName
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).BaudRate_GARVIDEX853 = uBaudRate_LIN_Port_GARVIDEX853
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).BaudRate_GARVIDEX423 = uBaudRate_LIN_Port_GARVIDEX423
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).ChecksumType = uCheckSumType
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).SetMaximumFrameTime_GARVIDEX853_Channel5 = uD4SetMaximumFrameTime_GARVIDEX853_Channel5
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).DisableReceiveIDbytePositioning_GARVIDEX853 = uD4DisableReceiveIDbytePositioning_GARVIDEX853
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).EnableInformIDOnlyByte = uD4EnableInformIDOnlyByte
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).SetP4time_GARVIDEX853_Channel5 = uD4SetP4time_GARVIDEX853_Channel5
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).SetRcvBufferTimeout = uD4SetRcvBufferTimeout
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).PeriodicGroup1Op_GARVIDEX853 = uD4PeriodicGroup1Op_GARVIDEX853
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).EnableLINOperations_GARVIDEX423 = uD8EnableLINOperations_GARVIDEX423
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).PaddingEnFlg = uPaddingEnFlg_LIN
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).PaddingByte = uPaddingByte_LIN
                    'automatic
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).COMLoss = False
                    ' COMLoss, its stopwatch and the 30 s loss time are reset the same way as on
                    ' CAN, but LIN ports get no expected-flow values.
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).COMLossTimer = Stopwatch.StartNew()
                    Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).LIN(LinPortIdx).COMLossTime = uCOMLossTime_LIN
                Next

                'KLINE
                uKLINE_PortName = ""
                ' K-line is a single port per GARVIDEX, not an array. The later assignments override
                ' the first ones, so it ends named KLINE1 with Use and Enabled False, an empty
                ' baud command and a 30 s loss time.
                uKLINE_BaudRateCMD = ""
                uCOMLossTime_KLINE = 0 'sec
                u_Use_KLINE_Port = False
                u_Enabled_KLINE = False
                uKLINE_PortName = "KLINE1"
                uKLINE_BaudRateCMD = ""
                uCOMLossTime_KLINE = 30  'sec
                ' The K-line fields are written once per GARVIDEX, after the LIN loop and outside
                ' any port loop.
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.Use = u_Use_KLINE_Port
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.Enabled = u_Enabled_KLINE
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.PortName = uKLINE_PortName
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.BaudRateCMD = uKLINE_BaudRateCMD
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.COMLoss = False
                ' The K-line stopwatch is started even though Use and Enabled are False, the same
                ' as the CAN and LIN loss timers.
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.COMLossTimer = Stopwatch.StartNew()
                Configuration.GARVIDEX(DUTIdx, GARVIDEXIdx).KLINE.COMLossTime = uCOMLossTime_KLINE

            Next

        End Sub

    End Structure

End Class
