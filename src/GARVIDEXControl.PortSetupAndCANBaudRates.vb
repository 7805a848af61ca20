Partial Public Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl

#Region "Fields"
#End Region

#Region "Controls"
#End Region

#Region "PortSetup"
    Private Sub SetupPortInformation()

        If _GARVIDEX.Port.Idx < 0 Then Exit Sub

        ' True only while the controls below are being filled, because setting Checked or
        ' CheckState raises their change events during that time. Nothing resets it if a step
        ' below throws, and the early exit above never sets it.
        _SetupPortInformation = True

        ' Port settings are always read from DUT row 0 with _GARVIDEX.OffsetOfDUTIdx. The device-status
        ' check uses _AVTidx and _GARVIDEXOffsetOfDUTIdx, and the relay uses _GARVIDEX.Idx, so these can
        ' refer to different rows.
        Dim DUTIdx As Integer = 0

        Dim Idx = 0
        ' Cleared first so each call rebuilds the list instead of appending to it. K-line ports
        ' and unused ports leave it empty.
        rtbDefaultConfigurationInfo.Text = ""

        'get AVTCOMPortIdx  e.g. present port cb selected item
        _GARVIDEX.FindAVTCOMPortIdx(cbGARVIDEXPortName.SelectedItem)

        If _GARVIDEX.Port.Use AndAlso _GARVIDEX.Port.Idx >= 0 AndAlso Not _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.Unknown AndAlso _GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.CAN Then
            ''''''''''''''''''''''''''''
            ' CAN PORTS - PORT ENABLED OR NOT
            ''''''''''''''''''''''''''''
            If ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).Enabled Then
                ' Setting CheckState raises the checkbox's change events while
                ' _SetupPortInformation is True.
                Me.cbPortEnabled.CheckState = CheckState.Checked

                gbPortName.BackColor = TesterParameters.btnOn
                gbPortEnabled.BackColor = TesterParameters.btnOn
                gbHSBaud.BackColor = TesterParameters.btnOn
                gbHSCANFDBaud.BackColor = TesterParameters.btnOn
                gbSWBaud.BackColor = TesterParameters.btnOn
                gbSWCANMode.BackColor = TesterParameters.btnOn
                gbPortConfigurationInfo.BackColor = TesterParameters.btnOn
                gbWarning.BackColor = TesterParameters.btnOn

                'enable (or disable[failure]) port update button if the GARVIDEX is connected/enabled, if GARVIDEX is connected
                If ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).DeviceStatusFlg AndAlso Not ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).ErrorFlg Then
                    ' The update button is enabled only when the port is enabled and the adapter
                    ' reports status without an error flag. The LIN and K-line branches never
                    ' touch it, so it keeps the state left by the last CAN port shown.
                    btnPortUpdate.Enabled = True
                Else
                    btnPortUpdate.Enabled = False
                End If
            Else
                Me.cbPortEnabled.CheckState = CheckState.Unchecked

                gbPortName.BackColor = TesterParameters.btnWarning
                gbPortEnabled.BackColor = TesterParameters.btnWarning
                gbHSBaud.BackColor = TesterParameters.btnWarning
                gbHSCANFDBaud.BackColor = TesterParameters.btnWarning
                gbSWBaud.BackColor = TesterParameters.btnWarning
                gbSWCANMode.BackColor = TesterParameters.btnWarning
                gbPortConfigurationInfo.BackColor = TesterParameters.btnWarning
                gbWarning.BackColor = TesterParameters.btnWarning
                btnPortUpdate.Enabled = False  'disable port update button, if the port is not used , if GARVIDEX is connected
            End If

            ''''''''''''''''''''''''''''
            ' PORT TYPE
            ''''''''''''''''''''''''''''
            If _GARVIDEX.Port.Idx = 1 Then
                ' Only port 1 offers the HS/SW choice; on other ports the radio buttons are
                ' hidden.
                If ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortType = ClassGARVIDEX.CANPortTypes.HS Then
                    rbHS.Checked = True
                    scHSCanOrSWCan.Panel1Collapsed = False
                    scHSCanOrSWCan.Panel2Collapsed = True

                Else
                    rbSW.Checked = True
                    scHSCanOrSWCan.Panel1Collapsed = True
                    scHSCanOrSWCan.Panel2Collapsed = False
                End If
                rbHS.Visible = True
                rbSW.Visible = True
            Else
                ' Showing any CAN port other than 1 writes HS into the shared configuration, so
                ' only port 1 can ever be stored as SW. This display routine therefore changes
                ' stored settings, not just the controls.
                ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortType = ClassGARVIDEX.CANPortTypes.HS
                rbHS.Visible = False
                rbSW.Visible = False

            End If

            ''''''''''''''''''''''''''''
            ' BAUD RATE SETUP
            ''''''''''''''''''''''''''''
            If ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortType = ClassGARVIDEX.CANPortTypes.HS Then
                ' GARVIDEX853 and GARVIDEX423 ports 0 and 1 take the normal command with no secondary rate.
                ' GARVIDEX423 ports 2 and up take the CAN-FD command plus the secondary rate. Any other
                ' model leaves the HS radio buttons as they were.
                If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse (_GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx <= 1) Then
                    SetHSBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).BaudRate_Normal.CommandString, "")
                ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx >= 2 Then
                    SetHSBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).BaudRate_CANFD.CommandString, ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).GARVIDEX423_PortIdx2_3BaudRateSecondary)
                End If

                gbHSBaud.Text = ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortName
                gbHSBaud.Visible = True
                ' Row 2 holds the baud-rate layout: a height of 130 shows it and 0 hides it. The
                ' SW branch does not set it, so it keeps the last value.
                tlpPorts.RowStyles(2).Height = 130

                ' Ports other than 1 skip the panel setup in the port-type step, so the HS panel
                ' is set again here.
                scHSCanOrSWCan.Panel1Collapsed = False
                scHSCanOrSWCan.Panel2Collapsed = True
                scHSCanOrSWCan.Visible = True

                'NOTE : turning HS CAN-FD baud rates have no effect on HS CAN.
                'if HS can does not support HS CAN FD We hide the groupbox
                If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                    ' The FD box is hidden for GARVIDEX853 and for GARVIDEX423 ports 0 and 1, and shown for
                    ' GARVIDEX423 ports 2 and 3. Any other model or port keeps whatever visibility the
                    ' box had before.
                    gbHSCANFDBaud.Visible = False
                ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx <= 1 Then
                    gbHSCANFDBaud.Visible = False
                ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx <= 3 Then
                    gbHSCANFDBaud.Visible = True
                End If

            ElseIf ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortType = ClassGARVIDEX.CANPortTypes.SW Then 'SW

                ' SW settings always come from CAN(1), because that is the only port allowed to be
                ' SW. For other models nothing here sets the SW radio buttons or mode, so they
                ' keep their previous state.
                If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse (_GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx = 1) Then
                    SetSWBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(1).BaudRate_Normal.CommandString)
                    SetSWMode(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(1).PortSWTransceiverType.ToString)
                End If

                gbSWBaud.Text = ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).CAN(1).PortName

                scHSCanOrSWCan.Panel1Collapsed = True
                scHSCanOrSWCan.Panel2Collapsed = False
                scHSCanOrSWCan.Visible = True

            Else  'unknown - none

                gbHSBaud.Visible = False
                scHSCanOrSWCan.Panel1Collapsed = False
                scHSCanOrSWCan.Panel2Collapsed = True
                scHSCanOrSWCan.Visible = False
                tlpPorts.RowStyles(2).Height = 0 'row 2 -  port layout hidden
            End If

#Region "PortCOMMsg"

            'print commands from a dictionary into richtextbox
            Dim CANSettings As List(Of String) = ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).COMHandler.GetAVTCANSettings
            ' Each command goes on its own line; an empty list leaves the box blank.
            For Idx = 0 To CANSettings.Count - 1
                rtbDefaultConfigurationInfo.Text += CANSettings(Idx) & Environment.NewLine
            Next

            'enable CANorLIN messages Splitters
            scCANorLIN.Panel1Collapsed = False
            ' Panel1 of scCANorLIN carries CAN; Panel2 carries both LIN and K-line.
            scCANorLIN.Panel2Collapsed = True

#End Region

        ElseIf _GARVIDEX.Port.Use AndAlso _GARVIDEX.Port.Idx >= 0 AndAlso Not _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.Unknown AndAlso _GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.LIN Then
            ' LIN - Commands to the LIN port 
            ''''''''''''''''''''''''''''
            ' LIN PORTS - PORT ENABLED OR NOT
            ''''''''''''''''''''''''''''
            If ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).Enabled Then
                Me.cbPortEnabled.CheckState = CheckState.Checked

                gbPortName.BackColor = TesterParameters.btnOn
                gbPortEnabled.BackColor = TesterParameters.btnOn
                gbLINBaud.BackColor = TesterParameters.btnOn
                gbPortConfigurationInfo.BackColor = TesterParameters.btnOn
                gbWarning.BackColor = TesterParameters.btnOn
            Else
                Me.cbPortEnabled.CheckState = CheckState.Unchecked

                gbPortName.BackColor = TesterParameters.btnWarning
                gbPortEnabled.BackColor = TesterParameters.btnWarning
                gbLINBaud.BackColor = TesterParameters.btnWarning
                gbPortConfigurationInfo.BackColor = TesterParameters.btnWarning
                gbWarning.BackColor = TesterParameters.btnWarning
            End If

            ''''''''''''''''''''''''''''
            ' BAUD RATE LIN
            ''''''''''''''''''''''''''''
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                'needed for baud rate in user format LIN
                If ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX853.CommandString = "5x 50 01" Then 'case 1 - not user defined baud rate - user defined blank
                    ' These are exact string matches against the three preset commands, so no user
                    ' rate applies. Any other string, including an empty one, is treated as a
                    ' user-defined divisor.
                    tbLINBRUser.Text = "NA"
                ElseIf ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX853.CommandString = "5x 50 02" Then 'case 1 - not user defined baud rate - user defined blank
                    tbLINBRUser.Text = "NA"
                ElseIf ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX853.CommandString = "5x 50 03" Then 'case 1 - not user defined baud rate - user defined blank
                    tbLINBRUser.Text = "NA"
                Else 'case user define the baud rate
                    ' Converts the stored divisor values for this port into the rate shown in the
                    ' user box.
                    tbLINBRUser.Text = GetLINBaud_USER_fromDivisorLoad(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX853.ReplaceNamesValues, _GARVIDEX.Port.Idx)
                End If

                'set baud rate user defined from config file load
                SetLINBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX853.CommandString)

            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                'needed for baud rate LIN defined by the user
                If ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX423.CommandString = "5x 50 <Channel1> 01" Then 'case  - not user define baud rate 01
                    ' Same rule as for GARVIDEX853, but the GARVIDEX423 commands carry the channel
                    ' placeholder.
                    tbLINBRUser.Text = "NA"
                ElseIf ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX423.CommandString = "5x 50 <Channel1> 02" Then 'case  - not user define baud rate 02
                    tbLINBRUser.Text = "NA"
                ElseIf ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX423.CommandString = "5x 50 <Channel1> 03" Then 'case  - not user define baud rate 03
                    tbLINBRUser.Text = "NA"
                Else 'case user define the baud rate
                    tbLINBRUser.Text = GetLINBaud_USER_fromDivisorLoad(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX423.ReplaceNamesValues, _GARVIDEX.Port.Idx)
                End If

                'set baud rate user defined from config file load
                SetLINBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX423.CommandString)
            End If

            tbLINBRUser.BackColor = TesterParameters.TextNormal
            gbLINBaud.Text = ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).PortName

            ' LIN uses Panel1 of scKlineOrLIN and K-line uses Panel2.
            scKlineOrLIN.Panel1Collapsed = False
            scKlineOrLIN.Panel2Collapsed = True
            scKlineOrLIN.Visible = True
            gbLINBaud.Visible = True
            scCANorLIN.Panel1Collapsed = True
            scCANorLIN.Panel2Collapsed = False
            tlpPorts.RowStyles(2).Height = 130 'row 2 - increase port layout
#Region "PortCOMMsg"
            'print commands from a dictionary into richtextbox
            Dim LINSettings As List(Of String) = ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).COMHandler.GetAVTLINSettings

            For Idx = 0 To LINSettings.Count - 1
                rtbDefaultConfigurationInfo.Text += LINSettings(Idx) & Environment.NewLine
            Next

#End Region

        ElseIf _GARVIDEX.Port.Use AndAlso _GARVIDEX.Port.Idx >= 0 AndAlso Not _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.Unknown AndAlso _GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.KLINE Then
            ''''''''''''''''''''''''''''
            ' KLINE PORTS - PORT ENABLED OR NOT
            ''''''''''''''''''''''''''''
            If ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).KLINE.Enabled Then
                ' K-line is a single configuration entry and is not indexed by Port.Idx.
                Me.cbPortEnabled.CheckState = CheckState.Checked
                gbPortName.BackColor = TesterParameters.btnOn
                gbPortEnabled.BackColor = TesterParameters.btnOn
                gbKlineBaud.BackColor = TesterParameters.btnOn
                gbPortConfigurationInfo.BackColor = TesterParameters.btnOn
                gbWarning.BackColor = TesterParameters.btnOn
            Else
                Me.cbPortEnabled.CheckState = CheckState.Unchecked
                gbPortName.BackColor = TesterParameters.btnWarning
                gbPortEnabled.BackColor = TesterParameters.btnWarning
                gbKlineBaud.BackColor = TesterParameters.btnWarning
                gbPortConfigurationInfo.BackColor = TesterParameters.btnWarning
                gbWarning.BackColor = TesterParameters.btnWarning
            End If

            ''''''''''''''''''''''''''''
            ' BAUD RATE KLINE
            ''''''''''''''''''''''''''''
            tbKLineBRUser.Text = GetKLineBaudRateFromCMD(ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).KLINE.BaudRateCMD)
            tbKLineBRUser.BackColor = TesterParameters.TextNormal
            gbKlineBaud.Text = ClassGARVIDEX.Configuration.GARVIDEX(DUTIdx, _GARVIDEX.OffsetOfDUTIdx).KLINE.PortName

            scKlineOrLIN.Panel1Collapsed = True
            scKlineOrLIN.Panel2Collapsed = False
            scKlineOrLIN.Visible = True
            gbKlineBaud.Visible = True
            scCANorLIN.Panel1Collapsed = True
            scCANorLIN.Panel2Collapsed = False
            tlpPorts.RowStyles(2).Height = 130 'row 2 -  port layout is larger
        Else
            ' Reached for an unused port, an unknown model or any other channel type. The baud
            ' layout is hidden, but the enable checkbox, colours and update button keep their
            ' previous state.
            scKlineOrLIN.Visible = False
            tlpPorts.RowStyles(2).Height = 0 'row 2 -  port layout hidden
            scCANorLIN.Panel1Collapsed = True
            scCANorLIN.Panel2Collapsed = False

        End If

        ' Reached from every branch above, but not from the early exit at the top.
        _SetupPortInformation = False
    End Sub

    Private Sub SetupRelayInformation()
        ' A negative port index leaves both relay buttons unchanged.
        If _GARVIDEX.Port.Idx < 0 Then Exit Sub

        ' The relay row is chosen by _GARVIDEX.Idx. Any state other than On_ is shown as Off.
        If ClassGARVIDEX.Configuration.GARVIDEX(_GARVIDEX.Idx, _GARVIDEX.OffsetOfDUTIdx).Relay.State = ClassGARVIDEX.GARVIDEXStruct.RelayStruct.RelayStatetypes.On_ Then
            Me.rbRelayOn.Checked = True
        Else
            Me.rbRelayOff.Checked = True
        End If

    End Sub
#End Region
#Region "Settings Constraints"

    Private Sub gbDUTCommParam_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles gbDUTCommParam.Paint
        DrawGroupBox(CType(sender, GroupBox), e.Graphics, Color.Black, Color.Black)
    End Sub

    Private Sub gbGARVIDEXSettings_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles gbGARVIDEXSettings.Paint
        DrawGroupBox(CType(sender, GroupBox), e.Graphics, Color.Black, Color.Black)
    End Sub

    Private Sub gbCOMMsg_Paint(sender As Object, e As PaintEventArgs) Handles gbCOMMsg.Paint
        DrawGroupBox(CType(sender, GroupBox), e.Graphics, Color.Black, Color.Black)
    End Sub

    Private Sub pCOMMsg_Paint(sender As Object, e As PaintEventArgs) Handles pCOMMsg.Paint
        ' Draws a single solid border in ControlDark.
        ControlPaint.DrawBorder(e.Graphics, pCOMMsg.ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
    End Sub


#End Region

    ''' <summary>
    ''' Runs in two steps. First it picks the secondary FD code, but only for GARVIDEX423 ports 2 and up;
    ''' for every other model or port the ByRef value is left as passed in. Then it builds the
    ''' nominal command. If none of the four nominal buttons is checked, BaudRateCurrent is left
    ''' untouched.
    ''' </summary>
    Public Sub GetHSSelectedBaudRate(ByRef BaudRateCurrent As ClassGARVIDEX.GARVIDEX_CommandContentStruct, ByRef GARVIDEX423_PortIdx2_3BaudRateSecondary As String)

        ' Example: GARVIDEX423 port 2 with 500K and 4M checked gives "7x 0A <Channel1> 02
        ' <GARVIDEX423_PortIdx2_3BaudRateSecondary1>", with ReplaceNamesValues "0D". If none of 2M, 4M
        ' or 8M is checked, the code falls back to "0C".
        If rb2M_HS.Checked Then
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx >= 2 Then
                GARVIDEX423_PortIdx2_3BaudRateSecondary = "0C"
            End If
        ElseIf rb4M_HS.Checked Then
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx >= 2 Then
                GARVIDEX423_PortIdx2_3BaudRateSecondary = "0D"
            End If
        ElseIf rb8M_HS.Checked Then
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx >= 2 Then
                GARVIDEX423_PortIdx2_3BaudRateSecondary = "0E"
            End If
        Else
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx >= 2 Then
                GARVIDEX423_PortIdx2_3BaudRateSecondary = "0C"
            End If
        End If

        If rb125K_HS.Checked Then
            ' This case covers GARVIDEX843, GARVIDEX853 and GARVIDEX423 ports 0 and 1. ReplaceNames is empty, so
            ' no placeholder in the command refers to the secondary value, even though it is still
            ' copied into ReplaceNamesValues. Any other model leaves the struct unchanged.
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse (_GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx <= 1) Then
                BaudRateCurrent.CommandString = "7x 0A <Channel1> 04"
                BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRateCurrent.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                BaudRateCurrent.ReplaceNames = ""
                BaudRateCurrent.ReplaceNamesValues = GARVIDEX423_PortIdx2_3BaudRateSecondary
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRateCurrent.CommandString = "7x 0A <Channel1> 04 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRateCurrent.ModelTypes = "GARVIDEX423"
                BaudRateCurrent.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRateCurrent.ReplaceNamesValues = GARVIDEX423_PortIdx2_3BaudRateSecondary
            End If
        ElseIf rb250K_HS.Checked Then
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse (_GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx <= 1) Then
                BaudRateCurrent.CommandString = "7x 0A <Channel1> 03"
                BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRateCurrent.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                BaudRateCurrent.ReplaceNames = ""
                BaudRateCurrent.ReplaceNamesValues = GARVIDEX423_PortIdx2_3BaudRateSecondary
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRateCurrent.CommandString = "7x 0A <Channel1> 03 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRateCurrent.ModelTypes = "GARVIDEX423"
                BaudRateCurrent.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRateCurrent.ReplaceNamesValues = GARVIDEX423_PortIdx2_3BaudRateSecondary
            End If
        ElseIf rb500K_HS.Checked Then
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse (_GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx <= 1) Then
                BaudRateCurrent.CommandString = "7x 0A <Channel1> 02"
                BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRateCurrent.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                BaudRateCurrent.ReplaceNames = ""
                BaudRateCurrent.ReplaceNamesValues = GARVIDEX423_PortIdx2_3BaudRateSecondary
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRateCurrent.CommandString = "7x 0A <Channel1> 02 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRateCurrent.ModelTypes = "GARVIDEX423"
                BaudRateCurrent.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRateCurrent.ReplaceNamesValues = GARVIDEX423_PortIdx2_3BaudRateSecondary
            End If
        ElseIf rb1000K_HS.Checked Then
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse (_GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _GARVIDEX.Port.Idx <= 1) Then
                BaudRateCurrent.CommandString = "7x 0A <Channel1> 01"
                BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRateCurrent.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                BaudRateCurrent.ReplaceNames = ""
                BaudRateCurrent.ReplaceNamesValues = GARVIDEX423_PortIdx2_3BaudRateSecondary
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRateCurrent.CommandString = "7x 0A <Channel1> 01 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRateCurrent.ModelTypes = "GARVIDEX423"
                BaudRateCurrent.ReplaceNames = "<GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                BaudRateCurrent.ReplaceNamesValues = GARVIDEX423_PortIdx2_3BaudRateSecondary
            End If
        End If

    End Sub
    ''' <summary>
    ''' Nothing is written for any port except 1. If neither SW rate is checked, the result is the
    ''' same command as 33k, "0A". Models other than GARVIDEX843, GARVIDEX853 and GARVIDEX423 leave the struct
    ''' unchanged.
    ''' </summary>
    Public Sub GetSWSelectedBaudRate(ByRef BaudRateCurrent As ClassGARVIDEX.GARVIDEX_CommandContentStruct)
        'for port 1 only

        If _GARVIDEX.Port.Idx = 1 Then
            If rb33k_SW.Checked Then
                If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                    BaudRateCurrent.CommandString = "7x 0A <Channel1> 0A"
                    BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                    BaudRateCurrent.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    BaudRateCurrent.ReplaceNames = ""
                    BaudRateCurrent.ReplaceNamesValues = ""
                End If
            ElseIf rb83k_SW.Checked Then
                If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                    BaudRateCurrent.CommandString = "7x 0A <Channel1> 0B"
                    BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                    BaudRateCurrent.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    BaudRateCurrent.ReplaceNames = ""
                    BaudRateCurrent.ReplaceNamesValues = ""
                End If
            Else
                If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                    BaudRateCurrent.CommandString = "7x 0A <Channel1> 0A"
                    BaudRateCurrent.CommandType = ClassGARVIDEX.CommandTypes._String
                    BaudRateCurrent.ModelTypes = "GARVIDEX843 , GARVIDEX853 , GARVIDEX423"
                    BaudRateCurrent.ReplaceNames = ""
                    BaudRateCurrent.ReplaceNamesValues = ""
                End If
            End If
        End If
    End Sub
    Public Sub DrawGroupBox(Box As GroupBox, g As Graphics, TextColor As Color, borderColor As Color)
        ' Nothing is drawn when Box is Nothing.
        If Not IsNothing(Box) Then
            Dim textBrush = New SolidBrush(TextColor)
            Dim borderBrush = New SolidBrush(borderColor)
            Dim borderPen = New Pen(borderBrush)
            Dim strSize = g.MeasureString(Box.Text, Box.Font)
            ' The border starts half a text height down, so the top line runs through the middle
            ' of the caption. Width and height are reduced by 1 so the right and bottom lines stay
            ' inside the client area. Example: text height 14 gives a top edge at y 7.
            Dim rect = New Rectangle(Box.ClientRectangle.X, Box.ClientRectangle.Y + CInt((strSize.Height / 2)), Box.ClientRectangle.Width - 1, Box.ClientRectangle.Height - CInt((strSize.Height / 2)) - 1)

            ' Clear text and border
            g.Clear(BackColor)

            ' Draw text
            Dim x = Box.Padding.Left + 3
            ' Example: with Padding.Left 3 the caption starts at x 6.
            g.DrawString(Box.Text, Box.Font, textBrush, x, 0)

            ' Drawing Border

            ' Left
            g.DrawLine(borderPen, rect.Location, New Point(rect.X, rect.Y + rect.Height))

            ' Right
            g.DrawLine(borderPen, New Point(rect.X + rect.Width, rect.Y), New Point(rect.X + rect.Width, rect.Y + rect.Height))

            ' Bottom
            g.DrawLine(borderPen, New Point(rect.X, rect.Y + rect.Height), New Point(rect.X + rect.Width, rect.Y + rect.Height))

            ' Top1
            g.DrawLine(borderPen, New Point(rect.X, rect.Y), New Point(rect.X + x - 2, rect.Y))

            ' Top2
            g.DrawLine(borderPen, New Point(rect.X + x + CInt(strSize.Width) + 3, rect.Y), New Point(rect.X + rect.Width, rect.Y))

            borderPen.Dispose()
            borderBrush.Dispose()
            textBrush.Dispose()

        End If
    End Sub

End Class
