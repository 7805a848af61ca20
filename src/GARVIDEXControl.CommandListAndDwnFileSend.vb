' Partial user control that shows serial command traffic for one GARVIDEX unit, keeps a list of
' named diagnostic commands, and sends download files to the unit. A worker thread wakes at a set
' interval and reads each unit's traffic queue. It marshals the reads onto the UI thread, which
' appends the messages as rows to the spread grid. The diagnostic list lives in the shared
' DiagnosticGARVIDEXCommands array, which is filled from a CSV file in the startup folder or from
' built-in defaults, edited by the Add and Remove buttons, and written back. Throughout, _AVTidx
' below GARVIDEXCnt selects a main unit in GARVIDEX(idx, offset), and at or above it selects an
' extra unit in GARVIDEXExtra.
Option Strict On
Option Explicit On
Option Infer Off

Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.IO
Imports System.Threading.Thread


Partial Public Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl


#Region "Update COM Spread Thread"

    Public Sub DisplayAVTCMDMessageTrafficQueue(ByVal QueCount As Integer, ByVal GARVIDEXIdx As Integer, ByVal GARVIDEXOffsetOfDUTIdx As Integer)

        ' The worker thread calls this, so it re-enters itself on the UI thread through Invoke.
        ' Invoke is synchronous, so the worker waits until the rows are drawn before it reads the
        ' next queue. Any exception from Invoke is discarded, so a failure ends only this call.
        If InvokeRequired Then
            Dim d As New dDisplayAVTCMDMessageTrafficQueue(AddressOf DisplayAVTCMDMessageTrafficQueue)
            Try
                Invoke(d, New Object() {QueCount, GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx})
            Catch ex As Exception

            End Try
        Else
            If ClassGARVIDEX.Configuration.DisplayAVTCMDMessageTraffic Then
                ' Takes at most QueCount messages, which the caller has already capped to
                ' UpdateCOMMaxRows. The loop stops early if the queue yields Nothing before the
                ' count is reached.
                For i As Integer = 0 To QueCount - 1
                    Dim XRCVD As String = CStr(ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).COMHandler.GetMessageFromDisplayAVTCMDMessageTrafficQueue())
                    If IsNothing(XRCVD) Then
                        Exit For
                    End If
                    ' Main units pass an empty second column. Only the extra-unit variant fills it
                    ' with a port name.
                    DisplayCOMSpreadRowText(XRCVD, "")
                Next
                ' Selects the newest row and scrolls it to the bottom so the latest traffic stays
                ' in view after each batch.
                DisplayCOMSpread.Sheets(0).SetActiveCell(DisplayCOMSpread.Sheets(0).RowCount - 1, 0)
                DisplayCOMSpread.ShowRow(0, DisplayCOMSpread.Sheets(0).RowCount - 1, VerticalPosition.Bottom)
            End If
        End If
    End Sub

    Public Sub DisplayExtraAVTCMDMessageTrafficQueue(ByVal QueCount As Integer, ByVal GARVIDEXIdx As Integer)

        ' Same UI-thread marshalling and discarded Invoke errors as the main-unit variant.
        If InvokeRequired Then
            Dim d As New dDisplayExtraAVTCMDMessageTrafficQueue(AddressOf DisplayExtraAVTCMDMessageTrafficQueue)
            Try
                Invoke(d, New Object() {QueCount, GARVIDEXIdx})
            Catch ex As Exception

            End Try
        Else
            If ClassGARVIDEX.Configuration.DisplayAVTCMDMessageTraffic Then
                For i As Integer = 0 To QueCount - 1
                    Dim XRCVD As String = CStr(ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXIdx).COMHandler.GetMessageFromDisplayAVTCMDMessageTrafficQueue())
                    If IsNothing(XRCVD) Then
                        Exit For
                    End If
                    ' The second column is the name of the extra unit's first CAN port. This tells
                    ' rows from different extra units apart, because one control drains all of
                    ' them.
                    DisplayCOMSpreadRowText(XRCVD, ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXIdx).CAN(0).PortName)
                Next
                DisplayCOMSpread.Sheets(0).SetActiveCell(DisplayCOMSpread.Sheets(0).RowCount - 1, 0)
                DisplayCOMSpread.ShowRow(0, DisplayCOMSpread.Sheets(0).RowCount - 1, VerticalPosition.Bottom)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a thread only when none exists, the old one has ended, or a stop was requested.
    ''' </summary>
    Public Sub StartUpdateComThreadHandler()
        Dim OldThread As Threading.Thread = UpdateComThread
        ' When a stop was requested but the old thread is still sleeping, the flag is cleared and
        ' a new thread replaces the reference. The old thread then leaves its loop because
        ' UpdateComThread is no longer itself, and its CompareExchange fails, so it cannot clear
        ' the new thread's state.
        If IsNothing(OldThread) OrElse OldThread.IsAlive = False OrElse Info.UpdateCOMThreadKill = True Then
            Info.UpdateCOMThreadKill = False
            ' Messages queued while no thread was running are discarded, so the grid starts from
            ' fresh traffic.
            ClearDisplayAVTCMDMessageTrafficQueue()
            UpdateComThread = New Threading.Thread(AddressOf UpdateComThreadHandler)
            UpdateComThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Only sets the flag. The thread notices it after its current sleep and pass, so it can still
    ''' add one more batch of rows after this returns.
    ''' </summary>
    Public Sub StopUpdateComThreadHandler()
        Info.UpdateCOMThreadKill = True
    End Sub

    Public Sub UpdateComThreadHandler()
        Do
            ' For example, a setting of 0.25 gives a 250 ms pause, and the cast rounds the product
            ' to whole milliseconds.
            Threading.Thread.Sleep(CInt(Info.UpdateCOMThreadSleepTime * 1000)) 'sleep is in seconds, thread sleep is in milliseconds
            Dim GARVIDEXIdx As Integer = _AVTidx
            Dim GARVIDEXOffsetOfDUTIdx As Integer = 0
            ' An index at or past GARVIDEXCnt means this control shows an extra GARVIDEX. The -1 offset
            ' steers it to the GARVIDEXExtra branch, which then drains every extra GARVIDEX, not only this
            ' one.
            If GARVIDEXIdx >= ClassGARVIDEX.Configuration.GARVIDEXCnt Then
                GARVIDEXIdx = 0
                GARVIDEXOffsetOfDUTIdx = -1
            End If
            ' A negative _AVTidx also fails this test and falls through to the extra-unit branch
            ' when extras exist.
            If GARVIDEXIdx >= 0 AndAlso GARVIDEXOffsetOfDUTIdx >= 0 Then
                ' Every unit that shares this DUT is drained in turn, and units whose COMHandler
                ' is Nothing are skipped.
                For GARVIDEXOffsetOfDUTIdx = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                    If Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).COMHandler) Then
                        Dim Cnt As Integer = ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx).COMHandler.GetDisplayAVTCMDMessageTrafficQueueCount()
                        ' For example, with 500 messages queued and UpdateCOMMaxRows at 100, this
                        ' pass shows 100 and leaves 400 for later passes.
                        If Cnt > Info.UpdateCOMMaxRows Then
                            Cnt = Info.UpdateCOMMaxRows
                        End If
                        If Cnt > 0 Then
                            DisplayAVTCMDMessageTrafficQueue(Cnt, GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx)
                        End If
                    End If
                Next
            ElseIf ClassGARVIDEX.Configuration.GARVIDEXExtraCnt > 0 Then
                For GARVIDEXIdx = 0 To ClassGARVIDEX.Configuration.GARVIDEXExtraCnt - 1
                    If Not IsNothing(ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXIdx).COMHandler) Then
                        Dim Cnt As Integer = ClassGARVIDEX.Configuration.GARVIDEXExtra(GARVIDEXIdx).COMHandler.GetDisplayAVTCMDMessageTrafficQueueCount()
                        If Cnt > Info.UpdateCOMMaxRows Then
                            Cnt = Info.UpdateCOMMaxRows
                        End If
                        If Cnt > 0 Then
                            DisplayExtraAVTCMDMessageTrafficQueue(Cnt, GARVIDEXIdx)
                        End If
                    End If
                Next
            End If
        Loop Until Info.UpdateCOMThreadKill = True OrElse UpdateComThread IsNot Threading.Thread.CurrentThread
        ' If this is still the current thread, the reference and the flag are cleared so
        ' StartUpdateComThreadHandler can start a new thread.
        If Threading.Interlocked.CompareExchange(UpdateComThread, Nothing, Threading.Thread.CurrentThread) Is Threading.Thread.CurrentThread Then
            Info.UpdateCOMThreadKill = False
        End If
    End Sub

#End Region

    Public Sub SetControlBackColor()
        If InvokeRequired Then
            Dim d As New dSetControlBackColor(AddressOf SetControlBackColor)
            Try
                Invoke(d, New Object() {})
            Catch ex As Exception
                'ignore error
            End Try
        Else
            ' On success the checker's string output is stored back as the colour name, so Info
            ' keeps the form it returns rather than the raw text.
            Dim ErrRetStr As String = ""
            Dim NewColor As New Color
            If CheckColorByArgbOrKnownName(Info.ControlBackColorName, NewColor, ErrRetStr) = True Then
                Info.ControlBackColorName = ErrRetStr
                BackColor = NewColor
            Else
                'Info.ControlBackColorName is bad 
                Info.ControlBackColorName = "Wheat"
                CheckColorByArgbOrKnownName(Info.ControlBackColorName, NewColor, ErrRetStr)
                BackColor = NewColor
            End If
        End If
    End Sub

    Private Sub BtnAdd_Click(sender As System.Object, e As System.EventArgs) Handles BtnAdd.Click
        Dim FoundDiagnosticAVTCMDIDX As Integer = -1
        ' A match needs a valid entry whose name equals the typed text ignoring case and whose
        ' stored type, uppercased, equals the configured model-type string.
        If DiagnosticGARVIDEXCommands.Length > 0 AndAlso cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then
            For i As Integer = 0 To DiagnosticGARVIDEXCommands.Length - 1
                If DiagnosticGARVIDEXCommands(i).Valid = True AndAlso
                        cbDiagnosticCOMMsg.Text.Trim.ToUpper = DiagnosticGARVIDEXCommands(i).Name.ToUpper AndAlso
                        ClassGARVIDEX.Configuration.GARVIDEXModelType.ToString = DiagnosticGARVIDEXCommands(i).GARVIDEXType.ToUpper Then
                    FoundDiagnosticAVTCMDIDX = i
                    Exit For
                End If
            Next
        End If
        ' An existing entry is copied out, given the new transmit data and this control's model
        ' type, and stored back at the same index.
        If FoundDiagnosticAVTCMDIDX >= 0 AndAlso cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then
            'Update
            Dim DiagnosticGARVIDEXCommandsLocal As DiagnosticGARVIDEXCommandStruct = DiagnosticGARVIDEXCommands(FoundDiagnosticAVTCMDIDX)
            DiagnosticGARVIDEXCommandsLocal.XmitData = tbSendMessage.Text.Trim
            DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = _GARVIDEX.ModelType.ToString
            DiagnosticGARVIDEXCommandsLocal.Valid = True
            DiagnosticGARVIDEXCommands(FoundDiagnosticAVTCMDIDX) = DiagnosticGARVIDEXCommandsLocal
            Info.DiagnosticCOMCommands_UpdatedFlg = True
        ElseIf FoundDiagnosticAVTCMDIDX = -1 AndAlso cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then
            'Add New
            ReDim Preserve DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length)
            Dim DiagnosticGARVIDEXCommandsLocal As New DiagnosticGARVIDEXCommandStruct
            DiagnosticGARVIDEXCommandsLocal.Name = cbDiagnosticCOMMsg.Text.Trim
            DiagnosticGARVIDEXCommandsLocal.XmitData = tbSendMessage.Text.Trim
            DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = _GARVIDEX.ModelType.ToString
            DiagnosticGARVIDEXCommandsLocal.Valid = True
            DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length - 1) = DiagnosticGARVIDEXCommandsLocal
            Info.DiagnosticCOMCommands_UpdatedFlg = True

            Dim GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx As Integer
            GARVIDEXIdx = -1
            GARVIDEXOffsetOfDUTIdx = -1

            ' Rebuilding the combo also clears its text, and the index out values are not used
            ' here.
            SetupcbDiagnosticCOMMsg(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx)
        End If
    End Sub

    ''' <summary>
    ''' Only Valid entries whose GARVIDEXType exactly equals this control's model string are listed,
    ''' case-sensitively. For a main GARVIDEX each inner loop stops at port 0, so with 2 AVTs per DUT the
    ''' out values end as 1 and 0. For an extra GARVIDEX they end as -1 and 0, or stay -1 when there are
    ''' no ports.
    ''' </summary>
    Public Sub SetupcbDiagnosticCOMMsg(ByRef FoundGARVIDEXIdx As Integer, ByRef FoundGARVIDEXPortIdx As Integer)

        ' Only the list and text are rebuilt here. The index search below does not read the
        ' command array.
        cbDiagnosticCOMMsg.Items.Clear()
        cbDiagnosticCOMMsg.Text = ""

        For i As Integer = 0 To DiagnosticGARVIDEXCommands.Length - 1
            If DiagnosticGARVIDEXCommands(i).Valid = True AndAlso
                    DiagnosticGARVIDEXCommands(i).GARVIDEXType = _GARVIDEX.ModelType.ToString Then
                cbDiagnosticCOMMsg.Items.Add(DiagnosticGARVIDEXCommands(i).Name)
            End If
        Next

        FoundGARVIDEXIdx = -1
        FoundGARVIDEXPortIdx = -1
        If _AVTidx < ClassGARVIDEX.Configuration.GARVIDEXCnt Then
            For GARVIDEXOffsetOfDUTIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                For PortIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfCANPortsPerGARVIDEX - 1
                    FoundGARVIDEXIdx = GARVIDEXOffsetOfDUTIdx : FoundGARVIDEXPortIdx = PortIdx : Exit For
                Next
            Next
            Return
        Else
            Dim GARVIDEXExtraIdx As Integer = _AVTidx - ClassGARVIDEX.Configuration.GARVIDEXCnt
            For PortIdx As Integer = 0 To ClassGARVIDEX.Configuration.NoOfCANPortsPerExtraGARVIDEX - 1
                FoundGARVIDEXIdx = -1 : FoundGARVIDEXPortIdx = PortIdx : Exit For
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the same lookup rule as BtnAdd_Click.
    ''' </summary>
    Private Sub BtnRemove_Click(sender As System.Object, e As System.EventArgs) Handles BtnRemove.Click
        Dim FoundDiagnosticAVTCMDIDX As Integer = -1
        If DiagnosticGARVIDEXCommands.Length > 0 AndAlso cbDiagnosticCOMMsg.Text.Trim.Length > 0 Then
            For i As Integer = 0 To DiagnosticGARVIDEXCommands.Length - 1
                If DiagnosticGARVIDEXCommands(i).Valid = True AndAlso
                        cbDiagnosticCOMMsg.Text.Trim.ToUpper = DiagnosticGARVIDEXCommands(i).Name.ToUpper AndAlso
                        ClassGARVIDEX.Configuration.GARVIDEXModelType.ToString = DiagnosticGARVIDEXCommands(i).GARVIDEXType.ToUpper Then
                    FoundDiagnosticAVTCMDIDX = i
                    Exit For
                End If
            Next
        End If
        ' Removal only marks the entry invalid. It stays in the array, is no longer listed, and is
        ' left out the next time the file is written.
        If FoundDiagnosticAVTCMDIDX >= 0 Then
            DiagnosticGARVIDEXCommands(FoundDiagnosticAVTCMDIDX).Valid = False

            Dim GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx As Integer
            GARVIDEXIdx = -1
            GARVIDEXOffsetOfDUTIdx = -1

            SetupcbDiagnosticCOMMsg(GARVIDEXIdx, GARVIDEXOffsetOfDUTIdx)
            Info.DiagnosticCOMCommands_UpdatedFlg = True
        End If
    End Sub

    Public Function LoadDiagnosticAVTCMDMsgs() As ClassFileHandlerForLogs.FileOpenStatusStruct
        ' Status is set to the step about to run before each risky step. If an exception escapes,
        ' the returned status names the step that failed, either opening or reading, and _Error
        ' holds the exception text.
        Dim BS As ClassFileHandlerForLogs.FileOpenStatusStruct = Nothing
        BS.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Unknown
        BS._Error = ""
        Dim SR As TextReader = Nothing
        Dim TS As Stream = Nothing
        Dim DataLine As String
        Dim CommaDelimitedList() As String
        Dim ErrorList As New List(Of String)
        ' Counts every physical line, including skipped ones, so error messages give the 1-based
        ' line number as it appears in the file.
        Dim ReadLineNo As Integer = Nothing

        Try
            ' The list is emptied first, so a missing or unreadable file leaves no commands rather
            ' than stale ones.
            ReDim DiagnosticGARVIDEXCommands(-1)

            BS.FileName = "DiagnosticAVTCMDMsgs.csv"
            If IO.File.Exists(Application.StartupPath & "\" & BS.FileName) = False Then
                BS.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.DoesNotExist
                Exit Try
            End If

            BS.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.LockedByOtherProcess
            TS = New FileStream(Application.StartupPath & "\" & BS.FileName, FileMode.Open, FileAccess.Read)
            SR = New StreamReader(TS)

            BS.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.UnhandledErrorDuringRead

            Do
                DataLine = SR.ReadLine
                ReadLineNo += 1
                ' In VB, comparing a string with Nothing is also true for an empty line, so blank
                ' lines and end of input are skipped before Substring can fail. Lines starting
                ' with ';' are comments. Continue Do jumps to the Peek test.
                If DataLine = Nothing OrElse DataLine.Substring(0, 1) = ";" Then Continue Do
                CommaDelimitedList = DataLine.Split(","c)
                ' A row must have exactly as many fields as DiagnosticGARVIDEXCommandIndex has names.
                ' No quoting is supported, so a Name containing a comma fails here and goes to the
                ' error list.
                If CommaDelimitedList.Length = System.Enum.GetNames(GetType(DiagnosticGARVIDEXCommandIndex)).Length Then
                    Dim DiagnosticGARVIDEXCommandsLocal As New DiagnosticGARVIDEXCommandStruct
                    ' Field order is Name, transmit data, model type. For example, "GARVIDEX
                    ' Reset,F1 A5,GARVIDEX423" fills those three fields, and the entry becomes
                    ' valid.
                    DiagnosticGARVIDEXCommandsLocal.Name = CommaDelimitedList(0)
                    DiagnosticGARVIDEXCommandsLocal.XmitData = CommaDelimitedList(1)
                    DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = CommaDelimitedList(2)
                    DiagnosticGARVIDEXCommandsLocal.Valid = True
                    ReDim Preserve DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length)
                    DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length - 1) = DiagnosticGARVIDEXCommandsLocal
                Else
                    ErrorList.Add("Error: LineNo: " & ReadLineNo.ToString & " Mismatch column count: Expected: " & System.Enum.GetNames(GetType(DiagnosticGARVIDEXCommandIndex)).Length.ToString & " Line: " & CommaDelimitedList.Length.ToString & " Text: " & DataLine)
                End If
            Loop Until SR.Peek = -1

            ' Good rows are kept even when other rows fail. The bad rows go to a uniquely named
            ' file in the startup folder, which is opened in Notepad, and the status is
            ' ErrorDuringRead.
            If ErrorList.Count > 0 Then
                Dim ErrorFileName As String = ("DiagnosticAVTCMDMsgsErrors_<Guid>.~sv").Replace("<Guid>", TesterCommonFunctions.GetUniqueFileName)
                SaveErrorListToCSVFile(ErrorFileName, ErrorList)
                Process.Start("NotePad.exe", """" & Application.StartupPath & "\" & ErrorFileName & """")
                BS.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.ErrorDuringRead
            Else
                BS.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success
            End If

        Catch ex As Exception
            BS._Error = ex.ToString
        End Try

        ' These run after the Try whether or not it threw, so the file is released on every path.
        If IsNothing(SR) = False Then SR.Close()
        If IsNothing(TS) = False Then TS.Close()

        Return BS

    End Function

    Public Sub SetupDiagnosticAVTCMDMsgsDefault()
        ' This replaces the whole list. Every default is for GARVIDEX423 only.
        ReDim DiagnosticGARVIDEXCommands(-1)
        Dim DiagnosticGARVIDEXCommandsLocal As New DiagnosticGARVIDEXCommandStruct
        DiagnosticGARVIDEXCommandsLocal.Name = "GARVIDEX Reset"
        DiagnosticGARVIDEXCommandsLocal.XmitData = "F1 A5"
        DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423.ToString
        DiagnosticGARVIDEXCommandsLocal.Valid = True
        ' Each default grows the array by one and stores the entry in the new last slot.
        ReDim Preserve DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length)
        DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length - 1) = DiagnosticGARVIDEXCommandsLocal

        DiagnosticGARVIDEXCommandsLocal = New DiagnosticGARVIDEXCommandStruct
        DiagnosticGARVIDEXCommandsLocal.Name = "Request model number"
        DiagnosticGARVIDEXCommandsLocal.XmitData = "B1 03"
        DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423.ToString
        DiagnosticGARVIDEXCommandsLocal.Valid = True
        ReDim Preserve DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length)
        DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length - 1) = DiagnosticGARVIDEXCommandsLocal

        DiagnosticGARVIDEXCommandsLocal = New DiagnosticGARVIDEXCommandStruct
        DiagnosticGARVIDEXCommandsLocal.Name = "Request MAC address"
        DiagnosticGARVIDEXCommandsLocal.XmitData = "B1 04"
        DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423.ToString
        DiagnosticGARVIDEXCommandsLocal.Valid = True
        ReDim Preserve DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length)
        DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length - 1) = DiagnosticGARVIDEXCommandsLocal

        DiagnosticGARVIDEXCommandsLocal = New DiagnosticGARVIDEXCommandStruct
        DiagnosticGARVIDEXCommandsLocal.Name = "Request Netburner firmware version number"
        DiagnosticGARVIDEXCommandsLocal.XmitData = "B1 01"
        DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423.ToString
        DiagnosticGARVIDEXCommandsLocal.Valid = True
        ReDim Preserve DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length)
        DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length - 1) = DiagnosticGARVIDEXCommandsLocal

        DiagnosticGARVIDEXCommandsLocal = New DiagnosticGARVIDEXCommandStruct
        DiagnosticGARVIDEXCommandsLocal.Name = "Request LIN2-7 firmware version number."
        DiagnosticGARVIDEXCommandsLocal.XmitData = "B1 05"
        DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423.ToString
        DiagnosticGARVIDEXCommandsLocal.Valid = True
        ReDim Preserve DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length)
        DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length - 1) = DiagnosticGARVIDEXCommandsLocal

        DiagnosticGARVIDEXCommandsLocal = New DiagnosticGARVIDEXCommandStruct
        DiagnosticGARVIDEXCommandsLocal.Name = "Request CAN2/3 firmware version number."
        DiagnosticGARVIDEXCommandsLocal.XmitData = "B1 07"
        DiagnosticGARVIDEXCommandsLocal.GARVIDEXType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX423.ToString
        DiagnosticGARVIDEXCommandsLocal.Valid = True
        ReDim Preserve DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length)
        DiagnosticGARVIDEXCommands(DiagnosticGARVIDEXCommands.Length - 1) = DiagnosticGARVIDEXCommandsLocal


    End Sub

    Public Sub WriteDiagnosticAVTCMDMsgsDefault()
        Dim Success As Boolean = False
        Dim FW As TextWriter = Nothing
        Dim TS As Stream = Nothing
        Dim DataLine As String
        Dim TmpFileName As String = ""
        Try
            TmpFileName = "DiagnosticAVTCMDMsgs.csv"
            ' Output goes to a '~'-prefixed file beside the real one. The real
            ' DiagnosticAVTCMDMsgs.csv is reached only through the compare call at the end, and
            ' only if every write succeeded.
            TS = New FileStream(Application.StartupPath & "\" & "~" & TmpFileName, FileMode.Create, FileAccess.Write)
            FW = New StreamWriter(TS)

            ' Every header line starts with ';', so LoadDiagnosticAVTCMDMsgs skips all of them
            ' when it reads the file back.
            DataLine = ";Name,Transmit Data,GARVIDEXType"
            FW.WriteLine(DataLine)
            DataLine = ";"
            FW.WriteLine(DataLine)
            DataLine = ";This file contains the list of Diagnostic COM Messages that are selectable in the Diagnostic COM Control"
            FW.WriteLine(DataLine)
            DataLine = ";"
            FW.WriteLine(DataLine)
            DataLine = ";The records are formatted as follows (separated by commas):"
            FW.WriteLine(DataLine)
            DataLine = ";Name,Transmit Data,GARVIDEXType"
            FW.WriteLine(DataLine)
            DataLine = ";"
            FW.WriteLine(DataLine)
            DataLine = ";  Note: Tranmit Data: 16 bit Hex numbers separated by spaces ie. 00 11 22 33 etc."
            FW.WriteLine(DataLine)
            DataLine = ";"
            FW.WriteLine(DataLine)
            DataLine = ";  Example:"
            FW.WriteLine(DataLine)
            DataLine = ";"
            FW.WriteLine(DataLine)
            DataLine = ";Request firmware version number and sub-version numbers,B1 01,GARVIDEX853"
            FW.WriteLine(DataLine)
            DataLine = ";"
            FW.WriteLine(DataLine)

            DataLine = ";"
            DataLine = ";Name,Transmit Data,GARVIDEXType"
            FW.WriteLine(DataLine)

            For i As Integer = 0 To DiagnosticGARVIDEXCommands.Length - 1
                ' Entries removed with BtnRemove are dropped here, so they do not come back on the
                ' next load.
                If DiagnosticGARVIDEXCommands(i).Valid = False Then Continue For
                ' Fields are joined with bare commas and no quoting, so a name that contains a
                ' comma would fail the column-count check on reload.
                DataLine = DiagnosticGARVIDEXCommands(i).Name & "," &
                           DiagnosticGARVIDEXCommands(i).XmitData & "," &
                           DiagnosticGARVIDEXCommands(i).GARVIDEXType
                FW.WriteLine(DataLine)
            Next

            Success = True
        Catch ex As Exception

        End Try

        ' Writer and stream are closed before the compare step, so the temp file is fully flushed
        ' and unlocked when it is read.
        If IsNothing(FW) = False Then FW.Close()
        If IsNothing(TS) = False Then TS.Close()

        If Success = True Then
            Dim PrevFileName As String = Application.StartupPath & "\" & "~" & TmpFileName
            Dim NewFileName As String = Application.StartupPath & "\" & TmpFileName
            Dim Content As TestForm.PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct = Nothing
            CompareIfFilesContentsAreTheSameAndSaveIfNot(PrevFileName, NewFileName, Content)
        End If
    End Sub

#Region "File Name Variables"
#End Region

#Region "Diagnostic COM Messages ToolBar"
    Private Sub btnInitializeGARVIDEX_Click(sender As System.Object, e As System.EventArgs) Handles btnInitializeGARVIDEX.Click
        SendInitializeGARVIDEX()
    End Sub

    Public Sub SendInitializeGARVIDEX()
        ' Only main AVTs are initialized here. The flag is acted on elsewhere, and an extra GARVIDEX
        ' index does nothing.
        If _AVTidx >= 0 AndAlso _AVTidx < ClassGARVIDEX.Configuration.GARVIDEXCnt Then
            ' This uses _GARVIDEXOffsetOfDUTIdx, while the traffic thread walks every offset of
            ' the DUT.
            ClassGARVIDEX.Configuration.GARVIDEX(_AVTidx, _GARVIDEXOffsetOfDUTIdx).SendInitializeFlg = True
        End If
    End Sub

    Private Sub cbClear_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbClear.CheckedChanged
        ' The checkbox acts as a push button. Unchecking it raises CheckedChanged again with
        ' Checked False, and that second call does nothing.
        If cbClear.Checked = True Then
            ClearDisplayAVTCMDMessageTrafficQueue()
            cbClear.CheckState = CheckState.Unchecked
            ' The queue is cleared before the grid, so rows already waiting are not drawn into the
            ' emptied sheet.
            InitDisplayCOMSpreadRowsToZero()
        End If
    End Sub

#End Region

#Region "Send Message ToolBar"

    Private Sub tbSendMessage_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles tbSendMessage.KeyPress
        ' Enter sends the typed message. Any other key puts the box back to its normal colour,
        ' which removes the status colour left by the previous send.
        If e.KeyChar = vbCr Then
            BtnSendCommand()
        Else
            Me.tbSendMessage.BackColor = TesterParameters.TextNormal
        End If
    End Sub

#End Region

#Region "DWN File ToolBar"

    Private Sub btnBrowseDwnFile_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowseDwnFile.Click
        'Opens an Open File Dialog Box 
        Dim d As New OpenFileDialog
        ' If the check or folder creation throws, the dialog still opens, with whatever folder
        ' value Info holds.
        Try
            ' Make sure the folder is present
            If Directory.Exists(Info.AVTDWNFileFolder) = False Then
                Info.AVTDWNFileFolder = Application.StartupPath & "\AVTdwnFiles"
                Directory.CreateDirectory(Info.AVTDWNFileFolder)
            End If
        Catch ex As Exception
        End Try
        d.Title = "Select DWN File"
        d.InitialDirectory = Info.AVTDWNFileFolder
        d.Filter = "DWN (*.dwn) | *.dwn"
        d.FileName = ""
        d.CheckFileExists = True
        d.Multiselect = False

        If d.ShowDialog = DialogResult.OK Then
            tbDwnFilename.Text = d.FileName
            ' The chosen folder is remembered, so the next browse starts there.
            Info.AVTDWNFileFolder = System.IO.Path.GetDirectoryName(d.FileName)
            tbDwnFilename.BackColor = TesterParameters.TextNormal
            ' The file is loaded at once as a check. A load that does not succeed only colours the
            ' box as a warning, and nothing is sent.
            Dim FileStatusLocal As ClassFileHandlerForLogs.FileOpenStatusStruct = LoadDWNFile(tbDwnFilename.Text)
            If FileStatusLocal.Status <> ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success Then
                tbDwnFilename.BackColor = TesterParameters.TextWarning
            End If
        End If
    End Sub

    Private Sub btnSendDwnFile_Click(sender As System.Object, e As System.EventArgs) Handles btnSendDwnFile.Click
        If System.IO.File.Exists(tbDwnFilename.Text) Then
            ' The file is loaded again at send time, so edits made since browsing are picked up.
            ' Commands are queued only if this load succeeds.
            Dim FileStatusLocal As ClassFileHandlerForLogs.FileOpenStatusStruct = LoadDWNFile(tbDwnFilename.Text)

            If FileStatusLocal.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success Then
                tbDwnFilename.BackColor = TesterParameters.TextGood
                SendDWNFile()
            Else
                tbDwnFilename.BackColor = TesterParameters.TextWarning
            End If
        Else
            tbDwnFilename.BackColor = TesterParameters.TextWarning
        End If
    End Sub

    Public Sub SendDWNFile()
        ' Does nothing when no download commands are loaded.
        If DWNFileCommands.Count > 0 Then
            Dim FuncName As String = "SendDWNFile"
            Dim Bytes() As Byte = Nothing
            Dim NoOfBytes As Integer = 0
            Dim GARVIDEX_CommandContent As New ClassGARVIDEX.GARVIDEX_CommandContentStruct
            ' This ErrorCode object is reused for every command. Its Code and Message are
            ' overwritten for each line before it is passed to the unit's queue.
            Dim ErrorCode As New ClassGARVIDEX.ErrorCode With {.SubRoutine = FuncName, .MessageFormat = "Error: GARVIDEX CAN CMD: {0}", .Code = ClassGARVIDEX.GARVIDEXErrorCodes.CAN_Comm_Err_Master, .Message = ""}
            Dim ClassCOMMessage As New ClassGARVIDEX.ClassCOMMessage(_AVTidx)
            Dim AVTPIParam As New ClassGARVIDEX.GARVIDEXParametersStruct
            AVTPIParam.Initialize(_AVTidx)
            ' Download commands are always queued as GARVIDEX853, whatever model this control shows.
            AVTPIParam.ModelType = ClassGARVIDEX.GARVIDEXModelTypes.GARVIDEX853
            ' For example, with GARVIDEXCnt 4 and _AVTidx 5, Idx becomes 1 and the offset -1,
            ' which routes the commands to GARVIDEXExtra(1).
            If _AVTidx >= ClassGARVIDEX.Configuration.GARVIDEXCnt Then
                AVTPIParam.Idx = _AVTidx - ClassGARVIDEX.Configuration.GARVIDEXCnt
                AVTPIParam.OffsetOfDUTIdx = -1
            Else
                ' Main units always receive download commands on offset 0, whatever offset this
                ' control shows.
                AVTPIParam.OffsetOfDUTIdx = 0
            End If
            GARVIDEX_CommandContent.ModelTypes = "GARVIDEX853"
            For i As Integer = 0 To DWNFileCommands.Count - 1
                GARVIDEX_CommandContent.CommandString = DWNFileCommands(i).XmitData
                GARVIDEX_CommandContent.CommandType = ClassGARVIDEX.CommandTypes._String
                GARVIDEX_CommandContent.ModelTypes = "GARVIDEX843,GARVIDEX853,GARVIDEX423"
                GARVIDEX_CommandContent.ReplaceNames = ""
                GARVIDEX_CommandContent.ReplaceNamesValues = ""
                ' Normalises the hex text. For example, "0x1F 0xA5" becomes "1FA5".
                Dim DataContent As String = GARVIDEX_CommandContent.CommandString.ToUpper.Replace("0X", "").Replace(" ", "").Replace(ControlChars.Tab, "")
                ' Floating and integer halves are equal only for even lengths. "1FA5" (4 chars) is
                ' sent as 2 bytes, but a 5-char or empty string is skipped without any error.
                If DataContent.Length > 0 AndAlso DataContent.Length / 2 = DataContent.Length \ 2 Then
                    ConvertHexStringToBytes(DataContent, Bytes)
                    NoOfBytes = Bytes.Count
                    ' The code and message describe this command, so a failure reported through
                    ' this ErrorCode names the unit indices, the line's description and the
                    ' original text.
                    ErrorCode.Code = ClassGARVIDEX.GARVIDEXErrorCodes.CAN_BadArgument
                    ErrorCode.Message = "GARVIDEX.Idx: " & AVTPIParam.Idx.ToString & " GARVIDEX.OffsetOfDUTIdx: " & AVTPIParam.OffsetOfDUTIdx.ToString &
                                        " Description: " & DWNFileCommands(i).Description & " DataContent: " & GARVIDEX_CommandContent.CommandString
                    If AVTPIParam.Idx >= 0 AndAlso AVTPIParam.OffsetOfDUTIdx >= 0 Then
                        ClassGARVIDEX.Configuration.GARVIDEX(AVTPIParam.Idx, AVTPIParam.OffsetOfDUTIdx).AddToCommandsToSend(AVTPIParam, Bytes, NoOfBytes, DWNFileCommands(i).Description, ErrorCode, 0)
                    ElseIf ClassGARVIDEX.Configuration.GARVIDEXExtraCnt > 0 AndAlso AVTPIParam.Idx >= 0 AndAlso AVTPIParam.OffsetOfDUTIdx = -1 Then
                        ClassGARVIDEX.Configuration.GARVIDEXExtra(AVTPIParam.Idx).AddToCommandsToSend(AVTPIParam, Bytes, NoOfBytes, DWNFileCommands(i).Description, ErrorCode, 0)
                    End If
                End If
            Next
            ' Raised once, after every line of the file has been queued, rather than once per
            ' command.
            ClassGARVIDEX.Configuration.NetworkStateChangedFlg = True
        End If
    End Sub
#End Region

End Class
