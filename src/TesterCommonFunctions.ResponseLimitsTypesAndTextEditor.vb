' Checks a received serial reply against a response pattern whose bracketed fields carry limits,
' and provides the data structures, enums and text-editor helpers that go with these messages.
' ValidateCOMMessageLimits first calls ParseToBytes to reduce the pattern to a plain byte mask,
' then walks the bracketed fields one at a time. For each field it compares the matching bytes of
' the reply against that field's list of allowed values or ranges, and it reports the failing
' fields and scaled values back through ByRef strings. The TextEditorFunctionsStruct methods all
' drive the one TextEditor form instance, so property values set by one call stay in place for the
' next.
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Text
Imports System
Imports System.IO.Ports
Imports SoldaBex.TesterCommonFunctions

Partial Module TesterCommonFunctions

    ''' <summary>
    ''' Returns True when the bracketed fields pass their limits. Fields look like "[XX XX
    ''' {limits}]", or "[VV VV {limits}scale]" for a scaled value. Failing field text and scaled
    ''' values are appended, ";"-separated, to the two ByRef strings and are never cleared here, so
    ''' the caller should pass them in empty. Without ForceCheckOfAllLimitsFlg, checking stops at
    ''' the first field that fails.
    ''' </summary>
    Public Function ValidateCOMMessageLimits(ByVal COMResponsePattern As String, ByVal RcvData As String, ByRef RcvDataFailedActual As String, ByRef RcvDataConvertedLimitsActual As String, ByVal ForceCheckOfAllLimitsFlg As Boolean) As Boolean
        Dim COMResponseMask As String = String.Empty
        Dim StartPos As Integer = 0
        Dim FieldLen As Integer = 0

        Dim RcvDataField As String = String.Empty
        Dim RcvDataStr As String = String.Empty
        Dim RcvDataVal As Integer = 0
        Dim RcvDataOrig As String = String.Empty

        Dim FirstBiVal As Integer = 0
        Dim SecondBiVal As Integer = 0

        Dim MsgAllEqual As Boolean = False
        Dim MaskLen As Integer
        Dim C As String()
        Dim f1 As Double = 0.0, f2 As Double = 0.0

        Dim GetValueWithScalingFlg As Boolean = False
        Dim Scaling As String = ""
        Dim FixDecPlaces As String = ""

        ' For example, "01 02 [XX XX {0000-00FF}] CS" becomes "01 02 XX XX". The mask is used only
        ' for its length and to look for placeholders.
        COMResponseMask = ParseToBytes(COMResponsePattern).ToUpper.Trim
        ' Any reply bytes beyond the mask's length are dropped before checking.
        RcvData = RcvData.Substring(0, Math.Min(COMResponseMask.Length, RcvData.Length)).ToUpper.Trim
        ' A pattern with no XX or VV placeholder has no limits, so it passes without RcvData being
        ' examined.
        If Regex.IsMatch(COMResponseMask, "XX") = False AndAlso Regex.IsMatch(COMResponseMask, "VV") = False Then
            MsgAllEqual = True
        Else
            MsgAllEqual = False
            GetValueWithScalingFlg = False
            ' A reply shorter than the mask leaves MsgAllEqual False and records nothing.
            If RcvData.Trim.Length >= COMResponseMask.Length Then
' Each pass handles the first bracket field still left in the pattern. Fields already handled have
' had their brackets and braces removed, so the index of "[" is also the field's character offset
' in RcvData, because every byte takes three characters in both strings.
DO_AGAIN:
                ' The previous field's result is discarded here, so with the force flag set, the
                ' return value is the result of the last field checked.
                MsgAllEqual = False
                GetValueWithScalingFlg = False
                Scaling = ""
                FixDecPlaces = ""
                StartPos = COMResponsePattern.IndexOf("["c)
                If COMResponsePattern.ToUpper.Substring(StartPos + 1, 2) = "VV" Then
                    GetValueWithScalingFlg = True
                End If
                ' Counts the bytes from the characters between "[" and "{". For "[XX XX {…}", "{"
                ' is 7 characters after "[", so (7 - 1) \ 3 = 2 bytes, and the field read is 2 * 3
                ' - 1 = 5 characters, such as "AB CD".
                FieldLen = (COMResponsePattern.IndexOf("{"c) - StartPos - 1) \ 3
                RcvDataField = RcvData.Substring(StartPos, FieldLen * 3 - 1)
                RcvDataStr = Regex.Replace(RcvDataField, " ", "")
                ' RcvDataVal holds the integer value, used for the hex and binary limits. f2 holds
                ' the ConvertHex32ToFloat result, used for the eight-digit float range.
                RcvDataVal = Convert.ToInt32(RcvDataStr, 16)
                f2 = ConvertHex32ToFloat(Hex(Val("&H" & RcvDataStr)))
                StartPos = COMResponsePattern.IndexOf("{"c) + 1
                FieldLen = COMResponsePattern.IndexOf("}"c) - StartPos
                ' RcvDataOrig is the limit list between the braces, with spaces removed. Its
                ' entries are separated by ";" and any single entry that passes accepts the field.
                RcvDataOrig = Regex.Replace(COMResponsePattern.Substring(StartPos, FieldLen), " ", "")
                If GetValueWithScalingFlg = True Then
                    ' The scale factor is the text between "}" and "]". With "0.01", the decimal
                    ' point is at index 1, so FixDecPlaces becomes "#0.00" and scaled values are
                    ' rounded to two decimals.
                    Scaling = COMResponsePattern.Substring(StartPos + FieldLen + 1, COMResponsePattern.IndexOf("]"c) - (StartPos + FieldLen + 1))
                    Dim PosOfDecimalPoint As Integer = Scaling.IndexOf("."c)
                    If PosOfDecimalPoint > 0 Then
                        FixDecPlaces = "#0." & New String("0"c, Scaling.Length - PosOfDecimalPoint - 1)
                    End If
                End If
                For Each D As String In RcvDataOrig.Split(";"c)
                    ' An eight-character entry without "-" is read as a binary mask: every bit set
                    ' in the mask must also be set in the data. For example, mask "00000101"
                    ' passes 0x07 but fails 0x04.
                    If D.Length = 8 AndAlso D.Contains("-") = False Then
                        FirstBiVal = ConvertBINStringToInteger(D)
                        MaskLen = D.Length
                        If (CByte(FirstBiVal) And CByte(RcvDataVal)) = CByte(FirstBiVal) Then
                            MsgAllEqual = True
                            Exit For
                        Else
                            RcvDataFailedActual += RcvDataField & ";"
                        End If
                    Else
                        If D.Contains("-") = False Then
                            MaskLen = D.Length
                            ' Any other entry without "-" must equal the received value exactly,
                            ' read as hex.
                            If Convert.ToInt32(D, 16) = RcvDataVal Then
                                MsgAllEqual = True
                                Exit For
                            Else
                                RcvDataFailedActual += RcvDataField & ";"
                            End If
                        Else
                            ' For ranges, MaskLen is the length of the text left of the "-". It
                            ' decides between the binary, float and hex range forms.
                            MaskLen = D.Substring(0, D.IndexOf("-"c)).Length
                            Dim NewString As String = D.Replace("-", "")
                            Dim Test1 As Boolean = True
                            For j As Integer = 0 To NewString.Length - 1
                                If NewString.Substring(j, 1) <> "0" AndAlso NewString.Substring(j, 1) <> "1" Then
                                    Test1 = False
                                    Exit For
                                End If
                            Next
                            ' This is a binary pattern range. Where both sides have the same
                            ' digit, that bit must match; where they differ, the bit is free. With
                            ' "10000000-10000001", 0x80 and 0x81 pass but 0xC0 fails on bit 6.
                            If MaskLen = 8 AndAlso Test1 = True Then
                                Dim FirstDBinStr As String = D.Substring(0, D.IndexOf("-"c))
                                Dim SecondDBinStr As String = D.Substring(D.IndexOf("-"c) + 1)
                                Dim FirstB As Integer = 0
                                Dim SecondB As Integer = 0
                                Dim BitMask As Integer = 128
                                Dim BitMismatch As Boolean = False
                                For j As Integer = 0 To 7
                                    FirstB = Val32(FirstDBinStr.Substring(j, 1))
                                    SecondB = Val32(SecondDBinStr.Substring(j, 1))
                                    If FirstB = SecondB Then
                                        If ((RcvDataVal And BitMask) = BitMask AndAlso FirstB = 0) OrElse ((RcvDataVal And BitMask) <> BitMask AndAlso FirstB = 1) Then
                                            BitMismatch = True
                                            Exit For
                                        End If
                                    End If
                                    BitMask \= 2
                                Next
                                If BitMismatch = False Then
                                    MsgAllEqual = True
                                    Exit For
                                Else
                                    RcvDataFailedActual += RcvDataField & ";"
                                End If
                            Else
                                ' For a VV field, the raw value times Scaling is formatted with
                                ' FixDecPlaces and then compared. So the rounded figure is what
                                ' gets checked. For example, 0x00FA = 250 times 0.1 gives "25.0",
                                ' which passes "20-30".
                                If GetValueWithScalingFlg = True Then
                                    RcvDataConvertedLimitsActual &= (Val("&h" & RcvDataStr) * Val(Scaling)).ToString(FixDecPlaces) & ";"
                                    If Val(D.Substring(0, D.IndexOf("-"c))) <= Val((Val("&h" & RcvDataStr) * Val(Scaling)).ToString(FixDecPlaces)) Then
                                        If Val((Val("&h" & RcvDataStr) * Val(Scaling)).ToString(FixDecPlaces)) <= Val(D.Substring(D.IndexOf("-"c) + 1)) Then
                                            MsgAllEqual = True
                                            Exit For
                                        End If
                                    End If
                                    RcvDataFailedActual &= RcvDataField & ";"
                                Else
                                    ' Eight hex digits on the left side that are not all 0 and 1
                                    ' make a float range. Both limits go through
                                    ' ConvertHex32ToFloat and are compared with f2. Either outcome
                                    ' ends the loop, so later entries in the list are not tried.
                                    If MaskLen = 8 Then
                                        C = D.Split("-"c)
                                        If C.Length = 2 Then
                                            Dim FloatLowLimit As Double = ConvertHex32ToFloat(Hex(Val("&H" & C(0))))
                                            f1 = ConvertHex32ToFloat(Hex(Val("&H" & C(1))))
                                            If FloatLowLimit <= f2 AndAlso f2 <= f1 Then
                                                MsgAllEqual = True
                                                Exit For
                                            Else
                                                MsgAllEqual = False
                                                RcvDataFailedActual &= RcvDataField & ";"
                                                Exit For
                                            End If
                                        Else
                                            MsgAllEqual = False
                                            RcvDataFailedActual &= RcvDataField & ";"
                                            Exit For
                                        End If
                                    End If
                                    ' This is a hex range, inclusive at both ends.
                                    FirstBiVal = Convert.ToInt32(D.Substring(0, D.IndexOf("-"c)), 16)
                                    SecondBiVal = Convert.ToInt32(D.Substring(D.IndexOf("-"c) + 1), 16)
                                    ' A low limit above the high limit wraps through zero.
                                    ' "FFF0-0010" accepts 0xFFF5 and 0x0005 but rejects 0x0100.
                                    If FirstBiVal > SecondBiVal Then
                                        If (FirstBiVal <= RcvDataVal AndAlso RcvDataVal <= 65535) OrElse (0 <= RcvDataVal AndAlso RcvDataVal <= SecondBiVal) Then
                                            MsgAllEqual = True
                                            Exit For
                                        Else
                                            RcvDataFailedActual += RcvDataField & ";"
                                        End If
                                    Else
                                        If FirstBiVal <= RcvDataVal AndAlso RcvDataVal <= SecondBiVal Then
                                            MsgAllEqual = True
                                            Exit For
                                        Else
                                            RcvDataFailedActual += RcvDataField & ";"
                                        End If
                                    End If
                                End If
                            End If 'Bin Range
                        End If 'HexRange
                    End If 'Bin else
                Next
                ' This continues only if the field passed or the force flag is set. Otherwise the
                ' loop ends and the function returns False.
                If MsgAllEqual = False AndAlso ForceCheckOfAllLimitsFlg = False Then
                Else
                    ' Removes the braces block together with the scale text that follows it, then
                    ' the field's "[" and "]". This lines up the next field's "[" with its
                    ' position in RcvData.
                    COMResponsePattern = COMResponsePattern.Remove(COMResponsePattern.IndexOf("{"c), COMResponsePattern.IndexOf("}"c) - COMResponsePattern.IndexOf("{"c) + 1 + Scaling.Length)
                    COMResponsePattern = COMResponsePattern.Remove(COMResponsePattern.IndexOf("["c), 1)
                    COMResponsePattern = COMResponsePattern.Remove(COMResponsePattern.IndexOf("]"c), 1)
                    ' Collapses the double space left where " {…}" was removed.
                    COMResponsePattern = Regex.Replace(COMResponsePattern, "  ", " ")
                    If MsgAllEqual = False AndAlso ForceCheckOfAllLimitsFlg = False Then
                    Else
                        ' Returns to DO_AGAIN while another bracket field remains.
                        If COMResponsePattern.IndexOf("["c) < 0 Then
                        Else
                            GoTo DO_AGAIN
                        End If
                    End If
                End If
            End If
        End If

        ' Drops the trailing ";" that each append leaves behind. The Nothing check covers a caller
        ' passing uninitialised strings.
        If Not IsNothing(RcvDataConvertedLimitsActual) Then
            If RcvDataConvertedLimitsActual.Length > 0 Then
                RcvDataConvertedLimitsActual = RcvDataConvertedLimitsActual.Substring(0, RcvDataConvertedLimitsActual.Length - 1)
            End If
        End If
        If Not IsNothing(RcvDataFailedActual) Then
            If RcvDataFailedActual.Length > 0 Then
                RcvDataFailedActual = RcvDataFailedActual.Substring(0, RcvDataFailedActual.Length - 1)
            End If
        End If
        Return MsgAllEqual
    End Function

    ''' <summary>
    ''' Turns a response pattern into its plain byte layout by dropping the checksum marker, the
    ''' brackets, the brace limits and the VV scale text. ValidateCOMMessageLimits relies on the
    ''' result having one three-character cell per byte.
    ''' </summary>
    Public Function ParseToBytes(ByVal COMResponsePattern As String) As String
        COMResponsePattern = COMResponsePattern.ToUpper
        'Replace VV's In COMResponsePattern So Later Regex Reductions bet. [] Do Not Effect The VV (Value) in legend
        Do
            ' For a VV field, everything from the placeholders up to "]" is replaced in one step,
            ' so the scale text after "}" goes too. Removing only "{…}" below would leave that
            ' text in the mask. The temporary WW stops the loop from matching the same field
            ' again.
            If Regex.IsMatch(COMResponsePattern, "VV VV VV VV") = True Then
                Dim V4Start As Integer = Regex.Match(COMResponsePattern, "VV VV VV VV").Index
                COMResponsePattern = COMResponsePattern.Replace(COMResponsePattern.Substring(V4Start, COMResponsePattern.IndexOf("]"c, V4Start) - V4Start), "WW WW WW WW")
            ElseIf Regex.IsMatch(COMResponsePattern, "VV VV") = True Then
                Dim VStart As Integer = Regex.Match(COMResponsePattern, "VV VV").Index
                COMResponsePattern = COMResponsePattern.Replace(COMResponsePattern.Substring(VStart, COMResponsePattern.IndexOf("]"c, VStart) - VStart), "WW WW")
            ElseIf Regex.IsMatch(COMResponsePattern, "VV") = True Then
                COMResponsePattern = COMResponsePattern.Replace(COMResponsePattern.Substring(COMResponsePattern.IndexOf("V"c), COMResponsePattern.IndexOf("]"c, COMResponsePattern.IndexOf("V"c)) - COMResponsePattern.IndexOf("V"c)), "WW")
            Else
                Exit Do
            End If
        Loop
        ' Restores the placeholders once every VV field has been reduced.
        COMResponsePattern = COMResponsePattern.Replace("WW", "VV")

        COMResponsePattern = Regex.Replace(COMResponsePattern, " CS| cs", "")
        COMResponsePattern = Regex.Replace(COMResponsePattern, "\[|\]", "")
        ' The lazy match removes each braces block on its own, not everything from the first "{"
        ' to the last "}".
        COMResponsePattern = Regex.Replace(COMResponsePattern, "\{.*?\}", "")
        ' A single pass shortens each pair of spaces to one, closing the gaps left by the
        ' removals.
        COMResponsePattern = Regex.Replace(COMResponsePattern, "  ", " ")
        Return COMResponsePattern
    End Function

    ''' <summary>
    ''' Carries per-value scaling, limits, descriptions and formatting settings; DUTIdx and
    ''' DefinedinBytes are read as they stand.
    ''' </summary>
    Public Structure CheckSetValuesStruct
        Public DUTIdx As Integer
        Public DefinedinBytes As Boolean
        Public Factor As Double
        Public Offset As Double
        Public Min As Double
        Public Max As Double
        Public EncodeDecodeType As Integer
        Public ValueDescriptions() As String
        Public Formula As String
        Public Invert As Boolean
        Public FixDecimalPlacesScaledString As String
    End Structure


    ''' <summary>
    ''' Values run from Unknown = 0 to Color = 3.
    ''' </summary>
    Public Enum MsgInputTypes
        Unknown
        Text
        ComboDropDown
        Color
    End Enum


    ''' <summary>
    ''' Describes a value located by start bit and length, along with its multiplexing, scaling and
    ''' limits, and the raw bytes it came from.
    ''' </summary>
    Public Structure DecodeByBitValuesStruct
        Public StartBit As Integer
        Public ValueType As Integer
        Public Multiplex As Integer
        Public MultiplexorIdx As Integer
        Public MultiplexStart As Integer
        Public MultiplexLength As Integer
        Public Length As Integer
        Public ByteOrder As String
        Public Factor As Double
        Public Offset As Double
        Public Min As Double
        Public Max As Double
        Public ValueDescriptions() As String
        Public FixDecimalPlacesScaledString As String
        Public Formula As String
        Public Invert As Boolean
        Public DataBytes() As Byte
        Public ArrayValues() As String
    End Structure


    Enum EncodeDecodeByTypes
        None
        [_Byte]
        [_Bit]
    End Enum

    ''' <summary>
    ''' The only named values are negative; any other Multiplex number is not given a name here.
    ''' </summary>
    Public Enum MultiplexValues
        None = -2
        Multiplexor = -1
    End Enum


    ''' <summary>
    ''' Values run from Unsigned = 0 to ASCII = 5.
    ''' </summary>
    Enum SignalsValueTypes
        Unsigned
        Signed
        IEEEFloat           'IEEE Float
        IEEEDouble          'IEEE Double
        Hex
        ASCII
    End Enum

    ''' <summary>
    ''' Byte-based counterpart of DecodeByBitValuesStruct. It also holds the port name, the decoded
    ''' bytes and the encoded text.
    ''' </summary>
    Public Structure DecodeByByteValuesStruct
        Public RcvFixedDataValid As Boolean
        Public DUTIdx As Integer
        Public Start As Integer
        Public Length As Integer
        Public ByteOrder As String
        Public EncodeAndDecodeType As Integer
        Public Factor As Double
        Public Offset As Double
        Public Min As Double
        Public Max As Double
        Public ValueDescriptions() As String
        Public Formula As String
        Public Invert As Boolean
        Public FixDecimalPlacesScaledString As String
        Public PortName As String
        Public DecodeData() As Byte
        Public DataEncoded As String
        Public ArrayValues() As String
    End Structure

    ''' <summary>
    ''' Input for encoding a value into a frame of DLC bytes at a given start bit.
    ''' </summary>
    Public Structure EncodeByBitValuesStruct
        Public DLC As Integer
        Public StartBit As Integer
        Public Length As Integer
        Public ByteOrder As String
        Public Factor As Double
        Public Offset As Double
        Public Min As Double
        Public Max As Double
        Public ValueDescriptions() As String
        Public Invert As Boolean
        Public SetValue As String
        Public ValueType As Integer
    End Structure

    ''' <summary>
    ''' Byte-based encoding input, with an Initial text alongside SetValue.
    ''' </summary>
    Public Structure EncodeByByteValuesStruct
        Public DUTIdx As Integer
        Public DLC As Integer
        Public Start As Integer
        Public Length As Integer
        Public ByteOrder As String
        Public EncodeAndDecodeType As Integer
        Public Factor As Double
        Public Offset As Double
        Public Min As Double
        Public Max As Double
        Public Initial As String
        Public ValueDescriptions() As String
        Public Formula As String
        Public Invert As Boolean
        Public SetValue As String
    End Structure


    ''' <summary>
    ''' Members without an explicit value count up from None = 0.
    ''' </summary>
    Enum EncodeAndDecodeTypes
        None
        ASCII
        BCD
        BCDStraight
        BCDyyyyMMdd
        HEX
        UINT64
        UINT64D
        UINT64H
        UINT32
        UINT32D
        UINT32H
        UINT16
        UINT8
        INT64
        INT32
        INT16
        INT8
        UINT64RevOrder
        UINT64DRevOrder
        UINT64HRevOrder
        UINT32RevOrder
        UINT32DRevOrder
        UINT32HRevOrder
        UINT16RevOrder
        INT64RevOrder
        INT32RevOrder
        INT16RevOrder
        IEEEFloat
        ETBCAnalogData
        ASCII1ByteNULL
        ASCII4ByteNULL
        ETBCProfileNameDialogBox
        ETBCProfileStep
        ETBCProfileNameASCII4ByteNULL
        ETBCProfileDay
        ETBCProfileMonth
        ETBCProfileYear
        ETBCProfileAuthor
        ETBCProfileNotes
        ETBCProfileFileNameList_Get
        ETBCProfileNameListDropDown
        ETBCProfileNameListDropDownSelect
        ETBCProfileFormat
        ETBCMultiSelect
        ETBCCALDate
        ETBCFWVer
        ETBCValueDescriptionsStartAtMin
        LIN_INC
        LIN_INC_ASCII
        DTCbyStatusMask
        DTCbyStatusMaskFord
        LPC
        TalvedexDTCRead
        TalvedexDTCClear
        TalvedexDTCBlackBoxClear
        TalvedexDTCBlackBoxRead
        TalvedexEA4DTCRead
        BarcodeSerialNoNumeric
        Random
        GMKey
        GMKPGetNewKey
        GMKPGetNewKeyECU_ID
        GMKPGetNewKeyMASTER_ECU_KEY_M1
        GMKPGetNewKeyMASTER_ECU_KEY_M2
        GMKPGetNewKeyMASTER_ECU_KEY_M3
        GMKPGetNewKeyUNLOCK_ECU_KEY_M1
        GMKPGetNewKeyUNLOCK_ECU_KEY_M2
        GMKPGetNewKeyUNLOCK_ECU_KEY_M3
        UpdateKeyResultsInitialize
        UpdateKeyResultsWrite
        UpdateKeyResultsECU_ID
        UpdateKeyResultsSerialNumber
        UpdateKeyResultsMASTER_ECU_KEY_M4
        UpdateKeyResultsMASTER_ECU_KEY_M5
        UpdateKeyResultsUNLOCK_ECU_KEY_M4
        UpdateKeyResultsUNLOCK_ECU_KEY_M5
        GMKPVerifySerialNumber
        GetNewKeyBySerialNumber
        GetNewKeyBySerialNumberECU_ID
        GetNewKeyBySerialNumberMASTER_ECU_KEY_M1
        GetNewKeyBySerialNumberMASTER_ECU_KEY_M2
        GetNewKeyBySerialNumberMASTER_ECU_KEY_M3
        GetNewKeyBySerialNumberUNLOCK_ECU_KEY_M1
        GetNewKeyBySerialNumberUNLOCK_ECU_KEY_M2
        GetNewKeyBySerialNumberUNLOCK_ECU_KEY_M3
        GMKPGetKey
        GMKPGetKeyECU_ID
        GMKPGetKeyMASTER_ECU_KEY_M1
        GMKPGetKeyMASTER_ECU_KEY_M2
        GMKPGetKeyMASTER_ECU_KEY_M3
        GMKPGetKeyUNLOCK_ECU_KEY_M1
        GMKPGetKeyUNLOCK_ECU_KEY_M2
        GMKPGetKeyUNLOCK_ECU_KEY_M3
        GetLannoliaJTAGLockCode
        Unsigned
        Signed
        IEEEDouble
        UnsignedPackedIntNotInvInProLast
        UnsignedPackedIntNotInvInProFirst
        UnsignedPackedIntNotInvExport
        UnsignedPackedIntInvExport
        UnsignedPackedIntInvImport
        UnsignedIntExportInvert
        UnsignedIntExportNotInvert
        UnsignedIntImportInvert
        SignedPackedIntMSBFirst
        SignedPackedIntMSBLast
        SignedPackedIntLSBFirst
        SignedPackedIntLSBLast
        UnsignedIntOfst100MSBValueOfst311LSBToLate
        UnsignedIntOfst100MSBValueOfst311LSBToMarly
        UnsignedIntOfst100MSBValueOfst311LSBReverseToLate
        UnsignedIntOfst100MSBValueOfst311LSBReverseToMarly
        UnsignedIntOfst100LSBValueOfst311MSBToLate
        UnsignedIntOfst100LSBValueOfst311MSBToMarly
        UnsignedIntOfst100LSBValueOfst311MSBReverseToLate
        TTdTyre_mbar
        TTdTyre_psi
        TTdTyre_kpa
        VIN
        ''' <summary>
        ''' These three names reuse existing values: ASCII_Chars equals ASCII (1), BCD_Chars equals
        ''' BCD (2), and Formula equals HEX (5). A value of 5 therefore cannot tell Formula apart
        ''' from HEX in a comparison or in ToString.
        ''' </summary>
        ASCII_Chars = ASCII
        BCD_Chars = BCD
        Formula = HEX
    End Enum

    Structure Defaults
        ''' <summary>
        ''' This is the largest UInteger, with all 32 bits set.
        ''' </summary>
        Const IdInvalid As UInteger = 4294967295UI
    End Structure

    ''' <summary>
    ''' Every method here works on the shared TextEditor form instance. Properties set by one call,
    ''' such as HexValuesOnly, MaxLength or the hide flags, stay set for the next call unless that
    ''' call sets them again.
    ''' </summary>
    Public Structure TextEditorFunctionsStruct
        Public Sub DisplayInTextEditor(ByVal DisplayText As String, ByVal TitleText As String)
            ' Show is non-modal, so this returns at once and leaves the window open on top of
            ' others.
            TextEditor.tbTextEditor.ScrollBars = RichTextBoxScrollBars.ForcedBoth
            TextEditor.CancelButton = TextEditor.Cancel_Button
            If TitleText.Length = 0 Then
                TextEditor.Text = "Display"
            Else
                TextEditor.Text = "Display: " & TitleText
            End If
            TextEditor.tbTextEditor.Text = DisplayText
            TextEditor.TopMost = True
            TextEditor.Show()
        End Sub

        ''' <summary>
        ''' A Color left at Nothing is Color.Empty, which IsEmpty detects, so the optional colours
        ''' apply only when the caller gives them. The second range is skipped when SecondPos is 0,
        ''' so it cannot start at the first character.
        ''' </summary>
        Public Sub SetTextColorInTextEditor(ByVal FirstPos As Integer, ByVal FirstNoOfChars As Integer, ByVal FirstTextColor As Color,
                            Optional ByVal FirstSelectionBackColor As Color = Nothing, Optional ByVal BackColor As Color = Nothing,
                            Optional ByVal SecondPos As Integer = 0, Optional ByVal SecondNoOfChars As Integer = 0, Optional ByVal SecondTextColor As Color = Nothing,
                            Optional ByVal SecondSelectionBackColor As Color = Nothing)
            TextEditor.tbTextEditor.Select(FirstPos, FirstNoOfChars)
            TextEditor.tbTextEditor.SelectionColor = FirstTextColor
            If Not FirstSelectionBackColor.IsEmpty Then _
                                TextEditor.tbTextEditor.SelectionBackColor = FirstSelectionBackColor

            If SecondPos > 0 AndAlso SecondNoOfChars > 0 AndAlso Not SecondTextColor.IsEmpty Then
                TextEditor.tbTextEditor.Select(SecondPos, SecondNoOfChars)
                TextEditor.tbTextEditor.SelectionColor = SecondTextColor
                If Not SecondSelectionBackColor.IsEmpty Then _
                                    TextEditor.tbTextEditor.SelectionBackColor = SecondSelectionBackColor
            End If

            If Not BackColor.IsEmpty Then _
                                TextEditor.tbTextEditor.BackColor = BackColor
        End Sub

        ''' <summary>
        ''' Works out where a value sits in a hex dump that uses three characters per byte, "XX ". A
        ''' ByteIdx of -1 leaves every output at zero.
        ''' </summary>
        Public Sub GetNoOfCharsHorzPosAndNoOfNewLines(ByVal PreMsg As String, ByVal Length As Integer, ByVal ByteOrder As String, ByVal ByteIdx As Integer, ByVal BitIdx As Integer,
                ByVal DefinedinBytes As Boolean, ByRef NoOfChars As Integer, ByRef HorzPos As Integer, ByRef NoOfNewLines As Integer, ByRef StartPos As Integer, ByRef StartNoOfChars As Integer)
            NoOfChars = 0
            HorzPos = 0
            NoOfNewLines = 0
            StartPos = 0
            StartNoOfChars = 0
            If ByteIdx = -1 Then
            Else
                Dim pos1 As Integer = 0
                ' InStr is 1-based and returns 0 when nothing more is found. The loop counts each
                ' Environment.NewLine in PreMsg.
                Do
                    pos1 = InStr(pos1 + 1, PreMsg, Environment.NewLine)
                    If pos1 > 0 Then NoOfNewLines += 1
                    If pos1 = 0 Then Exit Do
                Loop
                If DefinedinBytes = True Then
                    ' A byte-defined value spans Length * 3 - 1 characters, so 2 bytes gives 5, as
                    ' in "AB CD".
                    NoOfChars = (Length * 3) - 1
                Else
                    ' For bit lengths, whole multiples of 8 give two hex digits per byte;
                    ' otherwise the count is Length \ 8 + 1. A half is then added for the
                    ' separating spaces. For example, 16 bits gives 4 + 2 = 6, and 4 bits gives 1
                    ' + 0 = 1.
                    If (Length \ 8) > 0 AndAlso Length \ 8 = (Length / 8) Then
                        NoOfChars = (Length \ 8) * 2
                    Else
                        NoOfChars = (Length \ 8) + 1
                    End If
                    NoOfChars += NoOfChars \ 2
                End If
                StartNoOfChars = 3
                If ByteOrder = "Motorola" Then
                    ' Motorola fields are placed so they end at the cell of ByteIdx, counting
                    ' NoOfChars back from (ByteIdx + 1) * 3. Other byte orders start at that cell;
                    ' ByteIdx 2 gives HorzPos 6.
                    HorzPos = (ByteIdx + 1) * 3 - NoOfChars
                    StartPos = (ByteIdx + 1) * 3 - 3
                    ' Bits 0 to 3 fall in the second hex digit of the byte, so the start moves one
                    ' character right.
                    If DefinedinBytes = False AndAlso BitIdx >= 0 AndAlso BitIdx <= 3 Then StartPos += 1
                Else
                    HorzPos = (ByteIdx + 1) * 3 - 3
                    StartPos = (ByteIdx + 1) * 3 - 3
                    If DefinedinBytes = False AndAlso BitIdx >= 0 AndAlso BitIdx <= 3 Then StartPos += 1
                End If
                ' A bit-addressed value marks only one hex digit.
                If BitIdx >= 0 Then
                    StartNoOfChars = 1
                    NoOfChars -= 1
                End If
            End If
        End Sub


        ''' <summary>
        ''' Uses the modal ShowDialog. Stored text uses "|" as its line break, so pipes become CRLF
        ''' for editing and are turned back on return.
        ''' </summary>
        Public Function EditInTextEditor(ByVal EditText As String, ByVal TitleText As String, ByVal TextReadOnly As Boolean,
                                ByVal Optional MaxLength As Integer = 0, ByVal Optional UsePipe As Boolean = True, ByVal Optional HexValuesOnly As Boolean = False) As String
            Dim NewText As String = EditText
            TextEditor.HexValuesOnly = HexValuesOnly
            TextEditor.MaxLength = MaxLength
            TextEditor.tbTextEditor.ScrollBars = RichTextBoxScrollBars.ForcedBoth

            If TitleText.Length = 0 Then
                If TextReadOnly = True Then
                    TextEditor.Text = "View"
                Else
                    TextEditor.Text = "Edit"
                End If
            Else
                If TextReadOnly = True Then
                    TextEditor.Text = "View - " & TitleText
                Else
                    TextEditor.Text = "Edit - " & TitleText
                End If
            End If
            TextEditor.tbTextEditor.Text = EditText.Replace("|", vbCrLf)
            Dim DR1 As DialogResult = TextEditor.ShowDialog()
            ' When the editor is read-only or not confirmed with OK, the text is returned unchanged.
            If TextReadOnly = False AndAlso DR1 = System.Windows.Forms.DialogResult.OK Then
                If UsePipe = True Then
                    ' CRLF is converted first so each break becomes a single separator. Any lone
                    ' CR is then dropped and any lone LF converted, so mixed line endings still
                    ' give one separator per break.
                    NewText = TextEditor.tbTextEditor.Text.Replace(vbCrLf, "|")
                    NewText = NewText.Replace(vbCr, "").Replace(vbLf, "|")
                Else
                    NewText = TextEditor.tbTextEditor.Text.Replace(vbCrLf, " ")
                    NewText = NewText.Replace(vbCr, "").Replace(vbLf, " ")
                End If
            End If
            Return NewText
        End Function

        ''' <summary>
        ''' File is assigned to the Rtf property, so it must hold RTF markup, not a path.
        ''' HexValuesOnly and MaxLength are reset so settings left by an earlier EditInTextEditor
        ''' call do not carry over. The three hide and settings flags are set True, and no method
        ''' here sets them back.
        ''' </summary>
        Public Sub DisplayInRichTextEditor(ByVal File As String, ByVal TitleText As String, ByVal TextReadOnly As Boolean, ByVal TextEditorHeight As Integer, ByVal TextEditorWidth As Integer, ByVal Optional TextEditorTop As Integer = 0, ByVal Optional TextEditorLeft As Integer = 0)
            TextEditor.HexValuesOnly = False
            TextEditor.MaxLength = 0
            TextEditor.DoNotUseMySettings = True
            TextEditor.HideFontButton = True
            TextEditor.HideCancelButton = True
            TextEditor.TextEditorHeight = TextEditorHeight
            TextEditor.TextEditorWidth = TextEditorWidth
            TextEditor.TextEditorTop = TextEditorTop
            TextEditor.TextEditorLeft = TextEditorLeft
            TextEditor.tbTextEditor.Rtf = File
            TextEditor.tbTextEditor.ScrollBars = RichTextBoxScrollBars.ForcedBoth
            TextEditor.Text = TitleText
            TextEditor.ShowDialog()
        End Sub

    End Structure

    ''' <summary>
    ''' In a Structure, members declared with Dim are Public.
    ''' </summary>
    Public Structure BitWiseStruct
        Dim ContentLeftOfOp As String
        Dim Op As String
        Dim LeftEquation As String
        Dim LeftValue As String
        Dim RightEquation As String
        Dim RightValue As String
    End Structure

    ''' <summary>
    ''' Groups the error state of an encoding step.
    ''' </summary>
    Public Structure EncodeByStatus
        Public _Error As ErrorStruct

        Public Sub Initialize(ByVal InitErrorDetails As String)
            _Error.Initialize(InitErrorDetails)
        End Sub

        Public Structure ErrorStruct
            Public Status As Boolean
            Public _Set As Boolean
            Public Details As String

            ''' <summary>
            ''' Resets the state to Status True and _Set False, with Details set to the given text.
            ''' </summary>
            Public Sub Initialize(ByVal InitErrorDetails As String)
                Status = True
                _Set = False
                Details = InitErrorDetails
            End Sub
        End Structure
    End Structure

End Module
