Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Imports SoldaBex.ClassFileHandlerForLogs

Partial Module TesterCommonFunctions

    ''' <summary>
    ''' Joins with commas and leaves no trailing comma. An empty array gives "" and a null array
    ''' throws.
    ''' </summary>
    Public Function GetStringFromStringArray(ByVal StringArray As String()) As String
        Dim Temp As String = ""
        For Idx As Integer = 0 To StringArray.Length - 1
            If Idx = StringArray.Length - 1 Then
                Temp += StringArray(Idx)
            Else
                Temp += StringArray(Idx) + ","
            End If
        Next
        Return Temp
    End Function


    ''' <summary>
    ''' Determines if the DecodeType can have min/max limit values
    ''' </summary>
    ''' <param name="DecodeType">DecodeType</param>
    ''' <returns>True if DecodeType can have min/max limit values else False</returns>
    ''' <remarks></remarks>
    Public Function GetLimitIsNumericByDecodeType(ByVal DecodeType As Integer) As Boolean
        ' Every DecodeType not caught by a False branch, unlisted values included, returns True.
        ' The True branches below change nothing.
        Dim ReturnValue As Boolean = True


        If DecodeType = 1 Then
            ReturnValue = False
        ElseIf DecodeType = 31 Or DecodeType = 34 Then
            ReturnValue = False
        ElseIf DecodeType = 35 Or DecodeType = 36 Or DecodeType = 37 Then
            ReturnValue = False
        ElseIf DecodeType = 38 Then
            ReturnValue = False
        ElseIf DecodeType = 39 Then
            ReturnValue = False
        ElseIf DecodeType = 45 Then
            ReturnValue = False
        ElseIf DecodeType = 46 Then
            ReturnValue = False
        ElseIf DecodeType = 2 Then
            ReturnValue = False
        ElseIf DecodeType = 5 Then 'LT-612
            ReturnValue = False
        ElseIf DecodeType = 28 Then
            ReturnValue = True
        ElseIf DecodeType = 13 Then
            ReturnValue = True
        ElseIf DecodeType = 12 Or DecodeType = 24 Then
            ReturnValue = True
        ElseIf DecodeType = 9 Or DecodeType = 21 Then
            ReturnValue = True
        ElseIf DecodeType = 10 Or DecodeType = 22 Then
            ReturnValue = True
        ElseIf DecodeType = 11 Or DecodeType = 23 Then
            ReturnValue = True
        ElseIf DecodeType = 6 Or DecodeType = 18 Then
            ReturnValue = True
        ElseIf DecodeType = 7 Or DecodeType = 19 Then
            ReturnValue = True
        ElseIf DecodeType = 8 Or DecodeType = 20 Then
            ReturnValue = True
        ElseIf DecodeType = 17 Then
            ReturnValue = True
        ElseIf DecodeType = 16 Or DecodeType = 27 Then
            ReturnValue = True
        ElseIf DecodeType = 15 Or DecodeType = 26 Then
            ReturnValue = True
        ElseIf DecodeType = 14 Or DecodeType = 25 Then
            ReturnValue = True
        End If



        Return ReturnValue

    End Function

    ''' <summary>
    ''' Check if the colorname is a known .net color
    ''' </summary>
    ''' <param name="ColorName">Color to be check</param>
    ''' <param name="_KnownColor">Returns the instance of KnownColor.Color form</param>
    ''' <param name="_KnownColorName">Returns the name of the found known color.</param>
    ''' <returns>True if ColorName is a "Known Color" name, False if not."</returns>
    ''' <remarks></remarks>
    Public Function CheckKnownColorName(ByVal ColorName As String, _
              ByRef _KnownColor As System.Drawing.Color, _
              ByRef _KnownColorName As String) As Boolean
        Dim ReturnValue As Boolean = False

        ' When no name matches, _KnownColor is Black and _KnownColorName is left as the caller
        ' passed it.
        _KnownColor = Drawing.Color.Black

        'Get all of the names of the .net Known Colors
        Dim ColorNames() As String = System.Enum.GetNames(GetType(System.Drawing.KnownColor))

        For Idx As Integer = 0 To ColorNames.Length - 1
            ' Matching ignores case and any surrounding spaces in ColorName; a null ColorName
            ' throws here.
            If ColorNames(Idx).ToUpper = ColorName.Trim.ToUpper Then
                'convert the Color name to a Color (Color.Red to System.Drawing.Color.Red)
                _KnownColor = Drawing.Color.FromName(ColorName.Trim)

                'Return the KnownColor name that matches
                _KnownColorName = ColorNames(Idx)

                ReturnValue = True
                Exit For
            End If
        Next

        Return ReturnValue

    End Function

    Public Function CheckColorByArgbOrKnownName(ByVal ColorValue As String, _
            ByRef _Color As System.Drawing.Color, _
            ByRef KnownColorName As String) As Boolean

        Dim ReturnVal As Boolean = False

        Try

            ' The "&H" prefix is removed only when something follows it, so "&H" alone falls
            ' through to the name check.
            If ColorValue.Length > 2 Then
                If ColorValue.Substring(0, 2).ToUpper = "&H" Then
                    ColorValue = ColorValue.Substring(2)
                End If
            End If

            ' Hex text is taken as the whole ARGB value, with alpha in the top byte. So "FF" gives
            ' alpha 0 and blue 255, a fully transparent colour. Values beyond Int32 are clamped by
            ' Val32 first.
            If IsNumeric("&H" & ColorValue) Then
                'Argb Number
                _Color = Drawing.Color.FromArgb(CInt(Val32("&H" & ColorValue)))
                KnownColorName = "&H" & ColorValue
                ReturnVal = True
            Else
                'Check if the numbers are known colornames (LightBlue)....
                ReturnVal = CheckKnownColorName(ColorValue, _Color, KnownColorName)
            End If

        Catch ex As Exception
            ' On an exception the colour falls back to Black, yet False is returned.
            _Color = Drawing.Color.Black
            KnownColorName = "Black"
        End Try

        Return ReturnVal

    End Function

    ''' <summary>
    ''' Checks to see if the EncodeType is numeric
    ''' </summary>
    ''' <param name="EncodeAndDecodeType">EncodeType to be checked</param>
    ''' <returns>True if EncodeType is a numeric value, False if EncodeType is character value</returns>
    ''' <remarks></remarks>
    Public Function IsDecodeTypeNumeric(ByVal EncodeAndDecodeType As Integer) As Boolean

        ' Any value not listed below, unlisted values included, is treated as numeric.
        Dim ReturnValue As Boolean = True

        If EncodeAndDecodeType = 1 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 30 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 31 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 2 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 3 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 29 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 45 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 46 Then 'LT-600
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 44 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 38 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 40 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 43 Then 'LT-506
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 34 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 32 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 41 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 42 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 39 Then
            ReturnValue = False
        ElseIf EncodeAndDecodeType = 5 Then
            ReturnValue = False
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Convert hexadecimal string to byte array
    ''' </summary>
    ''' <param name="HexString">Hexdecimal string to be converted to byte array</param>
    ''' <param name="Bytes">The converted result value</param>
    ''' <returns>True if Conversion is successful; False if unable to convert</returns>
    ''' <remarks></remarks>
    Public Function ConvertHexStringToBytes(ByVal HexString As String, ByRef Bytes As Byte()) As Boolean
        Dim ReturnValue As Boolean = False
        Dim HexStringBytesLength As Integer
        Dim ByteArrayLength As Integer

        Try
            ' ByteArrayLength ends as the upper bound, not the count: "0A1B" gives bound 1 and two
            ' bytes. An empty string gives an empty array and True.
            ReturnValue = True

            'Get the length of the hex string to be converted to byte array
            HexStringBytesLength = HexString.Length
            'divid the length of the hex string by 2
            ByteArrayLength = HexStringBytesLength \ 2

            'check if there is a remainder
            If (HexStringBytesLength Mod 2) = 0 Then
                'if there is no remainder then we do not need to add an addtional byte
                ByteArrayLength -= 1
            Else 'if there is a remainder then we can not convert the string given remaining value
                ' An odd length still allocates Length\2+1 zero bytes in Bytes, but the result is
                ' False.
                ReturnValue = False
            End If

            'assign the length of the byte array
            Bytes = New Byte(ByteArrayLength) {}

            If ReturnValue Then 'if we can convert
                'convert all two characters in a hex string to a byte
                For Idx As Integer = 0 To ByteArrayLength
                    ' A non-hex pair makes Convert.ToByte throw, and the catch returns False with
                    ' Bytes partly filled. A null HexString fails before Bytes is assigned,
                    ' leaving the caller's array as it was.
                    Bytes(Idx) = Convert.ToByte(HexString.Substring(Idx * 2, 2), 16)
                Next
            End If

        Catch ex As Exception
            'ignore errors but return false to indicate unable to convert
            ReturnValue = False
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Converts a ASCII string to a byte array
    ''' </summary>
    ''' <param name="ASCIIString">ASCII String to be converted to a byte array</param>
    ''' <returns>Nothing if ASCIIString length is zero; else byte array</returns>
    ''' <remarks></remarks>
    Public Function ConvertASCIIStringToBytes(ByVal ASCIIString As String) As Byte()
        ' Returns Nothing for an empty string; a null string throws.
        Dim DataBytes() As Byte = Nothing
        Dim Idx As Integer
        Dim ByteArrayLength As Integer

        'checks to make sure we have a valid string to convert
        If ASCIIString.Length > 0 Then
            'assign the length of the byte array
            ByteArrayLength = ASCIIString.Length - 1

            'create the byte array
            ReDim DataBytes(ByteArrayLength)

            'convert the character to a byte
            For Idx = 0 To ASCIIString.Length - 1
                ' Asc uses the system ANSI code page. A value outside 0-255 makes Convert.ToByte
                ' throw, and that exception reaches the caller.
                DataBytes(Idx) = Convert.ToByte(Asc(ASCIIString.Substring(Idx, 1)))
            Next

        End If

        'return the converted value
        Return DataBytes
    End Function

    ''' <summary>
    ''' Val32 function will limit the size of the value to Int32
    ''' </summary>
    ''' <param name="Value">Calculated value to be converted</param>
    ''' <returns>The value if there is no error; Int32.MaxValue if the value is greater; Int32.MinValue if the value is smaller</returns>
    ''' <remarks></remarks>
    Public Function Val32(ByVal Value As Object) As Double
        ' Val reads only the leading number and gives 0 when there is none; "&H" hex is accepted.
        ' The result stays Double, so fractions are kept and only the range is limited, e.g.
        ' "5000000000" gives 2147483647.
        Dim ReturnValue As Double

        'convert the value and returns a number that is converted from an methematically converted value
        ReturnValue = Val(Value)

        'check if the value is within the int32 range
        Select Case ReturnValue
            'if ReturnValue > Int32.MaxValue then we will just assign Int32.MaxValue
            Case Is > Int32.MaxValue
                ReturnValue = CDbl(Int32.MaxValue)
                'if ReturnValue < Int32.MinValue then we will just assign Int32.MinValue
            Case Is < Int32.MinValue
                ReturnValue = CDbl(Int32.MinValue)
        End Select

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Converts byte array to a String
    ''' </summary>
    ''' <param name="Data">Data to be converted</param>
    ''' <param name="AddSpaceBetweenBytes">Place a whitespace between hex value</param>
    ''' <param name="StartIdx">Starting position index of the byte array</param>
    ''' <param name="EndIdx">Ending position index of the byte array</param>
    ''' <returns>Converted byte(s) to hex string version of byte array if there is one or more byte(s); else empty string</returns>
    ''' <remarks>This funciton converts byte array to string (example: 0x34,0x8A = "348A")</remarks>
    Public Function ConvertBytestoString(ByVal Data() As Byte, ByVal AddSpaceBetweenBytes As Boolean, Optional ByVal StartIdx As Integer = 0, Optional ByVal EndIdx As Integer = -1, Optional ByVal MaxDataCount As Integer = -1) As String
        ' Returns "" for Nothing, an empty array, or a range that fails the check below. With the
        ' default MaxDataCount, an EndIdx past the last byte also gives "".
        Dim ReturnValue As String = ""
        Dim Temp As StringBuilder

        'check if we have data in the byte array
        If Not IsNothing(Data) Then

            'defualt the EndIdx (Ending Array Position) to last value in the array
            If EndIdx = -1 Then EndIdx = Data.Length - 1

            'default the MaxDataCount (MaxValue) to the length of the byte array
            If MaxDataCount = -1 Then MaxDataCount = Data.Length

            'make sure the start value is equal to or greater than zero and less than or equal to the ending and max array count
            If StartIdx >= 0 AndAlso StartIdx <= EndIdx AndAlso EndIdx < MaxDataCount Then

                'convert the byte array to a string
                If AddSpaceBetweenBytes Then
                    ' The capacity is only a starting size; the builder grows as needed.
                    Temp = New StringBuilder(3 * (EndIdx - StartIdx))

                    ' Hex gives uppercase digits without leading zeros, hence the padding to two
                    ' characters.
                    For Idx As Integer = StartIdx To EndIdx
                        'Add 0's infront of the character to make it 2 characters long
                        Temp.Append(Hex(Data(Idx)).PadLeft(2, "0"c))
                        Temp.Append(" ")
                    Next
                Else
                    Temp = New StringBuilder(2 * (EndIdx - StartIdx))

                    For Idx As Integer = StartIdx To EndIdx
                        'Add 0's infront of the character to make it 2 characters long
                        Temp.Append(Hex(Data(Idx)).PadLeft(2, "0"c))
                    Next
                End If

                ' Trim removes the space after the last byte, e.g. {&H34, &H8A} gives "34 8A".
                ReturnValue = Temp.ToString.Trim
            End If
        End If

        'return the converted string
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Strips unwanted character from a string other than character from 0x20-0x7f
    ''' </summary>
    ''' <param name="Message">Character to be strip of unwanted characters</param>
    ''' <returns>Message string without unwanted characters</returns>
    ''' <remarks></remarks>
    Public Function ParseASCII0x20To0x7F(ByVal Message As String) As String
        Dim ReturnMessage As String = ""

        '0x20 - 0x7f ASCII is the valid characters that we are allowing for testing from the tester
        For Idx As Integer = 0 To Message.Length - 1
            ' Both ends are inclusive, so DEL (7F) is kept while tab, CR and LF are dropped. Asc
            ' maps characters through the system ANSI code page.
            If Asc(Message.Substring(Idx, 1)) >= &H20I AndAlso Asc(Message.Substring(Idx, 1)) <= &H7FI Then
                ReturnMessage &= Message.Substring(Idx, 1)
            End If
        Next

        Return ReturnMessage
    End Function

    ''' <summary>
    ''' Converts specially formated binary bit string to integer value
    ''' </summary>
    ''' <param name="BINString">Binary formatted string to parsed and converted</param>
    ''' <returns>Integer Value of the respected position of the "1" in the string</returns>
    ''' <remarks>This function converts a special BINString format to Integer (Example: "00011010" = 26)</remarks>
    Public Function ConvertBINStringToInteger(ByVal BINString As String) As Integer
        Dim ReturnValue As Integer = 0
        ' Weights start at 128 and halve per character, so a short string is read from the top
        ' bit, e.g. "1" = 128 and "00011010" = 26. After eight characters the Integer weight
        ' rounds to 0, so later characters add nothing. Any character other than "1" counts as 0.
        Dim IntegerBitValue As Integer = 128

        'go through the string and calculate the return value
        For Idx As Integer = 0 To BINString.Length - 1
            'if string contains character 1 then add the respected IntegerBitValue to the ReturnValue
            If BINString.Substring(Idx, 1) = "1" Then
                ReturnValue += IntegerBitValue
            End If

            'each loop the IntegerBitValue divid itself by 2 
            IntegerBitValue /= 2
        Next

        'return the integer value of the binary formatted bit string
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Convert Hex string to Ascii string
    ''' </summary>
    ''' <param name="HexString">String to be converted to Ascii characters</param>
    ''' <param name="RemoveCRLF">Flag boolean to use or to remove CRLF characters from the string</param>
    ''' <param name="NoOfBytesFound">Variable where to store the number of ASCII characters found in the string</param>
    ''' <returns>ASCII string if ASCII characters were found in the HexString where it will have character with value 20Hex to 7FHex, else returns an empty string</returns>
    Public Function ConvertHexStringToASCII(ByVal HexString As String, ByVal RemoveCRLF As Boolean, ByRef NoOfBytesFound As Integer) As String
        ' Accepts three layouts: the text after "=" and ")" split on spaces, space- or
        ' tab-separated pairs, or one unbroken hex run. Printable bytes become characters and
        ' other tokens are written as <0x..>. Errors come back as text starting "Error: ", and an
        ' unexpected exception returns whatever was built so far.
        Dim ReturnValue As String = ""
        Dim HexData As String
        Dim InputArray As String() = Nothing
        Dim SubInputArray As String() = Nothing
        Dim NonPrintableCharFlag As Integer

        'get rid of the leading and trailing spaces from the string
        HexData = HexString.Trim

        Try
            NoOfBytesFound = 0

            ' Input holding "---", or only one or two characters, gives "" with a count of zero.
            If Not HexData.Contains("---") AndAlso HexData.Length > 2 Then

                If HexData.Contains("=") Then
                    InputArray = HexData.Split("="c)
                    ' An "=" with no ")" after it makes InputArray(1) fail; the catch then returns
                    ' "" with a count of zero.
                    InputArray = InputArray(1).Split(")"c)
                    InputArray = InputArray(1).Trim.Split(" "c)

                ElseIf HexData.Contains(vbTab) Then
                    HexData = HexData.Replace(vbTab, " ")
                    InputArray = HexData.Split(" "c)
                ElseIf HexData.Contains(" ") = False Then
                    ReturnValue = "Error: "
                    If HexData.Length > 2 AndAlso HexData.ToUpper.Substring(0, 2) = "0X" Then
                        HexData = HexData.Substring(2)
                        ' An odd digit count after the prefix gets a leading zero, e.g. "0x414"
                        ' becomes "0414", read as 04 and 14.
                        If HexData.Length > 0 AndAlso (HexData.Length / 2) <> (HexData.Length \ 2) Then
                            HexData = "0" & HexData 'Only work on even number of bytes
                        End If
                    Else
                        ' This message survives only when the length is also odd. An even-length
                        ' run without "0x" is still split into pairs, because ReturnValue is
                        ' cleared below.
                        ReturnValue &= "Hex String does not contain space delimiters. "
                    End If

                    If (HexData.Length / 2) <> HexData.Length \ 2 Then
                        If ReturnValue = "Error: " Then
                            ReturnValue &= "The length is not divisable by 2"
                        Else
                            ReturnValue &= "The length is not divisable by 2. There is not a hex (0x) designator in front"
                        End If
                        Exit Try
                    End If

                    ReturnValue = ""
                    ReDim InputArray(CInt(HexData.Length / 2) - 1)
                    Dim Tempidx As Integer = -1
                    For Idx As Integer = 0 To HexData.Length - 1 Step 2
                        Tempidx += 1
                        InputArray(Tempidx) = HexData.Substring(Idx, 2)
                    Next

                Else
                    InputArray = HexData.Split(" "c)
                End If


                ' The flag is -1 before any token, 0 after a printable one and 1 after a
                ' non-printable one. An empty token from repeated spaces is written as "<0x>" only
                ' right after a printable character and is dropped otherwise, yet it is always
                ' counted in NoOfBytesFound.
                NonPrintableCharFlag = -1
                Dim NewLineDetected As Boolean = False

                For idx As Integer = 0 To InputArray.Length - 1
                    InputArray(idx) = InputArray(idx).Trim

                    If InputArray(idx).Contains(Environment.NewLine) Then
                        NewLineDetected = True
                        ' "L" is not a hex digit, so it works as a separator between the pieces on
                        ' either side of the line break.
                        InputArray(idx) = InputArray(idx).Replace(Environment.NewLine, "L")
                        SubInputArray = InputArray(idx).Split("L"c)

                        For idx2 As Integer = 0 To SubInputArray.Length - 1
                            SubInputArray(idx2) = SubInputArray(idx2).Trim
                            ' Only output if it's part of the ASCII table (not including a Mix of ASCII characters
                            If Val("&H" & SubInputArray(idx2)) >= &H20I AndAlso Val("&H" & SubInputArray(idx2)) <= &H7FI Then
                                ReturnValue &= Chr(CByte(Val("&H" & SubInputArray(idx2))))
                                NoOfBytesFound += 1
                                NonPrintableCharFlag = 0
                            Else
                                If NonPrintableCharFlag = 0 Then
                                    ReturnValue &= "<0x" & SubInputArray(idx2) & ">"
                                ElseIf SubInputArray(idx2).Length > 0 Then
                                    ReturnValue &= "<0x" & SubInputArray(idx2) & ">"
                                End If
                                NonPrintableCharFlag = 1
                                NoOfBytesFound += 1
                            End If

                            ' Only one line break is written per token, right after its first
                            ' piece, however many line breaks the token holds.
                            If NewLineDetected AndAlso Not RemoveCRLF Then
                                NewLineDetected = False
                                ReturnValue &= vbCrLf
                            End If

                        Next


                    ElseIf Val("&H" & InputArray(idx)) >= &H20I AndAlso Val("&H" & InputArray(idx)) <= &H7FI Then
                        ReturnValue &= Chr(CByte(Val("&H" & InputArray(idx))))
                        NoOfBytesFound += 1
                        NonPrintableCharFlag = 0
                    Else
                        If NonPrintableCharFlag = 0 Then
                            ReturnValue &= "<0x" & InputArray(idx) & ">"
                        ElseIf InputArray(idx).Length > 0 Then
                            ReturnValue &= "<0x" & InputArray(idx) & ">"
                        End If
                        NoOfBytesFound += 1
                        NonPrintableCharFlag = 1
                    End If
                Next

            End If

        Catch ex As Exception
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Convert the hex string to floating point based on bytes offset and order flag
    ''' </summary>
    ''' <param name="HexString">Hex string value to be converted</param>
    ''' <param name="ByteOffset">Starting offset of the hex string value</param>
    ''' <param name="ReverseOrder">Flag to indicate to order hex values from highest to lowest</param>
    ''' <returns>Error if either hexstring is not divisible by two and/or if hexstring is less than offset plus 4 else floating point value</returns>
    ''' <remarks></remarks>
    Public Function ConvertHexStringToFloat(ByVal HexString As String, ByVal ByteOffset As Integer, ByVal ReverseOrder As Boolean) As String
        Dim ReturnValue As String = ""
        Dim Temp As String
        Dim HexData As String

        'check to see if the length is zero
        HexData = HexString.ToUpper.Trim
        ' Empty or blank input returns "". There is no Try here, so a negative ByteOffset makes
        ' Substring throw to the caller.
        If HexData.Length > 0 Then

            'find the 'D0 d1 d2 d3 d4 d5 d6 d7' or ADDRESS information and removes that
            Do Until Not HexData.Contains(UCase("d0 d1 d2 d3 d4 d5 d6 d7")) AndAlso HexData.Length > 2 AndAlso IsNumeric("&H" & HexData.Substring(0, 2).ToUpper.Replace("0X", ""))
                ' Each pass drops everything up to and including the next line feed. This repeats
                ' until the text no longer holds the "D0 D1 ... D7" header and starts with a hex
                ' pair. With no line feed left, the rest is used as it is.
                Dim FoundFlag As Boolean = False
                For Idx As Integer = 0 To HexData.Length - 1
                    If HexData.Substring(Idx, 1) = vbLf Then
                        FoundFlag = True
                        If Idx + 1 < HexData.Length Then
                            HexData = HexData.Substring(Idx + 1)
                        Else
                            HexData = ""
                        End If
                        Exit For
                    End If
                Next

                If Not FoundFlag Then 'no more 0xXX lines
                    Exit Do
                End If

            Loop

            ' Spaces are removed only after the header lines are gone, because the header match
            ' needs its spaces.
            HexData = HexData.ToUpper.Replace(" ", "")

            'Take off the 0x format
            If HexData.Length > 2 AndAlso HexData.Substring(0, 2) = "0X" Then
                'could also have 0xXXXX represent one line and
                'could have 0xXXXX for each byte
                HexData = HexData.Replace("0X", "")
                ' Every "0X" has been removed, so both one prefix per line and one per byte work;
                ' an odd digit count then gets a leading zero.
                If (HexData.Length / 2) <> HexData.Length \ 2 Then
                    HexData = "0" & HexData 'Only work on even number of bytes
                End If
            End If

            'length divisable by 2?
            If (HexData.Length / 2) <> (HexData.Length \ 2) Then
                ' Errors come back as text starting "Error: " instead of a number, so a caller
                ' that parses the result needs to check for that prefix first.
                ReturnValue = "Error: Hexstring Length not divisable by 2"

                'find the 4 values to convert
            ElseIf HexData.Length >= ByteOffset * 2 + 8 Then

                ' Needs 8 hex digits starting at ByteOffset*2; e.g. "00 3F 80 00 00" with offset 1
                ' takes "3F800000".
                If ReverseOrder = False Then
                    HexData = HexData.Substring(ByteOffset * 2, 8)
                    ' Hex(Val(...)) drops leading zeros before the text reaches
                    ' ConvertHex32ToFloat.
                    ReturnValue = ConvertHex32ToFloat(Hex(Val("&H" & HexData))).ToString
                Else
                    Temp = ""
                    ' Reverse order takes the same four pairs from last to first, so "00 00 80 3F"
                    ' at offset 0 becomes "3F800000".
                    For Idx As Integer = (ByteOffset * 2) + 8 - 2 To (ByteOffset * 2) Step -2
                        Temp &= HexData.Substring(Idx, 2)
                    Next
                    ReturnValue = ConvertHex32ToFloat(Hex(Val("&H" & Temp))).ToString
                End If

            Else
                ReturnValue = "Error: Hexstring needs 4 hex values past the Offset"
            End If
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Trims each element in place; a Nothing element throws.
    ''' </summary>
    Public Sub ArrayTrim(ByRef Temp As String())
        'stripping all leading and trailing whitespace
        For Idx As Integer = 0 To Temp.Length - 1
            Temp(Idx) = Temp(Idx).Trim
        Next
    End Sub

    ''' <summary>
    ''' Get a string value from a list of items
    ''' </summary>
    ''' <param name="ItemIdx">Array positional index of the list</param>
    ''' <param name="ItemString">List of items</param>
    ''' <param name="CurrentValue">Current value</param>
    ''' <returns>The item at the item index if it exists and is not empty; else if there's only one item in the list, that item when the current value is empty, otherwise the current value; else an empty string</returns>
    ''' <remarks></remarks>
    Public Function GetItemsFromString(ByVal ItemIdx As Integer, ByVal ItemString As String, Optional ByVal CurrentValue As String = "") As String

        ' ItemIdx must be 0 or more, since a negative index throws. Despite the comment below, an
        ' index past the end returns "" unless the list has a single item.
        Dim ReturnValue As String = ""
        Dim TempArray As String()

        'Allows to get an item from a comma delimited string.
        'If ItemIdx is larger than the string length then Nothing is returned

        'splits the comma string to its respected array NOTE: there should be no spaces between the comma and the next string (ie Hello,test)
        TempArray = ItemString.Trim.Split(","c)

        'if item index is less than the array count and the item is not empty
        If ItemIdx < TempArray.Length AndAlso TempArray(ItemIdx).Trim.Length > 0 Then
            'return item
            ReturnValue = TempArray(ItemIdx).Trim
        ElseIf TempArray.Length = 1 Then
            ' With a single item, a non-empty CurrentValue wins: ("a", 5) gives "a" and ("a", 5,
            ' "x") gives "x". An empty ItemString counts as one empty item.
            If CurrentValue = "" Then
                ReturnValue = TempArray(0).Trim
            Else
                ReturnValue = CurrentValue
            End If
        End If

        'Return the Item
        Return ReturnValue

    End Function

    ''' <summary>
    ''' searches for the searchvalue and replaces this value with the replace value in the original value
    ''' </summary>
    ''' <param name="SearchValue">value to be search</param>
    ''' <param name="ReplaceValue">new value to replace the found value</param>
    ''' <param name="OriginalValue">origianl string of values</param>
    ''' <returns>New string with values that have been searched and replaced</returns>
    ''' <remarks></remarks>
    Public Function StringSearchAndReplace(ByVal SearchValue As String, ByVal ReplaceValue As String, ByVal OriginalValue As String) As String
        Dim ReturnValue As String
        Dim SearchValueStartIdx As Integer
        Dim StartingIdx As Integer

        'set Returnvalue to the original value
        ReturnValue = OriginalValue
        'used to find the beginning location of the SearchValue which needs to be searched and replaced
        SearchValueStartIdx = -1
        'used as the starting idx to start the search
        StartingIdx = 0

        ' The search ignores case. InStr gives a 1-based position within the unsearched tail,
        ' hence the -1 offsets. For example, replacing "ab" with "X" in "xABy" gives "xXy".
        Do
            'searches for the SearchValue and starts from the idx: StartingIdx
            SearchValueStartIdx = InStr(ReturnValue.Substring(StartingIdx).ToUpper, SearchValue.ToUpper)

            'if the SearchValue is found
            If SearchValueStartIdx > 0 Then
                'Return value gets the start of the original value + the found SearchValue, replaced by the ReplaceValue and the end of the orignal value
                ReturnValue = ReturnValue.Substring(0, StartingIdx) & ReturnValue.Substring(StartingIdx, SearchValueStartIdx - 1) & ReplaceValue & ReturnValue.Substring(StartingIdx + SearchValueStartIdx + (SearchValue.Length - 1))
                ' The next search starts just past the inserted text, so a ReplaceValue that
                ' contains SearchValue is not replaced again. Once StartingIdx reaches the end,
                ' the tail is "", InStr returns 0 and the loop ends.
                StartingIdx += SearchValueStartIdx + (ReplaceValue.Length - 1)
            End If

            'loop through until the SearchValue is no longer found
        Loop While SearchValueStartIdx <> 0

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Seperates an array of strings by a semi-colon
    ''' </summary>
    ''' <param name="EnumStringArray">Array of strings</param>
    ''' <returns>sting of strings seperated by semicolons</returns>
    ''' <remarks></remarks>
    Public Function EnumGetNamesAsStringSeparatedBySemiColons(ByVal EnumStringArray As String()) As String
        ' Index 0 is skipped, so {"", "A", "B"} gives "A;B" and a one-element array gives "".
        Dim Temp As String = ""
        'look through the EnumStringArray which begins with a blank value
        For Idx As Integer = 1 To EnumStringArray.Length - 1
            'add a semi-colon after each of the values
            Temp &= EnumStringArray(Idx) & ";"
        Next

        'check if the last character is a semicolon, then rid of the last many digits
        If Temp.Length > 0 Then
            If Temp.Substring(Temp.Length - 1, 1) = ";" Then
                Temp = Temp.Remove(Temp.Length - 1, 1)
            End If
        End If

        'return the temp value with the strings seperated by semicolons
        Return Temp
    End Function

    ''' <summary>
    ''' Replaces all numbers with a pound if the SourceAddress or DestinationAddress has a number in it, only replaces the 1st # found
    ''' </summary>
    ''' <param name="Input">String to be checked for a number</param>
    ''' <returns>the string with the first number replaced with a pound</returns>
    ''' <remarks></remarks>
    Public Function Replace1stNumberWithPound(ByVal Input As String) As String
        'for DataGrid 1 we wnat to replace the first number with a pound
        'check the source address or destination address if there is a number, but only replace the first instance
        'put in the pound character so that in the event the user hits enter by accident the value is already populated
        Dim NonNumericValue As String

        'match all values up to the first number in the string E.g. J1939_Source_Address: would be "J1939_Source_Address:"
        NonNumericValue = System.Text.RegularExpressions.Regex.Match(Input, "^\D+").Value
        'we want to check if there is a number after the prefix of none numeric values
        If NonNumericValue.Length + CInt(Val32(Input.Substring(NonNumericValue.Length))) > NonNumericValue.Length Then
            'replace the following numeric value E.G. J1939_Source_Address:253 -> with J1939_Source_Address:#
            NonNumericValue = NonNumericValue & "#" & Input.Substring(NonNumericValue.Length + CInt(Val32(Input.Substring(NonNumericValue.Length))).ToString.Length)
        End If

        ' The result keeps the leading non-digits and, only when the number after them parses
        ' above zero, adds "#" plus the text after that number. The digits skipped equal the
        ' length of the parsed number as text. For example, "Addr:253x" gives "Addr:#x", while
        ' "Addr:0x" gives only "Addr:".
        Return NonNumericValue

    End Function

    ''' <summary>
    ''' Determins if the filename has any invalid file characters
    ''' </summary>
    ''' <param name="FileName">Filename to be check for any invalid character</param>
    ''' <returns>True if filename has invalid character; else reutrn False</returns>
    ''' <remarks>Function Basically checks the filename for any of these invalid characters [" , < , > , | , # , , , null , : , * , ? , \ , / , char 0 to char 31]</remarks>
    Public Function CheckForInvalidFileNameChars(ByVal FileName As String) As Boolean
        Dim ReturnVal As Boolean = False
        Dim Temp As Char() = Path.GetInvalidFileNameChars()
        Dim InvalidChars As New String(Temp)

        Try
            'Gets rid of any directory names that is specified in the file name
            FileName = Path.GetFileName(FileName)

            'makes sure that the file is not length zero
            If FileName.Length > 0 Then
                'searches through the filename and checks if there is any invalid file characters
                For Idx As Integer = 0 To FileName.Length - 1
                    If InvalidChars.IndexOf(FileName.Substring(Idx, 1)) >= 0 Then
                        'if any invalid file character present, returnval is set to true and the loop is exited
                        ReturnVal = True
                        Exit For
                    End If
                Next
            Else
                'The filename is zero characters long
                ReturnVal = True
            End If

        Catch ex As Exception
            'An exception has occured so we will return true for an invalid filename
            ReturnVal = True
        End Try

        Return ReturnVal
    End Function

    ''' <summary>
    ''' Determins if the folder path has any invalid file characters
    ''' </summary>
    ''' <param name="Folder">Path to be check for any invalid character</param>
    ''' <returns>True if path has invalid character; else reutrn False</returns>
    ''' <remarks>Function Basically checks the path for any of these invalid characters ['" , < , > , | , null , Char 0 to 31]</remarks>
    Public Function CheckForInvalidPathChars(ByVal Folder As String) As Boolean
        Dim ReturnVal As Boolean = False
        Dim Temp As Char() = Path.GetInvalidPathChars()
        Dim InvalidChars As New String(Temp)
        Dim Directory As String = ""

        ' Only the directory part is checked, not the last segment. Any exception, including one
        ' from a null Folder, gives True.
        Try
            'Gets the directory of the folder path
            Directory = Path.GetDirectoryName(Folder)

            'Checks to see if there is no directory result, then Directory is set to Folder
            If IsNothing(Directory) Then Directory = Folder

            'Makes sure that there is a file within the path 
            If Directory.Length > 0 Then
                'searches through the directory of the path and checks if there is any invalid characters
                For Idx As Integer = 0 To Directory.Length - 1
                    If InvalidChars.IndexOf(Directory.Substring(Idx, 1)) >= 0 Then
                        'if any invalid file character present, returnval is set to true and the loop is exited
                        ReturnVal = True
                        Exit For
                    End If
                Next
            Else
                'The path is zero characters long
                ReturnVal = True
            End If

        Catch ex As Exception
            'An exception has occured so we will return true for an invalid path
            ReturnVal = True
        End Try

        Return ReturnVal
    End Function

    ''' <summary>
    ''' Getting a comma delimated struing of the LogEntry
    ''' </summary>
    ''' <param name="Array">array of strings of LogEntries</param>
    ''' <returns>string of comma delemited LogEntries</returns>
    ''' <remarks></remarks>
    Public Function GetArrayStringUsingArray(ByVal Array As String()) As String
        Dim SubroutineName As String = "GetLogEntry"
        Dim StrBuilder As Text.StringBuilder = Nothing

        Try
            ' The builder starts with vbCr and then vbLf, so the result begins with CRLF. An empty
            ' or null array throws and is rethrown under the name "GetLogEntry".
            StrBuilder = New Text.StringBuilder(vbCr)
            StrBuilder.Append(vbLf)

            'The first logentry element
            StrBuilder.Append(Array(0))

            'Adds a comma before the next Array value and assigns it to the StrBuilder value
            For ArrayElementIdx As Integer = 1 To Array.Length - 1
                StrBuilder.Append(",")
                StrBuilder.Append(Array(ArrayElementIdx))
            Next

        Catch ex As Exception
            Throw New Exception("Subroutine:" & SubroutineName & " " & ExceptionToString(ex))
        End Try

        Return StrBuilder.ToString
    End Function


    ''' <summary>
    ''' Function to Encrypt/Decrypt a String.
    ''' </summary>
    ''' <param name="ss">String value to be encrypted/decrypted</param>
    ''' <returns>Encrypted/Decrypted String value; empty string - error</returns>
    ''' <remarks></remarks>
    Public Function EncryptDecryptString(ByVal ss As String) As String
        Dim Temp As String = ""
        Dim C As Integer

        Dim Bytes() As Byte = EncodeString(ss, "Windows-1252")
        For idx As Integer = 0 To ss.Length - 1
            ' XOR with FF flips every bit, e.g. 41 becomes BE, and flipping twice restores the
            ' byte, so the same call both encodes and decodes.
            C = Bytes(idx) Xor &HFFI
            Select Case C
                'Skip some characters that I do know have a symbol (Tab, vbcr, vblf, some limited double quotes and returns)
                Case &H22I, &H8DI, &H8FI, &H90I, &H93I, &H94I, &H9DI
                    ' When the flipped value is in this list the original byte is kept. Its
                    ' flipped value is still in the list on the next pass, so such a byte also
                    ' comes back unchanged.
                    C = CByte(C) Xor &HFFI
                Case Else
                    'Do Nothing
            End Select
            ' Chr maps the value through the system ANSI code page.
            Temp &= Chr(C)
        Next

        Return Temp
    End Function

    ''' <summary>
    ''' Checks to see if the input is an even numeral
    ''' </summary>
    ''' <param name="Input">Integer to be checked</param>
    ''' <returns>True if the Input is even; else return False</returns>
    ''' <remarks></remarks>
    Public Function IsEven(ByVal Input As Long) As Boolean
        'Converts a negative number to a positive number and performs a modulo 2 of the INput 
        IsEven = (System.Math.Abs(Input) Mod 2 = 0)
    End Function
    ''' <summary>
    ''' Checks to see if the Input is an even numeral
    ''' </summary>
    ''' <param name="Input">Integer to be checked</param>
    ''' <returns>True if the Input is even; False otherwise</returns>
    ''' <remarks></remarks>
    Public Function IsEven(ByVal Input As ULong) As Boolean
        IsEven = ((Input Mod 2) = 0)
    End Function

    ''' <summary>
    ''' The result fits on one line of a comma-separated log: commas become ";", CR becomes "|" and
    ''' LF is removed, so CRLF ends up as a single "|".
    ''' </summary>
    Public Function ExceptionToString(ByVal E As Exception) As String
        'Replaces the exception String with "|" to take out any commas, carraige returns, and line feeds
        Return E.ToString.Replace(",", ";").Replace(vbCr, "|").Replace(vbLf, "")
    End Function

    ''' <summary>
    ''' Finds the average of the row values in a 2D array
    ''' </summary>
    ''' <param name="data">2D array to be found of its average</param>
    ''' <param name="i">Row value to be found of its average</param>
    ''' <returns>The average</returns>
    ''' <remarks></remarks>
    Public Function Average(ByVal data(,) As Double, ByVal i As Integer) As Double

        ' i selects the row. With zero columns the sum is divided by zero and the result is NaN.
        Average = 0
        'Sums the row values 
        For j As Integer = 0 To data.GetLength(1) - 1
            Average += data(i, j)
        Next j
        'Divides the sum by the number of values in the row
        Average /= data.GetLength(1)

    End Function

    ''' <summary>
    ''' Compares two text files line by line and copies the first over the second when they differ.
    ''' The first file is deleted whenever the outcome is Success. Errors from the compare and the
    ''' copy are caught and reported in Status and _Error.
    ''' </summary>
    Public Function CompareIfFilesContentsAreTheSameAndSaveIfNot(ByVal FilenameToCheckFullPath As String, ByVal FilenameOriginalFullPath As String, Optional ByRef TestScriptsContentStatus As TestForm.PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct = Nothing) As ClassFileHandlerForLogs.FileOpenStatusStruct

        Dim ReturnVal As New ClassFileHandlerForLogs.FileOpenStatusStruct
        ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Unknown
        ReturnVal._Error = ""

        Dim ReadToCheckFileData As TextReader = Nothing
        Dim ReadToCheckFileStream As Stream = Nothing
        Dim ReadOriginalFileData As TextReader = Nothing
        Dim ReadOriginalFileStream As Stream = Nothing
        Dim ReadtoCheckIdx As Integer = -1
        Dim ReadOriginalIdx As Integer = -1
        Dim ReadtoCheckFileLine As String = ""
        Dim ReadOriginalLine As String = ""

        Try

            'Does File Exist?
            If Not (IO.File.Exists(FilenameToCheckFullPath)) Then
                ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.DoesNotExist
                ReturnVal._Error = "Error: File: " & FilenameToCheckFullPath & " Does not Exist."
            End If
            ' Both existence checks run, and when both files are missing this later status wins;
            ' the copy below then throws and leaves LockedByOtherProcess with the exception text.
            ' When only the saved copy is missing, the file to check is copied into its place.
            If Not (IO.File.Exists(FilenameOriginalFullPath)) Then
                ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.CompareFailed
                ReturnVal._Error = "Error: File: " & FilenameToCheckFullPath & " Compare Failed to File: " & FilenameOriginalFullPath & " (Does not Exist)"
            End If

            ' The test is against 0, so this branch runs only when both files exist and the
            ' Unknown status set above has the value 0.
            If ReturnVal.Status = 0 Then
                'File Exists so Set up to open
                'Open ReadtoCheck File
                ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.LockedByOtherProcess
                ReadToCheckFileStream = New FileStream(FilenameToCheckFullPath, FileMode.Open, FileAccess.Read)
                ReadToCheckFileData = New StreamReader(ReadToCheckFileStream, System.Text.Encoding.Default)

                'Open Original File
                ReadOriginalFileStream = New FileStream(FilenameOriginalFullPath, FileMode.Open, FileAccess.Read)
                ReadOriginalFileData = New StreamReader(ReadOriginalFileStream, System.Text.Encoding.Default)


                'Compare ReadtoCheck file to Original File
                ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.UnhandledErrorDuringRead
                Do
                    'Get Next Line in File
                    ReadtoCheckFileLine = Nothing
                    ReadOriginalLine = Nothing

                    ' When only one file still has lines, the other line stays Nothing, and VB
                    ' string comparison treats Nothing as equal to "", so extra empty lines at the
                    ' end of either file are not seen as a change.
                    If ReadToCheckFileData.Peek > -1 Then
                        ReadtoCheckFileLine = ReadToCheckFileData.ReadLine
                        ReadtoCheckIdx += 1
                    End If

                    If ReadOriginalFileData.Peek > -1 Then
                        ReadOriginalLine = ReadOriginalFileData.ReadLine
                        ReadOriginalIdx += 1
                    End If

                    ' Lines come from ReadLine, so CR, LF and CRLF endings compare equal. Two
                    ' empty files run the loop once with both lines Nothing and end as Success.
                    If ReadtoCheckFileLine <> ReadOriginalLine Then
                        ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.CompareFailed
                        ReturnVal._Error = "Error: File: " & FilenameToCheckFullPath & " Compare Failed to File: " & FilenameOriginalFullPath
                        Exit Try
                    End If

                Loop While ReadToCheckFileData.Peek <> -1 OrElse ReadOriginalFileData.Peek <> -1

                'No Changes found going in the ReadtoCheck file
                ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success
            End If
        Catch ex As Exception
            ReturnVal._Error = ExceptionToString(ex)
        End Try

        ' Both files are closed here, before the copy and delete below, so those calls do not meet
        ' files this method still holds open.
        If Not (IsNothing(ReadToCheckFileData)) Then ReadToCheckFileData.Close()
        If Not (IsNothing(ReadToCheckFileStream)) Then ReadToCheckFileStream.Close()
        If Not (IsNothing(ReadOriginalFileData)) Then ReadOriginalFileData.Close()
        If Not (IsNothing(ReadOriginalFileStream)) Then ReadOriginalFileStream.Close()

        Try
            'If compare failed - write over the original file
            If (ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.CompareFailed) Then
                If Not (IsNothing(TestScriptsContentStatus)) Then TestScriptsContentStatus.ChangesDetected = True

                ' If the copy throws, the status stays LockedByOtherProcess and the file to check
                ' is not deleted.
                ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.LockedByOtherProcess
                'Copy File to the Original File Location
                IO.File.Copy(FilenameToCheckFullPath, FilenameOriginalFullPath, True)
                ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success
            End If

            'Delete ReadtoCheck file
            If ReturnVal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success Then
                IO.File.Delete(FilenameToCheckFullPath)
            End If

        Catch ex As Exception
            ReturnVal._Error = "Exception: " & ExceptionToString(ex)
        End Try

        Return ReturnVal
    End Function

    ''' <summary>
    ''' Maps ASCII "0"-"9" to 0-9 and uppercase "A"-"F" to 10-15, e.g. "C" (43) gives 3 + 9 = 12.
    ''' Anything else, lowercase included, gives FF.
    ''' </summary>
    Public Function ConvertBCDByteToHexByte(ByVal BCDByte As Byte) As Byte
        Dim ReturnVal As Byte

        If BCDByte >= &H30 AndAlso BCDByte <= &H39 Then
            ReturnVal = BCDByte And &HFI
        ElseIf BCDByte >= &H41 AndAlso BCDByte <= &H46 Then
            ReturnVal = (BCDByte And &HFI) + 9
        Else
            ReturnVal = &HFF
        End If

        Return ReturnVal

    End Function

    ''' <summary>
    ''' Matches the start of rcvMessage against the parsed pattern after every X and V is removed.
    ''' What remains is used as a regular expression anchored at both ends, so regex metacharacters
    ''' in it keep their meaning.
    ''' </summary>
    Public Function ValidateCanMessageResponseFixBytes(ByVal COMRESPattern As String, ByVal rcvMessage As String) As Boolean
        Dim ConvertedPattern As String = String.Empty

        Dim ReturnVal As Boolean = False
        Dim Clippedrcvmessage As String

        'Parsers the hex bytes by removing the comment within the bytes
        ConvertedPattern = ParseToBytes(COMRESPattern).ToUpper.Trim

        'gets the same length of string as ConvetedPattern for received message and creates a new variable Clipped
        Clippedrcvmessage = rcvMessage.Substring(0, System.Math.Min(ConvertedPattern.Length, rcvMessage.Length)).ToUpper.Trim

        'the parsed clipped received messages' length is longer then the converted pattern, than it trims the rcv message
        If Clippedrcvmessage.Length > ConvertedPattern.Replace("X", "").Replace("V", "").Trim.Length Then
            ' The message is cut to the length of the pattern without X and V. For example, a
            ' parsed pattern "62F1XX" leaves "62F1", so "62F19A" is cut to "62F1" and matches.
            ReturnVal = Text.RegularExpressions.Regex.IsMatch(Clippedrcvmessage.Remove(ConvertedPattern.Replace("X", "").Replace("V", "").Trim.Length, Clippedrcvmessage.Length - ConvertedPattern.Replace("X", "").Replace("V", "").Trim.Length), "^" & ConvertedPattern.Replace("X", "").Replace("V", "").Trim & "$")
        Else
            ' Here the clipped message is no longer than the stripped pattern and must match it in
            ' full.
            ReturnVal = Text.RegularExpressions.Regex.IsMatch(Clippedrcvmessage, "^" & ConvertedPattern.Replace("X", "").Replace("V", "").Trim & "$")
        End If

        Return ReturnVal

    End Function


End Module
