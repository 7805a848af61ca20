' Declares the structures that hold transmit, receive, command and simulated-message state,
' together with the enums that give each worksheet column its zero-based position. Each worksheet
' record type pairs String fields prefixed with f, one per column and declared in the same order
' as its index enum, with a member of a parameter type. Its Initialize replaces that member with a
' New instance and then initializes it, passing the index argument on. Initialize methods set
' sentinels rather than zeros: UInt32.MaxValue for IDs, -1 for most indexes and lengths, and NA
' for the EDL and BRS members of _423. Structures copy on assignment, but their Queue, Stopwatch
' and array fields are references, so a copy shares those objects until Initialize replaces them.
Imports FarPoint.Win.Spread
Imports System.Collections.Concurrent

Partial Public Class ClassGARVIDEX

    Partial Public Class ClassCOMHandler

#Region "Tx Parameters"
        Partial Public Structure RcvMsgParametersStruct

            ''' <summary>
            ''' Resets all receive-message state: Hold, DTCHold, Expected and Actual each run their
            ''' own Initialize. Data and DataQueue are replaced with New instances, so values queued
            ''' before the call are dropped and any copy made earlier keeps the old queue. Call this
            ''' before first use, because a structure's Queue field starts as Nothing and Enqueue on
            ''' it would throw.
            ''' </summary>
            Public Sub Initialize()
                ' -1 means no array entry is selected yet; 0 would already be a valid first
                ' position.
                ArrayIdx = -1
                Hold.Initialize()
                DTCHold.Initialize()
                Expected.Initialize()
                Actual.Initialize()
                ForceCheckOfAllLimitsFlg = False
                LPCFlg = False
                ' The byte array and its length are stored separately, so they are reset together;
                ' Nothing with length 0 is the empty state that the rest of the code can test
                ' through the length alone.
                DataBytes = Nothing
                DataBytesLength = 0
                Expected.Initialize()
                ' New gives every field of Data its default value before Initialize runs, so no
                ' field Initialize skips can carry over.
                Data = New ValueStruct
                Data.Initialize()
                DataQueue = New Queue(Of ValueStruct)
            End Sub

            ''' <summary>
            ''' A pending index with its text; Initialize sets -1 and an empty string as the
            ''' nothing-held state.
            ''' </summary>
            Structure RcvMsgHoldStruct
                Dim Idx As Integer
                Dim Data As String

                Public Sub Initialize()
                    Idx = -1
                    Data = ""
                End Sub
            End Structure
            ''' <summary>
            ''' Identity of one message: numeric Id with hex forms, the 29-bit flag, fixed data, a
            ''' mask, a flow-control identity, _423 flags and a time. Initialize resets everything
            ''' except Time.
            ''' </summary>
            Structure RcvMsgExpectedStruct
                Dim Id As UInt32					' ID of receive msg received   
                Dim IdHex As String
                Dim IdHexPadded As String
                Dim Id29Bit As Boolean
                Dim FixedData As String
                Dim Flow As RcvMsgExpectedFlowControlStruct

                Dim Mask As String
                Dim _423 As _423Struct
                Dim Time As Double

                Public Sub Initialize()
                    ' UInt32.MaxValue is above any 29-bit identifier, whose largest value is
                    ' 0x1FFFFFFF, so it cannot equal a real ID and marks that none is set.
                    Id = UInt32.MaxValue
                    IdHex = ""
                    IdHexPadded = ""
                    Id29Bit = False
                    Mask = ""
                    FixedData = ""
                    ' The flow-control identity gets the same MaxValue sentinel through its own
                    ' initialize; VB ignores case, so the lowercase name still binds to it.
                    Flow.initialize()
                    ' _423 is not reassigned here, so only EDL and BRS are reset; any other member
                    ' of _423Struct keeps its previous value.
                    _423.EDL = EDL.NA
                    _423.BRS = BRS.NA
                End Sub
                ''' <summary>
                ''' Holds a second identity, kept apart from the message's own Id so both can be set
                ''' independently.
                ''' </summary>
                Structure RcvMsgExpectedFlowControlStruct
                    Dim Id As UInt32					' Control ID of receive msg received   
                    Dim IdHex As String
                    Dim IdHexPadded As String
                    Dim Id29Bit As Boolean

                    Public Sub initialize()
                        Id = UInt32.MaxValue
                        IdHex = ""
                        IdHexPadded = ""
                        Id29Bit = False
                    End Sub

                End Structure
            End Structure

            ''' <summary>
            ''' Identity and validity flags for the message currently received. All three response
            ''' flags start False, so a response counts only after the code sets them.
            ''' </summary>
            Structure RcvMsgActualStruct
                Dim Id As UInt32					'ID of current receive msg
                Dim IdHex As String
                Dim Id29Bit As Boolean
                Dim IdResponseFlg As Boolean
                Dim IdFixedDataResponseValidFlg As Boolean
                Dim IdVariableDataResponseValidFlg As Boolean
                Dim _423 As _423Struct

                Public Sub Initialize()
                    Id = UInt32.MaxValue
                    IdHex = ""
                    Id29Bit = False
                    IdResponseFlg = False
                    IdFixedDataResponseValidFlg = False
                    IdVariableDataResponseValidFlg = False
                    _423.EDL = EDL.NA
                    _423.BRS = BRS.NA
                End Sub
            End Structure

        End Structure
        ''' <summary>
        ''' Combines a message identity (Id, hex forms, DLC, data length, fixed data) with the
        ''' placement and scaling of one value inside it: Start, Length, ByteOrder, Factor, Offset,
        ''' Min, Max, Unit and Formula.
        ''' </summary>
        Public Structure RcvParametersStruct
            Dim Id As UInt32
            Dim IdHex As String
            Dim IdHexPadded As String
            Dim Id29Bit As Boolean
            Dim DataLength As Integer
            Dim DLC As Integer
            Dim FixedData As String
            Dim Time As Double
            Dim DefinedinBytes As Boolean
            Dim DataToEncodeInMsgFlg As Boolean
            Dim _423 As _423Struct
            Dim Start As Integer
            Dim EncodeAndDecodeType As Integer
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
            ''' <summary>
            ''' One text entry per value description; Initialize leaves this array as it was.
            ''' </summary>
            Dim ValueDescriptions() As String
            Dim FixDecimalPlacesScaledString As String
            Dim FixDecimalPlacesScaled As Integer
            Dim EasyEdit As EasyEditStruct
            Dim Mask As String
            Dim FlowControlPacket As String
            Dim Formula As String
            Dim Value As ValueStruct
            ''' <summary>
            ''' Holds received values in arrival order; Initialize gives a fresh empty queue instead
            ''' of clearing the old one.
            ''' </summary>
            Dim ValueQueue As Queue(Of ValueStruct)

            ''' <summary>
            ''' Resets identity, lengths and positions to sentinels. Length, ByteOrder, Factor,
            ''' Offset, Min, Max, Unit, ValueDescriptions, EasyEdit, Mask and FlowControlPacket are
            ''' not touched, so a reused instance keeps them until the loader overwrites them.
            ''' </summary>
            Public Sub Initialize()
                Id = UInt32.MaxValue
                IdHex = ""
                IdHexPadded = ""
                Id29Bit = False
                ' -1 marks an unknown length; 0 is a legal length and could not serve as the unset
                ' marker.
                DataLength = -1
                DLC = -1
                FixedData = ""
                Time = 0
                DefinedinBytes = False
                DataToEncodeInMsgFlg = False
                ' Assigning Nothing and assigning New both give the all-default _423Struct, so
                ' every member of _423 is cleared before EDL and BRS are set to NA. This is unlike
                ' the receive structures above.
                _423 = Nothing
                _423 = New _423Struct
                _423.EDL = EDL.NA
                _423.BRS = BRS.NA
                ' -1 marks an unset start position, and likewise for Multiplex below.
                Start = -1
                EncodeAndDecodeType = 0
                Multiplex = -1
                ' Uses -2 rather than the -1 used by the other indexes, so a test for -1 does not
                ' match a freshly initialized MultiplexorIdx.
                MultiplexorIdx = -2
                InitialValue = ""
                FixDecimalPlacesScaled = 0
                ' "#0" is a .NET custom numeric format with at least one digit and no decimals.
                ' For example, 12.6 formats as "13" and 0.4 as "0", which agrees with
                ' FixDecimalPlacesScaled = 0.
                FixDecimalPlacesScaledString = "#0"
                Formula = ""
                ' Value is initialized in place, not replaced with New as in XmitParametersStruct,
                ' so any Value field its Initialize skips survives.
                Value.Initialize()
                ValueQueue = New Queue(Of ValueStruct)

            End Sub
            ''' <summary>
            ''' A byte range for editing: ByteOffset, NumberOfBytes and ReverseOrder, plus an
            ''' availability flag and a list position. There is no Initialize, so a new structure
            ''' starts at False and 0, and the parent's Initialize never resets it.
            ''' </summary>
            Structure EasyEditStruct
                Dim IsAvailable As Boolean
                Dim ListOrder As Integer
                Dim ByteOffset As Integer
                Dim NumberOfBytes As Integer
                Dim ReverseOrder As Boolean
            End Structure
        End Structure
        ''' <summary>
        ''' The transmit counterpart of RcvParametersStruct. It has FixedDataLength but no Mask,
        ''' FlowControlPacket, Formula or ValueQueue.
        ''' </summary>
        Public Structure XmitParametersStruct
            Dim Id As UInt32
            Dim IdHex As String
            Dim IdHexPadded As String
            Dim Id29Bit As Boolean
            Dim DLC As Integer
            Dim FixedData As String
            Dim FixedDataLength As Integer
            Dim Time As Double
            Dim DefinedinBytes As Boolean
            Dim DataToEncodeInMsgFlg As Boolean
            Dim _423 As _423Struct
            Dim Start As Integer
            Dim EncodeAndDecodeType As Integer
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
            Dim FixDecimalPlacesScaledString As String
            Dim FixDecimalPlacesScaled As Integer
            Dim EasyEdit As EasyEditStruct
            Dim Value As ValueStruct

            ''' <summary>
            ''' Same sentinels as the receive version. FixedDataLength, Length, ByteOrder, Factor,
            ''' Offset, Min, Max, Unit, ValueDescriptions and EasyEdit keep their previous values.
            ''' </summary>
            Public Sub Initialize()
                Id = UInt32.MaxValue
                IdHex = ""
                IdHexPadded = ""
                Id29Bit = False
                ' -1 marks an unset DLC here, whereas the simulated transmit structure below uses
                ' 0.
                DLC = -1
                FixedData = ""
                Time = 0
                DefinedinBytes = False
                DataToEncodeInMsgFlg = False
                _423 = Nothing
                _423 = New _423Struct
                _423.EDL = EDL.NA
                _423.BRS = BRS.NA
                Start = -1
                EncodeAndDecodeType = 0
                Multiplex = -1
                MultiplexorIdx = -2
                InitialValue = ""
                FixDecimalPlacesScaled = 0
                FixDecimalPlacesScaledString = "#0"
                ' Replaced with New before Initialize, so no earlier Value field survives.
                Value = New ValueStruct
                Value.Initialize()

            End Sub
            Structure EasyEditStruct
                Dim IsAvailable As Boolean
                Dim ListOrder As Integer
                Dim ByteOffset As Integer
                Dim NumberOfBytes As Integer
                Dim ReverseOrder As Boolean
            End Structure
        End Structure
        ''' <summary>
        ''' Pairs the selected port index with the sequencing state for commands; Initialize resets
        ''' both parts.
        ''' </summary>
        Public Structure MsgCmdParametersStruct
            Dim Port As PortStruct
            Dim Command As CommandStruct
            Public Sub Initialize()
                Port.Initialize()
                Command.Initialize()
            End Sub
            Structure PortStruct
                Dim Idx As Integer
                Public Sub Initialize()
                    ' -1 marks that no port is selected.
                    Idx = -1
                End Sub
            End Structure
            ''' <summary>
            ''' Tracks which command is current, last sent and next, whether a send is allowed, a
            ''' dependency on another message index, and timers for the last transmit and receive.
            ''' </summary>
            Structure CommandStruct
                Dim Idx As Integer 'Command Index in Command sheet array -1
                Dim SentIdx As Integer 'Command Index Last Sent
                Dim CurrentID As UInt32 'Current ID
                Dim SentFlg As Boolean
                Dim SendNextMsgFlg As Boolean
                Dim NextIdx As Integer
                Dim XmitTimer As Stopwatch
                Dim RcvTimer As Stopwatch
                Dim NextSendIdx As Integer
                Dim SendMsgIdxDependancy As Integer
                Dim SendMsgIdxDependancySentFlg As Boolean
                Dim SendMsgIdxDependancyCount As Integer

                ''' <summary>
                ''' Idx starts at 0, the first command, while SentIdx, NextIdx and NextSendIdx are
                ''' -1 because nothing has been sent. SendNextMsgFlg starts True, so the first
                ''' command can go without waiting for a response.
                ''' </summary>
                Public Sub Initialize()
                    Idx = 0
                    SentIdx = -1
                    CurrentID = UInt32.MaxValue
                    SentFlg = False
                    SendNextMsgFlg = True
                    NextIdx = -1
                    ' StartNew returns a stopwatch that is already running, so Elapsed counts from
                    ' this Initialize. Each call creates new timer objects, and a copy of the
                    ' structure taken earlier keeps the old ones.
                    XmitTimer = Stopwatch.StartNew
                    RcvTimer = Stopwatch.StartNew
                    NextSendIdx = -1
                    ' -1 means no dependency, with the sent flag False and the count 0 to match.
                    SendMsgIdxDependancy = -1
                    SendMsgIdxDependancySentFlg = False
                    SendMsgIdxDependancyCount = 0
                End Sub
            End Structure
         End Structure

#End Region

#Region "Tx Parameters Generic"
        ''' <summary>
        ''' Two-valued selector with fixed values 0 and 1; the explicit numbers stay stable if
        ''' members are reordered.
        ''' </summary>
        Enum CTLXmitByPC_CTL
            PC = 0
            CTL = 1
        End Enum
        ''' <summary>
        ''' 0 and 1 choose between not transmitting and transmitting.
        ''' </summary>
        Enum ECUTestTxOptions
            TransmitOptionNoXmit = 0
            TransmitOptionXmit = 1
        End Enum
        ''' <summary>
        ''' A second 0/1 selector; keep the values fixed wherever they are stored as integers.
        ''' </summary>
        Enum CTLPC_GARVIDEX
            PC = 0
            GARVIDEX = 1
        End Enum

#End Region

#Region "LIN Simulated Structure Definitions"

        ''' <summary>
        ''' Raw text for one simulated LIN message row, held in String fields prefixed with f, with
        ''' Messages holding the parsed parameters.
        ''' </summary>
        Public Structure LINSimulatedStruct
            Dim fMessageName As String
            Dim fXmitId As String
            Dim fXmitDLC As String
            Dim fXmitFixedData As String
            Dim fRcvID As String
            Dim fRcvDLC As String
            Dim fRcvFixedData As String
            Dim fGARVIDEXMsgPortName As String
            Dim fGARVIDEXIdx As String
            Dim fDisplay As String
            Dim Messages As LINSimulatedParametersStruct
            ''' <summary>
            ''' DUTIdx passes through Messages.Initialize to GARVIDEX.Initialize. Messages is rebuilt
            ''' first so no earlier field values survive.
            ''' </summary>
            Public Sub Initialize(ByVal DUTIdx As Integer)
                Messages = Nothing
                Messages = New LINSimulatedParametersStruct
                Messages.Initialize(DUTIdx)
            End Sub

        End Structure
        ''' <summary>
        ''' The only declared constructor takes the text. A structure can still be created with its
        ''' default value, in which case Description is Nothing.
        ''' </summary>
        Public Structure LINSimulatedDescriptionStruct
            Dim Description As String
            Sub New(ByVal tDescription As String)
                Description = tDescription
            End Sub
        End Structure
#End Region
#Region "LIN Simulated Parameters"

        ''' <summary>
        ''' Parsed form of a simulated message: type, names, link, transmit and receive parameters
        ''' with their data lengths, port name, display flag, packet index and read, update and send
        ''' flags.
        ''' </summary>
        Public Structure LINSimulatedParametersStruct
            Dim Type As RcvAndXmitMsgTypes
            Dim MsgSimulatedArrayIdx As Integer 'Message Index in Message sheet array -1
            Dim MessageName As String
            Dim MsgLink As String
            Dim TX_DL As Integer
            Dim Xmit As XmitParametersStruct
            Dim RX_DL As Integer
            Dim Rcv As RcvParametersStruct
            Dim GARVIDEXMsgPortName As String
            Dim Display As Boolean
            Dim PacketIdx As Integer
            Dim Read As Boolean
            Dim Updated As Boolean
            Dim Sent As Boolean
            Dim WasSent As Boolean
            Dim UpdateSetValue As Boolean
            Dim GARVIDEX As GARVIDEXParametersStruct
            ''' <summary>
            ''' Resets names, Xmit, Rcv and GARVIDEX, clears the four status flags and sets Display
            ''' to True. Type, TX_DL, RX_DL and UpdateSetValue are not touched. Xmit and Rcv are
            ''' initialized in place, so fields their Initialize skips, such as Rcv.Factor, keep
            ''' earlier values.
            ''' </summary>
            Sub Initialize(ByVal DUTIdx As Integer)
                MessageName = ""
                MsgLink = ""
                Xmit.Initialize()
                Rcv.Initialize()
                GARVIDEX.Initialize(DUTIdx)
                GARVIDEXMsgPortName = ""
                MsgSimulatedArrayIdx = -1
                Display = True
                PacketIdx = 0
                Read = False
                Updated = False
                Sent = False
                WasSent = False
            End Sub
        End Structure
#End Region

#Region "LIN Mesage Simulated"
        ''' <summary>
        ''' Role selector: Slave is 0 and Master is 1.
        ''' </summary>
        Enum LINMaster_Slave
            Slave = 0
            Master = 1
        End Enum
        ''' <summary>
        ''' Wrapper whose Initialize replaces Msg with a New instance before initializing it,
        ''' passing GARVIDEXIdx down.
        ''' </summary>
        Public Structure LINMsgSimulatedStruct
            Dim Msg As MsgSimulatedParametersStruct
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Msg = Nothing
                Msg = New MsgSimulatedParametersStruct
                Msg.Initialize(GARVIDEXIdx)
            End Sub
            ''' <summary>
            ''' State of one simulated message: name, time and date stamps as text, transmit and
            ''' receive parts, GARVIDEX parameters, enable, update and read flags, packet index and
            ''' send tracking.
            ''' </summary>
            Structure MsgSimulatedParametersStruct
                Dim Type As Integer
                Dim MessageName As String
                Dim TimeStamp As String
                Dim DateStamp As String
                Dim TX_DL As Integer
                Dim Xmit As XmitMsgSimulatedParametersStruct
                Dim RX_DL As Integer
                Dim Rcv As RcvMsgSimulatedParametersStruct
                Dim GARVIDEX As GARVIDEXParametersStruct
                Dim Enabled As Boolean
                Dim Updated As Boolean
                Dim Read As Boolean
                Dim PacketIdx As Integer
                Dim Messages As tMsgsSimulatedParametersStruct
                ''' <summary>
                ''' Xmit, Rcv, GARVIDEX and Messages are each set to Nothing, rebuilt with New and then
                ''' initialized, so none keeps data from an earlier use. GARVIDEXIdx reaches only GARVIDEX.
                ''' </summary>
                Sub Initialize(ByVal GARVIDEXIdx As Integer)
                    ' TX_DL and RX_DL are not reset here and keep their earlier values.
                    Type = 0
                    MessageName = ""
                    TimeStamp = ""
                    DateStamp = ""
                    Xmit = Nothing
                    Xmit = New XmitMsgSimulatedParametersStruct
                    Xmit.Initialize()
                    Rcv = Nothing
                    Rcv = New RcvMsgSimulatedParametersStruct
                    Rcv.Initialize()
                    GARVIDEX = Nothing
                    GARVIDEX = New GARVIDEXParametersStruct
                    GARVIDEX.Initialize(GARVIDEXIdx)
                    Enabled = False
                    Updated = False
                    Read = False
                    PacketIdx = 0
                    Messages = Nothing
                    Messages = New tMsgsSimulatedParametersStruct
                    Messages.Initialize()
                End Sub

                ''' <summary>
                ''' Send tracking: an array index (-1 for none), a one-shot enable and the sent and
                ''' finished flags.
                ''' </summary>
                Structure tMsgsSimulatedParametersStruct
                    Dim SimulatedArrayIdx As Integer
                    Dim EnabledOneShot As Boolean
                    Dim Sent As Boolean
                    Dim SentFinished As Boolean
                    Sub Initialize()
                        SimulatedArrayIdx = -1
                        EnabledOneShot = False
                        Sent = False
                        SentFinished = False
                    End Sub

                End Structure
                ''' <summary>
                ''' Holds the outgoing frame at several stages (raw DataBytes, the DataEncoded text,
                ''' GARVIDEXDataBytes and GARVIDEXMessage), each with its own length field that must
                ''' be kept in step with it.
                ''' </summary>
                Structure XmitMsgSimulatedParametersStruct
                    Dim Id As UInt32
                    Dim IdHex As String
                    Dim IdHexPadded As String
                    Dim Id29bit As Boolean
                    Dim DLC As Integer
                    Dim Sent As String
                    Dim DataBytes() As Byte
                    Dim DataBytesLength As Integer
                    Dim DataEncoded As String
                    Dim DataEncodedLength As Integer
                    Dim GARVIDEXDataBytes() As Byte
                    Dim GARVIDEXDataBytesLength As Integer
                    Dim GARVIDEXMessage As String
                    Dim GARVIDEXMessageLength As Integer
                    Dim FixedData As String
                    Dim _423 As _423Struct

                    Public Sub Initialize()
                        Id = UInt32.MaxValue
                        IdHex = ""
                        IdHexPadded = ""
                        Id29bit = False
                        ' DLC starts at 0 here, not -1, so a test for -1 does not detect an unset
                        ' DLC in this structure.
                        DLC = 0
                        Sent = ""
                        ' Each array is set to Nothing and its length to 0 together, as in the
                        ' other structures.
                        DataBytes = Nothing
                        DataBytesLength = 0
                        DataEncoded = ""
                        DataEncodedLength = 0
                        FixedData = ""
                        GARVIDEXDataBytes = Nothing
                        GARVIDEXDataBytesLength = 0
                        GARVIDEXMessageLength = 0
                        GARVIDEXMessage = ""
                        _423.EDL = EDL.NA
                        _423.BRS = BRS.NA
                    End Sub
                End Structure
                ''' <summary>
                ''' Receive side of a simulated message: identity, DLC, flow control, a hold slot,
                ''' _423 flags, the received bytes and decoded values.
                ''' </summary>
                Structure RcvMsgSimulatedParametersStruct
                    Dim ArrayIdx As Integer		'Current Index into array
                    Dim Id As UInt32					' ID of receive msg received   
                    Dim IdHex As String
                    Dim IdHexPadded As String
                    Dim Id29Bit As Boolean
                    Dim FixedData As String
                    Dim DLC As Integer
                    Dim Flow As RcvMsgSimulatedFlowControlStruct
                    Dim Hold As RcvMsgSimulatedHoldStruct
                    Dim _423 As _423Struct
                    Dim DataBytes() As Byte  	'Received Data Bytes after removal of Frame Number
                    Dim DataBytesLength As Integer ' Length of Data Bytes
                    Dim Data As ValueStruct
                    Dim DataQueue As Queue(Of ValueStruct)

                    ''' <summary>
                    ''' Resets only ArrayIdx, the byte array and its length, Flow, Hold, Data and
                    ''' DataQueue. Id, IdHex, IdHexPadded, Id29Bit, FixedData, DLC and _423 keep
                    ''' their previous values.
                    ''' </summary>
                    Public Sub Initialize()
                        ArrayIdx = -1
                        DataBytes = Nothing
                        DataBytesLength = 0
                        Flow.initialize()
                        Hold.Initialize()
                        Data = New ValueStruct
                        Data.Initialize()
                        DataQueue = New Queue(Of ValueStruct)

                    End Sub

                    ''' <summary>
                    ''' Same shape as the Expected structure in RcvMsgParametersStruct, but without
                    ''' Mask and Time, and its Flow uses the simulated flow type that adds
                    ''' ControlPacket.
                    ''' </summary>
                    Structure RcvMsgExpectedStruct
                        Dim Id As UInt32					' ID of receive msg received   
                        Dim IdHex As String
                        Dim IdHexPadded As String
                        Dim Id29Bit As Boolean
                        Dim FixedData As String
                        Dim Flow As RcvMsgSimulatedFlowControlStruct
                        Dim _423 As _423Struct

                        Public Sub Initialize()
                            Id = UInt32.MaxValue
                            IdHex = ""
                            IdHexPadded = ""
                            Id29Bit = False
                            FixedData = ""
                            Flow.initialize()
                            _423.EDL = EDL.NA
                            _423.BRS = BRS.NA
                        End Sub
                    End Structure

                    ''' <summary>
                    ''' Same fields and reset values as the Actual structure in
                    ''' RcvMsgParametersStruct.
                    ''' </summary>
                    Structure RcvMsgActualStruct
                        Dim Id As UInt32					'ID of current receive msg
                        Dim IdHex As String
                        Dim Id29Bit As Boolean
                        Dim IdResponseFlg As Boolean
                        Dim IdFixedDataResponseValidFlg As Boolean
                        Dim IdVariableDataResponseValidFlg As Boolean
                        Dim _423 As _423Struct

                        Public Sub Initialize()
                            Id = UInt32.MaxValue
                            IdHex = ""
                            Id29Bit = False
                            IdResponseFlg = False
                            IdFixedDataResponseValidFlg = False
                            IdVariableDataResponseValidFlg = False
                            _423.EDL = EDL.NA
                            _423.BRS = BRS.NA
                        End Sub

                    End Structure
                End Structure
                ''' <summary>
                ''' Flow-control identity with the MaxValue sentinel, plus a ControlPacket text that
                ''' is reset to an empty string.
                ''' </summary>
                Structure RcvMsgSimulatedFlowControlStruct
                    Dim Id As UInt32					' Control ID of receive msg received   
                    Dim IdHex As String
                    Dim IdHexPadded As String
                    Dim Id29Bit As Boolean
                    Dim ControlPacket As String

                    Public Sub initialize()
                        Id = UInt32.MaxValue
                        IdHex = ""
                        IdHexPadded = ""
                        Id29Bit = False
                        ControlPacket = ""
                    End Sub

                End Structure
                ''' <summary>
                ''' Pending index and text, with -1 and an empty string as the nothing-held state.
                ''' </summary>
                Structure RcvMsgSimulatedHoldStruct
                    Dim Idx As Integer
                    Dim Data As String
                    Public Sub Initialize()
                        Idx = -1
                        Data = ""
                    End Sub
                End Structure
            End Structure

        End Structure

#End Region
#Region "EXTRA CAN Signal Structure Definitions"
        ''' <summary>
        ''' One String per column, in the same order as Extra_CANSignalsIndex, including
        ''' fAvgNoPackets; Signals receives the parsed result.
        ''' </summary>
        Public Structure Extra_CANSignalStruct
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
            Dim fAvgNoPackets As String
            Dim Signals As SignalsParametersStruct
            ''' <summary>
            ''' Signals is replaced with New before its Initialize, so nothing from an earlier row
            ''' remains.
            ''' </summary>
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Signals = Nothing
                Signals = New SignalsParametersStruct
                Signals.Initialize(GARVIDEXIdx)
            End Sub

        End Structure
        ''' <summary>
        ''' The only declared constructor sets the text; a default value leaves Description as
        ''' Nothing.
        ''' </summary>
        Public Structure Extra_CANSignalsDescriptionStruct
            Dim Description As String
            Sub New(ByVal tDescription As String)
                Description = tDescription
            End Sub
        End Structure
#End Region

#Region "EXTRA CAN Signal Message Tx Parameters"
        ''' <summary>
        ''' Wrapper that replaces Msg with a New instance, then initializes it with the given index.
        ''' </summary>
        Public Structure Extra_CANMsgSignalStruct
            Dim Msg As MsgCommandsAndSignalsParametersStruct
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Msg = Nothing
                Msg = New MsgCommandsAndSignalsParametersStruct
                Msg.Initialize(GARVIDEXIdx)
            End Sub

        End Structure
#End Region

#Region "EXTRA CAN Command Structure Definitions"
        ''' <summary>
        ''' Raw command row; it has no fXmitEasyEdit, and Extra_CANCommandsIndex likewise has no
        ''' XmitEasyEdit column.
        ''' </summary>
        Public Structure Extra_CANCommandStruct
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
            Dim fRcvFormula As String
            Dim fRcvFixDecimalPlacesScaled As String
            Dim fMessageNameDependancy As String
            Dim fGARVIDEXMsgPortName As String
            Dim fDisplay As String
            Dim Commands As CommandsParametersStruct
            ''' <summary>
            ''' Commands is rebuilt with New before Initialize, so no earlier row's values remain.
            ''' </summary>
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Commands = Nothing
                Commands = New CommandsParametersStruct
                Commands.Initialize(GARVIDEXIdx)
            End Sub
        End Structure
        ''' <summary>
        ''' Same single-text layout as the other description structures.
        ''' </summary>
        Public Structure Extra_CANCommandsDescriptionstruct
            Dim Description As String
            Sub New(ByVal tDescription As String)
                Description = tDescription
            End Sub
        End Structure
#End Region
#Region "EXTRA CAN Message Command Tx Parameters"
        Public Structure Extra_CANMsgCommandStruct
            Dim Msg As MsgCommandsAndSignalsParametersStruct
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                ' Msg is not replaced with New first as in the other wrappers, so the result
                ' depends only on what Msg.Initialize resets.
                Msg.Initialize(GARVIDEXIdx)
            End Sub

        End Structure
#End Region

#Region "LIN Signal Structure Definitions"
        ''' <summary>
        ''' One String per column, in the order of LINSignalsIndex, including fMaster between
        ''' fFixDecimalPlacesScaled and fXmitByPC_CTL.
        ''' </summary>
        Public Structure LINSignalStruct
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
            Dim fMaster As String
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
            Dim Signals As SignalsParametersStruct
            ''' <summary>
            ''' Signals is rebuilt with New before Initialize, passing GARVIDEXIdx down.
            ''' </summary>
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Signals = Nothing
                Signals = New SignalsParametersStruct
                Signals.Initialize(GARVIDEXIdx)
            End Sub

        End Structure
        Public Structure LINSignalsDescriptionStruct
            Dim Description As String
            Sub New(ByVal tDescription As String)
                Description = tDescription
            End Sub
        End Structure
#End Region

#Region "LIN Signal Message Tx Parameters"
        ''' <summary>
        ''' Same pattern as the extra CAN signal wrapper: assign Nothing, assign New, then
        ''' Initialize.
        ''' </summary>
        Public Structure LINMsgSignalStruct
            Dim Msg As MsgCommandsAndSignalsParametersStruct
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Msg = Nothing
                Msg = New MsgCommandsAndSignalsParametersStruct
                Msg.Initialize(GARVIDEXIdx)
            End Sub

        End Structure
#End Region

#Region "LIN Command Structure Definitions"
        ''' <summary>
        ''' One String per column, in the order of LINCommandsIndex, including fMsgLink,
        ''' fRcvMsgMasks and fMaster.
        ''' </summary>
        Public Structure LINCommandStruct
            Dim fCommandName As String
            Dim fMessageName As String
            Dim fMsgLink As String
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
            Dim fMaster As String
            Dim fMessageNameDependancy As String
            Dim fGARVIDEXMsgPortName As String
            Dim fDisplay As String
            Dim Commands As CommandsParametersStruct
            ''' <summary>
            ''' Commands is rebuilt with New before Initialize, so values from an earlier row cannot
            ''' carry over.
            ''' </summary>
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                Commands = Nothing
                Commands = New CommandsParametersStruct
                Commands.Initialize(GARVIDEXIdx)
            End Sub

        End Structure
        Public Structure LINCommandsDescriptionStruct
            Dim Description As String
            Sub New(ByVal tDescription As String)
                Description = tDescription
            End Sub
        End Structure
#End Region

#Region "LIN Message Command Tx Parameters"
        Public Structure LINMsgCommandStruct
            Dim Msg As MsgCommandsAndSignalsParametersStruct
            Public Sub Initialize(ByVal GARVIDEXIdx As Integer)
                ' There is no Nothing assignment first, which makes no difference because New
                ' replaces Msg either way.
                Msg = New MsgCommandsAndSignalsParametersStruct
                Msg.Initialize(GARVIDEXIdx)
            End Sub

        End Structure

#End Region

#Region "CAN Command 'frmCAN_Command' Worksheet"
        ''' <summary>
        ''' Members count up from 0 without explicit values, so RcvID is 19 and Protect is 43,
        ''' making 44 columns. Inserting or removing a member shifts every later index.
        ''' </summary>
        Enum CANCommandsIndex
            CommandName = 0
            MessageName
            XmitId
            XmitDLC
            XmitFixedData
            XmitTime
            XmitDefinedinBytes
            XmitStart
            XmitLength
            XmitByteOrder
            XmitEncodeAndDecodeType
            XmitInitialValue
            XmitFactor
            XmitOffset
            XmitMin
            XmitMax
            XmitUnit
            XmitValueDescriptions
            XmitEasyEdit
            RcvID
            RcvFixedData
            RcvTime
            RcvDefinedinBytes
            RcvStart
            RcvLength
            RcvByteOrder
            RcvEncodeAndDecodeType
            RcvInitialValue
            RcvFactor
            RcvOffset
            RcvMin
            RcvMax
            RcvUnit
            RcvValueDescriptions
            RcvEasyEdit
            RcvFormula
            RcvFixDecimalPlacesScaled
            RcvMsgMasks
            RcvFlowControlPacket
            MessageNameDependancy
            GARVIDEXMsgPortName
            Display
            UseQueue
            Protect
        End Enum

#End Region

#Region "CAN DTC Worksheet"
        ''' <summary>
        ''' Has no Initialize, so a new value has Id 0 rather than the MaxValue sentinel used
        ''' elsewhere.
        ''' </summary>
        Structure CANDTCStruct
            Dim Id As UInt32
            Dim Description As String
            Dim Status As String
        End Structure
        ''' <summary>
        ''' Gives column 0 to Id and column 1 to Description; Status has no column position.
        ''' </summary>
        Enum CANDTCIndex
            Id = 0
            Description
        End Enum


#End Region
#Region "CAN Signal 'SignalsCAN.txt' Worksheet"
        ''' <summary>
        ''' Implicit values from 0: XmitByPC_CTL is 18, Display is 27 and UseQueue is 28.
        ''' </summary>
        Enum CANSignalsIndex
            ID = 0
            DLC
            SignalName
            MessageName
            Multiplex
            Startbit
            Length
            ByteOrder
            ValueType
            InitialValue
            Factor
            Offset
            Min
            Max
            Unit
            ValueDescriptions
            Formula
            FixDecimalPlacesScaled
            XmitByPC_CTL
            XmitByPC_GARVIDEX
            GARVIDEXMsgPortName
            GARVIDEXMsgNo
            GARVIDEXSpecialMsgType
            Time
            AbortLimitLow
            AbortLimitHigh
            Log
            Display
            UseQueue
        End Enum
#End Region

#Region "EXTRA CAN Signal 'frmExtra_CAN_Signal.txt' Worksheet"
        ''' <summary>
        ''' Matches CANSignalsIndex for positions 0 to 27; position 28 is AvgNoPackets instead of
        ''' UseQueue.
        ''' </summary>
        Enum Extra_CANSignalsIndex
            ID = 0
            DLC
            SignalName
            MessageName
            Multiplex
            Startbit
            Length
            ByteOrder
            ValueType
            InitialValue
            Factor
            Offset
            Min
            Max
            Unit
            ValueDescriptions
            Formula
            FixDecimalPlacesScaled
            XmitByPC_CTL
            XmitByPC_GARVIDEX
            GARVIDEXMsgPortName
            GARVIDEXMsgNo
            GARVIDEXSpecialMsgType
            Time
            AbortLimitLow
            AbortLimitHigh
            Log
            Display
            AvgNoPackets
        End Enum
#End Region

#Region "EXTRA CAN Command 'frmExtra_CAN_Command' Worksheet"
        ''' <summary>
        ''' Lacks XmitEasyEdit, so every later member is one lower than in CANCommandsIndex; for
        ''' example, RcvID is 18 here and 19 there.
        ''' </summary>
        Enum Extra_CANCommandsIndex
            CommandName = 0
            MessageName
            XmitId
            XmitDLC
            XmitFixedData
            XmitTime
            XmitDefinedinBytes
            XmitStart
            XmitLength
            XmitByteOrder
            XmitEncodeAndDecodeType
            XmitInitialValue
            XmitFactor
            XmitOffset
            XmitMin
            XmitMax
            XmitUnit
            XmitValueDescriptions
            RcvID
            RcvFixedData
            RcvTime
            RcvDefinedinBytes
            RcvStart
            RcvLength
            RcvByteOrder
            RcvEncodeAndDecodeType
            RcvInitialValue
            RcvFactor
            RcvOffset
            RcvMin
            RcvMax
            RcvUnit
            RcvValueDescriptions
            RcvEasyEdit
            RcvFormula
            RcvFixDecimalPlacesScaled
            MessageNameDependancy
            GARVIDEXMsgPortName
            Display
        End Enum

#End Region

#Region "LIN COMMAND 'frmLIN_Command' Worksheet"
        ''' <summary>
        ''' MsgLink at position 2 shifts everything after it. XmitId is 3, RcvID is 20, Master is 39
        ''' and Display is 42.
        ''' </summary>
        Enum LINCommandsIndex
            CommandName = 0
            MessageName
            MsgLink
            XmitId
            XmitDLC
            XmitFixedData
            XmitTime
            XmitDefinedinBytes
            XmitStart
            XmitLength
            XmitByteOrder
            XmitEncodeAndDecodeType
            XmitInitialValue
            XmitFactor
            XmitOffset
            XmitMin
            XmitMax
            XmitUnit
            XmitValueDescriptions
            XmitEasyEdit
            RcvID
            RcvFixedData
            RcvTime
            RcvDefinedinBytes
            RcvStart
            RcvLength
            RcvByteOrder
            RcvEncodeAndDecodeType
            RcvInitialValue
            RcvFactor
            RcvOffset
            RcvMin
            RcvMax
            RcvUnit
            RcvValueDescriptions
            RcvEasyEdit
            RcvFormula
            RcvFixDecimalPlacesScaled
            RcvMsgMasks
            Master
            MessageNameDependancy
            GARVIDEXMsgPortName
            Display
        End Enum
#End Region

#Region "LIN SIGNAL 'frmLIN_Signal' Worksheet"
        ''' <summary>
        ''' Master at position 18 pushes the later members up by one compared with CANSignalsIndex.
        ''' XmitByPC_CTL becomes 19 instead of 18, and Display becomes 28.
        ''' </summary>
        Enum LINSignalsIndex
            ID = 0
            DLC
            SignalName
            MessageName
            Multiplex
            Startbit
            Length
            ByteOrder
            ValueType
            InitialValue
            Factor
            Offset
            Min
            Max
            Unit
            ValueDescriptions
            Formula
            FixDecimalPlacesScaled
            Master
            XmitByPC_CTL
            XmitByPC_GARVIDEX
            GARVIDEXMsgPortName
            GARVIDEXMsgNo
            GARVIDEXSpecialMsgType
            Time
            AbortLimitLow
            AbortLimitHigh
            Log
            Display
        End Enum

#End Region

    End Class
End Class
