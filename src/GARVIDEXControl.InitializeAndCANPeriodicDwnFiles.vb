' Launches or brings forward two helper executables from buttons, saves one checkbox into a
' setting, and writes a folder of text command files with the .dwn extension under the
' application's startup directory. The two button handlers keep their process objects in shared
' slots on TestForm.TestInfo.SystemDiagnosticsProcess, so repeated clicks reuse one running
' instance instead of starting more. CreateDWNfiles drives the file set: it makes sure the
' AVTdwnFiles folder exists and, only while that folder holds no files, calls one writer per file
' in a fixed order. Each writer creates its own file, writes semicolon-prefixed label lines and
' space-separated hex byte lines, and closes the writer and the stream even if a write failed. The
' button handlers and the file code catch every exception and discard it, so failures show no
' message.
Option Explicit On

Imports System.IO
Imports System.IO.Ports
Imports System.Diagnostics
Imports FarPoint.Win.Spread
Imports System.Net.Sockets

Partial Public Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Makes sure one AutoUpdate.exe instance is running and in front. The tracked Process in the
    ''' shared slot decides the path: start it if none is tracked, activate it if it is still
    ''' running, or, once it has exited, adopt a running instance found by name or start a new one.
    ''' Any exception is discarded and the click does nothing more, for example when the executable
    ''' is missing from the startup folder or AppActivate cannot find a window.
    ''' </summary>
    Private Sub BtnAutoUpdate_Click(sender As Object, e As EventArgs) Handles BtnAutoUpdate.Click

        Try
            ' No process tracked yet, so start one. WorkingDirectory is set to the startup path so
            ' the helper's relative paths resolve next to this application, not in the caller's
            ' current directory.
            If IsNothing(TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess) Then
                TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess = New Process
                TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess.StartInfo = New ProcessStartInfo With {.FileName = "AutoUpdate.exe", .WorkingDirectory = Application.StartupPath}
                TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess.Start()
            Else
                ' The tracked process is still alive, so bring its main window forward by process
                ' ID instead of launching a second copy.
                If Not TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess.HasExited Then
                    AppActivate(TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess.Id)
                Else
                    ' The tracked process has exited, but another AutoUpdate may be running, for
                    ' example one started outside this control. GetProcessesByName matches the
                    ' process name without the .exe extension.
                    Dim Processes = Process.GetProcessesByName("AutoUpdate")
                    If Processes.Length > 0 Then
                        ' If several instances match, the first in the returned array is adopted
                        ' and becomes the tracked process for later clicks.
                        TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess = Processes(0)
                        AppActivate(TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess.Id)
                    Else
                        ' Nothing is running, so replace the exited Process object with a fresh
                        ' one. The same start settings as the first branch are used, so a change
                        ' to one branch must also be made to the other.
                        TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess = New Process
                        TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess.StartInfo = New ProcessStartInfo With {.FileName = "AutoUpdate.exe", .WorkingDirectory = Application.StartupPath}
                        TestForm.TestInfo.SystemDiagnosticsProcess.AutoUpdateProcess.Start()
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same launch-or-activate logic as the AutoUpdate button, applied to OMSIPSetup.exe and its
    ''' own process slot. The two handlers share no state, so each helper can run at the same time
    ''' as the other.
    ''' </summary>
    Private Sub BtnIPSetup_Click(sender As Object, e As EventArgs) Handles BtnIPSetup.Click

        Try
            If IsNothing(TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess) Then
                TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess = New Process
                TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess.StartInfo = New ProcessStartInfo With {.FileName = "OMSIPSetup.exe", .WorkingDirectory = Application.StartupPath}
                TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess.Start()
            Else
                If Not TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess.HasExited Then
                    AppActivate(TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess.Id)
                Else
                    ' The name passed here has no .exe extension, because that is how
                    ' GetProcessesByName matches a process.
                    Dim Processes = Process.GetProcessesByName("OMSIPSetup")
                    If Processes.Length > 0 Then
                        TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess = Processes(0)
                        AppActivate(TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess.Id)
                    Else
                        TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess = New Process
                        TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess.StartInfo = New ProcessStartInfo With {.FileName = "OMSIPSetup.exe", .WorkingDirectory = Application.StartupPath}
                        TestForm.TestInfo.SystemDiagnosticsProcess.IPSetupProcess.Start()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the checkbox state into Info.SendOnConnect on every change, including changes made in
    ''' code.
    ''' </summary>
    Private Sub cbSendInitializeOnConnect_CheckedChanged(sender As Object, e As EventArgs) Handles cbSendInitializeOnConnect.CheckedChanged

        Info.SendOnConnect = cbSendInitializeOnConnect.Checked

        ' The configuration is written only when this machine flag is set. When it is clear, the
        ' new value stays in memory and is not saved by this handler.
        If TestForm.MachInfo.GARVIDEX_SplitterDistanceEnabled Then
            Call WriteConfig()
        End If
    End Sub

    ''' <summary>
    ''' Builds the default set of .dwn files on first use. Because the whole set is written only
    ''' while the folder is empty, a single file left in AVTdwnFiles stops all the others from being
    ''' regenerated. To restore one file, empty the folder. An exception that escapes any call skips
    ''' every call after it, and it is discarded here.
    ''' </summary>
    Sub CreateDWNfiles()

        Try

            ' The folder must exist before GetFiles below, because GetFiles throws on a missing
            ' directory.
            If Directory.Exists(Application.StartupPath & "\AVTdwnFiles") = False Then
                Directory.CreateDirectory(Application.StartupPath & "\AVTdwnFiles")
            End If

            ' This checks only that the folder is empty. It does not check which files are there,
            ' so a folder holding unrelated files is treated as already set up.
            If Directory.GetFiles(Application.StartupPath & "\AVTdwnFiles").Length = 0 Then

                ' The initialize file and the two CAN periodic files are written by the methods
                ' below. Each call creates one file with FileMode.Create, so the order decides
                ' only the order in which the files are written.
                CreateInitializeDWNFile()
                PeriodicSetup_CAN0()
                PeriodicSetup_CAN2_FD()
                PeriodicSetup_DropPackets_LIN0M_LIN1S()
                PeriodicSetup_NoDropPackets_LIN2M_LIN3S()

                ' Later calls write the remaining example and setup files, following the same
                ' pattern of one file per call.
                CAN3ClassicalCANCommunicationsExample()
                CANFDCommunicationsExample()
                CommunicationsExample()
                CRCSetup_CAN0_SAEJ1850()
                CRCSetup_SAEJ1850_LIN0M_LIN1S()

                IDAndMaskExample()
                ISO15765InitializationExample()

                ISO15765InitializationExampleCANFD()
                ISO15765InitializationExampleClassicalCAN()

                LINCommunicationsExample()
                LINType1PeriodicMessageExample()

                RollingCounterSetup_CAN0_Increment_10000()
                RollingCounterSetup_CAN1_Decrement_255()

                CANType1PeriodicMessageExample()
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes InitializeDWNFile.dwn, a reset line followed by per-channel setup blocks. Each label
    ''' line starting with a semicolon is followed by the hex line it describes. There are eight
    ''' blocks of five LIN commands each, differing only in the third byte (05, 07, 0A to 0F), then
    ''' four CAN blocks for values 00 to 03. The lines are written exactly as they appear here and
    ''' nothing checks the bytes, so an edit to a string is written as typed.
    ''' </summary>
    Private Sub CreateInitializeDWNFile()

        Dim MyWriter As TextWriter = Nothing
        Dim MyOutputStream As Stream = Nothing
        Dim DwnString As String

        Try
            ' FileMode.Create truncates an existing file, so a rerun replaces the file instead of
            ' appending to it. If opening fails, both variables stay Nothing and the cleanup after
            ' the Try closes nothing.
            MyOutputStream = New FileStream(Application.StartupPath & "\AVTdwnFiles\InitializeDWNFile.dwn", FileMode.Create, FileAccess.Write)
            MyWriter = New StreamWriter(MyOutputStream)

            ' The reset pair is written first, so it comes before every channel setting in the
            ' file.
            DwnString = ";Reset GARVIDEX Device"
            MyWriter.WriteLine(DwnString)

            DwnString = "F1 A5"
            MyWriter.WriteLine(DwnString)

            ' First LIN block. The following seven blocks repeat these five commands in the same
            ' order and change only the third byte, so to add a channel, copy one block and change
            ' that byte in all five lines.
            DwnString = ";Enable LIN operations 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 69 05 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 50 05 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN ChecksumType"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 5A 05 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set LIN Query for ID byte only"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 66 05 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";SetRcvBufferTimeout"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 02 05 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Enable LIN operations 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 69 07 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 50 07 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN ChecksumType"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 5A 07 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set LIN Query for ID byte only"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 66 07 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";SetRcvBufferTimeout"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 02 07 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Enable LIN operations 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 69 0A 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 50 0A 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN ChecksumType"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 5A 0A 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set LIN Query for ID byte only"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 66 0A 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";SetRcvBufferTimeout"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 02 0A 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Enable LIN operations 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 69 0B 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 50 0B 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN ChecksumType"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 5A 0B 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set LIN Query for ID byte only"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 66 0B 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";SetRcvBufferTimeout"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 02 0B 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Enable LIN operations 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 69 0C 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 50 0C 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN ChecksumType"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 5A 0C 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set LIN Query for ID byte only"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 66 0C 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";SetRcvBufferTimeout"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 02 0C 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Enable LIN operations 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 69 0D 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 50 0D 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN ChecksumType"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 5A 0D 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set LIN Query for ID byte only"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 66 0D 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";SetRcvBufferTimeout"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 02 0D 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Enable LIN operations 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 69 0E 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 50 0E 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN ChecksumType"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 5A 0E 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set LIN Query for ID byte only"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 66 0E 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";SetRcvBufferTimeout"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 02 0E 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Enable LIN operations 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 69 0F 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 50 0F 03"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select LIN ChecksumType"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 5A 0F 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set LIN Query for ID byte only"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 66 0F 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";SetRcvBufferTimeout"
            MyWriter.WriteLine(DwnString)

            DwnString = "53 02 0F 03"
            MyWriter.WriteLine(DwnString)

            ' The CAN blocks for 00 and 01 use the four-byte 73 0A line and include a third buffer
            ' line (74 04 .. 02 02). The blocks for 02 and 03 use a five-byte 74 0A line and have
            ' only the two receive buffer lines. Keep these differences when editing one block
            ' from another.
            DwnString = ";Select CAN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "73 0A 00 02"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set Acceptance IDs for GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 2A 00 00 07 FF"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set Acceptance IDs for GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "77 2A 00 01 1F FF FF FF"
            MyWriter.WriteLine(DwnString)

            DwnString = ";set masks GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 2C 00 00 00 00"
            MyWriter.WriteLine(DwnString)

            DwnString = ";set masks GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "77 2C 00 01 00 00 00 00"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Rcv 11Bit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 00 00 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Rcv 29Bit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 00 01 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Xmit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 00 02 02"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select Normal Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "73 11 00 01"
            MyWriter.WriteLine(DwnString)

            ' Second CAN block, identical to the first except that the third byte is 01 in each
            ' line.
            DwnString = ";Select CAN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "73 0A 01 02"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set Acceptance IDs for GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 2A 01 00 07 FF"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set Acceptance IDs for GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "77 2A 01 01 1F FF FF FF"
            MyWriter.WriteLine(DwnString)

            DwnString = ";set masks GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 2C 01 00 00 00"
            MyWriter.WriteLine(DwnString)

            DwnString = ";set masks GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "77 2C 01 01 00 00 00 00"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Rcv 11Bit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 01 00 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Rcv 29Bit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 01 01 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Xmit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 01 02 02"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select Normal Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "73 11 01 01"
            MyWriter.WriteLine(DwnString)

            ' From here the baud line has the 74 0A form with an extra trailing byte, and this
            ' block has no transmit buffer line before Normal Operation.
            DwnString = ";Select CAN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 0A 02 02 0C"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set Acceptance IDs for GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 2A 02 00 07 FF"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set Acceptance IDs for GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "77 2A 02 01 1F FF FF FF"
            MyWriter.WriteLine(DwnString)

            DwnString = ";set masks GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 2C 02 00 00 00"
            MyWriter.WriteLine(DwnString)

            DwnString = ";set masks GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "77 2C 02 01 00 00 00 00"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Rcv 11Bit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 02 00 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Rcv 29Bit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 02 01 01"
            MyWriter.WriteLine(DwnString)

            ' Each CAN block ends with its 73 11 line after the acceptance, mask and buffer lines,
            ' so that line is always last in its block.
            DwnString = ";Select Normal Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "73 11 02 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select CAN Baud Rate"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 0A 03 02 0C"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set Acceptance IDs for GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 2A 03 00 07 FF"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Set Acceptance IDs for GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "77 2A 03 01 1F FF FF FF"
            MyWriter.WriteLine(DwnString)

            DwnString = ";set masks GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 2C 03 00 00 00"
            MyWriter.WriteLine(DwnString)

            DwnString = ";set masks GARVIDEX 423"
            MyWriter.WriteLine(DwnString)

            DwnString = "77 2C 03 01 00 00 00 00"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Rcv 11Bit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 03 00 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select GARVIDEX423 Buffer Rcv 29Bit Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 04 03 01 01"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Select Normal Operation"
            MyWriter.WriteLine(DwnString)

            DwnString = "73 11 03 01"
            MyWriter.WriteLine(DwnString)

        Catch ex As Exception

        End Try

        ' Cleanup runs after the Try whether or not a write threw, so a failure part way through
        ' leaves a shortened file on disk. The writer is closed first because StreamWriter buffers
        ' text: closing it flushes the buffer into the stream. Closing the stream first would lose
        ' text that was not yet written.
        If Not IsNothing(MyWriter) Then
            MyWriter.Close()
        End If
        ' Closing the stream again after the writer has closed it has no further effect. It
        ' matters only when the StreamWriter constructor failed and the stream is still open.
        If Not IsNothing(MyOutputStream) Then
            MyOutputStream.Close()
        End If

    End Sub

    ''' <summary>
    ''' Writes PeriodicSetup_CAN0.dwn, with two periodic messages on channel 0. It uses the same
    ''' open, write and close pattern as the initialize file.
    ''' </summary>
    Private Sub PeriodicSetup_CAN0()

        Dim MyWriter As TextWriter = Nothing
        Dim MyOutputStream As Stream = Nothing
        Dim DwnString As String

        Try
            ' FileMode.Create overwrites any earlier copy of this file.
            MyOutputStream = New FileStream(Application.StartupPath & "\AVTdwnFiles\PeriodicSetup_CAN0.dwn", FileMode.Create, FileAccess.Write)
            MyWriter = New StreamWriter(MyOutputStream)

            ' The header and blank lines are for a person reading the file. Only the lines without
            ' a semicolon hold command bytes.
            DwnString = ";--------------------"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Setup CAN periodic messages"
            MyWriter.WriteLine(DwnString)

            DwnString = ";--------------------"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Channel 0-----------"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            ' Each message is three lines in the same order: the definition, then the interval
            ' line, then the enable line. The interval and enable lines share the message number
            ' as their fourth byte (01 here, 02 for the next message).
            DwnString = ";Normal CAN Ch0 Msg 1 11bit"
            MyWriter.WriteLine(DwnString)

            DwnString = "7D 18 00 01 00 CA 01 01 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch0 Msg1 Periodic Interval 50 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 00 01 00 32"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch0 Enable Msg1"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 00 01 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            ' The second message's definition line is two bytes longer than the first's, matching
            ' its 29-bit label. Its interval and enable lines have the same layout as message 1's,
            ' with 02 as the message number.
            DwnString = ";Normal CAN Ch0 Msg 2 29bit"
            MyWriter.WriteLine(DwnString)

            DwnString = "7F 18 80 02 01 00 00 CA 01 02 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch0 Msg2 Periodic Interval 10 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 00 02 00 0A"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch0 Enable Msg2"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 00 02 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

        Catch ex As Exception

        End Try

        ' Writer before stream, for the same flush reason as in the initialize method. Cleanup is
        ' outside the Try, so it also runs after a failed write.
        If Not IsNothing(MyWriter) Then
            MyWriter.Close()
        End If
        If Not IsNothing(MyOutputStream) Then
            MyOutputStream.Close()
        End If

    End Sub

    ''' <summary>
    ''' Writes PeriodicSetup_CAN2_FD.dwn, with ten periodic messages on channel 2. Each uses the
    ''' same definition, interval and enable order as the CAN0 file. By their labels, the intervals
    ''' rise in 5 ms steps from 10 ms for message 1 to 55 ms for message 10. The message number 01
    ''' to 0A is the fourth byte of each interval and enable line, and the interval and enable lines
    ''' all begin with channel byte 02.
    ''' </summary>
    Private Sub PeriodicSetup_CAN2_FD()

        Dim MyWriter As TextWriter = Nothing
        Dim MyOutputStream As Stream = Nothing
        Dim DwnString As String

        Try
            ' FileMode.Create truncates any existing copy, so the file always holds only the
            ' messages written below.
            MyOutputStream = New FileStream(Application.StartupPath & "\AVTdwnFiles\PeriodicSetup_CAN2_FD.dwn", FileMode.Create, FileAccess.Write)
            MyWriter = New StreamWriter(MyOutputStream)

            DwnString = ";--------------------"
            MyWriter.WriteLine(DwnString)

            DwnString = ";Setup CAN periodic messages"
            MyWriter.WriteLine(DwnString)

            DwnString = ";--------------------"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Channel 2-----------"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            ' Eight-byte FD message. Its definition line has the same length and layout as the
            ' CAN0 11-bit line, and the values differ only in the third byte and a few later
            ' bytes.
            DwnString = ";FD Highspeed Ch2 Msg 1 11bit 8 data bytes"
            MyWriter.WriteLine(DwnString)

            DwnString = "7D 18 32 01 00 C1 01 01 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg1 Periodic Interval 10 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 01 00 0A"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg1"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 01 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            DwnString = ";FD Highspeed Ch2 Msg 2 11bit 64 data bytes"
            MyWriter.WriteLine(DwnString)

            ' The 64-byte messages (2 and 7) use a different, much longer definition line that
            ' starts with 12 00 45 and not with 7D or 7F. Their interval and enable lines still
            ' follow the usual three-line pattern.
            DwnString = "12 00 45 22 30 02 01 C1 01 02 22 33 44 55 66 77 88 99 AA BB CC DD EE FF 02 11 22 33 44 55 66 77 88 99 AA BB CC DD EE FF 03 11 22 33 44 55 66 77 88 99 AA BB CC DD EE FF 04 11 22 33 44 55 66 77 88 99 AA BB CC DD EE FF"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg2 Periodic Interval 15 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 02 00 0F"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg2"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 02 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            ' For 29-bit messages the definition line starts with 7F and is two bytes longer than
            ' an 11-bit 7D line. The third byte changes with the FD and normal labels (B2, A2,
            ' 82).
            DwnString = ";FD Highspeed Ch2 Msg 3 29bit 8 data bytes"
            MyWriter.WriteLine(DwnString)

            DwnString = "7F 18 B2 03 01 00 00 C1 01 03 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg3 Periodic Interval 20 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 03 00 14"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg3"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 03 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            DwnString = ";FD Normalspeed Ch2 Msg 4 29bit 8 data bytes"
            MyWriter.WriteLine(DwnString)

            DwnString = "7F 18 A2 04 01 00 00 C1 01 04 33 44 55 66 77 88"
            ' A Normalspeed FD message differs from the Highspeed 29-bit lines only in its third
            ' byte, A2 here against B2 for message 3.
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg4 Periodic Interval 25 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 04 00 19"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg4"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 04 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            DwnString = ";Normal CAN Ch2 Msg 5 29bit"
            MyWriter.WriteLine(DwnString)

            DwnString = "7F 18 82 05 01 01 00 C1 01 05 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg5 Periodic Interval 30 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 05 00 1E"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg5"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 05 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            DwnString = ";FD Highspeed Ch2 Msg 6 11bit 8 data bytes"
            MyWriter.WriteLine(DwnString)

            ' From message 6 the pattern of message types starts over (11-bit 8-byte, 11-bit
            ' 64-byte, 29-bit Highspeed, 29-bit Normalspeed, normal CAN), with new message numbers
            ' and longer intervals.
            DwnString = "7D 18 32 06 00 C1 01 06 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg6 Periodic Interval 35 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 06 00 23"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg6"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 06 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            ' The long line for message 7 is the same as message 2's except for the message number
            ' byte, 07 here against 02.
            DwnString = ";FD Highspeed Ch2 Msg 7 11bit 64 data bytes"
            MyWriter.WriteLine(DwnString)

            DwnString = "12 00 45 22 30 07 01 C1 01 07 22 33 44 55 66 77 88 99 AA BB CC DD EE FF 02 11 22 33 44 55 66 77 88 99 AA BB CC DD EE FF 03 11 22 33 44 55 66 77 88 99 AA BB CC DD EE FF 04 11 22 33 44 55 66 77 88 99 AA BB CC DD EE FF"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg7 Periodic Interval 40 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 07 00 28"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg7"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 07 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            DwnString = ";FD Highspeed Ch2 Msg 8 29bit 8 data bytes"
            MyWriter.WriteLine(DwnString)

            DwnString = "7F 18 B2 08 01 00 00 C1 01 08 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg8 Periodic Interval 45 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 08 00 2D"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg8"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 08 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            DwnString = ";FD Normalspeed Ch2 Msg 9 29bit 8 data bytes"
            MyWriter.WriteLine(DwnString)

            DwnString = "7F 18 A2 09 01 00 00 C1 01 09 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg9 Periodic Interval 50 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 09 00 32"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg9"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 09 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            MyWriter.WriteLine("")

            ' Last message. To add an eleventh, copy this three-line group and use 0B as the
            ' message number in the definition, interval and enable lines.
            DwnString = ";Normal CAN Ch2 Msg 10 29bit"
            MyWriter.WriteLine(DwnString)

            DwnString = "7F 18 82 0A 01 01 00 C1 01 0A 33 44 55 66 77 88"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Msg10 Periodic Interval 55 ms"
            MyWriter.WriteLine(DwnString)

            DwnString = "75 1B 02 0A 00 37"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

            DwnString = ";Ch2 Enable Msg10"
            MyWriter.WriteLine(DwnString)

            DwnString = "74 1A 02 0A 01"
            MyWriter.WriteLine(DwnString)

            MyWriter.WriteLine("")

        Catch ex As Exception

        End Try

        ' The same cleanup order as the other writers: flush through the writer, then release the
        ' stream. This runs even after an exception in the Try, so a partial file can remain.
        If Not IsNothing(MyWriter) Then
            MyWriter.Close()
        End If
        If Not IsNothing(MyOutputStream) Then
            MyOutputStream.Close()
        End If

    End Sub


End Class
