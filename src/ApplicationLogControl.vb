' Shows a running application log in a FarPoint Spread grid and appends each entry to a CSV file
' in an ApplicationLog folder under the startup path. PutDataApplicationLog is the entry point,
' and it marshals itself onto the UI thread. InitApplicationLog starts a new file and clears the
' grid when no file name is set yet or the row count reaches the limit. The menu can load an older
' CSV into the same grid through OpenCSVFile and PutCSVLineToSpread. While such a file is shown,
' new entries still go to disk but not to the grid, and Close reloads the current file to bring
' the live view back.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Public Class ApplicationLogControl

    ''' <summary>
    ''' The order of the members matters: each value is used as an index into AppLogErrorColors, and
    ''' InitApplicationLogLegends lists them in this order.
    ''' </summary>
    Public Enum AppLogErrorType
        Program
        Controls
        File
        Limits
    End Enum

    ''' <summary>
    ''' A fresh array is built on each read. Each name is handed to Color.FromName, and the index
    ''' lines up with AppLogErrorType, so File (2) maps to "Orange".
    ''' </summary>
    Public ReadOnly Property AppLogErrorColors As String()
        Get
            Return {"LightBlue", "Violet", "Orange", "LightPink"}
        End Get
    End Property

    Const AppLogCurrentFile As String = "Current File : "
    Const AppLogFileNamePrefix As String = "AppLog_"
    Const AppLoglblFileNameTop As Integer = 28
    Const AppLoglblFileNameLeft As Integer = 10
    Const AppLoglblFileNameWidth As Integer = 100
    Const AppLogFileNameTop As Integer = 28
    Const AppLogLegendsHeight As Integer = 24
    Const AppLogLegendsTop As Integer = 0
    ''' <summary>
    ''' Height given to every grid row when InitApplicationLog starts a new log file.
    ''' </summary>
    Const AppRowHeight As Integer = 32
    ''' <summary>
    ''' When CurrentApplicationLogRow reaches this count, the next entry starts a new timestamped
    ''' file and clears the grid.
    ''' </summary>
    Const ApplicationLogRowsMax As Integer = 30000

    ''' <summary>
    ''' Next grid row for live entries. It is also the count of entries written since the current
    ''' file was started, because PutDataApplicationLog increments it even when the grid is showing
    ''' another file.
    ''' </summary>
    Dim CurrentApplicationLogRow As Integer
    Dim CurrentApplicationLogFileName As String = ""
    Private _InitApplicationLogErrorCode As Integer = 0
    ''' <summary>
    ''' Next grid row for lines read back from a CSV file. InitApplicationLogSpreadSheet resets it
    ''' to zero.
    ''' </summary>
    Dim ViewApplicationLogRow As Integer
    ''' <summary>
    ''' Shared lock object for the flag and error-code properties below.
    ''' </summary>
    Private SyncRoot As Object = New Object

    Public Property AppFormLoadedFlg As Boolean
        Get
            SyncLock SyncRoot
                Return _AppFormLoadedFlg
            End SyncLock
        End Get
        Set(value As Boolean)
            SyncLock SyncRoot
                _AppFormLoadedFlg = value
            End SyncLock
        End Set
    End Property
    Private _AppFormLoadedFlg As Boolean = False

    Public Property resizeFlg As Boolean
        Get
            SyncLock SyncRoot
                Return _resizeFlg
            End SyncLock
        End Get
        Set(value As Boolean)
            SyncLock SyncRoot
                _resizeFlg = value
            End SyncLock
        End Set
    End Property
    Private _resizeFlg As Boolean = False

    Public ReadOnly Property InitApplicationLogErrorCode() As Integer
        Get
            SyncLock SyncRoot
                Return _InitApplicationLogErrorCode
            End SyncLock
        End Get

    End Property

    ''' <summary>
    ''' AppFormLoadedFlg is set only after the legend and label are ready, so any Resize raised
    ''' during construction is ignored by the resize handler.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()


        InitApplicationLogLegends()
        ' An empty label means the grid shows the live log, which is the condition
        ' PutDataApplicationLog checks before writing rows.
        AppLogFilenameLoaded.Text = ""
        ' Add any initialization after the InitializeComponent() call.
        Me.MenuStrip_AppLog.BackColor = TesterParameters.Control
        AppFormLoadedFlg = True
        Reload(False)

    End Sub

    Public Sub Reload(ReloadFlg As Boolean)

    End Sub
    ''' <summary>
    ''' Builds a row of labels in pApplicationLogLegend: a plain "Legend :" caption, then one
    ''' coloured, bordered label per AppLogErrorType, placed left to right. Each label is first
    ''' auto-sized to measure its text, then fixed at that width plus 20, and the next label starts
    ''' where the previous one ends. The Controls.Item(iIndx) lookup finds the new label only if the
    ''' panel starts out empty.
    ''' </summary>
    Sub InitApplicationLogLegends()
        Dim iIndx As Integer
        Dim LabelWidth As Integer = 0
        Dim WorkingLabel = New Label
        Dim ErrorTypeArray As String() = System.Enum.GetNames(GetType(AppLogErrorType))

        Dim SpacingWidth As Integer = 20
        Dim PreviousControlWidth As Integer = 0
        Dim PreviousControlLeft As Integer = 0

        PreviousControlWidth = 68
        PreviousControlLeft = 0

        ' The loop runs to Length, not Length - 1, because index 0 is the caption and indexes 1 to
        ' Length are the enum names shifted by one.
        For iIndx = 0 To ErrorTypeArray.Length

            pApplicationLogLegend.Controls.Add(New Label())
            WorkingLabel = pApplicationLogLegend.Controls.Item(iIndx)
            If iIndx = 0 Then
                WorkingLabel.AutoSize = True
                WorkingLabel.Font = New Font("MS Sans Serif", 8.25, FontStyle.Regular)
                WorkingLabel.Text = "Legend :"
                WorkingLabel.BorderStyle = Windows.Forms.BorderStyle.None
                WorkingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                WorkingLabel.Height = AppLogLegendsHeight
                WorkingLabel.Top = AppLogLegendsTop

                LabelWidth = WorkingLabel.Width
                WorkingLabel.AutoSize = False
                WorkingLabel.Width = LabelWidth + SpacingWidth
                WorkingLabel.Left = PreviousControlLeft
                WorkingLabel.Dock = DockStyle.None

                PreviousControlWidth = WorkingLabel.Width
                PreviousControlLeft = WorkingLabel.Left
            Else

                WorkingLabel.AutoSize = True
                WorkingLabel.Font = New Font("MS Sans Serif", 10, FontStyle.Regular)
                WorkingLabel.Text = ErrorTypeArray(iIndx - 1)

                WorkingLabel.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
                WorkingLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
                WorkingLabel.Height = AppLogLegendsHeight
                WorkingLabel.Top = AppLogLegendsTop
                LabelWidth = WorkingLabel.Width
                WorkingLabel.AutoSize = False
                WorkingLabel.Width = LabelWidth + SpacingWidth
                WorkingLabel.Left = PreviousControlLeft + PreviousControlWidth
                PreviousControlWidth = WorkingLabel.Width
                PreviousControlLeft = WorkingLabel.Left
                ' Uses iIndx - 1 for the same reason as the text, so each legend colour matches
                ' the one PutDataApplicationLog applies for that type.
                WorkingLabel.BackColor = Color.FromName(AppLogErrorColors(iIndx - 1))

                WorkingLabel.Dock = DockStyle.None

            End If
        Next iIndx
    End Sub
    ''' <summary>
    ''' Clears and formats the grid without any rotation check and resets the viewer row counter.
    ''' OpenCSVFile calls it before filling the grid from a file, so the live rows already in the
    ''' grid are dropped until Close reloads them from disk.
    ''' </summary>
    Sub InitApplicationLogSpreadSheet()

        Dim sif As New StyleInfo()
        Dim iIndx As Integer

        ' The default style is read before the clear, given a new font, and written back once the
        ' column count is set.
        sif = ApplicationLogSpread.Sheets(0).GetStyleInfo(-1, -1)
        sif.Font = New Font("MS Sans Serif", 8, FontStyle.Regular)
        ApplicationLogSpread.Sheets(0).ClearRange(0, 0, ApplicationLogSpread.Sheets(0).Rows.Count, ApplicationLogSpread.Sheets(0).Columns.Count, True)
        For iIndx = 0 To ApplicationLogSpread.Sheets(0).Rows.Count - 1
            ApplicationLogSpread.Sheets(0).Rows(iIndx).BackColor = Color.White
        Next iIndx


        ApplicationLogSpread.Sheets(0).ColumnCount = 4

        ApplicationLogSpread.Sheets(0).SetStyleInfo(-1, -1, sif)

        ApplicationLogSpread.Sheets(0).ColumnHeaderRowCount = 1
        ApplicationLogSpread.Sheets(0).ColumnHeader.Visible = True
        ApplicationLogSpread.Sheets(0).ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        ApplicationLogSpread.Sheets(0).RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
        ApplicationLogSpread.Sheets(0).RowHeader.Columns(0).BackColor = TesterParameters.ControlLight

        ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(0).Label = "Time"
        ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(1).Label = "Error Code"
        ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(2).Label = "Subroutine"
        ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(3).Label = "Message"
        For iIndx = 0 To ApplicationLogSpread.Sheets(0).ColumnCount - 1
            ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(iIndx).Font = New Font("MS Sans Serif", 8, FontStyle.Bold)
            ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(iIndx).BackColor = TesterParameters.ControlLight
        Next iIndx

        SetupColumnWidths()

        ' The next line read from a file goes to the first row.
        ViewApplicationLogRow = 0

    End Sub

    ''' <summary>
    ''' Rotation point for the live log. When no file name is set yet or the row limit is reached,
    ''' it builds a new timestamped file name, clears and restyles the grid, and restarts the row
    ''' counter. Otherwise it does nothing, so calling it before every entry is cheap.
    ''' </summary>
    Sub InitApplicationLog()

        Dim sif As New StyleInfo()
        Dim iIndx As Integer
        Dim wRow As Row

        If ((CurrentApplicationLogFileName = "") OrElse (CurrentApplicationLogRow >= ApplicationLogRowsMax)) Then

            ' The name only is fixed here; SaveApplicationLogData creates the file and its header
            ' on the first write.
            CurrentApplicationLogFileName = Application.StartupPath + "\ApplicationLog\" + AppLogFileNamePrefix + Format(Now, "yyyy-MM-dd_HHmmss") + ".csv"
            sif = ApplicationLogSpread.Sheets(0).GetStyleInfo(-1, -1)
            sif.Font = New Font("MS Sans Serif", 8, FontStyle.Regular)
            ApplicationLogSpread.Sheets(0).ClearRange(0, 0, ApplicationLogSpread.Sheets(0).Rows.Count, ApplicationLogSpread.Sheets(0).Columns.Count, True)

            For iIndx = 0 To ApplicationLogSpread.Sheets(0).Rows.Count - 1
                wRow = ApplicationLogSpread.Sheets(0).Rows(iIndx)
                wRow.BackColor = Color.White
                wRow.Height = AppRowHeight
            Next iIndx

            ApplicationLogSpread.Sheets(0).ColumnCount = 4

            ApplicationLogSpread.Sheets(0).SetStyleInfo(-1, -1, sif)

            ApplicationLogSpread.Sheets(0).ColumnHeaderRowCount = 1
            ApplicationLogSpread.Sheets(0).ColumnHeader.Visible = True
            ApplicationLogSpread.Sheets(0).ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
            ApplicationLogSpread.Sheets(0).RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Off
            ApplicationLogSpread.Sheets(0).RowHeader.Columns(0).BackColor = TesterParameters.ControlLight

            ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(0).Label = "Time"
            ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(1).Label = "Error Code"
            ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(2).Label = "Subroutine"
            ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(3).Label = "Message"
            For iIndx = 0 To ApplicationLogSpread.Sheets(0).ColumnCount - 1
                ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(iIndx).Font = New Font("MS Sans Serif", 8, FontStyle.Bold)
                ApplicationLogSpread.Sheets(0).ColumnHeader.Columns(iIndx).BackColor = TesterParameters.ControlLight
            Next iIndx

            SetupColumnWidths()

            ' Resetting to zero makes the next entry the first row of both the grid and the new
            ' file.
            CurrentApplicationLogRow = 0

        End If
    End Sub
    ''' <summary>
    ''' The first three columns take a fixed 400 pixels. The Message column fills the grandparent's
    ''' width minus 475, or minus 400 when that width is between 402 and 475. At 401 or below it
    ''' keeps its current width. For example, a width of 1000 gives 525 and a width of 450 gives 50.
    ''' </summary>
    Sub SetupColumnWidths()
        Dim col As Column

        col = ApplicationLogSpread.Sheets(0).Columns(0)
        col.Width = 120
        col = ApplicationLogSpread.Sheets(0).Columns(1)
        col.Width = 100
        col = ApplicationLogSpread.Sheets(0).Columns(2)
        col.Width = 180
        col = ApplicationLogSpread.Sheets(0).Columns(3)
        Try
            If Me.Parent.Parent.Width > 475 Then
                col.Width = Me.Parent.Parent.Width - 475
            Else
                If Me.Parent.Parent.Width > 401 Then
                    col.Width = Me.Parent.Parent.Width - 400
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Signature used to re-enter PutDataApplicationLog on the UI thread through Control.Invoke.
    ''' </summary>
    Delegate Sub dPutDataApplicationLog(ByVal ErrorCode As Integer, ByVal SubRoutine As String, ByVal Message As String)
    ''' <summary>
    ''' Adds one log entry. Off the UI thread it calls itself again through Invoke and waits, and
    ''' any exception from that call is swallowed. On the UI thread it rotates the file if needed,
    ''' fills the next grid row when no other file is being viewed, appends the entry to the CSV
    ''' file, and then advances the row counter.
    ''' </summary>
    Sub PutDataApplicationLog(ByVal ErrorCode As Integer, ByVal SubRoutine As String, ByVal Message As String)
        If Me.InvokeRequired Then
            Dim d As New dPutDataApplicationLog(AddressOf PutDataApplicationLog)
            Try
                Me.Invoke(d, New Object() {ErrorCode, SubRoutine, Message})
            Catch ex As Exception

            End Try

        Else
            Dim TDStamp As String
            Dim tTxt As TextCellType = New TextCellType
            Dim tCell As Cell
            Dim Col As Integer = -1
            Dim WorkingRow As Row

            TDStamp = Format(Now, "yyyy-MM-dd HH:mm:ss")

            ' This must run before the row index is used, because a rotation resets
            ' CurrentApplicationLogRow and clears the grid.
            InitApplicationLog()

            If AppLogFilenameLoaded.Text = "" Then

                ' Grows the grid in blocks. For example, with RowCount 100 and row 100, it adds
                ' 100 - 100 + 50 = 50 rows, giving 150.
                If CurrentApplicationLogRow >= ApplicationLogSpread.Sheets(0).RowCount Then
                    ApplicationLogSpread.Sheets(0).AddRows(ApplicationLogSpread.Sheets(0).RowCount, CurrentApplicationLogRow - ApplicationLogSpread.Sheets(0).RowCount + 50)
                End If

                Col += 1
                tCell = ApplicationLogSpread.Sheets(0).Cells(CurrentApplicationLogRow, Col)
                tCell.CellType = tTxt
                ApplicationLogSpread.Sheets(0).Cells(CurrentApplicationLogRow, Col).CellType = tCell.CellType
                ApplicationLogSpread.Sheets(0).SetText(CurrentApplicationLogRow, Col, TDStamp)
                Col += 1
                tCell = ApplicationLogSpread.Sheets(0).Cells(CurrentApplicationLogRow, Col)
                tCell.CellType = tTxt
                ApplicationLogSpread.Sheets(0).Cells(CurrentApplicationLogRow, Col).CellType = tCell.CellType
                ' Str puts a leading space before non-negative numbers, so Trim is needed. For
                ' example, 5 becomes " 5", then "5".
                ApplicationLogSpread.Sheets(0).SetText(CurrentApplicationLogRow, Col, Trim(Str(ErrorCode)))
                Col += 1
                tCell = ApplicationLogSpread.Sheets(0).Cells(CurrentApplicationLogRow, Col)
                tCell.CellType = tTxt
                ApplicationLogSpread.Sheets(0).Cells(CurrentApplicationLogRow, Col).CellType = tCell.CellType
                ApplicationLogSpread.Sheets(0).SetText(CurrentApplicationLogRow, Col, SubRoutine)
                Col += 1
                tCell = ApplicationLogSpread.Sheets(0).Cells(CurrentApplicationLogRow, Col)
                tCell.CellType = tTxt
                ApplicationLogSpread.Sheets(0).Cells(CurrentApplicationLogRow, Col).CellType = tCell.CellType
                ApplicationLogSpread.Sheets(0).SetText(CurrentApplicationLogRow, Col,
                                                    Message.Replace(vbCrLf, "|").Replace(vbCr, "|").Replace(vbLf, "|").Replace(",", "|"))
                WorkingRow = ApplicationLogSpread.Sheets(0).Rows(CurrentApplicationLogRow)
                ' Colour bands: -1000 to -1999 File, -2000 to -3999 Controls, -9000 to -9999 or
                ' 1001 and up Program, -4000 to -4999 Limits. Other codes leave the row white. For
                ' example, -1500 is File, index 2, which is "Orange".
                If ErrorCode <= -1000 And ErrorCode >= -1999 Then
                    WorkingRow.BackColor = Color.FromName(AppLogErrorColors(AppLogErrorType.File))
                ElseIf ErrorCode <= -2000 And ErrorCode >= -3999 Then
                    WorkingRow.BackColor = Color.FromName(AppLogErrorColors(AppLogErrorType.Controls))
                ElseIf ((ErrorCode <= -9000 And ErrorCode >= -9999) OrElse (ErrorCode >= 1001)) Then
                    WorkingRow.BackColor = Color.FromName(AppLogErrorColors(AppLogErrorType.Program))
                ElseIf ErrorCode <= -4000 And ErrorCode >= -4999 Then
                    WorkingRow.BackColor = Color.FromName(AppLogErrorColors(AppLogErrorType.Limits))
                End If

            End If

            ' For the file copy, the same characters become ";". This keeps every data line at
            ' exactly three commas, which is what PutCSVLineToSpread relies on to split the four
            ' fields.
            SaveApplicationLogData(TDStamp, ErrorCode, SubRoutine, Message.Replace(vbCrLf, ";").Replace(vbCr, ";").Replace(vbLf, ";").Replace(",", ";"))
            CurrentApplicationLogRow += 1
        End If


    End Sub

    ''' <summary>
    ''' Appends one entry to the current CSV file, creating the folder and the header line first
    ''' when needed. Failures of any kind are swallowed, so logging never throws back to the caller.
    ''' </summary>
    Sub SaveApplicationLogData(TDStamp As String, ErrorCode As Integer, Subroutine As String, Message As String)
        Dim sw As IO.TextWriter = Nothing
        Dim fs As IO.Stream = Nothing
        Dim tLine As String

        Try
            Try
                If Not IO.Directory.Exists(Application.StartupPath + "\ApplicationLog") Then
                    IO.Directory.CreateDirectory(Application.StartupPath + "\ApplicationLog")
                End If
            Catch ex As Exception
                ' If an exception occurs, this source will not be able to be created. Do not put this exception
                ' into the application log, of course

            End Try

            'create the file

            If Not IO.File.Exists(CurrentApplicationLogFileName) Then
                ' Append mode creates the missing file. The header goes through this writer, which
                ' is closed before the data line is written.
                fs = New System.IO.FileStream(CurrentApplicationLogFileName, IO.FileMode.Append, IO.FileAccess.Write)
                sw = New System.IO.StreamWriter(fs)
                tLine = "Time,Error Code,Subroutine,Message"
                sw.WriteLine(tLine)
            End If

            ' An entry whose code equals InitApplicationLogErrorCode writes no data row; at most
            ' it creates the file with its header.
            If ErrorCode = InitApplicationLogErrorCode Then
            Else
                If Not IsNothing(sw) Then
                    sw.Close()
                End If
                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                ' The file is reopened for each entry and closed after the Try, so no handle stays
                ' open between entries.
                fs = New System.IO.FileStream(CurrentApplicationLogFileName, IO.FileMode.Append, IO.FileAccess.Write)
                sw = New System.IO.StreamWriter(fs)
                tLine = TDStamp + "," + Trim(Str(ErrorCode)) + "," + Subroutine + "," + Message
                sw.WriteLine(tLine)
            End If

        Catch ex As Exception
        End Try
        If Not IsNothing(sw) Then
            sw.Close()
        End If
        If Not IsNothing(fs) Then
            fs.Close()
        End If

    End Sub

    ''' <summary>
    ''' Loads a saved log into the grid and returns True on success. A missing file returns False
    ''' with no message. A bad line or an exception shows an error box and returns False, and the
    ''' rows read before the failure remain in the grid.
    ''' </summary>
    Private Function OpenCSVFile(Filename As String) As Boolean

        Dim Status As Boolean = False

        Dim fs As IO.Stream = Nothing
        Dim sr As IO.TextReader = Nothing
        Dim tLine As String
        Dim hLine As String
        Dim ErrorMessage As String = ""
        Dim ErrorTitle As String = ""

        Try

            If Not IO.File.Exists(Filename) Then
                ' file does not exist
                Exit Try
            End If
            InitApplicationLogSpreadSheet()

            fs = New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)
            sr = New System.IO.StreamReader(fs)
            ' The first line is read and discarded because it is the header.
            tLine = sr.ReadLine

            Do
                hLine = sr.ReadLine()
                ' Empty lines are skipped, since in Visual Basic an empty string compares equal to
                ' vbNullString.
                If Not hLine = vbNullString Then
                    If Not PutCSVLineToSpread(hLine) Then

                        ErrorTitle = "Error: File Format!"
                        ErrorMessage = ("The file : " + Filename + " is not formatted correctly" + Environment.NewLine) + "for this viewer."
                        Exit Try

                    End If

                End If

            Loop While sr.Peek() <> -1

            Status = True
        Catch ex As Exception
            ErrorTitle = "Error: Exception"
            ErrorMessage = TesterCommonFunctions.ExceptionToString(ex)
            Status = False
        End Try

        If Not IsNothing(sr) Then
            sr.Close()
        End If

        If Not IsNothing(fs) Then
            fs.Close()
        End If

        If ErrorMessage.Length > 0 Then
            MessageBox.Show(ErrorMessage, ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return Status
    End Function

    ''' <summary>
    ''' Splits one saved line into Time, Error Code, Subroutine and Message and colours the row as
    ''' the live log does. A line with no comma after its first character is treated as a
    ''' continuation and appended to the Message of the previous row, with a line break. Any parse
    ''' failure returns False.
    ''' </summary>
    Private Function PutCSVLineToSpread(hLine As String) As Boolean
        Dim tstart As Integer = 0
        Dim tColumn As Integer = -1
        Dim tTxt As TextCellType = New TextCellType
        Dim tCell As Cell
        Dim WorkingRow As Row
        Dim EndBracket As Integer = -1
        Dim iErrorCode As Integer

        If ViewApplicationLogRow >= ApplicationLogSpread.Sheets(0).RowCount Then
            ApplicationLogSpread.Sheets(0).AddRows(ApplicationLogSpread.Sheets(0).RowCount, 50)
        End If

        ' The search starts at tstart + 1, so a comma in the very first position does not end a
        ' field. For example, in "t,-1500,Load,bad file" the commas at 1, 7 and 12 give "t",
        ' "-1500", "Load" and "bad file".
        EndBracket = hLine.IndexOf(",", tstart + 1)

        If EndBracket = -1 Then
            hLine = ApplicationLogSpread.Sheets(0).GetText(ViewApplicationLogRow - 1, 3) + Environment.NewLine + hLine
            ApplicationLogSpread.Sheets(0).SetText(ViewApplicationLogRow - 1, 3, hLine)
        Else
            Try
                EndBracket = hLine.IndexOf(",", tstart + 1)
                tColumn += 1
                tCell = ApplicationLogSpread.Sheets(0).Cells(ViewApplicationLogRow, tColumn)
                tCell.CellType = tTxt
                ApplicationLogSpread.Sheets(0).Cells(ViewApplicationLogRow, tColumn).CellType = tCell.CellType
                ApplicationLogSpread.Sheets(0).SetText(ViewApplicationLogRow, tColumn, hLine.Substring(tstart, EndBracket - tstart))
                tstart = EndBracket + 1

                EndBracket = hLine.IndexOf(",", tstart + 1)
                ' Val reads the leading number, and Convert.ToInt16 throws for codes outside
                ' -32768 to 32767. The Catch below then turns that into a format error for the
                ' whole file.
                iErrorCode = Convert.ToInt16(Val(hLine.Substring(tstart, EndBracket - tstart)))
                tColumn += 1
                tCell = ApplicationLogSpread.Sheets(0).Cells(ViewApplicationLogRow, tColumn)
                tCell.CellType = tTxt
                ApplicationLogSpread.Sheets(0).Cells(ViewApplicationLogRow, tColumn).CellType = tCell.CellType
                ApplicationLogSpread.Sheets(0).SetText(ViewApplicationLogRow, tColumn, hLine.Substring(tstart, EndBracket - tstart))
                tstart = EndBracket + 1

                EndBracket = hLine.IndexOf(",", tstart + 1)
                tColumn += 1
                tCell = ApplicationLogSpread.Sheets(0).Cells(ViewApplicationLogRow, tColumn)
                tCell.CellType = tTxt
                ApplicationLogSpread.Sheets(0).Cells(ViewApplicationLogRow, tColumn).CellType = tCell.CellType
                ApplicationLogSpread.Sheets(0).SetText(ViewApplicationLogRow, tColumn, hLine.Substring(tstart, EndBracket - tstart))
                tstart = EndBracket + 1

                tColumn += 1
                tCell = ApplicationLogSpread.Sheets(0).Cells(ViewApplicationLogRow, tColumn)
                tCell.CellType = tTxt
                ApplicationLogSpread.Sheets(0).Cells(ViewApplicationLogRow, tColumn).CellType = tCell.CellType
                ' The Message field takes the rest of the line, including any further commas.
                ApplicationLogSpread.Sheets(0).SetText(ViewApplicationLogRow, tColumn, hLine.Substring(tstart, hLine.Length - tstart))

                WorkingRow = ApplicationLogSpread.Sheets(0).Rows(ViewApplicationLogRow)
                If (iErrorCode <= -1000 And iErrorCode >= -1999) Then
                    WorkingRow.BackColor = Color.FromName(AppLogErrorColors(AppLogErrorType.File))
                ElseIf (iErrorCode <= -2000 And iErrorCode >= -3999) Then
                    WorkingRow.BackColor = Color.FromName(AppLogErrorColors(AppLogErrorType.Controls))
                ElseIf ((iErrorCode <= -9000 And iErrorCode >= -9999) OrElse (iErrorCode >= 1012)) Then
                    WorkingRow.BackColor = Color.FromName(AppLogErrorColors(AppLogErrorType.Program))
                ElseIf (iErrorCode <= -4000 And iErrorCode >= -4999) Then
                    WorkingRow.BackColor = Color.FromName(AppLogErrorColors(AppLogErrorType.Limits))
                End If

                ViewApplicationLogRow += 1
            Catch ex As Exception
                Return False
            End Try
        End If
        Return True


    End Function

    ''' <summary>
    ''' resizeFlg blocks re-entry while the handler resizes the label and columns. AppFormLoadedFlg
    ''' blocks it until construction has finished.
    ''' </summary>
    Private Sub ApplicationLogControl_resize(sender As Object, e As EventArgs) Handles Me.Resize

        If (resizeFlg) OrElse (Not AppFormLoadedFlg) Then
            Exit Sub
        End If

        resizeFlg = True
        Try
            AppLogFilenameLoaded.Width = MenuStrip_AppLog.Width - mnuFile.Width - AppLoglblFileNameLeft
            SetupColumnWidths()
        Catch ex As Exception

        End Try
        resizeFlg = False

    End Sub

    ''' <summary>
    ''' Reloads the current log file from disk to restore the live rows that were cleared when
    ''' another file was opened. The label is cleared only on success, so live writes to the grid
    ''' resume only after a successful reload.
    ''' </summary>
    Private Sub ApplicationLogClose_Click(sender As Object, e As EventArgs) Handles mnuClose.Click

        If OpenCSVFile(CurrentApplicationLogFileName) Then
            AppLogFilenameLoaded.Text = ""
            MenuStrip_AppLog.BackColor = TesterParameters.Control
        End If
    End Sub

    Private Sub ApplicationLogSpread_TextTipFetch(ByVal sender As Object, ByVal e As TextTipFetchEventArgs) Handles ApplicationLogSpread.TextTipFetch
        ' Lets long tooltip text wrap instead of running as one line.
        e.WrapText = True 'Wrap the text so that it fits with reasonable number of characters on each line.

    End Sub

    Private Sub ApplicationLogOpen_Click(sender As Object, e As EventArgs) Handles mnuOpen.Click
        dlgOpenScript.InitialDirectory = Application.StartupPath + "\ApplicationLog"
        ' Replaces the designer's Excel filter.
        dlgOpenScript.Filter = "Comma-Delimited (*.csv) | *.csv"
        dlgOpenScript.FileName = ""
        ' The result is not checked here; loading happens in the FileOk handler, which runs only
        ' when a file is accepted.
        dlgOpenScript.ShowDialog()
    End Sub

    Private Sub dlgOpenScript_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles dlgOpenScript.FileOk
        If OpenCSVFile(dlgOpenScript.FileName) Then
            AppLogFilenameLoaded.Text = AppLogCurrentFile + dlgOpenScript.FileName
            ' A non-empty label is what stops PutDataApplicationLog from writing to the grid while
            ' this file is shown.
            MenuStrip_AppLog.BackColor = TesterParameters.TextWarning
        End If

    End Sub

    ''' <summary>
    ''' Copies the current log into TestDirectory under the same file name. File.Copy without
    ''' overwrite throws if the target already exists, and that exception, like any other here, is
    ''' swallowed.
    ''' </summary>
    Public Sub CopyCurrentAppLogtoTestDirectory(TestDirectory As String)

        Try
            If ((System.IO.Directory.Exists(Application.StartupPath + "\ApplicationLog")) AndAlso (System.IO.File.Exists(CurrentApplicationLogFileName)) AndAlso
                    (System.IO.Directory.Exists(TestDirectory))) Then
                System.IO.File.Copy(CurrentApplicationLogFileName, TestDirectory + "\" + System.IO.Path.GetFileName(CurrentApplicationLogFileName))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ApplicationLogSpread_EditChange(sender As Object, e As EditorNotifyEventArgs) Handles ApplicationLogSpread.EditChange
        ' Any typing is cancelled at once, so cell text cannot be changed in place.
        e.View.CancelCellEditing()
        e.View.EditMode = True
    End Sub
    ''' <summary>
    ''' A Ctrl-click on an unlocked text cell opens its text in the text editor in read-only mode
    ''' and writes the returned text back to the cell. The cell's own text is used as the window
    ''' title, except in the first column, which gets no title.
    ''' </summary>
    Private Sub ApplicationLogSpread_CellClick(sender As Object, e As CellClickEventArgs) Handles ApplicationLogSpread.CellClick

        If My.Computer.Keyboard.CtrlKeyDown Then
            If ApplicationLogSpread.ActiveSheet.GetCellType(e.Row, e.Column).ToString = "TextCellType" Then
                If Not (ApplicationLogSpread.Sheets(0).Cells(e.Row, e.Column).Locked) Then
                    If e.Column - 1 >= 0 Then
                        ApplicationLogSpread.ActiveSheet.SetText(e.Row, e.Column, EditCellInTextEditor(ApplicationLogSpread.Sheets(0).GetText(e.Row, e.Column), ApplicationLogSpread.Sheets(0).GetText(e.Row, e.Column), True))
                    Else
                        ApplicationLogSpread.ActiveSheet.SetText(e.Row, e.Column, EditCellInTextEditor(ApplicationLogSpread.Sheets(0).GetText(e.Row, e.Column), "", True))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows EditText in the TextEditor dialog with every "|" turned into a line break, and titles
    ''' the window "View" or "Edit", followed by " - " and TitleText when it is not empty. Only in
    ''' editable mode with OK does the edited text come back, with line breaks turned into "|"
    ''' again.
    ''' </summary>
    Public Function EditCellInTextEditor(EditText As String, TitleText As String, TextReadOnly As Boolean) As String

        Dim rTable As DialogResult

        Dim tstr As String

        tstr = EditText
        TextEditor.tbTextEditor.ScrollBars = RichTextBoxScrollBars.ForcedBoth
        If TitleText.Length = 0 Then
            If TextReadOnly Then
                TextEditor.Text = "View"
            Else
                TextEditor.Text = "Edit"
            End If
        Else
            If TextReadOnly Then
                TextEditor.Text = "View - " + TitleText

            Else
                TextEditor.Text = "Edit - " + TitleText
            End If
        End If
        TextEditor.tbTextEditor.Text = EditText.Replace("|", vbNewLine)
        rTable = TextEditor.ShowDialog()
        If (Not TextReadOnly) AndAlso (rTable = DialogResult.OK) Then
            tstr = TextEditor.tbTextEditor.Text.Replace(vbNewLine, "|")
            ' After vbNewLine pairs are replaced, leftover CR characters are dropped and lone LF
            ' characters become "|", so every kind of line break ends up as a single bar.
            tstr = tstr.Replace(vbCr, "").Replace(vbLf, "|")
        End If

        ' In read-only mode or on Cancel, the result is the input unchanged, and the caller
        ' writes it back into the cell.
        Return tstr

    End Function

End Class
