Imports System.ComponentModel
Imports System.Reflection
''' <summary>The live application log and the saved logs.</summary>
<Collection("Program")>
Public Class ApplicationLogTests
    ''' <summary>
    ''' Fixture shared through the "Program" collection; every read or change of the form here goes
    ''' through its Ui or UiBegin calls, which run code on the UI thread.
    ''' </summary>
    Private ReadOnly P As ProgramFixture

    Public Sub New(Fixture As ProgramFixture)
        P = Fixture
    End Sub

    Private ReadOnly Property Log As ApplicationLogControl
        Get
            ' The control is looked up again on each use, as the first control of the application
            ' log tab page, inside a Ui call.
            Return P.Ui(Function() CType(P.Form.tpApplicationLog.Controls(0), ApplicationLogControl))
        End Get
    End Property

    ''' <summary>The grid rows as "code|subroutine|message".</summary>
    Private Function Rows() As List(Of String)
        ' Reads columns 1 to 3 of every grid row and joins them with "|". A row whose three cells
        ' are empty joins to "||" and is dropped, so only filled entries remain. For example, code
        ' -3000, subroutine Connect and message X give "-3000|Connect|X".
        Return P.Ui(Function()
                        Dim Sheet = Log.ApplicationLogSpread.Sheets(0)
                        Return Enumerable.Range(0, Sheet.RowCount).Select(Function(r) Sheet.GetText(r, 1) & "|" & Sheet.GetText(r, 2) & "|" & Sheet.GetText(r, 3)).
                            Where(Function(s) s <> "||").ToList()
                    End Function)
    End Function

    Private Function RowColour(Code As Integer) As String
        Return P.Ui(Function()
                        Dim Sheet = Log.ApplicationLogSpread.Sheets(0)
                        ' Takes the last row whose code column equals Code, so a code logged
                        ' several times by earlier tests yields its newest row. Last throws when
                        ' no row has that code, which fails the test.
                        Dim r = Enumerable.Range(0, Sheet.RowCount).Last(Function(i) Sheet.GetText(i, 1) = Code.ToString)
                        ' Returns the colour's name, so the asserts compare names such as "Violet"
                        ' rather than Color values.
                        Return Sheet.Rows(r).BackColor.Name
                    End Function)
    End Function

    Private Shared Function LiveLogText() As String
        ' Joins every AppLog_*.csv in the ApplicationLog folder, relative to the working
        ' directory, so the assertion need not know which file the entry went to.
        Return String.Join(vbLf, Directory.GetFiles("ApplicationLog", "AppLog_*.csv").Select(Function(f) File.ReadAllText(f)))
    End Function

    <Fact>
    Public Sub AFailedConnectAppearsAsAColouredRowAndInTheLogFile()
        ' Kept so the Finally block can put the configured port back for the tests that follow.
        Dim Port = ClassGARVIDEX.Configuration.GARVIDEX(0, 0).IPPort
        ClassGARVIDEX.Configuration.GARVIDEX(0, 0).IPPort = ProgramFixture.DevicePort + 1   ' nothing listens there
        Try
            ' The click returns before the connect attempt has failed, so the log row and the
            ' error box are waited for below.
            P.Ui(Sub() TestForm.PIF.GARVIDEX.GARVIDEXControl.btnNetworkState.PerformClick())
            Assert.True(ProgramFixture.WaitFor(Function() Rows().Any(Function(r) r.StartsWith("-3000|Connect|"))))
            ' The error box must be closed here, or it would stay open in front of the main window
            ' for later tests.
            Dim Box = P.WaitForWindow("Network Error!")
            Assert.NotNull(Box)
            P.CloseWindow(Box)
        Finally
            ' Clearing ConnectFlg and then waiting for isInConnect to drop lets the connect
            ' attempt end before the port and error flag are restored.
            ClassGARVIDEX.Configuration.GARVIDEX(0, 0).ConnectFlg = False
            ProgramFixture.WaitFor(Function() Not ClassGARVIDEX.Configuration.GARVIDEX(0, 0).isInConnect)
            ClassGARVIDEX.Configuration.GARVIDEX(0, 0).IPPort = Port
            ClassGARVIDEX.Configuration.GARVIDEX(0, 0).ErrorFlg = False
        End Try
        ' Checked after the Finally, so the device settings are restored even when this assertion
        ' fails.
        Assert.Equal("Violet", RowColour(-3000))
        Assert.Contains("-3000,Connect,Error: GARVIDEX Network: Error: Network Connection: Msg: ", LiveLogText())
    End Sub

    <Fact>
    Public Sub RowsAreColouredByTheRangeOfTheirCode()
        ' One code from each colour range the assertion below tells apart; -9015 and 1001 both
        ' come out LightBlue.
        For Each Code In {-1001, -4002, -9015, 1001}
            ' Format and argument are combined into the message: "Error : Message {0}" with "code
            ' -9015" gives "Error : Message code -9015", as the Contains check shows.
            TestForm.TestInfo.LogApplicationError.AddErrorEntry("Range", Code, "Error : Message {0}", "code " & Code)
        Next
        Assert.Equal({"Orange", "LightPink", "LightBlue", "LightBlue"}, {RowColour(-1001), RowColour(-4002), RowColour(-9015), RowColour(1001)})
        Assert.Contains("-9015|Range|Error : Message code -9015", Rows())
    End Sub

    ''' <summary>What File > Open does once the user picks a file in its dialog.</summary>
    Private Sub OpenInViewer(FileName As String)
        ' Begun without waiting, because opening may show a modal box, as in the malformed-file
        ' test, which would block a synchronous call.
        P.UiBegin(Sub()
                      Log.dlgOpenScript.FileName = FileName
                      ' Raises the dialog's protected OnFileOk through reflection, so the
                      ' program's FileOk handler runs with the chosen FileName without the dialog
                      ' being shown.
                      GetType(FileDialog).GetMethod("OnFileOk", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Log.dlgOpenScript, {New CancelEventArgs})
                  End Sub)
    End Sub

    <Fact>
    Public Sub ASavedLogIsShownAndCloseReturnsToTheLiveLog()
        TestForm.TestInfo.LogApplicationError.AddErrorEntry("Live", -9015, "Error : Message {0}", "before open")
        ' A header and two entries; the second message holds a comma, and the expected row keeps
        ' it whole after the third field.
        File.WriteAllText("SavedAppLog.csv", "Time,Error Code,Subroutine,Message" & vbCrLf & "2026-01-02 03:04:05,-2001,Saved,first" & vbCrLf & "2026-01-02 03:04:06,-4001,Saved,second, with comma" & vbCrLf)
        OpenInViewer(Path.GetFullPath("SavedAppLog.csv"))
        ' The grid then holds exactly the two saved rows; the live entry logged just before is no
        ' longer among them.
        Assert.True(ProgramFixture.WaitFor(Function() Rows().SequenceEqual({"-2001|Saved|first", "-4001|Saved|second, with comma"})))
        Assert.Contains("SavedAppLog.csv", P.Ui(Function() Log.AppLogFilenameLoaded.Text))

        ' Entries made while a saved log is shown go to the file only, and come back on Close.
        TestForm.TestInfo.LogApplicationError.AddErrorEntry("Live", -9015, "Error : Message {0}", "while viewing")
        ' Close empties the file name label and brings back the live rows, both the entry made
        ' before opening and the one made while the file was shown.
        P.Ui(Sub() Log.mnuClose.PerformClick())
        Assert.Equal("", P.Ui(Function() Log.AppLogFilenameLoaded.Text))
        Assert.Contains("-9015|Live|Error : Message while viewing", Rows())
        Assert.Contains("-9015|Live|Error : Message before open", Rows())
    End Sub

    <Fact>
    Public Sub AMalformedSavedLogGivesTheFileFormatError()
        ' The data row has only two of the four fields, which gives the file-format box instead of
        ' a loaded file.
        File.WriteAllText("BadAppLog.csv", "Time,Error Code,Subroutine,Message" & vbCrLf & "2026-01-02 03:04:05,-2001" & vbCrLf)
        OpenInViewer(Path.GetFullPath("BadAppLog.csv"))
        Dim Box = P.WaitForWindow("Error: File Format!")
        Assert.NotNull(Box)
        P.CloseWindow(Box)
        ' No file name is shown after the failure; Close is still pressed so the viewer is left on
        ' the live log for later tests.
        Assert.Equal("", P.Ui(Function() Log.AppLogFilenameLoaded.Text))
        P.Ui(Sub() Log.mnuClose.PerformClick())
    End Sub

    <Fact>
    Public Sub ALogLongerThanTheGridKeepsEveryEntryInOrder()
        ' Three more entries than the grid has rows now, so the grid has to grow. With 100 rows,
        ' entries g0 to g102 are logged and must appear in that order.
        Dim Count = P.Ui(Function() Log.ApplicationLogSpread.Sheets(0).RowCount) + 3
        For i = 0 To Count - 1
            TestForm.TestInfo.LogApplicationError.AddErrorEntry("Grow", -9015, "{0}", "g" & i)
        Next
        ' Only the Grow rows are compared, so entries left by other tests do not disturb the order
        ' check.
        Assert.Equal(Enumerable.Range(0, Count).Select(Function(i) "-9015|Grow|g" & i), Rows().Where(Function(Row) Row.StartsWith("-9015|Grow|")))

        ' Counted again because the grid may have grown above; the saved file is five rows longer
        ' than the grid is now.
        Count = P.Ui(Function() Log.ApplicationLogSpread.Sheets(0).RowCount) + 5
        File.WriteAllLines("LongAppLog.csv", {"Time,Error Code,Subroutine,Message"}.Concat(Enumerable.Range(0, Count).Select(Function(i) "2026-01-02 03:04:05,-2001,Long,l" & i)))
        OpenInViewer(Path.GetFullPath("LongAppLog.csv"))
        Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() Log.AppLogFilenameLoaded.Text).Contains("LongAppLog")))
        ' Rows are read before Close, since Close replaces them with the live log.
        Dim Saved = Rows()
        P.Ui(Sub() Log.mnuClose.PerformClick())
        Assert.Equal(Enumerable.Range(0, Count).Select(Function(i) "-2001|Long|l" & i), Saved)
    End Sub

    <Fact>
    Public Sub ACellOpensInTheTextEditorWithItsLineBreaks()
        Dim Result As String = Nothing
        ' Begun without waiting: the editor is modal and EditCellInTextEditor returns only once it
        ' closes. The "|" in the cell text is shown as a line break in the editor.
        P.UiBegin(Sub() Result = Log.EditCellInTextEditor("line one, a|line two", "Message", True))
        Dim Editor = P.WaitForWindow("View - Message")
        Assert.IsType(Of TextEditor)(Editor)
        Assert.Equal({"line one, a", "line two"}, P.Ui(Function() CType(Editor, TextEditor).tbTextEditor.Lines))
        P.CloseWindow(Editor, DialogResult.Cancel)
        ' Viewing gives the cell back unchanged.
        Assert.True(ProgramFixture.WaitFor(Function() Result IsNot Nothing))
        ' The line break comes back as "|", so the returned text equals the input exactly.
        Assert.Equal("line one, a|line two", Result)
    End Sub
End Class
