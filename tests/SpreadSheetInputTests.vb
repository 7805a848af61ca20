Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
''' <summary>The spreadsheet input dialog (MessageInput with SpreadSheetInput); its IP address and port dialogs.</summary>
<Collection("Program")>
Public Class SpreadSheetInputTests
    ''' <summary>
    ''' The one fixture of the "Program" collection, so every test here drives the same TestForm,
    ''' the same device process and the same ClassGARVIDEX.Configuration; the IP port test puts the
    ''' port back so later tests still find the device.
    ''' </summary>
    Private ReadOnly P As ProgramFixture

    ''' <summary>
    ''' xUnit hands the shared collection fixture to this constructor, and the tests only keep it.
    ''' </summary>
    Public Sub New(Fixture As ProgramFixture)
        P = Fixture
    End Sub

    ' File > SpreadSheet Input Example... as the user opens it.
    Private Function OpenExample() As MessageInput
        ' UiBegin, not Ui: the menu click opens a modal window, which would keep Invoke from
        ' returning until it closes, so the test thread instead finds the window with
        ' WaitForWindow.
        P.UiBegin(Sub() P.Form.mnuSpreadSheetExample.PerformClick())
        ' A match is a visible form whose title holds the text or whose type is named so; on a 15
        ' second timeout the result is Nothing, and later calls on it fail.
        Return CType(P.WaitForWindow("SpreadSheetInput Example"), MessageInput)
    End Function

    ''' <summary>
    ''' Every click, key and edit helper reaches the grid as the spread's first child control; any
    ''' other first child throws InvalidCastException here.
    ''' </summary>
    Private Shared Function Grid(Spread As FpSpread) As DataGridView
        Return CType(Spread.Controls(0), DataGridView)
    End Function

    ' The grid's own handling of a key press (the stand-in's grid is a DataGridView): arrows are its
    ' input keys, Tab and Enter dialog keys; the release raises KeyUp.
    Private Shared Sub Press(Spread As FpSpread, Key As Keys)
        ' The two protected methods take different arguments, so the If chooses both: arrows go to
        ' ProcessDataGridViewKey with a KeyEventArgs, other keys to ProcessDialogKey with the bare
        ' Keys value, and CObj gives both branches the type Object.
        Dim Arrow = Key = Keys.Up OrElse Key = Keys.Down OrElse Key = Keys.Left OrElse Key = Keys.Right
        GetType(DataGridView).GetMethod(If(Arrow, "ProcessDataGridViewKey", "ProcessDialogKey"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid(Spread), New Object() {If(Arrow, CObj(New KeyEventArgs(Key)), Key)})
        ' OnKeyUp is raised after the press so any handler on the grid's KeyUp runs as it would
        ' after a real key release.
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid(Spread), New Object() {New KeyEventArgs(Key)})
    End Sub

    ' Focus on a cell, then a left click on it; Modal for a click that opens a modal dialog.
    Private Sub Click(M As MessageInput, Spread As FpSpread, Row As Integer, Column As Integer, Optional Modal As Boolean = False)
        ' Makes the cell current, then raises a single left click at offset 5,5 inside it;
        ' DataGridViewCellMouseEventArgs and the grid indexer both take the column before the row.
        Dim Act As Action = Sub()
                                Go(M, Spread, Row, Column)
                                GetType(DataGridView).GetMethod("OnCellMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid(Spread), New Object() {New DataGridViewCellMouseEventArgs(Column, Row, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
                            End Sub
        ' For a modal click the work is only posted, and the caller waits for the dialog; Ui here
        ' would block until that dialog closed.
        If Modal Then
            P.UiBegin(Act)
        Else
            P.Ui(Act)
            ' The second Invoke pumps DoEvents so messages the click handler posted are handled
            ' before the test reads any state.
            P.Ui(Sub() Application.DoEvents())
        End If
    End Sub

    ''' <summary>
    ''' Depth-first walk giving the control itself and then every descendant; the file dialog test
    ''' searches it for the filter text, the file name box and the Open button.
    ''' </summary>
    Private Shared Function Texts(C As Control) As IEnumerable(Of Control)
        Return {C}.Concat(C.Controls.Cast(Of Control).SelectMany(AddressOf Texts))
    End Function

    ''' <summary>
    ''' The dialog is activated and the grid focused before CurrentCell is set, so the cell changes
    ''' in a focused grid as after a user's click.
    ''' </summary>
    Private Shared Sub Go(M As MessageInput, Spread As FpSpread, Row As Integer, Column As Integer)
        M.Activate()
        Grid(Spread).Focus()
        Grid(Spread).CurrentCell = Grid(Spread)(Column, Row)
    End Sub

    ' Types Text into a cell, then presses Enter if asked.
    Private Sub Type(M As MessageInput, Row As Integer, Column As Integer, Text As String, Optional Enter As Boolean = True)
        ' Text always goes into EditSpread; ControlsSpread holds the dialog's buttons, with row 0
        ' as Ok in these tests.
        Dim Spread = M.info.SpreadInput.EditSpread
        P.Ui(Sub()
                 Go(M, Spread, Row, Column)
                 ' BeginEdit(True) opens the editor with its text selected, and setting
                 ' EditingControl.Text replaces it; with Enter False the edit is left open, so the
                 ' following Ok click meets an unfinished edit as a user's would.
                 Grid(Spread).BeginEdit(True)
                 Grid(Spread).EditingControl.Text = Text
                 If Enter Then Press(Spread, Windows.Forms.Keys.Enter)
             End Sub)
        P.Ui(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' Ok is the cell at row 0, column 0 of ControlsSpread.
    ''' </summary>
    Private Sub Ok(M As MessageInput)
        Click(M, M.info.SpreadInput.ControlsSpread, 0, 0)
    End Sub

    ''' <summary>
    ''' Reads the value the dialog keeps in its input array rather than the grid text; several tests
    ''' check both, for example after Revert.
    ''' </summary>
    Private Function Cur(M As MessageInput, Row As Integer, Column As Integer) As String
        Return P.Ui(Function() M.info.SpreadInput.Info.InputArray.Edit.Array.Cells(Row, Column).Text.Value.Current)
    End Function

    ''' <summary>
    ''' Polls up to 5 seconds for the dialog to be hidden and returns False on timeout, which the
    ''' callers assert.
    ''' </summary>
    Private Function Closed(M As MessageInput) As Boolean
        Return ProgramFixture.WaitFor(Function() Not P.Ui(Function() M.Visible), 5)
    End Function

    Private Function Sheet(M As MessageInput) As SheetView
        Return P.Ui(Function() M.info.SpreadInput.EditSpread.ActiveSheet)
    End Function

    ' Picks an item of the open drop-down list (the stand-in's combo list is a context menu).
    Private Sub Pick(Item As String)
        ' ToolStripManager's private static "toolstrips" list of WeakReference holds every
        ' ToolStrip created, and it is the only way here to reach the open drop-down's
        ' ContextMenuStrip.
        Dim Strips = CType(GetType(ToolStripManager).GetField("toolstrips", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), List(Of WeakReference))
        Dim Found As ToolStripItem = Nothing
        ' Polls up to 5 seconds for a visible ContextMenuStrip with an item whose text is exactly
        ' Item; Nothing entries and collected targets drop out through the Where and TryCast.
        Assert.True(ProgramFixture.WaitFor(Function()
                                               Found = P.Ui(Function() Strips.Where(Function(w) w IsNot Nothing).Select(Function(w) TryCast(w.Target, ContextMenuStrip)).Where(Function(c) c IsNot Nothing AndAlso c.Visible).SelectMany(Function(c) c.Items.Cast(Of ToolStripItem)).FirstOrDefault(Function(i) i.Text = Item))
                                               Return Found IsNot Nothing
                                           End Function, 5))
        ' What a mouse click on the item raises: ItemClicked, then the list closes.
        Dim List = CType(Found.Owner, ContextMenuStrip)
        P.Ui(Sub()
                 ' OnItemClicked is raised on the owning strip rather than PerformClick on the
                 ' item, so handlers of the strip's ItemClicked event run.
                 GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(List, New Object() {New ToolStripItemClickedEventArgs(Found)})
                 List.Close()
             End Sub)
        ' This wait is not asserted: after up to 2 seconds the test goes on whether or not the
        ' list was disposed.
        ProgramFixture.WaitFor(Function() P.Ui(Function() List.IsDisposed), 2)
        P.Ui(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' PerformClick runs the menu item without opening the context menu, so the cell made current
    ''' beforehand with Go decides where Insert, Delete, Copy or Paste acts.
    ''' </summary>
    Private Sub Menu(M As MessageInput, Item As Func(Of SpreadSheetInput, ToolStripItem))
        P.Ui(Sub() Item(M.info.SpreadInput).PerformClick())
        P.Ui(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' Moving to the cell and pressing the key happen in one UI call, so no queued message can
    ''' change the current cell between them.
    ''' </summary>
    Private Sub KeyOn(M As MessageInput, Spread As FpSpread, Row As Integer, Column As Integer, Key As Keys)
        P.Ui(Sub()
                 Go(M, Spread, Row, Column)
                 Press(Spread, Key)
             End Sub)
        P.Ui(Sub() Application.DoEvents())
    End Sub

    <Fact>
    Public Sub ExampleFromTheMenuShowsEveryCellTypeAndOkClosesIt()
        Dim M = OpenExample()
        Dim Sheet = P.Ui(Function() M.info.SpreadInput.EditSpread.ActiveSheet)
        ' In the example, column 1 of rows 0 to 4 holds these cell types in this order, and row 5,
        ' column 0 is a check box.
        Assert.Equal({"ComboBoxCellType", "TextCellType", "ButtonCellType", "ButtonCellType", "ColorPickerCellType"},
                     P.Ui(Function() Enumerable.Range(0, 5).Select(Function(r) Sheet.GetCellType(r, 1).GetType.Name).ToArray()))
        Assert.IsType(Of CheckBoxCellType)(P.Ui(Function() Sheet.GetCellType(5, 0)))
        Assert.True(P.Ui(Function() M.info.SpreadInput.ContextMenuStrip1.Enabled AndAlso M.info.SpreadInput.CopyToolStripMenuItem1.Available))
        ' A filler cell, which has no text settings, takes text like any other.
        Type(M, 1, 2, "spare")
        Assert.Equal("spare", P.Ui(Function() Sheet.GetText(1, 2)))
        Ok(M)
        Assert.True(Closed(M))
        ' ActivatedRow records which control row closed the dialog: 0 here for Ok, 1 and 2 in
        ' later tests, and -1 after Escape.
        Assert.Equal(0, P.Ui(Function() M.info.SpreadInput.Info.InputArray.Controls.ActivatedRow))
    End Sub

    <Fact>
    Public Sub NumberAboveMaxIsClampedWarnedAndAcceptedOnTheSecondOk()
        Dim M = OpenExample()
        ' Without Enter the 9 is still being edited when Ok is clicked.
        Type(M, 1, 1, "9", False)
        Ok(M)
        ' The first Ok stores 8, the maximum in the example, writes a warning into column 3 of the
        ' same row and leaves the dialog open; a second Ok accepts the clamped value.
        Assert.Equal("8", Cur(M, 1, 1))
        Assert.Contains("Press Ok to Accept", P.Ui(Function() M.info.SpreadInput.EditSpread.ActiveSheet.GetText(1, 3)))
        Assert.True(P.Ui(Function() M.Visible))
        Ok(M)
        Assert.True(Closed(M))
    End Sub

    <Fact>
    Public Sub TextThatIsNoNumberIsAnErrorThatBlocksOkUntilMended()
        Dim M = OpenExample()
        Type(M, 1, 1, "abc", False)
        Ok(M)
        ' Unlike the clamp warning, this error keeps the dialog open through a second Ok.
        Assert.StartsWith("Error: Input Value: abc Must be numeric", P.Ui(Function() Sheet(M).GetText(1, 3)))
        Ok(M)
        Assert.True(P.Ui(Function() M.Visible))
        ' Once a numeric value is typed, the next Ok closes the dialog and stores it.
        Type(M, 1, 1, "3", False)
        Ok(M)
        Assert.True(Closed(M))
        Assert.Equal("3", Cur(M, 1, 1))
    End Sub

    <Fact>
    Public Sub ComboCheckBoxAndToggleButtonTakeTheUsersChoice()
        Dim M = OpenExample()
        ' The click opens the combo cell's drop-down list, and Pick chooses "True" from it.
        Click(M, M.info.SpreadInput.EditSpread, 0, 1)
        Pick("True")
        Assert.Equal("True", Cur(M, 0, 1))
        ' One click on the check box at row 5, column 0 stores True.
        Click(M, M.info.SpreadInput.EditSpread, 5, 0)
        Assert.Equal("True", Cur(M, 5, 0))
        ' Row 2, column 1 is a button cell: clicking it sets Edit.Activated and ActivatedRowIdx 2
        ' and leaves the dialog open, since Ok still has to close it.
        Click(M, M.info.SpreadInput.EditSpread, 2, 1)
        Assert.True(P.Ui(Function() M.info.SpreadInput.Info.InputArray.Edit.Activated AndAlso M.info.SpreadInput.Info.InputArray.Edit.ActivatedRowIdx = 2))
        Ok(M)
        Assert.True(Closed(M))
    End Sub

    <Fact>
    Public Sub CheckBoxEnablesTheButtonItNames()
        Dim M As MessageInput = Nothing
        P.Ui(Sub()
                 ' Before the dialog is built, control row 2 gets a Custom operation with True and
                 ' edit row 5 (the check box) one with False, both naming Revert at row 2, column
                 ' 0; the asserts show the button grey and not closing at first, then black and
                 ' closing once the check box is clicked.
                 Dim A = New SpreadSheetInput().ExampleInputArray()
                 Dim Run As New SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.EnableDisableControlButtonsStruct With {.Name = "Revert", .RowIdx = 2, .ColumnIdx = 0}
                 A.Controls.Array.Cells(2, 0).Operation.Settings(SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Custom, True, {Run})
                 A.Edit.Array.Cells(5, 0).Operation.Settings(SpreadSheetInput.InfoStruct.SpreadSheetStruct.CellStruct.OperationStruct.OperationTypes.Custom, False, {Run})
                 M = New MessageInput(A, "Check Box Buttons")
                 ' Show instead of ShowDialog, owned by the test form, so Ui returns and no
                 ' UiBegin is needed.
                 M.Show(P.Form)
             End Sub)
        Dim TextColor = Function() P.Ui(Function() CType(M.info.SpreadInput.ControlsSpread.ActiveSheet.GetCellType(2, 0), ButtonCellType).TextColor)
        Assert.Equal(Color.LightGray, TextColor())
        Click(M, M.info.SpreadInput.ControlsSpread, 2, 0)
        Assert.True(P.Ui(Function() M.Visible))
        Click(M, M.info.SpreadInput.EditSpread, 5, 0)
        Assert.Equal(Color.Black, TextColor())
        Click(M, M.info.SpreadInput.ControlsSpread, 2, 0)
        Assert.True(Closed(M))
        Assert.Equal(2, P.Ui(Function() M.info.SpreadInput.Info.InputArray.Controls.ActivatedRow))
    End Sub

    <Fact>
    Public Sub BrowseOpensTheFileDialogWithItsFilterAndWritesTheChosenFile()
        Dim M = OpenExample()
        ' The file lands in the current directory, which the fixture set to the test binaries'
        ' folder.
        File.WriteAllText("abc.ini", "")
        ' Modal is True because the browse button opens a file dialog.
        Click(M, M.info.SpreadInput.EditSpread, 3, 1, True)
        Dim Dialog = P.WaitForWindow("Select File")
        ' Every child control's text is joined, so the filter is found in whichever control shows
        ' it.
        Assert.Contains("INI (*.ini)", P.Ui(Function() String.Join("|", Texts(Dialog).Select(Function(c) c.Text))))
        ' The dialog opens in the folder it last showed, so the user gives the file's whole path.
        P.Ui(Sub() Texts(Dialog).First(Function(c) TypeOf c Is ComboBox AndAlso c.Text = "abc.ini").Text = Path.GetFullPath("abc.ini"))
        ' Open is pressed with UiBegin and the result is polled for, because the path is written
        ' into row 3, column 2 only after the dialog returns; Replace removes the mnemonic
        ' ampersand from the button text.
        P.UiBegin(Sub() Texts(Dialog).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick())
        Assert.True(ProgramFixture.WaitFor(Function() Cur(M, 3, 2) <> ""))
        Assert.Equal(Path.GetFullPath("abc.ini"), Cur(M, 3, 2))
        Assert.Equal(Cur(M, 3, 2), P.Ui(Function() Sheet(M).GetText(3, 2)))
        P.CloseWindow(M)
        File.Delete("abc.ini")
    End Sub

    <Fact>
    Public Sub RevertAndCancelGiveBackTheFirstValues()
        Dim M = OpenExample()
        ' With Enter, the 3 is committed before Revert.
        Type(M, 1, 1, "3")
        ' Control row 2 puts the starting 5 back in both the stored value and the grid text and
        ' leaves the dialog open.
        Click(M, M.info.SpreadInput.ControlsSpread, 2, 0)
        Assert.Equal("5", Cur(M, 1, 1))
        Assert.Equal("5", P.Ui(Function() Sheet(M).GetText(1, 1)))
        Type(M, 1, 1, "4")
        ' Control row 1 closes the dialog, gives back the first value 5 and records ActivatedRow
        ' 1.
        Click(M, M.info.SpreadInput.ControlsSpread, 1, 0)
        Assert.True(Closed(M))
        Assert.Equal("5", Cur(M, 1, 1))
        Assert.Equal(1, P.Ui(Function() M.info.SpreadInput.Info.InputArray.Controls.ActivatedRow))
    End Sub

    <Fact>
    Public Sub InsertAndDeleteRowsFromTheContextMenu()
        Dim M = OpenExample()
        ' Returns "grid rows/array rows" so that each step checks the grid and the stored array
        ' changed together; the example starts at 6/6.
        Dim Rows = Function() P.Ui(Function() Sheet(M).RowCount & "/" & M.info.SpreadInput.Info.InputArray.Edit.Array.RowCount)
        Dim Before = Rows()
        P.Ui(Sub() Go(M, M.info.SpreadInput.EditSpread, 1, 1))
        ' Inserting at row 1 pushes the old row 1 down, so its label "Number Of Power Supplies:"
        ' is then read at row 2.
        Menu(M, Function(S) S.InsertRowToolStripMenuItem)
        Assert.Equal("7/7", Rows())
        Assert.Equal("Number Of Power Supplies:", P.Ui(Function() Sheet(M).GetText(2, 0)))
        Type(M, 1, 1, "new")
        Assert.Equal("new", Cur(M, 1, 1))
        P.Ui(Sub()
                 Go(M, M.info.SpreadInput.EditSpread, 1, 1)
                 ' Row 1 is selected as well as current, and the delete removes it: the count
                 ' returns to Before and the label to row 1.
                 Grid(M.info.SpreadInput.EditSpread).Rows(1).Selected = True
             End Sub)
        Menu(M, Function(S) S.DeleteRowsToolStripMenuItem)
        Assert.Equal(Before, Rows())
        Assert.Equal("Number Of Power Supplies:", P.Ui(Function() Sheet(M).GetText(1, 0)))
        P.Ui(Sub() Go(M, M.info.SpreadInput.EditSpread, 1, 1))
        ' Insert with selection fills the new row with default texts: a heading, an unknown value
        ' and a missing-description note.
        Menu(M, Function(S) S.InsertRowWSelectionToolStripMenuItem)
        Assert.Equal("Heading1|Unknown1|;Description information is missing", P.Ui(Function() String.Join("|", Enumerable.Range(0, 3).Select(Function(c) Sheet(M).GetText(1, c)))))
        ' Down to one row, then a row inserted at the first.
        P.Ui(Sub()
                 Go(M, M.info.SpreadInput.EditSpread, 0, 1)
                 ' Every row but the last is selected, so the delete leaves one row, 1/1, and the
                 ' insert that follows shows inserting at row 0 of a one-row sheet gives 2/2.
                 For r = 0 To Sheet(M).RowCount - 2
                     Grid(M.info.SpreadInput.EditSpread).Rows(r).Selected = True
                 Next
             End Sub)
        Menu(M, Function(S) S.DeleteRowsToolStripMenuItem)
        Assert.Equal("1/1", Rows())
        P.Ui(Sub() Go(M, M.info.SpreadInput.EditSpread, 0, 1))
        Menu(M, Function(S) S.InsertRowToolStripMenuItem)
        Assert.Equal("2/2", Rows())
        P.CloseWindow(M)
    End Sub

    <Fact>
    Public Sub CopyCutPasteAndPasteInsertFromTheContextMenu()
        Dim M = OpenExample()
        P.Ui(Sub() Go(M, M.info.SpreadInput.EditSpread, 1, 1))
        ' The 5 copied from row 1, column 1 is pasted into row 3, column 2.
        Menu(M, Function(S) S.CopyToolStripMenuItem1)
        P.Ui(Sub() Go(M, M.info.SpreadInput.EditSpread, 3, 2))
        Menu(M, Function(S) S.PasteToolStripMenuItem1)
        Assert.Equal("5", Cur(M, 3, 2))
        P.Ui(Sub() Go(M, M.info.SpreadInput.EditSpread, 1, 1))
        Menu(M, Function(S) S.CutToolStripMenuItem1)
        Assert.Equal("", Cur(M, 1, 1))
        P.Ui(Sub() Go(M, M.info.SpreadInput.EditSpread, 4, 1))
        ' Paste Insert at row 4 adds a row with the cut 5 in column 1 and columns 0 and 2 empty,
        ' so the count goes from 6 to 7 and "Choose Color:" moves down to row 5.
        Menu(M, Function(S) S.PasteInsertToolStripMenuItem1)
        Assert.Equal(7, P.Ui(Function() Sheet(M).RowCount))
        Assert.Equal("|5|", P.Ui(Function() Cur(M, 4, 0) & "|" & Cur(M, 4, 1) & "|" & Cur(M, 4, 2)))
        Assert.Equal("Choose Color:", P.Ui(Function() Sheet(M).GetText(5, 0)))
        P.CloseWindow(M)
    End Sub

    <Fact>
    Public Sub TabAndArrowsMoveOverTheEditableCellsAndEscCloses()
        Dim M = OpenExample()
        Dim At = Function() P.Ui(Function() Sheet(M).ActiveRowIndex & "," & Sheet(M).ActiveColumnIndex)
        ' Tab from 1,1 goes to the filler cell at 1,2; Down from 1,1 and Up from 3,1 both end at
        ' 2,1.
        KeyOn(M, M.info.SpreadInput.EditSpread, 1, 1, Keys.Tab)
        Assert.Equal("1,2", At())
        KeyOn(M, M.info.SpreadInput.EditSpread, 1, 1, Keys.Down)
        Assert.Equal("2,1", At())
        KeyOn(M, M.info.SpreadInput.EditSpread, 3, 1, Keys.Up)
        Assert.Equal("2,1", At())
        ' Escape closes the dialog and leaves ActivatedRow at -1.
        KeyOn(M, M.info.SpreadInput.EditSpread, 2, 1, Keys.Escape)
        Assert.True(Closed(M))
        Assert.Equal(-1, P.Ui(Function() M.info.SpreadInput.Info.InputArray.Controls.ActivatedRow))
    End Sub
    ' The GARVIDEX tab's IPAddress button; a wrong address asks again.
    <Fact>
    Public Sub IPAddressDialogAsksAgainForAWrongAddressAndTakesARightOne()
        Dim G = TestForm.PIF.GARVIDEX.GARVIDEXControl
        ' UiBegin because the button opens a modal input dialog.
        P.UiBegin(Sub() G.btnSetIPAddress.PerformClick())
        Dim D = CType(P.WaitForWindow("Enter IP Address"), MessageInput)
        ' The dialog starts with the current address, the one the fixture wrote into the
        ' configuration file.
        Assert.Equal(ProgramFixture.DeviceAddress, P.Ui(Function() D.info.SpreadInput.EditSpread.ActiveSheet.GetText(0, 1)))
        ' 300 is above 255, so this cannot be a dotted IPv4 address.
        Type(D, 0, 1, "300.1.2.3", False)
        Ok(D)
        Dim Again As MessageInput = Nothing
        ' The wrong address brings up a new dialog with the same title; while D is still visible
        ' WaitForWindow can return it, so the loop waits for a different instance.
        Assert.True(ProgramFixture.WaitFor(Function()
                                               Again = TryCast(P.WaitForWindow("Enter IP Address"), MessageInput)
                                               Return Again IsNot Nothing AndAlso Again IsNot D
                                           End Function))
        Assert.Contains("not set in the correct notation", P.Ui(Function() Again.info.SpreadInput.tbMessage.Text))
        Type(Again, 0, 1, ProgramFixture.DeviceAddress)
        Ok(Again)
        ' The button's return to its normal color is taken as the sign that the dialog has
        ' finished.
        Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() G.btnSetIPAddress.BackColor = TesterParameters.btnUnHighLight)))
        Assert.Equal(ProgramFixture.DeviceAddress, ClassGARVIDEX.Configuration.IpAddresses)
    End Sub

    ' The IPPort button; a port above 10004 is clamped to it.
    <Fact>
    Public Sub IPPortDialogClampsThePortToItsRange()
        Dim G = TestForm.PIF.GARVIDEX.GARVIDEXControl
        ' 20000 is clamped to 10004; the device port then goes back in so that later tests in the
        ' collection still reach the device on 10003.
        For Each Port In {"20000", CStr(ProgramFixture.DevicePort)}
            P.UiBegin(Sub() G.btnIPPort.PerformClick())
            Dim D = CType(P.WaitForWindow("Enter IP Port"), MessageInput)
            Type(D, 0, 1, Port, False)
            Ok(D)
            Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() G.btnIPPort.BackColor = TesterParameters.btnUnHighLight)))
            Assert.Equal(If(Port = "20000", 10004, ProgramFixture.DevicePort), ClassGARVIDEX.Configuration.IPPort)
        Next
    End Sub
End Class
