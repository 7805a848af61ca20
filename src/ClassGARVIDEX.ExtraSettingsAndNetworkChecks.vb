' Sets up the default configuration for the extra GARVIDEX units, answers status questions across
' the DUT and extra devices, and holds the default constants plus small integer-to-enum mappers.
' An extra unit is prepared in two steps. InitializeSettings sets the shared model and IP values
' and the master timer, then sizes the CAN, filter, queue and message arrays. InitializeParameters
' rebuilds the CAN arrays and writes the command templates into each port. The six Check functions
' share one index rule: a negative index checks all units and an in-range index checks one. The
' DUT versions return False above the range, while the extra versions return True. ValueStruct
' turns stored integer codes into ValueTypes and ErrorTypes.
Imports System.IO.Ports
Imports FarPoint.Win
Imports FarPoint.Win.Spread

Partial Public Class ClassGARVIDEX

    Partial Structure ConfigurationStruct

        ''' <summary>
        ''' Precondition: GARVIDEXExtra must already hold an element at GARVIDEXExtraIdx, and
        ''' NoOfCANPortsPerExtraGARVIDEX must be set. When that count is zero, CAN becomes an empty array
        ''' and no ports are built.
        ''' </summary>
        Sub GARVIDEXExtra_InitializeSettingsByExtraIdx(ByVal GARVIDEXExtraIdx As Integer)

            ' These four values sit on Configuration itself, not on the indexed extra element.
            ' Every call, whatever its index, therefore writes the same shared model type, address
            ' list, port and flag.
            Configuration.GARVIDEXExtraModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853
            Configuration.IpAddressesExtra = Defaults.IpAddressesExtra
            ' IPPort takes Defaults.IPPortExtra, not Defaults.IPPort. Both constants are 10001
            ' here, so the two give the same number until one of them changes.
            Configuration.IPPort = Defaults.IPPortExtra
            Configuration.UseIpAddressAfterDUTsForGARVIDEXExtraFlg = Defaults.UseIpAddressAfterDUTsForGARVIDEXExtraFlg

            ' A command template has a space-separated CommandString, a comma list of the models
            ' it applies to in ModelTypes, and placeholder names with their values in ReplaceNames
            ' and ReplaceNamesValues. Here both replace lists are empty, so this command has no
            ' placeholders to fill.
            Dim MasterTimer As New ClassGARVIDEX.GARVIDEX_CommandContentStruct
            Dim MasterTime As Double
            MasterTimer.CommandString = "52 63 05"
            MasterTimer.CommandType = ClassGARVIDEX.CommandTypes._String
            MasterTimer.ModelTypes = "GARVIDEX843,GARVIDEX853"
            MasterTimer.ReplaceNames = ""
            MasterTimer.ReplaceNamesValues = ""
            ' This follows the milliseconds-over-1000 style of Defaults: 5.12 / 1000 = 0.00512.
            MasterTime = 5.12 / 1000
            ' GARVIDEXExtra is indexed directly, so the fields of the element already in the array
            ' are set. This throws if the array has no element at GARVIDEXExtraIdx.
            Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).MasterTimer = MasterTimer
            Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).MasterTime = MasterTime

            ' ReDim Preserve keeps the ports that already exist. If NoOfCANPortsPerExtraGARVIDEX
            ' has shrunk since the last call, ports past the new bound are dropped.
            ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(Configuration.NoOfCANPortsPerExtraGARVIDEX - 1)
            For i = 0 To Configuration.NoOfCANPortsPerExtraGARVIDEX - 1
                ' XmitMsg and RcvMsg get one slot for each RcvAndXmitMsgTypes name, numbered 0 to
                ' count-1. Adding an enum member grows both arrays with no other change here.
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).XmitMsg(System.Enum.GetNames(GetType(ClassGARVIDEX.RcvAndXmitMsgTypes)).Length - 1)
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).RcvMsg(System.Enum.GetNames(GetType(ClassGARVIDEX.RcvAndXmitMsgTypes)).Length - 1)

                ' Two slots for the GARVIDEX853 accept and mask filters. Preserve keeps any values
                ' already there, such as those written by an earlier InitializeParameters call.
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).AcceptID_GARVIDEX853(1)
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).Mask_GARVIDEX853(1)

                ' Four slots (0 to 3) are allocated for GARVIDEX423 filters. The parameter defaults
                ' fill only 0 and 1.
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).AcceptID_GARVIDEX423(3)
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).Mask_GARVIDEX423(3)

                ' Every pass replaces all queues and messages, so anything already queued or
                ' received on the port is lost. Queue.Synchronized returns a thread-safe wrapper,
                ' so the transmit queues can be used from more than one thread. Each
                ' ClassCOMMessage gets the extra index, not the port index.
                For j = 0 To System.Enum.GetNames(GetType(ClassGARVIDEX.RcvAndXmitMsgTypes)).Length - 1
                    Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).XmitMsg(j) = Queue.Synchronized(New Queue)
                    Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).RcvMsg(j) = New ClassGARVIDEX.RcvMsgStruct
                    Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).RcvMsg(j).EXP = New ClassGARVIDEX.ClassCOMMessage(GARVIDEXExtraIdx)
                    Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(i).RcvMsg(j).ACT = New ClassGARVIDEX.ClassCOMMessage(GARVIDEXExtraIdx)
                Next
            Next

        End Sub
        ''' <summary>
        ''' Writes default parameters to every CAN port of one extra unit. It also resizes the port
        ''' array and rebuilds the queues and messages, so it can run without InitializeSettings
        ''' first. GARVIDEXExtra(GARVIDEXExtraIdx) must already exist. Pending transmit messages are lost.
        ''' </summary>
        Sub GARVIDEXExtra_InitializeParametersByExtraIdx(ByVal GARVIDEXExtraIdx As Integer)

            ' These locals are staging values. Each pass through the port loop refills them and
            ' then stores them into CAN(cnt).
            Dim Use As Boolean = False
            Dim Enabled As Boolean = False
            Dim PortName As String = ""
            Dim PortType As CANPortTypes = CANPortTypes.HS
            Dim BaudRate_Normal As New GARVIDEX_CommandContentStruct
            Dim BaudRate_CANFD As New GARVIDEX_CommandContentStruct
            Dim AEEnableFlg As Boolean = False
            Dim PaddingEnFlg As Boolean = False
            Dim MaskMode As New GARVIDEX_CommandContentStruct
            Dim AcceptID_GARVIDEX853() As GARVIDEX_CommandContentStruct = Nothing
            Dim Mask_GARVIDEX853() As GARVIDEX_CommandContentStruct = Nothing 'string for RTRI and RTRD filtering
            Dim AcceptID_GARVIDEX423() As GARVIDEX_CommandContentStruct = Nothing
            Dim Mask_GARVIDEX423() As GARVIDEX_CommandContentStruct = Nothing 'string for RTRI and RTRD filtering
            Dim PacingTimer As New GARVIDEX_CommandContentStruct
            Dim FlowControlID As New GARVIDEX_CommandContentStruct
            Dim PaddingByte As New GARVIDEX_CommandContentStruct
            Dim RcvrMsgMask As String = ""
            Dim COMLossTime As Double = 0


            'initialize can structure for this extra
            For cnt = 0 To Configuration.NoOfCANPortsPerExtraGARVIDEX - 1
                ' This sits inside the loop, so it runs on every pass with the same bound. After
                ' the first pass the size no longer changes.
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(Configuration.NoOfCANPortsPerExtraGARVIDEX - 1)
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).XmitMsg(System.Enum.GetNames(GetType(ClassGARVIDEX.RcvAndXmitMsgTypes)).Length - 1)
                ReDim Preserve Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).RcvMsg(System.Enum.GetNames(GetType(ClassGARVIDEX.RcvAndXmitMsgTypes)).Length - 1)
                For j = 0 To System.Enum.GetNames(GetType(ClassGARVIDEX.RcvAndXmitMsgTypes)).Length - 1
                    Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).XmitMsg(j) = Queue.Synchronized(New Queue)
                    Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).RcvMsg(j) = New ClassGARVIDEX.RcvMsgStruct
                    Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).RcvMsg(j).EXP = New ClassGARVIDEX.ClassCOMMessage(GARVIDEXExtraIdx)
                    Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).RcvMsg(j).ACT = New ClassGARVIDEX.ClassCOMMessage(GARVIDEXExtraIdx)
                Next

                ' Every port starts as Use = True and Enabled = False. PortName numbers ports from
                ' 1, so cnt = 0 gives "Extra1" and cnt = 1 gives "Extra2".
                Use = True
                Enabled = False
                PortName = "Extra" & (cnt + 1).ToString
                PortType = CANPortTypes.HS

                AEEnableFlg = False
                PaddingEnFlg = False

                ' ReDim without Preserve makes new arrays on each pass, so each port gets its own
                ' filter arrays and no port shares one with another. The sizes match
                ' InitializeSettings: two slots for GARVIDEX853 and four for GARVIDEX423.
                ReDim AcceptID_GARVIDEX853(1)
                ReDim Mask_GARVIDEX853(1)
                ReDim AcceptID_GARVIDEX423(3)
                ReDim Mask_GARVIDEX423(3)

                ' <Channel1> is not listed in ReplaceNames, so this template does not fill it.
                BaudRate_Normal.CommandString = "7x 0A <Channel1> 02"
                BaudRate_Normal.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate_Normal.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                BaudRate_Normal.ReplaceNames = ""
                BaudRate_Normal.ReplaceNamesValues = ""

                ' Only GARVIDEX423 lists this command, so only it receives the secondary-rate byte.
                BaudRate_CANFD.CommandString = "7x 0A <Channel1> 02 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRate_CANFD.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate_CANFD.ModelTypes = "GARVIDEX423"
                ' One name and one value: <GARVIDEX423_PortIdx2_3BaudRateSecondary1> is given
                ' "0C".
                BaudRate_CANFD.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRate_CANFD.ReplaceNamesValues = "0C"

                ' <Channel1> is left unfilled here. Only <MM1> has a value in this template.
                MaskMode.CommandString = "7x 2B <Channel1> <MM1>"
                MaskMode.CommandType = ClassGARVIDEX.CommandTypes._String
                MaskMode.ModelTypes = "GARVIDEX843,GARVIDEX853"
                MaskMode.ReplaceNames = "<MM1>"
                MaskMode.ReplaceNamesValues = "02"

                ' Slots 0 and 1 use the same command text. They differ only in their values: the
                ' second field is 0 or 1, and the last value is two bytes in slot 0 and four bytes
                ' in slot 1.
                AcceptID_GARVIDEX853(0).CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                AcceptID_GARVIDEX853(0).CommandType = ClassGARVIDEX.CommandTypes._String
                ' Spacing around the commas in ModelTypes differs between commands ("GARVIDEX843 ,
                ' GARVIDEX853" here, "GARVIDEX843,GARVIDEX853" elsewhere). Keep that in mind when matching model
                ' names.
                AcceptID_GARVIDEX853(0).ModelTypes = "GARVIDEX843 , GARVIDEX853"
                ' Three comma-separated names and three comma-separated values. Read in order they
                ' pair as <_11_29Bit_RTR_5>=4, <ACCEPT_ID_5>=0 and <ACCEPT_Value4>="07 FF".
                ' Because commas split both lists, no value may contain a comma.
                AcceptID_GARVIDEX853(0).ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                AcceptID_GARVIDEX853(0).ReplaceNamesValues = "4,0,07 FF"
                AcceptID_GARVIDEX853(1).CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                AcceptID_GARVIDEX853(1).CommandType = ClassGARVIDEX.CommandTypes._String
                AcceptID_GARVIDEX853(1).ModelTypes = "GARVIDEX843 , GARVIDEX853"
                AcceptID_GARVIDEX853(1).ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                AcceptID_GARVIDEX853(1).ReplaceNamesValues = "C,1,1F FF FF FF"

                ' These use the same command text and value widths as the GARVIDEX853 accept
                ' filters, but the first value is 0 where GARVIDEX853 uses 4 and C. Slots 2 and 3
                ' of the GARVIDEX423 arrays keep default field values.
                AcceptID_GARVIDEX423(0).CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                AcceptID_GARVIDEX423(0).CommandType = ClassGARVIDEX.CommandTypes._String
                AcceptID_GARVIDEX423(0).ModelTypes = "GARVIDEX423"
                AcceptID_GARVIDEX423(0).ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                AcceptID_GARVIDEX423(0).ReplaceNamesValues = "0,0,07 FF"
                AcceptID_GARVIDEX423(1).CommandString = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                AcceptID_GARVIDEX423(1).CommandType = ClassGARVIDEX.CommandTypes._String
                AcceptID_GARVIDEX423(1).ModelTypes = "GARVIDEX423"
                AcceptID_GARVIDEX423(1).ReplaceNames = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                AcceptID_GARVIDEX423(1).ReplaceNamesValues = "0,1,1F FF FF FF"

                ' Mask templates use command 2C and the <_11_29Bit_RTRMask_5> placeholder in place
                ' of the RTR one. Both GARVIDEX853 masks start with C.
                Mask_GARVIDEX853(0).CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                Mask_GARVIDEX853(0).CommandType = ClassGARVIDEX.CommandTypes._String
                Mask_GARVIDEX853(0).ModelTypes = "GARVIDEX843 , GARVIDEX853"
                Mask_GARVIDEX853(0).ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                Mask_GARVIDEX853(0).ReplaceNamesValues = "C,0,07 FF"
                Mask_GARVIDEX853(1).CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                Mask_GARVIDEX853(1).CommandType = ClassGARVIDEX.CommandTypes._String
                Mask_GARVIDEX853(1).ModelTypes = "GARVIDEX843 , GARVIDEX853"
                Mask_GARVIDEX853(1).ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                Mask_GARVIDEX853(1).ReplaceNamesValues = "C,1,1F FF FF FF"

                ' The GARVIDEX423 mask values are zero bytes, two wide in slot 0 and four wide in
                ' slot 1. These match the widths of the accept values in the same slots.
                Mask_GARVIDEX423(0).CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                Mask_GARVIDEX423(0).CommandType = ClassGARVIDEX.CommandTypes._String
                Mask_GARVIDEX423(0).ModelTypes = "GARVIDEX423"
                Mask_GARVIDEX423(0).ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                Mask_GARVIDEX423(0).ReplaceNamesValues = "0,0,00 00"
                Mask_GARVIDEX423(1).CommandString = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
                Mask_GARVIDEX423(1).CommandType = ClassGARVIDEX.CommandTypes._String
                Mask_GARVIDEX423(1).ModelTypes = "GARVIDEX423"
                Mask_GARVIDEX423(1).ReplaceNames = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
                Mask_GARVIDEX423(1).ReplaceNamesValues = "0,1,00 00 00 00"

                ' PacingTimer and FlowControlID list only GARVIDEX843 and GARVIDEX853, like
                ' MaskMode. No GARVIDEX423 form of them is built here.
                PacingTimer.CommandString = "7x 3F <Channel1> <Pacing_Interval1>"
                PacingTimer.CommandType = ClassGARVIDEX.CommandTypes._String
                PacingTimer.ModelTypes = "GARVIDEX843,GARVIDEX853"
                PacingTimer.ReplaceNames = "<Pacing_Interval1>"
                PacingTimer.ReplaceNamesValues = "00"

                FlowControlID.CommandString = "7x 0F <Channel1> <FlowControlID4>"
                FlowControlID.CommandType = ClassGARVIDEX.CommandTypes._String
                FlowControlID.ModelTypes = "GARVIDEX843,GARVIDEX853"
                FlowControlID.ReplaceNames = "<FlowControlID4>"
                FlowControlID.ReplaceNamesValues = "07 E0"

                ' The whole command string is one placeholder, so after substitution only the
                ' value "00" is left, with no command header.
                PaddingByte.CommandString = "<PaddingByte1>"
                PaddingByte.CommandType = ClassGARVIDEX.CommandTypes._String
                PaddingByte.ModelTypes = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
                PaddingByte.ReplaceNames = "<PaddingByte1>"
                PaddingByte.ReplaceNamesValues = "00"

                RcvrMsgMask = ""
                ' COMLossTime is 30 in whatever unit the code reading COMLossTimer uses.
                ' Stopwatch.StartNew returns a watch that is already running.
                COMLossTime = 30

                'needed in initialization until we refactor
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).Use = Use
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).Enabled = Enabled
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).PortName = PortName
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).PortType = PortType
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).BaudRate_Normal = BaudRate_Normal
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).BaudRate_CANFD = BaudRate_CANFD
                ' The single MaskMode template goes into the field named MaskMode_GARVIDEX853.
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).MaskMode_GARVIDEX853 = MaskMode
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).AcceptID_GARVIDEX853 = AcceptID_GARVIDEX853
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).Mask_GARVIDEX853 = Mask_GARVIDEX853
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).AcceptID_GARVIDEX423 = AcceptID_GARVIDEX423
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).Mask_GARVIDEX423 = Mask_GARVIDEX423
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).PacingTimer = PacingTimer
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).AEEnableFlg = AEEnableFlg
                ' FlowControlID is stored as RcvFlowControlID.
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).RcvFlowControlID = FlowControlID
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).PaddingEnFlg = PaddingEnFlg
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).PaddingByte = PaddingByte
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).RcvrMsgMask = RcvrMsgMask
                ' COMLoss is cleared and the timer restarts, so any loss measurement counts from
                ' this initialization.
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).COMLoss = False
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).COMLossTimer = Stopwatch.StartNew
                Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).CAN(cnt).COMLossTime = COMLossTime

            Next

        End Sub

        ''' <summary>
        ''' A negative index checks every DUT and every unit offset within it. An index from 0 to
        ''' GARVIDEXCnt-1 checks only that DUT, and an index at or above GARVIDEXCnt returns False. With
        ''' GARVIDEXCnt or NoOfAVTsPerDut at zero, the negative-index check returns True.
        ''' </summary>
        Function CheckIfNetworkIsConnected(ByVal GARVIDEXIdx As Integer) As Boolean

            ' The result starts True and is only ever set to False. If no check fails, True comes
            ' back.
            CheckIfNetworkIsConnected = True

            If GARVIDEXIdx <= -1 Then
                ' GARVIDEXIdx is ByVal, so reusing it as the loop variable does not change the caller's
                ' value.
                For GARVIDEXIdx = 0 To Configuration.GARVIDEXCnt - 1
                    For GARVIDEXOffsetOfDUTIdx = 0 To Configuration.NoOfAVTsPerDut - 1
                        ' A device is read by DUT index and offset, so the table must cover
                        ' GARVIDEXCnt by NoOfAVTsPerDut. For example, with GARVIDEXCnt = 2,
                        ' NoOfAVTsPerDut = 1 and only (1,0) disconnected, DUT 0 passes, DUT 1 sets
                        ' False and the loops end.
                        If Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).DeviceStatusFlg = False Then
                            CheckIfNetworkIsConnected = False
                            Exit For
                        End If
                    Next
                    ' Exit For in the inner loop leaves only that loop. This check is needed to
                    ' stop the outer loop as well. Without it the result would still be False, but
                    ' the rest of the DUTs would be scanned for nothing.
                    If CheckIfNetworkIsConnected = False Then Exit For
                Next
            ElseIf GARVIDEXIdx < Configuration.GARVIDEXCnt Then
                For GARVIDEXOffsetOfDUTIdx = 0 To Configuration.NoOfAVTsPerDut - 1
                    If Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).DeviceStatusFlg = False Then
                        CheckIfNetworkIsConnected = False
                        Exit For
                    End If
                Next
            Else
                CheckIfNetworkIsConnected = False
            End If

        End Function
        ''' <summary>
        ''' Uses the same index rule as CheckIfNetworkIsConnected. A unit counts as initialized only
        ''' when InitializedFlg is True and SendInitializeFlg is False. If SendInitializeFlg is set,
        ''' the unit reports False even when InitializedFlg is True.
        ''' </summary>
        Function CheckIfNetworkIsInitialized(ByVal GARVIDEXIdx As Integer) As Boolean

            CheckIfNetworkIsInitialized = True

            If GARVIDEXIdx <= -1 Then
                For GARVIDEXIdx = 0 To Configuration.GARVIDEXCnt - 1
                    For GARVIDEXOffsetOfDUTIdx = 0 To Configuration.NoOfAVTsPerDut - 1
                        ' OrElse skips the SendInitializeFlg read once InitializedFlg is False.
                        ' The result is the same either way.
                        If Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).InitializedFlg = False OrElse Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).SendInitializeFlg = True Then
                            CheckIfNetworkIsInitialized = False
                            Exit For
                        End If
                    Next
                    If CheckIfNetworkIsInitialized = False Then Exit For
                Next
            ElseIf GARVIDEXIdx < Configuration.GARVIDEXCnt Then
                For GARVIDEXOffsetOfDUTIdx = 0 To Configuration.NoOfAVTsPerDut - 1
                    If Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).InitializedFlg = False OrElse Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).SendInitializeFlg = True Then
                        CheckIfNetworkIsInitialized = False
                        Exit For
                    End If
                Next
            Else
                CheckIfNetworkIsInitialized = False
            End If

        End Function
        ''' <summary>
        ''' Uses the same index rule as CheckIfNetworkIsConnected, but tests PowerUpAttempedFlg.
        ''' With a negative index it is True only if every device of every DUT has that flag set.
        ''' </summary>
        Function CheckIfNetworkAttemptedPowerup(ByVal GARVIDEXIdx As Integer) As Boolean

            CheckIfNetworkAttemptedPowerup = True

            If GARVIDEXIdx <= -1 Then
                For GARVIDEXIdx = 0 To Configuration.GARVIDEXCnt - 1
                    For GARVIDEXOffsetOfDUTIdx = 0 To Configuration.NoOfAVTsPerDut - 1
                        If Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).PowerUpAttempedFlg = False Then
                            CheckIfNetworkAttemptedPowerup = False
                            Exit For
                        End If
                    Next
                    If CheckIfNetworkAttemptedPowerup = False Then Exit For
                Next
            ElseIf GARVIDEXIdx < Configuration.GARVIDEXCnt Then
                For GARVIDEXOffsetOfDUTIdx = 0 To Configuration.NoOfAVTsPerDut - 1
                    If Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).PowerUpAttempedFlg = False Then
                        CheckIfNetworkAttemptedPowerup = False
                        Exit For
                    End If
                Next
            Else
                CheckIfNetworkAttemptedPowerup = False
            End If

        End Function
        ''' <summary>
        ''' A negative index checks every extra unit and returns True when GARVIDEXExtraCnt is zero.
        ''' </summary>
        Function CheckIfExtraNetworkIsConnected(ByVal GARVIDEXExtraIdx As Integer) As Boolean

            CheckIfExtraNetworkIsConnected = True

            ' Extra units are held in a one-dimensional array, so there is no loop over offsets,
            ' unlike the DUT checks.
            If GARVIDEXExtraIdx <= -1 Then
                For GARVIDEXExtraIdx = 0 To Configuration.GARVIDEXExtraCnt - 1
                    If Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).DeviceStatusFlg = False Then
                        CheckIfExtraNetworkIsConnected = False
                        Exit For
                    End If
                Next
            ElseIf GARVIDEXExtraIdx < Configuration.GARVIDEXExtraCnt Then
                If Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).DeviceStatusFlg = False Then
                    CheckIfExtraNetworkIsConnected = False
                End If
            End If

        End Function
        ''' <summary>
        ''' Uses the same index rule as CheckIfExtraNetworkIsConnected, including True for an
        ''' out-of-range index. Only InitializedFlg is tested; extra units have no SendInitializeFlg
        ''' test here.
        ''' </summary>
        Function CheckIfExtraNetworkIsInitialized(ByVal GARVIDEXExtraIdx As Integer) As Boolean

            CheckIfExtraNetworkIsInitialized = True

            If GARVIDEXExtraIdx <= -1 Then
                For GARVIDEXExtraIdx = 0 To Configuration.GARVIDEXExtraCnt - 1
                    If Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).InitializedFlg = False Then
                        CheckIfExtraNetworkIsInitialized = False
                        Exit For
                    End If
                Next
            ElseIf GARVIDEXExtraIdx < Configuration.GARVIDEXExtraCnt Then
                If Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).InitializedFlg = False Then
                    CheckIfExtraNetworkIsInitialized = False
                End If
            End If

        End Function
        ''' <summary>
        ''' Uses the same index rule as CheckIfExtraNetworkIsConnected and tests PowerUpAttempedFlg
        ''' on each extra unit.
        ''' </summary>
        Function CheckIfExtraNetworkAttemptedPowerup(ByVal GARVIDEXExtraIdx As Integer) As Boolean

            CheckIfExtraNetworkAttemptedPowerup = True

            If GARVIDEXExtraIdx <= -1 Then
                For GARVIDEXExtraIdx = 0 To Configuration.GARVIDEXExtraCnt - 1
                    If Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).PowerUpAttempedFlg = False Then
                        CheckIfExtraNetworkAttemptedPowerup = False
                        Exit For
                    End If
                Next
            ElseIf GARVIDEXExtraIdx < Configuration.GARVIDEXExtraCnt Then
                If Configuration.GARVIDEXExtra(GARVIDEXExtraIdx).PowerUpAttempedFlg = False Then
                    CheckIfExtraNetworkAttemptedPowerup = False
                End If
            End If

        End Function

        ''' <summary>
        ''' Initialize must be called explicitly, because a structure's fields start at their
        ''' defaults. Until it runs, Type is the first enum member and XmitPacket is Nothing.
        ''' </summary>
        Structure ISO15765CANStruct
            Dim Type As Mode15765Types
            Structure FlowControlStruct
                Dim XmitPacket As String
                Sub Initialize()
                    ' A fixed packet of eight space-separated byte tokens, written in the same
                    ' style as the command strings.
                    XmitPacket = "30 00 0A 00 00 00 00 00"
                End Sub
            End Structure
            Dim FlowControl As FlowControlStruct
            Sub Initialize()
                Type = Mode15765Types.None
                FlowControl.Initialize()
            End Sub
            Enum Mode15765Types
                None
                GARVIDEX
            End Enum
        End Structure

        ''' <summary>
        ''' Time constants are written as milliseconds over 1000, so they hold seconds. For example,
        ''' ResetBeforeSendDelay is 500 / 1000 = 0.5 and DiagnosticCOMTimeout is 100 / 1000 = 0.1.
        ''' </summary>
        Structure Defaults

            Const ConnectOnPowerup As Boolean = False
            Const ConnectOnPowerupTime As Double = 10 '10 seconds
            Const DisconnectedTime As Double = 1000 / 1000 '1 second
            Const ConnectBetweenAttemptTime As Double = 1000 / 1000 '1 second
            Const ConnectOnLostConnectionAutomatic As Boolean = False
            Const Write_AVTCMDMessages As Boolean = True
            Const GARVIDEXConfigFileName As String = "GARVIDEXConfiguration.ini"
            Const GARVIDEXExtra_ConfigFileName As String = "GARVIDEXExtra_Configuration.ini"
            ''' <summary>
            ''' The file name holds a &lt;Guid&gt; placeholder token, which must be replaced before
            ''' the name is used.
            ''' </summary>
            Const GARVIDEXConfigFileNameError As String = "GARVIDEXConfiguration_<Guid>.~sv"
            Const ResetBeforeSendDelay As Double = 500 / 1000
            Const ResetAfterSendDelay As Double = 2000 / 1000 '2000ms 1000 not working yet
            Const DiagnosticCOMTimeout As Double = 100 / 1000
            Const DiagnosticCOMMessageRetryAttempts As Integer = 6
            Const DisablePeriodicsBeforeSendFlg As Boolean = True 'no change noted
            Const DisableMultiframePacketDetection As Boolean = False
            Const PacketCorruptCountLimit As Integer = 2
            Const IpAddresses As String = "192.168.1.70"
            Const IpAddressesExtra As String = "192.168.1.71,192.168.1.72,192.168.1.73,192.168.1.74,192.168.1.75,192.168.1.76,192.168.1.77,192.168.1.78,192.168.1.79,192.168.1.80,192.168.1.81,192.168.1.82,192.168.1.83,192.168.1.84,192.168.1.85,192.168.1.86,192.168.1.87,192.168.1.88,192.168.1.89,192.168.1.90"
            ''' <summary>
            ''' IPPort and IPPortExtra both hold 10001. InitializeSettings reads IPPortExtra.
            ''' </summary>
            Const IPPort As Integer = 10001
            Const IPPortExtra As Integer = 10001
            Const UseIpAddressAfterDUTsForGARVIDEXExtraFlg As Boolean = True


            Const NoOfDebugAVTs As Integer = -1 'negative one uses network hardware
            Const ConnectGARVIDEXNetworkOnStart As Boolean = True

            Const NoOfAVTsPerDUT As Integer = 1
            Const DTCsAvailable As Boolean = False
            Const BlackBoxAvailable As Boolean = False

            Const NoOfDebugExtraAVTs As Integer = 0
            'cannot have more garvidex823 and 423 than 6

            'These are just used in initialization for memory allocation
            Const AbsoluteMaxNoOfCANPortsPerGARVIDEX As Integer = 4
            ''' <summary>
            ''' The absolute maxima equal the largest per-model counts below: 4 CAN ports and 8 LIN
            ''' ports, both set by GARVIDEX423.
            ''' </summary>
            Const AbsoluteMaxNoOfLINPortsPerGARVIDEX As Integer = 8
            'This 1 is just used in initialization for memory allocation
            Const NoOfExtraAVTs As Integer = 1

            'other than garvidex423 (mcd) right now is a single ended variable
            Const NoOfCANPortsPerExtraGARVIDEX As Integer = 1

            'has to be true
            Const AllDUTInfoTheSameForAVTs As Boolean = True
            Const CTLUpdateTime As Double = 500 / 1000
            Const CTLPWMUpdateTime As Double = 500 / 1000
            Const CTLExtraUpdateTime As Double = 500 / 1000

            Const InitializeRcvMsgTime As Double = 50 / 1000

            Const CommandsInBetweenTime As Double = 0 / 1000

            Const GARVIDEX423BufferXmitBufferObjectCAN0 As Integer = 2 '1 hs1, 2 ms, 0 unknown (will be found automatically found)
            Const GARVIDEX423BufferXmitBufferObjectCAN1 As Integer = 2 '0 also garvidex423 acts as autoXmit in all 8 full fifos for can0-3
            Const GARVIDEX423BufferXmitBufferObjectCAN2 As Integer = 0 'we must use our own can2-3 xmit hardware buffers until when 
            Const GARVIDEX423BufferXmitBufferObjectCAN3 As Integer = 0 'should only be one for all CANS

            ''' <summary>
            ''' The nested structures group limits by model, read as
            ''' Defaults.GARVIDEX423.NoOfCANPortsPerGARVIDEX and the like.
            ''' </summary>
            Structure GARVIDEX423
                Const NoOfCANPortsPerGARVIDEX As Integer = 4
                Const MaxNoOfCANPortsPerGARVIDEX As Integer = 4
                Const NoOfLINPortsPerGARVIDEX As Integer = 8
                Const MaxNoOfLINPortsPerGARVIDEX As Integer = 8
            End Structure
            Structure GARVIDEX843
                Const NoOfCANPortsPerGARVIDEX As Integer = 2
                Const MaxNoOfCANPortsPerGARVIDEX As Integer = 2
                Const NoOfLINPortsPerGARVIDEX As Integer = 1
                Const MaxNoOfLINPortsPerGARVIDEX As Integer = 1
            End Structure
            Structure GARVIDEX853
                Const NoOfCANPortsPerGARVIDEX As Integer = 2
                Const MaxNoOfCANPortsPerGARVIDEX As Integer = 2
                Const NoOfLINPortsPerGARVIDEX As Integer = 1
                ''' <summary>
                ''' For GARVIDEX853 the LIN maximum (2) is higher than the default LIN count (1). In
                ''' every other entry the two values match.
                ''' </summary>
                Const MaxNoOfLINPortsPerGARVIDEX As Integer = 2
            End Structure

            ''' <summary>
            ''' Text is the log header, and each constant is a zero-based column in its comma list.
            ''' For example, ID = 6 picks "ID (PID)". D1 to D7 have no constants and sit at columns
            ''' 10 to 16 of Text. Reordering Text means these numbers must change too.
            ''' </summary>
            Structure HeaderCOMCANLog 'displayed
                Const Text As String = "Date,Time,DUTIdx,GARVIDEXOffsetOfDUTIdx,Port Name,Xmit/Rcv,ID (PID),EDL,BRS,D0,D1,D2,D3,D4,D5,D6,D7"
                Const Date_ As Integer = 0
                Const Time_ As Integer = 1
                Const DUTIdx As Integer = 2
                Const GARVIDEXOffsetOfDUTIdx As Integer = 3
                Const PortName As Integer = 4
                Const Xmit_Rcvr As Integer = 5
                Const ID As Integer = 6
                Const EDL As Integer = 7 'Extended Data Length (set to 1 if this is a CAN FD frame, else set to 0)
                Const BRS As Integer = 8 'Bit Rate Switch (set to 1 in the CAN FD frame if the data portion of the frame used the higher data rate (secondary baud rate), else set to 0)
                Const D0 As Integer = 9 'Data bytes 0-7

            End Structure

        End Structure

    End Structure

    Partial Structure ValueStruct

        ''' <summary>
        ''' String fields hold the value in its different stages as text. ByteIdx, BitIdx and Type
        ''' are the numeric fields.
        ''' </summary>
        Dim Actual As String ' value set by tester but not read back by garvidex
        Dim Encoded As String
        Dim PacketDecoded As String
        Dim Decoded As String
        Dim ByteIdx As Integer
        Dim BitIdx As Integer
        Dim Type As Integer
        Dim _Time As String
        Dim _Error As ErrorStruct
        Dim Failed As String
        Dim ConvertedLimits As String
        Dim Formula As String

        ''' <summary>
        ''' The code 5 has no branch, so it falls into Else like any unknown code. For example, 5
        ''' and 0 both return ValueTypes._Error.
        ''' </summary>
        Function GetValueType(ByVal ValueTypeValue As Integer) As ValueTypes

            If ValueTypeValue = 1 Then
                GetValueType = ValueTypes._Double
            ElseIf ValueTypeValue = 2 Then
                GetValueType = ValueTypes._int64
            ElseIf ValueTypeValue = 3 Then
                GetValueType = ValueTypes._Uint64
            ElseIf ValueTypeValue = 4 Then
                GetValueType = ValueTypes._Uint64D
            ElseIf ValueTypeValue = 6 Then
                GetValueType = ValueTypes._String
            ElseIf ValueTypeValue = 7 Then
                GetValueType = ValueTypes._Hex
            Else
                GetValueType = ValueTypes._Error
            End If

        End Function

        ''' <summary>
        ''' The code 4 has no branch. Both 4 and any unknown code return ErrorTypes.None, so an
        ''' unknown code looks the same as "no error".
        ''' </summary>
        Function ErrorType(ByVal ErrorTypeValue As Integer) As ErrorTypes

            If ErrorTypeValue = 1 Then
                ErrorType = ErrorTypes.FixedDataMismatch
            ElseIf ErrorTypeValue = 2 Then
                ErrorType = ErrorTypes.Decode
            ElseIf ErrorTypeValue = 3 Then
                ErrorType = ErrorTypes.Length
            ElseIf ErrorTypeValue = 5 Then
                ErrorType = ErrorTypes.FileNameLength
            Else
                ErrorType = ErrorTypes.None
            End If

        End Function

    End Structure

End Class
