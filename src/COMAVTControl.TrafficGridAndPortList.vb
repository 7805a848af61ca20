' Feeds a traffic grid with comma-separated COM records, and filters those records through a
' context menu whose checked items pick the units and port names to show. It also keeps a
' port-name list and a store of diagnostic commands keyed by name and port. UpdatecbPortNameItems
' rebuilds the menu in a fixed layout: one item per DUT, then a "-" item, then a GARVIDEX item,
' then one item for each CAN and LIN port of the selected unit. DisplayCOMSpreadRowText, the click
' handler and DisplayCOMEnabled all treat menu indexes below NoOfDUTs as unit items and the rest
' as port items. A menu item counts as checked when its Image is not Nothing. The enable and clear
' actions are passed on to device COMHandlers in either the GARVIDEX grid or the GARVIDEXExtra
' array, and the methods that may run off the UI thread marshal through Invoke.
Partial Public Class COMAVTControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Appends at most one row per call. With a blank extra-port name, the row is added only when
    ''' the menu item at index DUTNo is checked and a checked port item matches field 4. With a
    ''' non-blank name, the row is added only when field 4 equals that name, and the menu is not
    ''' consulted. Text must yield at least six fields, because fields 2, 4 and 5 are read by index.
    ''' </summary>
    Public Sub DisplayCOMSpreadRowText(Text As String, GARVIDEXExtraPortName As String)

        Dim Idx As Integer
        Dim SpreadRowFields() As String
        Dim DUTNo As Integer
        Dim Columns As Integer

        ' The last character of Text is dropped before splitting. For example, "a,b,3,c,P1,XMIT;"
        ' becomes six fields, which gives DUT number 3, port "P1" and direction "XMIT".
        SpreadRowFields = Text.Substring(0, Text.Length - 1).Split(","c)

        If GARVIDEXExtraPortName.Trim.Length = 0 Then
            Idx = -1
            ' DUTNo is used directly as a menu index, so the number in field 2 must fall within
            ' cmsDisplayCOMMenu.Items or the lookup throws.
            DUTNo = CInt(Val32(SpreadRowFields(2).Trim))
            ' Only items after the DUT items are scanned. The first checked item whose text equals
            ' field 4, ignoring case, adds the row, and Exit For stops the scan so duplicate item
            ' names still add just one row.
            For Idx = TestForm.TestInfo.NoOfDUTs To cmsDisplayCOMMenu.Items.Count - 1
                If Not IsNothing(cmsDisplayCOMMenu.Items(DUTNo).Image) AndAlso cmsDisplayCOMMenu.Items(Idx).Text.Trim.ToUpper = SpreadRowFields(4).Trim.ToUpper AndAlso Not IsNothing(cmsDisplayCOMMenu.Items(Idx).Image) Then
                    ' The oldest row is dropped before the new one is appended. With
                    ' rtbCOMDisplayMaxLines at 500 and 501 rows, one row is removed and one is
                    ' added, so the sheet settles at max + 1 rows.
                    If DisplayCOMSpread.Sheets(0).RowCount > rtbCOMDisplayMaxLines Then
                        DisplayCOMSpread.Sheets(0).Rows(0).Remove()
                    End If
                    DisplayCOMSpread.ActiveSheet.RowCount = DisplayCOMSpread.ActiveSheet.RowCount + 1
                    ' Extra fields beyond the sheet's ColumnCount are dropped. For example, 8
                    ' fields with 6 columns fill columns 0 to 5, while fewer fields leave the
                    ' trailing cells of the row empty.
                    Columns = SpreadRowFields.Length
                    If SpreadRowFields.Length > DisplayCOMSpread.Sheets(0).ColumnCount Then
                        Columns = DisplayCOMSpread.Sheets(0).ColumnCount
                    End If
                    For i As Integer = 0 To Columns - 1
                        DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, i).Text = SpreadRowFields(i)
                    Next
                    ' Field 5 is compared without trimming, so only an exact "XMIT" in any letter
                    ' case takes the transmit colours. Rows on the GARVIDEX channel get the AVTCMD
                    ' colour pair instead of the plain pair.
                    If SpreadRowFields(5).ToUpper = "XMIT" Then
                        If SpreadRowFields(4).Trim.ToUpper = ClassGARVIDEX.ChannelTypes.GARVIDEX.ToString Then
                            ' The colour covers the new row from column 0 through Columns - 1.
                            DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Columns - 1).BackColor = TextAVTCMDMessageXmit
                        Else
                            DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Columns - 1).BackColor = TextXmit
                        End If
                    Else
                        If SpreadRowFields(4).Trim.ToUpper = ClassGARVIDEX.ChannelTypes.GARVIDEX.ToString Then
                            DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Columns - 1).BackColor = TextAVTCMDMessageRcvr
                        Else
                            DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Columns - 1).BackColor = TextRcvr
                        End If
                    End If
                    Exit For
                End If
            Next
        Else
            ' This extra-port path ignores the menu check states entirely and always uses the
            ' plain transmit and receive colours.
            If GARVIDEXExtraPortName.Trim.ToUpper = SpreadRowFields(4).Trim.ToUpper Then

                If DisplayCOMSpread.Sheets(0).RowCount > rtbCOMDisplayMaxLines Then
                    DisplayCOMSpread.Sheets(0).Rows(0).Remove()
                End If
                DisplayCOMSpread.ActiveSheet.RowCount = DisplayCOMSpread.ActiveSheet.RowCount + 1
                Columns = SpreadRowFields.Length
                If SpreadRowFields.Length > DisplayCOMSpread.Sheets(0).ColumnCount Then
                    Columns = DisplayCOMSpread.Sheets(0).ColumnCount
                End If
                For i As Integer = 0 To Columns - 1
                    If i <= DisplayCOMSpread.Sheets(0).ColumnCount - 1 Then
                        DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, i).Text = SpreadRowFields(i)
                    End If
                Next
                If SpreadRowFields(5).ToUpper = "XMIT" Then
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Columns - 1).BackColor = TextXmit
                Else
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Columns - 1).BackColor = TextRcvr
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' On a non-UI thread the method re-enters itself through Invoke. Any exception from Invoke is
    ''' caught and discarded, which leaves the grid rows as they were.
    ''' </summary>
    Public Sub InitDisplayCOMSpreadRowsToZero()

        If Me.InvokeRequired Then
            Dim d As New dInitDisplayCOMSpreadRowsToZero(AddressOf InitDisplayCOMSpreadRowsToZero)
            Try
                Me.Invoke(d)
            Catch ex As Exception

            End Try
        Else
            DisplayCOMSpread.Sheets(0).RowCount = 0 ' Reset Display COM Spreadsheet
        End If

    End Sub

    ''' <summary>
    ''' Only a right-click on the group box opens the selection menu.
    ''' </summary>
    Private Sub gbDisplayCOM_MouseClick(sender As Object, e As MouseEventArgs) Handles gbDisplayCOM.MouseClick

        If e.Button = MouseButtons.Right Then
            ' Open a context menu.
            ShowDisplayCOMMenu(e, gbDisplayCOM)
        End If

    End Sub

    Private Sub ShowDisplayCOMMenu(MouseEvents As System.Windows.Forms.MouseEventArgs, control As System.Windows.Forms.Control)

        ' The menu's top-left corner is placed 5 pixels up and left of the click, so the pointer
        ' starts inside the menu. With AutoClose off, the menu stays open across item clicks until
        ' the MouseLeave handler hides it.
        Dim p As Point = MouseEvents.Location : p.X -= 5 : p.Y -= 5
        cmsDisplayCOMMenu.AutoClose = False
        cmsDisplayCOMMenu.Show(control, p)

    End Sub

    ''' <summary>
    ''' Adds one item and sets its starting check state. If CheckCOMMenuItems is True and the list
    ''' is non-empty, the item is checked only when its exact text, compared case-sensitively, was
    ''' in the list. In every other case it starts checked, so on a first build every item is
    ''' checked.
    ''' </summary>
    Public Sub AddcmsDisplayCOMMenuItem(MenuName As String, COMMenuItems As List(Of String), CheckCOMMenuItems As Boolean)

        cmsDisplayCOMMenu.Items.Add(MenuName)
        If CheckCOMMenuItems AndAlso COMMenuItems.Count > 0 Then
            ' The item just added is always the last one, so Count - 1 addresses it.
            If COMMenuItems.Contains(cmsDisplayCOMMenu.Items(cmsDisplayCOMMenu.Items.Count - 1).Text) Then
                cmsDisplayCOMMenu.Items(cmsDisplayCOMMenu.Items.Count - 1).Image = My.Resources.check
            Else
                cmsDisplayCOMMenu.Items(cmsDisplayCOMMenu.Items.Count - 1).Image = Nothing ' Remove the Autochecked Select
            End If
        Else
            cmsDisplayCOMMenu.Items(cmsDisplayCOMMenu.Items.Count - 1).Image = My.Resources.check
        End If
        ' Every item gets the click handler, including the "-" item. Items are created fresh after
        ' Items.Clear, so each new item carries a single handler.
        AddHandler cmsDisplayCOMMenu.Items(cmsDisplayCOMMenu.Items.Count - 1).Click, AddressOf InternalPopupMenuClickHandler

    End Sub

    ''' <summary>
    ''' Toggles the clicked item between checked (Image set) and unchecked (Image Nothing), then
    ''' optionally copies that state across a group. The item's position comes from IndexOf, so the
    ''' handler depends on the menu layout built by UpdatecbPortNameItems.
    ''' </summary>
    Private Sub InternalPopupMenuClickHandler(ByVal Sender As Object, ByVal e As System.EventArgs)

        Dim menuItem As ToolStripMenuItem
        Dim index As Integer

        menuItem = DirectCast(Sender, ToolStripMenuItem)
        index = cmsDisplayCOMMenu.Items.IndexOf(menuItem)

        If cmsDisplayCOMMenu.Items(index).Image Is Nothing Then
            cmsDisplayCOMMenu.Items(index).Image = My.Resources.check
            cmsDisplayCOMMenu.Items(index).Visible = True
        Else
            cmsDisplayCOMMenu.Items(index).Image = Nothing
            cmsDisplayCOMMenu.Items(index).Visible = True
        End If

        ' The group is chosen by whether the item text contains "DUT", ignoring case, and not by
        ' the item's position in the menu.
        If cmsDisplayCOMMenu.Items(index).Text.ToUpper.Contains("DUT") Then
            If My.Computer.Keyboard.CtrlKeyDown Then
                For i As Integer = 0 To TestForm.TestInfo.NoOfDUTs - 1
                    If i <> index Then
                        cmsDisplayCOMMenu.Items(i).Image = cmsDisplayCOMMenu.Items(index).Image
                        cmsDisplayCOMMenu.Items(i).Visible = cmsDisplayCOMMenu.Items(index).Visible
                    End If
                Next
            End If
        Else
            ' Selected Port Name, if Shift key down then select port name across all Ports
            If My.Computer.Keyboard.ShiftKeyDown Then
                ' With Shift held, the clicked item's state is copied to every item from NoOfDUTs
                ' onward. That range includes the "-" and GARVIDEX items and the clicked item
                ' itself.
                For i As Integer = TestForm.TestInfo.NoOfDUTs To cmsDisplayCOMMenu.Items.Count - 1
                    cmsDisplayCOMMenu.Items(i).Image = cmsDisplayCOMMenu.Items(index).Image
                    cmsDisplayCOMMenu.Items(i).Visible = cmsDisplayCOMMenu.Items(index).Visible
                Next
            End If
        End If

        ' Items below NoOfDUTs behave as a single choice, and this block runs after the Ctrl copy.
        ' Example: with 4 DUTs, clicking checked item 1 unchecks it, items 0, 2 and 3 are cleared,
        ' the count i stays 0, and item 1 is checked again. Any click in this range therefore ends
        ' with exactly the clicked item checked.
        If index < TestForm.TestInfo.NoOfDUTs Then
            Dim i As Integer = 0
            For idx As Integer = 0 To TestForm.TestInfo.NoOfDUTs - 1
                If idx <> index Then
                    cmsDisplayCOMMenu.Items(idx).Image = Nothing
                    cmsDisplayCOMMenu.Items(idx).Visible = True
                End If
                If Not IsNothing(cmsDisplayCOMMenu.Items(idx).Image) Then i += 1
            Next
            If i = 0 Then
                ' Check the selected Menu Item, since they can't uncheck
                cmsDisplayCOMMenu.Items(index).Image = My.Resources.check
                cmsDisplayCOMMenu.Items(index).Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' AutoClose is restored to True before Hide. ShowDisplayCOMMenu turns it off again the next
    ''' time the menu opens.
    ''' </summary>
    Private Sub cmsDisplayCOMMenu_MouseLeave(sender As Object, e As EventArgs) Handles cmsDisplayCOMMenu.MouseLeave

        ' This event is all that is needed to auto close the context menu
        cmsDisplayCOMMenu.AutoClose = True
        cmsDisplayCOMMenu.Hide()

    End Sub

    ''' <summary>
    ''' Aligns three checkboxes right to left from the group box's right edge, with 3-pixel gaps.
    ''' Example: a box width of 400 and a cbDisplayCOMEnabled width of 80 give Left 317. A cbClear
    ''' width of 60 then gives 254, and a cbLogToFolder width of 90 gives 161. Invoke exceptions are
    ''' discarded, as in InitDisplayCOMSpreadRowsToZero.
    ''' </summary>
    Public Sub Resize_Invoke()

        If Me.InvokeRequired Then
            Dim d As New dResize_Invoke(AddressOf Resize_Invoke)
            Try
                Me.Invoke(d)
            Catch ex As Exception

            End Try
        Else
            cbDisplayCOMEnabled.Left = gbDisplayCOM.Width - (cbDisplayCOMEnabled.Width + 3)
            cbClear.Left = cbDisplayCOMEnabled.Left - (cbClear.Width + 3)
            cbLogToFolder.Left = cbClear.Left - (cbLogToFolder.Width + 3)
        End If

    End Sub

    Private Sub cbDisplayCOMEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles cbDisplayCOMEnabled.CheckedChanged

        DisplayCOMEnabled()

    End Sub

    ''' <summary>
    ''' Sends the cbDisplayCOMEnabled state to device COMHandlers through SetDisplayCOMTraffic. The
    ''' menu items' check states are not consulted; an item only needs text that FindAVTCOMPortIdx
    ''' resolves.
    ''' </summary>
    Public Sub DisplayCOMEnabled()

        Dim GARVIDEXParameters As ClassGARVIDEX.GARVIDEXParametersStruct

        ' A single structure is reused. Initialize is called for each unit before
        ' FindAVTCOMPortIdx, and Idx and OffsetOfDUTIdx are read only after a lookup returns True.
        GARVIDEXParameters = New ClassGARVIDEX.GARVIDEXParametersStruct

        ' Traffic display is toggled for every unit whose first GARVIDEX reports a device, not only the
        ' selected unit, on each port item that resolves to one of its ports.
        For IntDUTIdx As Integer = 0 To TestForm.TestInfo.NoOfDUTs - 1
            If ClassGARVIDEX.Configuration.GARVIDEX(IntDUTIdx, 0).DeviceStatusFlg Then
                GARVIDEXParameters.Initialize(IntDUTIdx)
                For idx As Integer = TestForm.TestInfo.NoOfDUTs To cmsDisplayCOMMenu.Items.Count - 1
                    If GARVIDEXParameters.FindAVTCOMPortIdx(cmsDisplayCOMMenu.Items(idx).Text) Then
                        SetDisplayCOMTraffic(GARVIDEXParameters.Idx, GARVIDEXParameters.OffsetOfDUTIdx, cbDisplayCOMEnabled.Checked)
                    End If
                Next
            End If
        Next

        If ClassGARVIDEX.Configuration.GARVIDEXExtraCnt > 0 AndAlso _DUTidx >= ClassGARVIDEX.Configuration.GARVIDEXCnt Then
            ' Extra devices are indexed by _DUTidx minus GARVIDEXCnt. With GARVIDEXCnt 4 and _DUTidx 5, this
            ' reads GARVIDEXExtra(1). Only a _DUTidx at or above GARVIDEXCnt denotes an extra device.
            If ClassGARVIDEX.Configuration.GARVIDEXExtra(_DUTidx - ClassGARVIDEX.Configuration.GARVIDEXCnt).DeviceStatusFlg Then
                ' SetDisplayCOMTraffic uses the GARVIDEXExtra array only when the OffsetOfDUTIdx
                ' left by Initialize is negative.
                GARVIDEXParameters.Initialize(_DUTidx - ClassGARVIDEX.Configuration.GARVIDEXCnt)
                SetDisplayCOMTraffic(GARVIDEXParameters.Idx, GARVIDEXParameters.OffsetOfDUTIdx, cbDisplayCOMEnabled.Checked)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when both GARVIDEXCnt and GARVIDEXExtraCnt are zero. Each array is checked for
    ''' Nothing before it is indexed, but the indexes passed in must lie within that array's bounds.
    ''' </summary>
    Public Sub SetDisplayCOMTraffic(GARVIDEXIdx As Integer, GARVIDEXOffsetOfDUTIdx As Integer, State As Boolean)

        If ClassGARVIDEX.Configuration.GARVIDEXCnt > 0 OrElse ClassGARVIDEX.Configuration.GARVIDEXExtraCnt > 0 Then
            ' A negative offset selects the extra-device array, where GARVIDEXIdx indexes GARVIDEXExtra.
            ' Nothing happens when no handler exists.
            If GARVIDEXOffsetOfDUTIdx >= 0 Then
                If Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEX) AndAlso Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).COMHandler) Then
                    ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).COMHandler.SetDisplayCOMTraffic(State)
                End If
            Else
                If Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEXExtra) AndAlso Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXIdx).COMHandler) Then
                    ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXIdx).COMHandler.SetDisplayCOMTraffic(State)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The loop body uses only _ExtraGARVIDEXNo, _DUTidx and _GARVIDEXOffsetOfDUTIdx, so every pass
    ''' clears the same handler's queue. The number of passes equals the number of items after the
    ''' DUT items, and with none the queue is not touched. The grid is emptied in every case.
    ''' </summary>
    Public Sub ClearDisplayCOMAVTQueue()

        For idx As Integer = TestForm.TestInfo.NoOfDUTs To cmsDisplayCOMMenu.Items.Count - 1
            ' A non-negative _ExtraGARVIDEXNo selects the extra device. Otherwise the regular device at
            ' (_DUTidx, _GARVIDEXOffsetOfDUTIdx) is cleared.
            If _ExtraGARVIDEXNo >= 0 Then
                If Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).COMHandler) Then
                    ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).COMHandler.ClearDisplayCOMQueue()
                End If
            Else
                If Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).COMHandler) Then
                    ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).COMHandler.ClearDisplayCOMQueue()
                End If
            End If
        Next

        ' This goes through the Invoke-aware reset, so the grid rows are cleared on the UI thread.
        InitDisplayCOMSpreadRowsToZero()

    End Sub

    ''' <summary>
    ''' cbClear acts as a momentary button. Unchecking it raises CheckedChanged again, but with
    ''' Checked False the second call does nothing.
    ''' </summary>
    Private Sub cbClear_CheckedChanged(sender As Object, e As EventArgs) Handles cbClear.CheckedChanged

        If cbClear.Checked Then
            ClearDisplayCOMAVTQueue()
            cbClear.CheckState = CheckState.Unchecked
        End If

    End Sub

    ''' <summary>
    ''' Looks up the first valid command whose name and port match, ignoring case. It then updates
    ''' that command, or appends a new one when none matches, and in both cases sets
    ''' DiagnosticCOMCommands_UpdatedFlg. cbCOMPortName.SelectedItem must not be Nothing when a name
    ''' is entered.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click

        Dim idx As Integer = -1
        Dim CNIdx As Integer
        Dim DiagnosticCOMCommand As DiagnosticCOMCommandStruct

        If Not IsNothing(DiagnosticCOMCommands) AndAlso cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then
            ' Find the cbDiagnosticCOMMsg list index with the Command Name
            For CNIdx = 0 To DiagnosticCOMCommands.Length - 1
                ' The selected port text has "(Disabled)" removed and is then trimmed. For
                ' example, "P1 (Disabled)" becomes "P1 " and then "P1", so disabled ports match
                ' stored commands by their plain name.
                If DiagnosticCOMCommands(CNIdx).Valid AndAlso cbDiagnosticCOMMsg.Text.Trim.ToUpper = DiagnosticCOMCommands(CNIdx).Name.ToUpper _
                   AndAlso cbCOMPortName.SelectedItem.ToString.Replace("(Disabled)", "").Trim.ToUpper = DiagnosticCOMCommands(CNIdx).PortName.ToUpper Then
                    idx = CNIdx
                    Exit For
                End If
            Next
        End If

        If idx >= 0 AndAlso cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then
            ' Only the IDs and data are overwritten; the stored Name and PortName keep their
            ' original spelling.
            DiagnosticCOMCommand = DiagnosticCOMCommands(idx)  ' Structure's are copied by value, so load a copy of it into "DiagnosticCOMCommand" variable
            DiagnosticCOMCommand.XmitId = tbSendID.Text.Trim ' Update IDs, Xmit Data, and Return Id
            DiagnosticCOMCommand.XmitData = tbSendMessage.Text.Trim
            DiagnosticCOMCommand.RcvId = tbRcvID.Text.Trim
            DiagnosticCOMCommand.Valid = True
            DiagnosticCOMCommands(idx) = DiagnosticCOMCommand ' Load the Updated Structure Copy, "DiagnosticCOMCommand" variable, into the array structure 
            Configuration.DiagnosticCOMCommands_UpdatedFlg = True
        ElseIf idx = -1 AndAlso cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then ' Not found so this is a new msg ID
            ' The array grows by one element. For example, with Length 3, ReDim Preserve (3) gives
            ' 4 elements and the new command goes into index 3, which is Length - 1.
            If IsNothing(DiagnosticCOMCommands) Then
                ReDim DiagnosticCOMCommands(0)
            Else
                ' Entries marked invalid stay in the array. Because the search requires Valid,
                ' re-adding a removed name and port appends a new element rather than reusing the
                ' old one.
                ReDim Preserve DiagnosticCOMCommands(DiagnosticCOMCommands.Length)
            End If
            DiagnosticCOMCommand = New DiagnosticCOMCommandStruct
            DiagnosticCOMCommand.Name = cbDiagnosticCOMMsg.Text.Trim
            DiagnosticCOMCommand.XmitId = tbSendID.Text.Trim
            DiagnosticCOMCommand.XmitData = tbSendMessage.Text.Trim
            DiagnosticCOMCommand.RcvId = tbRcvID.Text.Trim
            DiagnosticCOMCommand.PortName = cbCOMPortName.SelectedItem.ToString.Replace("(Disabled)", "").Trim
            DiagnosticCOMCommand.Valid = True
            DiagnosticCOMCommands(DiagnosticCOMCommands.Length - 1) = DiagnosticCOMCommand
            Configuration.DiagnosticCOMCommands_UpdatedFlg = True
            ' The raw selected item is passed on, and it can still contain the "(Disabled)"
            ' suffix.
            SetupcbDiagnosticCOMMsgForPortName(cbCOMPortName.SelectedItem.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Removal only clears Valid, so the array never shrinks and the indexes of the other commands
    ''' stay unchanged.
    ''' </summary>
    Private Sub BtnRemove_Click(sender As Object, e As EventArgs) Handles BtnRemove.Click

        Dim idx As Integer = -1

        If Not IsNothing(DiagnosticCOMCommands) AndAlso cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then
            ' Find the cbDiagnosticCOMMsg list index with the Command Name
            For i As Integer = 0 To DiagnosticCOMCommands.Length - 1
                If DiagnosticCOMCommands(i).Valid AndAlso cbDiagnosticCOMMsg.Text.Trim.ToUpper = DiagnosticCOMCommands(i).Name.ToUpper _
                   AndAlso cbCOMPortName.SelectedItem.ToString.Replace("(Disabled)", "").Trim.ToUpper = DiagnosticCOMCommands(i).PortName.ToUpper Then
                    idx = i
                    Exit For
                End If
            Next
        End If

        If idx >= 0 Then
            DiagnosticCOMCommands(idx).Valid = False
            SetupcbDiagnosticCOMMsgForPortName(cbCOMPortName.SelectedItem.ToString)
            Configuration.DiagnosticCOMCommands_UpdatedFlg = True
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the port-name combo box and the display menu for the unit _DUTidx. Check states
    ''' carry over by item text, while the combo selection carries over by position.
    ''' </summary>
    Public Sub UpdatecbPortNameItems()

        Dim GARVIDEXOffsetOfDUTIdx As Integer

        ' Only regular units are handled here. Indexes at or above GARVIDEXCnt denote extra devices.
        If _DUTidx < 0 OrElse _DUTidx >= ClassGARVIDEX.Configuration.GARVIDEXCnt Then
            Exit Sub
        End If

        ' The old SelectedIndex is kept as a number. After the rebuild it can point to a different
        ' port if the port list changed order or length.
        Dim i As Integer = cbCOMPortName.SelectedIndex
        ' Captures the text of every checked item before the menu is cleared.
        ' AddcmsDisplayCOMMenuItem uses these texts to re-check items with the same names.
        Dim PortNamesList As List(Of String) = New List(Of String)

        ' Grab PortNames to be displayed on the Port Name Diagnostic COM List
        For idx As Integer = 0 To cmsDisplayCOMMenu.Items.Count - 1
            If Not IsNothing(cmsDisplayCOMMenu.Items(idx).Image) Then
                PortNamesList.Add(cmsDisplayCOMMenu.Items(idx).Text)
            End If
        Next

        ' Setup the DUTIdx items in the Diagnostic COM port List
        cbCOMPortName.Items.Clear()
        ' The flag is cleared just before it is tested, so every call rebuilds the menu. It is set
        ' to True again only after the port loops finish.
        _cmsDisplayCOMMenuSetupFlg = False

        If Not _cmsDisplayCOMMenuSetupFlg Then
            cmsDisplayCOMMenu.Items.Clear()
            ' Add DUT menu to the Display Com Menu
            For idx As Integer = 0 To TestForm.TestInfo.NoOfDUTs - 1
                ' DUT items are passed False, so every unit item starts checked. Their texts run
                ' "GARVIDEX - 01", "GARVIDEX - 02" and so on.
                AddcmsDisplayCOMMenuItem("GARVIDEX - " & (idx + 1).ToString("00"), PortNamesList, False)
            Next
            AddcmsDisplayCOMMenuItem("-", PortNamesList, False)
            AddcmsDisplayCOMMenuItem(ClassGARVIDEX.ChannelTypes.GARVIDEX.ToString, PortNamesList, True)
            ' _DUTidx is used as a menu index, which assumes it is below NoOfDUTs.
            cmsDisplayCOMMenu.Items(_DUTidx).Visible = True
        End If

        ' Add both GARVIDEX Types
        For GARVIDEXOffsetOfDUTIdx = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
            For CANIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfCANPortsPerGARVIDEX - 1
                If ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).DeviceStatusFlg AndAlso ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).InitializedFlg AndAlso _
                   ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).CAN(CANIdx).Use AndAlso Not ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).ErrorFlg Then
                    If ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).CAN(CANIdx).Enabled Then
                        cbCOMPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).CAN(CANIdx).PortName.Trim)
                    Else
                        cbCOMPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).CAN(CANIdx).PortName.Trim & " (Disabled)")
                    End If
                    If Not _cmsDisplayCOMMenuSetupFlg Then
                        AddcmsDisplayCOMMenuItem(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).CAN(CANIdx).PortName.Trim, PortNamesList, True)
                    End If
                Else
                    cbCOMPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).CAN(CANIdx).PortName.Trim & " (Disabled)")
                    If Not _cmsDisplayCOMMenuSetupFlg Then
                        AddcmsDisplayCOMMenuItem(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).CAN(CANIdx).PortName.Trim, PortNamesList, True)
                    End If
                End If
            Next

            For LINIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfLINPortsPerGARVIDEX - 1
                If ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).DeviceStatusFlg AndAlso ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).InitializedFlg AndAlso _
                   ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).LIN(LINIdx).Use AndAlso Not ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).ErrorFlg Then
                    If ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).LIN(LINIdx).Enabled Then
                        cbCOMPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).LIN(LINIdx).PortName.Trim)
                    Else
                        cbCOMPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).LIN(LINIdx).PortName.Trim & " (Disabled)")
                    End If
                    If Not _cmsDisplayCOMMenuSetupFlg Then
                        AddcmsDisplayCOMMenuItem(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).LIN(LINIdx).PortName.Trim, PortNamesList, True)
                    End If
                Else
                    cbCOMPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).LIN(LINIdx).PortName.Trim & " (Disabled)")
                    If Not _cmsDisplayCOMMenuSetupFlg Then
                        AddcmsDisplayCOMMenuItem(ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, GARVIDEXOffsetOfDUTIdx).LIN(LINIdx).PortName.Trim, PortNamesList, True)
                    End If
                End If
            Next
        Next

        _cmsDisplayCOMMenuSetupFlg = True

        ' Re-Select Port Name after new list of Port Names has been generated,
        ' if the previous Port Name has been removed, then disable Port Name selection controls
        If cbCOMPortName.Items.Count = 0 Then
            cbCOMPortName.Text = ""
            SetCOMEnDis(False)
        Else
            cbCOMPortName.SelectedIndex = i
            If cbCOMPortName.SelectedIndex = -1 Then
                SetCOMEnDis(False)
            End If
        End If

        ' Change Group Box text if there aren't Display COM Context Menu Items
        If cmsDisplayCOMMenu.Items.Count > 0 Then
            gbDisplayCOM.Text = "Display COM (Right-Click to Select DUT / PortName)"
        Else
            gbDisplayCOM.Text = "Display COM"
        End If

    End Sub

    ''' <summary>
    ''' Pressing Enter in either the command box or the message box sends the command.
    ''' </summary>
    Private Sub cbDiagnosticCOMMsg_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbDiagnosticCOMMsg.KeyPress

        If e.KeyChar = vbCr Then
            BtnSendCommand()
        End If

    End Sub

    Private Sub tbSendMessage_KeyPress(ByVal sender As Object, e As KeyPressEventArgs) Handles tbSendMessage.KeyPress

        If e.KeyChar = vbCr Then
            BtnSendCommand()
        End If

    End Sub

    ''' <summary>
    ''' The outer test lets editing and navigation keys through untouched and resets the box colour
    ''' for them. Ctrl+C and Shift+Delete count as editing keys here. Every other key must be a hex
    ''' digit (0-9, A-F), Space, Ctrl+V or Shift+Insert, or it is suppressed.
    ''' </summary>
    Private Sub tbSendMessage_KeyDown(sender As Object, e As KeyEventArgs) Handles tbSendMessage.KeyDown

        If (e.KeyCode <> Keys.Return AndAlso
            Not (e.KeyCode = Keys.Delete AndAlso e.Shift) AndAlso
            Not (e.KeyCode = Keys.C AndAlso e.Control) AndAlso
            e.KeyCode <> Keys.Up AndAlso
            e.KeyCode <> Keys.Down AndAlso
            e.KeyCode <> Keys.Left AndAlso
            e.KeyCode <> Keys.Right AndAlso
            e.KeyCode <> Keys.Home AndAlso
            e.KeyCode <> Keys.End AndAlso
            e.KeyCode <> Keys.Back AndAlso ' Backspace
            e.KeyCode <> Keys.ShiftKey AndAlso
            e.KeyCode <> Keys.Delete) Then

            If (e.KeyCode <> Keys.NumPad0 AndAlso
                e.KeyCode <> Keys.NumPad1 AndAlso
                e.KeyCode <> Keys.NumPad2 AndAlso
                e.KeyCode <> Keys.NumPad3 AndAlso
                e.KeyCode <> Keys.NumPad4 AndAlso
                e.KeyCode <> Keys.NumPad5 AndAlso
                e.KeyCode <> Keys.NumPad6 AndAlso
                e.KeyCode <> Keys.NumPad7 AndAlso
                e.KeyCode <> Keys.NumPad8 AndAlso
                e.KeyCode <> Keys.NumPad9 AndAlso
                e.KeyCode <> Keys.D0 AndAlso
                e.KeyCode <> Keys.D1 AndAlso
                e.KeyCode <> Keys.D2 AndAlso
                e.KeyCode <> Keys.D3 AndAlso
                e.KeyCode <> Keys.D4 AndAlso
                e.KeyCode <> Keys.D5 AndAlso
                e.KeyCode <> Keys.D6 AndAlso
                e.KeyCode <> Keys.D7 AndAlso
                e.KeyCode <> Keys.D8 AndAlso
                e.KeyCode <> Keys.D9 AndAlso
                e.KeyCode <> Keys.A AndAlso
                e.KeyCode <> Keys.B AndAlso
                e.KeyCode <> Keys.C AndAlso
                e.KeyCode <> Keys.D AndAlso
                e.KeyCode <> Keys.E AndAlso
                e.KeyCode <> Keys.F AndAlso
                Not (e.KeyCode = Keys.V AndAlso e.Control) AndAlso
                Not (e.KeyCode = Keys.Insert AndAlso e.Shift) AndAlso
                e.KeyCode <> Keys.Space) Then
                e.SuppressKeyPress = True
            Else
                ' A space is refused right after another space, so hex bytes are separated by
                ' single spaces.
                If e.KeyCode = Keys.Space AndAlso tbSendMessage.Text.Length > 0 AndAlso tbSendMessage.Text.Substring(tbSendMessage.Text.Length - 1, 1) = " " Then
                    e.SuppressKeyPress = True
                ElseIf Configuration.FoundAVTCANPortIdx = 0 OrElse Configuration.FoundAVTCANPortIdx = 1 Then
                    If (tbSendMessage.Text.Replace(" ", "").Length / 2 >= 4096) Then e.SuppressKeyPress = True
                ElseIf Configuration.FoundAVTCANPortIdx = 2 OrElse Configuration.FoundAVTCANPortIdx = 3 Then
                    If (tbSendMessage.Text.Replace(" ", "").Length / 2 >= 8192) Then e.SuppressKeyPress = True
                Else
                    ' For any other port index the limit is 8 bytes. Example: "01 02 03 04 05 06
                    ' 07 0" has 15 hex characters, and 7.5 is below 8, so one more digit is
                    ' allowed. At 16 characters the count reaches 8 and further keys are blocked.
                    If (tbSendMessage.Text.Replace(" ", "").Length / 2 >= 8) Then e.SuppressKeyPress = True
                End If

            End If
        Else
            ' Only the editing and navigation keys restore TextNormal; typed hex digits leave the
            ' colour unchanged.
            tbSendMessage.BackColor = TextNormal
        End If

    End Sub
End Class
