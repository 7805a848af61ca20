' Builds seven Public Shared arrays of description strings, one per table kind: CAN signals, CAN
' commands, LIN simulated messages, extra CAN signals, extra CAN commands, LIN signals and LIN
' commands. Each element passes a single string to the constructor of that array's own structure
' type. An entry stores no index or key, so its place in the array is the only thing that ties a
' text to its column. The arrays are filled by shared field initializers, which VB runs once for
' the type before a shared member is first used, so no setup call or call order is needed.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Windows.Forms
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.CalcEngine
Imports System.Math

Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler


        ''' <summary>
        ''' CAN signal column help, 29 entries, one text per column. Each text starts with a field
        ''' name followed by a colon, and the description after it contains more colons. The tokens
        ''' &lt;vt&gt; and &lt;garvidex&gt; are stored as written; nothing in this file expands them. A
        ''' "+" before 0x marks a 29-bit ID. The DLC text lists the only valid CAN FD lengths above
        ''' 8, namely 12, 16, 20, 24, 32, 48 and 64, and an empty DLC means 8. As a worked example
        ''' of Factor and Offset, raw 200 with Factor 0.5 and Offset -40 gives 60. GARVIDEXMsgNo runs
        ''' from 1 to 32 here, against 1 to 16 in the LIN table. The array is Public Shared, so
        ''' every ClassCOMHandler shares it, and a change to an element is seen everywhere.
        ''' </summary>
        Public Shared CANSignalsDescriptions() As CANSignalsDescriptionStruct =
        {
            New CANSignalsDescriptionStruct("ID: ([+]0x#) where # = Hex number +=29bit"),
            New CANSignalsDescriptionStruct("DLC: Number of Bytes in a Packet: Normal CAN (0-8) FD (0-8;12;16;20;24;32;48;64) Empty(8)"),
            New CANSignalsDescriptionStruct("SignalName: Name of Signal"),
            New CANSignalsDescriptionStruct("MessageName: Name of Message"),
            New CANSignalsDescriptionStruct("Multiplex: Multiplexor or # = Msg Index"),
            New CANSignalsDescriptionStruct("Startbit: Starting bit location (0 based)"),
            New CANSignalsDescriptionStruct("Length: Number of bits"),
            New CANSignalsDescriptionStruct("ByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New CANSignalsDescriptionStruct("ValueType: <vt>"),
            New CANSignalsDescriptionStruct("InitialValue: Starting Value"),
            New CANSignalsDescriptionStruct("Factor: Used to obtain ActualValue (SignalData x Factor + Offset = ActualValue)"),
            New CANSignalsDescriptionStruct("Offset: Used to obtain ActualValue (SignalData x Factor + Offset = ActualValue)"),
            New CANSignalsDescriptionStruct("Min: Minimum Actual Value allowed"),
            New CANSignalsDescriptionStruct("Max: Maximum Actual Value allowed"),
            New CANSignalsDescriptionStruct("Unit: ASCII or <Empty>"),
            New CANSignalsDescriptionStruct("ValueDescriptions: separated by semicolons : ie. (Enabled;Disabled OR 0x0 = Enabled; 0x04 = Disabled) Note: Empty string or <None> indicates no States"),
            New CANSignalsDescriptionStruct("Formula: Indicates to use a formula to obtain the Actual Value; Use [X0] in the formula to insert; i.e. ([X0] * 0.001) also use for Mask value for HEX EncodeDecodeType [M0x##]"),
            New CANSignalsDescriptionStruct("FixDecimalPlacesScaled: Fix Decimal Places Scaled"),
            New CANSignalsDescriptionStruct("XmitByPC_CTL: Types: PC;CTL where: PC specifies that the PC sends the message: CTL specifies the CTL sends the message Default: CTL if not specified."),
            New CANSignalsDescriptionStruct("XmitByPC_GARVIDEX: Types: PC;GARVIDEX where: PC specifies the PC handles the Message: GARVIDEX specifies the GARVIDEX handles the message Default: GARVIDEX if not specified."),
            New CANSignalsDescriptionStruct("GARVIDEXMsgPortName: Name of the Port for the GARVIDEX channel for the Message"),
            New CANSignalsDescriptionStruct("GARVIDEXMsgNo: Specifies the number of the GARVIDEX Message (1-32)"),
            New CANSignalsDescriptionStruct("GARVIDEXSpecialMsgType: <garvidex> Specifies to use a Special Handling for the Periodic Message."),
            New CANSignalsDescriptionStruct("Time: specifies the rate of the message in seconds.  If 0 the message is a one-shot"),
            New CANSignalsDescriptionStruct("AbortLimitLow: specifies the Abort Limit Low for the message during a test."),
            New CANSignalsDescriptionStruct("AbortLimitHigh: specifies the Abort Limit High for the message during a test."),
            New CANSignalsDescriptionStruct("Log: if True specifies to log the value in the data log."),
            New CANSignalsDescriptionStruct("Display: if True specifies to Display the value in the diagnostic screen."),
            New CANSignalsDescriptionStruct("UseQueue: if True specifies to use a Queue for the Received information.")
            }

        ''' <summary>
        ''' CAN command description text, 44 entries. They run as two name rows, then 17 Xmit rows
        ''' from XmitId to XmitEasyEdit, then 20 Rcv rows from RcvID to RcvFlowControlPacket, then 5
        ''' closing rows. Only the Xmit side has a DLC row. The Start rows let a value of -1 or
        ''' lower auto-adjust: -1 is the next byte, and -3 is the next byte plus 2. Both Factor
        ''' pairs here use the forward form, data x Factor + Offset. The two ValueDescriptions rows
        ''' allow one bracketed keyword such as [HWPartNo]. Protect appears in no other array in
        ''' this file.
        ''' </summary>
        Public Shared CANCommandsDescriptions() As CANCommandsDescriptionStruct =
        {
            New CANCommandsDescriptionStruct("CommandName: Name of Command"),
            New CANCommandsDescriptionStruct("MessageName: Name of Message"),
            New CANCommandsDescriptionStruct("XmitId: ([+]0x#) where # = Hex number +=29bit"),
            New CANCommandsDescriptionStruct("XmitDLC: Length of message OR Number of Bytes in a Packet: Normal CAN (0-8) FD (0-8 12 16 20 24 32 48 64) Empty (8) | Length of message"),
            New CANCommandsDescriptionStruct("XmitFixedData: Fixed Data for the Message. Note: Do Not include in Start Length."),
            New CANCommandsDescriptionStruct("XmitTime: Xmit time in Seconds.  If set to 0 it is On Demand"),
            New CANCommandsDescriptionStruct("XmitDefinedinBytes: True : Xmit Start and Xmit Length is in Bytes; False : Xmit Start and Xmit Length is in Bits"),
            New CANCommandsDescriptionStruct("XmitStart: Starting location (0 based after Fixed Data) : Bit (0  8 16 24 32 40 48 56 etc) : Byte (0 1 2 3 4 5 6 7 etc) : Use a Start value <=-1 to Auto Adjust where -1 is the Next Byte: -2 Next Byte +1: -3 Next Byte +2: etc."),
            New CANCommandsDescriptionStruct("XmitLength: Number of bits/bytes: Xmit Start should always point to LSB (in Bit Mode Bit7 of LSB : 0-7 8-15 16-23 24-31 32-39 40-47 48-55 56-63) : Use a Start value =-1 to Auto Adjust based on Encoding"),
            New CANCommandsDescriptionStruct("XmitByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New CANCommandsDescriptionStruct("XmitEncodeAndDecodeType: <edt>"),
            New CANCommandsDescriptionStruct("XmitInitialValue: The inital Set Value"),
            New CANCommandsDescriptionStruct("XmitFactor: Used to obtain Actual Value (data x Factor + Offset = Actual)"),
            New CANCommandsDescriptionStruct("XmitOffset: Used to obtain Actual Value (data x Factor + Offset = Actual)"),
            New CANCommandsDescriptionStruct("XmitMin: Minimum Actual Value allowed"),
            New CANCommandsDescriptionStruct("XmitMax: Maximum Actual Value allowed"),
            New CANCommandsDescriptionStruct("XmitUnit: ASCII or <Empty>"),
            New CANCommandsDescriptionStruct("XmitValueDescriptions: Separated by semicolons: A Keyword can be defined using [] this tracks back to the PartConfig file. ie. (Enabled;Disabled OR 0x0 = Enabled; 0x04 = Disabled OR [HWPartNo]) Note: Empty string or <None> indicates no States. Only 1 keyword is allowed."),
            New CANCommandsDescriptionStruct("XmitEasyEdit: Defines XmitFixedData bytes to edit. Format: <ListOrder>|<Byte Offset 0 based>|<Number Of Bytes>|<Reverse Order True or False>"),
            New CANCommandsDescriptionStruct("RcvID: ([+]0x#) where # = Hex number +=29bit"),
            New CANCommandsDescriptionStruct("RcvFixedData: Fixed Data for the Message. Note: Do Not include in Start Length"),
            New CANCommandsDescriptionStruct("RcvTime: Receive time in Seconds"),
            New CANCommandsDescriptionStruct("RcvDefinedinBytes: True: Rcv Start and Rcv Length is in Bytes; False: Rcv Start and Rcv Length is in Bits"),
            New CANCommandsDescriptionStruct("RcvStart: Starting location (0 based after Fixed Data): Bit (0  8 16 24 32 40 48 56 etc) : Byte (0 1 2 3 4 5 6 7 etc) also Byte;Bit (only in defined bit mode) : Use a Start value <=-1 to Auto Adjust where -1 is the Next Byte; -2 Next Byte +1; -3 Next Byte +2; etc."),
            New CANCommandsDescriptionStruct("RcvLength: Number of bits/bytes : RcvLength should always point to LSB (in Bit Mode Bit7 of LSB : 0-7 8-15 16-23 24-31 32-39 40-47 48-55 56-63) : Use a Start value =-1 to Auto Adjust based on Decoding"),
            New CANCommandsDescriptionStruct("RcvByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New CANCommandsDescriptionStruct("RcvEncodeAndDecodeType: <edt>"),
            New CANCommandsDescriptionStruct("RcvInitialValue: The Inital Actual Value"),
            New CANCommandsDescriptionStruct("RcvFactor: Used to obtain Actual Value (data x Factor + Offset = Actual)"),
            New CANCommandsDescriptionStruct("RcvOffset: Used to obtain Actual Value (data x Factor + Offset = Actual)"),
            New CANCommandsDescriptionStruct("RcvMin: Minimum Actual Value allowed"),
            New CANCommandsDescriptionStruct("RcvMax: Maximum Actual Value allowed"),
            New CANCommandsDescriptionStruct("RcvUnit: ASCII or <Empty>"),
            New CANCommandsDescriptionStruct("RcvValueDescriptions: Separated by semicolons: A Keyword can be defined using [] this tracks back to the PartConfig file. ie. (Enabled;Disabled OR 0x0 = Enabled; 0x04 = Disabled OR [HWPartNo]) Note: Empty string or <None> indicates no States. Only 1 keyword is allowed."),
            New CANCommandsDescriptionStruct("RcvEasyEdit: Defines RcvFixedData bytes to edit. Format: <ListOrder>|<Byte Offset 0 based>|<Number Of Bytes>|<Reverse Order True or False>"),
            New CANCommandsDescriptionStruct("RcvFormula: Indicates to use a formula to obtain the Actual Value; Use [X0] in the formula to insert; i.e. ([X0] * 0.001) also use for Mask value for HEX EncodeDecodeType [M0x##]"),
            New CANCommandsDescriptionStruct("RcvFixDecimalPlacesScaled: Fix Decimal Places Scaled"),
            New CANCommandsDescriptionStruct("RcvMsgMasks: A number of Masks made of Fixed Data that is ignored during receive for the Message  Mask[;Mask][;Mask]etc Where Mask is comprised of Hex byte values ## ## etc where ## = Hex number and must be left 0 padded"),
            New CANCommandsDescriptionStruct("RcvFlowControlPacket: A Flow Control Packet for the RcvID specified.  I non empty value will overwrite previous Packets specified. If no RcvFlowControlPacket is specified for the ID in the list the Default from the Config file is used."),
            New CANCommandsDescriptionStruct("MessageNameDependancy: The Message name that the index is dependant on"),
            New CANCommandsDescriptionStruct("GARVIDEXMsgPortName: Name of the Port for the GARVIDEX channel for the Message"),
            New CANCommandsDescriptionStruct("Display: if True specifies to Display the value in the diagnostic screen."),
            New CANCommandsDescriptionStruct("UseQueue: if True specifies to use a Queue for the Received information."),
            New CANCommandsDescriptionStruct("Protect: if True specifies to Protect Content information from being written to Files.")
            }

        ''' <summary>
        ''' LIN simulated-message column help, 11 entries. GARVIDEXIdx left empty means every GARVIDEX
        ''' responds. The RcvDLC text repeats the FD length list that the CAN tables use.
        ''' </summary>
        Public Shared LINSimulatedDescriptions() As LINSimulatedDescriptionStruct =
        {
            New LINSimulatedDescriptionStruct("MessageName: Name of Message"),
            New LINSimulatedDescriptionStruct("XmitId: (0x#) where # = Hex number"),
            New LINSimulatedDescriptionStruct("XmitDLC: Length of message"),
            New LINSimulatedDescriptionStruct("XmitFixedData: Fixed Data for the Message. Note: Do Not include in Start Length"),
            New LINSimulatedDescriptionStruct("RcvID: (0x#) where # = Hex number"),
            New LINSimulatedDescriptionStruct("RcvDLC: Length of message OR Number of Bytes in a Packet: Normal LIN (0-8) FD (0-8 12 16 20 24 32 48 64) Empty (8) | Length of message"),
            New LINSimulatedDescriptionStruct("RcvFixedData: Fixed Data for the Message. Note: Do Not include in Start Length"),
            New LINSimulatedDescriptionStruct("RcvFlowControlPacket: A Flow Control Packet for the RcvID specified.  I non empty value will overwrite previous Packets specified. If no RcvFlowControlPacket is specified for the ID in the list the Default from the Config file is used."),
            New LINSimulatedDescriptionStruct("GARVIDEXMsgPortName: Name of the Port for the GARVIDEX channel for the Message"),
            New LINSimulatedDescriptionStruct("GARVIDEXIdx: GARVIDEXIdx that will respond.  If empty then ALL GARVIDEX's will respond"),
            New LINSimulatedDescriptionStruct("Display: if True specifies to Display the value in the diagnostic screen.")
            }

        ''' <summary>
        ''' Extra CAN signal description text, 28 entries. They run in the same order as
        ''' CANSignalsDescriptions, so the same index names the same field for entries 0 to 27. The
        ''' one gap is the final UseQueue row, which is absent here. The DLC row says only "Length
        ''' of message" and has no CAN FD length list. The label is "Initial Value" with a space.
        ''' The ValueDescriptions example shows only the numbered form, 0 = Enabled; 1 = Disabled.
        ''' </summary>
        Public Shared Extra_CANSignalsDescriptions() As Extra_CANSignalsDescriptionStruct =
        {
            New Extra_CANSignalsDescriptionStruct("ID: ([+]0x#) where # = Hex number +=29bit"),
            New Extra_CANSignalsDescriptionStruct("DLC: Length of message"),
            New Extra_CANSignalsDescriptionStruct("SignalName: Name of Signal"),
            New Extra_CANSignalsDescriptionStruct("MessageName: Name of Message"),
            New Extra_CANSignalsDescriptionStruct("Multiplex: Multiplexor or # = Msg Index"),
            New Extra_CANSignalsDescriptionStruct("Startbit: Starting bit location (0 based)"),
            New Extra_CANSignalsDescriptionStruct("Length: Number of bits"),
            New Extra_CANSignalsDescriptionStruct("ByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New Extra_CANSignalsDescriptionStruct("ValueType: <vt>"),
            New Extra_CANSignalsDescriptionStruct("Initial Value: Starting Value"),
            New Extra_CANSignalsDescriptionStruct("Factor: Used to obtain ActualValue (SignalData x Factor + Offset = ActualValue)"),
            New Extra_CANSignalsDescriptionStruct("Offset: Used to obtain ActualValue (SignalData x Factor + Offset = ActualValue)"),
            New Extra_CANSignalsDescriptionStruct("Min: Minimum Actual Value allowed"),
            New Extra_CANSignalsDescriptionStruct("Max: Maximum Actual Value allowed"),
            New Extra_CANSignalsDescriptionStruct("Unit: ASCII or <Empty>"),
            New Extra_CANSignalsDescriptionStruct("ValueDescriptions: separated by semicolons : ie. (0 = Enabled; 1 = Disabled) Note: Empty string or <None> indicates no States"),
            New Extra_CANSignalsDescriptionStruct("Formula: Indicates to use a formula to obtain the Actual Value; Use [X0] in the formula to insert; i.e. ([X0] * 0.001) also use for Mask value for HEX EncodeDecodeType [M0x##]"),
            New Extra_CANSignalsDescriptionStruct("FixDecimalPlacesScaled: Fix Decimal Places Scaled"),
            New Extra_CANSignalsDescriptionStruct("XmitByPC_CTL: Types: PC;CTL where: PC specifies that the PC sends the message: CTL specifies the CTL sends the message Default: CTL if not specified."),
            New Extra_CANSignalsDescriptionStruct("XmitByPC_GARVIDEX: Types: PC;GARVIDEX where: PC specifies the PC handles the Message: GARVIDEX specifies the GARVIDEX handles the message Default: GARVIDEX if not specified."),
            New Extra_CANSignalsDescriptionStruct("GARVIDEXMsgPortName: Name of the Port for the GARVIDEX channel for the Message"),
            New Extra_CANSignalsDescriptionStruct("GARVIDEXMsgNo: Specifies the number of the GARVIDEX Message (1-32)"),
            New Extra_CANSignalsDescriptionStruct("GARVIDEXSpecialMsgType: <garvidex> Specifies to use a Special Handling for the Periodic Message."),
            New Extra_CANSignalsDescriptionStruct("Time: specifies the rate of the message in seconds.  If 0 the message is a one-shot"),
            New Extra_CANSignalsDescriptionStruct("AbortLimitLow: specifies the Abort Limit Low for the message during a test."),
            New Extra_CANSignalsDescriptionStruct("AbortLimitHigh: specifies the Abort Limit High for the message during a test."),
            New Extra_CANSignalsDescriptionStruct("Log: if True specifies to log the value in the data log."),
            New Extra_CANSignalsDescriptionStruct("Display: if True specifies to Display the value in the diagnostic screen.")
            }

        ''' <summary>
        ''' Extra CAN command description text, 38 entries. These are the CANCommandsDescriptions
        ''' rows minus six of them: XmitEasyEdit, RcvEasyEdit, RcvMsgMasks, RcvFlowControlPacket,
        ''' UseQueue and Protect. Because of these gaps, indexes do not line up with that array
        ''' after XmitValueDescriptions. The Start rows give no negative auto-adjust rule. The Xmit
        ''' Factor and Offset rows give the inverse form, so setting 60 with Offset -40 and Factor
        ''' 0.5 gives (60 + 40) / 0.5 = 200. The Rcv rows give the forward form, so 200 x 0.5 - 40
        ''' gives back 60.
        ''' </summary>
        Public Shared Extra_CANCommandsDescriptions() As Extra_CANCommandsDescriptionstruct =
        {
            New Extra_CANCommandsDescriptionstruct("CommandName: Name of Command"),
            New Extra_CANCommandsDescriptionstruct("MessageName: Name of Message"),
            New Extra_CANCommandsDescriptionstruct("XmitId: ([+]0x#) where # = Hex number +=29bit"),
            New Extra_CANCommandsDescriptionstruct("XmitDLC: Length of message"),
            New Extra_CANCommandsDescriptionstruct("XmitFixedData: Fixed Data for the Message. Note: Do Not include in Start Length"),
            New Extra_CANCommandsDescriptionstruct("XmitTime: Xmit time in Seconds.  If set to 0 it is On Demand"),
            New Extra_CANCommandsDescriptionstruct("XmitDefinedinBytes: True = Xmit Start and Xmit Length is in Bytes; False = Xmit Start and Xmit Length is in Bits"),
            New Extra_CANCommandsDescriptionstruct("XmitStart: Starting location (0 based after Fixed Data): Bit (0  8 16 24 32 40 48 56 etc) or Byte (0 1 2 3 4 5 6 7 etc)"),
            New Extra_CANCommandsDescriptionstruct("XmitLength: Number of bits/bytes: Xmit Start should always point to LSB (in Bit Mode Bit7 of LSB : 0-7 8-15 16-23 24-31 32-39 40-47 48-55 56-63)"),
            New Extra_CANCommandsDescriptionstruct("XmitByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New Extra_CANCommandsDescriptionstruct("XmitEncodeAndDecodeType: <edt>"),
            New Extra_CANCommandsDescriptionstruct("XmitInitialValue: The inital Set Value"),
            New Extra_CANCommandsDescriptionstruct("XmitFactor: Used to obtain CommandData ((SetActualValue - Offset) / Factor = CommandData)"),
            New Extra_CANCommandsDescriptionstruct("XmitOffset: Used to obtain CommandData ((SetActualValue - Offset) / Factor = CommandData)"),
            New Extra_CANCommandsDescriptionstruct("XmitMin: Minimum Actual Value allowed"),
            New Extra_CANCommandsDescriptionstruct("XmitMax: Maximum Actual Value allowed"),
            New Extra_CANCommandsDescriptionstruct("XmitUnit: ASCII or <Empty>"),
            New Extra_CANCommandsDescriptionstruct("XmitValueDescriptions: separated by semicolons : ie. (0 = Enabled; 1 = Disabled) Note: Empty string or <None> indicates no States"),
            New Extra_CANCommandsDescriptionstruct("RcvID: ([+]0x#) where # = Hex number +=29bit"),
            New Extra_CANCommandsDescriptionstruct("RcvFixedData: Fixed Data for the Message. Note: Do Not include in Start Length"),
            New Extra_CANCommandsDescriptionstruct("RcvTime: Receive time in Seconds"),
            New Extra_CANCommandsDescriptionstruct("RcvDefinedinBytes: True: Rcv Start and Rcv Length is in Bytes; False: Rcv Start and Rcv Length is in Bits"),
            New Extra_CANCommandsDescriptionstruct("RcvStart: Starting location (0 based after Fixed Dat): Bit (0  8 16 24 32 40 48 56 etc): Byte (0 1 2 3 4 5 6 7 etc) also Byte;Bit (only in defined bit mode)"),
            New Extra_CANCommandsDescriptionstruct("RcvLength: Number of bits/bytes: Rcv Start should always point to LSB (in Bit Mode Bit7 of LSB: 0-7 8-15 16-23 24-31 32-39 40-47 48-55 56-63)"),
            New Extra_CANCommandsDescriptionstruct("RcvByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New Extra_CANCommandsDescriptionstruct("RcvEncodeAndDecodeType: <edt>"),
            New Extra_CANCommandsDescriptionstruct("RcvInitialValue: The Inital Actual Value"),
            New Extra_CANCommandsDescriptionstruct("RcvFactor: Used to obtain ActualValue (CommandData x Factor + Offset = ActualValue)"),
            New Extra_CANCommandsDescriptionstruct("RcvOffset: Used to obtain ActualValue (CommandData x Factor + Offset = ActualValue)"),
            New Extra_CANCommandsDescriptionstruct("RcvMin: Minimum Actual Value allowed"),
            New Extra_CANCommandsDescriptionstruct("RcvMax: Maximum Actual Value allowed"),
            New Extra_CANCommandsDescriptionstruct("RcvUnit: ASCII or <Empty>"),
            New Extra_CANCommandsDescriptionstruct("RcvValueDescriptions: separated by semicolons: ie. (0 = Enabled; 1 = Disabled) Note: Empty string or <None> indicates no States"),
            New Extra_CANCommandsDescriptionstruct("RcvFormula: Indicates to use a formula to obtain the Actual Value; Use [X0] in the formula to insert; i.e. ([X0] * 0.001) also use for Mask value for HEX EncodeDecodeType [M0x##]"),
            New Extra_CANCommandsDescriptionstruct("RcvFixDecimalPlacesScaled: Fix Decimal Places Scaled"),
            New Extra_CANCommandsDescriptionstruct("MessageNameDependancy: The Message name that the index is dependant on"),
            New Extra_CANCommandsDescriptionstruct("GARVIDEXMsgPortName: Name of the Port for the GARVIDEX channel for the Message"),
            New Extra_CANCommandsDescriptionstruct("Display: if True specifies to Display the value in the diagnostic screen.")
            }

        ''' <summary>
        ''' LIN signal column help, 29 entries. It matches the CAN signal layout except for three
        ''' things: a Master row sits before XmitByPC_CTL, there is no UseQueue row, and GARVIDEXMsgNo is
        ''' limited to 1-16 rather than 1-32. The initial-value label is "Initial Value" with a
        ''' space, unlike "InitialValue" in CANSignalsDescriptions. IDs are plain 0x hex with no "+"
        ''' prefix.
        ''' </summary>
        Public Shared LINSignalsDescriptions() As LINSignalsDescriptionStruct =
        {
            New LINSignalsDescriptionStruct("ID: (0x#) where # = Hex number"),
            New LINSignalsDescriptionStruct("DLC: Length of message"),
            New LINSignalsDescriptionStruct("SignalName: Name of Signal"),
            New LINSignalsDescriptionStruct("MessageName: Name of Message"),
            New LINSignalsDescriptionStruct("Multiplex: Multiplexor or # = Msg Index"),
            New LINSignalsDescriptionStruct("Startbit: Starting bit location (0 based)"),
            New LINSignalsDescriptionStruct("Length: Number of bits"),
            New LINSignalsDescriptionStruct("ByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New LINSignalsDescriptionStruct("ValueType: <vt>"),
            New LINSignalsDescriptionStruct("Initial Value: Starting Value"),
            New LINSignalsDescriptionStruct("Factor: Used to obtain ActualValue (SignalData x Factor + Offset = ActualValue)"),
            New LINSignalsDescriptionStruct("Offset: Used to obtain ActualValue (SignalData x Factor + Offset = ActualValue)"),
            New LINSignalsDescriptionStruct("Min: Minimum Actual Value allowed"),
            New LINSignalsDescriptionStruct("Max: Maximum Actual Value allowed"),
            New LINSignalsDescriptionStruct("Unit: ASCII or <Empty>"),
            New LINSignalsDescriptionStruct("ValueDescriptions: separated by semicolons : ie. (Enabled;Disabled OR 0x0 = Enabled; 0x04 = Disabled) Note: Empty string or <None> indicates no States"),
            New LINSignalsDescriptionStruct("Formula: Indicates to use a formula to obtain the Actual Value; Use [X0] in the formula to insert; i.e. ([X0] * 0.001) also use for Mask value for HEX EncodeDecodeType [M0x##]"),
            New LINSignalsDescriptionStruct("FixDecimalPlacesScaled: Fix Decimal Places Scaled"),
            New LINSignalsDescriptionStruct("Master: specifies how the PC sends the message Types: Master;Slave  Default: Master if not specified"),
            New LINSignalsDescriptionStruct("XmitByPC_CTL: Types: PC;CTL where: PC specifies that the PC sends the message: CTL specifies the CTL sends the message Default: CTL if not specified."),
            New LINSignalsDescriptionStruct("XmitByPC_GARVIDEX: Types: PC;GARVIDEX where: PC specifies the PC handles the Message: GARVIDEX specifies the GARVIDEX handles the message Default: GARVIDEX if not specified."),
            New LINSignalsDescriptionStruct("GARVIDEXMsgPortName: Name of the Port for the GARVIDEX channel for the Message"),
            New LINSignalsDescriptionStruct("GARVIDEXMsgNo: Specifies the number of the GARVIDEX Message (1-16)"),
            New LINSignalsDescriptionStruct("GARVIDEXSpecialMsgType: <garvidex> Specifies to use a Special Handling for the Periodic Message."),
            New LINSignalsDescriptionStruct("Time: specifies the rate of the message in seconds.  If 0 the message is a one-shot"),
            New LINSignalsDescriptionStruct("AbortLimitLow: specifies the Abort Limit Low for the message during a test."),
            New LINSignalsDescriptionStruct("AbortLimitHigh: specifies the Abort Limit High for the message during a test."),
            New LINSignalsDescriptionStruct("Log: if True specifies to log the value in the data log."),
            New LINSignalsDescriptionStruct("Display: if True specifies to Display the value in the diagnostic screen.")
            }

        ''' <summary>
        ''' LIN command description text, 43 entries. Compared with CANCommandsDescriptions, it adds
        ''' MsgLink as the third row and a Master row before MessageNameDependancy. It drops
        ''' RcvFlowControlPacket, UseQueue and Protect. IDs are plain 0x hex with no "+" prefix. The
        ''' initial-value labels are XmitInitValue and RcvInitValue rather than ...InitialValue. The
        ''' Start rows give no negative auto-adjust rule. As in Extra_CANCommandsDescriptions, Xmit
        ''' uses the inverse scaling and Rcv the forward one. For example, setting 25 with Factor
        ''' 0.1 and Offset 0 sends 250, and receiving 250 gives 25.
        ''' </summary>
        Public Shared LINCommandsDescriptions() As LINCommandsDescriptionStruct =
        {
            New LINCommandsDescriptionStruct("CommandName: Name of Command"),
            New LINCommandsDescriptionStruct("MessageName: Name of Message"),
            New LINCommandsDescriptionStruct("MsgLink: Name of Message Link"),
            New LINCommandsDescriptionStruct("XmitId: (0x#) where # = Hex number"),
            New LINCommandsDescriptionStruct("XmitDLC: Length of message"),
            New LINCommandsDescriptionStruct("XmitFixedData: Fixed Data for the Message. Note: Do Not include in Start Length"),
            New LINCommandsDescriptionStruct("XmitTime: Xmit time in Seconds.  If set to 0 it is On Demand"),
            New LINCommandsDescriptionStruct("XmitDefinedinBytes: True = Xmit Start and Xmit Length is in Bytes; False = Xmit Start and Xmit Length is in Bits"),
            New LINCommandsDescriptionStruct("XmitStart: Starting location (0 based after Fixed Data): Bit (0  8 16 24 32 40 48 56 etc) or Byte (0 1 2 3 4 5 6 7 etc)"),
            New LINCommandsDescriptionStruct("XmitLength: Number of bits/bytes: Xmit Start should always point to LSB (in Bit Mode Bit7 of LSB : 0-7 8-15 16-23 24-31 32-39 40-47 48-55 56-63)"),
            New LINCommandsDescriptionStruct("XmitByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New LINCommandsDescriptionStruct("XmitEncodeAndDecodeType: <edt>"),
            New LINCommandsDescriptionStruct("XmitInitValue: The inital Set Value"),
            New LINCommandsDescriptionStruct("XmitFactor: Used to obtain CommandData ((SetActualValue - Offset) / Factor = CommandData)"),
            New LINCommandsDescriptionStruct("XmitOffset: Used to obtain CommandData ((SetActualValue - Offset) / Factor = CommandData)"),
            New LINCommandsDescriptionStruct("XmitMin: Minimum Actual Value allowed"),
            New LINCommandsDescriptionStruct("XmitMax: Maximum Actual Value allowed"),
            New LINCommandsDescriptionStruct("XmitUnit: ASCII or <Empty>"),
            New LINCommandsDescriptionStruct("XmitValueDescriptions: separated by semicolons : ie. (Enabled;Disabled OR 0x0 = Enabled; 0x04 = Disabled) Note: Empty string or <None> indicates no States"),
            New LINCommandsDescriptionStruct("XmitEasyEdit: Defines XmitFixedData bytes to edit. Format: <ListOrder>|<Byte Offset 0 based>|<Number Of Bytes>|<Reverse Order True or False>"),
            New LINCommandsDescriptionStruct("RcvID: (0x#) where # = Hex number"),
            New LINCommandsDescriptionStruct("RcvFixedData: Fixed Data for the Message. Note: Do Not include in Start Length"),
            New LINCommandsDescriptionStruct("RcvTime: Receive time in Seconds"),
            New LINCommandsDescriptionStruct("RcvDefinedinBytes: True: Rcv Start and Rcv Length is in Bytes; False: Rcv Start and Rcv Length is in Bits"),
            New LINCommandsDescriptionStruct("RcvStart: Starting location (0 based after Fixed Data): Bit (0  8 16 24 32 40 48 56 etc): Byte (0 1 2 3 4 5 6 7 etc) also Byte;Bit (only in defined bit mode)"),
            New LINCommandsDescriptionStruct("RcvLength: Number of bits/bytes: Rcv Start should always point to LSB (in Bit Mode Bit7 of LSB: 0-7 8-15 16-23 24-31 32-39 40-47 48-55 56-63)"),
            New LINCommandsDescriptionStruct("RcvByteOrder: Types: Intel;Motorola where: Intel (ByteIdx+=1) : Motorola (ByteIdx:=-1) Default: Intel if not specified."),
            New LINCommandsDescriptionStruct("RcvEncodeAndDecodeType: <edt>"),
            New LINCommandsDescriptionStruct("RcvInitValue: The initial ActualValue"),
            New LINCommandsDescriptionStruct("RcvFactor: Used to obtain ActualValue (CommandData x Factor + Offset = ActualValue)"),
            New LINCommandsDescriptionStruct("RcvOffset: Used to obtain ActualValue (CommandData x Factor + Offset = ActualValue)"),
            New LINCommandsDescriptionStruct("RcvMin: Minimum Actual Value allowed"),
            New LINCommandsDescriptionStruct("RcvMax: Maximum Actual Value allowed"),
            New LINCommandsDescriptionStruct("RcvUnit: ASCII or <Empty>"),
            New LINCommandsDescriptionStruct("RcvValueDescriptions: separated by semicolons: ie. (Enabled;Disabled OR 0x0 = Enabled; 0x04 = Disabled) Note: Empty string or <None> indicates no States"),
            New LINCommandsDescriptionStruct("RcvEasyEdit: Defines RcvFixedData bytes to edit. Format: <ListOrder>|<Byte Offset 0 based>|<Number Of Bytes>|<Reverse Order True or False>"),
            New LINCommandsDescriptionStruct("RcvFormula: Indicates to use a formula to obtain the Actual Value; Use [X0] in the formula to insert; i.e. ([X0] * 0.001) also use for Mask value for HEX EncodeDecodeType [M0x##]"),
            New LINCommandsDescriptionStruct("RcvFixDecimalPlacesScaled: Fix Decimal Places Scaled"),
            New LINCommandsDescriptionStruct("RcvMsgMasks: A number of Masks made of Fixed Data that is ignored during receive for the Message  Mask[;Mask][;Mask]etc Where Mask is comprised of Hex byte values ## ## etc where ## = Hex number and must be left 0 padded"),
            New LINCommandsDescriptionStruct("Master: specifies how the PC sends the message Types: Master;Slave  Default: Master if not specified"),
            New LINCommandsDescriptionStruct("MessageNameDependancy: The Message name that the index is dependant on"),
            New LINCommandsDescriptionStruct("GARVIDEXMsgPortName: Name of the Port for the GARVIDEX channel for the Message"),
            New LINCommandsDescriptionStruct("Display: if True specifies to Display the value in the diagnostic screen.")
            }

    End Class

End Class
