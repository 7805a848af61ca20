' Declares the shared types of the GARVIDEX control: a command record with a partial-update
' setter, index and size enums for the settings and port rows, a diagnostic command record, and an
' InfoStruct of runtime settings whose nested Defaults holds file names and limits. Four writer
' routines each build one example command script (.dwn) in the AVTDWNFileFolder under the
' application startup path, then close the writer and stream. Each script is written as semicolon
' comment lines, blank lines and hex command lines, and any exception while writing is swallowed.
' The remaining handlers save the command-logging flag and the inter-command time, open or focus
' the command log folder, filter keys in the hex send box, and pass that box's text through an
' external editor on Ctrl+click.
Imports System.IO
Imports SoldaBex.TesterCommonFunctions
Partial Public Class GARVIDEXControl
    Inherits UserControl

    ''' <summary>
    ''' One script command: Description is the text shown for it, XmitData is the text to send, and
    ''' Valid marks whether the entry may be used.
    ''' </summary>
    Public Structure DWNFileCommandStruct
        Dim Description As String
        Dim XmitData As String
        Dim Valid As Boolean
        ''' <summary>
        ''' The sentinel "DoNotChangeText" lets a caller replace one string and keep the other; for
        ''' example, SetItem("DoNotChangeText", "F1 A5", True) keeps Description, sets XmitData to
        ''' "F1 A5" and Valid to True. Valid has no sentinel, so it is always overwritten and falls
        ''' back to False when omitted. SetItem() with no arguments clears both strings to "" and
        ''' sets Valid to False.
        ''' </summary>
        Public Sub SetItem(Optional ByVal tDescription As String = "",
                           Optional ByVal tXmitData As String = "",
                           Optional ByVal tValid As Boolean = False)
            If tDescription <> "DoNotChangeText" Then Description = tDescription
            If tXmitData <> "DoNotChangeText" Then XmitData = tXmitData
            Valid = tValid
        End Sub
    End Structure
    ''' <summary>
    ''' Zero-based row positions 0 to 3 in the settings grid; GARVIDEXSettingsRowSizes below pairs
    ''' with these by member name, not by value.
    ''' </summary>
    Public Enum GARVIDEXSettingsRowIndexs As Integer
        NetworkState = 0
        Ports = 1
        PortConfig = 2
        Relay = 3
    End Enum
    ''' <summary>
    ''' Each size belongs with the row index of the same name in GARVIDEXSettingsRowIndexs.
    ''' </summary>
    Public Enum GARVIDEXSettingsRowSizes As Integer
        NetworkState = 200
        Ports = 376
        PortConfig = 100
        Relay = 48
    End Enum
    ''' <summary>
    ''' Zero-based row positions for the per-port grid; PortsRowSizes uses the same four member
    ''' names.
    ''' </summary>
    Public Enum PortsRowIndexs As Integer
        PortName = 0
        PortState = 1
        CANLINBaud = 2
        Warning = 3
    End Enum
    Public Enum PortsRowSizes As Integer
        PortName = 48
        PortState = 48
        CANLINBaud = 130
        Warning = 1
    End Enum
    ''' <summary>
    ''' Name, XmitData and GARVIDEXType are the fields that DiagnosticGARVIDEXCommandIndex gives
    ''' positions to; Valid has no index there.
    ''' </summary>
    Public Structure DiagnosticGARVIDEXCommandStruct
        Dim Name As String
        Dim XmitData As String
        Dim GARVIDEXType As String
        Dim Valid As Boolean
    End Structure
    ''' <summary>
    ''' The values 0, 1 and 2 follow the field order of DiagnosticGARVIDEXCommandStruct, so
    ''' reordering either type breaks the pairing.
    ''' </summary>
    Public Enum DiagnosticGARVIDEXCommandIndex As Integer
        Name = 0
        XmitData = 1
        GARVIDEXType = 2
    End Enum
    ''' <summary>
    ''' Runtime settings of the control; each field with a counterpart in Defaults takes that
    ''' constant as its starting value wherever the defaults are applied.
    ''' </summary>
    Public Structure InfoStruct
        Dim DiagnosticCOMCommands_UpdatedFlg As Boolean
        Dim UpdateCOMThreadKill As Boolean
        Dim UpdateCOMMaxRows As Integer
        Dim UpdateCOMThreadSleepTime As Double
        Dim sc1GARVIDEX_SplitterDistance As Integer
        Dim AVTDWNFileFolder As String
        Dim AVTCMDLogFileFolder As String
        Dim AVTCMDLogFileName As String
        Dim GARVIDEXLogFileFolder As String
        Dim ControlBackColorName As String
        Dim SendOnConnect As Boolean
        ''' <summary>
        ''' Nested structure used only as a container of Const values; its file and folder names are
        ''' relative and are joined to Application.StartupPath with "\" by the script writers in
        ''' this class.
        ''' </summary>
        Structure Defaults
            Const DiagnosticAVTCMDMsgsFilename As String = "DiagnosticAVTCMDMsgs.csv"
            Const DiagnosticAVTCMDMsgsErrorListFileName As String = "DiagnosticAVTCMDMsgsErrors_<Guid>.~sv"
            Const ConfigFileName As String = "GARVIDEXControlConfig.ini"
            Const AVTDWNFileFolder As String = "AVTdwnFiles"
            Const AVTCMDLogFileFolder As String = "AVTCMDLogFiles"
            Const InitializeDWNFile As String = "InitializeDWNFile.dwn"
            Const PeriodicSetup_CAN0 As String = "PeriodicSetup_CAN0.dwn"
            Const PeriodicSetup_CAN2_FD As String = "PeriodicSetup_CAN2_FD.dwn"
            Const PeriodicSetup_DropPackets_LIN0M_LIN1S As String = "PeriodicSetup_DropPackets_LIN0M_LIN1S.dwn"
            Const PeriodicSetup_NoDropPackets_LIN2M_LIN3S As String = "PeriodicSetup_NoDropPackets_LIN2M_LIN3S.dwn"
            Const CAN3ClassicalCANCommunicationsExample As String = "CAN3ClassicalCANCommunicationsExample.dwn"
            Const CANFDCommunicationsExample As String = "CANFDCommunicationsExample.dwn"
            Const CommunicationsExample As String = "CommunicationsExample.dwn"
            Const CRCSetup_CAN0_SAEJ1850 As String = "CRCSetup_CAN0_SAEJ1850.dwn"
            Const CRCSetup_SAEJ1850_LIN0M_LIN1S As String = "CRCSetup_SAEJ1850_LIN0M_LIN1S.dwn"
            Const IDAndMaskExample As String = "IDAndMaskExample.dwn"
            Const ISO15765InitializationExample As String = "ISO15765InitializationExample.dwn"
            Const ISO15765InitializationExampleCANFD As String = "ISO15765InitializationExampleCANFD.dwn"
            Const ISO15765InitializationExampleClassicalCAN As String = "ISO15765InitializationExampleClassicalCAN.dwn"
            Const LINCommunicationsExample As String = "LINCommunicationsExample.dwn"
            Const LINType1PeriodicMessageExample As String = "LINType1PeriodicMessageExample.dwn"
            Const RollingCounterSetup_CAN0_Increment_10000 As String = "RollingCounterSetup_CAN0_Increment_10000.dwn"
            Const RollingCounterSetup_CAN1_Decrement_255 As String = "RollingCounterSetup_CAN1_Decrement_255.dwn"
            Const CANType1PeriodicMessageExample As String = "CANType1PeriodicMessageExample.dwn"
            Const UpdateCOMThreadSleepTime As Double = 0.1
            Const UpdateCOMMaxRows As Integer = 200
            Const COMDisplayMaxLines As Integer = 29999
            Const DisplayMsgCOMQueueMaxCount As Integer = 10000
            Const sc1GARVIDEX_SplitterDistance As Integer = 340
            Const ControlBackColorName As String = "Wheat"
            Const SendOnConnect As Boolean = True
        End Structure
    End Structure

    ''' <summary>
    ''' Writes the LIN example script: it resets the unit, sets up LIN0 and LIN1, defines one
    ''' periodic message on LIN1, sets its interval and then enables it, so the message starts only
    ''' after it is fully defined.
    ''' </summary>
    Private Sub LINType1PeriodicMessageExample()
        Dim outFile As TextWriter = Nothing
        Dim stream As Stream = Nothing
        Try
            ' FileMode.Create truncates any existing file of this name. If the AVTDWNFileFolder
            ' directory does not exist, the constructor throws, the empty Catch absorbs it, and no
            ' script is written.
            stream = New FileStream(Application.StartupPath & "\" & InfoStruct.Defaults.AVTDWNFileFolder & "\" & InfoStruct.Defaults.LINType1PeriodicMessageExample,
                                    IO.FileMode.Create, IO.FileAccess.Write)
            ' Built on the stream, so closing this writer also closes the stream and flushes
            ' buffered lines into it.
            outFile = New StreamWriter(stream)
            ' The colon puts two statements on one line: ln is set and written at once. Lines
            ' starting with ";" are comments in the script, while bare hex lines are commands.
            Dim ln As String = ";GARVIDEX-425 User's Manual Example" : outFile.WriteLine(ln)
            ln = ";LINType1PeriodicMessageExample" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";Notes:" : outFile.WriteLine(ln)
            ln = ";Enable LIN1 operations" : outFile.WriteLine(ln)
            ln = ";Set up a Master mode periodic message on LIN1" : outFile.WriteLine(ln)
            ln = ";Set up LIN0 to receive" : outFile.WriteLine(ln)
            ln = ";Time stamps are disabled." : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";Reset GARVIDEX" : outFile.WriteLine(ln)
            ' Every script written in this file sends this reset line before any other command, so
            ' each example starts from the state the reset leaves.
            ln = "F1 A5" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";LIN0" : outFile.WriteLine(ln)
            ln = ";enable LIN operations" : outFile.WriteLine(ln)
            ln = "53 69 07 01" : outFile.WriteLine(ln)
            ln = ";Select LIN Baud Rate 19200" : outFile.WriteLine(ln)
            ln = "53 50 07 03" : outFile.WriteLine(ln)
            ln = ";Select LIN ChecksumType" : outFile.WriteLine(ln)
            ln = "53 5A 07 01" : outFile.WriteLine(ln)
            ln = ";Set LIN Query for ID byte only" : outFile.WriteLine(ln)
            ln = "53 66 07 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";LIN1" : outFile.WriteLine(ln)
            ln = "; Enable LIN1 operations." : outFile.WriteLine(ln)
            ln = "53 69 05 01" : outFile.WriteLine(ln)
            ln = ";Select LIN Baud Rate 19200" : outFile.WriteLine(ln)
            ln = "53 50 05 03" : outFile.WriteLine(ln)
            ln = ";Select LIN ChecksumType" : outFile.WriteLine(ln)
            ln = "53 5A 05 01" : outFile.WriteLine(ln)
            ln = ";Set LIN Query for ID byte only" : outFile.WriteLine(ln)
            ln = "53 66 05 01" : outFile.WriteLine(ln)
            ln = "; Define LIN1 periodic message $02." : outFile.WriteLine(ln)
            ln = "; the message is:  Master,  ID = 25,  data =  68 6A F1 3F" : outFile.WriteLine(ln)
            ' Command lines are written exactly as typed here; when a byte changes, its preceding
            ' ";" line should be changed to match, since that text is the only description written
            ' into the file.
            ln = "79 18 05 02 01 25 68 6A F1 3F" : outFile.WriteLine(ln)
            ln = "; Set LIN1 periodic message $02 for an interval count of 500 = 500 msec." : outFile.WriteLine(ln)
            ln = "75 1B 05 02 01 F4" : outFile.WriteLine(ln)
            ln = "; Enable LIN1 periodic message $02" : outFile.WriteLine(ln)
            ln = "74 1A 05 02 01" : outFile.WriteLine(ln)
            ln = "; LIN1 Periodic message $02 will begin transmitting." : outFile.WriteLine(ln)
            outFile.WriteLine("")
        Catch ex As Exception
        End Try
        ' Closing the writer first flushes its buffer and closes the stream under it; the stream
        ' Close after it then has nothing left to do. If writing failed part way, the lines
        ' already buffered are still flushed, leaving a shorter file.
        If IsNothing(outFile) = False Then outFile.Close()
        If IsNothing(stream) = False Then stream.Close()
    End Sub
    ''' <summary>
    ''' Writes a script that, by its own notes, sets up a receiving channel first, then a periodic
    ''' message on CAN0, then a rolling counter over that message. The counter section refers to
    ''' channel 0 message 0, so it must come after that message is defined.
    ''' </summary>
    Private Sub RollingCounterSetup_CAN0_Increment_10000()
        Dim outFile As TextWriter = Nothing
        Dim stream As Stream = Nothing
        Try
            stream = New FileStream(Application.StartupPath & "\" & InfoStruct.Defaults.AVTDWNFileFolder & "\" & InfoStruct.Defaults.RollingCounterSetup_CAN0_Increment_10000,
                                    IO.FileMode.Create, IO.FileAccess.Write)
            outFile = New StreamWriter(stream)
            Dim ln As String = ";GARVIDEX-425 User's Manual Example" : outFile.WriteLine(ln)
            ln = ";RollingCounterSetup_CAN0_Increment_10000" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";Notes:" : outFile.WriteLine(ln)
            ln = ";Startbyte: 4, Startbit: 0, Length: 16, Initial: 0, Increment: 1, Maximum: 10000" : outFile.WriteLine(ln)
            ln = ";Channel 0, Message 0" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";Reset GARVIDEX" : outFile.WriteLine(ln)
            ln = "F1 A5" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ' The receive side is configured and enabled before the transmitting channel, so it is
            ' ready when the periodic message begins.
            ln = ";Set CAN1 baud rate to 500 kbps" : outFile.WriteLine(ln)
            ln = "73 0A 01 02" : outFile.WriteLine(ln)
            ln = ";set CAN1 ID0 = 07 FF" : outFile.WriteLine(ln)
            ln = "75 2A 01 00 07 FF" : outFile.WriteLine(ln)
            ln = ";set CAN1 mask0 low order 4-bits are don’t care." : outFile.WriteLine(ln)
            ln = "75 2C 01 00 00 00" : outFile.WriteLine(ln)
            ln = ";enable CAN1 object #0 for receive" : outFile.WriteLine(ln)
            ln = "74 04 01 00 01" : outFile.WriteLine(ln)
            ln = ";enable CAN1 for normal operations" : outFile.WriteLine(ln)
            ln = "73 11 01 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ln = ";Set CAN0 baud rate to 500 kbps" : outFile.WriteLine(ln)
            ln = "73 0A 00 02" : outFile.WriteLine(ln)
            ln = ";Enable CAN0 for normal operations" : outFile.WriteLine(ln)
            ln = "73 11 00 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ln = ";Create Periodic Message on Channel 0, PM 0" : outFile.WriteLine(ln)
            ln = ";Normal CAN Ch0 Msg 0 11bit" : outFile.WriteLine(ln)
            ln = "7D 18 00 00 00 CA 01 01 33 44 55 66 77 88" : outFile.WriteLine(ln)
            ln = ";Ch0 Msg0 Periodic Interval 50 ms" : outFile.WriteLine(ln)
            ln = "75 1B 00 00 00 32" : outFile.WriteLine(ln)
            ln = ";Ch0 Enable Msg0" : outFile.WriteLine(ln)
            ln = "74 1A 00 00 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ' Field parameters, start value, increment and maximum are each written as a separate
            ' command, with the enable command last, so the counter is switched on only after all
            ' of its values are set.
            ln = ";Set up Rolling Counter on channel 0, PM 0" : outFile.WriteLine(ln)
            ln = ";Field Parameters:" : outFile.WriteLine(ln)
            ln = "77 40 00 00 00 10 04 00" : outFile.WriteLine(ln)
            ln = ";Value:" : outFile.WriteLine(ln)
            ln = "78 40 01 00 00 00 00 00 00" : outFile.WriteLine(ln)
            ln = ";Increment:" : outFile.WriteLine(ln)
            ln = "78 40 02 00 00 00 00 00 01" : outFile.WriteLine(ln)
            ln = ";Maximum:" : outFile.WriteLine(ln)
            ln = "78 40 03 00 00 00 00 27 10" : outFile.WriteLine(ln)
            ln = ";Enable:" : outFile.WriteLine(ln)
            ln = "75 40 04 00 00 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")
        Catch ex As Exception
        End Try
        If IsNothing(outFile) = False Then outFile.Close()
        If IsNothing(stream) = False Then stream.Close()
    End Sub

    ''' <summary>
    ''' Same layout as RollingCounterSetup_CAN0_Increment_10000 with the channel roles swapped: the
    ''' script's notes say it counts down from 255 on channel 1, and its receive side is channel 0.
    ''' </summary>
    Private Sub RollingCounterSetup_CAN1_Decrement_255()
        Dim outFile As TextWriter = Nothing
        Dim stream As Stream = Nothing
        Try
            stream = New FileStream(Application.StartupPath & "\" & InfoStruct.Defaults.AVTDWNFileFolder & "\" & InfoStruct.Defaults.RollingCounterSetup_CAN1_Decrement_255,
                                    IO.FileMode.Create, IO.FileAccess.Write)
            outFile = New StreamWriter(stream)
            Dim ln As String = ";GARVIDEX-425 User's Manual Example" : outFile.WriteLine(ln)
            ln = ";RollingCounterSEtup_CAN1_Decrement_255" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";Notes:" : outFile.WriteLine(ln)
            ln = ";Startbyte: 4, Startbit: 0, Length: 16, Initial: 255, Increment: -1, Maximum: 255" : outFile.WriteLine(ln)
            ln = ";Channel 1, Message 0" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";Reset GARVIDEX" : outFile.WriteLine(ln)
            ln = "F1 A5" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ln = ";Set CAN0 baud rate to 500 kbps" : outFile.WriteLine(ln)
            ln = "73 0A 00 02" : outFile.WriteLine(ln)
            ln = ";set CAN0 ID0 = 07 FF" : outFile.WriteLine(ln)
            ln = "75 2A 00 00 07 FF" : outFile.WriteLine(ln)
            ln = ";set CAN0 mask0 low order 4-bits are don’t care." : outFile.WriteLine(ln)
            ln = "75 2C 00 00 00 00" : outFile.WriteLine(ln)
            ln = ";enable CAN0 object #0 for receive" : outFile.WriteLine(ln)
            ln = "74 04 00 00 01" : outFile.WriteLine(ln)
            ln = ";enable CAN0 for normal operations" : outFile.WriteLine(ln)
            ln = "73 11 00 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ln = ";Set CAN1 baud rate to 500 kbps" : outFile.WriteLine(ln)
            ln = "73 0A 01 02" : outFile.WriteLine(ln)
            ln = ";Enable CAN1 for normal operations" : outFile.WriteLine(ln)
            ln = "73 11 01 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ln = ";First Create Periodic Message on Channel 1, PM 0" : outFile.WriteLine(ln)
            ln = ";Normal CAN Ch1 Msg 0 11bit" : outFile.WriteLine(ln)
            ln = "7D 18 01 00 00 CA 01 01 33 44 55 66 77 88" : outFile.WriteLine(ln)
            ln = ";Ch0 Msg0 Periodic Interval 50 ms" : outFile.WriteLine(ln)
            ln = "75 1B 01 00 00 32" : outFile.WriteLine(ln)
            ln = ";Ch0 Enable Msg0" : outFile.WriteLine(ln)
            ln = "74 1A 01 00 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ln = ";Set up Rolling Counter on channel 0, PM 0" : outFile.WriteLine(ln)
            ln = ";Field Parameters:" : outFile.WriteLine(ln)
            ' The channel byte in these counter commands differs from the CAN0 script, so these
            ' lines bind the counter to the message defined on the other channel.
            ln = "77 40 00 01 00 10 04 00" : outFile.WriteLine(ln)
            ln = ";Value:" : outFile.WriteLine(ln)
            ln = "78 40 01 01 00 00 00 00 FF" : outFile.WriteLine(ln)
            ln = ";Increment:" : outFile.WriteLine(ln)
            ln = "78 40 02 01 00 FF FF FF FF" : outFile.WriteLine(ln)
            ln = ";Maximum:" : outFile.WriteLine(ln)
            ln = "78 40 03 01 00 00 00 00 FF" : outFile.WriteLine(ln)
            ln = ";Enable:" : outFile.WriteLine(ln)
            ln = "75 40 04 01 00 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")

        Catch ex As Exception
        End Try
        If IsNothing(outFile) = False Then outFile.Close()
        If IsNothing(stream) = False Then stream.Close()
    End Sub
    ''' <summary>
    ''' Writes a script that, per its notes, sets up a receiving channel, then defines two periodic
    ''' messages on CAN2 with their own intervals. Each message gets its own define, interval and
    ''' enable commands in that order.
    ''' </summary>
    Private Sub CANType1PeriodicMessageExample()
        Dim outFile As TextWriter = Nothing
        Dim stream As Stream = Nothing
        Try
            stream = New FileStream(Application.StartupPath & "\" & InfoStruct.Defaults.AVTDWNFileFolder & "\" & InfoStruct.Defaults.CANType1PeriodicMessageExample,
                                    IO.FileMode.Create, IO.FileAccess.Write)
            outFile = New StreamWriter(stream)
            Dim ln As String = ";GARVIDEX-425 User's Manual Example" : outFile.WriteLine(ln)
            ln = ";Type1 Periodic Message Example" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";Notes:" : outFile.WriteLine(ln)
            ln = ";We want to send two messages on CAN2 at 500 Kbaud and Classical CAN format." : outFile.WriteLine(ln)
            ln = ";One message every 500 msec.  The other message every 750 msec." : outFile.WriteLine(ln)
            ln = ";Using CAN2 Type1 operations, here is a sequence of commands to do this." : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";Reset GARVIDEX" : outFile.WriteLine(ln)
            ln = "F1 A5" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";set CAN3 to 500 Kbaud and 2 Mbaud" : outFile.WriteLine(ln)
            ln = "74 0A 03 02 0C" : outFile.WriteLine(ln)
            ln = ";set CAN3 IDA = 07 FF" : outFile.WriteLine(ln)
            ln = "75 2A 03 0A 07 FF" : outFile.WriteLine(ln)
            ln = ";set CAN3 maskA all bits are don’t care." : outFile.WriteLine(ln)
            ln = "75 2C 03 0A 00 00" : outFile.WriteLine(ln)
            ln = ";enable object $A for receive" : outFile.WriteLine(ln)
            ln = "74 04 03 0A 01" : outFile.WriteLine(ln)
            ln = ";enable CAN3 for normal operations" : outFile.WriteLine(ln)
            ln = "73 11 03 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = ";set CAN2 to 500 Kbaud and 2 Mbaud" : outFile.WriteLine(ln)
            ln = "74 0A 02 02 0C" : outFile.WriteLine(ln)
            ln = "; Enable CAN2 for normal operations" : outFile.WriteLine(ln)
            ln = "73 11 02 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")

            ln = "; Define periodic message $01, ID = 246, data = 03 A3 B4 C5" : outFile.WriteLine(ln)
            ' Message $01 and message $06 below start with different command bytes; each line is
            ' written verbatim, so changing the data length means changing the command line
            ' itself.
            ln = "79 18 02 01 02 46 03 A3 B4 C5" : outFile.WriteLine(ln)
            ln = "; Set periodic message $01 for an interval count of 500 = 500 msec." : outFile.WriteLine(ln)
            ln = "75 1B 02 01 01 F4" : outFile.WriteLine(ln)
            ln = "; Enable periodic message $01" : outFile.WriteLine(ln)
            ln = "74 1A 02 01 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")
            ln = "; Define periodic message $06, ID = 498, data = 04 1A 2B 3C 4D" : outFile.WriteLine(ln)
            ln = "7A 18 02 06 04 98 04 1A 2B 3C 4D" : outFile.WriteLine(ln)
            ln = "; Set periodic message $06 for an interval count of 750 = 750 msec." : outFile.WriteLine(ln)
            ln = "75 1B 02 06 02 EE" : outFile.WriteLine(ln)
            ln = "; Enable periodic message $06" : outFile.WriteLine(ln)
            ln = "74 1A 02 06 01" : outFile.WriteLine(ln)
            outFile.WriteLine("")
        Catch ex As Exception
        End Try
        If IsNothing(outFile) = False Then outFile.Close()
        If IsNothing(stream) = False Then stream.Close()
    End Sub
    ''' <summary>
    ''' Each toggle updates the logging flag on the shared ClassGARVIDEX.Configuration and writes
    ''' the whole configuration out at once.
    ''' </summary>
    Private Sub cbLogGARVIDEXCommandMessages_CheckedChanged(sender As Object, e As EventArgs) Handles cbLogGARVIDEXCommandMessages.CheckedChanged
        ClassGARVIDEX.Configuration.Write_AVTCMDMessages = cbLogGARVIDEXCommandMessages.Checked
        _GARVIDEXClass.WriteGARVIDEXConfig()
    End Sub
    ''' <summary>
    ''' Opens the command log folder in Explorer, or brings an already open window with that exact
    ''' title forward.
    ''' </summary>
    Private Sub btnOpenFolder_Click(sender As Object, e As EventArgs) Handles btnOpenFolder.Click
        ' The outer Try absorbs failures from Process.Start, AppActivate and SendKeys, so a click
        ' that cannot open or activate the folder does nothing.
        Try
            ' hWnd starts as IntPtr.Zero, so if FindWindow throws, it still equals hWndNull and
            ' the Explorer branch runs.
            Dim hWnd As IntPtr
            Dim hWndNull As New IntPtr(0)
            Dim WindowTitle As String = Application.StartupPath & "\" & Info.AVTCMDLogFileFolder
            ' Passing Nothing as the class name matches a window of any class whose title equals
            ' the full folder path. A folder window is found only when its title shows that exact
            ' path.
            ' Where user32 is missing (Mono on Linux) the call throws; no window counts as found.
            Try
                hWnd = FindWindow(Nothing, WindowTitle)
            Catch ex As Exception
            End Try
            'If the window is already open, switch to it.
            If hWnd.Equals(hWndNull) Then
                ' The path is wrapped in double quotes so a startup path containing spaces reaches
                ' explorer.exe as a single argument.
                System.Diagnostics.Process.Start("explorer.exe", """" & Application.StartupPath & "\" & Info.AVTCMDLogFileFolder & """")
            Else
                ' AppActivate finds the window by the same title used in the search, then SendKeys
                ' sends "~", which stands for Enter, to the window now in the foreground.
                AppActivate(WindowTitle)
                SendKeys.SendWait("~")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Limits the send box to hex text. Return, Shift+Delete, Ctrl+C and the navigation and edit
    ''' keys skip filtering and reset the back color. Any other key is let through only if it is 0–9
    ''' on either row, A–F, Ctrl+V, Shift+Insert or Space.
    ''' </summary>
    Private Sub tbSendMessage_KeyDown(sender As Object, e As KeyEventArgs) Handles tbSendMessage.KeyDown
        If e.KeyCode <> Keys.Return AndAlso
            Not (e.KeyCode = Keys.Delete AndAlso e.Shift) AndAlso
            Not (e.KeyCode = Keys.C AndAlso e.Control) AndAlso
            Not (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down OrElse
                e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right OrElse
                e.KeyCode = Keys.Home OrElse e.KeyCode = Keys.End OrElse
                e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.Delete) Then
            ' Letters are matched by KeyCode alone, so Shift+A passes like A, and G to Z are
            ' suppressed. Space makes this condition false on its own, so it reaches the
            ' double-space check below.
            If Not (e.KeyCode = Keys.NumPad0 OrElse e.KeyCode = Keys.NumPad1 OrElse e.KeyCode = Keys.NumPad2 OrElse
                    e.KeyCode = Keys.NumPad3 OrElse e.KeyCode = Keys.NumPad4 OrElse e.KeyCode = Keys.NumPad5 OrElse
                    e.KeyCode = Keys.NumPad6 OrElse e.KeyCode = Keys.NumPad7 OrElse e.KeyCode = Keys.NumPad8 OrElse
                    e.KeyCode = Keys.NumPad9 OrElse e.KeyCode = Keys.D0 OrElse e.KeyCode = Keys.D1 OrElse
                    e.KeyCode = Keys.D2 OrElse e.KeyCode = Keys.D3 OrElse e.KeyCode = Keys.D4 OrElse
                    e.KeyCode = Keys.D5 OrElse e.KeyCode = Keys.D6 OrElse e.KeyCode = Keys.D7 OrElse
                    e.KeyCode = Keys.D8 OrElse e.KeyCode = Keys.D9 OrElse
                    e.KeyCode = Keys.A OrElse e.KeyCode = Keys.B OrElse e.KeyCode = Keys.C OrElse
                    e.KeyCode = Keys.D OrElse e.KeyCode = Keys.E OrElse e.KeyCode = Keys.F OrElse
                    (e.KeyCode = Keys.V AndAlso e.Control) OrElse
                    (e.KeyCode = Keys.Insert AndAlso e.Shift)) AndAlso
                    e.KeyCode <> Keys.Space Then
                e.SuppressKeyPress = True
                Exit Sub
            End If
        Else
            tbSendMessage.BackColor = TesterParameters.TextNormal
            Exit Sub
        End If
        ' A space is suppressed when the text already ends in one; "F1 " followed by Space stays
        ' "F1 ". The check looks at the end of the text, not at the caret, and a space into empty
        ' text is allowed.
        If e.KeyCode = Keys.Space AndAlso
            tbSendMessage.Text.Length > 0 AndAlso
            tbSendMessage.Text.Substring(tbSendMessage.Text.Length - 1, 1) = " " Then
            e.SuppressKeyPress = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Ctrl+click sends the box's text through the external text editor and puts the result back.
    ''' </summary>
    Private Sub tbSendMessage_Click(sender As Object, e As EventArgs) Handles tbSendMessage.Click
        'See if CTRL key is pressed.  If it is, let user edit text in the text editor.
        If My.Computer.Keyboard.CtrlKeyDown = True Then
            Dim Message As String
            ' Uppercasing first lets "0x" and "0X" both be removed; "0x F1 a5" becomes "F1A5".
            Message = tbSendMessage.Text.ToUpper.Replace("0X", "").Replace(" ", "")
            Dim bytes As Byte()
            ' Regular division and integer division agree only for an even length: a length of 4
            ' gives 2 = 2, while 5 gives 2.5 against 2. Even-length text is converted to bytes and
            ' reformatted before editing, and the edited text is stored as returned.
            If Message.Length / 2 = Message.Length \ 2 Then
                bytes = Nothing
                TesterCommonFunctions.ConvertHexStringToBytes(Message, bytes)
                Message = TesterCommonFunctions.ConvertBytestoString(bytes, True, 0, -1, -1)
                tbSendMessage.Text = TesterCommonFunctions.TextEditorFunctions.EditInTextEditor(Message, "SendMessage", False, 0, False, True)
            Else
                ' Odd-length text goes to the editor unchanged, and only the edited result is
                ' converted to bytes and reformatted before it is stored.
                Message = TesterCommonFunctions.TextEditorFunctions.EditInTextEditor(tbSendMessage.Text, "SendMessage", False, 0, False, True)
                bytes = Nothing
                TesterCommonFunctions.ConvertHexStringToBytes(Message, bytes)
                tbSendMessage.Text = TesterCommonFunctions.ConvertBytestoString(bytes, True, 0, -1, -1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on key release, so the typed character is already in the text. Return and the edit or
    ''' navigation keys only recheck validity, and a valid value is saved on Return alone. Digits,
    ''' "." and paste keys only recolor. Any other key removes the last character.
    ''' </summary>
    Private Sub tbCommandsInBetweenTime_KeyUp(sender As Object, e As KeyEventArgs) Handles tbCommandsInBetweenTime.KeyUp
        If e.KeyCode = Keys.Return OrElse
            (e.KeyCode = Keys.Delete AndAlso e.Shift) OrElse
            (e.KeyCode = Keys.C AndAlso e.Control) OrElse
            (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down OrElse
                e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right OrElse
                e.KeyCode = Keys.Home OrElse e.KeyCode = Keys.End OrElse
                e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.ControlKey OrElse e.KeyCode = Keys.Delete) Then
            If Not IsNumeric(tbCommandsInBetweenTime.Text) Then
                tbCommandsInBetweenTime.BackColor = TesterParameters.TextError
            Else
                tbCommandsInBetweenTime.BackColor = TesterParameters.TextNormal
                If e.KeyCode = Keys.Return Then  'Save the new value in the IniFile
                    ' Val reads the number from the start of the text; IsNumeric has just passed,
                    ' so the whole text is read.
                    ClassGARVIDEX.Configuration.CommandsInBetweenTime = Val(tbCommandsInBetweenTime.Text)
                    ' This saves through TestForm.PIF.GARVIDEX.GARVIDEXClass, while the checkbox handler
                    ' saves through _GARVIDEXClass.
                    TestForm.PIF.GARVIDEX.GARVIDEXClass.WriteGARVIDEXConfig()
                End If
            End If
        Else
            If (e.KeyCode = Keys.NumPad0 OrElse e.KeyCode = Keys.NumPad1 OrElse e.KeyCode = Keys.NumPad2 OrElse
                    e.KeyCode = Keys.NumPad3 OrElse e.KeyCode = Keys.NumPad4 OrElse e.KeyCode = Keys.NumPad5 OrElse
                    e.KeyCode = Keys.NumPad6 OrElse e.KeyCode = Keys.NumPad7 OrElse e.KeyCode = Keys.NumPad8 OrElse
                    e.KeyCode = Keys.NumPad9 OrElse e.KeyCode = Keys.D0 OrElse e.KeyCode = Keys.D1 OrElse
                    e.KeyCode = Keys.D2 OrElse e.KeyCode = Keys.D3 OrElse e.KeyCode = Keys.D4 OrElse
                    e.KeyCode = Keys.D5 OrElse e.KeyCode = Keys.D6 OrElse e.KeyCode = Keys.D7 OrElse
                    e.KeyCode = Keys.D8 OrElse e.KeyCode = Keys.D9 OrElse e.KeyCode = Keys.OemPeriod OrElse
                    e.KeyCode = Keys.Decimal OrElse (e.KeyCode = Keys.V AndAlso e.Control) OrElse
                    (e.KeyCode = Keys.Insert AndAlso e.Shift)) AndAlso
                    e.KeyCode <> Keys.Space Then
                If Not IsNumeric(tbCommandsInBetweenTime.Text) Then
                    tbCommandsInBetweenTime.BackColor = TesterParameters.TextError
                Else
                    tbCommandsInBetweenTime.BackColor = TesterParameters.TextNormal
                End If
            Else  'Ignore key
                If tbCommandsInBetweenTime.Text.Length > 0 Then
                    ' The last character is removed wherever the caret was, and the caret is then
                    ' moved to the end.
                    tbCommandsInBetweenTime.Text = tbCommandsInBetweenTime.Text.Substring(0, tbCommandsInBetweenTime.Text.Length - 1)
                    tbCommandsInBetweenTime.Select(tbCommandsInBetweenTime.Text.Length, 0)
                End If
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves on leaving even when the text failed IsNumeric: Val("12a") stores 12 and Val("abc")
    ''' stores 0.
    ''' </summary>
    Private Sub tbCommandsInBetweenTime_Leave(sender As Object, e As EventArgs) Handles tbCommandsInBetweenTime.Leave
        ClassGARVIDEX.Configuration.CommandsInBetweenTime = Val(tbCommandsInBetweenTime.Text)
        TestForm.PIF.GARVIDEX.GARVIDEXClass.WriteGARVIDEXConfig()
    End Sub

    ''' <summary>
    ''' Each delegate type can be bound only to a method whose parameter list matches exactly, so
    ''' changing a signature here means changing the methods bound to it in the same way.
    ''' </summary>
    Private Delegate Sub dDisplayAVTCMDMessageTrafficQueue(ByVal QueCount As Integer, ByVal GARVIDEXIdx As Integer, ByVal GARVIDEXOffsetOfDUTIdx As Integer)
    Private Delegate Sub dDisplayExtraAVTCMDMessageTrafficQueue(ByVal QueCount As Integer, ByVal GARVIDEXIdx As Integer)
    Private Delegate Sub dFormatDisplayCOMSpreadSpreadSheet()
    Private Delegate Sub dInitDisplayCOMSpreadRowsToZero()
    Private Delegate Sub dResize_Invoke()
    Private Delegate Sub dSetControlBackColor()
    Private Delegate Sub dUpdateDisplayAVTCMDMessageTrafficEnabled()
    Private Delegate Sub dUpdateNetworkStatus()

End Class
