Option Strict On
Imports System.Math

Partial Module TesterCommonFunctions
    ' ****************************************************************************
    'SUMMARY:       Evaluates an equation. Also supports Excel type equations and
    '               equations with [X#] parameters with the values in the X() 
    '               string array
    ' INPUT:        Equation - String with the equation to evaluate
    '               X         - String array of parameter values to use
    ' RETURN:       Returns the results of the equation evaluation as a string. If
    '               there was an error evaluating, the result will be "Error" + the
    '               error msg
    ' ****************************************************************************
    Public Function EvaluateEquation(ByVal Equation As String, ByVal X() As String) As String
        Dim Result As String = "Error: "
        Dim IsExcelEquation As Boolean
        Dim WorkString As String
        Dim idx As Integer
        WorkString = Equation.Replace(";", ",") ' Need to support both , and ; as param separators
        Dim sw As Stopwatch = Stopwatch.StartNew
        Try
            IsExcelEquation = CheckForExcelEquation(WorkString)
            If IsExcelEquation = True Then
                WorkString = EquationConvertHexNumbers(WorkString)
                'If there was an Error with Hex Number string, need to stop now.  
                If WorkString.StartsWith("Error:") = True Then
                    Result = WorkString
                    Return Result
                End If
                'Before starting, make sure we handle [Xn] parameters if they exist
                'This code will substitute the variable places with the corresponding
                'values contained in X(n). If there is no value in X(n) then it
                'leaves the parameter in the equation
                If WorkString.Contains("[X") = True Then
                    If IsNothing(X) = True Then
                        Result = Result & "Error: [X#] defined in tEquation but no value exists)"
                        Return Result
                    Else
                        For idx = 0 To X.Length - 1
                            If IsNothing(X(idx)) = False Then
                                ' The test omits the closing bracket, so "[X1" is also found
                                ' inside "[X10]". Apart from that, every value that is not Nothing
                                ' must have its placeholder or an error is returned; Nothing
                                ' entries are skipped.
                                If WorkString.Contains("[X" & idx.ToString).Equals(True) Then
                                    ' Values above 9.99999991E+27 or below -9.99999991E+27 are clamped
                                    ' to the nearer bound, which lies inside the Decimal range CDec needs.
                                    If Val(X(idx)) > Val("9.99999991E+27") Then
                                        WorkString = WorkString.Replace("[X" & idx.ToString & "]", CDec("9.99999991E+27").ToString)
                                    ElseIf Val(X(idx)) < Val("-9.99999991E+27") Then
                                        WorkString = WorkString.Replace("[X" & idx.ToString & "]", CDec("-9.99999991E+27").ToString)
                                    Else
                                        ' CDec writes the value without exponent, e.g. "2.5E+2"
                                        ' becomes "250". It throws on non-numeric text, and the
                                        ' Catch turns that into an error result.
                                        WorkString = WorkString.Replace("[X" & idx.ToString & "]", CDec(X(idx)).ToString)
                                    End If
                                Else
                                    Result = Result & "Error: [X" & idx.ToString & "] not found in tEquation)"
                                    Return Result
                                End If
                            End If
                        Next
                        'Now check if there are any more parameters defined in the equation
                        'that didn't have a corresponding value in X(n)
                        If WorkString.Contains("[X") Then
                            Result = Result & "Error: The number parameters [X#] defined in tEquation are not equal to the number of array values defined)"
                            Return Result
                        End If
                    End If
                End If
                'If there is a PI or E use the decimal value for them - Need to do this because the
                'Excel engine doesn't evaluate PI or E in the equation
                If Text.RegularExpressions.Regex.IsMatch(WorkString, "(?:\W|^)(PI)(?:\W|$)") = True Then
                    ' Every standalone PI, with or without its empty brackets, is swapped for its
                    ' value; PI inside longer names is left alone.
                    WorkString = Text.RegularExpressions.Regex.Replace(WorkString, "(?<!\w)PI(?!\w)(\(\))?", PI.ToString)
                End If
                If Text.RegularExpressions.Regex.IsMatch(WorkString, "(?:\W|^)(E)(?:\W|$)") = True Then
                    ' Every standalone E is swapped for its value; E inside longer names is left alone.
                    ' This must run after hex literals and [X#] values have become plain digits,
                    ' which carry no E.
                    WorkString = Text.RegularExpressions.Regex.Replace(WorkString, "(?<!\w)E(?!\w)", Math.E.ToString)
                End If
                'First we find if we have to perform one of the bitwise operations (BITAND, BITOR, BITXOR, BITSHIFTLEFT, or BITSHIFTRIGHT)
                Do While WorkString.Contains("BITAND") OrElse WorkString.Contains("BITOR") OrElse WorkString.Contains("BITXOR") OrElse WorkString.Contains("BITLSHIFT") OrElse WorkString.Contains("BITRSHIFT")
                    Dim RemainingContent As String = WorkString
                    ' Declared inside the loop, so each pass starts from Nothing and
                    ' BitWiseStrucIdx is always 0.
                    Dim BitWiseStruc() As BitWiseStruct = Nothing
                    Dim ParseResults() As String = Nothing
                    Dim ParseResults2() As String = Nothing
                    Dim idxStart As Integer
                    Dim BitWiseStrucIdx As Integer

                    ' InStr is one-based, so idxStart - 1 is the zero-based offset of "BIT" and
                    ' ContentLeftOfOp is everything before it.
                    idxStart = InStr(WorkString, "BIT")
                    'If InStr = 0, then none of the operations was found
                    If idxStart = 0 Then Exit Try

                    If IsNothing(BitWiseStruc) = True Then
                        ReDim BitWiseStruc(0)
                    Else
                        ReDim Preserve BitWiseStruc(BitWiseStruc.Length)
                    End If
                    BitWiseStrucIdx = BitWiseStruc.Length - 1

                    'Then parse content left of op and save in structure and strip from remaining equation
                    If idxStart - 1 > 0 Then
                        BitWiseStruc(BitWiseStrucIdx).ContentLeftOfOp = WorkString.Substring(0, idxStart - 1)
                    Else
                        BitWiseStruc(BitWiseStrucIdx).ContentLeftOfOp = ""
                    End If

                    'Now extract the operation and save in structure
                    If RemainingContent.Substring(idxStart - 1).Length >= "BITAND(".Length AndAlso RemainingContent.Substring(idxStart - 1, "BITAND(".Length) = "BITAND(" Then
                        BitWiseStruc(BitWiseStrucIdx).Op = "BITAND"
                    ElseIf RemainingContent.Substring(idxStart - 1).Length >= "BITOR(".Length AndAlso RemainingContent.Substring(idxStart - 1, "BITOR(".Length) = "BITOR(" Then
                        BitWiseStruc(BitWiseStrucIdx).Op = "BITOR"
                    ElseIf RemainingContent.Substring(idxStart - 1).Length >= "BITXOR(".Length AndAlso RemainingContent.Substring(idxStart - 1, "BITXOR(".Length) = "BITXOR(" Then
                        BitWiseStruc(BitWiseStrucIdx).Op = "BITXOR"
                    ElseIf RemainingContent.Substring(idxStart - 1).Length >= "BITLSHIFT(".Length AndAlso RemainingContent.Substring(idxStart - 1, "BITLSHIFT(".Length) = "BITLSHIFT(" Then
                        BitWiseStruc(BitWiseStrucIdx).Op = "BITLSHIFT"
                    ElseIf RemainingContent.Substring(idxStart - 1).Length >= "BITRSHIFT(".Length AndAlso RemainingContent.Substring(idxStart - 1, "BITRSHIFT(".Length) = "BITRSHIFT(" Then
                        BitWiseStruc(BitWiseStrucIdx).Op = "BITRSHIFT"
                    End If
                    RemainingContent = RemainingContent.Substring(idxStart - 1 + (BitWiseStruc(BitWiseStrucIdx).Op & "(").Length)


                    'Now should have something like "X,Y)[more equation stuff] or X,Y) Now extract parameters until the later of a ")" or ","
                    If RemainingContent.Contains(",") = True Then
                        ' The text is split at the first comma outside brackets, so later commas
                        ' stay in the second piece and are carried into RemainingContent.
                        ParseResults = SplitAtTopLevel(RemainingContent, ","c)
                        If ParseResults.Length < 2 Then
                            'Error with arguments - Should never happen!
                            Exit Do
                        Else
                            BitWiseStruc(BitWiseStrucIdx).LeftEquation = ParseResults(0).Trim
                            If ParseResults(1).Contains(")") Then ' Then its either ",Y)..." or ",Y"
                                'First split the ")"
                                ParseResults2 = SplitAtTopLevel(ParseResults(1).Trim, ")"c)

                                BitWiseStruc(BitWiseStrucIdx).RightEquation = ParseResults2(0).Trim
                                'Now save remaining good stuff in ParseResults2 to RemainingContent
                                If ParseResults2.Length > 1 Then
                                    RemainingContent = ""
                                    ' Takes the text after the ")" that closes the call. Example: "10)+(2*3))"
                                    ' yields Right "10" and remainder "+(2*3))".
                                    For idxStart = 1 To ParseResults2.Length - 1 ' We want to start at 1, not zero here because if ParseResults2 length > 1
                                        ' Then  there also was a ")" in the right eqn. ParseResult(0) contains
                                        ' the desired eqn. result and ParseResult(1) should be "" because
                                        ' it will contain everything between the ")" and the end of string
                                        ' to the right of eqn. 
                                        If idxStart = ParseResults2.Length - 1 Then
                                            RemainingContent = RemainingContent & ParseResults2(idxStart)
                                        Else
                                            RemainingContent = RemainingContent & ParseResults2(idxStart) & ")"
                                        End If
                                    Next
                                End If
                            Else ' It should be in the form of Y or "Y)[More equation stuff]"
                                'This means ParseResults(1) should be "" or Should be the last paramter beginning with ")"  - Throw an error
                                Exit Do 'Should never get here!
                            End If
                        End If
                    Else
                        Exit Do ' Exit loop - we should never get here - Should always have at least 2 params
                    End If
                    'Now need to parse calcuated equations for numerical results or error results
                    SyncLock eqSyncRoot
                        If IsNothing(eq) = True Then 'Need to use a spread cell to compute the result so we don't have to write equation parsing code!

                            eq = New FarPoint.Win.Spread.FpSpread
                            eq.Sheets.Count += 1
                            eq.Sheets(0) = New FarPoint.Win.Spread.SheetView
                            eq.Sheets(0).RowCount = 1
                            eq.Sheets(0).ColumnCount = 1
                        End If

                        eq.Sheets(0).Cells(0, 0).Formula = BitWiseStruc(BitWiseStrucIdx).LeftEquation

                        ' Text is polled for up to about one second, and the loop exits on the
                        ' first non-empty value. If it stays empty, the empty string is used as
                        ' the value.
                        sw = Stopwatch.StartNew
                        Do
                            BitWiseStruc(BitWiseStrucIdx).LeftValue = eq.Sheets(0).Cells(0, 0).Text
                            If BitWiseStruc(BitWiseStrucIdx).LeftValue.Length > 0 Then Exit Do
                        Loop While sw.Elapsed.TotalSeconds <= 1
                        sw.Stop()

                        ' The cell is left without a formula after each use, so the next caller
                        ' starts from an empty cell.
                        eq.Sheets(0).Cells(0, 0).Formula = ""
                    End SyncLock
                    ' TRUE, FALSE and error text all contain the letter E, so they are excluded
                    ' first. What remains with an E is exponent notation, which CDec rewrites in
                    ' plain digits, e.g. "1.5E+3" becomes "1500".
                    If BitWiseStruc(BitWiseStrucIdx).LeftValue.ToUpper.Contains(UCase("Error")) = False AndAlso
                        BitWiseStruc(BitWiseStrucIdx).LeftValue.ToUpper.Contains(UCase("TRUE")) = False AndAlso
                        BitWiseStruc(BitWiseStrucIdx).LeftValue.ToUpper.Contains(UCase("FALSE")) = False AndAlso
                        BitWiseStruc(BitWiseStrucIdx).LeftValue.ToUpper.Contains(UCase("E")) = True Then
                        BitWiseStruc(BitWiseStrucIdx).LeftValue = CDec(BitWiseStruc(BitWiseStrucIdx).LeftValue).ToString
                    ElseIf BitWiseStruc(BitWiseStrucIdx).LeftValue.ToUpper.Contains(UCase("Error")) = True Then
                        ' On an error the loop ends with WorkString unchanged, so the BIT call is
                        ' passed as is to the final spreadsheet evaluation.
                        Exit Do
                    End If

                    SyncLock eqSyncRoot
                        eq.Sheets(0).Cells(0, 0).Formula = BitWiseStruc(BitWiseStrucIdx).RightEquation

                        sw = Stopwatch.StartNew
                        Do
                            BitWiseStruc(BitWiseStrucIdx).RightValue = eq.Sheets(0).Cells(0, 0).Text
                            If BitWiseStruc(BitWiseStrucIdx).RightValue.Length > 0 Then Exit Do
                        Loop While sw.Elapsed.TotalSeconds <= 1
                        sw.Stop()

                        eq.Sheets(0).Cells(0, 0).Formula = ""
                    End SyncLock

                    If BitWiseStruc(BitWiseStrucIdx).RightValue.ToUpper.Contains(UCase("Error")) = False AndAlso
                        BitWiseStruc(BitWiseStrucIdx).RightValue.ToUpper.Contains(UCase("TRUE")) = False AndAlso
                        BitWiseStruc(BitWiseStrucIdx).RightValue.ToUpper.Contains(UCase("FALSE")) = False AndAlso
                        BitWiseStruc(BitWiseStrucIdx).RightValue.ToUpper.Contains(UCase("E")) = True Then
                        BitWiseStruc(BitWiseStrucIdx).RightValue = CDec(BitWiseStruc(BitWiseStrucIdx).RightValue).ToString
                    ElseIf BitWiseStruc(BitWiseStrucIdx).RightValue.ToUpper.Contains(UCase("Error")) = True Then
                        Exit Do
                    End If

                    Dim Mytemp As String = ""

                    If BitWiseStruc(BitWiseStrucIdx).Op = "BITAND" Then
                        ' Operands are 32-bit Integers. For << and >> VB uses only the low five
                        ' bits of the shift count, so a count of 33 shifts by 1; >> keeps the sign
                        ' bit.
                        Mytemp = (CInt(Val32(BitWiseStruc(BitWiseStrucIdx).LeftValue)) And CInt(Val32(BitWiseStruc(BitWiseStrucIdx).RightValue))).ToString
                    ElseIf BitWiseStruc(BitWiseStrucIdx).Op = "BITOR" Then
                        Mytemp = (CInt(Val32(BitWiseStruc(BitWiseStrucIdx).LeftValue)) Or CInt(Val32(BitWiseStruc(BitWiseStrucIdx).RightValue))).ToString
                    ElseIf BitWiseStruc(BitWiseStrucIdx).Op = "BITXOR" Then
                        Mytemp = (CInt(Val32(BitWiseStruc(BitWiseStrucIdx).LeftValue)) Xor CInt(Val32(BitWiseStruc(BitWiseStrucIdx).RightValue))).ToString
                    ElseIf BitWiseStruc(BitWiseStrucIdx).Op = "BITLSHIFT" Then
                        Mytemp = (CInt(Val32(BitWiseStruc(BitWiseStrucIdx).LeftValue)) << CInt(Val32(BitWiseStruc(BitWiseStrucIdx).RightValue))).ToString
                    ElseIf BitWiseStruc(BitWiseStrucIdx).Op = "BITRSHIFT" Then
                        Mytemp = (CInt(Val32(BitWiseStruc(BitWiseStrucIdx).LeftValue)) >> CInt(Val32(BitWiseStruc(BitWiseStrucIdx).RightValue))).ToString
                    End If
                    WorkString = BitWiseStruc(BitWiseStrucIdx).ContentLeftOfOp & Mytemp & RemainingContent
                Loop
                ' Needed when no bitwise call ran, since eq is created lazily.
                If IsNothing(eq) = True Then
                    SyncLock eqSyncRoot
                        eq = New FarPoint.Win.Spread.FpSpread
                        eq.Sheets.Count += 1
                        eq.Sheets(0) = New FarPoint.Win.Spread.SheetView
                        eq.Sheets(0).RowCount = 1
                        eq.Sheets(0).ColumnCount = 1
                    End SyncLock
                End If
                'Now Evaluate the equation using the spread formula engine
                If WorkString.ToUpper.Contains(UCase("No Receive")) OrElse
                    WorkString.ToUpper.Contains(UCase("FixedDataMismatch")) Then
                    ' Text with these markers is returned as an error without being evaluated.
                    Result = "Error in formula: " & WorkString
                Else
                    SyncLock eqSyncRoot
                        eq.Sheets(0).Cells(0, 0).Formula = WorkString

                        sw = Stopwatch.StartNew
                        Do
                            Result = eq.Sheets(0).Cells(0, 0).Text
                            If Result.Length > 0 Then Exit Do
                        Loop While sw.Elapsed.TotalSeconds <= 1
                        sw.Stop()

                        eq.Sheets(0).Cells(0, 0).Formula = ""
                    End SyncLock
                End If
                'if the result has an "E" user expects a decimal place - Cast as decimal place so we don't miss decimal places in result
                If Result.ToUpper.Contains(UCase("Error")) = False AndAlso
                    Result.ToUpper.Contains(UCase("TRUE")) = False AndAlso
                    Result.ToUpper.Contains(UCase("FALSE")) = False AndAlso
                    Result.ToUpper.Contains(UCase("E")) = True Then
                    Result = CDec(Result).ToString
                End If
            Else 'otherwise it used this parse function to calculate value - It is no longer used for equation evaluation - Only for hrs, days, response time, bridge vres. settings eval
                ' Text that is not a formula is returned unchanged, with hex literals and [X#]
                ' placeholders left as they are.
                Result = Equation
            End If
        Catch ex As Exception

            ' Result may still hold its initial "Error: ", so the text can read "Error: Error:
            ' ...". As with the other returns, the word Error marks failure.
            Result = Result & "Error: " & ExceptionToString(ex)

        End Try

        Return Result
    End Function
    ' Splits Value at the first Separator that is not inside brackets. Returns one piece when
    ' there is none.
    Private Function SplitAtTopLevel(ByVal Value As String, ByVal Separator As Char) As String()
        Dim depth As Integer = 0
        For i As Integer = 0 To Value.Length - 1
            If Value(i) = Separator AndAlso depth = 0 Then
                Return New String() {Value.Substring(0, i), Value.Substring(i + 1)}
            End If
            If Value(i) = "("c Then
                depth += 1
            ElseIf Value(i) = ")"c Then
                depth -= 1
            End If
        Next
        Return New String() {Value}
    End Function
    ' ****************************************************************************
    'SUMMARY:       Used to convert any hex numbers declared in Excel format: 0x####
    '               or VB.NET Format: &H#### into an integer value
    ' INPUT:        Equation - String with the equation to evaluate
    ' RETURN:       Equation - Equation with hex numbers converted to integers
    ' ****************************************************************************
    Public Function EquationConvertHexNumbers(ByVal Equation As String) As String
        ' The whole equation is upper-cased and 0X is rewritten as &H, so both literal forms are
        ' handled alike and the caller gets upper-cased text back. Example: "0x1f+2" becomes
        ' "&H1F+2" before the literal is replaced by the Val32 result for "&H1F".
        Dim WorkString As String = Equation.ToUpper.Replace("0X", "&H")
        If WorkString.Contains("&H") = True Then
            Dim idxStart As Integer = -1 'Default to -1 to know if we got one during loop below or to process same idx value again
            Dim idx As Integer
            Dim StartNum As Boolean = False
            Dim EndIdx As Integer = -1
            ' Each pass converts the first remaining &H literal until none is left.
            Do While idxStart <> 0
                idxStart = InStr(WorkString, "&H")
                If idxStart > 0 Then
                    StartNum = False
                    EndIdx = -1
                    ' idxStart is the one-based position of "&", so idxStart + 1 is the zero-based
                    ' index of the first character after "&H".
                    For idx = idxStart + 1 To WorkString.Length - 1
                        If StartNum = False Then
                            If (WorkString.Substring(idx, 1) >= "0" AndAlso WorkString.Substring(idx, 1) <= "9") OrElse
                                (WorkString.Substring(idx, 1) >= "A" AndAlso WorkString.Substring(idx, 1) <= "F") Then
                                StartNum = True
                            End If
                        End If

                        If StartNum = True Then
                            If ((WorkString.Substring(idx, 1) < "0" OrElse WorkString.Substring(idx, 1) > "9") AndAlso
                            (WorkString.Substring(idx, 1) < "A" OrElse WorkString.Substring(idx, 1) > "F")) Then
                                EndIdx = idx - 1
                                Exit For
                            End If
                        End If
                    Next
                    ' EndIdx stays -1 when the digits run to the end of the string. The ElseIf
                    ' below then converts everything up to the end.
                    If StartNum = True AndAlso EndIdx > -1 Then
                        'Handle any numbers to d.ddd decimal places. Val32 will not process a number like FFF.1 (1/10th of a hex number - not possible)
                        If WorkString.Substring(EndIdx + 1, 1) = "." Then
                            ' The whole equation is replaced by this text, and EvaluateEquation
                            ' stops when it sees "Error" in it.
                            WorkString = "Error: Hex number with decimal point not allowed"
                            Exit Do
                        Else
                            Dim HexNum As String
                            ' HexNum keeps the "&H" prefix, e.g. "&H1F".
                            HexNum = WorkString.Substring(idxStart - 1, EndIdx - (idxStart - 1) + 1)
                            If (idxStart - 1) > 0 Then
                                WorkString = WorkString.Substring(0, idxStart - 1) & Val32(HexNum).ToString & WorkString.Substring(EndIdx + 1)
                            Else
                                'Need to do this line because if the Hex number starts at the beginning (idxstart - 1 = -1) then Substring fails
                                WorkString = Val32(HexNum).ToString & WorkString.Substring(EndIdx + 1)
                            End If
                        End If
                    ElseIf StartNum = True Then
                        Dim HexNum As String
                        HexNum = WorkString.Substring(idxStart - 1, WorkString.Length - (idxStart - 1))
                        WorkString = WorkString.Substring(0, idxStart - 1) & Val32(HexNum).ToString
                    Else
                        ' No hex digit follows, so no literal is left to convert.
                        Exit Do
                    End If
                End If
            Loop
        End If
        Return WorkString
    End Function
    ' ****************************************************************************
    'SUMMARY:       This function takes an equation and checks if the equation is
    '               an excel style equation ie: "512*(2*3)+7"
    ' INPUT:        Equation - String with the equation to evaluate
    ' RETURN:       Returns true of it is an excel style equation otherwise false
    ' ****************************************************************************
    Public Function CheckForExcelEquation(ByRef Equation As String) As Boolean
        Dim UseExcel As Boolean = False
        Equation.ToUpper.Split("="c)
        Dim test01 As String = Equation.ToUpper
        'Check if the equation is an excel style equation ie: "512*(2*3)+7"
        If test01.Contains("(") = True AndAlso test01.Contains(")") = True _
           AndAlso test01.Length > 4 Then
            'Instr is one based, not zero based - think of it as strings start at "1st" char, not 0th char
            Dim idxStart As Integer = InStr(test01, "(")
            ' idxStart - 2 is the zero-based index of the character before the "(" just found.
            ' Text holding both brackets counts as a formula only with a function name or an
            ' operator.
            If idxStart > 0 Then
                'If the character is not a space and not a number then it is a function
                'ie: ABC(a,d)
                If idxStart = 1 OrElse (test01.Substring(idxStart - 2, 1) <> " " AndAlso IsNumeric(test01.Substring(idxStart - 2, 1)) = False) Then
                    UseExcel = True
                ElseIf test01.Contains("+") = True OrElse test01.Contains("-") = True OrElse
                    test01.Contains("*") = True OrElse test01.Contains("/") = True OrElse
                    test01.Contains("^") = True OrElse test01.Contains("&") = True OrElse
                    test01.Contains("=") = True OrElse test01.Contains("<>") = True OrElse
                    test01.Contains("<") = True OrElse test01.Contains("<=") = True OrElse
                    test01.Contains(">") = True OrElse test01.Contains(">=") = True Then
                    'No function but there might be operators in the equation 
                    UseExcel = True
                End If
            End If
        Else
            'No functions with parameters- check if there are any math operations like +, -, *, /, ^
            If test01.Contains("+") = True OrElse test01.Contains("-") = True OrElse
                test01.Contains("*") = True OrElse test01.Contains("/") = True OrElse
                test01.Contains("^") = True Then UseExcel = True
        End If

        Return UseExcel
    End Function
    ''' <summary>
    ''' Appends one row per failure to a CSV in the startup folder, writing the header only when the
    ''' file does not yet exist. Each X value takes its own column, so rows vary in width.
    ''' Exceptions are swallowed.
    ''' </summary>
    Public Sub WriteEquationErrorReport(ByVal Equation As String, ByVal X() As String, ByVal ErrorMsg As String)

        Dim log As System.IO.TextWriter = Nothing
        Dim Filestream As System.IO.Stream = Nothing
        Dim Filename As String = "EquationErrorReport.csv"
        Dim DirectLabels As String = ""
        Dim csvTempStr As String = ""

        Try
            If System.IO.File.Exists(Application.StartupPath & "\" & Filename) = False Then
                DirectLabels = "Date,Time,Equation,Values(), ErrorMsg"
            End If

            Filestream = New System.IO.FileStream(Application.StartupPath & "\" & Filename, System.IO.FileMode.Append, System.IO.FileAccess.Write)

            log = New System.IO.StreamWriter(Filestream)
            If DirectLabels.Length > 0 Then log.WriteLine(DirectLabels)
            csvTempStr = Format(Now, "MM/dd/yyyy") & "," & Format(Now, "HH:mm:ss.fff") & "," & Replace(Equation, ",", ";") & ","

            If IsNothing(X) = True OrElse X.Length = 0 Then
                csvTempStr &= "None,"
            Else
                Dim idx As Integer
                For idx = 0 To X.Length - 1
                    If idx = X.Length - 1 Then
                        csvTempStr &= Replace(X(idx), ",", ";") & ","
                    Else
                        csvTempStr &= Replace(X(idx), ",", ";") & ": ,"
                    End If
                Next
            End If
            ' Commas become semicolons and line breaks are removed so the message stays in one
            ' field of one row.
            csvTempStr &= ErrorMsg.Replace(",", ";").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
            log.WriteLine(csvTempStr)

        Catch ex As Exception

        End Try
        ' Closing the writer first flushes its buffered text into the stream before the stream
        ' itself is closed.
        If IsNothing(log) = False Then
            log.Close()
        End If
        If IsNothing(Filestream) = False Then
            Filestream.Close()
        End If
    End Sub
    ' ****************************************************************************
    'SUMMARY:       This function takes a main msg and compares it with a list of 
    '               Fixed bytes msgs. If there is a match in the list that matches
    '               the main msg then it returns true, otherwise false
    ' INPUT:        MainMsg - String with the main msg 
    '               FixedByteMessages - String with the fixed bytes msgs delimited
    '                                   by ";"
    ' RETURN:       Returns true if the MainMsg matches one of the Fixed Bytes msgs,
    '               otherwise it returns false
    ' ****************************************************************************
    Public Function CheckFixedBytesForMatch(ByVal MainMsg As String, ByVal FixedBytesMessages As String) As Boolean
        ' Each ";"-separated pattern is compared byte by byte against the start of MainMsg. XX
        ' matches any byte, and MainMsg may be longer than the pattern. Example: "10 XX 3F"
        ' matches "10 A2 3F 00".
        Dim match As Boolean = False

        Try
            ' A Nothing argument throws here, and the Catch turns that into False.
            If MainMsg.Length > 0 AndAlso FixedBytesMessages.Length > 0 Then
                Dim FlBytes() As String = FixedBytesMessages.Split(";"c)
                Dim str As String
                For Each str In FlBytes
                    str = str.Trim
                    If str.Length > 0 Then
                        ' Bytes are split on single spaces, so a double space yields an empty
                        ' token that must match as well.
                        Dim strParseMainMsg() As String = MainMsg.Split(" "c)
                        Dim strParse() As String = str.Split(" "c)
                        If strParseMainMsg.Length >= strParse.Length Then
                            Dim isMatch As Boolean = True
                            For idx As Integer = 0 To strParse.Length - 1
                                'If we have a XX or xx value or if the current byte matchs the
                                'fixed byte, then we have a match
                                If strParse(idx).Trim.ToUpper <> UCase("XX") AndAlso
                                    strParseMainMsg(idx).Trim.ToUpper <> strParse(idx).Trim.ToUpper Then
                                    isMatch = False
                                    Exit For
                                End If
                            Next
                            If isMatch = True Then
                                match = True
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            match = False
        End Try

        Return match
    End Function
End Module
