Imports SoldaBex.TesterCommonFunctions
''' <summary>The library parts the larger tester's scripts call, as the program builds them.</summary>
<Collection("Program")>
Public Class LibraryTests
    Private ReadOnly P As ProgramFixture
    ''' <summary>
    ''' Read once when the class is constructed; only its network-state label is read, in the
    ''' power-up test.
    ''' </summary>
    Private ReadOnly G As GARVIDEXControl = TestForm.PIF.GARVIDEX.GARVIDEXControl

    ''' <summary>
    ''' xUnit hands in the collection's fixture, which is kept for connecting, disconnecting and
    ''' checking what the device received. xUnit runs tests of one collection one after another, so
    ''' no two of these tests overwrite the shared signal and command tables at the same time.
    ''' </summary>
    Public Sub New(Fixture As ProgramFixture)
        P = Fixture
    End Sub

#Region "helpers"
    ''' <summary>
    ''' Encodes Value into an eight-byte frame (DLC 8) and returns it as hex text, or the error
    ''' details when the library reports a failure, so a test can assert on either with one string.
    ''' The defaults give an unscaled Intel field at byte 0 with a range wide enough not to clamp.
    ''' Example: type UINT16, "4660", length 2 is 0x1234, so the text starts "12 34" followed by six
    ''' zero bytes.
    ''' </summary>
    Private Shared Function Enc(Type As Integer, Value As String, Length As Integer, Optional Order As String = "Intel", Optional Start As Integer = 0, Optional Factor As Double = 1, Optional Offset As Double = 0,
                                Optional Min As Double = -1000000000.0, Optional Max As Double = 1000000000.0, Optional Desc() As String = Nothing, Optional Formula As String = "") As String
        ' Each call gets its own new parameter state starting at ByteIdx 0 with LastByteIdx -1, so
        ' no position carries over between assertions.
        Dim Params As New ClassGARVIDEX.EncodeDecodeParametersStruct With {.ByteIdx = 0, .LastByteIdx = -1}
        Dim Bytes As Byte() = Nothing, Encoded As String = "", Len As Integer
        Dim S = EncodeByByte(New EncodeByByteValuesStruct With {.DLC = 8, .Start = Start, .Length = Length, .ByteOrder = Order, .EncodeAndDecodeType = Type, .Factor = Factor,
                             .Offset = Offset, .Min = Min, .Max = Max, .ValueDescriptions = Desc, .Formula = Formula, .SetValue = Value}, Params, Bytes, Encoded, Len, "")
        ' Error details take precedence over any encoded text; Trim removes surrounding spaces so
        ' the result compares with the literals.
        Return If(S._Error.Status, S._Error.Details, Encoded.Trim)
    End Function

    ''' <summary>
    ''' Decodes a spaced hex string and returns the decoded text; when the value carries an error
    ''' type other than 0, " !" and the error text are appended, so an expected plain value also
    ''' shows that no error was set. Min and Max come after Formula here, unlike in Enc.
    ''' </summary>
    Private Shared Function Dec(Type As Integer, Hex As String, Length As Integer, Optional Order As String = "Intel", Optional Start As Integer = 0, Optional Factor As Double = 1, Optional Offset As Double = 0,
                                Optional Desc() As String = Nothing, Optional Formula As String = "", Optional Min As Double = -1000000000.0, Optional Max As Double = 1000000000.0) As String
        Dim Bytes As Byte() = Nothing
        ' Spaces are removed so the conversion sees only digit pairs, the form used in the
        ' Conversions test.
        ConvertHexStringToBytes(Hex.Replace(" ", ""), Bytes)
        Dim Params As New ClassGARVIDEX.EncodeDecodeParametersStruct With {.ByteIdx = 0, .LastByteIdx = -1}
        Dim V As New ClassGARVIDEX.ValueStruct
        ' Initialize prepares the value before the decoder fills Actual and _Error.
        V.Initialize()
        DecodeByByte(New DecodeByByteValuesStruct With {.Start = Start, .Length = Length, .ByteOrder = Order, .EncodeAndDecodeType = Type, .Factor = Factor, .Offset = Offset, .Min = Min, .Max = Max,
                     .ValueDescriptions = Desc, .Formula = Formula, .DecodeData = Bytes, .FixDecimalPlacesScaledString = ""}, Params, V)
        Return V.Actual & If(V._Error.Type <> 0, " !" & V._Error.Text, "")
    End Function

    ''' <summary>
    ''' Bit-level counterpart of Enc on a four-byte frame (DLC 4), so results are four bytes long;
    ''' StartBit and Length count bits. Example: "120.9" with Factor 0.1 at bit 0, 16 bits Intel, is
    ''' raw 1209 = 0x04B9, written low byte first as "B9 04 00 00".
    ''' </summary>
    Private Shared Function BitEnc(Value As String, StartBit As Integer, Length As Integer, Order As String, Optional Factor As Double = 1, Optional Offset As Double = 0,
                                   Optional Min As Double = -1000000000.0, Optional Max As Double = 1000000000.0, Optional Desc() As String = Nothing, Optional Type As Integer = 0) As String
        ' The by-bit routines start with ByteIdx, StartBit and startByteCnt all at -1 rather than
        ' 0.
        Dim Params As New ClassGARVIDEX.EncodeDecodeParametersStruct With {.ByteIdx = -1, .StartBit = -1, .startByteCnt = -1, .LastByteIdx = -1}
        Dim Bytes As Byte() = Nothing, Encoded As String = "", Len As Integer
        Dim S = EncodeByBit(New EncodeByBitValuesStruct With {.DLC = 4, .StartBit = StartBit, .Length = Length, .ByteOrder = Order, .Factor = Factor, .Offset = Offset, .Min = Min, .Max = Max,
                            .ValueDescriptions = Desc, .SetValue = Value, .ValueType = Type}, Params, Bytes, Encoded, Len)
        Return If(S._Error.Status, S._Error.Details, Encoded.Trim)
    End Function

    ''' <summary>
    ''' Decodes a bit field. Multiplex -2 is this helper's default for a plain signal; any other
    ''' value is the multiplexor value that must be found in the MuxStart/MuxLength field for the
    ''' signal to be decoded.
    ''' </summary>
    Private Shared Function BitDec(Hex As String, StartBit As Integer, Length As Integer, Order As String, Optional Factor As Double = 1, Optional Offset As Double = 0,
                                   Optional Desc() As String = Nothing, Optional Type As Integer = 0, Optional Multiplex As Integer = -2, Optional MuxStart As Integer = 0, Optional MuxLength As Integer = 0) As String
        Dim Bytes As Byte() = Nothing
        ConvertHexStringToBytes(Hex.Replace(" ", ""), Bytes)
        Dim Params As New ClassGARVIDEX.EncodeDecodeParametersStruct With {.ByteIdx = -1, .StartBit = -1, .startByteCnt = -1, .LastByteIdx = -1}
        Dim V As New ClassGARVIDEX.ValueStruct
        V.Initialize()
        ' Preset so a skipped decode can be told from a decoded one: when the multiplexor does not
        ' match, Actual still reads "unchanged".
        V.Actual = "unchanged"
        ' MultiplexorIdx is -1 for a plain signal and 0 when a multiplexor is given; Min and Max
        ' are fixed wide so no decode here is clamped.
        DecodeByBit(New DecodeByBitValuesStruct With {.StartBit = StartBit, .Length = Length, .ByteOrder = Order, .Factor = Factor, .Offset = Offset, .ValueDescriptions = Desc,
                    .ValueType = Type, .Multiplex = Multiplex, .MultiplexorIdx = If(Multiplex = -2, -1, 0), .Min = -1000000000.0, .Max = 1000000000.0, .MultiplexStart = MuxStart, .MultiplexLength = MuxLength, .FixDecimalPlacesScaledString = "", .Formula = "", .DataBytes = Bytes}, Params, V)
        Return V.Actual & If(V._Error.Type <> 0, " !" & V._Error.Text, "")
    End Function
#End Region

    ' A formula with an [Xn] parameter, and a bad one.
    <Fact>
    Public Sub EvaluateEquationComputesFormulasAndReportsBadOnes()
        ' 1234 × 0.001 = 1.234; the second case substitutes [X0] = 5 and [X1] = 10 to get (5 - 10)
        ' / 2 = -2.5.
        Assert.Equal("1.234", EvaluateEquation("([X0] * 0.001)", {"1234"}))
        Assert.Equal("-2.5", EvaluateEquation("(([X0] - [X1]) / 2)", {"5", "10"}))
        ' Two operators with nothing between them yield text beginning "Error" rather than an
        ' exception; the parameters may be Nothing when the formula has no [Xn].
        Assert.StartsWith("Error", EvaluateEquation("(1 +* 2)", Nothing))
    End Sub

    ' Hex literals, BIT functions computed in VB, PI, unmatched parameters, plain text.
    <Fact>
    Public Sub EquationHexBitFunctionsAndParameterRules()
        ' Both hex spellings are accepted: 0x10 is 16 and &HF is 15, giving 31.
        Assert.Equal("31", EvaluateEquation("(0x10 + &HF)", Nothing))
        Assert.Equal("Error: Hex number with decimal point not allowed", EvaluateEquation("(0x1F.5 * 2)", Nothing))
        ' 37 is 0x25; masking with 0x0F leaves 5, plus 5 gives 10. BITLSHIFT(3,4) is 3 shifted
        ' left four places, 48.
        Assert.Equal("10", EvaluateEquation("(BITAND([X0],0x0F) + 5)", {"37"}))
        Assert.Equal("48", EvaluateEquation("BITLSHIFT(3,4)", Nothing))
        ' PI works with or without parentheses: ROUND(3.14…,0) is 3 and ROUND(6.28…,0) is 6.
        Assert.Equal("3", EvaluateEquation("(ROUND(PI,0))", Nothing))
        Assert.Equal("6", EvaluateEquation("(ROUND(PI()*2,0))", Nothing))
        ' BITAND(6,3) is 2 and MAX(1,2) is 2, so the sum is 4, and no outer parentheses are
        ' needed.
        Assert.Equal("4", EvaluateEquation("BITAND(6,3)+MAX(1,2)", Nothing))
        ' ISERROR is false for 4, so the IF picks [X0] and doubles it to 8.
        Assert.Equal("8", EvaluateEquation("(IF(ISERROR([X0]),0,[X0])*2)", {"4"}))
        ' "&HOUR" starts like a VB hex literal, but "OUR" is not hex. The call runs on a task with
        ' a 5000 ms wait so that the test fails instead of blocking if it does not return, and the
        ' text must come back unchanged.
        Dim HourCall = Task.Run(Function() EquationConvertHexNumbers("(1&HOUR(NOW()))"))
        Assert.True(HourCall.Wait(5000))
        Assert.Equal("(1&HOUR(NOW()))", HourCall.Result)
        ' A formula naming [X1] with only one parameter supplied is reported as an error.
        Assert.StartsWith("Error", EvaluateEquation("([X0] + [X1])", {"1"}))
        ' A bare "[X0]" comes back as written, not as the parameter value 7.
        Assert.Equal("[X0]", EvaluateEquation("[X0]", {"7"}))
    End Sub

    ' A value of each kind through EncodeByByte and back through DecodeByByte, and by bit.
    <Fact>
    Public Sub EncodeAndDecodeSignalValues()
        ' By byte, the Intel default puts the high byte first at Start: 4660 = 0x1234 gives "12
        ' 34". Text types store one character code per byte, so "ABC" becomes 41 42 43.
        Assert.Equal("12 34 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.UINT16, "4660", 2))
        Assert.Equal("4660", Dec(EncodeAndDecodeTypes.UINT16, "12 34", 2))
        Assert.Equal("41 42 43 00 00 00 00 00", Enc(EncodeAndDecodeTypes.ASCII, "ABC", 3))
        Assert.Equal("ABC", Dec(EncodeAndDecodeTypes.ASCII, "41 42 43", 3))
        ' 3.75 is 1.875 × 2^1 in IEEE single precision: sign 0, exponent 128 (0x80), fraction
        ' .875, giving 40 70 00 00.
        Assert.Equal("40 70 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.IEEEFloat, "3.75", 4))
        Assert.Equal("3.75", Dec(EncodeAndDecodeTypes.IEEEFloat, "40 70 00 00", 4))
        ' By bit, the round trip works the same way: raw 1209 times 0.1 gives back 120.9.
        Assert.Equal("B9 04 00 00", BitEnc("120.9", 0, 16, "Intel", 0.1))
        Assert.Equal("120.9", BitDec("B9 04", 0, 16, "Intel", 0.1))
    End Sub

    ' Motorola fields run downward from Start, Intel fields upward, by byte and by bit.
    <Fact>
    Public Sub MotorolaAndIntelByteOrder()
        ' With Motorola, Start 1 is the byte that takes the high part, and the field runs down to
        ' byte 0, so 0x1234 lands as 34 12.
        Assert.Equal("34 12 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.UINT16, "4660", 2, "Motorola", 1))
        Assert.Equal("4660", Dec(EncodeAndDecodeTypes.UINT16, "34 12", 2, "Motorola", 1))
        ' 2748 is 0xABC. Motorola at start bit 12 for 12 bits gives AB C0. Intel at start bit 4
        ' shifts the value up four bits to 0xABC0 and stores it low byte first, as C0 AB.
        Assert.Equal("AB C0 00 00", BitEnc("2748", 12, 12, "Motorola"))
        Assert.Equal("2748", BitDec("AB C0", 12, 12, "Motorola"))
        Assert.Equal("C0 AB 00 00", BitEnc("2748", 4, 12, "Intel"))
        Assert.Equal("2748", BitDec("C0 AB", 4, 12, "Intel"))
        ' The reversed-order types read fields shorter than their width as the low bytes.
        Assert.Equal("171", Dec(EncodeAndDecodeTypes.UINT32RevOrder, "AB", 1))
        Assert.Equal("4660", Dec(EncodeAndDecodeTypes.UINT32RevOrder, "12 34", 2, "Motorola", 1))
        Assert.Equal("4660", Dec(EncodeAndDecodeTypes.UINT64DRevOrder, "34 12", 2))
    End Sub

    ' Signed values by byte and by bit, and scaling with offset.
    <Fact>
    Public Sub SignedAndScaledValues()
        ' FF FE is 0xFFFE, which is -2 in 16-bit two's complement; FE alone is -2 as INT8.
        Assert.Equal("-2", Dec(EncodeAndDecodeTypes.INT16, "FF FE", 2))
        Assert.Equal("-2", Dec(EncodeAndDecodeTypes.INT8, "FE", 1))
        ' -3 in four-bit two's complement is 1101 = 0xD; at start bit 4 it fills the high nibble
        ' of byte 0, giving D0. Min -8 and Max 7 are the four-bit signed range, which contains -3.
        Assert.Equal("D0 00 00 00", BitEnc("-3", 4, 4, "Intel", Min:=-8, Max:=7))
        ' With Type Signed, FE FF read as Intel is 0xFFFE, which is -2.
        Assert.Equal("-2", BitDec("FE FF", 0, 16, "Intel", Type:=EncodeAndDecodeTypes.Signed))
        ' The raw value is (25 - (-40)) / 0.5 = 130 = 0x82; decoding 0x82 gives 130 × 0.5 - 40 =
        ' 25.
        Assert.Equal("82 00 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.UINT8, "25", 1, Factor:=0.5, Offset:=-40))
        Assert.Equal("25", Dec(EncodeAndDecodeTypes.UINT8, "82", 1, Factor:=0.5, Offset:=-40))
        ' 250 is above Max 100 and is clamped to 100 = 0x64 instead of failing.
        Assert.Equal("64 00 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.UINT8, "250", 1, Min:=0, Max:=100))
        ' Min and Max both 0 do not clamp, so 5 is written as 05. A set value with "0x" is read as
        ' hex, so 0x02 is 02.
        Assert.Equal("05 00 00 00", BitEnc("5", 0, 8, "Intel", Min:=0, Max:=0))
        Assert.Equal("02 00 00 00", BitEnc("0x02", 0, 8, "Intel", Min:=0, Max:=3))
    End Sub

    ' Value descriptions by name and index, and a value outside the list.
    <Fact>
    Public Sub ValueDescriptions()
        Dim States = {"Off", "On", "Auto"}
        ' A set value that matches a description is encoded as its index, so "On" is 1; decoding
        ' 02 gives "Auto".
        Assert.Equal("01 00 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.UINT8, "On", 1, Desc:=States))
        Assert.Equal("Auto", Dec(EncodeAndDecodeTypes.UINT8, "02", 1, Desc:=States))
        ' "Auto" is index 2; two bits at start bit 2 make 2 << 2 = 8, byte 08, and decoding
        ' reverses the shift.
        Assert.Equal("08 00 00 00", BitEnc("Auto", 2, 2, "Intel", Desc:=States))
        Assert.Equal("Auto", BitDec("08", 2, 2, "Intel", Desc:=States))
        ' 0x0C >> 2 gives 3, one past the end of the three-entry list, and this is reported in the
        ' returned error text.
        Assert.StartsWith("Error: StateIdx exceeds ArrayLength", BitDec("0C", 2, 2, "Intel", Desc:=States))
    End Sub

    ' The text types (BCD, hex, zero-ended ASCII, BCD date), formulas and the LPC checksum.
    <Fact>
    Public Sub TextTypesFormulasAndChecksum()
        ' The encode and decode of BCD are checked with different bytes: encoding "1234" in two
        ' bytes gives 01 02, and decoding 12 34 gives "1234".
        Assert.Equal("01 02 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.BCD, "1234", 2))
        Assert.Equal("1234", Dec(EncodeAndDecodeTypes.BCD, "12 34", 2))
        ' HEX takes and returns text with a "0x" prefix, one byte per digit pair.
        Assert.Equal("1A 2B 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.HEX, "0x1A2B", 2))
        Assert.Equal("0xABCD", Dec(EncodeAndDecodeTypes.HEX, "AB CD", 2))
        ' Decoding stops at the zero byte, so the 43 after it is not part of the text.
        Assert.Equal("AB", Dec(EncodeAndDecodeTypes.ASCII4ByteNULL, "41 42 00 43", 4))
        ' Each BCD byte gives two decimal digits, so four bytes give eight.
        Assert.Equal("20240517", Dec(EncodeAndDecodeTypes.BCDyyyyMMdd, "20 24 05 17", 4))
        ' With Start 2 and Length 0, the result is the bytes after the byte at index 2 (01 02 03),
        ' as hex digits without spaces.
        Assert.Equal("010203", Dec(EncodeAndDecodeTypes.DTCbyStatusMask, "59 02 FF 01 02 03", 0, Start:=2))
        ' On encode the formula is applied to the set value: 12.5 × 10 = 125 = 0x7D, written high
        ' byte first as 00 7D. On decode it is applied to the raw value: 0x04D2 = 1234, times
        ' 0.001 gives 1.234.
        Assert.Equal("00 7D 00 00 00 00 00 00", Enc(EncodeAndDecodeTypes.UINT16, "12.5", 2, Formula:="([X0] * 10)"))
        Assert.Equal("1.234", Dec(EncodeAndDecodeTypes.UINT16, "04 D2", 2, Formula:="([X0] * 0.001)"))
        ' A broken decode formula shows up as error text in the result.
        Assert.Contains("Error", Dec(EncodeAndDecodeTypes.UINT16, "04 D2", 2, Formula:="([X0] * / 2)"))
        ' Params, Bytes and Encoded are shared by the next two calls, so the checksum call works
        ' on the frame the first call built.
        Dim Params As New ClassGARVIDEX.EncodeDecodeParametersStruct With {.ByteIdx = 0, .LastByteIdx = -1}
        Dim Bytes As Byte() = Nothing, Encoded As String = "", Len As Integer
        ' 66051 is 0x010203, written into bytes 0 to 2 as 01 02 03; Max is set to 1000000, above
        ' 66051.
        EncodeByByte(New EncodeByByteValuesStruct With {.DLC = 8, .Start = 0, .Length = 3, .ByteOrder = "Intel", .EncodeAndDecodeType = EncodeAndDecodeTypes.UINT32, .Factor = 1, .Max = 1000000.0, .Formula = "", .SetValue = "66051"}, Params, Bytes, Encoded, Len, "")
        ' Start -1 and an empty set value are used for LPC; the call must report no error, and the
        ' checksum lands in the last byte.
        Assert.False(EncodeByByte(New EncodeByByteValuesStruct With {.DLC = 8, .Start = -1, .EncodeAndDecodeType = EncodeAndDecodeTypes.LPC, .Formula = "", .SetValue = ""}, Params, Bytes, Encoded, Len, "")._Error.Status)
        ' Here the checksum byte F9 equals FF minus the byte sum 1 + 2 + 3 = 6.
        Assert.Equal("01 02 03 00 00 00 00 F9", Encoded.Trim)
    End Sub

    ' A multiplexed signal is decoded only when the multiplexor holds its value.
    <Fact>
    Public Sub MultiplexedSignal()
        ' The multiplexor is the byte at bits 0 to 7. 02 equals Multiplex 2, so the byte at bits 8
        ' to 15 is decoded: 0x7F = 127. With 03 the decode is skipped and the helper's preset text
        ' remains.
        Assert.Equal("127", BitDec("02 7F", 8, 8, "Intel", Multiplex:=2, MuxStart:=0, MuxLength:=8))
        Assert.Equal("unchanged", BitDec("03 7F", 8, 8, "Intel", Multiplex:=2, MuxStart:=0, MuxLength:=8))
    End Sub

    ' Value-with-scaling fields, binary masks and several fields checked in turn.
    <Fact>
    Public Sub PatternLimitsScalingMasksAndFields()
        ' Failed and Converted are filled in by each call, as the asserts that follow read them
        ' afterwards.
        Dim Failed = "", Converted = ""
        ' VV VV takes two bytes as one value scaled by 0.1: 0x05DC = 1500, times 0.1 gives 150.0,
        ' which is inside 100.0-200.0, and the scaled text is returned in Converted.
        Assert.True(ValidateCOMMessageLimits("62 [VV VV {100.0-200.0}0.1]", "62 05 DC", Failed, Converted, False))
        Assert.Equal("150.0", Converted)
        ' Binary pattern: C1 (11000001) passes and C0 (11000000) fails, so the pattern's last 1
        ' bit is required, while bit 6, 0 in the pattern but 1 in C1, does not have to be 0.
        Assert.True(ValidateCOMMessageLimits("62 [XX {10000001}]", "62 C1", Failed, Converted, False))
        Assert.False(ValidateCOMMessageLimits("62 [XX {10000001}]", "62 C0", Failed, Converted, False))
        ' Cleared before the call whose Failed text is asserted.
        Failed = ""
        ' The first field is a list (01 or 02), and 02 passes; the second is a range 05-09, and 0A
        ' fails. With the last argument True, Failed returns both field values joined by ';'.
        Assert.False(ValidateCOMMessageLimits("62 [XX {01;02}] [XX {05-09}]", "62 02 0A", Failed, Converted, True))
        Assert.Equal("02;0A", Failed)
        ' The brackets, the limit in braces and the trailing CS are removed, leaving the byte
        ' pattern with its XX wildcard.
        Assert.Equal("62 F1 XX", ParseToBytes("[62 F1 XX{1;2}] CS"))
    End Sub

    ' Parameters then a forced write open the file with its header; a closed log
    ' without ForceOpen is not written.
    <Fact>
    Public Sub LogParametersAndForcedOpen()
        ' Deleted and recreated so the sequence numbering starts from an empty folder.
        Dim Folder = Path.Combine(Application.StartupPath, "LibraryLogs2") & Path.DirectorySeparatorChar
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        ' Every call below names the same stream by 0, 0 and T.
        Const T = ClassFileHandlerForLogs.LogFileTypes.ExtraCAN_
        Assert.True(ClassFileHandlerForLogs.SetFileParameters(0, 0, T, Folder, "Extra_", "csv"))
        Assert.True(ClassFileHandlerForLogs.InitializeFileSequenceNumber(0, 0, T))
        ' Setting the parameters alone opens no file: the write with header "H" and without
        ' ForceOpen still returns True but creates nothing, and its line "a" is dropped.
        Assert.True(ClassFileHandlerForLogs.WriteFile(0, 0, T, True, "a" & vbCrLf, "H" & vbCrLf))
        Assert.False(File.Exists(Folder & "Extra_000000001.csv"))
        ' The trailing True is ForceOpen: the file is opened, given header H, and then line b is
        ' written.
        Assert.True(ClassFileHandlerForLogs.WriteFile(0, 0, T, True, "b" & vbCrLf, "H" & vbCrLf, True))
        Assert.True(ClassFileHandlerForLogs.IncrementFileSequenceNumber(0, 0, T))
        Assert.True(ClassFileHandlerForLogs.CloseFile(0, 0, T))
        ' Only the header and b are in the file; a never reached it.
        Assert.Equal({"H", "b"}, File.ReadAllLines(Folder & "Extra_000000001.csv"))
        ' The same call with 5 as the first index is rejected.
        Assert.False(ClassFileHandlerForLogs.SetFileParameters(5, 0, T, Folder, "x", "csv"))
    End Sub

    ' Conversions between hex text, bytes, float and BCD.
    <Fact>
    Public Sub Conversions()
        Dim Bytes As Byte() = Nothing
        ' Odd-length text "0AF" is rejected; the string is converted again so the byte check uses
        ' a successful result, whatever the failed call left in Bytes.
        Assert.True(ConvertHexStringToBytes("0AFF10", Bytes))
        Assert.False(ConvertHexStringToBytes("0AF", Bytes))
        Assert.True(ConvertHexStringToBytes("0AFF10", Bytes))
        Assert.Equal(New Byte() {10, 255, 16}, Bytes)
        ' With True, the bytes come back separated by spaces.
        Assert.Equal("0A FF 10", ConvertBytestoString(Bytes, True).Trim)
        ' 0.0001 has no exact float form, and its nearest single is 0x38D1B717. C0200000 is sign
        ' 1, exponent 128, fraction .25: -1.25 × 2 = -2.5.
        Assert.Equal({"40700000", "38D1B717"}, {ConvertFloatToHex32(3.75), ConvertFloatToHex32(0.0001)})
        Assert.Equal(-2.5, ConvertHex32ToFloat("C0200000"))
        ' 0x42 becomes the character codes of its two digits, '4' (34) and '2' (32); the next call
        ' goes the other way, packing "1234" from 31 32 33 34 into 0x1234.
        Assert.Equal("34 32", ConvertHexByteToBCDChr(&H42))
        Assert.Equal(CUInt(&H1234), ConvertBCDChrToUInt32("31 32 33 34"))
        ' Single character codes: '7' (0x37) gives 7, 'C' (0x43) gives 12, and 0x63, lower-case
        ' 'c', gives 255.
        Assert.Equal({CByte(7), CByte(12), CByte(255)}, {ConvertBCDByteToHexByte(&H37), ConvertBCDByteToHexByte(&H43), ConvertBCDByteToHexByte(&H63)})
        ' 48 69 21 is "Hi!", and a 20 byte stays a space.
        Assert.Equal("Hi!", ConvertHexStringToASCII("48 69 21", False, 0))
        Assert.Equal("H I", ConvertHexStringToASCII("48 20 49", False, 0))
        ' 5000000000 does not fit an Int32 and comes back as Int32.MaxValue; the VB &H prefix is
        ' read, so &HFF is 255.
        Assert.Equal(Int32.MaxValue, Val32("5000000000"))
        Assert.Equal(255, Val32("&HFF"))
    End Sub

    ' Message pattern checks, once matching and once not.
    <Fact>
    Public Sub MessagePatternChecks()
        ' Alternatives are separated by ';' and XX matches any byte. The second pattern fits the
        ' first three bytes, and the trailing 00 needs no pattern byte. 3E against 3F fails.
        Assert.True(CheckFixedBytesForMatch("10 A2 3F 00", "11 22;10 XX 3F"))
        Assert.False(CheckFixedBytesForMatch("10 A2 3E 00", "10 XX 3F"))
        Dim Failed = "", Converted = ""
        ' The fourth byte must lie in 10-20; 15 does and 25 does not.
        Assert.True(ValidateCOMMessageLimits("62 F1 90 [XX {10-20}]", "62 F1 90 15", Failed, Converted, False))
        Assert.False(ValidateCOMMessageLimits("62 F1 90 [XX {10-20}]", "62 F1 90 25", Failed, Converted, False))
        ' The bracketed fixed bytes are compared with XX standing for any byte, so F2 against F1
        ' fails.
        Assert.True(ValidateCanMessageResponseFixBytes("[62 F1 XX]", "62 F1 33"))
        Assert.False(ValidateCanMessageResponseFixBytes("[62 F1 XX]", "62 F2 33"))
    End Sub

    ' A per-DUT log file gets its header once, numbered names, and rolls over after MaxLineCount writes.
    <Fact>
    Public Sub LogFilesHaveSequenceNumbersAndRollOver()
        ' Deleted and recreated so numbering starts at 000000001.
        Dim Folder = Path.Combine(Application.StartupPath, "LibraryLogs") & Path.DirectorySeparatorChar
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        Const T = ClassFileHandlerForLogs.LogFileTypes.CAN_
        Assert.True(ClassFileHandlerForLogs.OpenFile(0, 0, T, Folder, "DUT1_", "csv", True, True, False, "Time,Value" & vbCrLf))
        ' MaxLineCount + 1 writes: the first file takes the header and MaxLineCount lines, and the
        ' last write rolls over to a second file that gets the header again.
        For i = 1 To ClassFileHandlerForLogs.MaxLineCount + 1
            ClassFileHandlerForLogs.WriteFile(0, 0, T, True, "line" & i & vbCrLf, "Time,Value" & vbCrLf)
        Next
        Assert.True(ClassFileHandlerForLogs.CloseFile(0, 0, T))
        Dim First = File.ReadAllLines(Folder & "DUT1_000000001.csv")
        Assert.Equal({"Time,Value", "line1"}, First.Take(2).ToArray())
        Assert.Equal(ClassFileHandlerForLogs.MaxLineCount + 1, First.Length)
        ' The literal line32001 matches only while MaxLineCount is 32000.
        Assert.Equal({"Time,Value", "line32001"}, File.ReadAllLines(Folder & "DUT1_000000002.csv"))
        ' A new open scans for the first free number.
        Assert.True(ClassFileHandlerForLogs.OpenFile(0, 0, T, Folder, "DUT1_", "csv", True, True, False, ""))
        Assert.Equal(Folder & "DUT1_000000003.csv", ClassFileHandlerForLogs.GetCurrentFilePathAndFullFileName(0, 0, T))
        Assert.True(ClassFileHandlerForLogs.CloseFile(0, 0, T))
        ' A different log type opens and closes in the same folder, while type 99 is refused.
        Assert.True(ClassFileHandlerForLogs.OpenFile(0, 0, ClassFileHandlerForLogs.LogFileTypes.TesterCOM_, Folder, "COM_", "csv", True, True, False, ""))
        Assert.True(ClassFileHandlerForLogs.CloseFile(0, 0, ClassFileHandlerForLogs.LogFileTypes.TesterCOM_))
        Assert.False(ClassFileHandlerForLogs.OpenFile(0, 0, 99, Folder, "x", "csv", True, True, False, ""))
    End Sub

    ' The network status queries follow the power-up connection that the program's timer makes.
    <Fact>
    Public Sub NetworkStatusFollowsThePowerupConnection()
        With ClassGARVIDEX.Configuration
            ' Before any connection, all three queries are False.
            Assert.Equal({False, False, False}, {.CheckIfNetworkIsConnected(0), .CheckIfNetworkIsInitialized(-1), .CheckIfNetworkAttemptedPowerup(0)})
            ' The zero delay and the flag let the program's timer make the connection that the
            ' waits below look for.
            .ConnectOnPowerupTime = 0
            .ConnectOnPowerup = True
            Try
                ' First the label must read "Connected", and then network 0 must report
                ' initialized; each wait is given the limit 30.
                Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() G.lblNetworkState.Text) = "Connected", 30))
                Assert.True(ProgramFixture.WaitFor(Function() .CheckIfNetworkIsInitialized(0), 30))
                ' Index -1 reports True once network 0 is up, while index 5 reports False for all
                ' three queries.
                Assert.Equal({True, True, True}, {.CheckIfNetworkIsConnected(-1), .CheckIfNetworkIsInitialized(-1), .CheckIfNetworkAttemptedPowerup(0)})
                Assert.Equal({False, False, False}, {.CheckIfNetworkIsConnected(5), .CheckIfNetworkIsInitialized(5), .CheckIfNetworkAttemptedPowerup(5)})
            Finally
                ' Restored in Finally so a failed assertion does not leave power-up on for later
                ' tests in the collection; clearing the attempt flag makes
                ' CheckIfNetworkAttemptedPowerup(0) start False again.
                .ConnectOnPowerup = False
                .ConnectOnPowerupTime = 10
                .GARVIDEX(0, 0).PowerUpAttempedFlg = False
                P.Disconnect()
            End Try
            ' After Disconnect, index -1 no longer reports a connection.
            Assert.False(.CheckIfNetworkIsConnected(-1))
        End With
    End Sub

    ''' <summary>A table row's port settings as FindAVTCOMPortIdx gives them for a port name.</summary>
    Private Shared Function PortOf(Name As String, MsgNo As Integer) As ClassGARVIDEX.GARVIDEXParametersStruct
        ' Initialize(0) resets the row; FindAVTCOMPortIdx must find the port name or the test
        ' fails at once, and MsgNo is then stored in Msg.No.
        Dim G As New ClassGARVIDEX.GARVIDEXParametersStruct
        G.Initialize(0)
        Assert.True(G.FindAVTCOMPortIdx(Name))
        G.Msg.No = MsgNo
        Return G
    End Function

    ''' <summary>Signal tables: CAN message 0x123 on CAN0 (Speed 16 bit Intel x0.1, Mode 2 bit with descriptions), LIN message 0x21 on LIN0.</summary>
    Private Shared Sub LoadSignalTables()
        ' ReDim with first dimension 0 leaves one table set at index 0, and the DimLen fields
        ' record the row counts: two CAN signals, and one each of the CAN message, LIN signal and
        ' LIN message.
        With ClassGARVIDEX.ClassCOMHandler.DBConfiguration
            ReDim .CANSignalsArray(0, 1)
            ReDim .CANMsgSignalsArray(0, 0)
            .CANSignalsArray1DimLen = 2 : .CANMsgSignalsArray1DimLen = 1
            ' Row 0 is Speed: 16 bits at bit 0, factor 0.1, Max 6553.5 = 65535 × 0.1. Row 1 is
            ' Mode: 2 bits at bit 16 with descriptions Off/On/Auto, and Max 2 is the last index.
            ' Both point to message row 0 on CAN0 with message number 2.
            For i = 0 To 1
                .CANSignalsArray(0, i).Initialize(0)
                With .CANSignalsArray(0, i).Signals
                    .MessageName = "Body" : .Id = &H123 : .DLC = 8 : .GARVIDEX = PortOf("CAN0", 2) : .MsgSignalsArrayIdx = 0
                    .SignalName = If(i = 0, "Speed", "Mode") : .StartBit = If(i = 0, 0, 16) : .Length = If(i = 0, 16, 2) : .ByteOrder = "Intel"
                    .Factor = If(i = 0, 0.1, 1) : .Min = 0 : .Max = If(i = 0, 6553.5, 2) : .FixDecimalPlacesScaledString = "" : .Formula = ""
                    .ValueDescriptions = If(i = 0, Nothing, {"Off", "On", "Auto"}) : .Value.Actual = If(i = 0, "0", "Off")
                End With
            Next
            .CANMsgSignalsArray(0, 0).Initialize(0)
            With .CANMsgSignalsArray(0, 0).Msg
                ' GetCANIDUInt32 parses "0x123" and fills Id29bit, IdHex and IdHexPadded through
                ' its arguments.
                .MessageName = "Body" : .Xmit.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32("0x123", .Xmit.Id29bit, .Xmit.IdHex, .Xmit.IdHexPadded) : .Xmit.Time = 0.1 : .GARVIDEX = PortOf("CAN0", 2) : .Signals.SignalsArrayIdx = 0
            End With
            ReDim .LINSignalsArray(0, 0)
            ReDim .LINMsgSignalsArray(0, 0)
            .LINSignalsArray1DimLen = 1 : .LINMsgSignalsArray1DimLen = 1
            .LINSignalsArray(0, 0).Initialize(0)
            With .LINSignalsArray(0, 0).Signals
                ' The LIN row sets its ID fields by hand: 0x21, IdHex "0x21" and padded "21".
                .MessageName = "Seat" : .SignalName = "Heat" : .Id = &H21 : .DLC = 2 : .GARVIDEX = PortOf("LIN0", 1) : .MsgSignalsArrayIdx = 0
                .StartBit = 0 : .Length = 8 : .ByteOrder = "Intel" : .Factor = 1 : .Min = 0 : .Max = 3 : .FixDecimalPlacesScaledString = "" : .Formula = "" : .Value.Actual = "0"
            End With
            .LINMsgSignalsArray(0, 0).Initialize(0)
            With .LINMsgSignalsArray(0, 0).Msg
                .MessageName = "Seat" : .Xmit.Id = &H21 : .Xmit.IdHex = "0x21" : .Xmit.IdHexPadded = "21" : .Xmit.Time = 0.05 : .GARVIDEX = PortOf("LIN0", 1) : .Signals.SignalsArrayIdx = 0
            End With
        End With
    End Sub

    ' Signals found by name, set, encoded into their message and sent as periodic CAN and LIN
    ' messages; the device gets the periodic definitions, enable and disable.
    <Fact>
    Public Sub SignalTablesSetEncodeAndRunPeriodicMessages()
        ' The tables are loaded before connecting, and the periodic messages are built from them.
        LoadSignalTables()
        P.Connect()
        Try
            With ClassGARVIDEX.ClassCOMHandler.DBConfiguration
                ' Message and signal names are matched regardless of case ("body", "SPEED"), and
                ' an unknown port gives -1.
                Dim Speed = .FindCANSignalArrayIdxByPortNameMessageNameAndSignalName(0, "CAN0", "body", "SPEED")
                Dim Mode = .FindCANSignalArrayIdxByPortNameMessageNameAndSignalName(0, "CAN0", "Body", "Mode")
                Assert.Equal({0, 1, -1}, {Speed, Mode, .FindCANSignalArrayIdxByPortNameMessageNameAndSignalName(0, "CAN1", "Body", "Mode")})
                ' 120.9 becomes raw 1209 = B9 04 in bytes 0 and 1; "Auto" becomes index 2 at bit
                ' 16, so byte 2 is 02.
                .UpdateCANSignalsArrayUsingSetValue(0, Speed, "Body", "120.9")
                .UpdateCANSignalsArrayUsingSetValue(0, Mode, "Body", "Auto")
                ' The device output length before the call, passed to DeviceGot with each expected
                ' line.
                Dim M = Mark()
                ' True enables the periodic message; its encoded text holds the ID 01 23 and the
                ' data B9 04 02 followed by zeros.
                .UpdateGARVIDEXPeriodicsUsingCANMsgSignalsArrayAndCANSignalsArrayIdx(0, TestForm.PIF.GARVIDEX.GARVIDEXClass, Mode, True, False, True, ClassGARVIDEX.RcvAndXmitMsgTypes.TestThreadSignals)
                Assert.Equal("0C 00 02 01 23 B9 04 02 00 00 00 00 00", .CANMsgSignalsArray(0, 0).Msg.Xmit.DataEncoded.Trim)
                Assert.True(P.DeviceGot(M, "RX 7D 18 00 02 01 23 B9 04 02 00 00 00 00 00"))
                Assert.True(P.DeviceGot(M, "RX 75 1B 00 02 00 64"))
                Assert.True(P.DeviceGot(M, "RX 74 1A 00 02 01"))
                ' Calling again with False disables it: the device gets the same line ending in 00
                ' instead of 01, and the message row is no longer Enabled.
                .UpdateGARVIDEXPeriodicsUsingCANMsgSignalsArrayAndCANSignalsArrayIdx(0, TestForm.PIF.GARVIDEX.GARVIDEXClass, Mode, False, False, False, ClassGARVIDEX.RcvAndXmitMsgTypes.TestThreadSignals)
                Assert.True(P.DeviceGot(M, "RX 74 1A 00 02 00"))
                Assert.False(.CANMsgSignalsArray(0, 0).Msg.GARVIDEX.Enabled)
                ' A 29-bit ID with eight data bytes still fits the short form (7F), its ID intact.
                For i = 0 To 1
                    ' Both signals and the message get the 29-bit ID 0x18FEF100; GetCANIDUInt32
                    ' sets the message's 29-bit flag and hex text from the string.
                    .CANSignalsArray(0, i).Signals.Id = &H18FEF100UI : .CANSignalsArray(0, i).Signals.Id29Bit = True
                Next
                .CANMsgSignalsArray(0, 0).Msg.Xmit.Id = .GetCANIDUInt32("0x18FEF100", .CANMsgSignalsArray(0, 0).Msg.Xmit.Id29bit, .CANMsgSignalsArray(0, 0).Msg.Xmit.IdHex, .CANMsgSignalsArray(0, 0).Msg.Xmit.IdHexPadded)
                M = Mark()
                .UpdateGARVIDEXPeriodicsUsingCANMsgSignalsArrayAndCANSignalsArrayIdx(0, TestForm.PIF.GARVIDEX.GARVIDEXClass, Mode, True, False, True, ClassGARVIDEX.RcvAndXmitMsgTypes.TestThreadSignals)
                Assert.True(P.DeviceGot(M, "RX 7F 18 80 02 18 FE F1 00 B9 04 02 00 00 00 00 00"))
                .UpdateGARVIDEXPeriodicsUsingCANMsgSignalsArrayAndCANSignalsArrayIdx(0, TestForm.PIF.GARVIDEX.GARVIDEXClass, Mode, False, False, False, ClassGARVIDEX.RcvAndXmitMsgTypes.TestThreadSignals)
                ' The LIN path works like the CAN one: "3" lands in the first byte of the two-byte
                ' message, giving 03 00.
                Dim Heat = .FindLINSignalArrayIdxByPortNameMessageNameAndSignalName(0, "LIN0", "Seat", "Heat")
                .UpdateLINSignalsArrayUsingSetValue(0, Heat, "Seat", "3")
                M = Mark()
                .UpdateGARVIDEXPeriodicsUsingLINMsgSignalsArrayAndLINSignalsArrayIdx(0, TestForm.PIF.GARVIDEX.GARVIDEXClass, Heat, True, False, True, ClassGARVIDEX.RcvAndXmitMsgTypes.TestThreadSignals)
                Assert.True(P.DeviceGot(M, "RX 77 18 07 01 01 61 03 00"))
                Assert.True(P.DeviceGot(M, "RX 75 1B 07 01 00 32"))
                Assert.True(P.DeviceGot(M, "RX 74 1A 07 01 01"))
                .UpdateGARVIDEXPeriodicsUsingLINMsgSignalsArrayAndLINSignalsArrayIdx(0, TestForm.PIF.GARVIDEX.GARVIDEXClass, Heat, False, False, False, ClassGARVIDEX.RcvAndXmitMsgTypes.TestThreadSignals)
                Assert.True(P.DeviceGot(M, "RX 74 1A 07 01 00"))
                Assert.False(.LINMsgSignalsArray(0, 0).Msg.GARVIDEX.Enabled)
            End With
        Finally
            P.Disconnect()
        End Try
    End Sub

    ' A command row sets and encodes its request, the request goes out as the scripts send it,
    ' the device's reply is decoded into the command table, and RcvCOMMessage reports it.
    <Fact>
    Public Sub CommandTableEncodesRequestAndDecodesTheReply()
        With ClassGARVIDEX.ClassCOMHandler.DBConfiguration
            ' Two command rows share message row 0; ReDim replaces any tables left by earlier
            ' tests.
            ReDim .CANCommandsArray(0, 1)
            ReDim .CANMsgCommandsArray(0, 0)
            .CANCommandsArray1DimLen = 2 : .CANMsgCommandsArray1DimLen = 1
            ' The second row expects a negative reply, so the positive one does not match it.
            For i = 0 To 1
                .CANCommandsArray(0, i).Initialize(0)
                With .CANCommandsArray(0, i).Commands
                    .CommandName = If(i = 0, "F190", "Negative") : .MessageName = "ReadDID" : .GARVIDEX = PortOf("CAN0", 0)
                    .Xmit.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32("0x7E0", .Xmit.Id29Bit, .Xmit.IdHex, .Xmit.IdHexPadded)
                    ' The request is the four-byte value 0x0322F190 at byte 0, which gives 03 22
                    ' F1 90. The reply value is the two bytes from index 2, and a row whose fixed
                    ' reply bytes do not match is marked with FixedDataMismatch.
                    .Xmit.DefinedinBytes = True : .Xmit.DLC = 8 : .Xmit.Start = 0 : .Xmit.Length = 4 : .Xmit.ByteOrder = "Intel" : .Xmit.EncodeAndDecodeType = 5 : .Xmit.Factor = 1
                    .Xmit.Value.Actual = "0x0322F190"
                    .Rcv.DefinedinBytes = True : .Rcv.FixedData = If(i = 0, "03 62", "03 7F") : .Rcv.Start = 2 : .Rcv.Length = 2 : .Rcv.ByteOrder = "Intel" : .Rcv.EncodeAndDecodeType = 12
                    .Rcv.Factor = 1 : .Rcv.Min = 0 : .Rcv.Max = 65535 : .Rcv.Formula = "" : .Rcv.FixDecimalPlacesScaledString = ""
                End With
            Next
            .CANMsgCommandsArray(0, 0).Initialize(0)
            With .CANMsgCommandsArray(0, 0).Msg
                ' FixedData is empty and DataToEncodeInMsgFlg is set, so the request bytes come
                ' from the command row; the expected reply ID is 0x7E8, and ArrayIdx starts at -1.
                .MessageName = "ReadDID" : .GARVIDEX = PortOf("CAN0", 0) : .Xmit.DLC = 8 : .Xmit.FixedData = "" : .Xmit.DataToEncodeInMsgFlg = True
                .Xmit.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32("0x7E0", .Xmit.Id29bit, .Xmit.IdHex, .Xmit.IdHexPadded)
                .Rcv.Expected.Id = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32("0x7E8", .Rcv.Expected.Id29Bit, .Rcv.Expected.IdHex, .Rcv.Expected.IdHexPadded)
                .Rcv.Expected.FixedData = "" : .Rcv.Expected.Mask = "" : .Rcv.ArrayIdx = -1
            End With
            ' The message name is matched regardless of case; the update copies row 0 into message
            ' row 0 and returns that index through MsgIdx.
            Dim Row = .FindCANCommandArrayIdxByPortNameMessageNameAndCommandName(0, "CAN0", "readdid", "F190")
            Dim MsgIdx As Integer
            .UpdateCANMsgCommandsArrayUsingCANCommandsArray(0, Row, False, True, False, ClassGARVIDEX.EDL.NA, ClassGARVIDEX.BRS.NA, MsgIdx, ClassGARVIDEX.RcvAndXmitMsgTypes.TestThreadCommands)
            Assert.Equal({0, 0}, {Row, MsgIdx})
            Assert.Equal("03 22 F1 90 00 00 00 00", ConvertBytestoString(.CANMsgCommandsArray(0, 0).Msg.Xmit.DataBytes, True).Trim)
            Assert.Equal("0C 00 02 07 E0 03 22 F1 90 00 00 00 00", .CANMsgCommandsArray(0, 0).Msg.Xmit.DataEncoded.Trim)
            ' The connection is made only after the encoding checks, which need no device.
            P.Connect()
            Try
                Dim Snd As New ClassGARVIDEX.ClassCOMMessage(0) With {.Msg = ClassGARVIDEX.ClassCOMHandler.DBConfiguration.CANMsgCommandsArray(0, 0).Msg}
                With ClassGARVIDEX.Configuration.GARVIDEX(0, 0).CAN(Snd.Msg.GARVIDEX.Port.Idx)
                    ' EXP is set and ACT cleared before the message is queued, so the wait ends
                    ' only on the reply to this request.
                    .RcvMsg(Snd.Msg.Type).EXP = Snd
                    .RcvMsg(Snd.Msg.Type).ACT = Nothing
                    .XmitMsg(Snd.Msg.Type).Enqueue(Snd)
                    Assert.True(ProgramFixture.WaitFor(Function() .RcvMsg(Snd.Msg.Type).ACT IsNot Nothing))
                End With
                ' Res gets Snd's port settings before RcvCOMMessage fills it from the received
                ' reply.
                Dim Res As New ClassGARVIDEX.ClassCOMMessage(0)
                Res.Msg.GARVIDEX = Snd.Msg.GARVIDEX
                Assert.True(.RcvCOMMessage(Res, Snd))
                ' The reply bytes F1 90 at index 2 are 0xF190 = 61840, stored in row 0 with no
                ' error; row 1 expected 03 7F at the front and gets FixedDataMismatch instead.
                Assert.Equal("03 62 F1 90 AA AA AA AA", Res.Msg.Rcv.Data.Actual.Trim)
                Assert.True(Res.Msg.Rcv.Actual.IdFixedDataResponseValidFlg AndAlso Res.Msg.Rcv.Actual.IdVariableDataResponseValidFlg)
                Assert.Equal("61840", .CANCommandsArray(0, 0).Commands.Rcv.Value.Actual)
                Assert.Equal(ClassGARVIDEX.ValueStruct.ErrorTypes.None, .CANCommandsArray(0, 0).Commands.Rcv.Value._Error.Type)
                Assert.Equal(ClassGARVIDEX.ValueStruct.ErrorTypes.FixedDataMismatch, .CANCommandsArray(0, 1).Commands.Rcv.Value._Error.Type)
            Finally
                P.Disconnect()
            End Try
        End With
    End Sub

    ' CheckSetValue marks a set value outside Min..Max or outside the value
    ' descriptions; the encode still clamps, and a valid value clears the mark.
    <Fact>
    Public Sub SetValuesAreCheckedAgainstRangeAndDescriptions()
        ' LoadSignalTables resets the tables, so values and errors from earlier tests do not carry
        ' over.
        LoadSignalTables()
        With ClassGARVIDEX.ClassCOMHandler.DBConfiguration
            ' 7000 is above Speed's Max 6553.5 and is marked MinMax; "Fast" is not among Mode's
            ' descriptions and is marked invalid.
            .UpdateCANSignalsArrayUsingSetValue(0, 0, "Body", "7000")
            Assert.Equal(ClassGARVIDEX.ValueStruct.ErrorTypes.CheckSetValue_MinMax, .CANSignalsArray(0, 0).Signals.Value._Error.Type)
            .UpdateCANSignalsArrayUsingSetValue(0, 1, "Body", "Fast")
            Assert.Equal(ClassGARVIDEX.ValueStruct.ErrorTypes.CheckSetValue_InvalidValue, .CANSignalsArray(0, 1).Signals.Value._Error.Type)
            ' Text that is not a number, for a signal without descriptions, is also marked
            ' invalid.
            .UpdateCANSignalsArrayUsingCANSignalArrayIdx(0, 0, "abc", ClassGARVIDEX.EDL.NA, ClassGARVIDEX.BRS.NA)
            Assert.Equal(ClassGARVIDEX.ValueStruct.ErrorTypes.CheckSetValue_InvalidValue, .CANSignalsArray(0, 0).Signals.Value._Error.Type)
            ' The out-of-range set value is still encoded, clamped to the raw maximum 65535, which
            ' is FF FF.
            .UpdateCANSignalsArrayUsingSetValue(0, 0, "Body", "7000")
            .UpdateCANMsgSignalsArrayUsingCANSignalsArray(0, 0)
            Assert.Equal("FF FF 00 00 00 00 00 00", .CANMsgSignalsArray(0, 0).Msg.Xmit.DataEncoded.Trim)
            ' 2 lies inside 0..3 and leaves no error, while 0x04 is read as 4, above Max 3.
            .UpdateLINSignalsArrayUsingLINSignalArrayIdx(0, 0, "2")
            Assert.Equal(ClassGARVIDEX.ValueStruct.ErrorTypes.None, .LINSignalsArray(0, 0).Signals.Value._Error.Type)
            .UpdateLINSignalsArrayUsingLINSignalArrayIdx(0, 0, "0x04")
            Assert.Equal(ClassGARVIDEX.ValueStruct.ErrorTypes.CheckSetValue_MinMax, .LINSignalsArray(0, 0).Signals.Value._Error.Type)
        End With
    End Sub

    ''' <summary>
    ''' The current length of the device output, taken before a send and passed to DeviceGot with
    ''' the expected line.
    ''' </summary>
    Private Function Mark() As Integer
        Return P.DeviceOutput().Length
    End Function
End Class
