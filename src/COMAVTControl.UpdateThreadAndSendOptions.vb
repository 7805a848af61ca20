' Runs a background polling loop that drains each adapter's display queue of COM messages into the
' control and shows a single reply to a pending diagnostic send, and it also handles the control's
' logging, CAN FD, transmit-object, ISO15765 and send-message events. The loop and the UI handlers
' share state through Configuration, TestForm.TestInfo and ClassGARVIDEX.Configuration rather than
' through parameters. The loop runs until another thread sets Configuration.UpdateCOMThreadKill,
' and it then clears that flag itself. Calls that must reach the UI from another thread go through
' the delegates declared near the end, using Invoke.
Option Strict Off
Option Explicit On
Imports System.IO
Partial Public Class COMAVTControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Per-control settings. The Found indices choose which adapter and which port the UI handlers
    ''' act on, and the transmit-object handler acts only when both FoundGARVIDEXIdx and
    ''' FoundGARVIDEXOffsetOfDUTIdx are above -1.
    ''' </summary>
    Public Structure ConfigurationStruct
        Public ControlBackColorName As String

        ''' <summary>
        ''' Tested only at the bottom of each loop pass in UpdateComThreadHandler. Setting it True
        ''' stops the thread after at most one more sleep and one more pass, and the handler sets it
        ''' back to False on exit.
        ''' </summary>
        Public UpdateCOMThreadKill As Boolean

        ''' <summary>
        ''' Caps how many queued rows one handler gets per pass. With the default of 200 and 350
        ''' rows waiting, 200 are shown now and the other 150 wait until that adapter's next turn.
        ''' </summary>
        Public UpdateCOMMaxRows As Integer
        ''' <summary>
        ''' Multiplied by 1000 before Thread.Sleep, so the default 0.1 gives a 100 ms pause. Option
        ''' Strict Off lets the Double product convert to the Integer milliseconds that Sleep takes.
        ''' </summary>
        Public UpdateCOMThreadSleepTime As Double ' seconds

        Public FloatByteOffset As Integer
        Public FloatReverseByteOrder As Boolean

        Public RemoveCRLF As Boolean
        ''' <summary>
        ''' Set by SelectLogFolderAndFileName from Path.GetDirectoryName, so the folder has no
        ''' trailing separator and callers append one.
        ''' </summary>
        Public LogFolderName As String
        Public LogFolderNameSaved As String
        ''' <summary>
        ''' Holds the chosen name without its extension, and ".csv" is supplied separately when the
        ''' log file is set up.
        ''' </summary>
        Public LogFilename As String
        ''' <summary>
        ''' The Saved copies change only in single-instance runs, and then the config file is
        ''' written straight away.
        ''' </summary>
        Public LogFilenameSaved As String
        Public DiagnosticCOMCommands_UpdatedFlg As Boolean

        Public FoundGARVIDEXIdx As Integer
        Public FoundGARVIDEXOffsetOfDUTIdx As Integer
        ''' <summary>
        ''' Picks which of the four per-port settings (CAN0 to CAN3) the ISO15765 and
        ''' transmit-object handlers write. Any value outside 0 to 3 makes those writes do nothing.
        ''' </summary>
        Public FoundAVTCANPortIdx As Integer
        Public FoundAVTLINPortIdx As Integer

        ''' <summary>
        ''' Starting values for the matching ConfigurationStruct fields and the names of the
        ''' control's config and message files.
        ''' </summary>
        Public Structure Defaults
            Public Const DiagnosticCOMConfigFilename As String = "DiagnosticCOMAVTConfig.ini"
            Public Const DiagnosticCOMmsgsFilename As String = "DiagnosticCOMAVTmsgs.csv"
            Public Const DiagnosticCOMmsgsErrorListFileName As String = "DiagnosticCOMAVTmsgsErrors_<Guid>.~sv"
            Public Const UpdateCOMMaxRows As Integer = 200
            Public Const UpdateCOMThreadSleepTime As Double = 0.1 ' seconds
            Public Const FloatByteOffset As Integer = 0
            Public Const FloatReverseByteOrder As Boolean = False
            Public Const RemoveCRLF As Boolean = False
            Public Const ControlBackColorName As String = "Thistle"
        End Structure
    End Structure

    ''' <summary>
    ''' Worker-thread body. Each pass sleeps, checks the pending diagnostic send for a reply, serves
    ''' the display queues of one DUT adapter (all its offsets) or of all the extra adapters, and
    ''' then moves the round-robin position forward. GARVIDEXIdx and OffsetOfDUTIdx are locals, so
    ''' each start begins again at adapter 0.
    ''' </summary>
    Public Sub UpdateComThreadHandler()
        Dim GARVIDEXIdx As Integer = 0
        Dim OffsetOfDUTIdx As Integer = 0

        Do
            ' The sleep comes first, so even the first pass waits one interval, and the kill flag
            ' is only seen after a complete pass.
            System.Threading.Thread.Sleep(Configuration.UpdateCOMThreadSleepTime * 1000)

            ' GARVIDEXDebugCOMSND is the send waiting for a reply. When a matching reply is found,
            ' it is displayed once and the reference is cleared, so later passes stop looking.
            ' Until then the same lookup is repeated every pass.
            If Not IsNothing(TestForm.TestInfo.GARVIDEXDebugCOMSND) Then
                ' This DUT-adapter path needs both indices at 0 or above and follows only message
                ' type 6. The channel type then picks the adapter's CAN or LIN port array, which
                ' is indexed by Port.Idx and by the message type.
                If (TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Idx >= 0) AndAlso (TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.OffsetOfDUTIdx >= 0) AndAlso (TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.Type = 6) Then
                    If (TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.CAN) Then
                        ' ACT being Nothing means no reply has arrived yet, so the pending send is
                        ' kept for the next pass.
                        Dim RcvMsg As ClassGARVIDEX.ClassCOMMessage = ClassGARVIDEX.Configuration.GARVIDEX(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Idx, TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.OffsetOfDUTIdx).CAN(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Port.Idx).RcvMsg(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.Type).ACT
                        If (Not IsNothing(RcvMsg)) Then
                            ' A reply counts only when its adapter model is not None and it is a
                            ' DiagnosticsCommands message. Any other content in the slot leaves
                            ' the send pending.
                            If (RcvMsg.Msg.GARVIDEX.ModelType <> ClassGARVIDEX.GARVIDEXModelTypes.None) AndAlso (RcvMsg.Msg.Type = ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands) Then
                                DisplayReceivedPacket(RcvMsg.Msg.Rcv.Data.Actual)
                                TestForm.TestInfo.GARVIDEXDebugCOMSND = Nothing
                            End If
                        End If
                    ElseIf (TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Channel.Type = ClassGARVIDEX.ChannelTypes.LIN) Then
                        Dim RcvMsg As ClassGARVIDEX.ClassCOMMessage = ClassGARVIDEX.Configuration.GARVIDEX(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Idx, TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.OffsetOfDUTIdx).LIN(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Port.Idx).RcvMsg(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.Type).ACT
                        If (Not IsNothing(RcvMsg)) Then
                            If (RcvMsg.Msg.GARVIDEX.ModelType <> ClassGARVIDEX.GARVIDEXModelTypes.None) AndAlso (RcvMsg.Msg.Type = ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands) Then
                                DisplayReceivedPacket(RcvMsg.Msg.Rcv.Data.Actual)
                                TestForm.TestInfo.GARVIDEXDebugCOMSND = Nothing
                            End If
                        End If
                    End If
                ElseIf (Not IsNothing(TestForm.TestInfo.GARVIDEXDebugCOMSND)) AndAlso (TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.OffsetOfDUTIdx = -1) AndAlso (ClassGARVIDEX.Configuration.GARVIDEXExtraCnt > 0) AndAlso (TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.Type = 6) Then
                    ' Taken when the pending send carries OffsetOfDUTIdx -1 and extra adapters
                    ' exist. Only the CAN ports of GARVIDEXExtra(Idx) are searched, with the same
                    ' reply test as the DUT path.
                    Dim RcvMsg As ClassGARVIDEX.ClassCOMMessage = ClassGARVIDEX.Configuration.GARVIDEXExtra(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Idx).CAN(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.GARVIDEX.Port.Idx).RcvMsg(TestForm.TestInfo.GARVIDEXDebugCOMSND.Msg.Type).ACT
                    If (Not IsNothing(RcvMsg)) Then
                        If (RcvMsg.Msg.GARVIDEX.ModelType <> ClassGARVIDEX.GARVIDEXModelTypes.None) AndAlso (RcvMsg.Msg.Type = ClassGARVIDEX.RcvAndXmitMsgTypes.DiagnosticsCommands) Then
                            DisplayReceivedPacket(RcvMsg.Msg.Rcv.Data.Actual)
                            TestForm.TestInfo.GARVIDEXDebugCOMSND = Nothing
                        End If
                    End If
                End If
            End If

            ' A pass with OffsetOfDUTIdx = -1 serves the extra adapters instead of a DUT adapter.
            ' The advance step below leaves GARVIDEXIdx equal to GARVIDEXCnt only when extras exist. With
            ' GARVIDEXCnt = 2 and one extra, the passes run GARVIDEX 0, GARVIDEX 1, extras, GARVIDEX 0 and so on, one
            ' per sleep interval.
            If (GARVIDEXIdx >= ClassGARVIDEX.Configuration.GARVIDEXCnt) Then
                GARVIDEXIdx = 0
                OffsetOfDUTIdx = -1
            End If

            ' The For loop reuses OffsetOfDUTIdx as its counter and leaves it at NoOfAVTsPerDut.
            ' That makes the advance step below always move to the next GARVIDEXIdx, so one pass drains
            ' every offset of a single adapter.
            If (GARVIDEXIdx >= 0) AndAlso (OffsetOfDUTIdx >= 0) Then
                For OffsetOfDUTIdx = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                    ' A Nothing COMHandler marks an offset with no adapter attached, so that
                    ' offset is skipped without counting its queue.
                    If Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXIdx, OffsetOfDUTIdx).COMHandler) Then
                        Dim MsgCnt As Integer = ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXIdx, OffsetOfDUTIdx).COMHandler.GetDisplayMsgCOMQueueCount()
                        ' The count is read once and then capped, so rows that arrive while this
                        ' batch is shown wait for the next pass.
                        If MsgCnt > Configuration.UpdateCOMMaxRows Then
                            MsgCnt = Configuration.UpdateCOMMaxRows
                        End If
                        ' An empty queue skips the display routine, so it runs only when rows are
                        ' waiting.
                        If MsgCnt > 0 Then
                            DisplayGARVIDEXMsgCOMQueue(MsgCnt, GARVIDEXIdx, OffsetOfDUTIdx)
                        End If
                    End If
                Next OffsetOfDUTIdx
            ElseIf (ClassGARVIDEX.Configuration.GARVIDEXExtraCnt > 0) Then
                ' Unlike the DUT path, which serves one adapter per pass, an extras pass serves
                ' every extra adapter, each capped separately at UpdateCOMMaxRows.
                For IDX As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXExtraCnt - 1
                    If Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEXExtra(IDX).COMHandler) Then
                        Dim MsgCnt As Integer = ClassGARVIDEX.Configuration.GARVIDEXExtra(IDX).COMHandler.GetDisplayMsgCOMQueueCount()
                        If MsgCnt > Configuration.UpdateCOMMaxRows Then
                            MsgCnt = Configuration.UpdateCOMMaxRows
                        End If
                        If MsgCnt > 0 Then
                            DisplayExtraGARVIDEXMsgCOMQueue(MsgCnt, IDX)
                        End If
                    End If
                Next IDX
            End If

            ' After an extras pass, OffsetOfDUTIdx goes from -1 to 0 and GARVIDEXIdx stays 0, so the
            ' next pass starts again at the first adapter.
            If (GARVIDEXIdx < ClassGARVIDEX.Configuration.GARVIDEXCnt) Then
                OffsetOfDUTIdx += 1
                If (OffsetOfDUTIdx >= ClassGARVIDEX.Configuration.NoOfAVTsPerDut) Then
                    OffsetOfDUTIdx = 0
                    GARVIDEXIdx += 1
                    If (GARVIDEXIdx >= ClassGARVIDEX.Configuration.GARVIDEXCnt) Then
                        ' With extras present, GARVIDEXIdx is left at GARVIDEXCnt. The check at the top of
                        ' the next pass turns that into the extras pass.
                        If ClassGARVIDEX.Configuration.GARVIDEXExtraCnt = 0 Then
                            ' With no extras the position wraps straight back to adapter 0. With
                            ' GARVIDEXCnt = 2 and GARVIDEXExtraCnt = 0 the passes serve GARVIDEX
                            ' 0, GARVIDEX 1, GARVIDEX 0 and so on.
                            GARVIDEXIdx = 0
                        End If
                    End If

                End If
            Else
                ' Reached only when GARVIDEXCnt is 0 or less, because the top check has just set GARVIDEXIdx
                ' to 0. In that case every pass serves the extras.
                OffsetOfDUTIdx = 0
                GARVIDEXIdx = 0
            End If
        Loop While Not Configuration.UpdateCOMThreadKill

        ' Cleared on exit so the next thread started on this handler does not stop after its first
        ' pass.
        Configuration.UpdateCOMThreadKill = False
    End Sub

    Private Sub btnInitializeGARVIDEX_Click(sender As Object, e As EventArgs) Handles btnInitializeGARVIDEX.Click
        SendInitializeGARVIDEX()
    End Sub
    ''' <summary>
    ''' Only sets SendInitializeFlg on the selected adapter and sends nothing directly. A _DUTidx
    ''' outside 0 to GARVIDEXCnt - 1 makes the call do nothing.
    ''' </summary>
    Public Sub SendInitializeGARVIDEX()
        If (_DUTidx >= 0) AndAlso (_DUTidx < ClassGARVIDEX.Configuration.GARVIDEXCnt) Then
            ClassGARVIDEX.Configuration.GARVIDEX(_DUTidx, _GARVIDEXOffsetOfDUTIdx).SendInitializeFlg = True
        End If
    End Sub
    Private Sub cbLogToFolder_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbLogToFolder.CheckedChanged
        If cbLogToFolder.Checked Then
            ' Logging starts only with enough drive space and a confirmed folder. The file handler
            ' gets a folder and name prefix such as C:\Logs\ and Run_ with extension csv. Its
            ' sequence number is reset before the open call, and traffic logging on GARVIDEX(0,0)'s
            ' handler is switched on last.
            If (TestForm.TestInfo.DriveSpace.ValueGB > TestForm.TestInfo.DriveSpace.LowLimit) AndAlso (SelectLogFolderAndFileName() = DialogResult.OK) Then
                ClassFileHandlerForLogs.SetFileParameters(0, 0, ClassFileHandlerForLogs.FileIdentification.DiagnosticTrafficCOM, Configuration.LogFolderName & "\", Configuration.LogFilename & "_", "csv")
                ClassFileHandlerForLogs.InitializeFileSequenceNumber(0, 0, ClassFileHandlerForLogs.FileIdentification.DiagnosticTrafficCOM)
                ' The column header for the log comes from GARVIDEX(0,0)'s COMHandler, so that
                ' handler must exist before logging is switched on.
                ClassFileHandlerForLogs.OpenFile(0, 0, ClassFileHandlerForLogs.FileIdentification.DiagnosticTrafficCOM, Configuration.LogFolderName & "\", Configuration.LogFilename & "_", "csv", True, True, False, ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler.HeaderCOMLog, 0)
                ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler.SetLogCOMTraffic(True)
            End If
        Else
            ' Unchecking closes the file and turns off traffic logging on GARVIDEX(0,0), whichever
            ' adapter is selected.
            ClassFileHandlerForLogs.CloseFile(0, 0, ClassFileHandlerForLogs.FileIdentification.DiagnosticTrafficCOM)
            ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler.SetLogCOMTraffic(False)
        End If
    End Sub
    Private Sub cbLogToFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cbLogToFolder.Click
        ' Shows a message only, when CheckedChanged refused for lack of space; the check state is
        ' not changed here.
        If Not (TestForm.TestInfo.DriveSpace.ValueGB > TestForm.TestInfo.DriveSpace.LowLimit) Then
            ' Builds a message that shows free space with one decimal, so 12.34 GB appears as
            ' "12.3".
            Dim Msg As String = ""
            Msg &= "Drive Space in GB: " & TestForm.TestInfo.DriveSpace.ValueGB.ToString("#0.0") & Environment.NewLine
            Msg &= "Exceeds the ADT space limit of: " & TestForm.TestInfo.DriveSpace.LowLimit.ToString() & Environment.NewLine & Environment.NewLine
            Msg &= "Space must be made on the drive before Logs are allowed" & Environment.NewLine
            System.Windows.Forms.MessageBox.Show(Msg, "Drive Space Limit!", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End If
    End Sub
    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it re-enters itself through Invoke, which
    ''' waits for the UI thread, and any exception from Invoke, such as while the control is
    ''' closing, is swallowed. A change to Checked raises cbLogToFolder_CheckedChanged, which opens
    ''' or closes the log file.
    ''' </summary>
    Public Sub SetcbLogToFolder(Checked As Boolean, BackColor As Color)
        If Me.InvokeRequired Then
            Dim d As New dSetcbLogToFolder(AddressOf SetcbLogToFolder)
            Try
                Me.Invoke(d, New Object() {Checked, BackColor})
            Catch ex As Exception
            End Try
        Else
            cbLogToFolder.Checked = Checked
            cbLogToFolder.BackColor = BackColor
        End If
    End Sub
    ''' <summary>
    ''' Asks for a log folder and base name and repeats until the user cancels or picks a location
    ''' below a drive root. On OK the choice is stored in Configuration; on Cancel the stored values
    ''' are left unchanged.
    ''' </summary>
    Private Function SelectLogFolderAndFileName() As DialogResult
        Dim dlgSave As New SaveFileDialog()

        'set properties of dialog    
        dlgSave.FileName = ""
        ' Starts at C:\ unless the stored folder and name pass the path and name checks and the
        ' folder still exists. A failure while checking the folder keeps the default.
        dlgSave.InitialDirectory = "C:\"

        If (Configuration.LogFolderName.Length > 0) Then
            If (Not TesterCommonFunctions.CheckForInvalidPathChars(Configuration.LogFolderName)) AndAlso (Configuration.LogFilename.Length > 0) AndAlso (Not TesterCommonFunctions.CheckForInvalidFileNameChars(Configuration.LogFilename)) Then
                Try
                    If System.IO.Directory.Exists(Configuration.LogFolderName) Then
                        dlgSave.FileName = Configuration.LogFilename
                        dlgSave.InitialDirectory = Configuration.LogFolderName
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

        'show dialog as 'Save-File dialog' box   
        dlgSave.Title = "Select Log Folder and Filename"
        dlgSave.Filter = "csv (*.csv) | *.csv"
        ' No existence, overwrite or create prompts are shown, because the chosen name is not
        ' opened as is. It only becomes the name prefix passed when logging starts.
        dlgSave.CheckFileExists = False
        dlgSave.OverwritePrompt = False
        dlgSave.CreatePrompt = False

        Dim Result As DialogResult

        Do 'until ok ann have a valid folder
            Result = dlgSave.ShowDialog()
            If (Result <> DialogResult.OK) Then
                ' Cancel or close returns at once, and Configuration is not touched.
                Return Result
            End If

            'Must select a sub folder path. Query the full path
            Dim folderFullPath As String = Path.GetFullPath(dlgSave.FileName)
            Dim fileNameWithoutExtension As String = Path.GetFileNameWithoutExtension(dlgSave.FileName)

            Dim fileExtension As String = Path.GetExtension(dlgSave.FileName)
            ' This is the length of the folder part without its trailing separator.
            ' "C:\Logs\run.csv" gives 15 - (3 + 4 + 1) = 7, while "C:\run.csv" gives 10 - 8 = 2.
            Dim folderNameLength As Integer = folderFullPath.Length - (fileNameWithoutExtension.Length + fileExtension.Length + 1)

            ' A value above 3 means at least one folder level below the drive root. "C:\a\x.csv"
            ' gives 4 and is accepted, "C:\x.csv" gives 2 and shows the warning, and the dialog
            ' then opens again.
            If folderNameLength > 3 Then
                Exit Do
            End If

            MessageBox.Show("" _
                            & "The files logged can take substantial Space " & Environment.NewLine _
                            & "on the drive over multiple log files." & Environment.NewLine & Environment.NewLine _
                            & "The Root of the Drive is NOT Allowed as " _
                            & "a selection." & Environment.NewLine & Environment.NewLine _
                            & "Select a Sub Folder Location." & Environment.NewLine & Environment.NewLine, "Invalid Folder!", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Loop

        ' GetDirectoryName drops the trailing separator, which is why the log setup appends "\" to
        ' LogFolderName.
        Configuration.LogFolderName = Path.GetDirectoryName(dlgSave.FileName)
        Configuration.LogFilename = Path.GetFileNameWithoutExtension(dlgSave.FileName)   '.csv will be added

        ' Only a single-instance run copies the choice into the Saved fields and writes the config
        ' file, so parallel instances leave the stored defaults alone.
        If Not TestForm.TestInfo.AppFlags.MultipleInstance Then
            Configuration.LogFolderNameSaved = Configuration.LogFolderName
            Configuration.LogFilenameSaved = Configuration.LogFilename
            SaveConfigInformationFile()
        End If
        Return Result
    End Function
    ''' <summary>
    ''' The BRS speed box is shown only for CAN FD. Hiding it does not change its Checked state.
    ''' </summary>
    Private Sub cbCANFD_CheckedChanged(sender As Object, e As EventArgs) Handles cbCANFD.CheckedChanged

        If cbCANFD.Checked Then
            cbHigh_NormalSpeed.Visible = True
        Else
            cbHigh_NormalSpeed.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Only the caption follows the check state here. The speed setting is read from the checkbox
    ''' elsewhere.
    ''' </summary>
    Private Sub cbHigh_NormalSpeed_CheckedChanged(sender As Object, e As EventArgs) Handles cbHigh_NormalSpeed.CheckedChanged

        If cbHigh_NormalSpeed.Checked Then
            cbHigh_NormalSpeed.Text = "High (BRS)"
        Else
            cbHigh_NormalSpeed.Text = "Normal (BRS)"
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------------------------------------------------------------
    ' This section is associated with the RcvMessages

    Private Sub cbXmitObjectNumber_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbXmitObjectNumber.SelectedIndexChanged

        ' For ports 0 and 1, picking index 2 is stored silently, and any other index that differs
        ' from the stored one is stored and also shows the setup warning. Ports 2 and 3 store the
        ' index without a warning. Example: on port 0 with 2 stored, picking 5 stores 5 and warns,
        ' and picking 2 again stores 2 with no message.
        If Configuration.FoundGARVIDEXIdx > -1 AndAlso Configuration.FoundGARVIDEXOffsetOfDUTIdx > -1 Then
            If Configuration.FoundAVTCANPortIdx = 0 Then
                If 2 = cbXmitObjectNumber.SelectedIndex Then
                    ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN0 = cbXmitObjectNumber.SelectedIndex
                ElseIf (ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN0 <> cbXmitObjectNumber.SelectedIndex) Then
                    ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN0 = cbXmitObjectNumber.SelectedIndex
                    DisplayWarningMsgXmitObjectNumber()
                End If
            ElseIf Configuration.FoundAVTCANPortIdx = 1 Then
                If 2 = cbXmitObjectNumber.SelectedIndex Then
                    ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN1 = cbXmitObjectNumber.SelectedIndex
                ElseIf (ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN1 <> cbXmitObjectNumber.SelectedIndex) Then
                    ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN1 = cbXmitObjectNumber.SelectedIndex
                    DisplayWarningMsgXmitObjectNumber()
                End If
            ElseIf Configuration.FoundAVTCANPortIdx = 2 Then
                ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN2 = cbXmitObjectNumber.SelectedIndex
            ElseIf Configuration.FoundAVTCANPortIdx = 3 Then
                ClassGARVIDEX.Configuration.GARVIDEX423BufferXmitBufferObjectCAN3 = cbXmitObjectNumber.SelectedIndex
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shown when ports 0 or 1 get a transmit object index other than 2. It only informs the user
    ''' and changes no setting.
    ''' </summary>
    Public Sub DisplayWarningMsgXmitObjectNumber()
        MessageBox.Show("" _
                        & "Changing the Xmit Object Number requires" & Environment.NewLine _
                        & "an GARVIDEX-425 protocol command to setup and " & Environment.NewLine _
                        & "enable the object for use." & Environment.NewLine & Environment.NewLine _
                        & "Ref:     74 04 0r 0y 0z" & Environment.NewLine & Environment.NewLine _
                        & "     r: channel: 0, 1, 2, 3" & Environment.NewLine _
                        & "     y: object number $0 to $F" & Environment.NewLine _
                        & "     z: 0: object disabled. [Default.]" & Environment.NewLine _
                        & "", "Warning!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Runs on every change of cbRcvExpectMF, so it re-applies the selected port's ISO15765 mode
    ''' taken from cbAVTISO15765 and refreshes the visibility of the flow-control fields.
    ''' </summary>
    Private Sub cbRcvExpectMF_CheckedChanged(sender As Object, e As EventArgs) Handles cbRcvExpectMF.CheckedChanged
        ' This mirrors cbAVTISO15765_CheckedChanged but does not raise NetworkStateChangedFlg;
        ' keep the two in step. In GARVIDEX mode the multi-frame and flow-control fields are hidden. In
        ' None mode the flow-control packet fields show only while cbRcvExpectMF is checked. Every
        ' branch marks the GARVIDEX config for saving, and a port index outside 0 to 3 changes nothing.
        If cbAVTISO15765.Checked Then
            If Configuration.FoundAVTCANPortIdx = 0 Then
                ClassGARVIDEX.Configuration.ISO15765CAN0.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = False
                tbXmitFlowPacket.Visible = False
                lblXmitFlowControlPacket.Visible = False

            ElseIf Configuration.FoundAVTCANPortIdx = 1 Then
                ClassGARVIDEX.Configuration.ISO15765CAN1.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = False
                tbXmitFlowPacket.Visible = False
                lblXmitFlowControlPacket.Visible = False

            ElseIf Configuration.FoundAVTCANPortIdx = 2 Then
                ClassGARVIDEX.Configuration.ISO15765CAN2.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = False
                tbXmitFlowPacket.Visible = False
                lblXmitFlowControlPacket.Visible = False

            ElseIf Configuration.FoundAVTCANPortIdx = 3 Then
                ClassGARVIDEX.Configuration.ISO15765CAN3.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = False
                tbXmitFlowPacket.Visible = False
                lblXmitFlowControlPacket.Visible = False

            End If
        Else
            If Configuration.FoundAVTCANPortIdx = 0 Then
                ClassGARVIDEX.Configuration.ISO15765CAN0.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = True
                If cbRcvExpectMF.Checked Then
                    tbXmitFlowPacket.Visible = True
                    lblXmitFlowControlPacket.Visible = True
                Else
                    tbXmitFlowPacket.Visible = False
                    lblXmitFlowControlPacket.Visible = False
                End If

            ElseIf Configuration.FoundAVTCANPortIdx = 1 Then
                ClassGARVIDEX.Configuration.ISO15765CAN1.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = True
                If cbRcvExpectMF.Checked Then
                    tbXmitFlowPacket.Visible = True
                    lblXmitFlowControlPacket.Visible = True
                Else
                    tbXmitFlowPacket.Visible = False
                    lblXmitFlowControlPacket.Visible = False
                End If

            ElseIf Configuration.FoundAVTCANPortIdx = 2 Then
                ClassGARVIDEX.Configuration.ISO15765CAN2.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = True
                If cbRcvExpectMF.Checked Then
                    tbXmitFlowPacket.Visible = True
                    lblXmitFlowControlPacket.Visible = True
                Else
                    tbXmitFlowPacket.Visible = False
                    lblXmitFlowControlPacket.Visible = False
                End If

            ElseIf Configuration.FoundAVTCANPortIdx = 3 Then
                ClassGARVIDEX.Configuration.ISO15765CAN3.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = True
                If cbRcvExpectMF.Checked Then
                    tbXmitFlowPacket.Visible = True
                    lblXmitFlowControlPacket.Visible = True
                Else
                    tbXmitFlowPacket.Visible = False
                    lblXmitFlowControlPacket.Visible = False
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets the selected port's ISO15765 mode from the checkbox: GARVIDEX when checked, None when
    ''' unchecked. It also updates the visibility of the multi-frame and flow-control fields in the
    ''' same way as cbRcvExpectMF_CheckedChanged.
    ''' </summary>
    Private Sub cbAVTISO15765_CheckedChanged(sender As Object, e As EventArgs) Handles cbAVTISO15765.CheckedChanged

        If cbAVTISO15765.Checked Then
            If Configuration.FoundAVTCANPortIdx = 0 Then
                ClassGARVIDEX.Configuration.ISO15765CAN0.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = False
                tbXmitFlowPacket.Visible = False
                lblXmitFlowControlPacket.Visible = False
            ElseIf Configuration.FoundAVTCANPortIdx = 1 Then
                ClassGARVIDEX.Configuration.ISO15765CAN1.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = False
                tbXmitFlowPacket.Visible = False
                lblXmitFlowControlPacket.Visible = False
            ElseIf Configuration.FoundAVTCANPortIdx = 2 Then
                ClassGARVIDEX.Configuration.ISO15765CAN2.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = False
                tbXmitFlowPacket.Visible = False
                lblXmitFlowControlPacket.Visible = False
            ElseIf Configuration.FoundAVTCANPortIdx = 3 Then
                ClassGARVIDEX.Configuration.ISO15765CAN3.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.GARVIDEX
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = False
                tbXmitFlowPacket.Visible = False
                lblXmitFlowControlPacket.Visible = False
            End If
        Else
            If Configuration.FoundAVTCANPortIdx = 0 Then
                ClassGARVIDEX.Configuration.ISO15765CAN0.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = True
                If cbRcvExpectMF.Checked Then
                    tbXmitFlowPacket.Visible = True
                    lblXmitFlowControlPacket.Visible = True
                Else
                    tbXmitFlowPacket.Visible = False
                    lblXmitFlowControlPacket.Visible = False
                End If
            ElseIf Configuration.FoundAVTCANPortIdx = 1 Then
                ClassGARVIDEX.Configuration.ISO15765CAN1.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = True
                If cbRcvExpectMF.Checked Then
                    tbXmitFlowPacket.Visible = True
                    lblXmitFlowControlPacket.Visible = True
                Else
                    tbXmitFlowPacket.Visible = False
                    lblXmitFlowControlPacket.Visible = False
                End If
            ElseIf Configuration.FoundAVTCANPortIdx = 2 Then
                ClassGARVIDEX.Configuration.ISO15765CAN2.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = True
                If cbRcvExpectMF.Checked Then
                    tbXmitFlowPacket.Visible = True
                    lblXmitFlowControlPacket.Visible = True
                Else
                    tbXmitFlowPacket.Visible = False
                    lblXmitFlowControlPacket.Visible = False
                End If
            ElseIf Configuration.FoundAVTCANPortIdx = 3 Then
                ClassGARVIDEX.Configuration.ISO15765CAN3.Type = ClassGARVIDEX.ConfigurationStruct.ISO15765CANStruct.Mode15765Types.None
                TestForm.TestInfo.GARVIDEXSaveConfigFileFlg = True
                cbRcvExpectMF.Visible = True
                If cbRcvExpectMF.Checked Then
                    tbXmitFlowPacket.Visible = True
                    lblXmitFlowControlPacket.Visible = True
                Else
                    tbXmitFlowPacket.Visible = False
                    lblXmitFlowControlPacket.Visible = False
                End If
            End If

        End If

        ' Raised after every change, including when FoundAVTCANPortIdx is outside 0 to 3 and no
        ' port setting was written.
        ClassGARVIDEX.Configuration.NetworkStateChangedFlg = True
    End Sub
    ''' <summary>
    ''' Acts only on Ctrl+click. The text is normalised to plain hex, opened in the text editor and
    ''' written back, with its colour showing whether the result has an even digit count. The
    ''' branches differ only in the fourth argument to EditInTextEditor: 4096 for ports 0 and 1,
    ''' 8192 for ports 2 and 3, and 8 for any other index, including -1.
    ''' </summary>
    Private Sub tbSendMessage_Click(sender As Object, e As EventArgs) Handles tbSendMessage.Click
        If My.Computer.Keyboard.CtrlKeyDown Then
            Dim SendMessageBytes() As Byte = Nothing

            Dim XmitStr As String

            If (Configuration.FoundAVTCANPortIdx = 0) OrElse (Configuration.FoundAVTCANPortIdx = 1) Then
                ' ToUpper runs before the replacements, so a lowercase "0x" prefix is also
                ' removed. "0x12 0xab" becomes "12AB".
                XmitStr = tbSendMessage.Text.ToUpper.Replace("0X", "").Replace(" ", "")

                ' Edit a string and return the modified string
                If (XmitStr.Length / 2) = (XmitStr.Length \ 2) Then       'Must be a multiple of 2
                    ' Reached only with an even digit count. A length of 5 compares 2.5 with 2 and
                    ' falls to the error branch, while an empty string passes.
                    Dim Payload() As Byte = Nothing

                    TesterCommonFunctions.ConvertHexStringToBytes(XmitStr, Payload)  'Expand extended form

                    ' The round trip through bytes gives the editor the same layout the box shows
                    ' after a successful edit.
                    XmitStr = TesterCommonFunctions.ConvertBytestoString(Payload, True, 0, -1, -1) 'get the xmit string 

                    'Edit in un-extended form
                    XmitStr = TesterCommonFunctions.TextEditorFunctions.EditInTextEditor(XmitStr, "SendMessage", False, 4096, False, True).Replace("0X", "").Replace(" ", "")

                    ' The edited text is checked again. An odd result is left in the box stripped
                    ' of prefixes and spaces and marked TextError, and it is not converted.
                    If (XmitStr.Length / 2) = (XmitStr.Length \ 2) Then  ' Is it multiple of 2
                        TesterCommonFunctions.ConvertHexStringToBytes(XmitStr, SendMessageBytes) 'Expand extended form
                        ' A valid edit is shown again in the converted layout with the normal
                        ' colour.
                        tbSendMessage.Text = TesterCommonFunctions.ConvertBytestoString(SendMessageBytes, True, 0, -1, -1)
                        tbSendMessage.BackColor = TesterParameters.TextNormal
                    Else
                        tbSendMessage.Text = XmitStr
                        tbSendMessage.BackColor = TesterParameters.TextError
                    End If
                Else
                    ' An odd input is rejected before the editor opens, and the stripped text is
                    ' shown in the error colour.
                    tbSendMessage.Text = XmitStr
                    tbSendMessage.BackColor = TesterParameters.TextError
                End If

            ElseIf (Configuration.FoundAVTCANPortIdx = 2) OrElse (Configuration.FoundAVTCANPortIdx = 3) Then
                ' Same steps as for ports 0 and 1. Only the editor argument, 8192, differs.
                XmitStr = tbSendMessage.Text.ToUpper.Replace("0X", "").Replace(" ", "")

                ' Edit a string and return the modified string
                If (XmitStr.Length / 2) = (XmitStr.Length \ 2) Then       'Must be a multiple of 2
                    Dim Payload() As Byte = Nothing

                    TesterCommonFunctions.ConvertHexStringToBytes(XmitStr, Payload)  'Expand extended form

                    XmitStr = TesterCommonFunctions.ConvertBytestoString(Payload, True, 0, -1, -1) 'get the xmit string 

                    'Edit in un-extended form
                    XmitStr = TesterCommonFunctions.TextEditorFunctions.EditInTextEditor(XmitStr, "SendMessage", False, 8192, False, True).Replace("0X", "").Replace(" ", "")

                    If (XmitStr.Length / 2) = (XmitStr.Length \ 2) Then  ' Is it multiple of 2
                        TesterCommonFunctions.ConvertHexStringToBytes(XmitStr, SendMessageBytes) 'Expand extended form
                        tbSendMessage.Text = TesterCommonFunctions.ConvertBytestoString(SendMessageBytes, True, 0, -1, -1)
                        tbSendMessage.BackColor = TesterParameters.TextNormal
                    Else
                        tbSendMessage.Text = XmitStr
                        tbSendMessage.BackColor = TesterParameters.TextError
                    End If
                Else
                    tbSendMessage.Text = XmitStr
                    tbSendMessage.BackColor = TesterParameters.TextError
                End If

            Else
                ' Reached for any port index other than 0 to 3, and it passes 8 to the editor.
                XmitStr = tbSendMessage.Text.ToUpper.Replace("0X", "").Replace(" ", "")

                ' Edit a string and return the modified string
                If (XmitStr.Length / 2) = (XmitStr.Length \ 2) Then       'Must be a multiple of 2
                    Dim Payload() As Byte = Nothing

                    TesterCommonFunctions.ConvertHexStringToBytes(XmitStr, Payload)  'Expand extended form

                    XmitStr = TesterCommonFunctions.ConvertBytestoString(Payload, True, 0, -1, -1) 'get the xmit string 

                    'Edit in un-extended form
                    XmitStr = TesterCommonFunctions.TextEditorFunctions.EditInTextEditor(XmitStr, "SendMessage", False, 8, False, True).Replace("0X", "").Replace(" ", "")

                    If (XmitStr.Length / 2) = (XmitStr.Length \ 2) Then  ' Is it multiple of 2
                        TesterCommonFunctions.ConvertHexStringToBytes(XmitStr, SendMessageBytes) 'Expand extended form
                        tbSendMessage.Text = TesterCommonFunctions.ConvertBytestoString(SendMessageBytes, True, 0, -1, -1)
                        tbSendMessage.BackColor = TesterParameters.TextNormal
                    Else
                        tbSendMessage.Text = XmitStr
                        tbSendMessage.BackColor = TesterParameters.TextError
                    End If
                Else
                    tbSendMessage.Text = XmitStr
                    tbSendMessage.BackColor = TesterParameters.TextError
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Shows the warning text that matches the current checkbox state. The two texts are displayed
    ''' at different widths.
    ''' </summary>
    Private Sub btnAVTISO15765Warning_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAVTISO15765Warning.Click
        If cbAVTISO15765.Checked Then
            TesterCommonFunctions.TextEditorFunctions.DisplayInRichTextEditor(My.Resources.ISO15765Warning, "ISO15765 Warning!", True, 750, 600, 0, 0)
        Else
            TesterCommonFunctions.TextEditorFunctions.DisplayInRichTextEditor(My.Resources.ISO15765Warning_Uncheck, "ISO15765 Warning!", True, 550, 600, 0, 0)
        End If
    End Sub
#Region " Subroutine To Display Information"

    'Define a delegate to be called from the subroutine DisplayGARVIDEXMsgCOMQueue, 
    'which then displays the COM message queue.
    Private Delegate Sub dDisplayGARVIDEXMsgCOMQueue(ByVal QueCount As Integer, GARVIDEXIdx As Integer, GARVIDEXOffsetOfDUTIdx As Integer)
    ''' <summary>
    ''' Each delegate must match the parameter list of the method it wraps, so that AddressOf binds
    ''' and Invoke can pass the boxed arguments in order.
    ''' </summary>
    Private Delegate Sub dDisplayExtraGARVIDEXMsgCOMQueue(ByVal QueCount As Integer, GARVIDEXIdx As Integer)
    Private Delegate Sub dDisplayReceivedPacket(ByVal RcvMessage As String)
    Private Delegate Sub dFormatDisplayCOMSpreadSpreadSheet()
    Private Delegate Sub dInitDisplayCOMSpreadRowsToZero()
    Private Delegate Sub dResize_Invoke()
    Private Delegate Sub dSetCOMEnDis(ByVal Enflg As Boolean)
    Private Delegate Sub dSetControlBackColor()
    ''' <summary>
    ''' Used by SetcbLogToFolder to re-enter itself on the UI thread. Its two parameters must stay
    ''' in the same order as that method's.
    ''' </summary>
    Private Delegate Sub dSetcbLogToFolder(ByVal Checked As Boolean, BackColor As Color)

#End Region

#Region " Text Format "

    Public Structure rtbFontStruct
        Public Name As String
        Public Size As Single
        Public Style As System.Drawing.FontStyle
        Public Color As System.Drawing.Color
    End Structure

#End Region

#Region " DiagnosticCOMCommands "

    ''' <summary>
    ''' The values run from 0 to 4 in the same order as the text fields of
    ''' DiagnosticCOMCommandStruct.
    ''' </summary>
    Public Enum DiagnosticCOMCommandIndex
        Name = 0
        XmitId
        XmitData
        RcvId
        PortName
    End Enum

    Public Structure DiagnosticCOMCommandStruct
        Public Name As String
        Public XmitId As String
        Public XmitData As String
        Public RcvId As String
        Public PortName As String
        Public Valid As Boolean
    End Structure

#End Region

End Class
