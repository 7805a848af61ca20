Imports FarPoint.Win.Spread
''' <summary>The GARVIDEX tab and the device configuration, against the device stand-in.</summary>
<Collection("Program")>
Public Class GARVIDEXTabTests
    Private ReadOnly P As ProgramFixture
    ''' <summary>
    ''' Control of the GARVIDEX tab, taken once for each test instance.
    ''' </summary>
    Private ReadOnly G As GARVIDEXControl

    Public Sub New(Fixture As ProgramFixture)
        P = Fixture
        G = TestForm.PIF.GARVIDEX.GARVIDEXControl
        ' The GARVIDEX tab is shown so its controls are visible and take clicks.
        P.Ui(Sub() P.Form.tcTestForm.SelectedTab = P.Form.tpGARVIDEX)
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' Folder the program starts from; the config file, the command logs and the .dwn files are
    ''' looked for under it.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Application.StartupPath

    ''' <summary>Where the device's output stands now; DeviceGot looks at what came after it.</summary>
    Private Function Mark() As Integer
        ' Called before an action, so DeviceGot finds only output that came after it.
        Return P.DeviceOutput().Length
    End Function

    ''' <summary>The value of a key of GARVIDEXConfiguration.ini as saved.</summary>
    Private Shared Function Ini(Key As String) As String
        ' Lines look like "Key = value"; the Substring skips the key and the three characters " =
        ' ". For example "IPPort = 10004" with key IPPort gives "10004". Nothing is returned when
        ' the key is missing.
        Return File.ReadAllLines(Path.Combine(Folder, "GARVIDEXConfiguration.ini")).Where(Function(l) l.StartsWith(Key & " = ")).Select(Function(l) l.Substring(Key.Length + 3)).FirstOrDefault()
    End Function

    Private Shared Sub Leave(C As Control)
        ' Calls the protected OnLeave as focus leaving the box would, which runs the tab's leave
        ' handler that stores the value.
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Network button; the initialization starts with the reset command.</summary>
    Private Sub Connect()
        ' Mark first, so the reset command found below must come from this connect.
        Dim M = Mark()
        P.Connect()
        ' The label shows the model once connected.
        Assert.Equal("Model: GARVIDEX-425", P.Ui(Function() G.lblModel.Text))
        Assert.True(P.DeviceGot(M, "RX F1 A5"))
    End Sub

    ''' <summary>Ids of the processes whose command line holds Part (the stand-ins run under mono).</summary>
    Private Shared Function Started(Part As String) As Integer()
        ' Scans /proc: directory names made only of digits are process ids, and each one's cmdline
        ' file holds its arguments separated by NUL characters, which is why callers put
        ' vbNullChar between a program and its argument.
        Return Directory.GetDirectories("/proc").Select(Function(d) Path.GetFileName(d)).Where(Function(n) n.All(AddressOf Char.IsDigit)).Where(
            Function(n)
                Try
                    Return File.ReadAllText("/proc/" & n & "/cmdline").Contains(Part)
                Catch
                    ' A process that ends while its cmdline is being read throws here and is
                    ' skipped.
                    Return False
                End Try
            End Function).Select(Function(n) CInt(n)).ToArray()
    End Function

    Private Shared Sub KillStarted(Part As String)
        For Each Id In Started(Part)
            ' Kills every matching process, so programs opened by the tested code do not pile up.
            Process.GetProcessById(Id).Kill()
        Next
    End Sub

    Private Shared Function Grid(Spread As FpSpread) As DataGridView
        ' The spread's first child control is used as a DataGridView, so cells can be set and
        ' events raised on it directly.
        Return CType(Spread.Controls(0), DataGridView)
    End Function

    ''' <summary>Types Text into the edit cell of an input dialog and clicks its Ok button.</summary>
    Private Sub TypeAndOk(D As MessageInput, Text As String)
        P.Ui(Sub()
                 Dim E = Grid(D.info.SpreadInput.EditSpread)
                 D.Activate()
                 E.Focus()
                 ' The edit cell is column 1 of row 0; the text goes in through the grid's editing
                 ' control, as typing would.
                 E.CurrentCell = E(1, 0)
                 E.BeginEdit(True)
                 E.EditingControl.Text = Text
             End Sub)
        ' Pending messages are processed so the edit is taken before Ok is clicked.
        P.Ui(Sub() Application.DoEvents())
        ' Begun without waiting, since the click ends the modal dialog.
        P.UiBegin(Sub()
                      Dim C = Grid(D.info.SpreadInput.ControlsSpread)
                      C.Focus()
                      C.CurrentCell = C(0, 0)
                      ' Raises the protected OnCellMouseClick as a left click at 5,5 in cell 0,0
                      ' of the controls grid, where the dialog's Ok is.
                      GetType(DataGridView).GetMethod("OnCellMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, New Object() {New DataGridViewCellMouseEventArgs(0, 0, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
                  End Sub)
    End Sub

    Private Sub SetPort(Port As String)
        ' The button opens a modal input dialog, so the click is begun without waiting.
        P.UiBegin(Sub() G.btnIPPort.PerformClick())
        TypeAndOk(CType(P.WaitForWindow("Enter IP Port"), MessageInput), Port)
        ' The button's unhighlighted colour afterwards shows the dialog has finished.
        Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() G.btnIPPort.BackColor = TesterParameters.btnUnHighLight)))
    End Sub

    Private Sub SelectPort(Name As String)
        ' IndexOf gives -1 for a name not in the list, which clears the selection.
        P.Ui(Sub() G.cbGARVIDEXPortName.SelectedIndex = G.cbGARVIDEXPortName.Items.IndexOf(Name))
    End Sub
#End Region

    ' What is saved is read back under the same keys at the next load.
    <Fact>
    Public Sub SavedSettingsAreReadBackAtTheNextLoad()
        Dim C = ClassGARVIDEX.Configuration
        ' The five values are kept so the Finally can restore them and write the file again.
        Dim Keep = {C.CMD.Reset.CommandString, C.CAN_CMD.CAN1PhysicalLayerSWC.CommandString, C.LIN_CMD.BAUD_2400_GARVIDEX423.CommandString, C.KLINE_CMD.Mode.CommandString, C.GARVIDEX(0, 0).KLINE.PortName}
        Try
            ' Each setting is changed to a value that can be told apart after reloading.
            ClassGARVIDEX.Configuration.CMD.Reset.CommandString = "F1 A6"
            ClassGARVIDEX.Configuration.CAN_CMD.CAN1PhysicalLayerSWC.CommandString = "72 45 09"
            ClassGARVIDEX.Configuration.LIN_CMD.BAUD_2400_GARVIDEX423.CommandString = "53 50 <Channel1> 09"
            ClassGARVIDEX.Configuration.KLINE_CMD.Mode.CommandString = "E1 DE"
            ClassGARVIDEX.Configuration.GARVIDEX(0, 0).KLINE.PortName = "KLINE9"
            P.Ui(Sub() TestForm.PIF.GARVIDEX.GARVIDEXClass.WriteGARVIDEXConfig())
            ' A command is saved as its hex followed by ";;".
            Assert.Equal("F1 A6;;", Ini("GARVIDEX_CMD_Reset"))
            P.Ui(Sub() TestForm.PIF.GARVIDEX.GARVIDEXClass.Reload(False))
            ' C is read again after Reload before the values are compared.
            C = ClassGARVIDEX.Configuration
            Assert.Equal({"F1 A6", "72 45 09", "53 50 <Channel1> 09", "E1 DE", "KLINE9"},
                         {C.CMD.Reset.CommandString, C.CAN_CMD.CAN1PhysicalLayerSWC.CommandString, C.LIN_CMD.BAUD_2400_GARVIDEX423.CommandString, C.KLINE_CMD.Mode.CommandString, C.GARVIDEX(0, 0).KLINE.PortName})
        Finally
            ClassGARVIDEX.Configuration.CMD.Reset.CommandString = Keep(0)
            ClassGARVIDEX.Configuration.CAN_CMD.CAN1PhysicalLayerSWC.CommandString = Keep(1)
            ClassGARVIDEX.Configuration.LIN_CMD.BAUD_2400_GARVIDEX423.CommandString = Keep(2)
            ClassGARVIDEX.Configuration.KLINE_CMD.Mode.CommandString = Keep(3)
            ClassGARVIDEX.Configuration.GARVIDEX(0, 0).KLINE.PortName = Keep(4)
            ' Written again with the kept values, so the file is left as it was.
            P.Ui(Sub() TestForm.PIF.GARVIDEX.GARVIDEXClass.WriteGARVIDEXConfig())
        End Try
    End Sub

    ' A malformed file is listed in GARVIDEXConfiguration_<guid>.~sv, shown through NotePad.exe and
    ' a message box, and the program goes on.
    <Fact>
    Public Sub MalformedConfigurationShowsItsErrorAndTheProgramGoesOn()
        Dim IniFile = Path.Combine(Folder, "GARVIDEXConfiguration.ini")
        Dim Good = File.ReadAllText(IniFile)
        Dim Before = Directory.GetFiles(Folder, "GARVIDEXConfiguration_*.~sv")
        Try
            ' The 07 E0 that follows a ";" on the CANRcvFlowControlID0 line is replaced by ZZ,
            ' which no longer parses as hex.
            File.WriteAllText(IniFile, Text.RegularExpressions.Regex.Replace(Good, "(?m)^(CANRcvFlowControlID0 = .*;)07 E0", "${1}ZZ"))
            ' Begun without waiting, because loading the bad file opens an error box.
            P.UiBegin(Sub() TestForm.PIF.GARVIDEX.GARVIDEXClass.Reload(False))
            P.CloseWindow(P.WaitForWindow("Error Opening File: GARVIDEXConfiguration.ini"))
            ' Single, so exactly one new .~sv file must have appeared since the list taken before.
            Dim Saved = Directory.GetFiles(Folder, "GARVIDEXConfiguration_*.~sv").Except(Before).Single()
            Assert.Contains("FormatException", File.ReadAllText(Saved))
            ' Its path, joined with a backslash, is in the command line of exactly one started
            ' process.
            Assert.True(ProgramFixture.WaitFor(Function() Started(Folder & "\" & Path.GetFileName(Saved)).Length = 1))
            KillStarted(Path.GetFileName(Saved))
            File.Delete(Saved)
            ' The bad file is left as it was; loading it did not write over it.
            Assert.Contains("ZZ", File.ReadAllText(IniFile))
        Finally
            ' The good file is written back and loaded, so later tests see the usual settings.
            File.WriteAllText(IniFile, Good)
            P.Ui(Sub() TestForm.PIF.GARVIDEX.GARVIDEXClass.Reload(False))
        End Try
        ' After reloading, the device address matches the fixture's again and the main form is
        ' still shown.
        Assert.Equal(ProgramFixture.DeviceAddress, ClassGARVIDEX.Configuration.GARVIDEX(0, 0).IPAddress)
        Assert.True(P.Ui(Function() P.Form.Visible))
    End Sub

    ' With no port in use the tab is still built, with an empty port list.
    <Fact>
    Public Sub NoPortInUseLeavesThePortListEmpty()
        Dim Device = ClassGARVIDEX.Configuration.GARVIDEX(0, 0)
        ' Use flags of all CAN ports followed by all LIN ports; the restore below therefore reads
        ' the LIN flags after the CAN count.
        Dim Used = Device.CAN.Select(Function(x) x.Use).Concat(Device.LIN.Select(Function(x) x.Use)).ToArray()
        Try
            For i = 0 To Device.CAN.Length - 1 : ClassGARVIDEX.Configuration.GARVIDEX(0, 0).CAN(i).Use = False : Next
            For i = 0 To Device.LIN.Length - 1 : ClassGARVIDEX.Configuration.GARVIDEX(0, 0).LIN(i).Use = False : Next
            Assert.Equal(0, P.Ui(Function()
                                     ' A new tab control is built on the same class, so it is set
                                     ' up with no port in use; it is disposed straight away.
                                     Using Tab As New GARVIDEXControl(TestForm.PIF.GARVIDEX.GARVIDEXClass)
                                         Return Tab.cbGARVIDEXPortName.Items.Count
                                     End Using
                                 End Function))
        Finally
            For i = 0 To Device.CAN.Length - 1 : ClassGARVIDEX.Configuration.GARVIDEX(0, 0).CAN(i).Use = Used(i) : Next
            For i = 0 To Device.LIN.Length - 1 : ClassGARVIDEX.Configuration.GARVIDEX(0, 0).LIN(i).Use = Used(Device.CAN.Length + i) : Next
        End Try
    End Sub

    ' The port set in the IPPort dialog is saved, shown, and the one connected to; where
    ' no device listens there is an error box and a -30xx row in the application log.
    <Fact>
    Public Sub PortFromTheDialogIsConnectedToAndNoListenerGivesAnError()
        ' Disconnected first, so the network button starts a new connect on the new port.
        P.Disconnect()
        Try
            SetPort("10004")
            ' The port is saved to the ini and set in the configuration.
            Assert.Equal({"10004", "10004"}, {Ini("IPPort"), CStr(ClassGARVIDEX.Configuration.GARVIDEX(0, 0).IPPort)})
            Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() G.lblIPPort.Text) = "10004"))
            ' Nothing answers on 10004, so the connect fails: an error box appears (waited for up
            ' to 30), the state stays Disconnected, and a log row with a code starting -30
            ' mentions the refused connection.
            P.Ui(Sub() G.btnNetworkState.PerformClick())
            P.CloseWindow(P.WaitForWindow("Network Error!", 30))
            Assert.Equal("Disconnected", P.Ui(Function() G.lblNetworkState.Text))
            Dim Log = CType(P.Form.tpApplicationLog.Controls(0), ApplicationLogControl).ApplicationLogSpread.Sheets(0)
            Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() Enumerable.Range(0, Log.RowCount).Any(Function(r) Log.GetText(r, 1).StartsWith("-30") AndAlso Log.GetText(r, 3).Contains("Connection refused")))))
        Finally
            ' The fixture's port is put back even when the test fails.
            SetPort(CStr(ProgramFixture.DevicePort))
        End Try
        ' Connecting on the fixture's port works again, and the disconnect shows up in the device
        ' output.
        Connect()
        P.Disconnect()
        Assert.Contains("disconnected", P.DeviceOutput())
    End Sub

    ' The Initialize button sends the model's initialization; the altered warning clears and
    ' the COM tab lists the ports as enabled.
    <Fact>
    Public Sub InitializeReachesTheDeviceAndEnablesTheCOMPorts()
        Connect()
        Try
            ' Set first, so the Initialize click can be seen clearing it.
            ClassGARVIDEX.Configuration.GARVIDEX(0, 0).Altered = True
            Dim M = Mark()
            P.Ui(Sub() G.btnInitializeGARVIDEX.PerformClick())
            ' The initialization starts with the reset and goes on to the port commands.
            Assert.True(P.DeviceGot(M, "RX F1 A5"))
            Assert.True(P.DeviceGot(M, "RX 73 11 03 01"))
            Assert.True(ProgramFixture.WaitFor(Function() Not ClassGARVIDEX.Configuration.GARVIDEX(0, 0).Altered AndAlso Not P.Ui(Function() G.gbWarning.Visible)))
            Dim Ports As Func(Of String()) = Function() P.Ui(Function() TestForm.PIF.GARVIDEX.COMControl.cbCOMPortName.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray())
            ' The COM tab's port list then holds CAN0 and no entry marked Disabled.
            Assert.True(ProgramFixture.WaitFor(Function() Ports().Contains("CAN0") AndAlso Not Ports().Any(Function(i) i.Contains("Disabled"))))
        Finally
            P.Disconnect()
        End Try
    End Sub

    ' Port settings are saved and Port Update sends them; the SW mode is shown again.
    <Fact>
    Public Sub PortSettingsAreSavedAndSentByUpdate()
        Connect()
        Try
            ' CAN1 is chosen, then the SW type, its 83k speed and SWC high speed.
            SelectPort("CAN1")
            P.Ui(Sub()
                     G.rbSW.PerformClick()
                     G.rb83k_SW.PerformClick()
                     G.rbSWCHighSpeed.PerformClick()
                 End Sub)
            Dim M = Mark()
            P.Ui(Sub() G.btnPortUpdate.PerformClick())
            ' Port Update sends the CAN1 settings to the device.
            Assert.True(P.DeviceGot(M, "RX 73 0A 01 0B"))
            Assert.True(P.DeviceGot(M, "RX 72 12 01"))
            ' The settings are saved under keys ending in 1, CAN1's index.
            Assert.Equal({"SW", "HIGHSPEED"}, {Ini("CANPortType1"), Ini("CANPortSWTransceiverType1")})
            ' Moving to CAN0 and back reloads the buttons from the saved settings, which must show
            ' the same choices.
            SelectPort("CAN0")
            SelectPort("CAN1")
            Assert.True(P.Ui(Function() G.rbSWCHighSpeed.Checked AndAlso G.rb83k_SW.Checked))
            SelectPort("LIN2")
            P.Ui(Sub()
                     G.rbLINBRUser.PerformClick()
                     ' A user LIN baud rate, taken when the box loses focus.
                     G.tbLINBRUser.Text = "10417"
                     Leave(G.tbLINBRUser)
                 End Sub)
            ' The saved LIN2 rate ends in the command bytes for that rate.
            Assert.EndsWith(";00 60", Ini("LINBaudRate_GARVIDEX4232"))
            ' A K-line choice of 10400 turned into its command and back gives 10416.667 rather
            ' than 10400.
            Assert.Equal("10416.667", P.Ui(Function() G.GetKLineBaudRateFromCMD(G.GetSelectedKLineBaudRateCMDFromSelection("10400"))))
            M = Mark()
            P.Ui(Sub() G.btnPortUpdate.PerformClick())
            Assert.True(P.DeviceGot(M, "RX 54 50 0A 00 60"))
            ' Disabling the port is saved as LINEnabled2 False.
            P.Ui(Sub() G.cbPortEnabled.Checked = False)
            Assert.True(ProgramFixture.WaitFor(Function() Ini("LINEnabled2") = "False"))
        Finally
            ' LIN2 and CAN1 are put back to enabled, 19200, SWC normal, 33k and HS.
            SelectPort("LIN2")
            P.Ui(Sub()
                     G.cbPortEnabled.Checked = True
                     G.rb19200.PerformClick()
                 End Sub)
            SelectPort("CAN1")
            P.Ui(Sub()
                     G.rbSWCNormal.PerformClick()
                     G.rb33k_SW.PerformClick()
                     G.rbHS.PerformClick()
                 End Sub)
            SelectPort("CAN0")
            P.Disconnect()
        End Try
        ' Waited for, as the Finally's changes reach the file after the clicks.
        Assert.True(ProgramFixture.WaitFor(Function() Ini("LINEnabled2") = "True" AndAlso Ini("CANPortType1") = "HS"))
    End Sub

    ' The relay command reaches the device and the state is saved.
    <Fact>
    Public Sub RelayOnAndOffReachTheDevice()
        Connect()
        Try
            Dim M = Mark()
            ' Each relay button sends its own command and saves the state.
            P.Ui(Sub() G.rbRelayOn.PerformClick())
            Assert.True(P.DeviceGot(M, "RX 53 05 01 00"))
            Assert.Equal("On", Ini("Relay.State"))
            P.Ui(Sub() G.rbRelayOff.PerformClick())
            Assert.True(P.DeviceGot(M, "RX 53 05 00 00"))
            Assert.Equal("Off", Ini("Relay.State"))
        Finally
            P.Disconnect()
        End Try
    End Sub

    ' Typed hex and a preset reach the device, the grid shows the sent and received rows, an
    ' odd digit count shows the error colour; Add/Remove change the presets; the time between
    ' commands is saved.
    <Fact>
    Public Sub RawCommandsReachTheDeviceAndShowInTheGrid()
        Connect()
        Try
            ' Taken outside Ui but only read inside it.
            Dim Sheet = G.DisplayCOMSpread.Sheets(0)
            P.Ui(Sub() G.cbDisplayCOMEnabled.Checked = True)
            Dim M = Mark()
            P.Ui(Sub()
                     ' Lower case without spaces is sent as F1 A5, as the Xmit row shows.
                     G.tbSendMessage.Text = "f1a5"
                     G.btnSend.PerformClick()
                 End Sub)
            Assert.True(P.DeviceGot(M, "TX 91 12"))
            ' The device's answer appears as a Rcv row starting with 91.
            Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() Enumerable.Range(0, Sheet.RowCount).Any(Function(r) Sheet.GetText(r, 5) = "Rcv" AndAlso Sheet.GetText(r, 9) = "91"))))
            Assert.True(P.Ui(Function() Enumerable.Range(0, Sheet.RowCount).Any(Function(r) Sheet.GetText(r, 5) = "Xmit" AndAlso Sheet.GetText(r, 9) = "F1" AndAlso Sheet.GetText(r, 10) = "A5")))
            P.Ui(Sub()
                     ' The preset is chosen by its name.
                     G.cbDiagnosticCOMMsg.SelectedIndex = G.cbDiagnosticCOMMsg.Items.IndexOf("Request model number")
                     G.btnSend.PerformClick()
                 End Sub)
            Assert.True(P.DeviceGot(M, "RX B1 03"))
            M = Mark()
            P.Ui(Sub()
                     ' An odd digit count is refused and marked.
                     G.tbSendMessage.Text = "B1 0"
                     G.btnSend.PerformClick()
                 End Sub)
            Assert.Equal(TesterParameters.TextError, P.Ui(Function() G.tbSendMessage.BackColor))
            P.Ui(Sub()
                     G.cbDiagnosticCOMMsg.Text = "My command"
                     G.tbSendMessage.Text = "B1 07"
                     ' Add stores the typed text under the new name; Remove below takes it out
                     ' again.
                     G.BtnAdd.PerformClick()
                 End Sub)
            Assert.Contains("My command", P.Ui(Function() G.cbDiagnosticCOMMsg.Items.Cast(Of String).ToArray()))
            P.Ui(Sub()
                     G.cbDiagnosticCOMMsg.Text = "My command"
                     G.BtnRemove.PerformClick()
                 End Sub)
            Assert.DoesNotContain("My command", P.Ui(Function() G.cbDiagnosticCOMMsg.Items.Cast(Of String).ToArray()))
            P.Ui(Sub()
                     G.tbCommandsInBetweenTime.Text = "0.01"
                     ' The value is stored when the box loses focus.
                     Leave(G.tbCommandsInBetweenTime)
                 End Sub)
            Assert.Equal("0.01", Ini("CommandsInBetweenTime"))
            ' Nothing starting B1 reached the device after M, so the odd-digit send was not sent.
            Assert.DoesNotContain("RX B1", P.DeviceOutput().Substring(M))
        Finally
            P.Ui(Sub()
                     ' The time is set back to 0 and the display turned off before disconnecting.
                     G.tbCommandsInBetweenTime.Text = "0"
                     Leave(G.tbCommandsInBetweenTime)
                     G.cbDisplayCOMEnabled.Checked = False
                 End Sub)
            P.Disconnect()
        End Try
    End Sub

    ' Send queues every command of a .dwn file to the device; a bad line is listed through
    ' NotePad.exe and the box shows the warning colour.
    <Fact>
    Public Sub DownloadFileIsSentAndABadLineIsListed()
        Dim Good = Path.Combine(Folder, "AVTdwnFiles", "TestGood.dwn")
        Dim Bad = Path.Combine(Folder, "AVTdwnFiles", "TestBad.dwn")
        ' Lines starting with ";" go before each command; the bad file's fourth line has an odd
        ' digit count.
        File.WriteAllText(Good, ";Reset" & vbLf & "F1 A5" & vbLf & ";Model" & vbLf & "B1 03" & vbLf & ";MAC" & vbLf & "B1 04" & vbLf)
        File.WriteAllText(Bad, ";Reset" & vbLf & "F1 A5" & vbLf & ";Bad" & vbLf & "B1 0" & vbLf)
        Connect()
        Try
            Dim M = Mark()
            P.Ui(Sub()
                     G.tbDwnFilename.Text = Good
                     G.btnSendDwnFile.PerformClick()
                 End Sub)
            Assert.True(P.DeviceGot(M, "RX F1 A5"))
            Assert.True(P.DeviceGot(M, "RX B1 03"))
            Assert.True(P.DeviceGot(M, "RX B1 04"))
            ' All commands of the good file sent, so the box turns to the good colour.
            Assert.Equal(TesterParameters.TextGood, P.Ui(Function() G.tbDwnFilename.BackColor))
            Dim Before = Directory.GetFiles(Folder, "DiagnosticAVTCMDMsgsErrors_*.~sv")
            P.Ui(Sub()
                     G.tbDwnFilename.Text = Bad
                     G.btnSendDwnFile.PerformClick()
                 End Sub)
            Assert.Equal(TesterParameters.TextWarning, P.Ui(Function() G.tbDwnFilename.BackColor))
            Dim Errors = Directory.GetFiles(Folder, "DiagnosticAVTCMDMsgsErrors_*.~sv").Except(Before).Single()
            Assert.Contains("Line: 4", File.ReadAllText(Errors))
            ' The error list is opened in a program whose command line holds its path with a
            ' backslash; that process is then killed and the file deleted.
            Assert.True(ProgramFixture.WaitFor(Function() Started(Folder & "\" & Path.GetFileName(Errors)).Length = 1))
            KillStarted(Path.GetFileName(Errors))
            File.Delete(Errors)
        Finally
            P.Disconnect()
            File.Delete(Good)
            File.Delete(Bad)
        End Try
    End Sub

    ' The sent commands are logged; Open Folder shows the folder through explorer.exe; Delete
    ' ALL Files deletes the logs after OK, and with none shows an information box.
    <Fact>
    Public Sub CommandLogIsWrittenShownAndDeleted()
        ' The log folder named in the tab's Info, below the startup folder.
        Dim LogFolder = Path.Combine(Folder, G.Info.AVTCMDLogFileFolder)
        ' Logging of the commands must already be on.
        Assert.True(P.Ui(Function() G.cbLogGARVIDEXCommandMessages.Checked))
        Connect()
        P.Disconnect()
        ' Connect writes the reset command to the device's command log.
        Dim Logs = Directory.GetFiles(LogFolder, "*GARVIDEX0_0_AVTCMDMessages_Log_.csv")
        Assert.Contains(Logs, Function(f) File.ReadAllText(f).Contains(",F1 A5 ,Reset GARVIDEX Device"))
        P.Ui(Sub() G.btnOpenFolder.PerformClick())
        ' As in the /proc command line: explorer.exe, a NUL, then the folder path with a
        ' backslash.
        Assert.True(ProgramFixture.WaitFor(Function() Started("explorer.exe" & vbNullChar & Folder & "\AVTCMDLogFiles").Length = 1))
        KillStarted("explorer.exe" & vbNullChar & Folder & "\AVTCMDLogFiles")
        Dim Config = CType(P.Form.tpConfig.Controls(0), ConfigControl)
        P.Ui(Sub() P.Form.tcTestForm.SelectedTab = P.Form.tpConfig)
        ' Begun without waiting, because the button asks for confirmation; closing the box
        ' confirms, and the folder empties.
        P.UiBegin(Sub() Config.btnDeleteAVTCMDLogfiles.PerformClick())
        P.CloseWindow(P.WaitForWindow("Delete ALL GARVIDEX CMD Log Files!"))
        Assert.True(ProgramFixture.WaitFor(Function() Directory.GetFiles(LogFolder).Length = 0))
        ' With no files left, a second click shows an information box instead.
        P.UiBegin(Sub() Config.btnDeleteAVTCMDLogfiles.PerformClick())
        P.CloseWindow(P.WaitForWindow("GARVIDEX CMD Log Files"))
        ' The GARVIDEX tab is shown again for later tests.
        P.Ui(Sub() P.Form.tcTestForm.SelectedTab = P.Form.tpGARVIDEX)
    End Sub

    ' Auto Update and IP Setup start their programs once; a second click starts no other.
    <Fact>
    Public Sub VendorUtilitiesStartOnce()
        With TestForm.TestInfo.SystemDiagnosticsProcess
            Try
                P.Ui(Sub()
                         G.BtnAutoUpdate.PerformClick()
                         G.BtnIPSetup.PerformClick()
                     End Sub)
                ' The Process ids kept by the program after the first clicks.
                Dim Ids = { .AutoUpdateProcess.Id, .IPSetupProcess.Id}
                ' Both programs are running under those ids.
                Assert.True(ProgramFixture.WaitFor(Function() Started("AutoUpdate.exe").Contains(Ids(0)) AndAlso Started("OMSIPSetup.exe").Contains(Ids(1))))
                P.Ui(Sub()
                         G.BtnAutoUpdate.PerformClick()
                         G.BtnIPSetup.PerformClick()
                     End Sub)
                ' Second clicks keep the same processes and start no new ones.
                Assert.Equal(Ids, { .AutoUpdateProcess.Id, .IPSetupProcess.Id})
                Assert.False(.AutoUpdateProcess.HasExited OrElse .IPSetupProcess.HasExited)
            Finally
                ' Kills whatever is still running and clears both references, so a later click
                ' starts the programs afresh.
                For Each Utility In { .AutoUpdateProcess, .IPSetupProcess}
                    If Utility IsNot Nothing AndAlso Not Utility.HasExited Then Utility.Kill()
                Next
                .AutoUpdateProcess = Nothing
                .IPSetupProcess = Nothing
            End Try
        End With
    End Sub
End Class
