' Keeps the shared ClassGARVIDEX.Configuration.GARVIDEX array, indexed by GARVIDEX slot and DUT
' slot, in step with this control's baud, port type, relay and enable controls. Setter subs take a
' stored command string or mode name and check the matching radio. The Click, Leave and
' CheckedChanged handlers go the other way: they read the radios or text boxes, build command
' structs or strings, and store them in the array for the port chosen in cbGARVIDEXPortName.
' Helper functions convert between a baud rate and the "HH LL" divisor pair inside those commands,
' using each model's clock formula. Most handlers then call WriteGARVIDEXConfig, while
' SendUpdateGARVIDEX only raises update flags.
Partial Public Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl


#Region "   Control LIN "
    ''' <summary>
    ''' Builds the LIN baud command for the checked radio and the model type. It also enables
    ''' tbLINBRUser only when the user option is chosen. With no radio checked it returns the same
    ''' "03" command as 19200. A model other than GARVIDEX843, GARVIDEX853 or GARVIDEX423 returns the struct with
    ''' every field left at its default.
    ''' </summary>
    Function GetSelectedLINBaudRate() As ClassGARVIDEX.GARVIDEX_CommandContentStruct
        Dim BaudRate As ClassGARVIDEX.GARVIDEX_CommandContentStruct = Nothing

        ' The radios are tested in this order, and the first checked one decides the branch. In
        ' each branch the GARVIDEX843/853 command has no channel field, while the GARVIDEX423 form
        ' carries a <Channel1> placeholder before the rate code.
        If rb2400.Checked Then
            tbLINBRUser.Enabled = False
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                BaudRate.CommandString = "5x 50 01"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                BaudRate.ReplaceNames = ""
                BaudRate.ReplaceNamesValues = ""
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRate.CommandString = "5x 50 <Channel1> 01"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX423"
                BaudRate.ReplaceNames = ""
                BaudRate.ReplaceNamesValues = ""
            End If
        ElseIf rb9600.Checked Then
            tbLINBRUser.Enabled = False
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                BaudRate.CommandString = "5x 50 02"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                BaudRate.ReplaceNames = ""
                BaudRate.ReplaceNamesValues = ""
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRate.CommandString = "5x 50 <Channel1> 02"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX423"
                BaudRate.ReplaceNames = ""
                BaudRate.ReplaceNamesValues = ""
            End If
        ElseIf rb19200.Checked Then
            tbLINBRUser.Enabled = False
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                BaudRate.CommandString = "5x 50 03"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                BaudRate.ReplaceNames = ""
                BaudRate.ReplaceNamesValues = ""
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRate.CommandString = "5x 50 <Channel1> 03"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX423"
                BaudRate.ReplaceNames = ""
                BaudRate.ReplaceNamesValues = ""
            End If
        ElseIf rbLINBRUser.Checked Then
            tbLINBRUser.Enabled = True
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                ' The user form leaves the divisor as a <LINBaudDivisorLoad2> placeholder, listed
                ' in ReplaceNames so its value can be paired through ReplaceNamesValues. For
                ' GARVIDEX423 the placeholder takes the place of the rate code itself.
                BaudRate.CommandString = "5x 50 04 <LINBaudDivisorLoad2>"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                BaudRate.ReplaceNames = "<LINBaudDivisorLoad2>"
                BaudRate.ReplaceNamesValues = ""
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRate.CommandString = "5x 50 <Channel1> <LINBaudDivisorLoad2>"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX423"
                BaudRate.ReplaceNames = "<LINBaudDivisorLoad2>"
                BaudRate.ReplaceNamesValues = ""
            End If

            ' This is filled after the model branch and replaces the empty value set there. For
            ' example, 19200 typed for a GARVIDEX423 on port 0 gives 125000000 / (32 * 19200) =
            ' 203.45, rounded to 203, which is hex CB, padded to "00 CB". Text that is not numeric
            ' keeps the model's default pair.
            BaudRate.ReplaceNamesValues = GetSelectedLINBaudRateCMDFromSelection(tbLINBRUser.Text, _GARVIDEX.Port.Idx)
        Else
            If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                BaudRate.CommandString = "5x 50 03"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX843 , GARVIDEX853"
                BaudRate.ReplaceNames = ""
                BaudRate.ReplaceNamesValues = ""
            ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                BaudRate.CommandString = "5x 50 <Channel1> 03"
                BaudRate.CommandType = ClassGARVIDEX.CommandTypes._String
                BaudRate.ModelTypes = "GARVIDEX423"
                BaudRate.ReplaceNames = ""
                BaudRate.ReplaceNamesValues = ""
            End If

        End If

        Return BaudRate
    End Function
    ''' <summary>
    ''' Turns a stored "HH LL" divisor pair back into a baud-rate string with three decimals, the
    ''' reverse of GetSelectedLINBaudRateCMDFromSelection. Only a five-character pair is parsed. Any
    ''' other length, an exception such as one from a Nothing argument, or a model other than the
    ''' three handled returns "19200".
    ''' </summary>
    Function GetLINBaud_USER_fromDivisorLoad(DivisorLoad As String, GARVIDEXPortIdx As Integer) As String
        Dim rval As String = "19200"
        Try
            If DivisorLoad.ToUpper.Length = 5 Then
                ' Removing the space joins the two bytes, so "00 51" becomes "0051", which Val
                ' reads as hex 81. On GARVIDEX843/853 that gives 25000000 / (16 * 81) = 19290.123.
                Dim s As String = DivisorLoad.Replace(" ", "")

                If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                    rval = (25000000 / (16 * Val("&H" + s))).ToString("#0.000")
                ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then


                    ' The GARVIDEX423 divisor depends on the port. Ports 0 and 1 use the 125 MHz / 32
                    ' formula, and higher ports use 1 MHz / divisor.
                    If GARVIDEXPortIdx < 2 Then
                        ' 20-Xcvr ports baud rate calculations
                        rval = (125000000 / (32 * Val("&H" + s))).ToString("#0.000")
                    Else
                        ' RS-232 port baud rate calculations
                        rval = (1000000 / Val("&H" + s)).ToString("#0.000")
                    End If

                End If
            Else
                ' Not going to do anything
            End If

        Catch ex As Exception

        End Try

        Return rval
    End Function
    ''' <summary>
    ''' Converts a typed baud rate into the "HH LL" divisor pair for the LIN user command, using the
    ''' same formulas as GetLINBaud_USER_fromDivisorLoad. The pair is preset per model and kept
    ''' whenever the text is not numeric or the calculation throws. For a model other than the three
    ''' handled it stays "NA".
    ''' </summary>
    Function GetSelectedLINBaudRateCMDFromSelection(BaudRate As String, GARVIDEXPortIdx As Integer) As String
        Dim rval As String = "NA"

        If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
            rval = "00 51"
        ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
            ' This default is the pair for 9600 on ports 0 and 1: 125000000 / (32 * 9600) = 406.9,
            ' rounded to 407, which is hex 197, padded to "01 97".
            rval = "01 97"
        End If

        Try
            ' Only numeric text is converted. When no model branch matches, aval stays empty,
            ' Substring throws, and the catch leaves "NA".
            If IsNumeric(BaudRate) Then
                Dim aval As String = ""
                If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                    ' Hex rounds the quotient to a whole number. For example, 19200 on GARVIDEX843/853
                    ' gives 25000000 / (16 * 19200) = 81.38, rounded to 81, which is "51", padded
                    ' to "0051" and returned as "00 51", the same as the default.
                    aval = Hex((25000000 / (16 * Val(BaudRate)))).PadLeft(4, "0")
                ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then


                    ' On port index 2 and up, 1000 baud gives 1000000 / 1000 = 1000, which is hex
                    ' 3E8, padded to "03 E8".
                    If GARVIDEXPortIdx < 2 Then
                        ' 20-Xcvr ports baud rate calculations
                        aval = Hex((125000000 / (32 * Val(BaudRate)))).PadLeft(4, "0")
                    Else
                        ' RS-232 port baud rate calculations
                        aval = Hex((1000000 / Val(BaudRate))).PadLeft(4, "0")
                    End If

                End If
                ' Splits the four padded digits into the high and low byte. For example, 9600 on
                ' GARVIDEX843/853 gives 25000000 / 153600 = 162.8, rounded to 163, which is
                ' "00A3", returned as "00 A3".
                rval = aval.Substring(0, 2) + " " + aval.Substring(2, 2)
            End If
        Catch ex As Exception

        End Try

        Return rval
    End Function
#End Region

#Region "   Control K-LINE"
    ''' <summary>
    ''' Reads the divisor pair back out of a stored K-Line baud command and returns 25000000 / (16 *
    ''' divisor) with three decimals. The template is compared in upper case. A command that is too
    ''' short or does not begin with the "5x 03 &lt;KLINE_BaudRate2&gt;" template returns "38400".
    ''' </summary>
    Function GetKLineBaudRateFromCMD(BaudRateCMD As String) As String
        '5X 03 <KLINE_BaudRate2> XX XX
        Dim rval As String = "38400"

        Try
            If BaudRateCMD.ToUpper.Length >= "5x 03 <KLINE_BaudRate2>".Length + 5 Then
                If BaudRateCMD.ToUpper.Substring(0, "5x 03 <KLINE_BaudRate2>".Length) = "5x 03 <KLINE_BaudRate2>".ToUpper Then
                    ' The five characters after the template and its following space are the "HH
                    ' LL" pair. For example, "00 29" is hex 41, and 25000000 / (16 * 41) =
                    ' 38109.756.
                    Dim s As String = BaudRateCMD.ToUpper.Substring("5x 03 <KLINE_BaudRate2>".Length + 1, 5).Replace(" ", "")
                    rval = (25000000 / (16 * Val("&H" + s))).ToString("#0.000")
                End If
            End If

        Catch ex As Exception

        End Try

        Return rval
    End Function
    ''' <summary>
    ''' Builds the K-Line baud command from a typed rate: the configured KLINE_CMD.BaudRate command,
    ''' trimmed, followed by the divisor pair. The preset " 00 29" suffix is what 38400 produces
    ''' (25000000 / 614400 = 40.7, rounded to 41, which is hex 29), and it is returned if the
    ''' calculation throws.
    ''' </summary>
    Function GetSelectedKLineBaudRateCMDFromSelection(BaudRate As String) As String
        Dim rval As String = SoldaBex.ClassGARVIDEX.Configuration.KLINE_CMD.BaudRate.CommandString.Trim + " 00 29"

        Try
            ' The text is not checked here; tbKLineBRUser_Leave requires it to be numeric and
            ' above zero before calling.
            Dim aval As String = Hex((25000000 / (16 * Val(BaudRate)))).PadLeft(4, "0")
            rval = SoldaBex.ClassGARVIDEX.Configuration.KLINE_CMD.BaudRate.CommandString.Trim + " " + aval.Substring(0, 2) + " " + aval.Substring(2, 2)

            If rval.Length > SoldaBex.ClassGARVIDEX.Configuration.KLINE_CMD.BaudRate.CommandString.Length + 6 Then
                rval = rval.Substring(0, SoldaBex.ClassGARVIDEX.Configuration.KLINE_CMD.BaudRate.CommandString.Length + 5)
            End If
        Catch ex As Exception

        End Try

        Return rval
    End Function
#End Region

#Region "   Control CAN"
    ''' <summary>
    ''' Checks the HS radios that match a stored CAN command and secondary rate code. Each primary
    ''' rate is accepted with or without the trailing GARVIDEX423 secondary placeholder, and
    ''' unmatched values fall back to 2M and 125K. Setting Checked in code does not raise Click, so
    ''' the baud Click handlers do not run and nothing is written back.
    ''' </summary>
    Sub SetHSBaudRate(BaudRate As String, BaudRateSecondary As String)

        ' Any code other than "0C", "0D" or "0E", including an empty string, selects 2M.
        Select Case BaudRateSecondary
            Case "0C"
                rb2M_HS.Checked = True
            Case "0D"
                rb4M_HS.Checked = True
            Case "0E"
                rb8M_HS.Checked = True
            Case Else
                rb2M_HS.Checked = True
        End Select

        Select Case BaudRate
            Case "7x 0A <Channel1> 04", "7x 0A <Channel1> 04 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                rb125K_HS.Checked = True
            Case "7x 0A <Channel1> 03", "7x 0A <Channel1> 03 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                rb250K_HS.Checked = True
            Case "7x 0A <Channel1> 02", "7x 0A <Channel1> 02 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                rb500K_HS.Checked = True
            Case "7x 0A <Channel1> 01", "7x 0A <Channel1> 01 <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                rb1000K_HS.Checked = True
            Case Else
                rb125K_HS.Checked = True
        End Select

    End Sub
    ''' <summary>
    ''' Uses the same mapping for the single-wire rates: the "0A" and "0B" rate codes match with or
    ''' without the secondary placeholder, and anything else gives 33k.
    ''' </summary>
    Sub SetSWBaudRate(BaudRate As String)
        Select Case BaudRate
            Case "7x 0A <Channel1> 0A", "7x 0A <Channel1> 0A <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                rb33k_SW.Checked = True
            Case "7x 0A <Channel1> 0B", "7x 0A <Channel1> 0B <GARVIDEX423_PortIdx2_3BaudRateSecondary1>"
                rb83k_SW.Checked = True
            Case Else
                rb33k_SW.Checked = True
        End Select
    End Sub
    Sub SetSWMode(Mode As String)
        ' Any string other than "Highspeed" or "Wakeup" (the names of
        ' CANPortSWTransceiverTypes), including an empty string, selects Normal.
        Select Case Mode
            Case "Highspeed"
                rbSWCHighSpeed.Checked = True
            Case "Wakeup"
                rbSWCWakeup.Checked = True
            Case Else
                rbSWCNormal.Checked = True
        End Select

    End Sub
#End Region

#Region "   Control LIN"
    ''' <summary>
    ''' Checks the LIN radio whose stored command matches one of the configured GARVIDEX853 Channel5
    ''' or GARVIDEX423 commands, and enables tbLINBRUser only for the user rate. A string matching
    ''' none of them is treated as a user rate.
    ''' </summary>
    Sub SetLINBaudRate(BaudRate As String)
        Select Case BaudRate
            Case ClassGARVIDEX.Configuration.LIN_CMD.BAUD_2400_GARVIDEX853_Channel5.CommandString,
                    ClassGARVIDEX.Configuration.LIN_CMD.BAUD_2400_GARVIDEX423.CommandString
                rb2400.Checked = True
                tbLINBRUser.Enabled = False
            Case ClassGARVIDEX.Configuration.LIN_CMD.BAUD_9600_GARVIDEX853_Channel5.CommandString,
                    ClassGARVIDEX.Configuration.LIN_CMD.BAUD_9600_GARVIDEX423.CommandString
                rb9600.Checked = True
                tbLINBRUser.Enabled = False
            Case ClassGARVIDEX.Configuration.LIN_CMD.BAUD_19200_GARVIDEX853_Channel5.CommandString,
                    ClassGARVIDEX.Configuration.LIN_CMD.BAUD_19200_GARVIDEX423.CommandString
                rb19200.Checked = True
                tbLINBRUser.Enabled = False
            Case ClassGARVIDEX.Configuration.LIN_CMD.BAUD_USER_GARVIDEX853_Channel5.CommandString,
                    ClassGARVIDEX.Configuration.LIN_CMD.BAUD_USER_GARVIDEX423.CommandString
                rbLINBRUser.Checked = True
                tbLINBRUser.Enabled = True
            ' rbLINBRUser is checked before the loop because GetSelectedLINBaudRate reads the
            ' radios. It therefore returns the user command, with the divisor taken from the
            ' current text of tbLINBRUser.
            Case Else
                rbLINBRUser.Checked = True
                tbLINBRUser.Enabled = True


                ' The loop writes the same LIN command into every GARVIDEX and DUT slot for this port
                ' index but does not call WriteGARVIDEXConfig.
                For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                    For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1

                        ' The slot field is chosen from the control's own _GARVIDEX.ModelType, and
                        ' GARVIDEX843 also uses the BaudRate_GARVIDEX853 field.
                        If _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX843 OrElse _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 Then
                            ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX853 = GetSelectedLINBaudRate()
                        ElseIf _GARVIDEX.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 Then
                            ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX423 = GetSelectedLINBaudRate()
                        End If


                    Next
                Next

        End Select

    End Sub
#End Region

#Region "   Control CAN"

    ''' <summary>
    ''' Runs on a user click of any HS or CAN FD rate radio. It hands each GARVIDEX and DUT slot for
    ''' the shown port index to GetHSSelectedBaudRate, then writes the configuration.
    ''' </summary>
    Private Sub GarvidexHSBaud_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
          rb125K_HS.Click, rb250K_HS.Click, rb500K_HS.Click, rb1000K_HS.Click _
          , rb2M_HS.Click, rb4M_HS.Click, rb8M_HS.Click

        For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
            For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1

                ' The model is checked against the global Configuration.GARVIDEXModelType, not
                ' _GARVIDEX.ModelType. Ports 0 and 1 use BaudRate_Normal. GARVIDEX423 ports 2 and up use the
                ' CAN FD command and its secondary rate. Other combinations change nothing, but
                ' the config is still written.
                If ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 AndAlso _
                    _GARVIDEX.Port.Idx <= 1 Then
                    GetHSSelectedBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).CAN(_GARVIDEX.Port.Idx).BaudRate_Normal, "")

                ElseIf ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _
            _GARVIDEX.Port.Idx <= 1 Then
                    GetHSSelectedBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).CAN(_GARVIDEX.Port.Idx).BaudRate_Normal, "")
                ElseIf ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _
            _GARVIDEX.Port.Idx >= 2 Then
                    ' On the CAN FD path the slot's secondary rate is handed over together with
                    ' the CAN FD command.
                    GetHSSelectedBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).CAN(_GARVIDEX.Port.Idx).BaudRate_CANFD, ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).CAN(_GARVIDEX.Port.Idx).GARVIDEX423_PortIdx2_3BaudRateSecondary)
                End If


            Next
        Next


        _GARVIDEXClass.WriteGARVIDEXConfig()
    End Sub

    ''' <summary>
    ''' Only port index 1 with a global model of GARVIDEX853 or GARVIDEX423 is handled. For any
    ''' other port the loops change nothing, yet WriteGARVIDEXConfig still runs.
    ''' </summary>
    Private Sub GarvidexSWBaud_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
          rb33k_SW.Click, rb83k_SW.Click

        For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
            For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                If ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 AndAlso _
                _GARVIDEX.Port.Idx = 1 Then
                    GetSWSelectedBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).CAN(_GARVIDEX.Port.Idx).BaudRate_Normal)
                ElseIf ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _
    _GARVIDEX.Port.Idx = 1 Then
                    GetSWSelectedBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).CAN(_GARVIDEX.Port.Idx).BaudRate_Normal)
                ElseIf ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _
    _GARVIDEX.Port.Idx = 1 Then
                    GetSWSelectedBaudRate(ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).CAN(_GARVIDEX.Port.Idx).BaudRate_Normal)
                End If
            Next
        Next

        _GARVIDEXClass.WriteGARVIDEXConfig()
    End Sub

#End Region

#Region "   Control LIN"
    ''' <summary>
    ''' Stores the LIN command from GetSelectedLINBaudRate into every slot whose port index is at
    ''' most NoOfLINPortsPerGARVIDEX. The branch is picked by the global
    ''' Configuration.GARVIDEXModelType, while the command content follows the control's
    ''' _GARVIDEX.ModelType. A global GARVIDEX843 matches neither branch.
    ''' </summary>
    Private Sub GarvidexLINBaud_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
          rb2400.Click, rb9600.Click, rb19200.Click, rbLINBRUser.Click

        For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
            For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                If ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 AndAlso _
                    _GARVIDEX.Port.Idx <= ClassGARVIDEX.Configuration.NoOfLINPortsPerGARVIDEX Then
                    ' GetSelectedLINBaudRate is called once per slot and resets
                    ' tbLINBRUser.Enabled each time. With the controls unchanged, every slot
                    ' receives the same struct.
                    ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX853 = GetSelectedLINBaudRate()
                ElseIf ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso _
_GARVIDEX.Port.Idx <= ClassGARVIDEX.Configuration.NoOfLINPortsPerGARVIDEX Then
                    ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX423 = GetSelectedLINBaudRate()
                End If

            Next
        Next

        _GARVIDEXClass.WriteGARVIDEXConfig()
    End Sub
#End Region

#Region "   Port Type HS vs SW and PortTransceiver"
    Private Sub AVTHS_SW_Click(sender As Object, e As EventArgs) Handles rbSW.Click, rbHS.Click
        If rbHS.Checked Then
            ' This changes only the GARVIDEX and DUT entry shown in the control. Most other handlers
            ' write every GARVIDEX and DUT slot.
            ClassGARVIDEX.Configuration.GARVIDEX(_GARVIDEX.Idx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortType = ClassGARVIDEX.CANPortTypes.HS
        Else
            ClassGARVIDEX.Configuration.GARVIDEX(_GARVIDEX.Idx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortType = ClassGARVIDEX.CANPortTypes.SW
        End If
        SetupPortInformation()

        _GARVIDEXClass.WriteGARVIDEXConfig()
    End Sub
#End Region

#Region "   Port Relay "
    ''' <summary>
    ''' Applies the relay choice to every GARVIDEX and DUT slot. No port index is involved because
    ''' Relay is a single struct per slot.
    ''' </summary>
    Private Sub rbRelay_Click(sender As Object, e As EventArgs) Handles rbRelayOn.Click, rbRelayOff.Click


        For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
            For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                If rbRelayOn.Checked Then
                    ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).Relay.State = ClassGARVIDEX.GARVIDEXStruct.RelayStruct.RelayStatetypes.On_
                Else
                    ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).Relay.State = ClassGARVIDEX.GARVIDEXStruct.RelayStruct.RelayStatetypes.Off
                End If
                ' Update is set True on every slot at each click, even when the state was already
                ' the chosen one.
                ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).Relay.Update = True
            Next
        Next

        _GARVIDEXClass.WriteGARVIDEXConfig()
    End Sub
#End Region

#Region "   LIN BaudRateUser"
    ''' <summary>
    ''' Validates the typed LIN rate, then stores only the divisor pair in ReplaceNamesValues of
    ''' each slot's existing LIN struct. CommandString and ReplaceNames stay as they were, whatever
    ''' radio is checked. For example, "2400" on GARVIDEX853 gives 25000000 / 38400 = 651.04,
    ''' rounded to 651, which is hex 28B, so "02 8B" is stored.
    ''' </summary>
    Private Sub tbLINBRUser_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbLINBRUser.Leave
        If IsNumeric(tbLINBRUser.Text) AndAlso Val(tbLINBRUser.Text) > 0 Then
            Try
                For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                    For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                        If ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853 AndAlso
                       _GARVIDEX.Port.Idx <= ClassGARVIDEX.Configuration.NoOfLINPortsPerGARVIDEX Then

                            ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX853.ReplaceNamesValues = GetSelectedLINBaudRateCMDFromSelection(tbLINBRUser.Text, _GARVIDEX.Port.Idx)
                        ElseIf ClassGARVIDEX.Configuration.GARVIDEXModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423 AndAlso
                                   _GARVIDEX.Port.Idx <= ClassGARVIDEX.Configuration.NoOfLINPortsPerGARVIDEX Then

                            ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).LIN(_GARVIDEX.Port.Idx).BaudRate_GARVIDEX423.ReplaceNamesValues = GetSelectedLINBaudRateCMDFromSelection(tbLINBRUser.Text, _GARVIDEX.Port.Idx)
                        End If

                    Next
                Next


                ' The box returns to the normal colour only after all slots are filled, and before
                ' the save.
                tbLINBRUser.BackColor = TesterParameters.TextNormal

                _GARVIDEXClass.WriteGARVIDEXConfig()

            Catch ex As Exception
                ' An exception turns the box red and skips WriteGARVIDEXConfig, even if some slots were
                ' already updated.
                tbLINBRUser.BackColor = TesterParameters.TextError
            End Try

        Else
            tbLINBRUser.BackColor = TesterParameters.TextError
        End If
    End Sub

#End Region

#Region "   K-LINE BRUser"

    ''' <summary>
    ''' Computes the K-Line command once from the typed rate and copies it into every slot, with no
    ''' model or port check. For example, "10400" gives 25000000 / 166400 = 150.2, rounded to 150,
    ''' which is hex 96, so "00 96" follows the configured command.
    ''' </summary>
    Private Sub tbKLineBRUser_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKLineBRUser.Leave
        If IsNumeric(tbKLineBRUser.Text) AndAlso Val(tbKLineBRUser.Text) > 0 Then
            Try
                Dim GARVIDEX_Command As String = GetSelectedKLineBaudRateCMDFromSelection(tbKLineBRUser.Text)
                For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                    For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                        ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).KLINE.BaudRateCMD = GARVIDEX_Command
                    Next
                Next

                tbKLineBRUser.BackColor = TesterParameters.TextNormal
                _GARVIDEXClass.WriteGARVIDEXConfig()

            Catch ex As Exception
                tbKLineBRUser.BackColor = TesterParameters.TextError
            End Try

        Else
            tbKLineBRUser.BackColor = TesterParameters.TextError
        End If
    End Sub
#End Region

#Region "   HS SW Selection"

#End Region

#Region "   CAN LIN CAN FD"
    Private Sub cbGARVIDEXPortName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGARVIDEXPortName.SelectedIndexChanged

        ' SelectedIndex is -1 when nothing is selected. SendUpdateGARVIDEX and
        ' cbPortEnabled_CheckedChanged both require Port.Idx >= 0.
        _GARVIDEX.Port.Idx = cbGARVIDEXPortName.SelectedIndex

        SetupPortInformation()
        SetupRelayInformation()

    End Sub

#End Region

#Region "   Port SW -Transceiver Command Type"
    Private Sub AVTSWCMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSWCHighSpeed.Click, _
        rbSWCNormal.Click, rbSWCWakeup.Click

        ' If none of the three radios is checked, the Else branch stores Normal.
        If rbSWCHighSpeed.Checked Then
            ' Like the HS/SW type, the transceiver mode is stored only for the GARVIDEX and DUT entry
            ' shown.
            ClassGARVIDEX.Configuration.GARVIDEX(_GARVIDEX.Idx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Highspeed
        ElseIf rbSWCWakeup.Checked Then
            ClassGARVIDEX.Configuration.GARVIDEX(_GARVIDEX.Idx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Wakeup
        Else
            ClassGARVIDEX.Configuration.GARVIDEX(_GARVIDEX.Idx, _GARVIDEX.OffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).PortSWTransceiverType = ClassGARVIDEX.CANPortSWTransceiverTypes.Normal
        End If

        _GARVIDEXClass.WriteGARVIDEXConfig()

    End Sub
#End Region

#Region "   UI Update"


    ''' <summary>
    ''' The button only flags the current device for sending; it does not call WriteGARVIDEXConfig.
    ''' </summary>
    Private Sub btnPortUpdate_Click(sender As Object, e As EventArgs) Handles btnPortUpdate.Click
        SendUpdateGARVIDEX()
    End Sub

    ''' <summary>
    ''' This flags only the current GARVIDEX (_AVTidx, _GARVIDEXOffsetOfDUTIdx) for sending, not the _GARVIDEX.Idx
    ''' pair used by other handlers. A K-Line channel sets no port flag, but SendUpdate is still
    ''' raised.
    ''' </summary>
    Sub SendUpdateGARVIDEX()
        ' The range check keeps the configuration array index inside GARVIDEXCnt.
        If _AVTidx >= 0 AndAlso _AVTidx < ClassGARVIDEX.Configuration.GARVIDEXCnt Then
            ' A Port.Idx of -1 or a model of None also skips the port flag, but the device-level
            ' SendUpdate below is still raised.
            If _GARVIDEX.Port.Idx >= 0 AndAlso _GARVIDEX.ModelType <> ClassGARVIDEX.GARVIDEXModelTypes.None AndAlso _GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.CAN Then
                ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).CAN(_GARVIDEX.Port.Idx).Update = True

            ElseIf _GARVIDEX.Port.Idx >= 0 AndAlso _GARVIDEX.ModelType <> ClassGARVIDEX.GARVIDEXModelTypes.None AndAlso _GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.LIN Then

                ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).LIN(_GARVIDEX.Port.Idx).Update = True

            End If

            ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).SendUpdate = True
        End If
    End Sub

#End Region

#Region "   Port Enable/Disable"

    ''' <summary>
    ''' CheckedChanged also fires when Checked is set in code. While _SetupPortInformation is True,
    ''' this handler skips both the write and the refresh.
    ''' </summary>
    Private Sub cbPortEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles cbPortEnabled.CheckedChanged
        If _SetupPortInformation = False Then

            ' The channel type of the shown port decides which collection receives the flag, and
            ' every slot gets the same value for that port index.
            If _GARVIDEX.Port.Idx >= 0 AndAlso _GARVIDEX.ModelType <> ClassGARVIDEX.GARVIDEXModelTypes.None AndAlso _GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.CAN Then

                For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                    For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                        ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).CAN(_GARVIDEX.Port.Idx).Enabled = cbPortEnabled.Checked
                    Next
                Next

            ElseIf _GARVIDEX.Port.Idx >= 0 AndAlso _GARVIDEX.ModelType <> ClassGARVIDEX.GARVIDEXModelTypes.None AndAlso _GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.LIN Then

                For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                    For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                        ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).LIN(_GARVIDEX.Port.Idx).Enabled = cbPortEnabled.Checked
                    Next
                Next


            ElseIf _GARVIDEX.Port.Idx >= 0 AndAlso _GARVIDEX.ModelType <> ClassGARVIDEX.GARVIDEXModelTypes.None AndAlso _GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.KLINE Then

                For AVTidx As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
                    For dutidx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                        ' K-Line has a single Enabled flag per GARVIDEX, so no port index is used here.
                        ClassGARVIDEX.Configuration.GARVIDEX(AVTidx, dutidx).KLINE.Enabled = cbPortEnabled.Checked
                    Next
                Next

            End If

            ' This handler sets the save-file flag instead of calling WriteGARVIDEXConfig like the
            ' other handlers.
            TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True

            ' The refresh runs only on the unguarded path, after the save-file flag is set.
            SetupPortInformation()
        End If

    End Sub
#End Region

End Class
