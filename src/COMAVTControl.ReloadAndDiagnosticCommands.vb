' Reloads the COM diagnostic panel of this user control and maps a chosen port name onto the test
' hardware. Reload resets the DUT selection and applies configuration defaults around the config
' file load and save. It then fills the transmit object list and loads the diagnostic command
' table from a CSV in the startup folder, creating that table from built-in defaults when the file
' is absent. Finally it syncs the float and CR/LF checkboxes and starts the update thread. The
' table in DiagnosticCOMCommands is filled by LoadDiagnosticCOMMsgs or
' SetupDiagnosticCOMCommandsDefault, and SetupcbDiagnosticCOMMsgForPortName filters it by port and
' records which AVT and CAN or LIN port the name belongs to.
Imports System.IO
Imports System.IO.Ports
Imports SoldaBex.GARVIDEXDetailsDisplay
Imports SoldaBex.ClassGARVIDEXPortGARVIDEXSingleCommands
Imports SoldaBex.ClassFileHandlerForLogs
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports USBCANParameters.ClassUSBCAN

Partial Public Class COMAVTControl
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Puts the control back at DUT 0, offset 0, and rebuilds configuration, command table and
    ''' checkboxes in that order. SetupcbDiagnosticCOMMsgForPortName later reads the _DUTidx and
    ''' DiagnosticCOMCommands values left here.
    ''' </summary>
    Public Sub Reload(Reloadflg As Boolean)
        _DUTidx = 0
        _GARVIDEXOffsetOfDUTIdx = 0

        ' ----------------------------------------------------------------------------------------------
        ' Load the Configuration based using the information in the xml file.
        ' ----------------------------------------------------------------------------------------------
        Configuration.UpdateCOMMaxRows = 200
        Configuration.UpdateCOMThreadSleepTime = 0.1
        Configuration.FloatByteOffset = 0
        Configuration.FloatReverseByteOrder = False
        Configuration.RemoveCRLF = False
        Configuration.ControlBackColorName = "Thistle"
        ' -1 is the same no-match value SetupcbDiagnosticCOMMsgForPortName stores when a port name
        ' matches nothing.
        Configuration.FoundGARVIDEXIdx = -1
        Configuration.FoundGARVIDEXOffsetOfDUTIdx = -1
        Configuration.FoundAVTCANPortIdx = -1
        Configuration.LogFolderName = ""
        Configuration.LogFolderNameSaved = ""
        Configuration.LogFilename = ""
        Configuration.LogFilenameSaved = ""
        ' The assignments above run before LoadConfigInformationFile, so they are the values in
        ' place for any setting the load does not assign, and the save below writes whatever the
        ' load left.
        LoadConfigInformationFile()
        ' ----------------------------------------------------------------------------------------------
        ' Set to Defaults and Save the configuration to the xml file.
        ' ----------------------------------------------------------------------------------------------
        SaveConfigInformationFile()
        cbXmitObjectNumber.Items.Clear()
        ' Hex gives upper-case digits without padding, so the list holds "0" to "9" then "A" to
        ' "F", 16 entries in all.
        For IDX As Integer = 0 To 15 Step 1
            cbXmitObjectNumber.Items.Add(Hex(IDX))
        Next

        Dim lFileStatus As FileOpenStatusStruct
        lFileStatus = New FileOpenStatusStruct
        lFileStatus = LoadDiagnosticCOMMsgs()
        ' A missing file is not treated as an error: the built-in command set is created, written
        ' out and read back, so the array ends up as read from the file just written.
        If lFileStatus.Status = FileOpenStatusStruct.FileOpenStatus.DoesNotExist Then
            SetupDiagnosticCOMCommandsDefault()
            WriteDiagnosticCOMMsgsDefault()
            LoadDiagnosticCOMMsgs()
        ElseIf lFileStatus.Status <> FileOpenStatusStruct.FileOpenStatus.Success Then
            ' _Error is filled only when LoadDiagnosticCOMMsgs caught an exception, for example
            ' when opening throws and the status stays LockedByOtherProcess. For ErrorDuringRead
            ' the loader has already written its own error file and opened Notepad, so _Error is
            ' empty here and only the message box follows.
            If lFileStatus._Error.Length > 0 Then
                Dim ErrorList = New List(Of String)
                ErrorList.Add(lFileStatus._Error)
                ' The <Guid> token is replaced with the result of GetUniqueFileName, the same
                ' naming the loader uses for its column-count error file.
                Dim lErrorFileName = "DiagnosticCOMAVTmsgsErrors_<Guid>.~sv".Replace("<Guid>", TesterCommonFunctions.GetUniqueFileName())
                TesterCommonFunctions.SaveErrorListToCSVFile(lErrorFileName, ErrorList)
                Process.Start("NotePad.exe", System.Windows.Forms.Application.StartupPath & "\" & lErrorFileName)
            End If
            MessageBox.Show("Error: " & lFileStatus.Status.ToString & Environment.NewLine & Environment.NewLine & _
                            "See Notepad for further Error information.", _
                            "Error Opening File: " + lFileStatus.FileName.ToString, _
                            MessageBoxButtons.OK, MessageBoxIcon.Hand)

        End If

        FormatDisplayCOMSpreadSpreadSheet()

        ' These controls show Configuration as it stands after the load and save above, not
        ' necessarily the defaults assigned at the top.
        tbByteOffset.Text = Configuration.FloatByteOffset.ToString
        If Configuration.FloatReverseByteOrder = True Then
            cbFloatReverseByteOrder.CheckState = CheckState.Checked
        Else
            cbFloatReverseByteOrder.CheckState = CheckState.Unchecked
        End If

        If Configuration.RemoveCRLF = True Then
            cbRemoveCRLF.CheckState = CheckState.Checked
        Else
            cbRemoveCRLF.CheckState = CheckState.Unchecked
        End If

        ' UpdateComThreadHandler runs on a new thread, started on each call to Reload once the
        ' command table and spreadsheet are set up.
        UpdateComThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf UpdateComThreadHandler))
        UpdateComThread.Start()

        'Is there anything to test within the program?  If not, then allow ONLY Config screen to be displayed.
        If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 Then
            SetCOMEnDis(False)
        End If

    End Sub

    ''' <summary>
    ''' Fills cbDiagnosticCOMMsg with the names of valid commands for PortName and stores in
    ''' Configuration where that port lives for the DUT in _DUTidx. Example: "CAN1 (Disabled)"
    ''' becomes "CAN1", lists "CAN1 11bit ID Example" and "CAN1 29bit ID Example" from the default
    ''' table, and would also match a hardware port named "can1", since every comparison upper-cases
    ''' both sides.
    ''' </summary>
    Public Sub SetupcbDiagnosticCOMMsgForPortName(PortName As String)
        Dim lDutIdx As Integer = -1
        Dim lGARVIDEXIdx As Integer = -1
        Dim lCANPortIdx As Integer = -1
        Dim lLINPortIdx As Integer = -1

        ' The "(Disabled)" suffix is stripped so the name can compare equal to the command table
        ' and hardware port names.
        PortName = PortName.Replace("(Disabled)", "").Trim()
        cbDiagnosticCOMMsg.Items.Clear()
        cbDiagnosticCOMMsg.Text = ""

        ' The array is Nothing when the loader accepted no line or failed before accepting one;
        ' the list then stays empty.
        If IsNothing(DiagnosticCOMCommands) = False Then

            For IDX As Integer = 0 To (DiagnosticCOMCommands.Length - 1) Step 1
                ' Every entry built by the loader and by the defaults has Valid set to True.
                If DiagnosticCOMCommands(IDX).Valid = True Then
                    If PortName.ToUpper = DiagnosticCOMCommands(IDX).PortName.ToUpper Then
                        cbDiagnosticCOMMsg.Items.Add(DiagnosticCOMCommands(IDX).Name)
                    End If
                End If
            Next
        End If

        lDutIdx = -1
        lCANPortIdx = -1
        lLINPortIdx = -1
        ' An _DUTidx below GARVIDEXCnt selects a regular DUT, searched across its NoOfAVTsPerDut
        ' AVTs; higher values go to the extra-AVT branch.
        If (_DUTidx < ClassGARVIDEX.Configuration.GARVIDEXCnt) Then
            For GARVIDEXIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1 Step 1
                For CANPortIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfCANPortsPerGARVIDEX - 1 Step 1
                    If PortName.ToUpper = ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXIdx).CAN(CANPortIdx).PortName.ToUpper Then
                        lDutIdx = _DUTidx
                        lGARVIDEXIdx = GARVIDEXIdx
                        lCANPortIdx = CANPortIdx
                        ' Exit For leaves only the port loop while the GARVIDEX loop keeps going,
                        ' so when two AVTs of this DUT share a port name the last one found
                        ' wins.
                        Exit For
                    End If
                Next
            Next

            ' LIN ports are searched only when no CAN port matched, so a name used by both reports
            ' the CAN port. At most one of FoundAVTCANPortIdx and FoundAVTLINPortIdx ends
            ' non-negative.
            If (lCANPortIdx = -1) Then
                For GARVIDEXIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1 Step 1
                    For LINPortIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfLINPortsPerGARVIDEX - 1 Step 1
                        If PortName.ToUpper = ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXIdx).LIN(LINPortIdx).PortName.ToUpper Then
                            lDutIdx = _DUTidx
                            lGARVIDEXIdx = GARVIDEXIdx
                            lLINPortIdx = LINPortIdx
                            ' As in the CAN search, only the inner loop is left here, so a
                            ' later GARVIDEX with the same LIN port name overrides an earlier
                            ' match.
                            Exit For
                        End If
                    Next
                Next

            End If
        Else
            ' Indexes at or above GARVIDEXCnt address the extra AVTs: with GARVIDEXCnt = 2 and _DUTidx =
            ' 3, IIdx is 1. On this path lDutIdx and lLINPortIdx stay -1, so FoundGARVIDEXIdx is -1
            ' even when a CAN port matches.
            Dim IIdx As Integer = _DUTidx - ClassGARVIDEX.Configuration.GARVIDEXCnt
            For CANPortIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfCANPortsPerExtraGARVIDEX - 1 Step 1
                If PortName.ToUpper = ClassGARVIDEX.Configuration.GARVIDEXExtra(IIdx).CAN(CANPortIdx).PortName.ToUpper Then
                    lGARVIDEXIdx = -1
                    lCANPortIdx = CANPortIdx
                    Exit For
                End If
            Next
        End If

        ' The colour follows the combo's current selection, not the PortName argument. UCase makes
        ' the literal "DISABLED)", which the upper-cased item text contains whenever it carries
        ' the "(Disabled)" suffix.
        If cbCOMPortName.SelectedItem.ToString().Trim.ToUpper.Contains(UCase("Disabled)")) = False Then
            cbCOMPortName.BackColor = TesterParameters.TextNormal
        Else
            cbCOMPortName.BackColor = TesterParameters.TextWarning
        End If

        ' All four results are written on every call, so a name that matches nothing sets all of
        ' them to -1.
        Configuration.FoundGARVIDEXIdx = lDutIdx
        Configuration.FoundGARVIDEXOffsetOfDUTIdx = lGARVIDEXIdx
        Configuration.FoundAVTCANPortIdx = lCANPortIdx
        Configuration.FoundAVTLINPortIdx = lLINPortIdx
    End Sub


    '============================================================================
    'GroupBox paint event removes the border / frame from splitpanel control
    '============================================================================
    Private Sub gbCOMControls_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles gbCOMControls.Paint
        ' Paints the border of the group box.
        DrawGroupBox(CType(sender, GroupBox), e.Graphics, Color.Black, Color.Black)
    End Sub

    ''' <summary>
    ''' Same frame as gbCOMControls, drawn through DrawGroupBox with black caption and border.
    ''' </summary>
    Private Sub gbCOMMsg_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles gbCOMMsg.Paint
        ' Paints the border of the group box.
        DrawGroupBox(CType(sender, GroupBox), e.Graphics, Color.Black, Color.Black)
    End Sub

    Private Sub pCOMMsg_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pCOMMsg.Paint
        ' The panel gets a plain solid ControlDark border around its client area instead of a
        ' group box frame.
        ControlPaint.DrawBorder(e.Graphics, pCOMMsg.ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' Draws a group box frame with the caption cut into its top edge. The frame starts half the
    ''' caption height down, so the top line runs through the caption's middle. Example: caption 13
    ''' high and 40 wide, Padding.Left 3, box 200 by 100. CInt(6.5) rounds to 6, rect is (0, 6, 199,
    ''' 93), the caption sits at x 6, and the top line runs from 0 to 4 and from 49 to 199.
    ''' </summary>
    Public Sub DrawGroupBox(ByVal Box As GroupBox, ByVal g As Graphics, ByVal TextColor As Color, ByVal borderColor As Color)
        ' These lines draw the Group box Name and its border.

        If IsNothing(Box) = False Then
            Dim textBrush As Brush = New SolidBrush(TextColor)
            Dim borderBrush As Brush = New SolidBrush(borderColor)
            Dim borderPen As Pen = New Pen(borderBrush)
            Dim sz As SizeF = g.MeasureString(Box.Text, Box.Font)
            Dim rect As Rectangle = New Rectangle(Box.ClientRectangle.X, Box.ClientRectangle.Y + CInt((sz.Height / 2)), Box.ClientRectangle.Width - 1, Box.ClientRectangle.Height - CInt((sz.Height / 2)) - 1)
            ' Clears the paint surface with this control's BackColor, not the box's, erasing the
            ' default frame before the custom one is drawn.
            g.Clear(Me.BackColor)
            Dim textPos As Integer = Box.Padding.Left + 3
            g.DrawString(Box.Text, Box.Font, textBrush, textPos, 0)
            g.DrawLine(borderPen, rect.Location, New Point(rect.X, rect.Y + rect.Height))
            g.DrawLine(borderPen, New Point(rect.X + rect.Width, rect.Y), New Point(rect.X + rect.Width, rect.Y + rect.Height))
            g.DrawLine(borderPen, New Point(rect.X, rect.Y + rect.Height), New Point(rect.X + rect.Width, rect.Y + rect.Height))
            ' The top edge is drawn as two segments, stopping 2 pixels before the caption and
            ' resuming 3 pixels after its measured width.
            g.DrawLine(borderPen, New Point(rect.X, rect.Y), New Point(rect.X + textPos - 2, rect.Y))
            g.DrawLine(borderPen, New Point(rect.X + textPos + CInt(sz.Width) + 3, rect.Y), New Point(rect.X + rect.Width, rect.Y))
            ' The pen and brushes are created on each paint and released here.
            borderPen.Dispose()
            borderBrush.Dispose()
            textBrush.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Reads DiagnosticCOMAVTmsgs.csv from the startup folder into DiagnosticCOMCommands, one entry
    ''' per accepted line. The status is advanced before each step that can throw, so after a caught
    ''' exception it still names the failing stage: LockedByOtherProcess while opening,
    ''' UnhandledErrorDuringRead while reading. Lines with the wrong column count do not stop the
    ''' load; good lines are kept and the status becomes ErrorDuringRead.
    ''' </summary>
    Public Function LoadDiagnosticCOMMsgs() As FileOpenStatusStruct

        Dim lFileOpenStatusStruct = New FileOpenStatusStruct
        lFileOpenStatusStruct.Status = FileOpenStatusStruct.FileOpenStatus.Unknown
        lFileOpenStatusStruct._Error = ""

        Dim sr As TextReader = Nothing
        Dim SourceFile As Stream = Nothing

        Dim DiagnosticMsg As String ' read each line from the file, this variable contains a single line.
        Dim SplitValue() As String  ' hold the string that has been split.
        Dim ErrorList = New List(Of String)
        Dim LineNo As Integer = 0
        Try

            ' Cleared first, so after any failure the array holds only the lines accepted before
            ' it, or Nothing.
            DiagnosticCOMCommands = Nothing
            lFileOpenStatusStruct.FileName = "DiagnosticCOMAVTmsgs.csv"

            If File.Exists(Application.StartupPath & "\" & lFileOpenStatusStruct.FileName) = False Then
                lFileOpenStatusStruct.Status = FileOpenStatusStruct.FileOpenStatus.DoesNotExist
                Exit Try
            End If

            lFileOpenStatusStruct.Status = FileOpenStatusStruct.FileOpenStatus.LockedByOtherProcess
            SourceFile = New FileStream(Application.StartupPath & "\" & lFileOpenStatusStruct.FileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(SourceFile)

            lFileOpenStatusStruct.Status = FileOpenStatusStruct.FileOpenStatus.UnhandledErrorDuringRead
            ' The body runs once even for an empty file: ReadLine returns Nothing, the line is
            ' skipped, Peek returns -1, and the result is Success with DiagnosticCOMCommands still
            ' Nothing.
            Do
                DiagnosticMsg = sr.ReadLine()
                ' LineNo counts every physical line, blank and comment lines included, so reported
                ' numbers match the file.
                LineNo += 1
                ' In VB string comparison Nothing equals "", so blank lines are skipped here too,
                ' which keeps Substring(0, 1) below from failing on an empty line.
                If DiagnosticMsg <> Nothing Then
                    ' Lines starting with ";" are comments.
                    If DiagnosticMsg.Substring(0, 1) <> ";" Then

                        ' Split does no quoting, so a comma inside a field adds a column and the
                        ' count check rejects the line.
                        SplitValue = DiagnosticMsg.Split(CChar(","))

                        'does the line have the expected number of columns?
                        If SplitValue.Length = System.Enum.GetNames(GetType(DiagnosticCOMCommandIndex)).Length Then
                            ' Only the first five columns are copied, in the order Name, XmitId,
                            ' XmitData, RcvId, PortName.
                            Dim lDiagnosticCOMCommandStruct As DiagnosticCOMCommandStruct = New DiagnosticCOMCommandStruct
                            lDiagnosticCOMCommandStruct.Name = SplitValue(0)
                            lDiagnosticCOMCommandStruct.XmitId = SplitValue(1)
                            lDiagnosticCOMCommandStruct.XmitData = SplitValue(2)
                            lDiagnosticCOMCommandStruct.RcvId = SplitValue(3)
                            lDiagnosticCOMCommandStruct.PortName = SplitValue(4)
                            lDiagnosticCOMCommandStruct.Valid = True

                            ' The array grows by one element per accepted line; the first accepted
                            ' line creates a one-element array.
                            If IsNothing(DiagnosticCOMCommands) = True Then
                                ReDim DiagnosticCOMCommands(0)
                            Else
                                ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
                            End If
                            DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = lDiagnosticCOMCommandStruct
                        Else
                            ErrorList.Add("Error: LineNo: " & LineNo.ToString & " Mismatch column count: Expected: " & System.Enum.GetNames(GetType(DiagnosticCOMCommandIndex)).Length.ToString & " Line: " & SplitValue.Length.ToString & " Text: " & DiagnosticMsg)
                        End If

                    End If
                End If

            Loop While sr.Peek() <> -1
            ' Column errors go to a separately named file opened in Notepad. Reload then sees
            ' ErrorDuringRead with an empty _Error and does not write a second file.
            If ErrorList.Count > 0 Then
                Dim lErrorFileName = "DiagnosticCOMAVTmsgsErrors_<Guid>.~sv".Replace("<Guid>", TesterCommonFunctions.GetUniqueFileName())
                TesterCommonFunctions.SaveErrorListToCSVFile(lErrorFileName, ErrorList)
                Process.Start("NotePad.exe", System.Windows.Forms.Application.StartupPath & "\" & lErrorFileName)
                lFileOpenStatusStruct.Status = FileOpenStatusStruct.FileOpenStatus.ErrorDuringRead
            Else
                lFileOpenStatusStruct.Status = FileOpenStatusStruct.FileOpenStatus.Success
            End If
        Catch ex As Exception
            ' The status is left at the stage that failed, and the exception text goes back to the
            ' caller.
            lFileOpenStatusStruct._Error = TesterCommonFunctions.ExceptionToString(ex)
        End Try

        ' Close the file when done.
        If IsNothing(sr) = False Then
            ' Closing runs after the Try whether it ended normally, by Exit Try or through the
            ' Catch.
            sr.Close()
        End If
        If IsNothing(SourceFile) = False Then
            SourceFile.Close()
        End If

        Return lFileOpenStatusStruct
    End Function

    ''' <summary>
    ''' Replaces DiagnosticCOMCommands with the built-in set of 16 entries. Each CAN port CAN0 to
    ''' CAN3 gets an 11-bit and a 29-bit example, and each LIN port LIN0 to LIN7 gets one example
    ''' with an empty RcvId. None of the values contains a comma, the only separator
    ''' LoadDiagnosticCOMMsgs splits on.
    ''' </summary>
    Public Sub SetupDiagnosticCOMCommandsDefault()

        ' ReDim to -1 makes an empty array rather than Nothing, so Length is 0 and the first ReDim
        ' Preserve below yields one element.
        ReDim DiagnosticCOMCommands(-1)

        Dim _DiagnosticCOMCommand As New DiagnosticCOMCommandStruct With {
            .Name = "CAN0 11bit ID Example",
            .XmitId = "0x100",
            .XmitData = "11 22 33 44 55 66 77 88",
            .RcvId = "0x140",
            .PortName = "CAN0",
            .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        ' The CAN identifiers differ per port only in the final digit, which follows the port
        ' number; for example, CAN1 sends on 0x101 and receives on 0x141.
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
            .Name = "CAN0 29bit ID Example",
            .XmitId = "0x1A120000",
            .XmitData = "88 77 66 55 44 33 22 11",
            .RcvId = "0x1B124000",
            .PortName = "CAN0",
            .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
            .Name = "CAN1 11bit ID Example",
            .XmitId = "0x101",
            .XmitData = "11 22 33 44 55 66 77 88",
            .RcvId = "0x141",
            .PortName = "CAN1",
            .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
            .Name = "CAN1 29bit ID Example",
            .XmitId = "0x1A120001",
            .XmitData = "88 77 66 55 44 33 22 11",
            .RcvId = "0x1B124001",
            .PortName = "CAN1",
            .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand
        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
            .Name = "CAN2 11bit ID Example",
            .XmitId = "0x102",
            .XmitData = "11 22 33 44 55 66 77 88",
            .RcvId = "0x142",
            .PortName = "CAN2",
            .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
            .Name = "CAN2 29bit ID Example",
            .XmitId = "0x1A120002",
            .XmitData = "88 77 66 55 44 33 22 11",
            .RcvId = "0x1B124002",
            .PortName = "CAN2",
            .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
            .Name = "CAN3 11bit ID Example",
            .XmitId = "0x103",
            .XmitData = "11 22 33 44 55 66 77 88",
            .RcvId = "0x143",
            .PortName = "CAN3",
            .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
            .Name = "CAN3 29bit ID Example",
            .XmitId = "0x1A120003",
            .XmitData = "88 77 66 55 44 33 22 11",
            .RcvId = "0x1B124003",
            .PortName = "CAN3",
            .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand
        '-------------------------------------------------------------------------------

        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
           .Name = "LIN0 Example",
           .XmitId = "0x0C",
           .XmitData = "00 22 33 44 55 66 77 0C",
           .RcvId = "",
           .PortName = "LIN0",
           .Valid = True}
        ' The LIN examples transmit on 0x0C to 0x13 for LIN0 to LIN7. The first data byte is the
        ' port number and the last repeats the low byte of XmitId.
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
           .Name = "LIN1 Example",
           .XmitId = "0x0D",
           .XmitData = "01 22 33 44 55 66 77 0D",
           .RcvId = "",
           .PortName = "LIN1",
           .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
           .Name = "LIN2 Example",
           .XmitId = "0x0E",
           .XmitData = "02 22 33 44 55 66 77 0E",
           .RcvId = "",
           .PortName = "LIN2",
           .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
           .Name = "LIN3 Example",
           .XmitId = "0x0F",
           .XmitData = "03 22 33 44 55 66 77 0F",
           .RcvId = "",
           .PortName = "LIN3",
           .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
           .Name = "LIN4 Example",
           .XmitId = "0x10",
           .XmitData = "04 22 33 44 55 66 77 10",
           .RcvId = "",
           .PortName = "LIN4",
           .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
           .Name = "LIN5 Example",
           .XmitId = "0x11",
           .XmitData = "05 22 33 44 55 66 77 11",
           .RcvId = "",
           .PortName = "LIN5",
           .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
           .Name = "LIN6 Example",
           .XmitId = "0x12",
           .XmitData = "06 22 33 44 55 66 77 12",
           .RcvId = "",
           .PortName = "LIN6",
           .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand

        '-------------------------------------------------------------------------------
        _DiagnosticCOMCommand = New DiagnosticCOMCommandStruct With {
           .Name = "LIN7 Example",
           .XmitId = "0x13",
           .XmitData = "07 22 33 44 55 66 77 13",
           .RcvId = "",
           .PortName = "LIN7",
           .Valid = True}
        ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
        ' The array ends in the shape LoadDiagnosticCOMMsgs builds, every entry Valid, so
        ' SetupcbDiagnosticCOMMsgForPortName can filter it directly.
        DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = _DiagnosticCOMCommand


    End Sub

End Class
