' Loads a download command file into DWNFileCommands, reads and writes the control's ini settings,
' and runs the dialogs that change the unit's IP address and port. LoadDWNFile treats ";" lines as
' headers and other lines as hex transmit data, and collects bad lines into an error file that it
' opens in Notepad. LoadConfig and WriteConfig use the same key names; WriteConfig writes a
' temporary "~" file first and then hands it on with the real path. The two button handlers block
' re-entry with the button's highlight color, call SetIPAddress or SetIPPort, copy the result into
' unit (0, 0), rewrite the GARVIDEX config and set NetworkStateChangedFlg. Both dialog functions
' build a two-button, two-cell InputArray, show a MessageInput and pump events until it hides.
Option Compare Binary
Option Explicit On
Option Strict On

Partial Public Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl
#Region "Public DWN File Handling Methods"
    ''' <summary>
    ''' Parses FileName into DWNFileCommands and reports the outcome in the returned struct, where
    ''' Status shows how far it got and _Error holds any exception text.
    ''' </summary>
    Public Function LoadDWNFile(ByVal FileName As String) As ClassFileHandlerForLogs.FileOpenStatusStruct
        Dim Result As ClassFileHandlerForLogs.FileOpenStatusStruct = Nothing
        Result.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Unknown
        Result._Error = ""
        Dim TextFile As IO.TextReader = Nothing
        Dim Stream As IO.Stream = Nothing
        Dim line As String
        Dim ErrorList As New List(Of String)
        Dim LineCnt As Integer = 0
        Try
            Dim DWNFileCommand As DWNFileCommandStruct = Nothing
            'This Initializes DWNFileCommand
            DWNFileCommand.SetItem("", "", False)
            ' DWNFileCommands is cleared before anything else, so a missing or unopenable file
            ' leaves it empty and a file with bad lines keeps only the commands that passed.
            DWNFileCommands.Clear()
            Result.FileName = FileName
            If Not IO.File.Exists(Result.FileName) Then
                Result.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.DoesNotExist
                Exit Try
            End If
            ' Status is moved forward before each risky step, so an exception that jumps to Catch
            ' leaves the stage in place: LockedByOtherProcess while opening,
            ' UnhandledErrorDuringRead while reading.
            Result.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.LockedByOtherProcess
            Stream = New System.IO.FileStream(Result.FileName, IO.FileMode.Open, IO.FileAccess.Read)
            TextFile = New System.IO.StreamReader(Stream)
            Result.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.UnhandledErrorDuringRead
            ' The body runs before Peek is tested, so an empty file does one ReadLine that returns
            ' Nothing, and the test below skips it.
            Do
                line = TextFile.ReadLine
                ' LineCnt counts every physical line, blank and comment lines included, so the
                ' numbers in ErrorList match the file's own line positions.
                LineCnt = LineCnt + 1
                ' VB compares Nothing as the empty string here, so both end of file and blank
                ' lines are skipped.
                If line <> Nothing AndAlso line.Length > 0 Then
                    ' A line starting with ";" supplies the header text; any other non-blank line
                    ' is transmit data.
                    If line.Substring(0, 1) = ";" Then
                        'The Rest of the Line Goes into the Header of DWNFileCommand
                        DWNFileCommand.SetItem(line.Substring(1).Trim, "DoNotChangeText", False)
                    Else
                        ' Only the uppercase "0X" prefix and spaces are removed, so "0X01 0XA2"
                        ' becomes "01A2"; data lines pass True as the third argument where header
                        ' lines pass False.
                        DWNFileCommand.SetItem("DoNotChangeText", line.Replace("0X", "").Replace(" ", ""), True)
                    End If
                    ' The command is added and reset only once Valid is set; until then the next
                    ' line's SetItem call works on the same DWNFileCommand.
                    If DWNFileCommand.Valid Then
                        If DWNFileCommand.XmitData.Length > 0 Then
                            ' Real division is compared with integer division to test for an even
                            ' digit count: 6 hex digits give 3 = 3 and pass, while 7 give 3.5
                            ' against 3 and are logged as a mismatch.
                            If DWNFileCommand.XmitData.Length / 2 = DWNFileCommand.XmitData.Length \ 2 Then
                                'DWNFileCommand.XmitData needs to be converted to bytes
                                Dim XmitDataBytes() As Byte = Nothing
                                TesterCommonFunctions.ConvertHexStringToBytes(DWNFileCommand.XmitData, XmitDataBytes)
                                ' The hex text goes to bytes and back through
                                ' ConvertBytestoString, so the stored XmitData takes that
                                ' function's format, not the file's raw digits.
                                DWNFileCommand.XmitData = TesterCommonFunctions.ConvertBytestoString(XmitDataBytes, True, 0, -1, -1)
                                'Copy DWNFileCommand into DWNFileCommands.List
                                DWNFileCommands.Add(DWNFileCommand)
                            Else
                                ' A line with an odd digit count is not added, but loading goes on
                                ' so that all such lines are reported together.
                                ErrorList.Add("2 digit Hex Data Length Mismatch Error in Line: " & LineCnt.ToString & " NOT evenly divisable by 2")
                            End If
                        End If
                        DWNFileCommand.SetItem("", "", False)
                    End If
                End If
            Loop Until TextFile.Peek = -1
            ' Any logged line error makes the overall status ErrorDuringRead, even though the
            ' valid commands stay in DWNFileCommands.
            If ErrorList.Count > 0 Then
                ' GetUniqueFileName fills the <Guid> placeholder, so each failed load writes its
                ' own error file.
                Dim FileNameForErrorList As String = "DiagnosticAVTCMDMsgsErrors_<Guid>.~sv".Replace("<Guid>", TesterCommonFunctions.GetUniqueFileName)
                TesterCommonFunctions.SaveErrorListToCSVFile(FileNameForErrorList, ErrorList)
                ' The full path under Application.StartupPath is wrapped in quotes so folders with
                ' spaces open correctly in Notepad.
                Process.Start("NotePad.exe", """" & Application.StartupPath & "\" & FileNameForErrorList & """")
                Result.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.ErrorDuringRead
            Else
                Result.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success
            End If
        Catch ex As Exception
            ' Status keeps whichever stage value was set before the exception.
            Result._Error = ex.ToString
        End Try
        ' These closes come after the Try so they run on success, early exit and exception alike;
        ' closing the reader also closes the stream, and closing the stream again does nothing.
        If IsNothing(TextFile) = False Then TextFile.Close()
        If IsNothing(Stream) = False Then Stream.Close()
        Return Result
    End Function
#End Region
#Region "LoadConfig/WriteConfig Subs"
    ''' <summary>
    ''' Reads GARVIDEXControlConfig.ini from Application.StartupPath into Info, one "key = value"
    ''' per line; a missing file, or an exception partway, leaves unread Info fields at their
    ''' current values.
    ''' </summary>
    Public Sub LoadConfig()
        Dim TextFile As IO.TextReader = Nothing
        Dim Stream As IO.Stream = Nothing
        Dim line As String
        Dim strs() As String
        Dim ConfigFileName As String = ""
        Try
            ConfigFileName = "GARVIDEXControlConfig.ini"
            If Not IO.File.Exists(Application.StartupPath & "\" & ConfigFileName) Then Exit Try
            Stream = New System.IO.FileStream(Application.StartupPath & "\" & ConfigFileName, IO.FileMode.Open, IO.FileAccess.Read)
            TextFile = New System.IO.StreamReader(Stream)
            Do
                line = TextFile.ReadLine
                ' Lines without "=" or starting with ";" are skipped; a line that contains "=" is
                ' never empty, so Substring(0, 1) cannot fail here.
                If line <> Nothing AndAlso line.Contains("=") AndAlso line.Substring(0, 1) <> ";" Then
                    ' Because the split happens at every "=", only the text between the first and
                    ' second "=" is used as the value.
                    strs = line.Split(CChar("="))
                    For i As Integer = 0 To strs.Length - 1
                        'This eliminates spaces at either end of substrs
                        strs(i) = strs(i).Trim
                    Next
                    ' Keys are matched without regard to case by upper-casing both sides; unknown
                    ' keys are ignored.
                    If strs(0).ToUpper = UCase("GARVIDEXControl.sc1GARVIDEX.SplitterDistance") Then
                        Info.sc1GARVIDEX_SplitterDistance = CInt(TesterCommonFunctions.Val32(strs(1).Trim))
                    ElseIf strs(0).ToUpper = UCase("GARVIDEXControl.AVTDWNFileFolder") Then
                        Info.AVTDWNFileFolder = strs(1).Trim
                        Try
                            ' A configured folder that does not exist is replaced by AVTdwnFiles
                            ' under the startup path; the inner Try stops a malformed path from
                            ' ending the whole load.
                            If IO.Directory.Exists(Info.AVTDWNFileFolder) = False Then
                                Info.AVTDWNFileFolder = Application.StartupPath & "\AVTdwnFiles"
                            End If
                        Catch ex As Exception
                        End Try
                    ElseIf strs(0).ToUpper = UCase("GARVIDEXControl.AVTCMDLogFileFolder") Then
                        ' Unlike the DWN folder, this value is stored without checking that the
                        ' folder exists.
                        Info.AVTCMDLogFileFolder = strs(1).Trim
                    ElseIf strs(0).ToUpper = UCase("Info.ControlBackColorName") Then
                        Info.ControlBackColorName = strs(1).Trim
                    ElseIf strs(0).ToUpper = UCase("Info.SendOnConnect") Then
                        ' Only "true", in any case, turns SendOnConnect on; any other value,
                        ' including an empty one, turns it off.
                        If "TRUE" = strs(1).Trim.ToUpper Then
                            Info.SendOnConnect = True
                        Else
                            Info.SendOnConnect = False
                        End If
                    End If
                End If
            Loop Until TextFile.Peek = -1
        Catch ex As Exception

        End Try
        ' Closed after the Try for the same reason as in LoadDWNFile.
        If IsNothing(TextFile) = False Then TextFile.Close()
        If IsNothing(Stream) = False Then Stream.Close()
    End Sub
    ''' <summary>
    ''' Writes every key LoadConfig reads, each after a ";" note that LoadConfig skips, so the file
    ''' round-trips; for example, SendOnConnect True is written as "True" and read back through the
    ''' upper-case "TRUE" test.
    ''' </summary>
    Public Sub WriteConfig()
        Dim Success As Boolean = False
        Dim TextFile As IO.TextWriter = Nothing
        Dim Stream As IO.Stream = Nothing
        Dim line As String
        Dim ConfigFileName As String = ""
        Try
            ConfigFileName = "GARVIDEXControlConfig.ini"
            ' New content goes to a "~"-prefixed file in the startup folder, and FileMode.Create
            ' truncates any copy left from before.
            Stream = New System.IO.FileStream(Application.StartupPath & "\" & "~" & ConfigFileName, IO.FileMode.Create, IO.FileAccess.Write)
            TextFile = New System.IO.StreamWriter(Stream)
            line = ";This specifies sc1GARVIDEX.SplitterDistance Default: " & 340.ToString
            TextFile.WriteLine(line)
            ' The live sc1GARVIDEX.SplitterDistance is written rather than
            ' Info.sc1GARVIDEX_SplitterDistance, so the saved value is the current splitter even
            ' when SplitterMoved did not record it.
            line = "GARVIDEXControl.sc1GARVIDEX.SplitterDistance = " & sc1GARVIDEX.SplitterDistance.ToString
            TextFile.WriteLine(line)
            line = ";This specifies GARVIDEX DWN File Folder Default: " & Application.StartupPath & "\" & "AVTdwnFiles"
            TextFile.WriteLine(line)
            line = "GARVIDEXControl.AVTDWNFileFolder = " & Info.AVTDWNFileFolder.ToString
            TextFile.WriteLine(line)
            line = ";This specifies GARVIDEX CMD Log File Folder Default: " & "AVTCMDLogFiles"
            TextFile.WriteLine(line)
            line = "GARVIDEXControl.AVTCMDLogFileFolder = " & Info.AVTCMDLogFileFolder.ToString
            TextFile.WriteLine(line)
            line = ";This specifies the back color name for the control Default: Wheat"
            TextFile.WriteLine(line)
            line = "Info.ControlBackColorName = " & Info.ControlBackColorName
            TextFile.WriteLine(line)
            line = ";This specifies the SendOnConnect state for InitializeGARVIDEX Default: " & True.ToString
            TextFile.WriteLine(line)
            line = "Info.SendOnConnect = " & Info.SendOnConnect.ToString
            TextFile.WriteLine(line)
            ' Success is set only after the last entry is written, so a failure partway never
            ' reaches the real config file.
            Success = True
        Catch ex As Exception
        End Try
        ' The writer is closed first so that its buffered text is flushed into the temporary file
        ' before the two files are compared.
        If IsNothing(TextFile) = False Then TextFile.Close()
        If IsNothing(Stream) = False Then Stream.Close()
        If Success = True Then
            'Copy contents from Config File to Save File
            Dim FileNameSave As String = Application.StartupPath & "\" & "~" & ConfigFileName
            Dim FileName As String = Application.StartupPath & "\" & ConfigFileName
            Dim Status As TestForm.PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct = Nothing
            ' The temporary file and the real config path are both passed to
            ' CompareIfFilesContentsAreTheSameAndSaveIfNot.
            TesterCommonFunctions.CompareIfFilesContentsAreTheSameAndSaveIfNot(FileNameSave, FileName, Status)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' This is the event that is raised when the Horizontal Splitter is moved
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub sc1GARVIDEX_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles sc1GARVIDEX.SplitterMoved
        ' The splitter position is recorded only when GARVIDEX_SplitterDistanceEnabled is set.
        If TestForm.MachInfo.GARVIDEX_SplitterDistanceEnabled Then
            Info.sc1GARVIDEX_SplitterDistance = sc1GARVIDEX.SplitterDistance
        End If
    End Sub

    ''' <summary>
    ''' The highlight color marks the handler as busy, which matters because SetIPAddress pumps
    ''' Application.DoEvents and another click can arrive while its dialog is open.
    ''' </summary>
    Private Sub btnSetIPAddress_Click(sender As Object, e As EventArgs) Handles btnSetIPAddress.Click
        If btnSetIPAddress.BackColor = TesterParameters.btnHighLight Then Exit Sub
        ' With no GARVIDEX units configured, there is no unit (0, 0) to update.
        If ClassGARVIDEX.Configuration.GARVIDEXCnt <= 0 Then Exit Sub
        btnSetIPAddress.BackColor = TesterParameters.btnHighLight
        ' Update repaints the button at once, so the highlight shows before the dialog holds this
        ' handler.
        btnSetIPAddress.Update()
        ' The current address of unit (0, 0) seeds the dialog; on Cancel the same address comes
        ' back and the config is still rewritten with it.
        ClassGARVIDEX.Configuration.IpAddresses = SetIPAddress(_GARVIDEXClass.GetGARVIDEXIpAddress(0, 0))
        ClassGARVIDEX.Configuration.GARVIDEX(0, 0).IPAddress = ClassGARVIDEX.Configuration.IpAddresses
        If TestForm.TestInfo.AppFlags.MultipleInstance = False Then
            ' The saved copy is updated only when the application is not running as one of
            ' multiple instances.
            ClassGARVIDEX.Configuration.IpAddressesSaved = ClassGARVIDEX.Configuration.IpAddresses
        End If
        _GARVIDEXClass.WriteGARVIDEXConfig()
        ' Set after the config is written, to flag that the network settings changed.
        ClassGARVIDEX.Configuration.NetworkStateChangedFlg = True
        btnSetIPAddress.BackColor = TesterParameters.btnUnHighLight
        btnSetIPAddress.Update()
    End Sub

    ''' <summary>
    ''' Shows an IP address dialog seeded with IPAddress and returns the accepted, normalized
    ''' address, or IPAddress unchanged on Cancel; the outer loop rebuilds the whole dialog for each
    ''' retry so that a new Msg is shown.
    ''' </summary>
    Public Function SetIPAddress(ByVal IPAddress As String) As String
        Dim MsgTitle As String = "Enter IP Address"
        Dim Msg As String = "Format: #.#.#.# (# Range : 0 to 255)"
        Dim InputArray As SpreadSheetInput.InfoStruct.InputArrayStruct = Nothing
        Dim Row As SpreadSheetInput.InfoStruct.SpreadSheetStruct.RowStruct = Nothing
        Dim Column As SpreadSheetInput.InfoStruct.SpreadSheetStruct.ColumnStruct = Nothing
        Dim Cell As SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct = Nothing
        Dim Retry As Boolean = False
        ' Initialize runs once; each pass of the outer loop reapplies every setting to the same
        ' InputArray.
        InputArray.Initialize()
        Do
            Retry = False
            ' The message area shows Msg, which holds the error text on a retry.
            InputArray.Message.Settings(True, 120, SizeType.Absolute, TesterParameters.ControlLight.Name, Color.Black.Name, True)
            InputArray.Message.Text.Settings("Microsoft Sans Serif", 12, True, False, False, Msg)

            ' The control area holds the buttons, with Ok in row 0 and Cancel in row 1, both in
            ' column 0; the result checks below depend on that layout.
            InputArray.Controls.Settings(True, 135, SizeType.Absolute, 1.0F, 2, 2)
            InputArray.Controls.Array.Settings(True, 0, 0, 0, 0, False, Nothing)

            'Settings for Button(s)
            'Button Row 0
            InputArray.Controls.Array.ActiveRowIdx = -1
            InputArray.Controls.Array.ActiveRowIdx += 1
            InputArray.Controls.Array.ActiveColumnIdx = 0
            ' Before each SetRow, SetColumn or SetCell with -1, Settings is given the active row
            ' and column indices plus one, so the sizes passed cover the active position.
            InputArray.Controls.Array.Settings(False, InputArray.Controls.Array.ActiveRowIdx + 1, InputArray.Controls.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
            'Row Specific Settings
            Row.Settings(GARVIDEXIpAddressSpreadRowTextHeight)
            InputArray.Controls.Array.SetRow(-1, Row)
            'Column Specific Settings
            Column.Settings(120)
            InputArray.Controls.Array.SetColumn(-1, Column)
            'Cell Specific Settings
            Cell.Settings(SpreadSheetInput.InfoStruct.Categories.None, SpreadSheetInput.InfoStruct.CellTypes.Button, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
            Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Ok", "", "", False, False, "", "", "")
            Cell.Operation.Settings(SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.OK, True, Nothing)
            InputArray.Controls.Array.SetCell(-1, -1, Cell)
            'Button Row 1
            InputArray.Controls.Array.ActiveRowIdx += 1
            InputArray.Controls.Array.ActiveColumnIdx = 0
            InputArray.Controls.Array.Settings(False, InputArray.Controls.Array.ActiveRowIdx + 1, InputArray.Controls.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
            'Row Specific Settings
            Row.Settings(GARVIDEXIpAddressSpreadRowTextHeight)
            InputArray.Controls.Array.SetRow(-1, Row)
            'Column Specific Settings
            Column.Settings(120)
            InputArray.Controls.Array.SetColumn(-1, Column)
            'Cell Specific Settings
            Cell.Settings(SpreadSheetInput.InfoStruct.Categories.None, SpreadSheetInput.InfoStruct.CellTypes.Button, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
            Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Cancel", "", "", False, False, "", "", "")
            Cell.Operation.Settings(SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Cancel, True, Nothing)
            InputArray.Controls.Array.SetCell(-1, -1, Cell)

            'Settings for Edit
            InputArray.Edit.Settings(True, 135, SizeType.Absolute, 1.0F, 0, 1)
            ' The edit area is one row: column 0 is the "IP Address:" label and column 1 is the
            ' text cell read back as Cells(0, 1).
            InputArray.Edit.Array.Settings(True, 0, 0, 0, 0, False, Nothing)
            InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
            'Row Specific Settings
            InputArray.Edit.Array.ActiveRowIdx = -1
            InputArray.Edit.Array.ActiveRowIdx += 1
            InputArray.Edit.Array.ActiveColumnIdx = 0
            InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
            ' Row still holds the GARVIDEXIpAddressSpreadRowTextHeight setting from the button
            ' rows.
            InputArray.Edit.Array.SetRow(-1, Row)
            'Column Specific Settings
            Column.Settings(120)
            InputArray.Edit.Array.SetColumn(-1, Column)
            'Cell Specific Settings
            Cell.Settings(SpreadSheetInput.InfoStruct.Categories.None, SpreadSheetInput.InfoStruct.CellTypes.Text, TesterParameters.TextHeading.Name, Color.Black.Name, 1, 1, "", True, False, "", "Red", False, False, False)
            Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "IP Address:", "", "", False, False, "", "", "")
            Cell.Operation.Settings(0, False, Nothing)
            InputArray.Edit.Array.SetCell(-1, -1, Cell)
            InputArray.Edit.Array.ActiveColumnIdx += 1
            InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
            Column.Settings(250)
            InputArray.Edit.Array.SetColumn(-1, Column)
            Cell.Settings(SpreadSheetInput.InfoStruct.Categories.None, SpreadSheetInput.InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
            ' The text cell starts with IPAddress, which changes only after a valid entry, so a
            ' retry shows the previous address again rather than the rejected text.
            Cell.Text.Settings("Microsoft Sans Serif", 10, False, False, False, 2, 1, IPAddress, IPAddress, "", False, False, "", "", "")
            Cell.Operation.Settings(0, False, Nothing)
            InputArray.Edit.Array.SetCell(-1, -1, Cell)
            Do
                ' A new MessageInput is created on each pass, and Show does not block, so the
                ' DoEvents loop keeps the UI running while waiting here until the dialog hides.
                Dim msgX As MessageInput = New MessageInput(InputArray, MsgTitle, 220, 600, False, False, False)
                msgX.Show()
                Do
                    Application.DoEvents()
                Loop Until msgX.Visible = False
                ' A negative row or column means no button was recorded, so the inner loop shows
                ' the dialog again.
                If msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedRow >= 0 AndAlso msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedColumn >= 0 Then
                    If msgX.info.SpreadInput.Info.InputArray.Controls.Array.Cells(msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedRow, msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedColumn).Operation.Activated Then
                        ' Row 0, column 0 is Ok, so the entered text is checked before it is
                        ' accepted.
                        If msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedRow = 0 AndAlso msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedColumn = 0 Then
                            Dim Err As Boolean = False
                            If msgX.info.SpreadInput.Info.InputArray.Edit.Array.Cells(0, 1).Text.Value.Current.Trim.Length > 0 Then
                                Dim Segments() As String = msgX.info.SpreadInput.Info.InputArray.Edit.Array.Cells(0, 1).Text.Value.Current.Split(CChar("."))
                                ' The entry needs exactly four dot-separated parts, each numeric
                                ' and from 0 to 255; "192.168.1" has three parts and is rejected.
                                If Segments.Length = 4 Then
                                    For x As Integer = 0 To Segments.Length - 1 Step 1
                                        If Not ((IsNumeric(Segments(x)) AndAlso (Val(Segments(x)) >= 0 AndAlso Val(Segments(x)) <= 255))) Then
                                            Err = True
                                            Exit For
                                        End If
                                    Next
                                    If Err = False Then IPAddress = Val(Segments(0)).ToString & "." & Val(Segments(1)).ToString & "." & Val(Segments(2)).ToString & "." & Val(Segments(3)).ToString
                                Else
                                    'Error Message
                                    Err = True
                                End If
                            Else
                                'Error Message
                                Err = True
                            End If
                            If Err = False Then
                                Exit Do
                            Else
                                Msg = "An IpAddress is not set in the correct notation or" & Environment.NewLine
                                Msg &= "a number entry is invalid." & Environment.NewLine
                                Msg &= "Format: #.#.#.# (# Range : 0 to 255)"
                                ' Retry makes the outer loop rebuild the dialog with this error
                                ' message, after the Exit Do below leaves the inner loop.
                                Retry = True
                            End If
                        ElseIf (msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedRow = 1 AndAlso msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedColumn = 0) Then
                            'Nothing To Do
                            Exit Do
                        End If
                    Else
                        'ButtonCell was not activated
                        Exit Do
                    End If
                    ' Any other activated button also ends the dialog, leaving IPAddress
                    ' unchanged.
                    Exit Do
                End If
                Msg = "Format: #.#.#.# (# Range : 0 to 255)"
            Loop
        Loop While Retry
        Return IPAddress
    End Function

    ''' <summary>
    ''' Uses the same busy-color guard as btnSetIPAddress_Click, because SetIPPort also pumps
    ''' DoEvents.
    ''' </summary>
    Private Sub btnIPPort_Click(sender As Object, e As EventArgs) Handles btnIPPort.Click
        If btnIPPort.BackColor = TesterParameters.btnHighLight Then Exit Sub
        If ClassGARVIDEX.Configuration.GARVIDEXCnt <= 0 Then Exit Sub
        btnIPPort.BackColor = TesterParameters.btnHighLight
        btnIPPort.Update()
        ' SetIPPort returns the current port unchanged on Cancel.
        ClassGARVIDEX.Configuration.IPPort = SetIPPort(ClassGARVIDEX.Configuration.IPPort)
        ' The port dialog does not change the address. This copies the stored address and the new
        ' port into unit (0, 0), whose values the connection uses, before the config is written.
        ClassGARVIDEX.Configuration.GARVIDEX(0, 0).IPAddress = ClassGARVIDEX.Configuration.IpAddresses
        ClassGARVIDEX.Configuration.GARVIDEX(0, 0).IPPort = ClassGARVIDEX.Configuration.IPPort
        If TestForm.TestInfo.AppFlags.MultipleInstance = False Then
            ClassGARVIDEX.Configuration.IpAddressesSaved = ClassGARVIDEX.Configuration.IpAddresses
        End If
        _GARVIDEXClass.WriteGARVIDEXConfig()
        ClassGARVIDEX.Configuration.NetworkStateChangedFlg = True
        btnIPPort.BackColor = TesterParameters.btnUnHighLight
        btnIPPort.Update()
    End Sub

    ''' <summary>
    ''' Shows a port dialog seeded with IPPort and returns the number entered on Ok, or IPPort on
    ''' Cancel; unlike SetIPAddress it has no retry loop.
    ''' </summary>
    Public Function SetIPPort(ByVal IPPort As Integer) As Integer
        Dim MsgTitle As String = "Enter IP Port"
        Dim Msg As String = "Range : (10001 to 10004)"
        Dim InputArray As SpreadSheetInput.InfoStruct.InputArrayStruct = Nothing
        Dim Row As SpreadSheetInput.InfoStruct.SpreadSheetStruct.RowStruct = Nothing
        Dim Column As SpreadSheetInput.InfoStruct.SpreadSheetStruct.ColumnStruct = Nothing
        Dim Cell As SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct = Nothing
        ' The layout matches SetIPAddress: Ok at controls (0, 0), Cancel at (1, 0), and the edit
        ' text cell at Edit.Array.Cells(0, 1).
        InputArray.Initialize()
        InputArray.Message.Settings(True, 120, SizeType.Absolute, TesterParameters.ControlLight.Name, Color.Black.Name, True)
        InputArray.Message.Text.Settings("Microsoft Sans Serif", 12, True, False, False, Msg)

        InputArray.Controls.Settings(True, 135, SizeType.Absolute, 1.0F, 2, 2)
        InputArray.Controls.Array.Settings(True, 0, 0, 0, 0, False, Nothing)

        'Settings for Button(s)
        'Button Row 0
        InputArray.Controls.Array.ActiveRowIdx = -1
        InputArray.Controls.Array.ActiveRowIdx += 1
        InputArray.Controls.Array.ActiveColumnIdx = 0
        InputArray.Controls.Array.Settings(False, InputArray.Controls.Array.ActiveRowIdx + 1, InputArray.Controls.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        'Row Specific Settings
        Row.Settings(GARVIDEXIpAddressSpreadRowTextHeight)
        InputArray.Controls.Array.SetRow(-1, Row)
        'Column Specific Settings
        Column.Settings(120)
        InputArray.Controls.Array.SetColumn(-1, Column)
        'Cell Specific Settings
        Cell.Settings(SpreadSheetInput.InfoStruct.Categories.None, SpreadSheetInput.InfoStruct.CellTypes.Button, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Ok", "", "", False, False, "", "", "")
        Cell.Operation.Settings(SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.OK, True, Nothing)
        InputArray.Controls.Array.SetCell(-1, -1, Cell)
        'Button Row 1
        InputArray.Controls.Array.ActiveRowIdx += 1
        InputArray.Controls.Array.ActiveColumnIdx = 0
        InputArray.Controls.Array.Settings(False, InputArray.Controls.Array.ActiveRowIdx + 1, InputArray.Controls.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        'Row Specific Settings
        Row.Settings(GARVIDEXIpAddressSpreadRowTextHeight)
        InputArray.Controls.Array.SetRow(-1, Row)
        'Column Specific Settings
        Column.Settings(120)
        InputArray.Controls.Array.SetColumn(-1, Column)
        'Cell Specific Settings
        Cell.Settings(SpreadSheetInput.InfoStruct.Categories.None, SpreadSheetInput.InfoStruct.CellTypes.Button, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "Cancel", "", "", False, False, "", "", "")
        Cell.Operation.Settings(SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Cancel, True, Nothing)
        InputArray.Controls.Array.SetCell(-1, -1, Cell)

        'Settings for Edit
        InputArray.Edit.Settings(True, 135, SizeType.Absolute, 1.0F, 0, 1)
        InputArray.Edit.Array.Settings(True, 0, 0, 0, 0, False, Nothing)
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        'Row Specific Settings
        InputArray.Edit.Array.ActiveRowIdx = -1
        InputArray.Edit.Array.ActiveRowIdx += 1
        InputArray.Edit.Array.ActiveColumnIdx = 0
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        InputArray.Edit.Array.SetRow(-1, Row)
        'Column Specific Settings
        Column.Settings(120)
        InputArray.Edit.Array.SetColumn(-1, Column)
        'Cell Specific Settings
        Cell.Settings(SpreadSheetInput.InfoStruct.Categories.None, SpreadSheetInput.InfoStruct.CellTypes.Text, TesterParameters.TextHeading.Name, Color.Black.Name, 1, 1, "", True, False, "", "Red", False, False, False)
        Cell.Text.Settings("Microsoft Sans Serif", 8.25, False, False, False, 2, 1, "IP Address:", "", "", False, False, "", "", "")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)
        InputArray.Edit.Array.ActiveColumnIdx += 1
        InputArray.Edit.Array.Settings(False, InputArray.Edit.Array.ActiveRowIdx + 1, InputArray.Edit.Array.ActiveColumnIdx + 1, 0, 0, False, Nothing)
        Column.Settings(250)
        InputArray.Edit.Array.SetColumn(-1, Column)
        Cell.Settings(SpreadSheetInput.InfoStruct.Categories.None, SpreadSheetInput.InfoStruct.CellTypes.Text, Color.White.Name, Color.Black.Name, 1, 1, "", False, False, "", "Red", False, False, False)
        ' The text cell is seeded with the current port and is also given True, True, "10001",
        ' "10004" and "0", the same bounds shown in Msg.
        Cell.Text.Settings("Microsoft Sans Serif", 10, False, False, False, 2, 1, IPPort.ToString, IPPort.ToString, "", True, True, "10001", "10004", "0")
        Cell.Operation.Settings(0, False, Nothing)
        InputArray.Edit.Array.SetCell(-1, -1, Cell)
        Do
            Dim msgX As MessageInput = New MessageInput(InputArray, MsgTitle, 220, 600, False, False, False)
            msgX.Show()
            Do
                Application.DoEvents()
            Loop Until msgX.Visible = False
            ' A negative row or column means no button was recorded, so the dialog is shown again.
            If msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedRow >= 0 AndAlso msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedColumn >= 0 Then
                If msgX.info.SpreadInput.Info.InputArray.Controls.Array.Cells(msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedRow, msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedColumn).Operation.Activated Then
                    If msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedRow = 0 AndAlso msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedColumn = 0 Then
                        ' Val reads the leading numeric part, so "10003" gives 10003 and empty
                        ' text gives 0, and the value is returned as read.
                        IPPort = CInt(Val(msgX.info.SpreadInput.Info.InputArray.Edit.Array.Cells(0, 1).Text.Value.Current))
                        Exit Do
                    ElseIf (msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedRow = 1 AndAlso msgX.info.SpreadInput.Info.InputArray.Controls.ActivatedColumn = 0) Then
                        'Nothing To Do
                        Exit Do
                    End If
                Else
                    'ButtonCell was not activated
                    Exit Do
                End If
                ' Any other activated button ends the dialog with IPPort unchanged.
                Exit Do
            End If
            Msg = "Range : 10001 to 10004)"
        Loop
        Return IPPort
    End Function
End Class
