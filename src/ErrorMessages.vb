''' <summary>
''' Holds the numeric codes and the text templates the program uses to report errors and
''' informational events, and runs no logic. Code sorts negative error codes by area (test file,
''' fixture, limit, application, and a Ctrl structure with one nested enum per device or subsystem)
''' and also holds positive info codes. Every area except Info marks its bounds, with EStart and
''' EEnd enum members or, in Ctrl, constants. _Format follows the same nesting with composite format
''' strings whose names repeat the code digits without the minus sign, so a template can be matched
''' to a code by name and filled with String.Format. ColorIndex numbers four of the error areas from
''' 0 to 3.
''' </summary>
Module ErrorMessages

    ''' <summary>
    ''' Defines the general application level error messages
    ''' </summary>
    Public Structure Code
        ''' <summary>
        ''' Test File Loading errors
        ''' </summary>
        Enum File
            ''' <summary>
            ''' EStart shares -1000 with E1000, and with two names on one value Enum.ToString may
            ''' return either name for -1000, so nothing should depend on which one it gives.
            ''' Because codes are negative, EStart is the largest value and EEnd the smallest: a
            ''' code c belongs to this block when EEnd &lt;= c &lt;= EStart, e.g. -1010 qualifies
            ''' since -1999 &lt;= -1010 &lt;= -1000.
            ''' </summary>
            EStart = -1000
            E1000 = -1000 ' The specified file is not compatible, please update test script
            E1001 = -1001 ' File not found: {filename}
            E1002 = -1002 ' Invalid Axis MinVoltage and MaxVoltage Ranges in test cases.
            E1010 = -1010 ' Error saving data to file {filename}
            E1011 = -1011 ' Selected Part Number file not found in database - please select another part number
            E1012 = -1012 ' There was an error in the parth number file - please contact an administrator
            E1013 = -1013
            E1014 = -1014 ' Air Bag Angle change test spec download required.
            E1015 = -1015 ' Measurement Type Changed. Test Spec requires Sync

            ''' <summary>
            ''' EEnd is only the lower bound of the block; the integers between the last named code
            ''' (-1015) and -1999 have no member name, and Enum.ToString shows such a value as a
            ''' bare number.
            ''' </summary>
            EEnd = -1999
        End Enum

        ''' <summary>
        ''' Fixture related errors
        ''' </summary>
        Enum Fixture

            ''' <summary>
            ''' Fixture codes occupy -5000 to -5999, and EStart again aliases the first code
            ''' (E5000), so the same two-names-on-one-value rule applies.
            ''' </summary>
            EStart = -5000
            E5000 = -5000
            ''' <summary>
            ''' E5088 is the only other named fixture value, so any other integer in the block
            ''' converts to a number string rather than a member name.
            ''' </summary>
            E5088 = -5088

            EEnd = -5999
        End Enum


        ''' <summary>
        ''' Error codes for invalid control values
        ''' </summary>
        Enum Limit

            ''' <summary>
            ''' Limit codes occupy -4000 to -4999, with E4000 the sole named code and again sharing
            ''' its value with EStart.
            ''' </summary>
            EStart = -4000
            E4000 = -4000

            EEnd = -4999
        End Enum
        
        '=====================================================================
        'The below enum holds an error code from -9000 to - 9999
        '=====================================================================
        ''' <summary>
        ''' Error codes specific to application
        ''' </summary>
        Enum App
            ''' <summary>
            ''' Application codes occupy -9000 to -9999; as in the other blocks, a range test must
            ''' read EEnd &lt;= code &lt;= EStart because the values grow more negative.
            ''' </summary>
            EStart = -9000
            ''' <summary>
            ''' The note on this member contains a {0} slot, and _Format.App.E90xx is a
            ''' one-placeholder template whose digits cover the -90xx block.
            ''' </summary>
            E9000 = -9000 ' Activate functionality when you have FDT FlexInterface for '{0}' installed.

            '=====================================================================
            'Added new errors 
            '=====================================================================
            E9001 = -9001
            E9002 = -9002
            E9003 = -9003
            E9004 = -9004
            E9005 = -9005

            E9006 = -9006
            E9007 = -9007
            E9008 = -9008
            E9009 = -9009
            E9010 = -9010
            E9011 = -9011


            E9013 = -9013
            E9014 = -9014
            E9015 = -9015
            E9016 = -9016
            E9017 = -9017
            E9018 = -9018
            E9019 = -9019
            E9020 = -9020
            E9021 = -9021
            E9022 = -9022
            E9023 = -9023
            E9024 = -9024
            E9025 = -9025
            E9026 = -9026
            E9027 = -9027
            E9028 = -9028
            E9029 = -9029
            E9030 = -9030
            E9031 = -9031
            E9032 = -9032
            E9033 = -9033
            E9034 = -9034
            E9035 = -9035
            E9036 = -9036
            E9037 = -9037

            ''' <summary>
            ''' Named App codes stop at -9037, so -9038 through -9999 remain free inside the
            ''' declared block, and a new member kept there still satisfies EEnd &lt;= code &lt;=
            ''' EStart.
            ''' </summary>
            EEnd = -9999
        End Enum

        ''' <summary>
        ''' Informational codes are positive and declared As Integer explicitly, and they have no
        ''' EStart or EEnd. Every error code in this module is negative, so the sign alone separates
        ''' an info event from an error. Values come in groups (1001-1012, 1051-1052, 1101-1141,
        ''' 1301-1302, 1401-1404, 1501), and _Format.Info.I100x is the only template under
        ''' _Format.Info.
        ''' </summary>
        Enum Info As Integer
            I1001 = 1001
            I1002 = 1002
            I1003 = 1003
            I1004 = 1004
            I1005 = 1005
            I1006 = 1006
            I1007 = 1007
            I1008 = 1008
            I1009 = 1009
            I1010 = 1010
            I1011 = 1011
            I1012 = 1012

            I1051 = 1051
            I1052 = 1052

            I1101 = 1101
            I1102 = 1102
            I1103 = 1103
            I1104 = 1104
            I1105 = 1105
            I1106 = 1106
            I1107 = 1107
            I1108 = 1108
            I1109 = 1109
            I1110 = 1110
            I1111 = 1111
            I1112 = 1112
            I1113 = 1113
            I1114 = 1114
            I1115 = 1115
            I1116 = 1116
            I1117 = 1117
            I1118 = 1118
            I1119 = 1119
            I1120 = 1120
            I1121 = 1121
            I1122 = 1122
            I1123 = 1123
            I1124 = 1124
            I1125 = 1125
            I1126 = 1126
            I1127 = 1127
            I1128 = 1128
            I1129 = 1129


            I1130 = 1130
            I1131 = 1131
            I1132 = 1132
            I1133 = 1133
            I1134 = 1134
            I1135 = 1135
            I1136 = 1136
            I1137 = 1137
            I1138 = 1138
            I1139 = 1139
            I1140 = 1140
            I1141 = 1141

            I1301 = 1301
            I1302 = 1302
            I1401 = 1401
            I1402 = 1402
            I1403 = 1403
            I1404 = 1404
            I1501 = 1501

        End Enum

        '=====================================================================
        'The below structure hold all controls errors
        'Range :- Starts from "-2000" and "-3999"
        '=====================================================================
        ''' <summary>
        ''' Error codes specific to control related errors
        ''' </summary>
        Structure Ctrl
            ''' <summary>
            ''' The Ctrl range sits in two constants rather than enum members, and each constant
            ''' takes Integer type from its literal. Every value in the nested enums below lies
            ''' between -2000 and -3999, so EEnd &lt;= code &lt;= EStart classifies any of them as a
            ''' control error. Each value also appears in only one nested enum.
            ''' </summary>
            Const EStart = -2000
            Const EEnd = -3999

            ''' <summary>
            ''' Power supply codes run -2400 to -2404; the templates in _Format.Ctrl.PS carry the
            ''' same digits without the sign.
            ''' </summary>
            Public Enum PS
                E2400 = -2400
                E2401 = -2401
                E2402 = -2402
                E2403 = -2403
                E2404 = -2404

            End Enum
            ''' <summary>
            ''' MCC holds sixteen consecutive codes, -2600 through -2615.
            ''' </summary>
            Public Enum MCC
                E2600 = -2600
                E2601 = -2601
                E2602 = -2602
                E2603 = -2603
                E2604 = -2604
                E2605 = -2605
                E2606 = -2606
                E2607 = -2607
                E2608 = -2608
                E2609 = -2609
                E2610 = -2610
                E2611 = -2611
                E2612 = -2612
                E2613 = -2613
                E2614 = -2614
                E2615 = -2615

            End Enum

            ''' <summary>
            ''' -3601 and -3602 sit between GARVIDEX.E3600 (-3600) and GARVIDEX.E3610 (-3610), so no
            ''' value collides. The -36xx digits alone do not identify the device, though; only the
            ''' enum type does, and both device template structures name their template E36xx.
            ''' </summary>
            Public Enum KeysightSL120x
                ' SLX initialization errors
                E3601 = -3601
                E3602 = -3602
            End Enum
            ''' <summary>
            ''' Thirteen consecutive codes from -3700 to -3712. Each has a same-named one-argument
            ''' template in _Format.Ctrl.KeysightRP79xx, where E3700 is the generic text and the
            ''' rest name the failing operation.
            ''' </summary>
            Public Enum KeysightRP79xx
                E3700 = -3700
                E3701 = -3701
                E3702 = -3702
                E3703 = -3703
                E3704 = -3704
                E3705 = -3705
                E3706 = -3706
                E3707 = -3707
                E3708 = -3708
                E3709 = -3709
                E3710 = -3710
                E3711 = -3711
                E3712 = -3712
            End Enum

            ''' <summary>
            ''' Error codes specific Database Access Errors
            ''' </summary>
            Enum Database
                ''' <summary>
                ''' Database codes run -2301 to -2307, and the only template under
                ''' _Format.Ctrl.Database is E23xx, which takes the detail in {0}.
                ''' </summary>
                E2301 = -2301
                E2302 = -2302
                E2303 = -2303
                E2304 = -2304
                E2305 = -2305
                E2306 = -2306
                E2307 = -2307
            End Enum

            ''' <summary>
            ''' ETBC codes run -2180 to -2184 and pair by digits with the E218x template, which
            ''' takes two arguments.
            ''' </summary>
            Enum ETBC
                E2180 = -2180
                E2181 = -2181
                E2182 = -2182
                E2183 = -2183
                E2184 = -2184
            End Enum

            ''' <summary>
            ''' Single-code enums from here on mostly pair with a one-placeholder template of the
            ''' same digits in _Format.Ctrl.
            ''' </summary>
            Enum NI
                E2900 = -2900
            End Enum

            Enum EStop
                E2180 = -2150
            End Enum

            Enum Servo
                E2750 = -2750
            End Enum

            Enum Stepper
                E2775 = -2775
            End Enum

            ''' <summary>
            ''' The BrareliaPGI template E2190 has no placeholder, so String.Format returns it
            ''' unchanged and ignores any arguments passed.
            ''' </summary>
            Enum BrareliaPGI
                E2190 = -2190
            End Enum

            Enum Pressure
                E2450 = -2450
            End Enum

            Enum Inputs
                E2455 = -2455
            End Enum

            Enum ChromaHiPot
                E2730 = -2730
            End Enum

            Enum PWMIO
                E2830 = -2830
            End Enum

            Enum Vitrek95xDevice

                E2960 = -2960
            End Enum

            ''' <summary>
            ''' The BarcodeScanner template E2700 is also fixed text with no slot.
            ''' </summary>
            Enum BarcodeScanner
                E2700 = -2700
            End Enum

            Enum FG
                E2200 = -2200
            End Enum

            Enum SENT
                E2835 = -2835
            End Enum

            Enum PHA
                E2800 = -2800
            End Enum

            Enum Safety
                E2975 = -2975
            End Enum


            ''' <summary>
            ''' Meter, SeedandKey, LVDS, CCA, FPDLink, PLC and Manifold each hold one code, and each
            ''' has a same-digit template with one {0} slot.
            ''' </summary>
            Enum Meter
                E2985 = -2985
            End Enum
            Enum SeedandKey
                E2995 = -2995
            End Enum
            Enum LVDS
                E2980 = -2980
            End Enum
            Enum CCA
                E2825 = -2825
            End Enum
            Enum FPDLink
                E2840 = -2840
            End Enum
            Enum PLC
                E2845 = -2845
            End Enum
            Enum Manifold
                E2950 = -2950
            End Enum
            ''' <summary>
            ''' Codes fall into blocks marked by the labels below: device -3000 to -3008 plus -3100
            ''' and -3101, LIN -3110 to -3128, KLINE -3300, -3301 and -3310 to -3313, and CAN -3600
            ''' plus -3610 to -3649. Every one lies inside the Ctrl range.
            ''' </summary>
            Enum GARVIDEX
                'Devcie
                E3000 = -3000
                E3001 = -3001
                E3002 = -3002
                E3003 = -3003
                E3004 = -3004
                E3005 = -3005
                E3006 = -3006
                E3007 = -3007
                E3008 = -3008

                ''' <summary>
                ''' -3100 and -3101 sit under the device label but share the 31 prefix with the LIN
                ''' block that follows.
                ''' </summary>
                E3100 = -3100
                E3101 = -3101

                'GARVIDEX LIN CMD
                E3110 = -3110
                E3111 = -3111
                E3112 = -3112
                E3113 = -3113
                E3114 = -3114
                E3115 = -3115
                E3116 = -3116
                E3117 = -3117
                E3118 = -3118
                E3119 = -3119
                E3120 = -3120
                E3121 = -3121
                E3122 = -3122
                E3123 = -3123
                E3124 = -3124
                E3125 = -3125
                E3126 = -3126
                E3127 = -3127
                E3128 = -3128

                'GARVIDEX KLINE CMD
                E3300 = -3300
                E3301 = -3301
                E3310 = -3310
                E3311 = -3311
                E3312 = -3312
                E3313 = -3313

                'GARVIDEX CAN CMDS
                E3600 = -3600
                E3610 = -3610  'GARVIDEX_CANConnectErr
                E3611 = -3611  'GARVIDEX_CANConnectErr
                E3612 = -3612  'GARVIDEX_CANConnectErr
                E3613 = -3613  'GARVIDEX_CANConnectErr
                E3614 = -3614 'GARVIDEX_CANDisConnectErr
                E3615 = -3615 'GARVIDEX_CANDisConnectErr
                E3616 = -3616
                E3617 = -3617
                E3618 = -3618
                E3619 = -3619
                E3620 = -3620
                E3621 = -3621
                E3622 = -3622
                E3623 = -3623
                E3624 = -3624
                E3625 = -3625
                E3626 = -3626
                E3627 = -3627
                E3628 = -3628
                E3629 = -3629
                E3630 = -3630  'GARVIDEX_CanSendErr
                E3631 = -3631  'GARVIDEX_EthernetCloseErr
                E3632 = -3632  'GARVIDEX_CanSendErr
                E3633 = -3633  'GARVIDEX_CanSendErr
                E3634 = -3634
                E3635 = -3635
                E3636 = -3636
                E3637 = -3637
                E3638 = -3638
                E3639 = -3639
                E3640 = -3640
                E3641 = -3641
                E3642 = -3642
                E3643 = -3643
                E3644 = -3644
                E3645 = -3645
                E3646 = -3646
                E3647 = -3647
                E3648 = -3648
                E3649 = -3649


            End Enum

            ''' <summary>
            ''' Unknown0 holds fourteen codes between -2001 and -2017, all inside the Ctrl range.
            ''' </summary>
            Enum Unknown0
                E2001 = -2001
                E2004 = -2004
                E2006 = -2006
                E2007 = -2007
                E2008 = -2008
                E2009 = -2009
                E2010 = -2010
                E2011 = -2011
                E2012 = -2012
                E2013 = -2013
                E2014 = -2014
                E2015 = -2015
                E2016 = -2016
                E2017 = -2017
            End Enum
        End Structure

    End Structure

    ''' <summary>
    ''' The four values run from 0 in steps of one, so each can index a four-element array directly.
    ''' Its names cover File, Ctrl, App and Limit errors only.
    ''' </summary>
    Enum ColorIndex
        FileErr = 0
        CtrlsErr = 1
        AppErr = 2
        LimitsErr = 3
    End Enum

    ''' <summary>
    ''' Each template is a composite format string for String.Format. A slot {n} needs at least n+1
    ''' arguments or the call throws FormatException, while surplus arguments are ignored. The
    ''' nesting follows Code, and names keep the code digits without the minus sign.
    ''' </summary>
    Public Structure _Format

        Public Structure Info
            ''' <summary>
            ''' Seven slots, {0} to {6}, so the call needs seven arguments in this order: action,
            ''' action message, operator id, operator level, access name, access level, message.
            ''' Passing fewer throws FormatException, and fields are separated by " | ".
            ''' </summary>
            Public Const I100x As String = "Info | Action: {0} | ActionMsg: {1} | OperatorID: {2} | OperatorLevel: {3} | AccessName: {4} | AccessLevel: {5} | Message: {6}"
        End Structure
        '''<summary>
        '''Output Format Messages (Devices)
        '''</summary>
        Public Structure Ctrl
            Structure PS
                ''' <summary>
                ''' Only E2400 and E2404 take an argument; E2401 to E2403 and E2405 are fixed texts.
                ''' E2404 puts its argument right after GARVIDEX, e.g. String.Format(E2404, 2) gives
                ''' "Error : GARVIDEX2 12V power supply is not functioning properly".
                ''' </summary>
                Public Const E2400 As String = "Error : Power Supply : {0}"
                Public Const E2401 As String = "Error : 12V power supply is not functioning properly"
                Public Const E2402 As String = "Error : 5V power supply is not functioning properly"
                Public Const E2403 As String = "Error : 24V power supply is not functioning properly"
                Public Const E2404 As String = "Error : GARVIDEX{0} 12V power supply is not functioning properly"
                Public Const E2405 As String = "Error : PWM 12V power supply is not functioning properly"
            End Structure

            '-------------------------------------------------------------------------
            Structure MCC
                ''' <summary>
                ''' Both MCC templates take the board in {0}.
                ''' </summary>
                Public Const E260x As String = "Error : Initializing Measurement Computing Digital I/0 : Board {0}"
                Public Const E2620 As String = "Error : Reading Measurement Computing Digital I/0 : Board {0}"
            End Structure

            '-------------------------------------------------------------------------
            Structure KeysightSL120x
                ''' <summary>
                ''' This shares the name E36xx with the GARVIDEX CAN template, so the containing
                ''' structure decides which text appears.
                ''' </summary>
                Public Const E36xx As String = "Error : Keysight SL120x: {0}"
            End Structure
            Structure KeysightRP79xx
                Public Const E3700 As String = "Error : Keysight RP79xx: {0}"
                Public Const E3701 As String = "Error : Exception thrown while opening connection : {0}"
                Public Const E3702 As String = "Error : Exception thrown while closing connection : {0}"
                Public Const E3703 As String = "Error : Exception thrown while setting/getting voltage limit : {0}"
                Public Const E3704 As String = "Error : Exception thrown while setting/getting current positive limit : {0}"
                Public Const E3705 As String = "Error : Exception thrown while setting/getting current negative limit : {0}"
                Public Const E3706 As String = "Error : Exception thrown while setting/getting voltage level : {0}"
                Public Const E3707 As String = "Error : Exception thrown while setting/getting current level : {0}"
                Public Const E3708 As String = "Error : Exception thrown while setting/getting output enable : {0}"
                Public Const E3709 As String = "Error : Exception thrown while setting/getting regulation mode : {0}"
                Public Const E3710 As String = "Error : Exception thrown while measuring voltage : {0}"
                Public Const E3711 As String = "Error : Exception thrown while measuring current : {0}"
                Public Const E3712 As String = "Error : Exception thrown during finalization : {0}"

            End Structure
            '-------------------------------------------------------------------------

            Structure ETBC
                ''' <summary>
                ''' E210x takes one argument, while E2150, E2151 and E218x take two, the device in
                ''' {0} and a second value shown in parentheses. For example, String.Format(E2150,
                ''' 1, "A") gives "Error : ETBC Device 1 (A) - Bad Response".
                ''' </summary>
                Public Const E210x As String = "Error : ETBC Device {0} - Not Responding"
                Public Const E2150 As String = "Error : ETBC Device {0} ({1}) - Bad Response"
                Public Const E2151 As String = "Error : ETBC Device {0} ({1}) - No Response"
                ''' <summary>
                ''' This ends with a colon and space but no slot for the detail, so any detail has
                ''' to be appended to the formatted text rather than passed as an argument.
                ''' </summary>
                Public Const E218x As String = "Error : ETBC Device {0} ({1}) - Network Connection : "
                Public Const E2160 As String = "Error : Opening ETBC Connections"
                Public Const E2161 As String = "Error : Sending ETBC packet to ETBC {0}"
                Public Const E2162 As String = "Error : Receiving ETBC packet from ETBC {0}"
                Public Const E2163 As String = "Error : Function Not supported {0}"
                ''' <summary>
                ''' E2160 and E217X are fixed texts, while E2161 to E2163 take one argument.
                ''' </summary>
                Public Const E217X As String = "Error : Obtaining ETBC packet to send or receive"
            End Structure

            '-------------------------------------------------------------------------
            Structure Database
                Public Const E23xx As String = "Error : Database: {0}"

            End Structure

            '-------------------------------------------------------------------------
            Structure GARVIDEX
                ''' <summary>
                ''' All five take one detail in {0}. Unlike most templates here, they write "Error:"
                ''' with no space before the colon, so a text search for "Error :" does not match
                ''' them.
                ''' </summary>
                Public Const E3xxx As String = "Error: GARVIDEX Device Initialization: {0}"
                Public Const E30xx As String = "Error: GARVIDEX Network: {0}"
                Public Const E31xx As String = "Error: GARVIDEX LIN CMD: {0}"
                Public Const E33xx As String = "Error: GARVIDEX KLINE CMD: {0}"
                Public Const E36xx As String = "Error: GARVIDEX CAN CMD: {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure FPDLInk
                ''' <summary>
                ''' The structure is spelled FPDLInk while the code enum is FPDLink. Visual Basic
                ''' identifiers ignore case, so references may use either spelling.
                ''' </summary>
                Public Const E2840 As String = "Error: FPDLink: {0}"
            End Structure
            Structure PLC
                Public Const E2845 As String = "Error : PLC: {0}"
            End Structure
            Structure Manifold
                Public Const E2950 As String = "Error : Manifold: {0}"
            End Structure
            '-------------------------------------------------------------------------

            Structure LVDS
                Public Const E2980 As String = "Error : LVDS: {0}"
            End Structure
            '-------------------------------------------------------------------------

            Structure CCA
                Public Const E2825 As String = "Error : CCA: {0}"
            End Structure
            '-------------------------------------------------------------------------

            Structure NI
                Public Const E2900 As String = "Error : National Instruments I/0 : {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure EStop
                ''' <summary>
                ''' The EStop template takes one argument in {0}.
                ''' </summary>
                Public Const E215x As String = "Error : ESTOP {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure BrareliaPGI
                Public Const E2190 As String = "Error : Spreadsheet Format Failed"
            End Structure

            '-------------------------------------------------------------------------

            Structure Inputs
                Public Const E2455 As String = "Error : Inputs : {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure Pressure
                Public Const E2450 As String = "Error : Pressure : {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure BarcodeScanner
                Public Const E2700 As String = "Error : Barcode Scanner not functioning properly"
            End Structure

            '-------------------------------------------------------------------------

            Structure ChromaHiPot
                Public Const E2730 As String = "Error : ChromaHiPot: {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure PWMIO
                Public Const E2830 As String = "Error : PWMIO: {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure Vitrek95xDevice
                Public Const E2960 As String = "Error : Vitrek 95x: {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure FG
                ''' <summary>
                ''' This is the only FG template, and it takes the message in {0}.
                ''' </summary>
                Public Const CtrlE22xx As String = "Error : FG Meter: Message {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure SENT
                Public Const E2835 As String = "Error : SENT: {0}"
            End Structure

            '-------------------------------------------------------------------------

            Structure PHA
                Public Const E2800 As String = "Error : PHA: {0}"
            End Structure

            Structure Safety
                Public Const E2975 As String = "Error : Safety: {0}"
            End Structure

            Structure Meter
                Public Const E2985 As String = "Error : Meter: {0}"
            End Structure

            Structure SeedandKey
                Public Const E2995 As String = "Error : SeedandKey: {0}"
            End Structure
            Structure Servo
                Public Const E2750 As String = "Error : Servo: {0}"
            End Structure

            Structure Stepper
                Public Const E2775 As String = "Error : Stepper: {0}"
            End Structure

        End Structure

        ''' <summary>
        ''' Output Format Messages (Application Related)
        ''' </summary>
        Structure App
            ''' <summary>
            ''' Only braces mark slots, so the "(1)" in E91xx is literal text and both templates
            ''' take exactly one argument.
            ''' </summary>
            Public Const E90xx As String = "Error : Message {0}"
            Public Const E91xx As String = "Error : Message {0} SubIndex (1)"
        End Structure


        Structure Fixture
            ''' <summary>
            ''' The fixture template takes the message in {0}.
            ''' </summary>
            Public Const E50xx As String = "Error : Fixture : Message {0}"
        End Structure

        Structure File
            ''' <summary>
            ''' The file template takes the script file name in {0}.
            ''' </summary>
            Public Const E100x As String = "Error : Unable to open Test Script File {0}"
        End Structure


        Structure Limit
            ''' <summary>
            ''' The text matches _Format.App.E90xx exactly, so the formatted output alone does not
            ''' show whether a Limit or an App code produced it.
            ''' </summary>
            Public Const E40xx As String = "Error : Message {0}"
        End Structure

    End Structure


End Module
