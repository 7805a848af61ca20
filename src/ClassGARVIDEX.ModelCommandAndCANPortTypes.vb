' Declares the shared vocabulary for talking to GARVIDEX devices: model names as string constants
' and as an enum, enums for channels, CAN ports, transceiver modes and command kinds, and
' structures that hold command definitions. Each command is a GARVIDEX_CommandContentStruct
' carrying its text, its CommandType, a comma-separated list of the models it applies to, and
' replacement names and values. CAN_CMDStruct, GARVIDEX_CMDStruct and the response structures are
' named collections of these definitions. The Defaults_ structures supply constant values for
' those fields, with one prefix per command. CANStruct gathers the per-port state: flags,
' configured commands, receive ID lists, flow-control expectations and COM-loss timing.
Partial Public Class ClassGARVIDEX

    ''' <summary>
    ''' Holds the model names as string constants; the ModelTypes lists in the Defaults_ structures
    ''' spell the models the same way.
    ''' </summary>
    Public Structure GARVIDEXModelTypestruct
        Public Const GARVIDEX843 As String = "GARVIDEX843"
        Public Const GARVIDEX853 As String = "GARVIDEX853"
        Public Const GARVIDEX423 As String = "GARVIDEX423"
    End Structure

    ''' <summary>
    ''' None is 0, so an unassigned value reads as None. The other member names match the
    ''' GARVIDEXModelTypestruct constants, so renaming one breaks name-based matching between the two.
    ''' </summary>
    Public Enum GARVIDEXModelTypes
        None
        GARVIDEX843
        GARVIDEX853
        GARVIDEX423
        ''' <summary>
        ''' Unknown is given the value of None, so both names share 0 and a stored value cannot tell
        ''' them apart.
        ''' </summary>
        Unknown = None
    End Enum

    ''' <summary>
    ''' NONE comes first and is 0, so an unassigned channel reads as NONE.
    ''' </summary>
    Public Enum ChannelTypes
        NONE
        CAN
        LIN
        KLINE
        GARVIDEX
    End Enum

    ''' <summary>
    ''' HS is 0, so a CANStruct whose PortType was never set reads as HS.
    ''' </summary>
    Public Enum CANPortTypes
        HS
        SW
    End Enum

    ''' <summary>
    ''' Normal is 0 and is the value of an unset PortSWTransceiverType.
    ''' </summary>
    Public Enum CANPortSWTransceiverTypes
        Normal
        Sleep
        Highspeed
        Wakeup
    End Enum

    ''' <summary>
    ''' NA is 0, which is what any unset BRS variable holds.
    ''' </summary>
    Public Enum BRS
        NA
        Data_Normal
        Data_High
    End Enum
    ''' <summary>
    ''' Boolean, String and Integer are Visual Basic keywords, hence the leading underscores.
    ''' _Boolean is 0, so a new GARVIDEX_CommandContentStruct reports _Boolean until CommandType is
    ''' set.
    ''' </summary>
    Public Enum CommandTypes
        _Boolean
        _String
        _Hex
        _Integer
    End Enum

    ''' <summary>
    ''' Groups every CAN command definition as a field. The suffix names the model a field is meant
    ''' for, while the unsuffixed baud and transceiver fields carry no model in their names. Because
    ''' this is a structure, assigning it copies all of its command structs.
    ''' </summary>
    Public Structure CAN_CMDStruct
        Dim Mode_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim PeriodicGroup1Op_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim PeriodicGroup2Op_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim RcvFlowControlID_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim DisablePad_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim EnablePad_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim MM_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim DisableAE_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim EnableAE_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim PeriodicInterval_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim ACCEPT_ID_11Bit_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim ACCEPT_ID_29Bit_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim Mask_11bit_GARVIDEX853 As GARVIDEX_CommandContentStruct
        Dim Mask_29bit_GARVIDEX853 As GARVIDEX_CommandContentStruct

        ''' <summary>
        ''' Baud commands for GARVIDEX423 port indexes 2 and 3; only this group goes above 1000K, up
        ''' to 8M.
        ''' </summary>
        Dim BAUD_33K_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct
        Dim BAUD_83K_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct
        Dim BAUD_125K_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct
        Dim BAUD_250K_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct
        Dim BAUD_500K_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct
        Dim BAUD_1000K_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct
        Dim BAUD_2M_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct
        Dim BAUD_4M_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct
        Dim BAUD_8M_GARVIDEX423_PortIdx2_3 As GARVIDEX_CommandContentStruct

        Dim PeriodicInterval_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim ACCEPT_ID_11Bit_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim ACCEPT_ID_29Bit_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim Mask_11Bit_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim Mask_29Bit_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim ConfigObjectCANRcv_11Bit_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim ConfigObjectCANRcv_29Bit_GARVIDEX423 As GARVIDEX_CommandContentStruct
        Dim ConfigObjectCANXmit_GARVIDEX423 As GARVIDEX_CommandContentStruct

        ''' <summary>
        ''' The baud commands without a model suffix stop at 1000K.
        ''' </summary>
        Dim BAUD_33K As GARVIDEX_CommandContentStruct
        Dim BAUD_83K As GARVIDEX_CommandContentStruct
        Dim BAUD_125K As GARVIDEX_CommandContentStruct
        Dim BAUD_250K As GARVIDEX_CommandContentStruct
        Dim BAUD_500K As GARVIDEX_CommandContentStruct
        Dim BAUD_1000K As GARVIDEX_CommandContentStruct

        Dim NormalOp As GARVIDEX_CommandContentStruct
        Dim SWCWakeup As GARVIDEX_CommandContentStruct
        Dim SWCNormal As GARVIDEX_CommandContentStruct
        Dim SWCHighSpeed As GARVIDEX_CommandContentStruct
        Dim SWCSleep As GARVIDEX_CommandContentStruct
        Dim CAN1PhysicalLayerSWC As GARVIDEX_CommandContentStruct
        Dim CAN1PhysicalLayer2WC As GARVIDEX_CommandContentStruct
        Dim CAN2WTransceiverOperationalStatusDisabled As GARVIDEX_CommandContentStruct
        Dim CAN2WTransceiverOperationalStatusEnabled As GARVIDEX_CommandContentStruct
        Dim PeriodicEnable As GARVIDEX_CommandContentStruct
        Dim DisableAllPeriodics As GARVIDEX_CommandContentStruct
        Dim EnableAllPeriodics As GARVIDEX_CommandContentStruct
        Dim RcvFlowControlMsg As GARVIDEX_CommandContentStruct
        Dim PaddingByte As GARVIDEX_CommandContentStruct
    End Structure

    Public Structure GARVIDEX_RESStruct
        Dim Reset As GARVIDEX_CommandContentStruct '91 12 
    End Structure

    Public Structure GARVIDEX_CMDStruct
        Dim Reset As GARVIDEX_CommandContentStruct 'F1 A5
        Dim MasterTimer As GARVIDEX_CommandContentStruct '"52 63 05"'52XX05-Master Time in 256us increments of XX times
    End Structure
    ''' <summary>
    ''' Holds one command definition. Its strings start as Nothing and CommandType starts as
    ''' _Boolean. ModelTypes holds a comma-separated model list, as the Defaults_ constants show.
    ''' ReplaceNamesValues sits beside ReplaceNames, matching the ReplaceNames and
    ''' ReplaceNamesValues_Default constant pairs.
    ''' </summary>
    Public Structure GARVIDEX_CommandContentStruct
        Dim CommandString As String
        Dim CommandType As CommandTypes
        Dim ModelTypes As String
        Dim ReplaceNames As String
        Dim ReplaceNamesValues As String
    End Structure
    ''' <summary>
    ''' Supplies constant values for the GARVIDEX_CMDStruct fields. Each command has its own prefix,
    ''' and each GARVIDEX_CommandContentStruct member has a matching suffix. The replacement
    ''' constants are empty for both commands.
    ''' </summary>
    Public Structure Defaults_GARVIDEX_CMDStruct
        Public Const Reset_CommandString As String = "F1 A5"
        Public Const Reset_CommandType As CommandTypes = CommandTypes._String
        ''' <summary>
        ''' This is a comma separated list of the model names from GARVIDEXModelTypestruct.
        ''' </summary>
        Public Const Reset_ModelTypes As String = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
        Public Const Reset_ReplaceNames As String = ""
        Public Const Reset_ReplaceNamesValues_Default As String = ""

        Public Const MasterTimer_CommandString As String = "52 63 05"
        Public Const MasterTimer_CommandType As CommandTypes = CommandTypes._String
        ''' <summary>
        ''' Unlike Reset, MasterTimer lists only GARVIDEX843 and GARVIDEX853 and leaves out
        ''' GARVIDEX423.
        ''' </summary>
        Public Const MasterTimer_ModelTypes As String = "GARVIDEX843,GARVIDEX853"
        Public Const MasterTimer_ReplaceNames As String = ""
        Public Const MasterTimer_ReplaceNamesValues_Default As String = ""

        Public Const MasterTime As Double = 0.02048
    End Structure

    Public Enum GARVIDEXSpecialMsgTypes
        NONE
        ARC
        RUP
        CAC
        RC3Manual
        RC5Manual
        RCCRC
        RC2
    End Enum

    Public Enum GARVIDEXSpecialLINMsgTypes
        NONE
        ROL
    End Enum

    ''' <summary>
    ''' The response-side counterpart of Defaults_GARVIDEX_CMDStruct, giving the constants for the
    ''' Reset field of GARVIDEX_RESStruct. It lists all three models.
    ''' </summary>
    Public Structure Defaults_GARVIDEX_RESStruct
        Public Const Reset_CommandString As String = "91 12"
        Public Const Reset_CommandType As CommandTypes = CommandTypes._String
        Public Const Reset_ModelTypes As String = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
        Public Const Reset_ReplaceNames As String = ""
        Public Const Reset_ReplaceNamesValues_Default As String = ""
    End Structure

    Public Structure CAN_RESStruct
        Dim Mode As GARVIDEX_CommandContentStruct
        Dim ACK As GARVIDEX_CommandContentStruct
    End Structure

    ''' <summary>
    ''' Holds ACK and Mode as plain strings, unlike CAN_RESStruct, whose fields of the same names
    ''' are full command definitions.
    ''' </summary>
    Public Structure CAN_CMDChannelResponseStruct
        Dim ACK As String
        Dim Mode As String
    End Structure

    Partial Public Class ClassCOMHandler

        ''' <summary>
        ''' Ten positions valued 0 through 9 in declaration order, so inserting a member shifts
        ''' every later value.
        ''' </summary>
        Public Enum LINSimulatedIndex
            MessageName = 0
            XmitId
            XmitDLC
            XmitFixedData
            RcvID
            RcvDLC
            RcvFixedData
            GARVIDEXMsgPortName
            GARVIDEXIdx
            Display
        End Enum

    End Class

    ''' <summary>
    ''' Holds per-port CAN state. Its arrays, the Stopwatch, the Queue elements and the List are
    ''' reference types that start as Nothing and must be created before use. Copying a CANStruct
    ''' copies only those references, so both copies share the same arrays, lists and timer.
    ''' </summary>
    Public Structure CANStruct
        Dim Use As Boolean
        Dim Enabled As Boolean
        Dim Update As Boolean 'Indicates CAN Port should be updated with periodic messages and other configurations

        'Misc
        Dim PortName As String
        Dim PortPeriodicMsgCount As Integer

        ''''''''''''''''''''''''GARVIDEX853 Properties''''''''''''''''
        Dim PortType As CANPortTypes '=HS/SW Only for Port Index 0 and 1 of GARVIDEX843
        'Configured state of physical Layer = Normal/High Speed/Sleep etc...
        Dim AEEnableFlg As Boolean
        Dim PaddingEnFlg As Boolean

        Dim PortSWTransceiverType As CANPortSWTransceiverTypes

        Dim BaudRate_Normal As GARVIDEX_CommandContentStruct
        Dim BaudRate_CANFD As GARVIDEX_CommandContentStruct
        Dim GARVIDEX423_PortIdx2_3BaudRateSecondary As String 'CAN FD (High Speed) = BaudRate_Normal and <Data Rate> = BaudRate_CANFD
        Dim MaskMode_GARVIDEX853 As GARVIDEX_CommandContentStruct
        ''' <summary>
        ''' Each model has its own accept-ID and mask arrays, kept apart from the single
        ''' MaskMode_GARVIDEX853 and Mask1 commands.
        ''' </summary>
        Dim AcceptID_GARVIDEX853() As GARVIDEX_CommandContentStruct
        Dim Mask_GARVIDEX853() As GARVIDEX_CommandContentStruct
        Dim AcceptID_GARVIDEX423() As GARVIDEX_CommandContentStruct
        Dim Mask_GARVIDEX423() As GARVIDEX_CommandContentStruct
        Dim PacingTimer As GARVIDEX_CommandContentStruct
        Dim Mask1 As GARVIDEX_CommandContentStruct
        Dim RcvFlowControlID As GARVIDEX_CommandContentStruct
        Dim RcvFlowControlIDArray() As RcvFlowControlIDArrayStruct
        ''' <summary>
        ''' Holds one flow-control entry: the receive ID to match and the raw packet string to send
        ''' for it.
        ''' </summary>
        Structure RcvFlowControlIDArrayStruct
            Dim Id As UInt32 '<29 Bit ID if MSB = 1, otherwise 11 Bit ID>  
            Dim FlowControlPacket As String 'Raw data to send for Flow Control Data request
        End Structure

        Dim PaddingByte As GARVIDEX_CommandContentStruct

        Dim RcvrMsgMask As String 'Based on FixedBytes Selections. 
        Dim CMDChannelRES() As CAN_CMDChannelResponseStruct ' Array of 255 elements - Index 0 corresponds to default and 1 to 254 corresponds to index after adding the id
        Dim COMLoss As Boolean
        Dim COMLossTimer As Stopwatch
        Dim COMLossTime As Double

        ''' <summary>
        ''' An array of non-generic Queue objects; each element is Nothing until a Queue is assigned
        ''' to it.
        ''' </summary>
        Dim XmitMsg() As Queue
        Dim RcvMsg() As RcvMsgStruct
        Dim RcvMsgIDList As List(Of UInt32) 'Update this whenever any rcvrmsg ID is changed based on additional in port configuration and test

        'CAN Port GARVIDEX Command
        Dim RcvMsgIDListEnableflg As Boolean

        ''' <summary>
        ''' Expected flow-control state: the ID being waited for, the number of packets to send, and
        ''' the separation time between them.
        ''' </summary>
        Dim RcvExpectedFlowId As UInt32
        Dim RcvExpectedFlowPacketsToSend As Integer
        Dim RcvExpectedFlowPacketSeparationTime As Integer

    End Structure

End Class
