' Defines the default command and response templates for GARVIDEX devices on CAN and K-line, as
' nested structures holding only constants. Each command is a group of five constants that share a
' name prefix: a template string of space-separated hex byte tokens with placeholders in angle
' brackets, a command type, a comma-separated list of the models it applies to, a comma-separated
' list of placeholders that have defaults, and a comma-separated list of those defaults in the
' same order. Templates for one model carry a model suffix, while templates valid for all three
' models have none. Send templates sit in the two CMD structures and expected replies in the RES
' structure, and each CMD structure also carries its own timeout defaults.
Partial Public Class ClassGARVIDEX

    Partial Public Structure Defaults_CAN_CMDStruct
        'GARVIDEX-853 Commands
        Public Const CANMode_GARVIDEX853_CommandString As String = "E1 99"
        ''' <summary>
        ''' Every CommandType constant in these structures is CommandTypes._String, so each template
        ''' here is held and handled as text rather than as raw bytes.
        ''' </summary>
        Public Const CANMode_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        ''' <summary>
        ''' The model list is plain comma-separated text. Some lists in these structures have spaces
        ''' around the commas and some do not, so any code that splits a list needs to trim each
        ''' entry before comparing model names.
        ''' </summary>
        Public Const CANMode_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        ''' <summary>
        ''' An empty ReplaceNames goes with an empty default list. The template "E1 99" has no
        ''' angle-bracket placeholder, so nothing in it needs a value.
        ''' </summary>
        Public Const CANMode_GARVIDEX853_ReplaceNames As String = ""
        Public Const CANMode_GARVIDEX853_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' PeriodicGroup1Op and PeriodicGroup2Op use the same template and differ only in the byte
        ''' after &lt;Channel1&gt;: 01 for group 1 and 02 for group 2.
        ''' </summary>
        Public Const PeriodicGroup1Op_GARVIDEX853_CommandString As String = "7x 0C <Channel1> 01 01"
        Public Const PeriodicGroup1Op_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const PeriodicGroup1Op_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const PeriodicGroup1Op_GARVIDEX853_ReplaceNames As String = ""
        Public Const PeriodicGroup1Op_GARVIDEX853_ReplaceNamesValues_Default As String = ""
        Public Const PeriodicGroup2Op_GARVIDEX853_CommandString As String = "7x 0C <Channel1> 02 01"
        Public Const PeriodicGroup2Op_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const PeriodicGroup2Op_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const PeriodicGroup2Op_GARVIDEX853_ReplaceNames As String = ""
        Public Const PeriodicGroup2Op_GARVIDEX853_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' &lt;FlowControlID4&gt; is the only named placeholder here. With its default "07 E0", the
        ''' template becomes "7x 0F &lt;Channel1&gt; 07 E0". The default fills two byte tokens, not
        ''' one.
        ''' </summary>
        Public Const RcvFlowControlID_GARVIDEX853_CommandString As String = "7x 0F <Channel1> <FlowControlID4>"
        Public Const RcvFlowControlID_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const RcvFlowControlID_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const RcvFlowControlID_GARVIDEX853_ReplaceNames As String = "<FlowControlID4>"
        Public Const RcvFlowControlID_GARVIDEX853_ReplaceNamesValues_Default As String = "07 E0"
        Public Const DisablePad_GARVIDEX853_CommandString As String = "7x 27 <Channel1> 00"
        Public Const DisablePad_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const DisablePad_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const DisablePad_GARVIDEX853_ReplaceNames As String = ""
        Public Const DisablePad_GARVIDEX853_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' EnablePad sends two bytes after &lt;Channel1&gt; ("01 00"), while DisablePad sends one
        ''' ("00"), so the two templates differ in length as well as in value.
        ''' </summary>
        Public Const EnablePad_GARVIDEX853_CommandString As String = "7x 27 <Channel1> 01 00"
        Public Const EnablePad_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const EnablePad_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const EnablePad_GARVIDEX853_ReplaceNames As String = ""
        Public Const EnablePad_GARVIDEX853_ReplaceNamesValues_Default As String = ""
        Public Const MM_GARVIDEX853_CommandString As String = "7x 2B <Channel1> <MM1>" 'XLS=02-LS Add/Modify this line in both CAN-RES and CAN-CMD sheets: 7x 2B <Channel1> <MM1>
        Public Const MM_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const MM_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const MM_GARVIDEX853_ReplaceNames As String = "<MM1>"
        ''' <summary>
        ''' With this default, the MM template becomes "7x 2B &lt;Channel1&gt; 02".
        ''' </summary>
        Public Const MM_GARVIDEX853_ReplaceNamesValues_Default As String = "02"
        Public Const DisableAE_GARVIDEX853_CommandString As String = "7x 30 <Channel1> 00"
        Public Const DisableAE_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const DisableAE_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const DisableAE_GARVIDEX853_ReplaceNames As String = ""
        Public Const DisableAE_GARVIDEX853_ReplaceNamesValues_Default As String = ""
        Public Const EnableAE_GARVIDEX853_CommandString As String = "7x 30 <Channel1> 01"
        Public Const EnableAE_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const EnableAE_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const EnableAE_GARVIDEX853_ReplaceNames As String = ""
        Public Const EnableAE_GARVIDEX853_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' PacingTimer fills &lt;Pacing_Interval1&gt; from its default "00", giving "7x 3F
        ''' &lt;Channel1&gt; 00".
        ''' </summary>
        Public Const PacingTimer_GARVIDEX853_CommandString As String = "7x 3F <Channel1> <Pacing_Interval1>"
        Public Const PacingTimer_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const PacingTimer_GARVIDEX853_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const PacingTimer_GARVIDEX853_ReplaceNames As String = "<Pacing_Interval1>"
        Public Const PacingTimer_GARVIDEX853_ReplaceNamesValues_Default As String = "00"
        ''' <summary>
        ''' The literal 0 before &lt;Channel_5&gt; joins the one-digit channel value into a
        ''' two-digit byte. &lt;Channel_5&gt; appears in no ReplaceNames list in these structures,
        ''' so no default here fills it.
        ''' </summary>
        Public Const PeriodicInterval_GARVIDEX853_CommandString As String = "7x 1B 0<Channel_5> <PeriodicMsgNo1> <PeriodicIntervalCount1>"
        Public Const PeriodicInterval_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const PeriodicInterval_GARVIDEX853_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Public Const PeriodicInterval_GARVIDEX853_ReplaceNames As String = "<PeriodicMsgNo1>,<PeriodicIntervalCount1>"
        ''' <summary>
        ''' Two placeholders are named, but the default list is empty, so this group supplies no
        ''' default for either &lt;PeriodicMsgNo1&gt; or &lt;PeriodicIntervalCount1&gt;.
        ''' </summary>
        Public Const PeriodicInterval_GARVIDEX853_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' Two one-digit placeholders, &lt;_11_29Bit_RTR_5&gt; and &lt;Channel_5&gt;, are written
        ''' side by side to make one byte. &lt;ACCEPT_ID_5&gt; takes a literal 0 in front of it. The
        ''' three defaults line up with the three names in ReplaceNames.
        ''' </summary>
        Public Const ACCEPT_ID_11Bit_GARVIDEX853_CommandString As String = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
        Public Const ACCEPT_ID_11Bit_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const ACCEPT_ID_11Bit_GARVIDEX853_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Public Const ACCEPT_ID_11Bit_GARVIDEX853_ReplaceNames As String = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
        ''' <summary>
        ''' Filling each named placeholder from its matching default gives "7x 2A 4&lt;Channel_5&gt;
        ''' 00 07 FF". The first default, "4", becomes the high digit of the third byte, and "07 FF"
        ''' is two bytes.
        ''' </summary>
        Public Const ACCEPT_ID_11Bit_GARVIDEX853_ReplaceNamesValues_Default As String = "4,0,07 FF"
        ''' <summary>
        ''' This template is identical to the 11-bit one. Only the defaults tell the two apart: the
        ''' ID digit 1 instead of 0, and a four-byte value instead of a two-byte one.
        ''' </summary>
        Public Const ACCEPT_ID_29Bit_GARVIDEX853_CommandString As String = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
        Public Const ACCEPT_ID_29Bit_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const ACCEPT_ID_29Bit_GARVIDEX853_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Public Const ACCEPT_ID_29Bit_GARVIDEX853_ReplaceNames As String = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
        ''' <summary>
        ''' Filled from these defaults, the template reads "7x 2A C&lt;Channel_5&gt; 01 1F FF FF
        ''' FF".
        ''' </summary>
        Public Const ACCEPT_ID_29Bit_GARVIDEX853_ReplaceNamesValues_Default As String = "C,1,1F FF FF FF"
        ''' <summary>
        ''' The mask template uses &lt;_11_29Bit_RTRMask_5&gt; in the first digit. That is a
        ''' different placeholder name from the accept template's &lt;_11_29Bit_RTR_5&gt;, so each
        ''' needs its own value. &lt;ACCEPT_ID_5&gt; and &lt;ACCEPT_Value4&gt; are shared names with
        ''' the accept template.
        ''' </summary>
        Public Const Mask_11Bit_GARVIDEX853_CommandString As String = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
        Public Const Mask_11Bit_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const Mask_11Bit_GARVIDEX853_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Public Const Mask_11Bit_GARVIDEX853_ReplaceNames As String = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
        ''' <summary>
        ''' The GARVIDEX853 mask defaults are all ones with a leading C. The GARVIDEX423 mask defaults further
        ''' down are all zeros with a leading 0.
        ''' </summary>
        Public Const Mask_11Bit_GARVIDEX853_ReplaceNamesValues_Default As String = "C,0,07 FF"
        Public Const Mask_29Bit_GARVIDEX853_CommandString As String = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
        Public Const Mask_29Bit_GARVIDEX853_CommandType As CommandTypes = CommandTypes._String
        Public Const Mask_29Bit_GARVIDEX853_ModelTypes As String = "GARVIDEX843 , GARVIDEX853"
        Public Const Mask_29Bit_GARVIDEX853_ReplaceNames As String = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
        ''' <summary>
        ''' This default is the same text as ACCEPT_ID_29Bit_GARVIDEX853's default, so the filled
        ''' 29-bit mask differs from the filled 29-bit accept only in its second byte, 2C instead of
        ''' 2A.
        ''' </summary>
        Public Const Mask_29Bit_GARVIDEX853_ReplaceNamesValues_Default As String = "C,1,1F FF FF FF"

        'GARVIDEX-423 Commands
        Public Const BAUD_33K_GARVIDEX423_PortIdx2_3_CommandString As String = "7x 0A <Channel1> 0A <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        ''' <summary>
        ''' Each GARVIDEX423 baud template is the common BAUD template plus one trailing byte. For 500K,
        ''' "7x 0A &lt;Channel1&gt; 02" becomes "7x 0A &lt;Channel1&gt; 02 0C" with the default.
        ''' </summary>
        Public Const BAUD_33K_GARVIDEX423_PortIdx2_3_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_33K_GARVIDEX423_PortIdx2_3_ModelTypes As String = "GARVIDEX423"
        Public Const BAUD_33K_GARVIDEX423_PortIdx2_3_ReplaceNames As String = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        ''' <summary>
        ''' This refers to a constant declared further down in the same structure, which VB allows
        ''' for constants. Changing GARVIDEX423_PortIdx2_3BaudRateSecondary_2M changes all six baud
        ''' defaults at once.
        ''' </summary>
        Public Const BAUD_33K_GARVIDEX423_PortIdx2_3_ReplaceNamesValues_Default As String = GARVIDEX423_PortIdx2_3BaudRateSecondary_2M
        ''' <summary>
        ''' All six GARVIDEX423 baud templates share the placeholder
        ''' &lt;GARVIDEX423_PortIdx2_3BaudRateSecondary1&gt; and differ only in the rate byte after
        ''' &lt;Channel1&gt;.
        ''' </summary>
        Public Const BAUD_83K_GARVIDEX423_PortIdx2_3_CommandString As String = "7x 0A <Channel1> 0B <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_83K_GARVIDEX423_PortIdx2_3_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_83K_GARVIDEX423_PortIdx2_3_ModelTypes As String = "GARVIDEX423"
        Public Const BAUD_83K_GARVIDEX423_PortIdx2_3_ReplaceNames As String = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_83K_GARVIDEX423_PortIdx2_3_ReplaceNamesValues_Default As String = GARVIDEX423_PortIdx2_3BaudRateSecondary_2M
        Public Const BAUD_125K_GARVIDEX423_PortIdx2_3_CommandString As String = "7x 0A <Channel1> 04 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_125K_GARVIDEX423_PortIdx2_3_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_125K_GARVIDEX423_PortIdx2_3_ModelTypes As String = "GARVIDEX423"
        Public Const BAUD_125K_GARVIDEX423_PortIdx2_3_ReplaceNames As String = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_125K_GARVIDEX423_PortIdx2_3_ReplaceNamesValues_Default As String = GARVIDEX423_PortIdx2_3BaudRateSecondary_2M
        Public Const BAUD_250K_GARVIDEX423_PortIdx2_3_CommandString As String = "7x 0A <Channel1> 03 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_250K_GARVIDEX423_PortIdx2_3_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_250K_GARVIDEX423_PortIdx2_3_ModelTypes As String = "GARVIDEX423"
        Public Const BAUD_250K_GARVIDEX423_PortIdx2_3_ReplaceNames As String = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_250K_GARVIDEX423_PortIdx2_3_ReplaceNamesValues_Default As String = GARVIDEX423_PortIdx2_3BaudRateSecondary_2M
        Public Const BAUD_500K_GARVIDEX423_PortIdx2_3_CommandString As String = "7x 0A <Channel1> 02 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_500K_GARVIDEX423_PortIdx2_3_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_500K_GARVIDEX423_PortIdx2_3_ModelTypes As String = "GARVIDEX423"
        Public Const BAUD_500K_GARVIDEX423_PortIdx2_3_ReplaceNames As String = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_500K_GARVIDEX423_PortIdx2_3_ReplaceNamesValues_Default As String = GARVIDEX423_PortIdx2_3BaudRateSecondary_2M
        Public Const BAUD_1000K_GARVIDEX423_PortIdx2_3_CommandString As String = "7x 0A <Channel1> 01 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_1000K_GARVIDEX423_PortIdx2_3_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_1000K_GARVIDEX423_PortIdx2_3_ModelTypes As String = "GARVIDEX423"
        Public Const BAUD_1000K_GARVIDEX423_PortIdx2_3_ReplaceNames As String = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
        Public Const BAUD_1000K_GARVIDEX423_PortIdx2_3_ReplaceNamesValues_Default As String = GARVIDEX423_PortIdx2_3BaudRateSecondary_2M
        Public Const GARVIDEX423_PortIdx2_3BaudRateSecondary_2M As String = "0C"
        Public Const GARVIDEX423_PortIdx2_3BaudRateSecondary_4M As String = "0D"
        Public Const GARVIDEX423_PortIdx2_3BaudRateSecondary_8M As String = "0E"
        ''' <summary>
        ''' GARVIDEX423 uses &lt;PeriodicIntervalCount2&gt; where GARVIDEX853 uses
        ''' &lt;PeriodicIntervalCount1&gt;. They are different placeholder names, so one value does
        ''' not fill both.
        ''' </summary>
        Public Const PeriodicInterval_GARVIDEX423_CommandString As String = "7x 1B 0<Channel_5> <PeriodicMsgNo1> <PeriodicIntervalCount2>"
        ''' <summary>
        ''' The GARVIDEX423 model list has a single entry, so these GARVIDEX423-suffixed groups
        ''' never list GARVIDEX843 or GARVIDEX853.
        ''' </summary>
        Public Const PeriodicInterval_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Public Const PeriodicInterval_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Public Const PeriodicInterval_GARVIDEX423_ReplaceNames As String = "<PeriodicMsgNo1>,<PeriodicIntervalCount2>"
        ''' <summary>
        ''' As with the GARVIDEX853 variant, both named placeholders have no default here.
        ''' </summary>
        Public Const PeriodicInterval_GARVIDEX423_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' This is the same template text as ACCEPT_ID_11Bit_GARVIDEX853. Only the model list and
        ''' the defaults differ.
        ''' </summary>
        Public Const ACCEPT_ID_11Bit_GARVIDEX423_CommandString As String = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
        Public Const ACCEPT_ID_11Bit_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Public Const ACCEPT_ID_11Bit_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Public Const ACCEPT_ID_11Bit_GARVIDEX423_ReplaceNames As String = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
        ''' <summary>
        ''' The GARVIDEX423 accept defaults start with 0, where the GARVIDEX853 ones start with 4 (11-bit) or
        ''' C (29-bit).
        ''' </summary>
        Public Const ACCEPT_ID_11Bit_GARVIDEX423_ReplaceNamesValues_Default As String = "0,0,07 FF"
        Public Const ACCEPT_ID_29Bit_GARVIDEX423_CommandString As String = "7x 2A <_11_29Bit_RTR_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
        Public Const ACCEPT_ID_29Bit_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Public Const ACCEPT_ID_29Bit_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Public Const ACCEPT_ID_29Bit_GARVIDEX423_ReplaceNames As String = "<_11_29Bit_RTR_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
        ''' <summary>
        ''' Filled, the template gives "7x 2A 0&lt;Channel_5&gt; 01 1F FF FF FF". Only the first
        ''' digit of the third byte differs from the GARVIDEX853 29-bit accept.
        ''' </summary>
        Public Const ACCEPT_ID_29Bit_GARVIDEX423_ReplaceNamesValues_Default As String = "0,1,1F FF FF FF"
        Public Const Mask_11Bit_GARVIDEX423_CommandString As String = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
        Public Const Mask_11Bit_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Public Const Mask_11Bit_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Public Const Mask_11Bit_GARVIDEX423_ReplaceNames As String = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
        ''' <summary>
        ''' With these defaults, the mask becomes "7x 2C 0&lt;Channel_5&gt; 00 00 00". The value
        ''' bytes are all zero and keep the two-byte length of the 11-bit form.
        ''' </summary>
        Public Const Mask_11Bit_GARVIDEX423_ReplaceNamesValues_Default As String = "0,0,00 00"
        Public Const Mask_29Bit_GARVIDEX423_CommandString As String = "7x 2C <_11_29Bit_RTRMask_5><Channel_5> 0<ACCEPT_ID_5> <ACCEPT_Value4>"
        Public Const Mask_29Bit_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Public Const Mask_29Bit_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Public Const Mask_29Bit_GARVIDEX423_ReplaceNames As String = "<_11_29Bit_RTRMask_5>,<ACCEPT_ID_5>,<ACCEPT_Value4>"
        ''' <summary>
        ''' The 29-bit mask default keeps the four-byte value length, giving "7x 2C
        ''' 0&lt;Channel_5&gt; 01 00 00 00 00".
        ''' </summary>
        Public Const Mask_29Bit_GARVIDEX423_ReplaceNamesValues_Default As String = "0,1,00 00 00 00"
        ''' <summary>
        ''' All three ConfigObjectCAN groups share this one template. Each of its three variable
        ''' parts is a single digit behind a literal 0, so each becomes a two-digit byte.
        ''' </summary>
        Public Const ConfigObjectCANRcv_11Bit_GARVIDEX423_CommandString As String = "7x 04 0<Channel_5> 0<Buffer_5> 0<BufferEnXmitRcv_5>"
        Public Const ConfigObjectCANRcv_11Bit_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Public Const ConfigObjectCANRcv_11Bit_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Public Const ConfigObjectCANRcv_11Bit_GARVIDEX423_ReplaceNames As String = "<Buffer_5>,<BufferEnXmitRcv_5>"
        ''' <summary>
        ''' Filled from "0,1", the template becomes "7x 04 0&lt;Channel_5&gt; 00 01".
        ''' </summary>
        Public Const ConfigObjectCANRcv_11Bit_GARVIDEX423_ReplaceNamesValues_Default As String = "0,1"
        Public Const ConfigObjectCANRcv_29Bit_GARVIDEX423_CommandString As String = "7x 04 0<Channel_5> 0<Buffer_5> 0<BufferEnXmitRcv_5>"
        Public Const ConfigObjectCANRcv_29Bit_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Public Const ConfigObjectCANRcv_29Bit_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Public Const ConfigObjectCANRcv_29Bit_GARVIDEX423_ReplaceNames As String = "<Buffer_5>,<BufferEnXmitRcv_5>"
        ''' <summary>
        ''' Filled from "1,1", the template becomes "7x 04 0&lt;Channel_5&gt; 01 01". Only the
        ''' buffer digit differs from the 11-bit receive form.
        ''' </summary>
        Public Const ConfigObjectCANRcv_29Bit_GARVIDEX423_ReplaceNamesValues_Default As String = "1,1"
        Public Const ConfigObjectCANXmit_GARVIDEX423_CommandString As String = "7x 04 0<Channel_5> 0<Buffer_5> 0<BufferEnXmitRcv_5>"
        Public Const ConfigObjectCANXmit_GARVIDEX423_CommandType As CommandTypes = CommandTypes._String
        Public Const ConfigObjectCANXmit_GARVIDEX423_ModelTypes As String = "GARVIDEX423"
        Public Const ConfigObjectCANXmit_GARVIDEX423_ReplaceNames As String = "<Buffer_5>,<BufferEnXmitRcv_5>"
        ''' <summary>
        ''' Filled from "2,2", the template becomes "7x 04 0&lt;Channel_5&gt; 02 02". Both buffer
        ''' and mode digits differ from the receive forms.
        ''' </summary>
        Public Const ConfigObjectCANXmit_GARVIDEX423_ReplaceNamesValues_Default As String = "2,2"

        'These CAN Commands are common for both GARVIDEX-853 & GARVIDEX-423
        Public Const BAUD_33K_CommandString As String = "7x 0A <Channel1> 0A"
        ''' <summary>
        ''' These rate bytes are the same ones used in the GARVIDEX423 baud templates above. If a rate
        ''' byte changes, change it in both places.
        ''' </summary>
        Public Const BAUD_33K_CommandType As CommandTypes = CommandTypes._String
        ''' <summary>
        ''' GARVIDEX423 is in this list, so for each rate GARVIDEX423 has both this template and its
        ''' own suffixed template with one extra byte.
        ''' </summary>
        Public Const BAUD_33K_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const BAUD_33K_ReplaceNames As String = ""
        Public Const BAUD_33K_ReplaceNamesValues_Default As String = ""
        Public Const BAUD_83K_CommandString As String = "7x 0A <Channel1> 0B"
        Public Const BAUD_83K_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_83K_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const BAUD_83K_ReplaceNames As String = ""
        Public Const BAUD_83K_ReplaceNamesValues_Default As String = ""
        Public Const BAUD_125K_CommandString As String = "7x 0A <Channel1> 04"
        Public Const BAUD_125K_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_125K_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const BAUD_125K_ReplaceNames As String = ""
        Public Const BAUD_125K_ReplaceNamesValues_Default As String = ""
        Public Const BAUD_250K_CommandString As String = "7x 0A <Channel1> 03"
        Public Const BAUD_250K_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_250K_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const BAUD_250K_ReplaceNames As String = ""
        Public Const BAUD_250K_ReplaceNamesValues_Default As String = ""
        Public Const BAUD_500K_CommandString As String = "7x 0A <Channel1> 02"
        Public Const BAUD_500K_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_500K_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const BAUD_500K_ReplaceNames As String = ""
        Public Const BAUD_500K_ReplaceNamesValues_Default As String = ""
        Public Const BAUD_1000K_CommandString As String = "7x 0A <Channel1> 01"
        Public Const BAUD_1000K_CommandType As CommandTypes = CommandTypes._String
        Public Const BAUD_1000K_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const BAUD_1000K_ReplaceNames As String = ""
        Public Const BAUD_1000K_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' NormalOp has no named placeholder, so it is fixed apart from &lt;Channel1&gt;.
        ''' </summary>
        Public Const NormalOp_CommandString As String = "7x 11 <Channel1> 01"
        Public Const NormalOp_CommandType As CommandTypes = CommandTypes._String
        Public Const NormalOp_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const NormalOp_ReplaceNames As String = ""
        Public Const NormalOp_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' The four SWC templates take no channel placeholder and differ only in their last byte,
        ''' 00 through 03.
        ''' </summary>
        Public Const SWCSleep_CommandString As String = "7x 12 00" 'SWC=Single Wire CAN
        Public Const SWCSleep_CommandType As CommandTypes = CommandTypes._String
        Public Const SWCSleep_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const SWCSleep_ReplaceNames As String = ""
        Public Const SWCSleep_ReplaceNamesValues_Default As String = ""
        Public Const SWCHighSpeed_CommandString As String = "7x 12 01" 'SWC=Single Wire CAN
        Public Const SWCHighSpeed_CommandType As CommandTypes = CommandTypes._String
        Public Const SWCHighSpeed_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const SWCHighSpeed_ReplaceNames As String = ""
        Public Const SWCHighSpeed_ReplaceNamesValues_Default As String = ""
        Public Const SWCWakeup_CommandString As String = "7x 12 02" 'SWC=Single Wire CAN
        Public Const SWCWakeup_CommandType As CommandTypes = CommandTypes._String
        Public Const SWCWakeup_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const SWCWakeup_ReplaceNames As String = ""
        Public Const SWCWakeup_ReplaceNamesValues_Default As String = ""
        Public Const SWCNormal_CommandString As String = "7x 12 03" 'SWC=Single Wire CAN
        Public Const SWCNormal_CommandType As CommandTypes = CommandTypes._String
        Public Const SWCNormal_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const SWCNormal_ReplaceNames As String = ""
        Public Const SWCNormal_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' Unlike most templates here, the first byte is written out as 72 with no x. This template
        ''' and CAN1PhysicalLayer2WC contain no placeholders at all and differ only in their last
        ''' byte.
        ''' </summary>
        Public Const CAN1PhysicalLayerSWC_CommandString As String = "72 45 01"
        Public Const CAN1PhysicalLayerSWC_CommandType As CommandTypes = CommandTypes._String
        Public Const CAN1PhysicalLayerSWC_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const CAN1PhysicalLayerSWC_ReplaceNames As String = ""
        Public Const CAN1PhysicalLayerSWC_ReplaceNamesValues_Default As String = ""
        Public Const CAN1PhysicalLayer2WC_CommandString As String = "72 45 02"
        Public Const CAN1PhysicalLayer2WC_CommandType As CommandTypes = CommandTypes._String
        Public Const CAN1PhysicalLayer2WC_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const CAN1PhysicalLayer2WC_ReplaceNames As String = ""
        Public Const CAN1PhysicalLayer2WC_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' The first byte is fixed as 73. The Disabled and Enabled templates differ only in the
        ''' final byte after &lt;Channel1&gt;.
        ''' </summary>
        Public Const CAN2WTransceiverOperationalStatusDisabled_CommandString As String = "73 13 <Channel1> 00"
        Public Const CAN2WTransceiverOperationalStatusDisabled_CommandType As CommandTypes = CommandTypes._String
        Public Const CAN2WTransceiverOperationalStatusDisabled_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const CAN2WTransceiverOperationalStatusDisabled_ReplaceNames As String = ""
        Public Const CAN2WTransceiverOperationalStatusDisabled_ReplaceNamesValues_Default As String = ""
        Public Const CAN2WTransceiverOperationalStatusEnabled_CommandString As String = "73 13 <Channel1> 01"
        Public Const CAN2WTransceiverOperationalStatusEnabled_CommandType As CommandTypes = CommandTypes._String
        Public Const CAN2WTransceiverOperationalStatusEnabled_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const CAN2WTransceiverOperationalStatusEnabled_ReplaceNames As String = ""
        Public Const CAN2WTransceiverOperationalStatusEnabled_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' PeriodicEnable uses the same one-digit channel form as PeriodicInterval but lists two
        ''' placeholders with no defaults.
        ''' </summary>
        Public Const PeriodicEnable_CommandString As String = "7x 1A 0<Channel_5> <PeriodicMsgNo1> <PeriodicMode1>"
        Public Const PeriodicEnable_CommandType As CommandTypes = CommandTypes._String
        Public Const PeriodicEnable_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const PeriodicEnable_ReplaceNames As String = "<PeriodicMsgNo1>,<PeriodicMode1>"
        Public Const PeriodicEnable_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' Here &lt;Channel1&gt; comes after the 00/01 byte rather than right after the command
        ''' byte, which is the opposite order to most templates in this structure.
        ''' </summary>
        Public Const DisableAllPeriodics_CommandString As String = "7x 1C 00 <Channel1>" 'Only one DisableAllPeriodics_CommandString command is available but different Commands tabs
        Public Const DisableAllPeriodics_CommandType As CommandTypes = CommandTypes._String
        Public Const DisableAllPeriodics_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const DisableAllPeriodics_ReplaceNames As String = ""
        Public Const DisableAllPeriodics_ReplaceNamesValues_Default As String = ""
        Public Const EnableAllPeriodics_CommandString As String = "7x 1C 01 <Channel1>" 'Only one EnableAllPeriodics_CommandString command is available but different Commands tabs
        Public Const EnableAllPeriodics_CommandType As CommandTypes = CommandTypes._String
        Public Const EnableAllPeriodics_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const EnableAllPeriodics_ReplaceNames As String = ""
        Public Const EnableAllPeriodics_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' The whole command is one placeholder, so the text sent is exactly the value used for
        ''' &lt;FlowControlMsg8&gt;. With the default, that is the eight bytes "30 00 0A 00 00 00 00
        ''' 00".
        ''' </summary>
        Public Const RcvFlowControlMsg_CommandString As String = "<FlowControlMsg8>"
        Public Const RcvFlowControlMsg_CommandType As CommandTypes = CommandTypes._String
        Public Const RcvFlowControlMsg_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const RcvFlowControlMsg_ReplaceNames As String = "<FlowControlMsg8>"
        Public Const RcvFlowControlMsg_ReplaceNamesValues_Default As String = "30 00 0A 00 00 00 00 00"
        ''' <summary>
        ''' Like RcvFlowControlMsg, the template is only its placeholder. With the default, it
        ''' yields the single byte "00".
        ''' </summary>
        Public Const PaddingByte_CommandString As String = "<PaddingByte1>"
        Public Const PaddingByte_CommandType As CommandTypes = CommandTypes._String
        ''' <summary>
        ''' This model list has no spaces around its commas, unlike its neighbours, so it compares
        ''' correctly only if entries are trimmed consistently.
        ''' </summary>
        Public Const PaddingByte_ModelTypes As String = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
        Public Const PaddingByte_ReplaceNames As String = "<PaddingByte1>"
        Public Const PaddingByte_ReplaceNamesValues_Default As String = "00"
        ''' <summary>
        ''' These two Double constants belong to no command group, because no other constants share
        ''' their prefixes. The K-line structure declares its own COMTimeout_Default, so changing
        ''' one does not change the other.
        ''' </summary>
        Public Const COMTimeout_Default As Double = 30
        Public Const CommandProcessingTimeout_Default As Double = 1.1
    End Structure

    Partial Public Structure Defaults_CAN_RESStruct
        ''TO ADD COMMANDS COPY FROM A PREVIOUS LINE AND THEN CHANGE THE COMMAND NAME BUT KEEP THE SAME VARIABLE NAME ENDING SO THAT SUB-VARIABLES ARE CORRECTLY LINKED
        ''GARVIDEX-853 Response
        Public Const Mode_CommandString As String = "91 10"
        ''' <summary>
        ''' Response templates describe what is expected back, not what is sent. This one is listed
        ''' for GARVIDEX853 only.
        ''' </summary>
        Public Const Mode_CommandType As CommandTypes = CommandTypes._String
        Public Const Mode_ModelTypes As String = "GARVIDEX853"
        Public Const Mode_ReplaceNames As String = ""
        Public Const Mode_ReplaceNamesValues_Default As String = ""
        'The following Response can be used by all AVTs
        Public Const ACK_CommandString As String = "02 <Channel1> 01"
        Public Const ACK_CommandType As CommandTypes = CommandTypes._String
        Public Const ACK_ModelTypes As String = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
        Public Const ACK_ReplaceNames As String = ""
        Public Const ACK_ReplaceNamesValues_Default As String = ""
    End Structure

    Partial Public Structure Defaults_KLINE_CMDStruct
        ''' <summary>
        ''' The K-line Mode command has the same E1 first byte as the CAN mode command "E1 99" and
        ''' differs in the second byte. It is listed for GARVIDEX853 only.
        ''' </summary>
        Public Const Mode_CommandString As String = "E1 DD"
        Public Const Mode_CommandType As CommandTypes = CommandTypes._String
        Public Const Mode_ModelTypes As String = "GARVIDEX853"
        Public Const Mode_ReplaceNames As String = ""
        Public Const Mode_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' &lt;KLINE_BaudRate2&gt; is named but its default is empty, so no baud value comes from
        ''' this group.
        ''' </summary>
        Public Const BaudRate_CommandString As String = "5x 03 <KLINE_BaudRate2>"
        Public Const BaudRate_CommandType As CommandTypes = CommandTypes._String
        Public Const BaudRate_ModelTypes As String = "GARVIDEX853"
        Public Const BaudRate_ReplaceNames As String = "<KLINE_BaudRate2>"
        Public Const BaudRate_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' With the default, the template becomes "5x 2B 17".
        ''' </summary>
        Public Const RcvBuffTimeoutCmd_CommandString As String = "5x 2B <KLINE_RcvBuffTimeoutCmd1>"
        Public Const RcvBuffTimeoutCmd_CommandType As CommandTypes = CommandTypes._String
        Public Const RcvBuffTimeoutCmd_ModelTypes As String = "GARVIDEX853"
        Public Const RcvBuffTimeoutCmd_ReplaceNames As String = "<KLINE_RcvBuffTimeoutCmd1>"
        Public Const RcvBuffTimeoutCmd_ReplaceNamesValues_Default As String = "17" 'Can also have a value of 18 but GARVIDEX software always send 17 - changed 06-22-23
        ''' <summary>
        ''' Read as hexadecimal, like the other byte tokens in these templates, the default "17"
        ''' above equals 23, the value of this constant. Changing either one without the other
        ''' breaks that match.
        ''' </summary>
        Public Const RcvBuffTimeoutms As Integer = 23
        ''' <summary>
        ''' XmitCKSumState and RcvrCKSumState are fixed templates with no placeholders. Their
        ''' command bytes differ (19 and 01), and so do their final bytes (00 and 01).
        ''' </summary>
        Public Const XmitCKSumState_CommandString As String = "5x 19 00"
        Public Const XmitCKSumState_CommandType As CommandTypes = CommandTypes._String
        Public Const XmitCKSumState_ModelTypes As String = "GARVIDEX853"
        Public Const XmitCKSumState_ReplaceNames As String = ""
        Public Const XmitCKSumState_ReplaceNamesValues_Default As String = ""
        Public Const RcvrCKSumState_CommandString As String = "5x 01 01"
        Public Const RcvrCKSumState_CommandType As CommandTypes = CommandTypes._String
        Public Const RcvrCKSumState_ModelTypes As String = "GARVIDEX853"
        Public Const RcvrCKSumState_ReplaceNames As String = ""
        Public Const RcvrCKSumState_ReplaceNamesValues_Default As String = ""
        ''' <summary>
        ''' The K-line timeout default matches the CAN one at 30, but it is a separate constant.
        ''' </summary>
        Public Const COMTimeout_Default As Double = 30
    End Structure


End Class
