Imports FarPoint.Win.Spread
Imports System.IO
Imports System.Reflection.Emit
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports System.Math
Imports System.Text

Partial Module TesterCommonFunctions

    Public eq As FpSpread
    Private eqSyncRoot As New Object

    Public TextEditorFunctions As TextEditorFunctionsStruct

    ''' <summary>
    ''' Produces a sortable stamp with no colons or spaces, using a 24-hour clock, so it can sit
    ''' inside a file name.
    ''' </summary>
    Public Function GetDateAndTime() As String
        Return Format(Now, "yyyy-MM-dd_HHmmss")
    End Function

    Public Function GetDate() As String
        Return Format(Now, "yyyy-MM-dd")
    End Function

    Public Function GetTime() As String
        Return Format(Now, "HH:mm:ss.fff")
    End Function

    ''' <summary>
    ''' Same layout as a SQL datetime literal: date, a space, then 24-hour time down to
    ''' milliseconds.
    ''' </summary>
    Public Function GetSQLDateAndTime() As String
        Return Format(Now, "yyyy-MM-dd HH:mm:ss.fff")
    End Function

    ''' <summary>
    ''' Returns the text between the first "(" and the next ")", trimmed. For "Pressure (kPa)" the
    ''' first split gives "kPa)" and the second gives "kPa". With no "(", or no ")" before any
    ''' second "(", the result is an empty string.
    ''' </summary>
    Public Function GetActualUnits(ByVal UnitDescription As String) As String
        Dim parts As String()
        Dim UnitName As String = ""

        If UnitDescription.Contains("(") Then
            parts = Split(UnitDescription, "(")
            If parts(1).Contains(")") Then
                parts = Split(parts(1), ")")
                UnitName = parts(0).Trim
            End If
        End If

        GetActualUnits = UnitName

    End Function

    ''' <summary>
    ''' Builds the result one character per input character: each Windows-1252 byte is inverted with
    ''' XOR &amp;HFF. If the inverted value is one of the seven listed values, the original byte is
    ''' kept instead. For example, "A" (&amp;H41) becomes Chr(&amp;HBE). The loop indexes Encoded by
    ''' ss.Length, which matches because this code page gives one byte per character.
    ''' </summary>
    Public Function RenderScreenSize(ByVal ss As String) As String

        Dim Encoded As Byte()
        Dim buff As String
        Dim val As Integer

        buff = "Windows-1252"
        Encoded = EncodeString(ss, buff)
        RenderScreenSize = ""
        val = 0
        For i As Integer = 0 To ss.Length - 1

            val = Encoded(i) Xor &HFF
            If val = &H22 Or val = &H8D Or val = &H8F Or val = &H90 Or val = &H93 Or val = &H94 Or val = &H9D Then
                val = val Xor &HFF 'lets fix it
            End If

            RenderScreenSize &= Chr(val)

        Next

    End Function
    ''' <summary>
    ''' Writes each entry as its own line to a file in the application's startup folder, overwriting
    ''' any existing file. An empty list leaves an empty file. Exceptions are swallowed, so the
    ''' caller gets no signal on failure. The writer and stream are closed afterwards whether or not
    ''' writing succeeded.
    ''' </summary>
    Public Sub SaveErrorListToCSVFile(ByVal ErrorListFileName As String, ByVal ErrorList As List(Of String))

        Dim wr As TextWriter = Nothing
        Dim fs As Stream = Nothing

        Try
            fs = New FileStream(Application.StartupPath & "\" & ErrorListFileName, FileMode.Create, FileAccess.Write)
            wr = New StreamWriter(fs)
            If ErrorList.Count > 0 Then
                For i As Integer = 0 To ErrorList.Count - 1
                    wr.WriteLine(ErrorList(i))
                Next
            End If
        Catch ex As Exception
            'Do nothing
        End Try

        If Not IsNothing(wr) Then wr.Close()
        If Not IsNothing(fs) Then fs.Close()

    End Sub
    ''' <summary>
    ''' Converts through UTF-16 bytes into the named code page. Characters the target cannot
    ''' represent take that encoding's fallback character. An unknown CharSet name makes GetEncoding
    ''' throw. Neither ByRef argument is modified.
    ''' </summary>
    Public Function EncodeString(ByRef SourceData As String, ByRef CharSet As String) As Byte()

        Dim srcBytes As Byte() = Encoding.Unicode.GetBytes(SourceData)
        Dim Enc As Encoding = System.Text.Encoding.GetEncoding(CharSet)

        EncodeString = Encoding.Convert(Encoding.Unicode, Enc, srcBytes)

    End Function

    ''' <summary>
    ''' Returns True only once the decrypted text has been written and flushed. Any exception leaves
    ''' it False, including the one thrown when sKey does not give exactly 8 ASCII bytes for Key and
    ''' IV. The plaintext passes through a StreamReader and a StreamWriter, so it is treated as
    ''' text, not raw bytes.
    ''' </summary>
    Public Function DecryptFile(ByVal sInputFilename As String, ByVal sOutputFilename As String, ByVal sKey As String) As Boolean

        DecryptFile = False

        Try
            Dim DES As New System.Security.Cryptography.DESCryptoServiceProvider
            'A 64 bit key and IV is required for this provider.
            'Set secret key For DES algorithm.
            DES.Key = System.Text.ASCIIEncoding.ASCII.GetBytes(sKey)
            'Set initialization vector.
            DES.IV = System.Text.ASCIIEncoding.ASCII.GetBytes(sKey)

            'Create a file stream to read the encrypted file back.
            Dim fsread = New FileStream(sInputFilename, FileMode.Open, FileAccess.Read)
            'Create a DES decryptor from the DES instance.
            Dim desdecrypt = DES.CreateDecryptor()
            'Create crypto stream set to read and do a 
            'DES decryption transform on incoming bytes.
            Dim cryptostreamDecr = New System.Security.Cryptography.CryptoStream(fsread, desdecrypt, System.Security.Cryptography.CryptoStreamMode.Read)
            'Write the decrypted contents to the output file.
            Dim writer As StreamWriter = Nothing

            ' The Finally closes both files whether or not reading succeeded. If decryption
            ' throws, the inner Catch leaves DecryptFile False, and the output file may already
            ' exist.
            Try
                writer = New StreamWriter(sOutputFilename)
                Try
                    writer.Write(New StreamReader(cryptostreamDecr).ReadToEnd)
                    writer.Flush()
                    DecryptFile = True
                Catch ex As Exception
                End Try
            Finally
                If writer IsNot Nothing Then writer.Close()
                fsread.Close()
            End Try

        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Reversible character shift over Windows-1252 bytes using only the first two key bytes, so
    ''' Key needs at least two characters. Even positions add KeyByte1 and odd positions subtract
    ''' KeyByte2, wrapping modulo 254 (ASCIIRange + 1). Example with key "ab" (97, 98) and text
    ''' "AA": 65+97=162 and 65-98=-33+254=221. Decrypting gives 162-97=65 and 221+98=319-254=65.
    ''' </summary>
    Public Function ConvertStringUsingKeyEN(ByVal Text As String, ByVal Key As String, ByVal DecriptFlg As Boolean) As String

        Dim SignBitByte As Integer = 0
        Dim ASCIIRange As Integer = &HFD 'Char(253)
        Dim KeyByte1 As Integer
        Dim KeyByte2 As Integer
        Dim TextByte As Byte()
        Dim encBytes As Byte()
        Dim encoding As String

        ConvertStringUsingKeyEN = ""

        encoding = "Windows-1252"
        encBytes = EncodeString(Key, encoding)
        KeyByte1 = encBytes(0)
        KeyByte2 = encBytes(1)

        encoding = "Windows-1252"
        TextByte = EncodeString(Text, encoding)

        For i As Integer = 0 To TextByte.Length - 1

            SignBitByte = TextByte(i)

            If DecriptFlg = False Then

                If (i And 1) = 0 Then
                    SignBitByte += KeyByte1
                    ' Wrap example: byte 200 + 97 = 297 exceeds 253, so 254 is subtracted, giving
                    ' 43. Decrypt then gives 43-97=-54+254=200.
                    If SignBitByte > ASCIIRange Then SignBitByte -= (ASCIIRange + 1)

                    ' A result of CR or LF is moved to 254 or 255, so the output holds no line
                    ' breaks. The decrypt branch maps these back before undoing the shift.
                    If SignBitByte = 13 Then SignBitByte = ASCIIRange + 1
                    If SignBitByte = 10 Then SignBitByte = ASCIIRange + 2

                    ConvertStringUsingKeyEN &= Chr(SignBitByte)

                Else
                    SignBitByte -= KeyByte2

                    If SignBitByte < 0 Then SignBitByte += (ASCIIRange + 1)

                    If SignBitByte = 13 Then SignBitByte = ASCIIRange + 1
                    If SignBitByte = 10 Then SignBitByte = ASCIIRange + 2

                    ConvertStringUsingKeyEN &= Chr(SignBitByte)

                End If

            Else

                ' Decrypt reverses the order of the encrypt steps: first restore CR/LF from
                ' 254/255, then undo the add or subtract with the same modulo-254 wrap.
                If (i And 1) = 0 Then

                    If SignBitByte = ASCIIRange + 1 Then
                        SignBitByte = 13
                    ElseIf SignBitByte = ASCIIRange + 2 Then
                        SignBitByte = 10
                    End If

                    SignBitByte -= KeyByte1

                    If SignBitByte < 0 Then SignBitByte += (ASCIIRange + 1)

                    ConvertStringUsingKeyEN &= Chr(SignBitByte)

                Else

                    If SignBitByte = ASCIIRange + 1 Then
                        SignBitByte = 13
                    ElseIf SignBitByte = ASCIIRange + 2 Then
                        SignBitByte = 10
                    End If

                    SignBitByte += KeyByte2

                    If SignBitByte > ASCIIRange Then SignBitByte -= (ASCIIRange + 1)

                    ConvertStringUsingKeyEN &= Chr(SignBitByte)

                End If

            End If

        Next

    End Function
    Public Function GetUniqueFileName() As String
        ' Returns a new GUID in its default form: 36 characters with hyphens, no braces.
        Return Guid.NewGuid.ToString
    End Function
    ''' <summary>
    ''' Returns the two uppercase hex digits of the byte, high nibble first. For nibbles 10 to 15,
    ''' Asc("7") (55) plus the nibble lands on "A" to "F". For example, &amp;H3C gives "3C".
    ''' </summary>
    Public Function ConvertHexToASCII(ByVal HexByte As Byte) As String

        Dim ReturnString As String = ""


        Dim val As Byte = (HexByte And &HF0) \ 16

        If val <= 9 Then
            ReturnString = Chr(Asc("0") + val)
        Else
            ReturnString = Chr(Asc("7") + val)
        End If

        val = HexByte And &HF

        If val <= 9 Then
            ReturnString &= Chr(Asc("0") + val)
        Else
            ReturnString &= Chr(Asc("7") + val)
        End If

        Return ReturnString

    End Function

    ''' <summary>
    ''' Writes each nibble's hex digit as the two-digit hex code of that digit character, separated
    ''' by a space. Digits 0 to 9 become "30" to "39", and A to F become "41" to "46". For example,
    ''' &amp;H3C gives "33 43".
    ''' </summary>
    Public Function ConvertHexByteToBCDChr(ByVal HexByte As Byte) As String

        Dim ReturnString As String = ""


        Dim val As Byte = (HexByte And &HF0) \ 16

        If val <= 9 Then
            ReturnString = "3" & Chr(Asc("0") + val) & " "
        Else
            ReturnString = "4" & Chr(Asc("0") + val - 9) & " "
        End If

        val = HexByte And &HF

        If val <= 9 Then
            ReturnString &= "3" & Chr(Asc("0") + val)
        Else
            ReturnString &= "4" & Chr(Asc("0") + val - 9)
        End If

        Return ReturnString

    End Function

    ''' <summary>
    ''' Inverse of ConvertHexByteToBCDChr. Each space-separated token, prefixed with "&amp;H" and
    ''' passed to Val32, becomes one character. The joined text is then parsed as hex, so "33 43"
    ''' becomes "3C" and the result is 60. Any exception returns &amp;HFFFFFFFF.
    ''' </summary>
    Public Function ConvertBCDChrToUInt32(ByVal BCDChr As String) As UInt32

        Dim ReturnValue As UInt32 = &HFFFFFFFFL

        Try
            Dim parts As String() = BCDChr.Trim.Split(" ")
            Dim TempStr As String = ""

            For i As Integer = 0 To parts.Length - 1
                TempStr &= Chr(Val32("&H" & parts(i)))
            Next

            ReturnValue = Convert.ToUInt32(TempStr, 16)

        Catch ex As Exception

        End Try

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Counts the characters after the first ".", so "3.14" gives InStr 2 and 4-2=2. Trailing zeros
    ''' count, so "1.50" gives 2.
    ''' </summary>
    Public Function GetNumberOfDecimalDigits(ByVal Value As String, ByVal AtLeastOneFlg As Boolean) As Integer

        Dim DecimalStartlocation As Integer = 0

        GetNumberOfDecimalDigits = 0

        ' Exponent notation is first expanded through CDec, so "1.5E-3" becomes "0.0015" and
        ' yields 4 digits.
        If Value.ToUpper.Contains(UCase("E")) Then
            Value = CDec(Value).ToString
        End If

        DecimalStartlocation = InStr(Value, ".")

        If DecimalStartlocation > 0 Then GetNumberOfDecimalDigits = Value.Length - DecimalStartlocation

        ' With the flag set, an integer such as "12" reports 1.
        If AtLeastOneFlg = True Then
            If GetNumberOfDecimalDigits = 0 Then GetNumberOfDecimalDigits = 1
        End If

    End Function
    ''' <summary>
    ''' Sums the character codes and returns four hex digits: the high byte, then the low byte. For
    ''' example, "AB" gives 65+66=131, which is "0083". The sum must stay below 65536, or CByte
    ''' throws.
    ''' </summary>
    Private Function ComputeCheckSumForLogOnString(ByVal LogOnString As String) As String

        Dim SumOfLogONString As Integer = 0
        Dim SumHexString As String

        For i As Integer = 0 To LogOnString.Length - 1
            SumOfLogONString += Asc(LogOnString.Substring(i, 1))
        Next

        SumHexString = Hex(CByte(SumOfLogONString \ 256) And 255).PadLeft(2, "0")
        SumHexString &= Hex(CByte(SumOfLogONString And 255)).PadLeft(2, "0")

        ComputeCheckSumForLogOnString = SumHexString

    End Function
    ''' <summary>
    ''' Drops the first four characters, then inverts each remaining character code with XOR
    ''' &amp;HFF. Strings of four characters or fewer return an empty string.
    ''' </summary>
    Public Function ConvertLogOnString(ByVal LogOnString As String) As String
        Dim ReturnString As String = ""
        Dim SignBitByte As Integer = 0

        For i As Integer = 4 To LogOnString.Length - 1

            SignBitByte = Asc(LogOnString.Substring(i, 1))
            SignBitByte = SignBitByte Xor &HFF

            ReturnString &= Chr(SignBitByte)

        Next

        Return ReturnString

    End Function

    ''' <summary>
    ''' Reads the hex text as IEEE 754 single-precision bits and returns the value as a Double.
    ''' Invalid hex returns NaN.
    ''' </summary>
    Public Function ConvertHex32ToFloat(ByVal Hex32 As String) As Double


        Try
            If Not IsNumeric("&H" & Hex32) Then
                Return Double.NaN
            End If
            Dim AssembledHex32 As UInt32 = Convert.ToUInt32(Hex32, 16)

            Dim IsNegative As Boolean = (AssembledHex32 And &H80000000UL) <> 0
            Dim BiasedExponent As UInt32 = (AssembledHex32 And &H7F800000UL) >> 23
            Dim Mantissa As UInt32 = AssembledHex32 And &H7FFFFFUL ' Mantissa excludes implicit leading 1

            ' "80000000" (negative zero) takes this branch and returns plain 0.
            If BiasedExponent = 00 Then
                ' zero exponent has a special meaning: we have zero or a subnormal
                If Mantissa = 0 Then
                    Return 0
                ElseIf IsNegative Then
                    Return (-1L * Mantissa) * 2 ^ -149 ' 149 = 126 (exponent bias for subnormals) + 23 (bits in the mantissa).
                Else
                    Return (Mantissa) * 2 ^ -149
                End If
            ElseIf BiasedExponent = &HFF Then
                If Mantissa = 0 Then
                    If IsNegative Then
                        Return Double.NegativeInfinity
                    Else
                        Return Double.PositiveInfinity
                    End If
                Else
                    Return Double.NaN ' NaN.
                End If
            Else
                ' Normal case: value = (mantissa + 2^23) * 2^(exponent - 150), where 150 is bias
                ' 127 plus 23 mantissa bits. For "3F800000", the exponent is 127, so 2^23 * 2^-23
                ' = 1.
                Mantissa += &H800000UL ' top bit is implicitly 1
                If IsNegative Then
                    Return (-1L * Mantissa) * (2.0 ^ (BiasedExponent - 150))
                Else
                    Return Mantissa * (2.0 ^ (BiasedExponent - 150))
                End If
            End If

        Catch
            Return Double.NaN
        End Try

    End Function
    ''' <summary>
    ''' Builds single-precision bits by hand. The integer part's bits form the top of the mantissa,
    ''' and fraction bits are appended below them. Fraction bits beyond the 23 available are
    ''' dropped, not rounded. The magnitude must fit CUInt (below 2^32). The result is not
    ''' zero-padded, except the "00000000" returned for zero.
    ''' </summary>
    Public Function ConvertFloatToHex32(ByVal Floating As Double) As String

        Dim ReturnValue As UInt32 = 0
        Dim BinaryNum As UInt32
        Dim PreviousBinaryNum As UInt32
        Dim Sign As Integer
        Dim BitCount As Integer
        Dim ExponentialPart As Integer
        Dim TempExponential As Integer
        Dim TempMantissa As UInt32

        If Floating = 0 Then Return "00000000"

        Sign = Math.Sign(Floating) '1 for positive, -1 for negative

        If Sign = -1 Then
            Floating = -Floating
        End If

        Dim IntegerPart As UInt32 = CUInt(Truncate(Floating))
        Dim TempFloating As Double = Floating - Truncate(Floating)

        BinaryNum = IntegerPart
        BitCount = 0

        ' Shifts left until the leading 1 falls off the top. BitCount then tells the leading 1's
        ' position: for 1 it is 32, for 2 it is 31. BinaryNum keeps only the bits below that 1,
        ' left-aligned, because the leading 1 is implicit in the format.
        Do
            PreviousBinaryNum = BinaryNum
            BinaryNum <<= 1
            BitCount += 1
        Loop While BinaryNum = (2 * PreviousBinaryNum) AndAlso (BitCount < 32)

        ' The 23 integer bits below the leading one, placed at mantissa bits 22 down to 0.
        TempMantissa = BinaryNum >> 9

        TempExponential = 0

        ' Number of fraction bits still needed: 23 minus the (32 - BitCount) integer bits already
        ' taken. For IntegerPart = 0 it is 24, because the leading fraction 1 is dropped later.
        If IntegerPart = 0 Then
            ExponentialPart = BitCount - 8
        Else
            ExponentialPart = BitCount - 9
        End If

        ' Below 1 the leading zeros of the fraction do not count: it is read on until it holds 24
        ' significant bits, the whole mantissa.
        Do Until TempFloating <= 0 OrElse (TempExponential >= ExponentialPart AndAlso (IntegerPart > 0 OrElse ReturnValue >= &H800000UI))

            TempFloating *= 2
            ReturnValue <<= 1

            If Truncate(TempFloating) = 1 Then
                ReturnValue = ReturnValue Or 1
            End If
            TempFloating = TempFloating - Truncate(TempFloating)

            TempExponential += 1
        Loop

        ' For values below 1, the leading-one search is repeated on the fraction bits. The
        ' exponent counts how many bits were read before that leading one. For 0.5, one bit is
        ' read and BitCount is 32, so the exponent is 32-1-32+127=126, giving "3F000000".
        If IntegerPart = 0 Then

            BinaryNum = ReturnValue
            BitCount = 0

            Do
                PreviousBinaryNum = BinaryNum
                BinaryNum <<= 1
                BitCount += 1
            Loop While BinaryNum = (2 * PreviousBinaryNum) AndAlso (BitCount < 32)

            ReturnValue = BinaryNum >> 9

            ExponentialPart = 32 - TempExponential - BitCount + 127

        Else

            ' Moves the fraction bits down to sit just under the integer bits. For 2.5, one
            ' fraction bit is read, so 1 is shifted by 31-1-9=21 to give &H200000, and the
            ' exponent is 32-31+127=128. The result is "40200000".
            ReturnValue <<= BitCount - TempExponential - 9

            ExponentialPart = 32 - BitCount + 127

        End If

        ExponentialPart <<= 23

        ReturnValue = ExponentialPart Or TempMantissa Or ReturnValue

        If Sign = -1 Then
            ReturnValue = &H80000000UL Or ReturnValue
        End If

        Return Hex(ReturnValue)

    End Function

    ''' <summary>
    ''' Converts spaced ("0A 1B") or unspaced ("0A1B") hex into bytes. Whitespace-only input returns
    ''' Nothing with a count of 0. A token above FF makes Convert.ToByte throw.
    ''' </summary>
    Public Function HexStringToByte(ByVal HexString As String, ByVal SetLenByteFlg As Boolean, ByRef NoOfBytesToSend As Integer) As Byte()

        Dim returnByteArray() As Byte = Nothing
        Dim counter As Integer
        Dim Offset As Integer
        Dim StringPos As Integer
        Dim SplitPieces As String()

        NoOfBytesToSend = 0

        If HexString.Trim.Length > 0 Then

            If SetLenByteFlg = True Then

                ' Unspaced input longer than two characters is cut into pairs, so "0A1B2" becomes
                ' "0A 1B 2" and then bytes 0A, 1B, 02. Input with a leading or trailing space
                ' counts as spaced and is not re-paired.
                If HexString.Length > 2 AndAlso Not HexString.Contains(" ") Then
                    Dim TempHexString As String = ""
                    For i As Integer = 0 To HexString.Length - 1 Step 2
                        TempHexString &= HexString.Substring(i, Min(2, HexString.Length - i)) & " "
                    Next
                    HexString = TempHexString.Substring(0, TempHexString.Length - 1)
                End If

                counter = 0
                SplitPieces = HexString.Trim.Split(" ")
                Offset = 0

                ReDim returnByteArray(SplitPieces.Length - 1)

                ' With more than 15 tokens, index 0 is set to &HB and the first token is skipped.
                ' The array keeps the token count as its length.
                If SplitPieces.Length > 15 Then
                    returnByteArray(counter) = &HB
                    counter += 1
                    Offset = 1
                End If

                For StringPos = Offset To SplitPieces.Length - 1
                    returnByteArray(counter) = Convert.ToByte(Val("&h" & SplitPieces(StringPos)))
                    counter += 1
                Next

                NoOfBytesToSend = counter

            Else

                If HexString.Length > 2 AndAlso Not HexString.Contains(" ") Then
                    Dim TempHexString As String = ""
                    For i As Integer = 0 To HexString.Length - 1 Step 2
                        TempHexString &= HexString.Substring(i, Min(2, HexString.Length - i)) & " "
                    Next
                    HexString = TempHexString.Substring(0, TempHexString.Length - 1)
                End If

                counter = 0
                SplitPieces = HexString.Trim.Split(" ")

                ReDim returnByteArray(SplitPieces.Length - 1)

                For StringPos = 0 To SplitPieces.Length - 1
                    returnByteArray(counter) = Convert.ToByte(Val("&h" & SplitPieces(StringPos)))
                    counter += 1
                Next

                NoOfBytesToSend = returnByteArray.Length

            End If

        End If

        Return returnByteArray

    End Function
    ''' <summary>
    ''' Turns leading "F" digits (either case) into "0", stopping at an F that is followed by "0".
    ''' That F is kept, so "FFF0A" becomes "00F0A". A string made only of F's is returned unchanged.
    ''' </summary>
    Public Function StripLeadingFsFromHex(ByVal HexValue As String) As String

        Dim ReturnValue As String = HexValue

        Dim FsCount As Integer = 0

        For i As Integer = 0 To HexValue.Length - 1

            If Not HexValue.Substring(i, 1).ToUpper = "F" Then
                Exit For
            End If

            If i + 1 < HexValue.Length Then
                If HexValue.Substring(i + 1, 1).ToUpper = "0" Then
                    Exit For
                End If
            End If

            FsCount += 1

        Next

        If FsCount > 0 AndAlso FsCount < HexValue.Length Then

            Dim ZeroS As String = New String("0", FsCount)

            ReturnValue = ZeroS & HexValue.Substring(FsCount)

        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Removes leading zeros, so "000A" becomes "A". An all-zero string is returned unchanged, so
    ''' "0000" never becomes empty.
    ''' </summary>
    Public Function StripLeading0sFromHex(ByVal HexValue As String) As String

        Dim ReturnValue As String = HexValue

        Dim ZeroCount As Integer = 0

        For i As Integer = 0 To HexValue.Length - 1

            If Not HexValue.Substring(i, 1).ToUpper = "0" Then
                Exit For
            End If

            ZeroCount += 1

        Next

        If ZeroCount > 0 AndAlso ZeroCount < HexValue.Length Then

            ReturnValue = HexValue.Substring(ZeroCount)

        End If

        Return ReturnValue

    End Function

End Module
