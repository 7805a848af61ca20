Imports System.Reflection
''' <summary>The COM tab against the device stand-in, from the network button on.</summary>
<Collection("Program")>
Public Class COMTabTests
    Implements IClassFixture(Of COMTabTests.Connection)
    ''' <summary>
    ''' Fixture shared through the "Program" collection; all access to the form goes through its Ui
    ''' or UiBegin.
    ''' </summary>
    Private ReadOnly P As ProgramFixture
    ''' <summary>
    ''' Length of the device output when the test began. DeviceGot and the RX checks look only at
    ''' what came after it, so frames from earlier tests cannot satisfy an assertion.
    ''' </summary>
    Private ReadOnly Mark As Integer

    ''' <summary>Connects once for the class; disconnects and shows the first tab again after it.</summary>
    Public Class Connection
        Implements IDisposable
        ''' <summary>
        ''' Filled in by the test class constructor, since this fixture takes no arguments; Dispose
        ''' does nothing while it is Nothing.
        ''' </summary>
        Public P As ProgramFixture

        ''' <summary>
        ''' Runs once after all tests of the class: the traffic display is turned off, the device is
        ''' disconnected and tab 0 is selected, so the next test class starts from the first tab.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If P Is Nothing Then Return
            P.Ui(Sub() TestForm.PIF.GARVIDEX.COMControl.cbDisplayCOMEnabled.Checked = False)
            P.Disconnect()
            P.Ui(Sub() P.Form.tcTestForm.SelectedIndex = 0)
        End Sub
    End Class

    Public Sub New(Fixture As ProgramFixture, Link As Connection)
        P = Fixture
        Link.P = Fixture
        ' A window left open by a failed test would keep the main window from taking clicks.
        For Each Stray As Form In P.Ui(Function() Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot P.Form AndAlso f.Visible).ToList)
            P.CloseWindow(Stray, DialogResult.Cancel)
        Next
        ' Connects only while the device is not initialized, so the first test connects and the
        ' rest reuse that connection.
        If Not ClassGARVIDEX.Configuration.GARVIDEX(0, 0).InitializedFlg Then P.Connect()
        ' CAN0 in the COM port list is taken as the sign that the tab is ready; the wait is the
        ' long one of 30, against 5 elsewhere.
        Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() C.cbCOMPortName.Items.Contains("CAN0")), 30))
        ' The COM tab is shown so its controls are visible and take clicks.
        P.Ui(Sub() P.Form.tcTestForm.SelectedTab = P.Form.tpCOM)
        ' Taken last, after any connect traffic, so only frames sent by the test itself come after
        ' it.
        Mark = P.DeviceOutput().Length
    End Sub

    Private ReadOnly Property C As COMAVTControl
        Get
            ' Read again on each use from the program's shared form.
            Return TestForm.PIF.GARVIDEX.COMControl
        End Get
    End Property

    ''' <summary>Fills the boxes, presses Send and waits for Reply in the receive box (a second without one).</summary>
    Private Function Send(Port As String, Id As String, Data As String, RcvId As String, Optional Reply As String = Nothing) As String
        ' All four boxes are set in one UI call before Send is pressed.
        P.Ui(Sub()
                 C.cbCOMPortName.SelectedItem = Port
                 C.tbSendID.Text = Id
                 C.tbSendMessage.Text = Data
                 C.tbRcvID.Text = RcvId
             End Sub)
        ' Begun without waiting, so the test thread can poll the receive box while the send runs.
        P.UiBegin(Sub() C.btnSend.PerformClick())
        ' With no Reply it waits for "Total Len" with a timeout of 1, otherwise up to 5 for Reply.
        ' The result of the wait is ignored; callers assert on the returned text, and for a
        ' refused send the box is just returned as it is.
        ProgramFixture.WaitFor(Function() P.Ui(Function() C.tbRcvMessage.Text).Contains(If(Reply, "Total Len")), If(Reply Is Nothing, 1, 5))
        Return P.Ui(Function() C.tbRcvMessage.Text)
    End Function

    Private Sub DeviceGot(Frame As String)
        ' Looks after Mark for the "RX " line of the frame; on failure the message includes
        ' everything received since, to show what came instead.
        Assert.True(ProgramFixture.WaitFor(Function() P.DeviceOutput().Substring(Mark).Contains("RX " & Frame), 5), "Device did not get " & Frame & ":" & vbLf & P.DeviceOutput().Substring(Mark))
    End Sub

    ''' <summary>A click as the mouse gives it: a check box toggles, then Click is raised.</summary>
    Private Shared Sub UserClick(Box As Control)
        ' Calling the protected OnClick runs the control's own click handling. A CheckBox
        ' therefore flips Checked before its Click handlers run, which setting Checked directly
        ' would not do.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Box, {EventArgs.Empty})
    End Sub

    ' Set once the click of OpenLogDialog has run all its handlers, the dialog closed.
    Private LogClickReturned As Boolean

    ''' <summary>
    ''' Log to Folder as the user clicks it, with a folder remembered from before (the dialog opens
    ''' there; without one it starts at "C:\", which Mono does not have).
    ''' </summary>
    Private Function OpenLogDialog() As Form
        ' A trailing "/" is trimmed from the temp path, so the remembered folder name has no
        ' separator at its end.
        COMAVTControl.Configuration.LogFolderName = Path.GetTempPath().TrimEnd("/"c)
        COMAVTControl.Configuration.LogFilename = "comlog"
        ' Reset before each click, so a caller waits for this click to finish and not an earlier
        ' one.
        LogClickReturned = False
        ' Begun without waiting, because the click opens a modal folder dialog. LogClickReturned
        ' turns True only after the click's handlers, the dialog included, have returned.
        P.UiBegin(Sub()
                      UserClick(C.cbLogToFolder)
                      LogClickReturned = True
                  End Sub)
        Return P.WaitForWindow("Select Log Folder")
    End Function

    Private Sub SaveInLogDialog(Dialog As Form, FileName As String)
        ' The file-name box is the ComboBox of exactly that type whose text does not begin with
        ' "csv", which leaves out the file-type box; the full path is typed there.
        P.Ui(Sub() Dialog.Controls.OfType(Of ComboBox).First(Function(b) b.GetType Is GetType(ComboBox) AndAlso Not b.Text.StartsWith("csv")).Text = FileName)
        ' Save is clicked without waiting, since it may open a message box such as Invalid
        ' Folder!.
        P.UiBegin(Sub() Dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick())
    End Sub

    Private Sub CloseBox(Title As String)
        ' Waits for the box by its title, fails when none appears, and closes it.
        Dim Box = P.WaitForWindow(Title)
        Assert.NotNull(Box)
        P.CloseWindow(Box)
    End Sub

    <Fact>
    Public Sub PresetAndTypedCANAndLINMessagesGetTheDevicesReplyAndPresetsAreKept()
        ' Choosing the preset fills the send ID, data and receive ID, which is why tbRcvID already
        ' reads 0x140 and the send below uses the boxes' own text.
        P.Ui(Sub()
                 C.cbCOMPortName.SelectedItem = "CAN0"
                 C.cbDiagnosticCOMMsg.SelectedItem = "CAN0 11bit ID Example"
             End Sub)
        Assert.Equal("0x140", P.Ui(Function() C.tbRcvID.Text))
        ' ID and data are read back from the boxes, so the preset's values are what goes out.
        Assert.Contains("EE DD CC BB AA 99 88 77", Send("CAN0", P.Ui(Function() C.tbSendID.Text), P.Ui(Function() C.tbSendMessage.Text), "0x140", "EE"))
        DeviceGot("0C 00 02 01 00 11 22 33 44 55 66 77 88")
        ' LIN ID 38 goes out with its protected ID 78; the slave answers on the plain ID.
        Assert.Contains("FF DD CC", Send("LIN0", "0x38", "00 22 33", "0x38", "FF"))
        DeviceGot("06 07 01 78 00 22 33")

        ' Add/Replace and Remove, saved as TestForm saves them at closing, read back as at a start.
        P.Ui(Sub()
                 ' A new name plus Add stores the current boxes under it; these hold the LIN0
                 ' values of the last Send, and the updated flag is set.
                 C.cbDiagnosticCOMMsg.Text = "LIN slave 38"
                 C.BtnAdd.PerformClick()
             End Sub)
        Assert.True(COMAVTControl.Configuration.DiagnosticCOMCommands_UpdatedFlg)
        P.Ui(Sub()
                 ' Writing the file, loading it again and refilling the list for LIN0 acts as a
                 ' save at exit followed by a fresh start; the preset must survive that round
                 ' trip.
                 C.WriteDiagnosticCOMMsgsDefault()
                 C.LoadDiagnosticCOMMsgs()
                 C.SetupcbDiagnosticCOMMsgForPortName("LIN0")
             End Sub)
        ' One csv line per preset: name, send ID, data, receive ID and port.
        Assert.Contains("LIN slave 38,0x38,00 22 33,0x38,LIN0", File.ReadAllText("DiagnosticCOMAVTmsgs.csv"))
        Assert.Contains("LIN slave 38", P.Ui(Function() C.cbDiagnosticCOMMsg.Items.Cast(Of String).ToList))
        P.Ui(Sub()
                 C.cbDiagnosticCOMMsg.Text = "LIN slave 38"
                 ' Remove, then a write, so both the list and the file must lose the preset.
                 C.BtnRemove.PerformClick()
                 C.WriteDiagnosticCOMMsgsDefault()
             End Sub)
        Assert.DoesNotContain("LIN slave 38", File.ReadAllText("DiagnosticCOMAVTmsgs.csv"))
        Assert.DoesNotContain("LIN slave 38", P.Ui(Function() C.cbDiagnosticCOMMsg.Items.Cast(Of String).ToList))
    End Sub

    <Fact>
    Public Sub BadIdTooManyBytesAndOddDigitsAreMarkedAndNotSent()
        ' 0x7ZZ is not hex; the send is refused and the ID box gets the error colour.
        Send("CAN0", "0x7ZZ", "02 10 03", "0x7E8")
        Assert.Equal(TesterParameters.TextError, P.Ui(Function() C.tbSendID.BackColor))
        ' Data ending in a lone digit, an odd count of hex digits, marks the message box.
        Send("CAN0", "0x7E0", "02 10 0", "0x7E8")
        Assert.Equal(TesterParameters.TextError, P.Ui(Function() C.tbSendMessage.BackColor))
        ' Nine bytes, more than a LIN frame takes, also marks the message box.
        Send("LIN0", "0x0C", "01 02 03 04 05 06 07 08 09", "0x0C")
        Assert.Equal(TesterParameters.TextError, P.Ui(Function() C.tbSendMessage.BackColor))
        ' On LIN0 the ID 0x40 is refused and marked in the send ID box.
        Send("LIN0", "0x40", "01 02", "")
        Assert.Equal(TesterParameters.TextError, P.Ui(Function() C.tbSendID.BackColor))
        ' No "RX 0" line after Mark, so none of the four refused sends reached the device.
        Assert.DoesNotContain(" RX 0", P.DeviceOutput().Substring(Mark))
        ' The ID key filter colours a bad ID as it is typed.
        P.Ui(Sub()
                 C.cbCOMPortName.SelectedItem = "CAN0"
                 ' Nine hex digits, above 0x1FFFFFFF, the largest 29-bit CAN ID.
                 C.tbSendID.Text = "0x1FFFFFFFF"
                 ' OnKeyUp is raised directly with F, as if the last digit had just been typed;
                 ' the filter checks the whole text.
                 GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C.tbSendID, {New KeyEventArgs(Keys.F)})
             End Sub)
        Assert.Equal(TesterParameters.TextError, P.Ui(Function() C.tbSendID.BackColor))
        ' Releasing Ctrl after a copy or paste leaves both IDs as they are.
        P.Ui(Sub()
                 C.tbSendID.Text = "0x140"
                 C.tbRcvID.Text = "0x148"
                 ' Ctrl is released on each box in turn; neither text may change.
                 GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C.tbSendID, {New KeyEventArgs(Keys.ControlKey)})
                 GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C.tbRcvID, {New KeyEventArgs(Keys.ControlKey)})
             End Sub)
        Assert.Equal("0x140|0x148", P.Ui(Function() C.tbSendID.Text & "|" & C.tbRcvID.Text))
        ' An ID pasted with a space between its bytes is a good ID, and it is sent.
        Send("CAN0", "07 E0", "02 10 03", "0x7E8")
        ' The spaced ID is read as a good ID, so the box keeps the normal colour.
        Assert.Equal(TesterParameters.TextNormal, P.Ui(Function() C.tbSendID.BackColor))
        ' The device gets the ID bytes followed by the data bytes, which shows the spaced ID was
        ' read as 0x7E0.
        Assert.True(ProgramFixture.WaitFor(Function() P.DeviceOutput().Substring(Mark).Contains("07 E0 02 10 03"), 5))
    End Sub

    <Fact>
    Public Sub TrafficDisplayShowsTheRowsOfTheCheckedPortsOnly()
        ' Each row as port name (column 4) and direction (column 5), for example "CAN0 Xmit".
        Dim Rows = Function() P.Ui(Function() Enumerable.Range(0, C.DisplayCOMSpread.Sheets(0).RowCount).Select(Function(r) C.DisplayCOMSpread.Sheets(0).Cells(r, 4).Text & " " & C.DisplayCOMSpread.Sheets(0).Cells(r, 5).Text).ToList)
        ' Finds a port's entry in the display's context menu by its text. Its Image is cleared
        ' when the port is switched off and comes back when it is switched on.
        Dim Item = Function(Name As String) P.Ui(Function() C.cmsDisplayCOMMenu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = Name))
        P.Ui(Sub()
                 C.cbDisplayCOMEnabled.Checked = True
                 ' Checking cbClear empties the grid, so the test starts with no rows.
                 C.cbClear.Checked = True
             End Sub)
        Assert.Empty(Rows())
        Send("CAN0", "0x7E0", "02 10 03", "0x7E8", "50")
        ' One exchange gives two rows, the sent frame and the reply.
        Assert.True(ProgramFixture.WaitFor(Function() Rows().Count = 2))
        Assert.Equal({"CAN0 Xmit", "CAN0 Rcv"}, Rows())
        P.Ui(Sub() Item("CAN0").PerformClick())
        Assert.Null(Item("CAN0").Image)
        Send("CAN0", "0x7E0", "02 10 02", "0x7E8", "50")
        Send("LIN0", "0x38", "00 22 33", "0x38", "FF")
        Assert.True(ProgramFixture.WaitFor(Function() Rows().Count = 4))
        ' The second CAN0 exchange is missing: only the earlier CAN0 pair and the new LIN0 pair
        ' are there, four rows in all.
        Assert.Equal({"CAN0 Xmit", "CAN0 Rcv", "LIN0 Xmit", "LIN0 Rcv"}, Rows())
        P.Ui(Sub()
                 ' CAN0 is switched back on and the grid cleared before the display is turned off,
                 ' so later tests find the display as it was.
                 Item("CAN0").PerformClick()
                 C.cbClear.Checked = True
                 C.cbDisplayCOMEnabled.Checked = False
             End Sub)
        Assert.NotNull(Item("CAN0").Image)
        Assert.Empty(Rows())
    End Sub

    <Fact>
    Public Sub TrafficIsLoggedToTheChosenFolderUntilUnchecked()
        ' A new folder name each run, so a file left by an earlier run cannot satisfy the counts
        ' below.
        Dim Folder = Path.Combine(Path.GetTempPath(), "SoldaBexCOMLog" & Guid.NewGuid.ToString("N"))
        ' The Finally puts the four folder and file name fields back from Saved.
        Dim Saved = COMAVTControl.Configuration
        Directory.CreateDirectory(Folder)
        Try
            ' The folder dialog's name box takes a full path; after Save exactly one file appears
            ' in the folder.
            SaveInLogDialog(OpenLogDialog(), Path.Combine(Folder, "comlog.csv"))
            Assert.True(ProgramFixture.WaitFor(Function() Directory.GetFiles(Folder).Length = 1))
            Send("CAN0", "0x7E0", "02 10 03", "0x7E8", "50 03")
            Send("CAN1", "0x7E1", "02 10 02", "0x7E9", "50 02")
            ' Unchecking ends logging, so the third exchange, sent afterwards, must not appear in
            ' the file.
            P.Ui(Sub() C.cbLogToFolder.Checked = False)
            Send("CAN0", "0x7E0", "02 10 01", "0x7E8", "50 01")
            ' The file gets the _000000001 suffix after the chosen name; empty lines are dropped
            ' before comparing.
            Dim Lines = File.ReadAllLines(Path.Combine(Folder, "comlog_000000001.csv")).Where(Function(l) l.Length > 0).ToArray
            Assert.StartsWith("Date,Time,DUTIdx,GARVIDEXOffsetOfDUTIdx,Port Name,Xmit/Rcv,ID (PID),EDL,BRS,D0,", Lines(0))
            ' Fields 4 to 11 of each line: port, direction, ID, EDL, BRS and the first three data
            ' columns, leaving out date, time and the two index columns. There are four rows, so
            ' the CAN0 exchange after unchecking is absent.
            Assert.Equal({"CAN0,Xmit,0x7E0,NA,NA,02,10,03", "CAN0,Rcv,0x7E8,NON_CANFD,Data_Normal,02,50,03", "CAN1,Xmit,0x7E1,NA,NA,02,10,02", "CAN1,Rcv,0x7E9,NON_CANFD,Data_Normal,02,50,02"},
                         Lines.Skip(1).Select(Function(l) String.Join(",", l.Split(","c).Skip(4).Take(8))))
        Finally
            ' Runs even on failure: the folder is deleted, the saved names are put back and
            ' written out again with SaveConfigInformationFile.
            Directory.Delete(Folder, True)
            COMAVTControl.Configuration.LogFolderName = Saved.LogFolderName
            COMAVTControl.Configuration.LogFolderNameSaved = Saved.LogFolderNameSaved
            COMAVTControl.Configuration.LogFilename = Saved.LogFilename
            COMAVTControl.Configuration.LogFilenameSaved = Saved.LogFilenameSaved
            P.Ui(Sub() C.SaveConfigInformationFile())
        End Try
    End Sub

    <Fact>
    Public Sub TheDriveRootCancelAndLowDriveSpaceLogNothing()
        Dim Saved = COMAVTControl.Configuration
        ' A file at the drive root is refused with the Invalid Folder! box, after which the folder
        ' dialog shows again and is cancelled.
        SaveInLogDialog(OpenLogDialog(), "/comlogroot.csv")
        CloseBox("Invalid Folder!")
        P.CloseWindow(P.WaitForWindow("Select Log Folder"), DialogResult.Cancel)
        ' The click's own drive space check comes after the dialog; it must be done before the limit is raised.
        Assert.True(ProgramFixture.WaitFor(Function() LogClickReturned))
        ' Nothing was created at the root.
        Assert.False(File.Exists("/comlogroot_000000001.csv"))
        P.Ui(Sub() C.cbLogToFolder.Checked = False)
        ' The remembered folder and file name are put back before the second part.
        COMAVTControl.Configuration.LogFolderName = Saved.LogFolderName
        COMAVTControl.Configuration.LogFilename = Saved.LogFilename

        Dim LowLimit = TestForm.TestInfo.DriveSpace.LowLimit
        ' A limit far above any drive's free space makes the drive space check fail.
        TestForm.TestInfo.DriveSpace.LowLimit = 1.0E+15
        Try
            ' With the raised limit the click shows only the Drive Space Limit! box; no folder
            ' dialog follows within 1.
            P.UiBegin(Sub() UserClick(C.cbLogToFolder))
            CloseBox("Drive Space Limit!")
            Assert.Null(P.WaitForWindow("Select Log Folder", 1))
        Finally
            TestForm.TestInfo.DriveSpace.LowLimit = LowLimit
            ' Unchecked in case the failed check left the box checked, so later tests log nothing.
            P.Ui(Sub() C.cbLogToFolder.Checked = False)
        End Try
    End Sub

    <Fact>
    Public Sub TheReplyIsDecodedToFloatAndAscii()
        ' Sets the offset and byte order, presses To Float and returns the result text, all in one
        ' UI call.
        Dim ToFloat = Function(Offset As String, Reverse As Boolean) P.Ui(Function()
                                                                             C.tbByteOffset.Text = Offset
                                                                             C.cbFloatReverseByteOrder.Checked = Reverse
                                                                             C.btnToFloat.PerformClick()
                                                                             Return C.tbFloatNumber.Text
                                                                         End Function)
        ' Off for the float checks; the loop at the end sets it both ways.
        P.Ui(Sub() C.cbRemoveCRLF.Checked = False)
        Try
            Send("CAN0", "0x7E0", "05 22 3F 80 00 00", "0x7E8", "62 3F 80")
            ' At offset 2 four bytes are read from the reply. An offset of 6 leaves fewer than
            ' four and gives the error text instead.
            Assert.Equal("1", ToFloat("2", False))
            Assert.Equal("Error: Hexstring needs 4 hex values past the Offset", ToFloat("6", False))
            Send("CAN0", "0x7E0", "05 22 00 00 20 C1", "0x7E8", "62 00 00")
            ' With Reverse the four bytes are taken in the opposite order before converting.
            Assert.Equal("-10", ToFloat("2", True))
            ' The checkbox state is written to the config file as soon as it changes.
            Assert.Contains("FloatReverseByteOrder = True", File.ReadAllText("DiagnosticCOMAVTConfig.ini"))
            Send("CAN0", "0x7E0", "06 22 48 49 21 7E 41", "0x7E8", "62 48")
            P.Ui(Sub() C.btnConvertASCII.PerformClick())
            ' Printable bytes come out as characters, the others as <0x..>.
            Assert.Contains("To ASCII --------- 8 (0x8) Bytes ---------" & Environment.NewLine & Environment.NewLine & "<0x06>bHI!~A<0xAA>", P.Ui(Function() C.tbRcvMessage.Text))
            ' Two lines of replies: each byte is decoded on its own, and Remove CR/LF takes the line break out.
            Dim Lines = "d0 d1 d2 d3 d4 d5 d6 d7 Total Len = 11 (0xB)" & Environment.NewLine & "07 62 4F 4B 31 32 33 34" & Environment.NewLine & "48 49 21"
            For Each RemoveCRLF In {True, False}
                P.Ui(Sub()
                         C.tbRcvMessage.Text = Lines
                         C.cbRemoveCRLF.Checked = RemoveCRLF
                         C.btnConvertASCII.PerformClick()
                     End Sub)
                ' With Remove CR/LF the two data lines join into one line; without it a CRLF stays
                ' between them.
                Assert.EndsWith("<0x07>bOK1234" & If(RemoveCRLF, "", vbCrLf) & "HI!" & Environment.NewLine, P.Ui(Function() C.tbRcvMessage.Text))
            Next
        Finally
            ' Offset 0 and normal byte order are set again, so the config file is left as before.
            ToFloat("0", False)
        End Try
    End Sub

    ' Ctrl+click on the send box opens the text editor, which takes hex up to the port's frame
    ' (8 bytes for LIN); OK returns the text, Cancel keeps the old one.
    <Fact>
    Public Sub CtrlClickEditsTheMessageInTheTextEditor()
        ' LIN0 is chosen so the editor's limit is 8 bytes.
        P.Ui(Sub()
                 C.cbCOMPortName.SelectedItem = "LIN0"
                 C.tbSendMessage.Text = "11 22 33"
             End Sub)
        For Each Button In {"Cancel", "OK"}
            ' Ctrl is held down on the display with xdotool, because the synthesised click carries
            ' no key state; it is let go once the editor is open.
            ProgramFixture.Xdotool("keydown ctrl")
            P.UiBegin(Sub() UserClick(C.tbSendMessage))
            Dim Editor = CType(P.WaitForWindow("Edit - SendMessage"), TextEditor)
            ProgramFixture.Xdotool("keyup ctrl")
            Assert.NotNull(Editor)
            ' Caret to the end, so the typed text is added after the three bytes.
            P.Ui(Sub() Editor.tbTextEditor.Select(Editor.tbTextEditor.TextLength, 0))
            ' Six more bytes and "xy" are typed; only up to 8 bytes are kept, so "99" and "xy" are
            ' left out.
            ProgramFixture.Xdotool("type --delay 30 "" 44 55 66 77 88 99 xy""")
            Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() Editor.tbTextEditor.Text).Trim = "11 22 33 44 55 66 77 88", 5), P.Ui(Function() Editor.tbTextEditor.Text))
            P.Ui(Sub() If Button = "OK" Then Editor.OK_Button.PerformClick() Else Editor.Cancel_Button.PerformClick())
            ' OK writes the edited text back to the box; Cancel leaves the original three bytes.
            Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() C.tbSendMessage.Text) = If(Button = "OK", "11 22 33 44 55 66 77 88", "11 22 33"), 5))
        Next
    End Sub

    <Fact>
    Public Sub ObjectNumberMultiFrameISO15765AndCANFDChangeTheFramesSent()
        Dim Ini = Function()
                      Try
                          Return File.ReadAllText("GARVIDEXConfiguration.ini")
                      Catch ex As IOException ' the program is writing it
                          Return ""
                      End Try
                  End Function
        P.Ui(Sub() C.cbCOMPortName.SelectedItem = "CAN0")
        ' Index 2 is the object number selected at the start; the Finally and the last check both
        ' come back to it.
        Assert.Equal(2, P.Ui(Function() C.cbXmitObjectNumber.SelectedIndex))
        ' Changing it opens a Warning! box, so it is set without waiting and the box is closed.
        P.UiBegin(Sub() C.cbXmitObjectNumber.SelectedIndex = 5)
        CloseBox("Warning!")
        Try
            Send("CAN0", "0x7E0", "02 10 03", "0x7E8", "50 03")
            DeviceGot("07 00 05 07 E0 02 10 03")

            ' Expect MF: the first frame of the reply is answered with the typed flow-control packet.
            P.Ui(Sub()
                     ' With Expect MF on, the first frame of the reply is answered with the
                     ' flow-control bytes typed here, which the device receives as a frame of its
                     ' own.
                     C.cbRcvExpectMF.Checked = True
                     C.tbXmitFlowPacket.Text = "30 00 0A"
                 End Sub)
            Assert.Contains("10 0B 62 F1 90 41 42 43 44 45 46 47 48", Send("CAN0", "0x7E0", "10 0B 22 F1 90 41 42 43 44 45 46 47 48", "0x7E8", "48"))
            DeviceGot("07 00 05 07 E0 30 00 0A")
            P.Ui(Sub() C.cbRcvExpectMF.Checked = False)

            ' A multi-frame request whose flow control never comes is logged; the device stays connected.
            Send("CAN0", "0x7E0", "10 0B 22 F1 90 41 42 43 44 45 46 47 48", "0x7E9")
            Dim Log = P.Ui(Function() CType(P.Form.tpApplicationLog.Controls(0), ApplicationLogControl).ApplicationLogSpread.Sheets(0))
            Dim NoFlowControlErrors = Function() P.Ui(Function() Enumerable.Range(0, Log.RowCount).Count(Function(r) Log.GetText(r, 3).Contains("No flow control received")))
            Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() Enumerable.Range(0, Log.RowCount).Any(Function(r) Log.GetText(r, 3).Contains("No flow control received for expected id 0x7E9"))), 5))
            ' Counted here so the CAN FD sends below can be shown to add no such row.
            Dim ErrorsBeforeCANFD = NoFlowControlErrors()
            ' Both flags are still set after the timeout, so the device was not dropped.
            Assert.True(ClassGARVIDEX.Configuration.GARVIDEX(0, 0).DeviceStatusFlg AndAlso ClassGARVIDEX.Configuration.GARVIDEX(0, 0).InitializedFlg)

            ' Device ISO15765 mode: one 12 HH LL request, the setting saved, its warning text shown.
            P.Ui(Sub() C.cbAVTISO15765.Checked = True)
            ' In that mode the Expect MF box is hidden.
            Assert.False(P.Ui(Function() C.cbRcvExpectMF.Visible))
            ' Waits up to 30 for the ini to record the mode, since the file is written while the
            ' test goes on.
            Assert.True(ProgramFixture.WaitFor(Function() Ini().Contains("Configuration.ISO15765CAN0.Type = GARVIDEX"), 30))
            Assert.Contains("62 F1 90 41 42 43 44 45 46 47 48", Send("CAN0", "0x7E0", "22 F1 90 41 42 43 44 45 46 47 48", "0x7E8", "62"))
            ' The whole eleven-byte request reaches the device in one command.
            DeviceGot("12 00 0F 00 05 07 E0 22 F1 90 41 42 43 44 45 46 47 48")
            P.UiBegin(Sub() C.btnAVTISO15765Warning.PerformClick())
            Dim Viewer = P.WaitForWindow("ISO15765 Warning!")
            Assert.Contains("ISO15765 mode is ON", P.Ui(Function() CType(Viewer, TextEditor).tbTextEditor.Text))
            P.CloseWindow(Viewer)

            ' CAN FD, shown for CAN2 only, with and without the bit-rate switch.
            Assert.False(P.Ui(Function() C.cbCANFD.Visible))
            ' CAN2 is chosen and FD turned on, which makes the box visible.
            P.Ui(Sub()
                     C.cbCOMPortName.SelectedItem = "CAN2"
                     C.cbCANFD.Checked = True
                 End Sub)
            Assert.True(P.Ui(Function() C.cbCANFD.Visible))
            Send("CAN2", "0x7E2", "00 0B 22 F1 90 41 42 43 44 45 46 47 48", "0x7EA", "62")
            DeviceGot("11 11 02 20 07 E2 00 0B 22 F1 90 41 42 43 44 45 46 47 48")
            ' The bit-rate switch changes the frame the device gets; a short request is then sent
            ' with it on as well.
            P.Ui(Sub() C.cbHigh_NormalSpeed.Checked = True)
            Send("CAN2", "0x7E2", "00 0B 22 F1 90 41 42 43 44 45 46 47 48", "0x7EA", "62")
            DeviceGot("11 11 02 30 07 E2 00 0B 22 F1 90 41 42 43 44 45 46 47 48")
            Send("CAN2", "0x7E2", "02 10 03", "0x7EA", "50 03")
            DeviceGot("07 02 30 07 E2 02 10 03")
            ' A CAN FD message of up to 64 bytes goes out whole in one frame; it waits for no flow control.
            Assert.Equal(ErrorsBeforeCANFD, NoFlowControlErrors())
        Finally
            ' Speed, FD, port, object number and ISO15765 mode are all put back, so the saved
            ' settings match the start.
            P.Ui(Sub()
                     C.cbHigh_NormalSpeed.Checked = False
                     C.cbCANFD.Checked = False
                     C.cbCOMPortName.SelectedItem = "CAN0"
                     C.cbXmitObjectNumber.SelectedIndex = 2
                     C.cbAVTISO15765.Checked = False
                 End Sub)
        End Try
        ' Waits for the restored settings to reach the ini: ISO15765 off and object number 2 for
        ' CAN0.
        Assert.True(ProgramFixture.WaitFor(Function() Ini().Contains("Configuration.ISO15765CAN0.Type = None") AndAlso Ini().Contains("GARVIDEX423BufferXmitBufferObjectCAN0 = 2"), 30))
    End Sub
End Class
