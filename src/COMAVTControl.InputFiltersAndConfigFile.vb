' Filters keystrokes in the transmit-packet and ID text boxes, turns received hex text into ASCII,
' reads and writes a key=value settings file beside the executable, and moves back-color and
' COM-queue display updates onto the UI thread. The ID boxes are checked on KeyUp by handing the
' whole text to the CAN or LIN ID parser and coloring the box by its answer. DisplayASCII saves a
' changed RemoveCRLF choice through SaveConfigInformationFile before converting.
' SaveConfigInformationFile writes the same keys that LoadConfigInformationFile reads, so renaming
' a key in one requires the same change in the other. The queue display methods drain messages
' from a COM handler into spread rows and then scroll to the last row.
Imports System.IO
Imports FarPoint.Win.Spread
Imports System.Runtime.InteropServices

Partial Public Class COMAVTControl
    Inherits System.Windows.Forms.UserControl

#Region "Global Variables and Classes"


#End Region

#Region "Subroutines and Functions"

    ''' <summary>
    ''' Filtering happens on KeyDown, so setting SuppressKeyPress stops the character before it
    ''' reaches the text. Editing and navigation keys are always let through and reset the color.
    ''' Hex digits, Space, Ctrl+V and Shift+Insert pass only while the packet is under 8 bytes. Any
    ''' other key is swallowed.
    ''' </summary>
    Private Sub tbXmitFlowPacket_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbXmitFlowPacket.KeyDown

        If (e.KeyCode = Keys.Enter) Or (e.KeyCode = Keys.Delete And e.Shift) Or (e.KeyCode = Keys.C And e.Control) Or _
                     (e.KeyCode = Keys.Up) Or (e.KeyCode = Keys.Down) Or (e.KeyCode = Keys.Left) Or (e.KeyCode = Keys.Right) Or _
                     (e.KeyCode = Keys.Home) Or (e.KeyCode = Keys.End) Or (e.KeyCode = Keys.Back) Or _
                     (e.KeyCode = Keys.ShiftKey) Or (e.KeyCode = Keys.Delete) Then
            tbXmitFlowPacket.BackColor = TextNormal

        ElseIf (e.KeyCode = Keys.NumPad0) Or (e.KeyCode = Keys.NumPad1) Or (e.KeyCode = Keys.NumPad2) Or (e.KeyCode = Keys.NumPad3) Or (e.KeyCode = Keys.NumPad4) Or _
               (e.KeyCode = Keys.NumPad5) Or (e.KeyCode = Keys.NumPad6) Or (e.KeyCode = Keys.NumPad7) Or (e.KeyCode = Keys.NumPad8) Or (e.KeyCode = Keys.NumPad9) Or _
               (e.KeyCode = Keys.D0) Or (e.KeyCode = Keys.D1) Or (e.KeyCode = Keys.D2) Or (e.KeyCode = Keys.D3) Or (e.KeyCode = Keys.D4) Or _
               (e.KeyCode = Keys.D5) Or (e.KeyCode = Keys.D6) Or (e.KeyCode = Keys.D7) Or (e.KeyCode = Keys.D8) Or (e.KeyCode = Keys.D9) Or _
               (e.KeyCode = Keys.A) Or (e.KeyCode = Keys.B) Or (e.KeyCode = Keys.C) Or (e.KeyCode = Keys.D) Or _
               (e.KeyCode = Keys.E) Or (e.KeyCode = Keys.F) Or _
               (e.KeyCode = Keys.V And e.Control) Or (e.KeyCode = Keys.Insert And e.Shift) Or (e.KeyCode = Keys.Space) Then

            ' Blocks a second space in a row, so bytes are separated by single spaces. The check
            ' applies only when the text has more than one character.
            If (e.KeyCode = Keys.Space) Then
                If (tbXmitFlowPacket.Text.Length > 1) AndAlso (tbXmitFlowPacket.Text.Substring(tbXmitFlowPacket.Text.Length - 1, 1) = " ") Then
                    e.SuppressKeyPress = True
                    Return
                End If
            End If

            ' Byte count is the number of hex digits with spaces removed, divided by 2. For
            ' example, "01 02 03 04 05 06 07 08" gives 16 / 2 = 8.0, so further digits are
            ' refused. "01 02 03 04 05 06 07 0" gives 7.5, so one more digit is still allowed.
            Dim tempDoubleVar As Double = tbXmitFlowPacket.Text.Replace(" ", "").Length / 2

            ' At 8 bytes this also refuses Space and the paste keys, but editing keys still work
            ' because the first branch handles them.
            If (tempDoubleVar >= 8.0) Then
                e.SuppressKeyPress = True
                Return
            End If

        Else
            ' Any key outside both lists, such as G or punctuation, never reaches the text box.
            e.SuppressKeyPress = True

        End If


    End Sub


    ''' <summary>
    ''' This handles KeyUp, so the typed character is already in the text. A
    ''' rejected key is undone by cutting the last character off the text, not the one at the caret.
    ''' </summary>
    Private Sub tbSendID_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSendID.KeyUp

        ' These three are passed to the ID parse calls and are not read again in this handler.
        Dim ExtendTest As Boolean
        Dim GARVIDEXId As String
        Dim DUTId As String


        ' Editing keys can change the text anywhere, so the whole text is validated again rather
        ' than only the last character.
        If (e.KeyCode = Keys.Enter) Or (e.KeyCode = Keys.Delete And e.Shift) Or (e.KeyCode = Keys.C And e.Control) Or _
                     (e.KeyCode = Keys.Up) Or (e.KeyCode = Keys.Down) Or (e.KeyCode = Keys.Left) Or (e.KeyCode = Keys.Right) Or _
                     (e.KeyCode = Keys.Home) Or (e.KeyCode = Keys.End) Or (e.KeyCode = Keys.Back) Or _
                     (e.KeyCode = Keys.ShiftKey) Or (e.KeyCode = Keys.ControlKey) Or (e.KeyCode = Keys.Delete) Then

            ' Port indices 0 to 3 select the CAN ID parser; any other index falls through to the
            ' LIN parser. A return of UInt32.MaxValue is taken as a failed parse. Invalid text is
            ' only colored, never removed.
            If (Configuration.FoundAVTCANPortIdx = 0) OrElse (Configuration.FoundAVTCANPortIdx = 1) OrElse (Configuration.FoundAVTCANPortIdx = 2) OrElse (Configuration.FoundAVTCANPortIdx = 3) Then
                If (ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32(tbSendID.Text.Trim, ExtendTest, GARVIDEXId, DUTId) = UInt32.MaxValue) Then
                    tbSendID.BackColor = TextError
                Else
                    tbSendID.BackColor = TextNormal
                End If
            Else
                If (ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetLINIDUint32(tbSendID.Text.Trim, GARVIDEXId, DUTId) = UInt32.MaxValue) Then
                    tbSendID.BackColor = TextError
                Else
                    tbSendID.BackColor = TextNormal
                End If
            End If

        ElseIf (e.KeyCode = Keys.NumPad0) Or (e.KeyCode = Keys.NumPad1) Or (e.KeyCode = Keys.NumPad2) Or (e.KeyCode = Keys.NumPad3) Or (e.KeyCode = Keys.NumPad4) Or _
               (e.KeyCode = Keys.NumPad5) Or (e.KeyCode = Keys.NumPad6) Or (e.KeyCode = Keys.NumPad7) Or (e.KeyCode = Keys.NumPad8) Or (e.KeyCode = Keys.NumPad9) Or _
               (e.KeyCode = Keys.D0) Or (e.KeyCode = Keys.D1) Or (e.KeyCode = Keys.D2) Or (e.KeyCode = Keys.D3) Or (e.KeyCode = Keys.D4) Or _
               (e.KeyCode = Keys.D5) Or (e.KeyCode = Keys.D6) Or (e.KeyCode = Keys.D7) Or (e.KeyCode = Keys.D8) Or (e.KeyCode = Keys.D9) Or _
               (e.KeyCode = Keys.A) Or (e.KeyCode = Keys.B) Or (e.KeyCode = Keys.C) Or (e.KeyCode = Keys.D) Or _
               (e.KeyCode = Keys.E) Or (e.KeyCode = Keys.F) Or (e.KeyCode = Keys.X) Or (e.KeyCode = Keys.OemPlus) Or _
               (e.KeyCode = Keys.V And e.Control) Or (e.KeyCode = Keys.Insert And e.Shift) Then

            ' This branch also accepts X and OemPlus besides hex digits. The parser then decides
            ' whether the resulting text forms a valid ID.
            If (Configuration.FoundAVTCANPortIdx = 0) OrElse (Configuration.FoundAVTCANPortIdx = 1) OrElse (Configuration.FoundAVTCANPortIdx = 2) OrElse (Configuration.FoundAVTCANPortIdx = 3) Then
                If (ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32(tbSendID.Text.Trim, ExtendTest, GARVIDEXId, DUTId) = UInt32.MaxValue) Then
                    tbSendID.BackColor = TextError
                Else
                    tbSendID.BackColor = TextNormal
                End If
            Else
                If (ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetLINIDUint32(tbSendID.Text.Trim, GARVIDEXId, DUTId) = UInt32.MaxValue) Then
                    tbSendID.BackColor = TextError
                Else
                    tbSendID.BackColor = TextNormal
                End If
            End If

        Else


            ' The guard keeps Substring from receiving a negative length when the box is already
            ' empty.
            If tbSendID.Text.Length > 0 Then
                tbSendID.Text = tbSendID.Text.Substring(0, tbSendID.Text.Length - 1)
                ' Puts the caret back at the end after the text is reassigned.
                tbSendID.Select(tbSendID.Text.Length, 0)
            End If

            e.SuppressKeyPress = True

        End If

    End Sub

    ''' <summary>
    ''' Works like the send-ID filter, except only CAN IDs are validated. When the port index is
    ''' outside 0 to 3, the box color is left as it was.
    ''' </summary>
    Private Sub tbRcvID_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbRcvID.KeyUp

        Dim ExtendTest As Boolean
        Dim GARVIDEXId As String
        Dim DUTId As String


        If (e.KeyCode = Keys.Enter) Or (e.KeyCode = Keys.Delete And e.Shift) Or (e.KeyCode = Keys.C And e.Control) Or _
                     (e.KeyCode = Keys.Up) Or (e.KeyCode = Keys.Down) Or (e.KeyCode = Keys.Left) Or (e.KeyCode = Keys.Right) Or _
                     (e.KeyCode = Keys.Home) Or (e.KeyCode = Keys.End) Or (e.KeyCode = Keys.Back) Or _
                     (e.KeyCode = Keys.ShiftKey) Or (e.KeyCode = Keys.ControlKey) Or (e.KeyCode = Keys.Delete) Then

            If (Configuration.FoundAVTCANPortIdx = 0) OrElse (Configuration.FoundAVTCANPortIdx = 1) OrElse (Configuration.FoundAVTCANPortIdx = 2) OrElse (Configuration.FoundAVTCANPortIdx = 3) Then
                If (ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32(tbRcvID.Text.Trim, ExtendTest, GARVIDEXId, DUTId) = UInt32.MaxValue) Then
                    tbRcvID.BackColor = TextError
                Else
                    tbRcvID.BackColor = TextNormal
                End If
            End If

        ElseIf (e.KeyCode = Keys.NumPad0) Or (e.KeyCode = Keys.NumPad1) Or (e.KeyCode = Keys.NumPad2) Or (e.KeyCode = Keys.NumPad3) Or (e.KeyCode = Keys.NumPad4) Or _
               (e.KeyCode = Keys.NumPad5) Or (e.KeyCode = Keys.NumPad6) Or (e.KeyCode = Keys.NumPad7) Or (e.KeyCode = Keys.NumPad8) Or (e.KeyCode = Keys.NumPad9) Or _
               (e.KeyCode = Keys.D0) Or (e.KeyCode = Keys.D1) Or (e.KeyCode = Keys.D2) Or (e.KeyCode = Keys.D3) Or (e.KeyCode = Keys.D4) Or _
               (e.KeyCode = Keys.D5) Or (e.KeyCode = Keys.D6) Or (e.KeyCode = Keys.D7) Or (e.KeyCode = Keys.D8) Or (e.KeyCode = Keys.D9) Or _
               (e.KeyCode = Keys.A) Or (e.KeyCode = Keys.B) Or (e.KeyCode = Keys.C) Or (e.KeyCode = Keys.D) Or _
               (e.KeyCode = Keys.E) Or (e.KeyCode = Keys.F) Or (e.KeyCode = Keys.X) Or (e.KeyCode = Keys.OemPlus) Or _
               (e.KeyCode = Keys.V And e.Control) Or (e.KeyCode = Keys.Insert And e.Shift) Then

            If (Configuration.FoundAVTCANPortIdx = 0) OrElse (Configuration.FoundAVTCANPortIdx = 1) OrElse (Configuration.FoundAVTCANPortIdx = 2) OrElse (Configuration.FoundAVTCANPortIdx = 3) Then
                If (ClassGARVIDEX.ClassCOMHandler.DBConfiguration.GetCANIDUInt32(tbRcvID.Text.Trim, ExtendTest, GARVIDEXId, DUTId) = UInt32.MaxValue) Then
                    tbRcvID.BackColor = TextError
                Else
                    tbRcvID.BackColor = TextNormal
                End If
            End If

        Else

            ' Same undo of a rejected key as for the send ID: the last character of the text is
            ' removed and the caret is moved to the end.
            If tbRcvID.Text.Length > 0 Then
                tbRcvID.Text = tbRcvID.Text.Substring(0, tbRcvID.Text.Length - 1)
                tbRcvID.Select(tbRcvID.Text.Length, 0)
            End If

            e.SuppressKeyPress = True

        End If

    End Sub


    Private Sub btnConvertASCII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvertASCII.Click
        DisplayASCII()
    End Sub

    ''' <summary>
    ''' Clearing the box also removes any ASCII section appended by DisplayASCII.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        tbRcvMessage.Text = ""
    End Sub


    ''' <summary>
    ''' Can be run repeatedly on the same text. An earlier "To ASCII" section is cut off first, so
    ''' only the original hex is converted and one fresh section is appended.
    ''' </summary>
    Public Sub DisplayASCII()
        Dim BlnSaveConfigInformationFile = False

        ' The settings file is rewritten only when the checkbox differs from the stored setting,
        ' so repeated clicks cause no disk writes.
        If cbRemoveCRLF.Checked <> Configuration.RemoveCRLF Then
            Configuration.RemoveCRLF = cbRemoveCRLF.Checked
            BlnSaveConfigInformationFile = True
        End If


        If BlnSaveConfigInformationFile Then
            SaveConfigInformationFile()
        End If

        ' The count is passed to the converter and printed in the header in both decimal and hex.
        Dim BytesConverted As Integer = -1

        Dim HexStr As String = tbRcvMessage.Text.Trim
        ' InStr is 1-based and returns 0 when the marker is absent. Otherwise it returns the
        ' position of the first character of the blank-line separator that begins the appended
        ' section.
        Dim FoundAscii = InStr(HexStr, Environment.NewLine + Environment.NewLine + "To ASCII")
        If Not (FoundAscii = 0) Then
            Dim TempStr As String = HexStr.Substring(FoundAscii)
            ' For "41 42" followed by the separator, InStr gives 6, and Substring(0, 5) keeps "41
            ' 42".
            HexStr = HexStr.Substring(0, FoundAscii - 1)

        End If


        Dim RcvMessageAsciiStr As String = ConvertHexStringToASCII(HexStr, Configuration.RemoveCRLF, BytesConverted)

        ' The header shows the count twice. For example, 10 bytes appear as "10 (0xA) Bytes",
        ' because Hex(10) is "A".
        RcvMessageAsciiStr = HexStr + Environment.NewLine + Environment.NewLine + "To ASCII --------- " + BytesConverted.ToString + " (0x" + Hex(BytesConverted).Trim + ") Bytes ---------" + Environment.NewLine + Environment.NewLine + RcvMessageAsciiStr + Environment.NewLine

        tbRcvMessage.Text = RcvMessageAsciiStr

        ' Moving the caret past the end and scrolling makes the newly appended ASCII text visible.
        tbRcvMessage.SelectionStart = tbRcvMessage.TextLength + 1
        tbRcvMessage.ScrollToCaret()
    End Sub


    ''' <summary>
    ''' Reads DiagnosticCOMAVTConfig.ini from the startup folder line by line. Lines without "=" or
    ''' starting with ";" are skipped. Keys are trimmed and compared case-insensitively, and unknown
    ''' keys are ignored. When the file is missing, every Configuration value stays as it was.
    ''' Exceptions are swallowed, so a bad line stops the parse while keeping the values already
    ''' read.
    ''' </summary>
    Public Sub LoadConfigInformationFile()
        Dim sr As TextReader = Nothing
        Dim fs As Stream = Nothing

        Dim line As String
        Dim words() As String

        Dim fname As String = ""
        Try

            fname = "DiagnosticCOMAVTConfig.ini"

            If File.Exists(Application.StartupPath & "\" & fname) Then

                fs = New FileStream(Application.StartupPath & "\" & fname, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)

                Do While sr.Peek <> -1


                    line = sr.ReadLine()
                    ' VB treats Nothing and "" as equal here, so blank lines are skipped. That
                    ' also keeps Substring(0, 1) below from running on an empty string.
                    If (line <> Nothing) Then
                        If line.Contains("=") Then
                            If line.Substring(0, 1) <> ";" Then


                                ' The line is split at every "=", so words(1) holds only the text
                                ' between the first and second "=".
                                words = line.Split("="c)
                                For i As Integer = 0 To words.Length - 1
                                    words(i) = words(i).Trim
                                Next

                                If words(0).ToUpper = UCase("UpdateCOMThreadSleepTime") Then
                                    ' A value of zero or less leaves the current sleep time in
                                    ' place.
                                    If Val32(words(1)) > 0 Then
                                        Configuration.UpdateCOMThreadSleepTime = Val32(words(1))
                                    End If

                                ElseIf words(0).ToUpper = UCase("FloatByteOffset") Then
                                    ' Negative offsets are ignored; zero is accepted.
                                    If CInt(Val32(words(1))) >= 0 Then
                                        Configuration.FloatByteOffset = CInt(Val32(words(1)))
                                    End If

                                ElseIf words(0).ToUpper = UCase("FloatReverseByteOrder") Then
                                    ' Any value other than "true", in any letter case, sets False.
                                    If words(1).ToUpper = UCase("True") Then
                                        Configuration.FloatReverseByteOrder = True
                                    Else
                                        Configuration.FloatReverseByteOrder = False
                                    End If

                                ElseIf words(0).ToUpper = UCase("RemoveCRLF") Then
                                    If words(1).ToUpper = UCase("True") Then
                                        Configuration.RemoveCRLF = True
                                    Else
                                        Configuration.RemoveCRLF = False
                                    End If

                                ElseIf words(0).ToUpper = UCase("Configuration.ControlBackColorName") Then
                                    Configuration.ControlBackColorName = words(1).Trim

                                ElseIf words(0).ToUpper = UCase("Configuration.LogFolderName") Then
                                    With Configuration
                                        ' When running as multiple instances, the log folder from
                                        ' the file is ignored. Otherwise both the working and the
                                        ' Saved copies are set, and the Saved copy is what
                                        ' SaveConfigInformationFile writes back.
                                        If TestForm.TestInfo.AppFlags.MultipleInstance = False Then
                                            .LogFolderName = words(1).Trim
                                            .LogFolderNameSaved = words(1).Trim
                                        End If
                                    End With


                                ElseIf words(0).ToUpper = UCase("Configuration.LogFilename") Then
                                    With Configuration
                                        If TestForm.TestInfo.AppFlags.MultipleInstance = False Then
                                            .LogFilename = words(1).Trim
                                            .LogFilenameSaved = words(1).Trim
                                        End If
                                    End With

                                End If
                            End If
                        End If
                    End If
                Loop
            End If

        Catch ex As Exception
            'Don't throw exception here.

        End Try

        ' Closing happens after the Try block so the file is released even when parsing threw and
        ' the Catch swallowed the error.
        If (Not (IsNothing(sr))) Then sr.Close()
        If (Not (IsNothing(fs))) Then fs.Close()

    End Sub

    ''' <summary>
    ''' Writes every setting to a "~"-prefixed file first. Only when all lines were written does it
    ''' pass the temporary and real paths to CompareIfFilesContentsAreTheSameAndSaveIfNot.
    ''' </summary>
    Public Sub SaveConfigInformationFile()

        Dim success As Boolean = False

        Dim sw As TextWriter = Nothing
        Dim fs As Stream = Nothing
        Dim Text As String
        Dim fname As String = ""

        fname = "DiagnosticCOMAVTConfig.ini"

        Try

            ' FileMode.Create truncates a temporary file left from an earlier save.
            fs = New FileStream(Application.StartupPath & "\" & "~" & fname, FileMode.Create, FileAccess.Write)

            sw = New StreamWriter(fs)

            ' Each setting is preceded by a ";" line that the loader skips. These description
            ' lines contain no "=", so they could not be taken as settings either way.
            Text = ";This specifies the sleep time for the Display COM update in seconds: Default: " & (0.1).ToString
            sw.WriteLine(Text)
            ' The key text written here must match the key compared in LoadConfigInformationFile,
            ' or the value will not be read back.
            Text = "UpdateCOMThreadSleepTime = " & Configuration.UpdateCOMThreadSleepTime.ToString
            sw.WriteLine(Text)

            Text = ";This specifies the FloatByteOffset in the RcvMessage for the Float Conversion Default: " & (0).ToString
            sw.WriteLine(Text)
            Text = "FloatByteOffset = " & Configuration.FloatByteOffset.ToString
            sw.WriteLine(Text)

            Text = ";This specifies the FloatReverseByteOrder the Float Conversion Default: " & (False).ToString
            sw.WriteLine(Text)
            Text = "FloatReverseByteOrder = " & Configuration.FloatReverseByteOrder.ToString
            sw.WriteLine(Text)

            Text = ";This specifies the CRLF get removed for the ASCII Conversion Default: " & (False).ToString
            sw.WriteLine(Text)
            Text = "RemoveCRLF = " & Configuration.RemoveCRLF.ToString
            sw.WriteLine(Text)

            Text = ";This specifies the back color name for the control Default: Thistle"
            sw.WriteLine(Text)
            Text = "Configuration.ControlBackColorName = " & Configuration.ControlBackColorName
            sw.WriteLine(Text)

            Text = ";This specifies the Log Foldername."
            sw.WriteLine(Text)
            ' The Saved copies are written, not the working LogFolderName and LogFilename. A
            ' runtime change is persisted only if the Saved value was updated too.
            Text = "Configuration.LogFolderName = " & Configuration.LogFolderNameSaved
            sw.WriteLine(Text)

            Text = ";This specifies the Log Filename."
            sw.WriteLine(Text)
            Text = "Configuration.LogFilename = " & Configuration.LogFilenameSaved
            sw.WriteLine(Text)

            ' Reached only after every line was written. On an exception it stays False, and the
            ' final step that uses the real file is skipped.
            success = True

        Catch ex As Exception

        End Try

        ' The writer is closed before the comparison step so its buffered text is flushed to the
        ' temporary file.
        If (Not (IsNothing(sw))) Then sw.Close()
        If (Not (IsNothing(fs))) Then fs.Close()

        If success Then
            Dim Temp11 As String = Application.StartupPath & "\" & "~" & fname
            Dim Temp12 As String = Application.StartupPath & "\" & fname
            Dim ScriptsContentStatus As TestForm.PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct = Nothing
            CompareIfFilesContentsAreTheSameAndSaveIfNot(Temp11, Temp12, ScriptsContentStatus)
        End If

    End Sub


    ''' <summary>
    ''' Calls from other threads are redirected to the UI thread through Invoke. If Invoke throws,
    ''' the call returns without changing the color.
    ''' </summary>
    Public Sub SetControlBackColor()
        If Me.InvokeRequired Then
            Dim d As New dSetControlBackColor(AddressOf SetControlBackColor)
            Try
                Me.Invoke(d, New Object() {})
            Catch ex As Exception
                Return

            End Try
        Else

            Dim LColorName As String = ""
            Dim LColor As Color = Nothing
            ' CheckColorByArgbOrKnownName returns the color and a name that is stored back, so the
            ' next save writes that returned name. If the check fails, the name is set to
            ' "Thistle", the same default the settings file advertises.
            If CheckColorByArgbOrKnownName(Configuration.ControlBackColorName, LColor, LColorName) Then
                Configuration.ControlBackColorName = LColorName
                Me.BackColor = LColor
            Else
                Configuration.ControlBackColorName = "Thistle"
                CheckColorByArgbOrKnownName(Configuration.ControlBackColorName, LColor, LColorName)
                Me.BackColor = LColor

            End If
        End If

    End Sub


    ''' <summary>
    ''' QueCount is an upper bound. The loop stops at the first Nothing message. While the display
    ''' checkbox is unchecked nothing is taken from the queue, so messages stay queued.
    ''' </summary>
    Public Sub DisplayGARVIDEXMsgCOMQueue(ByVal QueCount As Integer, ByVal GARVIDEXIdx As Integer, ByVal GARVIDEXOffsetOfDUTIdx As Integer)

        If (Me.InvokeRequired) Then
            Dim d As New dDisplayGARVIDEXMsgCOMQueue(AddressOf DisplayGARVIDEXMsgCOMQueue)
            Try
                Me.Invoke(d, New Object() {QueCount, GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx})
            Catch ex As Exception
                Return

            End Try
        Else

            If (cbDisplayCOMEnabled.Checked) Then

                Dim LclMsg As String

                For i As Integer = 0 To QueCount - 1

                    ' The GARVIDEX array is indexed by both the unit and its DUT offset. Messages
                    ' go to rows with an empty tag.
                    LclMsg = CStr(ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).COMHandler.GetMessageFromDisplayMsgCOMQueue())

                    If (IsNothing(LclMsg)) Then
                        Exit For
                    End If

                    DisplayCOMSpreadRowText(LclMsg, "")

                Next

                ' After draining, the last row becomes the active cell and is scrolled to the
                ' bottom of the view, so the newest message is visible.
                DisplayCOMSpread.Sheets(0).SetActiveCell(DisplayCOMSpread.Sheets(0).RowCount - 1, 0)
                DisplayCOMSpread.ShowRow(0, DisplayCOMSpread.Sheets(0).RowCount - 1, VerticalPosition.Bottom)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Follows DisplayGARVIDEXMsgCOMQueue, but reads from the single-index GARVIDEXExtra array and
    ''' tags each row with a port name.
    ''' </summary>
    Public Sub DisplayExtraGARVIDEXMsgCOMQueue(ByVal QueCount As Integer, ByVal GARVIDEXIdx As Integer)

        If (Me.InvokeRequired) Then
            Dim d As New dDisplayExtraGARVIDEXMsgCOMQueue(AddressOf DisplayExtraGARVIDEXMsgCOMQueue)
            Try
                Me.Invoke(d, New Object() {QueCount, GARVIDEXIdx})
            Catch ex As Exception
                Return

            End Try
        Else

            If (cbDisplayCOMEnabled.Checked) Then

                Dim LclMsg As String

                For i As Integer = 0 To QueCount - 1

                    LclMsg = CStr(ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXIdx).COMHandler.GetMessageFromDisplayMsgCOMQueue())

                    If (IsNothing(LclMsg)) Then
                        Exit For
                    End If

                    ' Rows from an extra GARVIDEX are tagged with the name of its first CAN port. Main
                    ' GARVIDEX rows get an empty tag.
                    DisplayCOMSpreadRowText(LclMsg, ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXIdx).CAN(0).PortName)

                Next

                ' Same scroll to the newest row as in the main-queue display.
                DisplayCOMSpread.Sheets(0).SetActiveCell(DisplayCOMSpread.Sheets(0).RowCount - 1, 0)
                DisplayCOMSpread.ShowRow(0, DisplayCOMSpread.Sheets(0).RowCount - 1, VerticalPosition.Bottom)

            End If
        End If

    End Sub


#End Region


End Class
