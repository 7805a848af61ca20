' Drives the network-status, command-send and traffic-log parts of the GARVIDEXControl user
' control from the shared ClassGARVIDEX.Configuration grid of devices, which is indexed by device
' and DUT offset. UpdateNetworkStatus reads each entry's DeviceStatusFlg and ErrorFlg, together
' with the current button text, to pick a display state. btnNetworkState_Click only raises
' ConnectFlg, DisconnectFlg and NetworkStateChangedFlg, and the "Connecting" text it leaves behind
' steers the next status update. BtnSendCommand parses hex from tbSendMessage, queues it on a main
' or extra device and marks main entries Altered, which the next status update turns into the
' InitializeGARVIDEX warning. FormatDisplayCOMSpreadSpreadSheet builds the log sheet,
' SetupDisplayCOMSpreadColumns sizes its columns, and DisplayCOMSpreadRowText appends
' comma-separated log lines as coloured rows.
Imports FarPoint.Win.Spread

Partial Public Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' May be called from any thread. A call from another thread is re-posted to the UI thread
    ''' through the dUpdateNetworkStatus delegate, and any exception from Invoke is dropped, so a
    ''' failed marshal leaves the display as it was.
    ''' </summary>
    Public Sub UpdateNetworkStatus()
        If Me.InvokeRequired Then
            Dim d As New dUpdateNetworkStatus(AddressOf UpdateNetworkStatus)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception
            End Try
        Else
            ' The counts span the whole device grid, not just the entry this control shows at
            ' (_AVTidx, _GARVIDEXOffsetOfDUTIdx).
            Dim GARVIDEXConnectedCnt As Integer = 0
            Dim GARVIDEXDisconnectedCnt As Integer = 0

            ' Every GARVIDEXCnt by NoOfAVTsPerDut entry is counted. With 2 and 2, four entries are
            ' checked, and one that is down is enough to take the disconnected branch.
            For GARVIDEXLp As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                For DUTOffsetFirstGARVIDEX As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                    If Not ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLp, DUTOffsetFirstGARVIDEX).DeviceStatusFlg Then
                        GARVIDEXDisconnectedCnt += 1
                    Else
                        GARVIDEXConnectedCnt += 1
                    End If
                Next
            Next

            ' With no devices configured, the panel switches to a disabled look.
            ' Contains("Connect") matches "Connect", "Disconnect" and "Connecting", so this runs
            ' once; after the text becomes "Disabled", later calls leave these controls untouched.
            ' The IP address and port buttons stay enabled so an address can still be entered.
            If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 Then
                If btnNetworkState.Text.Contains("Connect") Then
                    lblModel.Text = "Model: None"
                    btnNetworkState.Text = "Disabled"
                    lblNetworkState.Text = "GARVIDEXCnt = 0"
                    lblNetworkState.BackColor = TesterParameters.StatusBad
                    tblGARVIDEXSettings.BackColor = TesterParameters.WarningCondition
                    gbGARVIDEXSettings.BackColor = TesterParameters.WarningCondition
                    gbNetwork.BackColor = TesterParameters.ControlTransparent
                    gbWarning.Visible = False
                    btnInitializeGARVIDEX.Enabled = False
                    btnSend.Enabled = False
                    btnSendDwnFile.Enabled = False

                    btnSetIPAddress.Enabled = True
                    btnIPPort.Enabled = True
                    btnPortUpdate.Enabled = False
                End If
            ElseIf GARVIDEXDisconnectedCnt > 0 Then
                ' A device is down. From the idle "Connect" state or a stale "Disconnect" state,
                ' the panel shows Disconnected. A text of "Disabled" matches neither test in this
                ' branch, so nothing here changes it.
                If btnNetworkState.Text = "Connect" OrElse btnNetworkState.Text = "Disconnect" Then
                    lblModel.Text = "Model: GARVIDEX-425"
                    btnNetworkState.Text = "Connect"
                    lblNetworkState.Text = "Disconnected"
                    lblNetworkState.BackColor = TesterParameters.StatusBad
                    tblGARVIDEXSettings.BackColor = TesterParameters.WarningCondition
                    gbNetwork.BackColor = TesterParameters.ControlTransparent
                    gbRelay.BackColor = TesterParameters.WarningCondition
                    gbWarning.Visible = False
                    btnNetworkState.BackColor = Color.Cyan
                    btnInitializeGARVIDEX.Enabled = False
                    btnSend.Enabled = False
                    btnSendDwnFile.Enabled = False

                    btnSetIPAddress.Enabled = True
                    btnIPPort.Enabled = True
                    btnPortUpdate.Enabled = False

                ElseIf btnNetworkState.Text = "Connecting" Then
                    ' While a connect request from btnNetworkState_Click is pending, only the
                    ' ErrorFlg of the entry at (_AVTidx, _GARVIDEXOffsetOfDUTIdx) decides the
                    ' outcome. An error resets the panel to Connect and shows that entry's
                    ' ErrorMsg; otherwise the buttons stay disabled while the request is pending.
                    If ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg Then
                        lblModel.Text = "Model: GARVIDEX-425"
                        btnNetworkState.Text = "Connect"
                        lblNetworkState.Text = "Disconnected"
                        lblNetworkState.BackColor = TesterParameters.StatusBad
                        tblGARVIDEXSettings.BackColor = TesterParameters.WarningCondition
                        gbNetwork.BackColor = TesterParameters.ControlTransparent
                        gbRelay.BackColor = TesterParameters.WarningCondition
                        btnNetworkState.BackColor = Color.Cyan
                        gbWarning.Visible = False
                        btnInitializeGARVIDEX.Enabled = False
                        btnSend.Enabled = False
                        btnSendDwnFile.Enabled = False

                        btnSetIPAddress.Enabled = True
                        btnIPPort.Enabled = True
                        btnPortUpdate.Enabled = False
                        ' MessageBox.Show is modal, so this method, and the UI thread running it,
                        ' waits here until the dialog is dismissed.
                        MessageBox.Show(ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).ErrorMsg, "Network Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Else
                        ' Still connecting with no error: every action button is disabled, the IP
                        ' buttons included, so the address cannot change mid-connect. The button
                        ' text stays "Connecting".
                        gbWarning.Visible = False
                        btnInitializeGARVIDEX.Enabled = False
                        btnSend.Enabled = False
                        btnSendDwnFile.Enabled = False

                        btnSetIPAddress.Enabled = False
                        btnIPPort.Enabled = False
                        btnPortUpdate.Enabled = False
                    End If
                End If
            ElseIf ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg Then
                ' All devices report connected, but the shown entry has an error. The panel reads
                ' Disconnected as in the branch above, yet here the IP address and port buttons
                ' stay disabled.
                lblModel.Text = "Model: GARVIDEX-425"
                btnNetworkState.Text = "Connect"
                lblNetworkState.Text = "Disconnected"
                lblNetworkState.BackColor = TesterParameters.StatusBad
                tblGARVIDEXSettings.BackColor = TesterParameters.WarningCondition
                gbNetwork.BackColor = TesterParameters.ControlTransparent
                gbRelay.BackColor = TesterParameters.WarningCondition
                gbWarning.Visible = False
                btnNetworkState.BackColor = Color.Cyan
                btnInitializeGARVIDEX.Enabled = False
                btnSend.Enabled = False
                btnSendDwnFile.Enabled = False

                btnSetIPAddress.Enabled = False
                btnIPPort.Enabled = False
                btnPortUpdate.Enabled = False
            Else
                ' Every device is connected and the shown entry has no error, so the panel shows
                ' Connected and sending is enabled. WarningMsg collects text from the two checks
                ' that follow, and stays empty if neither fires.
                Dim WarningMsg As String = ""

                lblModel.Text = "Model: GARVIDEX-425"
                btnNetworkState.Text = "Disconnect"
                lblNetworkState.Text = "Connected"
                lblNetworkState.BackColor = TesterParameters.StatusGood
                tblGARVIDEXSettings.BackColor = TesterParameters.ControlTransparent
                gbNetwork.BackColor = TesterParameters.StatusGood
                gbRelay.BackColor = TesterParameters.StatusGood

                ' The ISO 15765 setting is read from the cbAVTISO15765 checkbox reached through
                ' TestForm.PIF.GARVIDEX.COMControl, not from a field of this control.
                If TestForm.PIF.GARVIDEX.COMControl.cbAVTISO15765.Checked Then
                    WarningMsg &= "GARVIDEX 15765 is Enabled." & System.Environment.NewLine
                    WarningMsg &= "GARVIDEX settings required to operate in this mode." & System.Environment.NewLine &
                        System.Environment.NewLine
                    ' This resets the button colour, but the Altered check below runs afterwards
                    ' and can still turn the button pink.
                    btnInitializeGARVIDEX.BackColor = TesterParameters.ControlTransparent
                End If

                ' Altered is read at _GARVIDEX.Idx and _GARVIDEX.OffsetOfDUTIdx, while the
                ' ErrorFlg checks above use _AVTidx and _GARVIDEXOffsetOfDUTIdx. BtnSendCommand
                ' sets Altered each time it queues a command on a main entry.
                If ClassGARVIDEX.Configuration.GARVIDEX(_GARVIDEX.Idx, _GARVIDEX.OffsetOfDUTIdx).Altered Then
                    WarningMsg &= "The InitializeGARVIDEX process has not been performed or GARVIDEX Commands have been sent after the InitializeGARVIDEX process." & System.Environment.NewLine &
                        System.Environment.NewLine
                    WarningMsg &= "The Port configuration may have been altered from the current settings!" & System.Environment.NewLine
                    btnInitializeGARVIDEX.BackColor = Color.LightPink
                End If

                ' The warning box and the pink InitializeGARVIDEX button only appear when at least one
                ' warning was collected. Otherwise the button colour is reset.
                If WarningMsg.Length > 0 Then
                    rtbInitializeWarning.Font = New Font("MS Sans Serif", 9, FontStyle.Bold)
                    rtbInitializeWarning.BackColor = Color.LightPink
                    rtbInitializeWarning.Text = WarningMsg
                    gbWarning.Visible = True
                Else
                    gbWarning.Visible = False
                    btnInitializeGARVIDEX.BackColor = TesterParameters.ControlTransparent
                End If


                ' The highlight set by btnNetworkState_Click is removed once the connection is
                ' confirmed.
                btnNetworkState.BackColor = TesterParameters.btnUnHighLight

                btnInitializeGARVIDEX.Enabled = True
                btnSend.Enabled = True
                btnSendDwnFile.Enabled = True

                ' Address and port are locked while connected. They unlock again in the
                ' Disconnected states above that enable them.
                btnSetIPAddress.Enabled = False
                btnIPPort.Enabled = False
                ' Port update is offered only when the CAN port selected in _GARVIDEX is enabled on the
                ' selected device.
                If ClassGARVIDEX.Configuration.GARVIDEX(_GARVIDEX.Idx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).Enabled Then
                    btnPortUpdate.Enabled = True
                Else
                    btnPortUpdate.Enabled = False
                End If
            End If

            ' IP labels and the logging checkbox are refreshed in every state, including GARVIDEXCnt =
            ' 0.
            lblIPAddress.Text = ClassGARVIDEX.Configuration.IpAddresses
            ' IpAddresses is shown as stored; IPPort is numeric and is converted to text.
            lblIPPort.Text = ClassGARVIDEX.Configuration.IPPort.ToString

            ' The checkbox is set from Write_AVTCMDMessages on every refresh, so after an update
            ' it always shows the stored setting.
            If ClassGARVIDEX.Configuration.Write_AVTCMDMessages Then
                cbLogGARVIDEXCommandMessages.CheckState = CheckState.Checked
            Else
                cbLogGARVIDEXCommandMessages.CheckState = CheckState.Unchecked
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets request flags only; no device is opened or closed here. Which request is made depends
    ''' on whether any entry in the grid is down, not on the current button text.
    ''' </summary>
    Private Sub btnNetworkState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNetworkState.Click
        If ClassGARVIDEX.Configuration.GARVIDEXCnt > 0 Then
            Dim GARVIDEXConnectedCnt As Integer = 0
            Dim GARVIDEXDisconnectedCnt As Integer = 0

            For GARVIDEXLp As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                For DUTOffsetFirstGARVIDEX As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                    If Not ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLp, DUTOffsetFirstGARVIDEX).DeviceStatusFlg Then
                        GARVIDEXDisconnectedCnt += 1
                    Else
                        GARVIDEXConnectedCnt += 1
                    End If
                Next
            Next

            ' At least one entry is down, so everything is reconnected. Entries that are up are
            ' also asked to disconnect, and every entry has its ErrorFlg cleared and ConnectFlg
            ' raised. With a 2 by 2 grid and one entry down, three entries get DisconnectFlg and
            ' all four get ConnectFlg.
            If GARVIDEXDisconnectedCnt > 0 Then
                For GARVIDEXLp As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                    For DUTOffsetFirstGARVIDEX As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                        If ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLp, DUTOffsetFirstGARVIDEX).DeviceStatusFlg Then
                            ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLp, DUTOffsetFirstGARVIDEX).DisconnectFlg = True
                        End If
                        ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLp, DUTOffsetFirstGARVIDEX).ErrorFlg = False
                        ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLp, DUTOffsetFirstGARVIDEX).ConnectFlg = True
                    Next
                Next

                ' UpdateNetworkStatus looks for the "Connecting" text to keep the buttons disabled
                ' or to report ErrorFlg.
                btnNetworkState.BackColor = TesterParameters.btnHighLight
                gbNetwork.BackColor = TesterParameters.btnHighLight
                btnNetworkState.Text = "Connecting"
            Else
                ' All entries are up, so each one gets DisconnectFlg. The button text is left for
                ' UpdateNetworkStatus to change once the status flags drop.
                For GARVIDEXLp As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                    For DUTOffsetFirstGARVIDEX As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                        If ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLp, DUTOffsetFirstGARVIDEX).DeviceStatusFlg Then
                            ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLp, DUTOffsetFirstGARVIDEX).DisconnectFlg = True
                        End If
                    Next
                Next
            End If
        End If

        ' This is raised on every click, even when GARVIDEXCnt is 0.
        ClassGARVIDEX.Configuration.NetworkStateChangedFlg = True
    End Sub

    ''' <summary>
    ''' Restores the saved splitter position of sc1GARVIDEX and lines up the two checkboxes in
    ''' gbDisplayCOM. Like the other public methods, it marshals itself to the UI thread first.
    ''' </summary>
    Public Sub Resize_Invoke()
        If Me.InvokeRequired Then
            Dim d As New dResize_Invoke(AddressOf Resize_Invoke)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception
            End Try
        Else
            ' If the SplitContainer rejects the stored distance, the current distance is written
            ' back into Info so the rejected value is not tried again.
            Try
                Me.sc1GARVIDEX.SplitterDistance = Info.sc1GARVIDEX_SplitterDistance
            Catch ex As Exception
                Info.sc1GARVIDEX_SplitterDistance = sc1GARVIDEX.SplitterDistance
            End Try

            ' Right-aligns the checkbox with a 3 pixel gap and places cbClear to its left with
            ' another 3 pixels. With gbDisplayCOM 400 wide, the checkbox 80 and cbClear 50, the
            ' checkbox sits at 317 and cbClear at 264.
            cbDisplayCOMEnabled.Left = Me.gbDisplayCOM.Width - (Me.cbDisplayCOMEnabled.Width + 3)
            cbClear.Left = cbDisplayCOMEnabled.Left - (cbClear.Width + 3)
        End If
    End Sub

    ''' <summary>
    ''' Clears the queued traffic lines of the device this control shows: an extra device when
    ''' _ExtraGARVIDEXNo is zero or more, otherwise the main entry at (_AVTidx,
    ''' _GARVIDEXOffsetOfDUTIdx). Nothing happens while traffic display is off or the device has no
    ''' COMHandler. This method does not marshal to the UI thread.
    ''' </summary>
    Public Sub ClearDisplayAVTCMDMessageTrafficQueue()
        If _ExtraGARVIDEXNo >= 0 Then
            'Is in the Extra Tab 
            If ClassGARVIDEX.Configuration.DisplayAVTCMDMessageTraffic And
                    Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).COMHandler) Then
                ClassGARVIDEX.Configuration.GARVIDEXExtra(_ExtraGARVIDEXNo).COMHandler.ClearDisplayAVTCMDMessageTrafficQueue()
            End If
        ElseIf ClassGARVIDEX.Configuration.DisplayAVTCMDMessageTraffic AndAlso Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).COMHandler) Then
            ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).COMHandler.ClearDisplayAVTCMDMessageTrafficQueue()
        End If
    End Sub

    Public Sub InitDisplayCOMSpreadRowsToZero()
        If Me.InvokeRequired Then
            Dim d As New dInitDisplayCOMSpreadRowsToZero(AddressOf InitDisplayCOMSpreadRowsToZero)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception
            End Try
        Else
            ' A RowCount of zero drops every logged row but keeps the columns and their
            ' formatting.
            Me.DisplayCOMSpread.Sheets(0).RowCount = 0
        End If
    End Sub

    Private Sub cbDisplayCOMEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDisplayCOMEnabled.CheckedChanged
        ' UpdateDisplayAVTCMDMessageTrafficEnabled sets the bypass flag, so only user clicks reach
        ' the configuration.
        If Not cbDisplayCOMEnabled_CheckedChanged_BypassAction Then
            DisplayAVTCMDMessageTraffic(cbDisplayCOMEnabled.Checked)
        End If
    End Sub

    Public Sub UpdateDisplayAVTCMDMessageTrafficEnabled()
        If Me.InvokeRequired Then
            Dim d As New dUpdateDisplayAVTCMDMessageTrafficEnabled(AddressOf UpdateDisplayAVTCMDMessageTrafficEnabled)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception
            End Try
        Else
            ' The flag is raised while the checkbox is set from code, so the CheckedChanged
            ' handler does not write the value back into ClassGARVIDEX.Configuration. It is cleared
            ' right after.
            cbDisplayCOMEnabled_CheckedChanged_BypassAction = True
            If ClassGARVIDEX.Configuration.DisplayAVTCMDMessageTraffic Then
                cbDisplayCOMEnabled.CheckState = CheckState.Checked
            Else
                cbDisplayCOMEnabled.CheckState = CheckState.Unchecked
            End If
            cbDisplayCOMEnabled_CheckedChanged_BypassAction = False
        End If
    End Sub

    ''' <summary>
    ''' Only the setting in ClassGARVIDEX.Configuration changes. Nothing in this control is redrawn here.
    ''' </summary>
    Public Sub DisplayAVTCMDMessageTraffic(ByVal State As Boolean)
        ClassGARVIDEX.Configuration.DisplayAVTCMDMessageTraffic = State
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        BtnSendCommand()
    End Sub
    Private Sub BtnSendCommand()
        ' SubName and the message format travel with ErrStruct into AddToCommandsToSend.
        Const SubName As String = "BtnSendCommand"
        Dim RtnData As Byte() = Nothing
        Dim RtnDataLen As Integer = 0
        ' Code starts at NONE and becomes GARVIDEXSendCommand only after valid hex has been
        ' parsed.
        Dim ErrStruct As New ClassGARVIDEX.ErrorCode With {.SubRoutine = SubName, .MessageFormat = "Error: GARVIDEX CAN CMD: {0}", .Code = ClassGARVIDEX.ErrorCodes.NONE, .Message = ""}
        Dim Command As New ClassGARVIDEX.ClassCOMMessage(_AVTidx)
        Dim GARVIDEXLocal As New ClassGARVIDEX.GARVIDEXParametersStruct
        Dim TitleText As String
        GARVIDEXLocal.Initialize(_AVTidx)

        ' The command is built with model GARVIDEX853, whatever is selected elsewhere, for the entry
        ' at (_AVTidx, 0), or for an extra device when _AVTidx is at or past GARVIDEXCnt.
        GARVIDEXLocal.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853
        ' Indexes at or past GARVIDEXCnt address the extra devices. With GARVIDEXCnt 2 and _AVTidx
        ' 3, the command goes to extra device 1, and an OffsetOfDUTIdx of -1 marks it as extra for
        ' the dispatch below.
        If _AVTidx >= ClassGARVIDEX.Configuration.GARVIDEXCnt Then
            GARVIDEXLocal.Idx = _AVTidx - ClassGARVIDEX.Configuration.GARVIDEXCnt
            GARVIDEXLocal.OffsetOfDUTIdx = -1
        Else
            GARVIDEXLocal.OffsetOfDUTIdx = 0
        End If

        TitleText = "BtnSendCommand"

        Try
            ' Input is normalised before parsing, so "0x1a 0x2B" becomes "1A2B". ToUpper runs
            ' first, which removes both 0x and 0X prefixes. If nothing is left after this, the
            ' method does nothing, not even set the error colour.
            Dim DataTextTrimmed As String = tbSendMessage.Text.ToUpper.Replace("0X", "").Replace(" ", "").Replace(vbTab, "")
            If DataTextTrimmed.Length() > 0 Then
                ' Even-length test: integer division equals real division only for even lengths. A
                ' length of 4 gives 2 and 2.0 and passes; a length of 5 gives 2 against 2.5, so
                ' the box turns TextError and nothing is sent.
                If DataTextTrimmed.Length \ 2 = (DataTextTrimmed.Length / 2) Then
                    TesterCommonFunctions.ConvertHexStringToBytes(DataTextTrimmed, RtnData)
                    ' The box is rewritten from the parsed bytes, so it shows the form that was
                    ' actually queued.
                    tbSendMessage.Text = TesterCommonFunctions.ConvertBytestoString(RtnData, True, 0, -1, -1)
                    RtnDataLen = RtnData.Count
                    ' The description defaults to "BtnSendCommand" and is replaced by the combo
                    ' text whenever that text is not blank.
                    If cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then
                        TitleText = cbDiagnosticCOMMsg.Text
                    End If
                    ErrStruct.Message = "GARVIDEX.Idx: " & GARVIDEXLocal.Idx.ToString &
                                        " GARVIDEX.OffsetOfDUTIdx: " & GARVIDEXLocal.OffsetOfDUTIdx.ToString &
                                        " Description: " & TitleText &
                                        " DataContent: " & tbSendMessage.Text
                    ErrStruct.Code = ClassGARVIDEX.ErrorCodes.GARVIDEXSendCommand
                    ' Main entries need both indexes to be zero or more; extras need an
                    ' OffsetOfDUTIdx of -1 and at least one extra device. If neither holds,
                    ' nothing is queued, yet NetworkStateChangedFlg below is still raised.
                    If GARVIDEXLocal.Idx >= 0 AndAlso GARVIDEXLocal.OffsetOfDUTIdx >= 0 Then
                        ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLocal.Idx, GARVIDEXLocal.OffsetOfDUTIdx).AddToCommandsToSend(GARVIDEXLocal, RtnData, RtnDataLen, TitleText, ErrStruct, 0)
                    ElseIf ClassGARVIDEX.Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEXLocal.Idx >= 0 AndAlso GARVIDEXLocal.OffsetOfDUTIdx = -1 Then
                        ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXLocal.Idx).AddToCommandsToSend(GARVIDEXLocal, RtnData, RtnDataLen, TitleText, ErrStruct, 0)
                    End If
                    ' Marking the entry Altered makes the next UpdateNetworkStatus show the
                    ' InitializeGARVIDEX warning.
                    If GARVIDEXLocal.OffsetOfDUTIdx >= 0 Then ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXLocal.Idx, GARVIDEXLocal.OffsetOfDUTIdx).Altered = True
                    ClassGARVIDEX.Configuration.NetworkStateChangedFlg = True
                Else
                    tbSendMessage.BackColor = TesterParameters.TextError
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("An exception as occurred in the 'Send' routine: " & ex.ToString, "Send CAN Message Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This runs whether parsing succeeded, was rejected or threw, so this method never
            ' leaves the Send button disabled.
            btnSend.Enabled = True

            ' Focus returns to the diagnostic-message combo only if the last message was picked
            ' from it, as recorded in _HasFocusTabIndex by
            ' cbDiagnosticCOMMsg_SelectedIndexChanged.
            If _HasFocusTabIndex = cbDiagnosticCOMMsg.TabIndex Then
                cbDiagnosticCOMMsg.Focus()
            End If
        End Try
    End Sub

    Private Sub cbDiagnosticCOMMsg_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDiagnosticCOMMsg.SelectedIndexChanged
        ' Picking a stored diagnostic message only copies its XmitData into tbSendMessage; nothing
        ' is sent until Send is clicked.
        If cbDiagnosticCOMMsg.SelectedIndex >= 0 Then
            Dim DiagMsg As New DiagnosticGARVIDEXCommandStruct
            DiagMsg = FindKeyForDiagnosticCOMMsgByName(cbDiagnosticCOMMsg.Text)
            If Not IsNothing(DiagMsg) Then
                tbSendMessage.Text = DiagMsg.XmitData
                _HasFocusTabIndex = cbDiagnosticCOMMsg.TabIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first command whose Name matches wins, so duplicate names hide later entries. With no
    ''' match, a new DiagnosticGARVIDEXCommandStruct is returned. DiagnosticGARVIDEXCommands must be assigned
    ''' before this is called.
    ''' </summary>
    Public Function FindKeyForDiagnosticCOMMsgByName(ByVal Name As String) As DiagnosticGARVIDEXCommandStruct
        Dim DiagCMD As New DiagnosticGARVIDEXCommandStruct
        For i As Integer = 0 To DiagnosticGARVIDEXCommands.Length - 1
            If Name = DiagnosticGARVIDEXCommands(i).Name Then
                DiagCMD = DiagnosticGARVIDEXCommands(i)
                Exit For
            End If
        Next
        Return DiagCMD
    End Function

    ''' <summary>
    ''' Rebuilds the traffic sheet: unfreezes rows and columns, makes one column per header label,
    ''' clears all rows, sets a regular 8 point font and then has SetupDisplayCOMSpreadColumns size
    ''' the columns. Any exception stops the rebuild partway and is discarded.
    ''' </summary>
    Public Sub FormatDisplayCOMSpreadSpreadSheet()
        If Me.InvokeRequired Then
            Dim d As New dFormatDisplayCOMSpreadSpreadSheet(AddressOf FormatDisplayCOMSpreadSpreadSheet)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception
            End Try
        Else
            Dim STYLE As New StyleInfo
            Dim ComboCellType As New FarPoint.Win.Spread.CellType.ComboBoxCellType
            Dim HeaderLabels As String() = Nothing

            Try
                Me.DisplayCOMSpread.Sheets(0).FrozenRowCount = 0
                Me.DisplayCOMSpread.Sheets(0).FrozenColumnCount = 0

                ' With no devices, the fixed 17-column layout is used. Otherwise the header comes
                ' from the COMHandler of entry (0, 0), so that handler must exist whenever
                ' GARVIDEXCnt is above zero.
                If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 Then
                    HeaderLabels = "Date,Time,DUTIdx,GARVIDEXOffsetOfDUTIdx,Port Name,Xmit/Rcv,ID (PID),EDL,BRS,D0,D1,D2,D3,D4,D5,D6,D7".Split(CChar(","))
                Else
                    HeaderLabels = ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler.GARVIDEXHeaderCOMLog.Split(CChar(","))
                End If

                Me.DisplayCOMSpread.Sheets(0).ColumnCount = HeaderLabels.Length
                Me.DisplayCOMSpread.Sheets(0).RowCount = 0

                ' Position (-1, -1) takes the sheet's default style, so the font change applies to
                ' every cell.
                STYLE = Me.DisplayCOMSpread.Sheets(0).GetStyleInfo(-1, -1)
                STYLE.Font = New System.Drawing.Font("MS Sans Serif", 8, FontStyle.Regular)
                Me.DisplayCOMSpread.Sheets(0).SetStyleInfo(-1, -1, STYLE)


                Me.DisplayCOMSpread.Sheets(0).ColumnHeaderRowCount = 1
                Me.DisplayCOMSpread.Sheets(0).ColumnHeader.Visible = True

                For i As Integer = 0 To HeaderLabels.Count - 1
                    Me.DisplayCOMSpread.Sheets(0).ColumnHeader.Columns(i).Label = HeaderLabels(i)
                    Me.DisplayCOMSpread.Sheets(0).ColumnHeader.Columns(i).Font = STYLE.Font
                    Me.DisplayCOMSpread.Sheets(0).ColumnHeader.Columns(i).BackColor = TesterParameters.ControlDark
                Next

                Me.DisplayCOMSpread.Sheets(0).ColumnHeader.Rows(0).Height = 48
                Me.DisplayCOMSpread.Sheets(0).ColumnCount = HeaderLabels.Length

                ' Column widths are chosen by position, so this call comes after ColumnCount has
                ' been made to match the labels.
                SetupDisplayCOMSpreadColumns()

            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Works out the labels the same way as FormatDisplayCOMSpreadSpreadSheet, so the loop covers
    ''' the same columns. When called on its own, the sheet must already have at least that many
    ''' columns.
    ''' </summary>
    Public Sub SetupDisplayCOMSpreadColumns()
        Dim STYLE As New StyleInfo
        Dim CurColumn As Column
        Dim TextCellType0 As New FarPoint.Win.Spread.CellType.TextCellType
        Dim HeaderLabels As String() = Nothing
        If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 Then
            HeaderLabels = "Date,Time,DUTIdx,GARVIDEXOffsetOfDUTIdx,Port Name,Xmit/Rcv,ID (PID),EDL,BRS,D0,D1,D2,D3,D4,D5,D6,D7".Split(CChar(","))
        Else
            HeaderLabels = ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler.GARVIDEXHeaderCOMLog.Split(CChar(","))
        End If

        For i As Integer = 0 To HeaderLabels.Count - 1
            CurColumn = Me.DisplayCOMSpread.Sheets(0).Columns(i)

            ' Widths go by position. In the fixed header, Date and Time are 80 wide, DUTIdx and
            ' GARVIDEXOffsetOfDUTIdx are hidden, Port Name is 70, Xmit/Rcv is 50, ID is 70, EDL and BRS
            ' are hidden, and each data byte is 30.
            If i <= 1 Then
                CurColumn.Width = 80
            ElseIf i <= 2 Then
                CurColumn.Width = 0
            ElseIf i <= 3 Then
                CurColumn.Width = 0
            ElseIf i <= 4 Then
                CurColumn.Width = 70
            ElseIf i <= 5 Then
                CurColumn.Width = 50
            ElseIf i <= 6 Then
                CurColumn.Width = 70
            ElseIf i <= 8 Then
                CurColumn.Width = 0
            Else
                CurColumn.Width = 30
            End If

            ' Columns become unlocked text cells, and all of them share one TextCellType instance.
            CurColumn.Locked = False
            CurColumn.CellType = TextCellType0

        Next
    End Sub
    ''' <summary>
    ''' Appends one log line as a new bottom row. A blank GARVIDEXExtraPortName takes the first
    ''' branch; any other value takes the second, which fills and colours the row the same way but
    ''' skips the direction-only colouring pass. The name is used only to choose the branch.
    ''' </summary>
    Public Sub DisplayCOMSpreadRowText(ByVal Text As String, ByVal GARVIDEXExtraPortName As String)
        ' Text must not be empty, because its last character is dropped before splitting on
        ' commas. RowArray needs at least six fields, since field 4 (port name) and field 5
        ' (direction) are read below.
        Dim RowArray As String() = Text.Substring(0, Text.Length - 1).Split(CType(",", Char))
        Dim Len As Integer
        Dim i As Integer
        Dim Lp As Integer

        If GARVIDEXExtraPortName.Trim().Length = 0 Then
            ' The oldest row is removed before a new one is added, so the sheet settles at
            ' COMDisplayMaxLines + 1 rows. With a limit of 100, a sheet of 101 rows drops to 100
            ' and grows back to 101.
            If Me.DisplayCOMSpread.Sheets(0).RowCount > InfoStruct.Defaults.COMDisplayMaxLines Then
                Me.DisplayCOMSpread.Sheets(0).Rows(0).Remove()
            End If

            Me.DisplayCOMSpread.ActiveSheet.RowCount = Me.DisplayCOMSpread.ActiveSheet.RowCount + 1
            Len = RowArray.Length
            ' Fields past the last column are dropped; with 17 columns and 20 fields, the last
            ' three are not shown. With fewer fields than columns, the remaining cells stay empty
            ' and colouring covers only the first Len cells.
            If RowArray.Length > Me.DisplayCOMSpread.Sheets(0).ColumnCount Then
                Len = Me.DisplayCOMSpread.Sheets(0).ColumnCount   'Truncate the Length
            End If

            For Lp = 0 To Len - 1
                Me.DisplayCOMSpread.Sheets(0).Cells(Me.DisplayCOMSpread.Sheets(0).RowCount - 1, Lp).Text = RowArray(Lp)
            Next


            ' The block below replaces this direction-only colour and also takes the port name
            ' into account.
            If RowArray(5).ToUpper = "XMIT" Then
                DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextXmit
            Else
                DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextRcvr
            End If

            ' Rows whose port name equals the GARVIDEX channel name are adapter command messages and
            ' get their own transmit or receive colour. All other rows use the plain traffic
            ' colours.
            If RowArray(5).ToUpper = "XMIT" Then
                ' The port field is trimmed and upper-cased before the comparison, so " garvidex "
                ' matches the enum name GARVIDEX.
                If RowArray(4).Trim.ToUpper = ClassGARVIDEX.ChannelTypes.GARVIDEX.ToString Then
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextAVTCMDMessageXmit
                Else
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextXmit
                End If
            Else
                If RowArray(4).Trim.ToUpper = ClassGARVIDEX.ChannelTypes.GARVIDEX.ToString Then
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextAVTCMDMessageRcvr
                Else
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextRcvr
                End If
            End If
        Else
            If Me.DisplayCOMSpread.Sheets(0).RowCount > InfoStruct.Defaults.COMDisplayMaxLines Then
                Me.DisplayCOMSpread.Sheets(0).Rows(0).Remove()
            End If

            Me.DisplayCOMSpread.ActiveSheet.RowCount = Me.DisplayCOMSpread.ActiveSheet.RowCount + 1
            Len = RowArray.Length
            If RowArray.Length > Me.DisplayCOMSpread.Sheets(0).ColumnCount Then
                Len = Me.DisplayCOMSpread.Sheets(0).ColumnCount   'Truncate the Length
            End If

            For i = 0 To Len - 1
                If i <= Me.DisplayCOMSpread.Sheets(0).ColumnCount - 1 Then
                    Me.DisplayCOMSpread.Sheets(0).Cells(Me.DisplayCOMSpread.Sheets(0).RowCount - 1, i).Text = RowArray(i)
                End If
            Next

            ' Any capitalisation of "xmit" counts as transmit; every other value, including an
            ' empty field, is coloured as received.
            If RowArray(5).ToUpper = "XMIT" Then
                If RowArray(4).Trim.ToUpper = ClassGARVIDEX.ChannelTypes.GARVIDEX.ToString Then
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextAVTCMDMessageXmit
                Else
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextXmit
                End If
            Else
                If RowArray(4).Trim.ToUpper = ClassGARVIDEX.ChannelTypes.GARVIDEX.ToString Then
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextAVTCMDMessageRcvr
                Else
                    DisplayCOMSpread.Sheets(0).Cells(DisplayCOMSpread.Sheets(0).RowCount - 1, 0, DisplayCOMSpread.Sheets(0).RowCount - 1, Len - 1).BackColor = TesterParameters.TextRcvr
                End If
            End If
        End If
    End Sub
End Class
