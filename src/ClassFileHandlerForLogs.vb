''' <summary>
''' Manages append-only text log files for each device under test, with one LogInfoStruct per log
''' kind per DUT (and per sub-log for data and tester COM logs) held in shared arrays that
''' SetupLogDimensions sizes. Callers first set the DUT and data-log counts and call
''' SetupLogDimensions, then use OpenFile (or SetFileParameters plus a forced open) before
''' WriteFile, and CloseFile to release a writer while keeping its path and sequence state. File
''' names are the path, base name, a nine-digit zero-padded sequence number and the extension, and
''' WriteFile moves a log to the next number once its write count passes MaxLineCount. Paths of
''' rolled-over data, CAN and PWMIO files can be queued and later drained with
''' RetrieveLogsFileNames. Every stream swap, close and write runs under the one shared lock,
''' SyncRoot.
''' </summary>
Public Class ClassFileHandlerForLogs
    ''' <summary>
    ''' Single lock shared by every log of every DUT, so opening, closing and writing any file
    ''' serialize against each other. WriteFile calls OpenFile while already holding it, which works
    ''' because SyncLock is re-entrant for the thread that owns it.
    ''' </summary>
    Private Shared SyncRoot As New Object

    ''' <summary>
    ''' Log kinds, numbered 0 to 8 in the order declared. The public methods take the kind as a
    ''' plain Integer and compare it against these values, so reordering members changes which log a
    ''' caller's number selects. A number outside this range matches no Case in the Select-based
    ''' methods.
    ''' </summary>
    Public Enum LogFileTypes
        Log_
        Error_
        LogData_
        ExtraCAN_
        ControlLog_
        CAN_
        PassFail_
        TesterCOM_
        PWMIO_
    End Enum
    ' The COM traffic log is the CAN_ log that ClassCOMHandler writes (WriteFile type 5).
    Public Enum FileIdentification
        ''' <summary>
        ''' Equal to LogFileTypes.CAN_, so passing it selects the CANLogs entry and, when
        ''' SaveLogsFilenames is on, the CANLogsFileNames queue.
        ''' </summary>
        DiagnosticTrafficCOM = LogFileTypes.CAN_
    End Enum
    ''' <summary>
    ''' Second dimension of TesterCOMLogs. SetupLogDimensions sizes it from the member count
    ''' (eight), so a member's position is the LogIdx to pass for that tester COM log: 0 for PHA up
    ''' to 7 for FPDLink.
    ''' </summary>
    Public Enum TesterCOMLogIndexes
        PHA
        CCA
        ETBC
        LVDS
        PWMIO
        PWMIOPoints
        SENT
        FPDLink
    End Enum

    ''' <summary>
    ''' Per-file state. Entries live inside the shared arrays and are changed in place through array
    ''' indexing. Because this is a value type, copying an entry into a local variable and changing
    ''' the copy would leave the stored entry untouched.
    ''' </summary>
    Private Structure LogInfoStruct
        Dim StreamReader As IO.TextReader
        ''' <summary>
        ''' Writer layered over Stream. OpenFile replaces both together, and CloseFile closes both.
        ''' </summary>
        Dim StreamWriter As IO.TextWriter
        Dim Stream As IO.Stream
        ''' <summary>
        ''' True between a successful OpenFile and CloseFile. While it is False, WriteFile writes
        ''' nothing unless ForceOpen reopens the file first.
        ''' </summary>
        Dim FileOpenedFlg As Boolean
        Dim FilePath As String
        Dim FileName As String
        Dim FileExt As String
        ''' <summary>
        ''' Full path of the file currently or most recently opened, built by OpenFile. It stays
        ''' Nothing until the entry's first OpenFile, which GetCurrentFilePathAndFullFileName and
        ''' AddCurrentFilePathAndFullFileNameToDeleteFileNames check before using it.
        ''' </summary>
        Dim CurrentFilePathAndFullFileName As String
        ''' <summary>
        ''' Number placed in the file name. A value of 0 means unset, and OpenFile turns it into 1.
        ''' </summary>
        Dim FileSequenceNumber As Integer
        ''' <summary>
        ''' Count of Write calls since the file was started, plus header lines; it does not count
        ''' newline characters, since FileContents may hold several lines or none. WriteFile
        ''' compares it with MaxLineCount to decide rollover.
        ''' </summary>
        Dim FileLineCount As Integer
        Dim FileRecordPointer As Integer
        Dim FileRecordCount As Integer
        Dim FileMaxRecordCount As Integer
        Dim FileMaxRecordLength As Integer
    End Structure

    ''' <summary>
    ''' One entry per DUT, except ControlLogs, which SetupLogDimensions sizes to a single entry.
    ''' Only DUTIdx 0 is valid for ControlLog_; any other index throws, and the Catch blocks turn
    ''' that into False.
    ''' </summary>
    Private Shared ControlLogs() As LogInfoStruct = Nothing     'Array of log info(s) for each DUT
    Private Shared TestLogs() As LogInfoStruct = Nothing        'Array of log info(s) for each DUT
    ''' <summary>
    ''' Indexed (DUTIdx, LogIdx), with LogIdx from 0 to MaxNoOfDataLogs - 1.
    ''' </summary>
    Private Shared DataLogs(,) As LogInfoStruct = Nothing       'Array of log info(s) for each DUT
    Private Shared ErrorLogs() As LogInfoStruct = Nothing       'Array of log info(s) for each DUT
    Private Shared ExtraCAN() As LogInfoStruct = Nothing        'Array of log info(s) for each DUT
    Private Shared CANLogs() As LogInfoStruct = Nothing         'Used with MultiPC By CAN
    ''' <summary>
    ''' Indexed (DUTIdx, position in TesterCOMLogIndexes).
    ''' </summary>
    Private Shared TesterCOMLogs(,) As LogInfoStruct = Nothing  'Array of log info(s) for each DUT
    Private Shared PassFailLogs() As LogInfoStruct = Nothing    'Array of log info(s) for each DUT
    Private Shared PWMIOLogs() As LogInfoStruct = Nothing       'Array of log info(s) for each DUT

    ''' <summary>
    ''' Per-DUT queues of file paths. They fill when a data, CAN or PWMIO log rolls over with
    ''' SaveLogsFilenames on, or through the AddXToDeleteFileNames methods. RetrieveLogsFileNames or
    ''' ClearLogsFileNames empties them.
    ''' </summary>
    Private Shared DataLogsFileNames(,) As Queue(Of String) ' Saves the filepaths for the data logs
    Private Shared CANLogsFileNames() As Queue(Of String) ' Saves the filepaths for the data logs
    Private Shared PWMIOLogsFileNames() As Queue(Of String) ' Saves the filepaths for the data logs

    ''' <summary>
    ''' Per-DUT extra file names (graph image and graph data), appended at the end of the
    ''' GetAllOpenFileNames list.
    ''' </summary>
    Private Shared ExtraFileNames() As ExtraFileNamesStruct

    ''' <summary>
    ''' Set by SetNoOfDuts and SetMaxNoOfDataLogs and read by SetupLogDimensions, so both must be
    ''' set before setup. GetAllOpenFileNames, RetrieveLogsFileNames and ClearLogsFileNames loop to
    ''' MaxNoOfDataLogs - 1. Raising that count after setup without running SetupLogDimensions again
    ''' makes those loops index past the data-log arrays.
    ''' </summary>
    Private Shared NoOfDuts As Integer
    Private Shared MaxNoOfDataLogs As Integer
    ''' <summary>
    ''' Controls the rollover enqueue in WriteFile. SetupLogDimensions resets it to False, so
    ''' SaveLogsFileNamesEnabled must be called after setup.
    ''' </summary>
    Private Shared SaveLogsFilenames As Boolean

    ''' <summary>
    ''' Default indexed property, so an instance can be read as obj(DUTIdx). It reads the shared
    ''' TestLogs array and so gives the same answer from any instance. The number is zero-padded to
    ''' TotalSequenceDigits: 7 becomes 000000007. It throws if SetupLogDimensions has not run or
    ''' DUTIdx is out of range.
    ''' </summary>
    Default ReadOnly Property TestLogFileSequenceNumber(ByVal DUTIdx As Integer) As String
        Get
            Return TestLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0"))
        End Get
    End Property
    ''' <summary>
    ''' Same padded form for the error log. An entry that was never opened holds 0 and so yields
    ''' nine zeros.
    ''' </summary>
    ReadOnly Property ErrorLogFileSequenceNumber(ByVal DUTIdx As Integer) As String
        Get
            Return ErrorLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0"))
        End Get
    End Property
    ''' <summary>
    ''' Same padded form for the pass/fail log of the DUT.
    ''' </summary>
    ReadOnly Property PassFailLogFileSequenceNumber(ByVal DUTIdx As Integer) As String
        Get
            Return PassFailLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0"))
        End Get
    End Property
    ''' <summary>
    ''' Takes effect only when SetupLogDimensions next runs; arrays that already exist keep their
    ''' size.
    ''' </summary>
    Public Shared Sub SetNoOfDuts(ByVal SetNoOfDUTS As Integer)
        NoOfDuts = SetNoOfDUTS
    End Sub
    ''' <summary>
    ''' Also sizes the name queues and sets how far the data-log loops run, once SetupLogDimensions
    ''' is called.
    ''' </summary>
    Public Shared Sub SetMaxNoOfDataLogs(ByVal SetMaxNoOfDataLogs As Integer)
        MaxNoOfDataLogs = SetMaxNoOfDataLogs
    End Sub
    ''' <summary>
    ''' Records the path, base name and extension of one log without opening a file or changing its
    ''' sequence number or line count. WriteFile with ForceOpen and ForceNewFile later open files
    ''' from these stored parts. Returns True when a Case matched; an unknown type, an out-of-range
    ''' index or arrays not yet set up give False. FilePath is joined straight to FileName with no
    ''' separator added, so it must end with one.
    ''' </summary>
    Public Shared Function SetFileParameters(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer, ByVal FilePath As String, ByVal FileName As String, ByVal FileExt As String) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.Log_
                    TestLogs(DUTIdx).FilePath = FilePath
                    TestLogs(DUTIdx).FileName = FileName
                    TestLogs(DUTIdx).FileExt = FileExt
                    Return True

                ' Only the LogData_ and TesterCOM_ kinds read LogIdx; the per-DUT kinds ignore it.
                Case LogFileTypes.LogData_
                    DataLogs(DUTIdx, LogIdx).FilePath = FilePath
                    DataLogs(DUTIdx, LogIdx).FileName = FileName
                    DataLogs(DUTIdx, LogIdx).FileExt = FileExt
                    Return True

                Case LogFileTypes.Error_
                    ErrorLogs(DUTIdx).FilePath = FilePath
                    ErrorLogs(DUTIdx).FileName = FileName
                    ErrorLogs(DUTIdx).FileExt = FileExt
                    Return True

                Case LogFileTypes.ExtraCAN_
                    ExtraCAN(DUTIdx).FilePath = FilePath
                    ExtraCAN(DUTIdx).FileName = FileName
                    ExtraCAN(DUTIdx).FileExt = FileExt
                    Return True

                Case LogFileTypes.CAN_
                    CANLogs(DUTIdx).FilePath = FilePath
                    CANLogs(DUTIdx).FileName = FileName
                    CANLogs(DUTIdx).FileExt = FileExt
                    Return True

                Case LogFileTypes.PWMIO_
                    PWMIOLogs(DUTIdx).FilePath = FilePath
                    PWMIOLogs(DUTIdx).FileName = FileName
                    PWMIOLogs(DUTIdx).FileExt = FileExt
                    Return True

                Case LogFileTypes.ControlLog_
                    ControlLogs(DUTIdx).FilePath = FilePath
                    ControlLogs(DUTIdx).FileName = FileName
                    ControlLogs(DUTIdx).FileExt = FileExt
                    Return True

                Case LogFileTypes.PassFail_
                    PassFailLogs(DUTIdx).FilePath = FilePath
                    PassFailLogs(DUTIdx).FileName = FileName
                    PassFailLogs(DUTIdx).FileExt = FileExt
                    Return True

                Case LogFileTypes.TesterCOM_
                    TesterCOMLogs(DUTIdx, LogIdx).FilePath = FilePath
                    TesterCOMLogs(DUTIdx, LogIdx).FileName = FileName
                    TesterCOMLogs(DUTIdx, LogIdx).FileExt = FileExt
                    Return True

            End Select
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Points one log at its next file and opens it for appending. The steps are: store the path
    ''' parts, settle the sequence number (a full scan or a single bump), build
    ''' CurrentFilePathAndFullFileName, optionally recount lines from disk, then under SyncRoot
    ''' close any previous writer, open the new one and write the header when the count is 0.
    ''' Returns True once the file is open. Any exception (bad index, unset arrays, I/O failure) is
    ''' swallowed and gives False.
    ''' </summary>
    Public Shared Function OpenFile(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer, ByVal FilePath As String, ByVal FileName As String, ByVal FileExt As String, ByVal UseFileSequenceNumberFlg As Boolean, ByVal forceFileSequenceNumberUpdateFlg As Boolean, ByVal forceFileLineCountUpdateFlg As Boolean, ByVal HeaderList As String, Optional ByVal FileMaxRecordCount As Integer = 0) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.Log_
                    TestLogs(DUTIdx).FilePath = FilePath
                    TestLogs(DUTIdx).FileName = FileName
                    TestLogs(DUTIdx).FileExt = FileExt

                    ' An entry with sequence number 0 (fresh from SetupLogDimensions, or reset by
                    ' InitializeFileSequenceNumber) moves to 1, so numbering starts at 1.
                    If IsNothing(TestLogs(DUTIdx).FileSequenceNumber) OrElse TestLogs(DUTIdx).FileSequenceNumber = 0 Then
                        TestLogs(DUTIdx).FileSequenceNumber = 1
                    End If
                    ' Forced scan: start again at 1 and step past each existing numbered file
                    ' until a free number is found, stopping at MaxSequenceCount. Example: with
                    ' FilePath logs\, base name Run and extension txt, if Run000000001.txt and
                    ' Run000000002.txt exist the number ends at 3. The probe uses the FilePath
                    ' argument, which equals the stored path assigned above.
                    If forceFileSequenceNumberUpdateFlg Then
                        TestLogs(DUTIdx).FileSequenceNumber = 1
                        Do While TestLogs(DUTIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & TestLogs(DUTIdx).FileName & TestLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & TestLogs(DUTIdx).FileExt) = True Then
                                TestLogs(DUTIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        ' Without the scan, the number moves at most one step. If the file for the
                        ' current number exists, the log goes to the next number and its line
                        ' count restarts; otherwise the current number is reused. Rollover gets
                        ' its new file this way, because the file being left exists. The next
                        ' number is not probed, so if that file also exists the log appends to it.
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & TestLogs(DUTIdx).FileName & TestLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & TestLogs(DUTIdx).FileExt) = True Then
                                TestLogs(DUTIdx).FileSequenceNumber += 1
                                TestLogs(DUTIdx).FileLineCount = 0
                            End If
                        End If
                    End If
                    ' With sequence numbers, logs\ + Run + 000000003 + . + txt gives
                    ' logs\Run000000003.txt. Without them, the same file logs\Run.txt is reopened
                    ' on every open.
                    If UseFileSequenceNumberFlg Then
                        TestLogs(DUTIdx).CurrentFilePathAndFullFileName = TestLogs(DUTIdx).FilePath & TestLogs(DUTIdx).FileName & TestLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & TestLogs(DUTIdx).FileExt
                    Else
                        TestLogs(DUTIdx).CurrentFilePathAndFullFileName = TestLogs(DUTIdx).FilePath & TestLogs(DUTIdx).FileName & "." & TestLogs(DUTIdx).FileExt
                    End If

                    ' Recounts from disk so the rollover check and the header test reflect what an
                    ' existing file already holds; reading all lines loads the whole file into
                    ' memory. Without this flag the count stored in the entry is used. CloseFile
                    ' resets that count to 0, so reopening an existing unsequenced file after
                    ' CloseFile writes the header again.
                    If forceFileLineCountUpdateFlg Then
                        If IO.File.Exists(TestLogs(DUTIdx).CurrentFilePathAndFullFileName) Then
                            TestLogs(DUTIdx).FileLineCount = IO.File.ReadAllLines(TestLogs(DUTIdx).CurrentFilePathAndFullFileName).Length
                        Else
                            TestLogs(DUTIdx).FileLineCount = 0
                        End If
                    End If

                    SyncLock SyncRoot
                        ' Closes the previous file before its references are replaced; otherwise
                        ' its handle would stay open and text still buffered in the writer would
                        ' not be written.
                        If TestLogs(DUTIdx).FileOpenedFlg = True Then
                            TestLogs(DUTIdx).StreamWriter.Close()
                            TestLogs(DUTIdx).Stream.Close()
                        End If

                        ' Append mode creates the file if it is missing and puts writes at its
                        ' end, so existing content is kept.
                        TestLogs(DUTIdx).Stream = New IO.FileStream(TestLogs(DUTIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        ' The writer buffers its text; see WriteFile for when the text reaches
                        ' disk.
                        TestLogs(DUTIdx).StreamWriter = New IO.StreamWriter(TestLogs(DUTIdx).Stream)
                        TestLogs(DUTIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If TestLogs(DUTIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            ' The header goes in only when the count is 0, as after a sequence
                            ' bump, a recount of a missing or empty file, or CloseFile, and it
                            ' sets the count to 1. HeaderList is written as given and must carry
                            ' its own line ending; an empty one leaves the count at 0. A Nothing
                            ' HeaderList throws here, after the new stream is already open, so
                            ' OpenFile returns False with the file left open.
                            TestLogs(DUTIdx).StreamWriter.Write(HeaderList)
                            TestLogs(DUTIdx).FileLineCount = 1
                        End If
                    End SyncLock

                    Return True

                ' Data logs follow the same steps as Log_, with each entry keyed by (DUTIdx,
                ' LogIdx), so each data log of a DUT has its own name, sequence number and line
                ' count.
                Case LogFileTypes.LogData_
                    DataLogs(DUTIdx, LogIdx).FilePath = FilePath
                    DataLogs(DUTIdx, LogIdx).FileName = FileName
                    DataLogs(DUTIdx, LogIdx).FileExt = FileExt

                    If IsNothing(DataLogs(DUTIdx, LogIdx).FileSequenceNumber) OrElse DataLogs(DUTIdx, LogIdx).FileSequenceNumber = 0 Then
                        DataLogs(DUTIdx, LogIdx).FileSequenceNumber = 1
                    End If
                    If forceFileSequenceNumberUpdateFlg Then
                        DataLogs(DUTIdx, LogIdx).FileSequenceNumber = 1
                        Do While DataLogs(DUTIdx, LogIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & DataLogs(DUTIdx, LogIdx).FileName & DataLogs(DUTIdx, LogIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & DataLogs(DUTIdx, LogIdx).FileExt) = True Then
                                DataLogs(DUTIdx, LogIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & DataLogs(DUTIdx, LogIdx).FileName & DataLogs(DUTIdx, LogIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & DataLogs(DUTIdx, LogIdx).FileExt) = True Then
                                DataLogs(DUTIdx, LogIdx).FileSequenceNumber += 1
                                DataLogs(DUTIdx, LogIdx).FileLineCount = 0
                            End If
                        End If
                    End If

                    If UseFileSequenceNumberFlg Then
                        DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName = DataLogs(DUTIdx, LogIdx).FilePath & DataLogs(DUTIdx, LogIdx).FileName & DataLogs(DUTIdx, LogIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & DataLogs(DUTIdx, LogIdx).FileExt
                    Else
                        DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName = DataLogs(DUTIdx, LogIdx).FilePath & DataLogs(DUTIdx, LogIdx).FileName & "." & DataLogs(DUTIdx, LogIdx).FileExt
                    End If

                    If forceFileLineCountUpdateFlg Then
                        If IO.File.Exists(DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName) Then
                            DataLogs(DUTIdx, LogIdx).FileLineCount = IO.File.ReadAllLines(DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName).Length
                        Else
                            DataLogs(DUTIdx, LogIdx).FileLineCount = 0
                        End If
                    End If

                    ' Same close-then-open swap as the test log, done under the shared lock.
                    SyncLock SyncRoot
                        If DataLogs(DUTIdx, LogIdx).FileOpenedFlg = True Then
                            DataLogs(DUTIdx, LogIdx).StreamWriter.Close()
                            DataLogs(DUTIdx, LogIdx).Stream.Close()
                        End If

                        DataLogs(DUTIdx, LogIdx).Stream = New IO.FileStream(DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        DataLogs(DUTIdx, LogIdx).StreamWriter = New IO.StreamWriter(DataLogs(DUTIdx, LogIdx).Stream)
                        DataLogs(DUTIdx, LogIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If DataLogs(DUTIdx, LogIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            DataLogs(DUTIdx, LogIdx).StreamWriter.Write(HeaderList)
                            DataLogs(DUTIdx, LogIdx).FileLineCount = 1
                        End If
                    End SyncLock
                    Return True

                ' Same steps as Log_ for the DUT's error log. WriteFile flushes this log after
                ' each write, unlike the other kinds.
                Case LogFileTypes.Error_
                    ErrorLogs(DUTIdx).FilePath = FilePath
                    ErrorLogs(DUTIdx).FileName = FileName
                    ErrorLogs(DUTIdx).FileExt = FileExt

                    If IsNothing(ErrorLogs(DUTIdx).FileSequenceNumber) OrElse ErrorLogs(DUTIdx).FileSequenceNumber = 0 Then
                        ErrorLogs(DUTIdx).FileSequenceNumber = 1
                    End If
                    If forceFileSequenceNumberUpdateFlg Then
                        ErrorLogs(DUTIdx).FileSequenceNumber = 1
                        Do While ErrorLogs(DUTIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & ErrorLogs(DUTIdx).FileName & ErrorLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ErrorLogs(DUTIdx).FileExt) = True Then
                                ErrorLogs(DUTIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & ErrorLogs(DUTIdx).FileName & ErrorLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ErrorLogs(DUTIdx).FileExt) = True Then
                                ErrorLogs(DUTIdx).FileSequenceNumber += 1
                                ErrorLogs(DUTIdx).FileLineCount = 0
                            End If
                        End If
                    End If

                    If UseFileSequenceNumberFlg Then
                        ErrorLogs(DUTIdx).CurrentFilePathAndFullFileName = ErrorLogs(DUTIdx).FilePath & ErrorLogs(DUTIdx).FileName & ErrorLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ErrorLogs(DUTIdx).FileExt
                    Else
                        ErrorLogs(DUTIdx).CurrentFilePathAndFullFileName = ErrorLogs(DUTIdx).FilePath & ErrorLogs(DUTIdx).FileName & "." & ErrorLogs(DUTIdx).FileExt
                    End If
                    If forceFileLineCountUpdateFlg Then
                        If IO.File.Exists(ErrorLogs(DUTIdx).CurrentFilePathAndFullFileName) Then
                            ErrorLogs(DUTIdx).FileLineCount = IO.File.ReadAllLines(ErrorLogs(DUTIdx).CurrentFilePathAndFullFileName).Length
                        Else
                            ErrorLogs(DUTIdx).FileLineCount = 0
                        End If
                    End If

                    SyncLock SyncRoot
                        If ErrorLogs(DUTIdx).FileOpenedFlg = True Then
                            ErrorLogs(DUTIdx).StreamWriter.Close()
                            ErrorLogs(DUTIdx).Stream.Close()
                        End If

                        ErrorLogs(DUTIdx).Stream = New IO.FileStream(ErrorLogs(DUTIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        ErrorLogs(DUTIdx).StreamWriter = New IO.StreamWriter(ErrorLogs(DUTIdx).Stream)
                        ErrorLogs(DUTIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If ErrorLogs(DUTIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            ErrorLogs(DUTIdx).StreamWriter.Write(HeaderList)
                            ErrorLogs(DUTIdx).FileLineCount = 1
                        End If
                    End SyncLock
                    Return True

                ' Same steps as Log_, except that the disk recount below also runs under SyncRoot.
                Case LogFileTypes.ExtraCAN_
                    ExtraCAN(DUTIdx).FilePath = FilePath
                    ExtraCAN(DUTIdx).FileName = FileName
                    ExtraCAN(DUTIdx).FileExt = FileExt

                    If IsNothing(ExtraCAN(DUTIdx).FileSequenceNumber) OrElse ExtraCAN(DUTIdx).FileSequenceNumber = 0 Then
                        ExtraCAN(DUTIdx).FileSequenceNumber = 1
                    End If
                    If forceFileSequenceNumberUpdateFlg Then
                        ExtraCAN(DUTIdx).FileSequenceNumber = 1
                        Do While ExtraCAN(DUTIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & ExtraCAN(DUTIdx).FileName & ExtraCAN(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ExtraCAN(DUTIdx).FileExt) = True Then
                                ExtraCAN(DUTIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & ExtraCAN(DUTIdx).FileName & ExtraCAN(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ExtraCAN(DUTIdx).FileExt) = True Then
                                ExtraCAN(DUTIdx).FileSequenceNumber += 1
                                ExtraCAN(DUTIdx).FileLineCount = 0
                            End If
                        End If
                    End If

                    If UseFileSequenceNumberFlg Then
                        ExtraCAN(DUTIdx).CurrentFilePathAndFullFileName = ExtraCAN(DUTIdx).FilePath & ExtraCAN(DUTIdx).FileName & ExtraCAN(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ExtraCAN(DUTIdx).FileExt
                    Else
                        ExtraCAN(DUTIdx).CurrentFilePathAndFullFileName = ExtraCAN(DUTIdx).FilePath & ExtraCAN(DUTIdx).FileName & "." & ExtraCAN(DUTIdx).FileExt
                    End If
                    If forceFileLineCountUpdateFlg Then
                        ' Holding SyncRoot during the recount stops any other thread's write or
                        ' stream swap on any log while the file is read.
                        SyncLock SyncRoot
                            If IO.File.Exists(ExtraCAN(DUTIdx).CurrentFilePathAndFullFileName) Then
                                ExtraCAN(DUTIdx).FileLineCount = IO.File.ReadAllLines(ExtraCAN(DUTIdx).CurrentFilePathAndFullFileName).Length
                            Else
                                ExtraCAN(DUTIdx).FileLineCount = 0
                            End If
                        End SyncLock
                    End If

                    SyncLock SyncRoot
                        If ExtraCAN(DUTIdx).FileOpenedFlg = True Then
                            ExtraCAN(DUTIdx).StreamWriter.Close()
                            ExtraCAN(DUTIdx).Stream.Close()
                        End If

                        ExtraCAN(DUTIdx).Stream = New IO.FileStream(ExtraCAN(DUTIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        ExtraCAN(DUTIdx).StreamWriter = New IO.StreamWriter(ExtraCAN(DUTIdx).Stream)
                        ExtraCAN(DUTIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If ExtraCAN(DUTIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            ExtraCAN(DUTIdx).StreamWriter.Write(HeaderList)
                            ExtraCAN(DUTIdx).FileLineCount = 1
                        End If
                    End SyncLock
                    Return True

                ' CAN traffic log, handled like ExtraCAN with the recount locked. Its path is the
                ' one GetCurrentFilePathAndFullFileName and the rollover queue report for CAN_.
                Case LogFileTypes.CAN_
                    CANLogs(DUTIdx).FilePath = FilePath
                    CANLogs(DUTIdx).FileName = FileName
                    CANLogs(DUTIdx).FileExt = FileExt

                    If IsNothing(CANLogs(DUTIdx).FileSequenceNumber) OrElse CANLogs(DUTIdx).FileSequenceNumber = 0 Then
                        CANLogs(DUTIdx).FileSequenceNumber = 1
                    End If
                    If forceFileSequenceNumberUpdateFlg Then
                        CANLogs(DUTIdx).FileSequenceNumber = 1
                        Do While CANLogs(DUTIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & CANLogs(DUTIdx).FileName & CANLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & CANLogs(DUTIdx).FileExt) = True Then
                                CANLogs(DUTIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & CANLogs(DUTIdx).FileName & CANLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & CANLogs(DUTIdx).FileExt) = True Then
                                CANLogs(DUTIdx).FileSequenceNumber += 1
                                CANLogs(DUTIdx).FileLineCount = 0
                            End If
                        End If
                    End If

                    If UseFileSequenceNumberFlg Then
                        CANLogs(DUTIdx).CurrentFilePathAndFullFileName = CANLogs(DUTIdx).FilePath & CANLogs(DUTIdx).FileName & CANLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & CANLogs(DUTIdx).FileExt
                    Else
                        CANLogs(DUTIdx).CurrentFilePathAndFullFileName = CANLogs(DUTIdx).FilePath & CANLogs(DUTIdx).FileName & "." & CANLogs(DUTIdx).FileExt
                    End If
                    ' SOmetimes we get an error here. Not always sure why.
                    If forceFileLineCountUpdateFlg Then
                        ' Locked recount, as in the ExtraCAN case.
                        SyncLock SyncRoot
                            If IO.File.Exists(CANLogs(DUTIdx).CurrentFilePathAndFullFileName) Then
                                CANLogs(DUTIdx).FileLineCount = IO.File.ReadAllLines(CANLogs(DUTIdx).CurrentFilePathAndFullFileName).Length
                            Else
                                CANLogs(DUTIdx).FileLineCount = 0
                            End If
                        End SyncLock
                    End If

                    ' SOmetimes we get an error here. Not always sure why.
                    SyncLock SyncRoot
                        If CANLogs(DUTIdx).FileOpenedFlg = True Then
                            CANLogs(DUTIdx).StreamWriter.Close()
                            CANLogs(DUTIdx).Stream.Close()
                        End If

                        CANLogs(DUTIdx).Stream = New IO.FileStream(CANLogs(DUTIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        CANLogs(DUTIdx).StreamWriter = New IO.StreamWriter(CANLogs(DUTIdx).Stream)
                        CANLogs(DUTIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If CANLogs(DUTIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            CANLogs(DUTIdx).StreamWriter.Write(HeaderList)
                            CANLogs(DUTIdx).FileLineCount = 1
                        End If
                    End SyncLock
                    Return True

                ' PWMIO log, handled like ExtraCAN with the recount locked; its rolled-over paths
                ' go to PWMIOLogsFileNames.
                Case LogFileTypes.PWMIO_
                    PWMIOLogs(DUTIdx).FilePath = FilePath
                    PWMIOLogs(DUTIdx).FileName = FileName
                    PWMIOLogs(DUTIdx).FileExt = FileExt

                    If IsNothing(PWMIOLogs(DUTIdx).FileSequenceNumber) OrElse PWMIOLogs(DUTIdx).FileSequenceNumber = 0 Then
                        PWMIOLogs(DUTIdx).FileSequenceNumber = 1
                    End If
                    If forceFileSequenceNumberUpdateFlg Then
                        PWMIOLogs(DUTIdx).FileSequenceNumber = 1
                        Do While PWMIOLogs(DUTIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & PWMIOLogs(DUTIdx).FileName & PWMIOLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & PWMIOLogs(DUTIdx).FileExt) = True Then
                                PWMIOLogs(DUTIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & PWMIOLogs(DUTIdx).FileName & PWMIOLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & PWMIOLogs(DUTIdx).FileExt) = True Then
                                PWMIOLogs(DUTIdx).FileSequenceNumber += 1
                                PWMIOLogs(DUTIdx).FileLineCount = 0
                            End If
                        End If
                    End If

                    If UseFileSequenceNumberFlg Then
                        PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName = PWMIOLogs(DUTIdx).FilePath & PWMIOLogs(DUTIdx).FileName & PWMIOLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & PWMIOLogs(DUTIdx).FileExt
                    Else
                        PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName = PWMIOLogs(DUTIdx).FilePath & PWMIOLogs(DUTIdx).FileName & "." & PWMIOLogs(DUTIdx).FileExt
                    End If
                    If forceFileLineCountUpdateFlg Then
                        SyncLock SyncRoot
                            If IO.File.Exists(PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName) Then
                                PWMIOLogs(DUTIdx).FileLineCount = IO.File.ReadAllLines(PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName).Length
                            Else
                                PWMIOLogs(DUTIdx).FileLineCount = 0
                            End If
                        End SyncLock
                    End If

                    SyncLock SyncRoot
                        If PWMIOLogs(DUTIdx).FileOpenedFlg = True Then
                            PWMIOLogs(DUTIdx).StreamWriter.Close()
                            PWMIOLogs(DUTIdx).Stream.Close()
                        End If

                        PWMIOLogs(DUTIdx).Stream = New IO.FileStream(PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        PWMIOLogs(DUTIdx).StreamWriter = New IO.StreamWriter(PWMIOLogs(DUTIdx).Stream)
                        PWMIOLogs(DUTIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If PWMIOLogs(DUTIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            PWMIOLogs(DUTIdx).StreamWriter.Write(HeaderList)
                            PWMIOLogs(DUTIdx).FileLineCount = 1
                        End If
                    End SyncLock
                    Return True

                ' Only index 0 of ControlLogs exists, so DUTIdx must be 0 here; any other value
                ' throws at the first assignment and OpenFile returns False.
                Case LogFileTypes.ControlLog_
                    ControlLogs(DUTIdx).FilePath = FilePath
                    ControlLogs(DUTIdx).FileName = FileName
                    ControlLogs(DUTIdx).FileExt = FileExt

                    If IsNothing(ControlLogs(DUTIdx).FileSequenceNumber) OrElse ControlLogs(DUTIdx).FileSequenceNumber = 0 Then
                        ControlLogs(DUTIdx).FileSequenceNumber = 1
                    End If
                    If forceFileSequenceNumberUpdateFlg Then
                        ControlLogs(DUTIdx).FileSequenceNumber = 1
                        Do While ControlLogs(DUTIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & ControlLogs(DUTIdx).FileName & ControlLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ControlLogs(DUTIdx).FileExt) = True Then
                                ControlLogs(DUTIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & ControlLogs(DUTIdx).FileName & ControlLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ControlLogs(DUTIdx).FileExt) = True Then
                                ControlLogs(DUTIdx).FileSequenceNumber += 1
                                ControlLogs(DUTIdx).FileLineCount = 0
                            End If
                        End If
                    End If

                    If UseFileSequenceNumberFlg Then
                        ControlLogs(DUTIdx).CurrentFilePathAndFullFileName = ControlLogs(DUTIdx).FilePath & ControlLogs(DUTIdx).FileName & ControlLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & ControlLogs(DUTIdx).FileExt
                    Else
                        ControlLogs(DUTIdx).CurrentFilePathAndFullFileName = ControlLogs(DUTIdx).FilePath & ControlLogs(DUTIdx).FileName & "." & ControlLogs(DUTIdx).FileExt
                    End If
                    If forceFileLineCountUpdateFlg Then
                        If IO.File.Exists(ControlLogs(DUTIdx).CurrentFilePathAndFullFileName) Then
                            ControlLogs(DUTIdx).FileLineCount = IO.File.ReadAllLines(ControlLogs(DUTIdx).CurrentFilePathAndFullFileName).Length
                        Else
                            ControlLogs(DUTIdx).FileLineCount = 0
                        End If
                    End If

                    SyncLock SyncRoot
                        If ControlLogs(DUTIdx).FileOpenedFlg = True Then
                            ControlLogs(DUTIdx).StreamWriter.Close()
                            ControlLogs(DUTIdx).Stream.Close()
                        End If

                        ControlLogs(DUTIdx).Stream = New IO.FileStream(ControlLogs(DUTIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        ControlLogs(DUTIdx).StreamWriter = New IO.StreamWriter(ControlLogs(DUTIdx).Stream)
                        ControlLogs(DUTIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If ControlLogs(DUTIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            ' Control logs get a title line with the application's product name
                            ' and version before the header, so a new control file starts with a
                            ' count of 2 rather than 1. Both lines are written only when
                            ' HeaderList is non-empty.
                            ControlLogs(DUTIdx).StreamWriter.Write(Application.ProductName & " v" & Application.ProductVersion & Environment.NewLine)
                            ControlLogs(DUTIdx).FileLineCount = 1

                            ControlLogs(DUTIdx).StreamWriter.Write(HeaderList)
                            ControlLogs(DUTIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                ' Same steps as Log_. This log's number is also exposed through
                ' PassFailLogFileSequenceNumber and GetFileIncrement.
                Case LogFileTypes.PassFail_
                    PassFailLogs(DUTIdx).FilePath = FilePath
                    PassFailLogs(DUTIdx).FileName = FileName
                    PassFailLogs(DUTIdx).FileExt = FileExt

                    If IsNothing(PassFailLogs(DUTIdx).FileSequenceNumber) OrElse PassFailLogs(DUTIdx).FileSequenceNumber = 0 Then
                        PassFailLogs(DUTIdx).FileSequenceNumber = 1
                    End If
                    If forceFileSequenceNumberUpdateFlg Then
                        PassFailLogs(DUTIdx).FileSequenceNumber = 1
                        Do While PassFailLogs(DUTIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & PassFailLogs(DUTIdx).FileName & PassFailLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & PassFailLogs(DUTIdx).FileExt) = True Then
                                PassFailLogs(DUTIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & PassFailLogs(DUTIdx).FileName & PassFailLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & PassFailLogs(DUTIdx).FileExt) = True Then
                                PassFailLogs(DUTIdx).FileSequenceNumber += 1
                                PassFailLogs(DUTIdx).FileLineCount = 0
                            End If
                        End If
                    End If

                    If UseFileSequenceNumberFlg Then
                        PassFailLogs(DUTIdx).CurrentFilePathAndFullFileName = PassFailLogs(DUTIdx).FilePath & PassFailLogs(DUTIdx).FileName & PassFailLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & PassFailLogs(DUTIdx).FileExt
                    Else
                        PassFailLogs(DUTIdx).CurrentFilePathAndFullFileName = PassFailLogs(DUTIdx).FilePath & PassFailLogs(DUTIdx).FileName & "." & PassFailLogs(DUTIdx).FileExt
                    End If

                    If forceFileLineCountUpdateFlg Then
                        If IO.File.Exists(PassFailLogs(DUTIdx).CurrentFilePathAndFullFileName) Then
                            PassFailLogs(DUTIdx).FileLineCount = IO.File.ReadAllLines(PassFailLogs(DUTIdx).CurrentFilePathAndFullFileName).Length
                        Else
                            PassFailLogs(DUTIdx).FileLineCount = 0
                        End If
                    End If

                    SyncLock SyncRoot
                        If PassFailLogs(DUTIdx).FileOpenedFlg = True Then
                            PassFailLogs(DUTIdx).StreamWriter.Close()
                            PassFailLogs(DUTIdx).Stream.Close()
                        End If

                        PassFailLogs(DUTIdx).Stream = New IO.FileStream(PassFailLogs(DUTIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        PassFailLogs(DUTIdx).StreamWriter = New IO.StreamWriter(PassFailLogs(DUTIdx).Stream)
                        PassFailLogs(DUTIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If PassFailLogs(DUTIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            PassFailLogs(DUTIdx).StreamWriter.Write(HeaderList)
                            PassFailLogs(DUTIdx).FileLineCount = 1
                        End If
                    End SyncLock
                    Return True

                ' Keyed by (DUTIdx, LogIdx), where LogIdx is a position in TesterCOMLogIndexes (0
                ' to 7).
                Case LogFileTypes.TesterCOM_
                    TesterCOMLogs(DUTIdx, LogIdx).FilePath = FilePath
                    TesterCOMLogs(DUTIdx, LogIdx).FileName = FileName
                    TesterCOMLogs(DUTIdx, LogIdx).FileExt = FileExt

                    If IsNothing(TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber) OrElse TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber = 0 Then
                        TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber = 1
                    End If
                    If forceFileSequenceNumberUpdateFlg Then
                        TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber = 1
                        Do While TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber < MaxSequenceCount
                            If IO.File.Exists(FilePath & TesterCOMLogs(DUTIdx, LogIdx).FileName & TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & TesterCOMLogs(DUTIdx, LogIdx).FileExt) = True Then
                                TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    Else
                        If UseFileSequenceNumberFlg = True Then
                            If IO.File.Exists(FilePath & TesterCOMLogs(DUTIdx, LogIdx).FileName & TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & TesterCOMLogs(DUTIdx, LogIdx).FileExt) = True Then
                                TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber += 1
                                TesterCOMLogs(DUTIdx, LogIdx).FileLineCount = 0
                            End If
                        End If
                    End If

                    If UseFileSequenceNumberFlg Then
                        TesterCOMLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName = TesterCOMLogs(DUTIdx, LogIdx).FilePath & TesterCOMLogs(DUTIdx, LogIdx).FileName & TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")) & "." & TesterCOMLogs(DUTIdx, LogIdx).FileExt
                    Else
                        TesterCOMLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName = TesterCOMLogs(DUTIdx, LogIdx).FilePath & TesterCOMLogs(DUTIdx, LogIdx).FileName & "." & TesterCOMLogs(DUTIdx, LogIdx).FileExt
                    End If
                    If forceFileLineCountUpdateFlg Then
                        If IO.File.Exists(TesterCOMLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName) Then
                            TesterCOMLogs(DUTIdx, LogIdx).FileLineCount = IO.File.ReadAllLines(TesterCOMLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName).Length
                        Else
                            TesterCOMLogs(DUTIdx, LogIdx).FileLineCount = 0
                        End If
                    End If

                    SyncLock SyncRoot
                        If TesterCOMLogs(DUTIdx, LogIdx).FileOpenedFlg = True Then
                            TesterCOMLogs(DUTIdx, LogIdx).StreamWriter.Close()
                            TesterCOMLogs(DUTIdx, LogIdx).Stream.Close()
                        End If

                        TesterCOMLogs(DUTIdx, LogIdx).Stream = New IO.FileStream(TesterCOMLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName, IO.FileMode.Append, IO.FileAccess.Write)
                        TesterCOMLogs(DUTIdx, LogIdx).StreamWriter = New IO.StreamWriter(TesterCOMLogs(DUTIdx, LogIdx).Stream)
                        TesterCOMLogs(DUTIdx, LogIdx).FileOpenedFlg = True

                        'Dont count the header in the number of lines
                        If TesterCOMLogs(DUTIdx, LogIdx).FileLineCount = 0 AndAlso HeaderList.Length > 0 Then
                            TesterCOMLogs(DUTIdx, LogIdx).StreamWriter.Write(HeaderList)
                            TesterCOMLogs(DUTIdx, LogIdx).FileLineCount = 1
                        End If
                    End SyncLock
                    Return True

            End Select
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Closes the writer and stream of one log, zeroes its line count and clears the open flag. The
    ''' path parts and sequence number are kept, so a later OpenFile or ForceOpen write continues
    ''' from them. A log that is not open is left alone and still yields True; unknown types or bad
    ''' indexes give False. The open-flag test runs before SyncRoot is taken.
    ''' </summary>
    Public Shared Function CloseFile(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.Log_
                    If TestLogs(DUTIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            TestLogs(DUTIdx).StreamWriter.Close()
                            TestLogs(DUTIdx).Stream.Close()
                            ' With the count at 0, the next OpenFile writes the header again
                            ' unless it recounts a non-empty file from disk.
                            TestLogs(DUTIdx).FileLineCount = 0
                            TestLogs(DUTIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

                Case LogFileTypes.LogData_
                    ' Data logs close per (DUTIdx, LogIdx); closing one data log leaves the DUT's
                    ' other data logs open.
                    If DataLogs(DUTIdx, LogIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            DataLogs(DUTIdx, LogIdx).StreamWriter.Close()
                            DataLogs(DUTIdx, LogIdx).Stream.Close()
                            DataLogs(DUTIdx, LogIdx).FileLineCount = 0
                            DataLogs(DUTIdx, LogIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

                Case LogFileTypes.CAN_
                    If CANLogs(DUTIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            CANLogs(DUTIdx).StreamWriter.Close()
                            CANLogs(DUTIdx).Stream.Close()
                            CANLogs(DUTIdx).FileLineCount = 0
                            CANLogs(DUTIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

                Case LogFileTypes.PWMIO_
                    If PWMIOLogs(DUTIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            PWMIOLogs(DUTIdx).StreamWriter.Close()
                            PWMIOLogs(DUTIdx).Stream.Close()
                            PWMIOLogs(DUTIdx).FileLineCount = 0
                            PWMIOLogs(DUTIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

                Case LogFileTypes.Error_
                    If ErrorLogs(DUTIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            ErrorLogs(DUTIdx).StreamWriter.Close()
                            ErrorLogs(DUTIdx).Stream.Close()
                            ErrorLogs(DUTIdx).FileLineCount = 0
                            ErrorLogs(DUTIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

                Case LogFileTypes.ExtraCAN_
                    If ExtraCAN(DUTIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            ExtraCAN(DUTIdx).StreamWriter.Close()
                            ExtraCAN(DUTIdx).Stream.Close()
                            ExtraCAN(DUTIdx).FileLineCount = 0
                            ExtraCAN(DUTIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

                Case LogFileTypes.ControlLog_
                    ' Only ControlLogs(0) exists, so any other DUTIdx throws into the Catch and
                    ' CloseFile returns False.
                    If ControlLogs(DUTIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            ControlLogs(DUTIdx).StreamWriter.Close()
                            ControlLogs(DUTIdx).Stream.Close()
                            ControlLogs(DUTIdx).FileLineCount = 0
                            ControlLogs(DUTIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

                Case LogFileTypes.PassFail_
                    If PassFailLogs(DUTIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            PassFailLogs(DUTIdx).StreamWriter.Close()
                            PassFailLogs(DUTIdx).Stream.Close()
                            PassFailLogs(DUTIdx).FileLineCount = 0
                            PassFailLogs(DUTIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

                Case LogFileTypes.TesterCOM_
                    If TesterCOMLogs(DUTIdx, LogIdx).FileOpenedFlg = True Then
                        SyncLock SyncRoot
                            TesterCOMLogs(DUTIdx, LogIdx).StreamWriter.Close()
                            TesterCOMLogs(DUTIdx, LogIdx).Stream.Close()
                            TesterCOMLogs(DUTIdx, LogIdx).FileLineCount = 0
                            TesterCOMLogs(DUTIdx, LogIdx).FileOpenedFlg = False
                        End SyncLock
                    End If
                    Return True

            End Select
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Public record describing one file by name, date, length and a deletion flag.
    ''' </summary>
    Public Structure FileInfoStruct
        Dim Filename As String
        Dim FileDate As Date
        Dim FileLength As Long
        Dim FileDeletedFlg As Boolean
    End Structure

    Public Structure FolderInfoStruct
        Dim ParentFolderName As String
        Dim Foldername As String
        Dim FolderLastWriteTime As Date
        Dim DeleteEngineeringLogsOlderThenDays As String
    End Structure

    ''' <summary>
    ''' Result record for a file operation: the file name, a FileOpenStatus outcome, and free-text
    ''' error and extra details.
    ''' </summary>
    Public Structure FileOpenStatusStruct
        Dim FileName As String
        Dim Status As FileOpenStatus
        Dim _Error As String
        Dim Extra As String

        ''' <summary>
        ''' Unknown is member 0, so a newly declared FileOpenStatusStruct starts with Status set to
        ''' Unknown.
        ''' </summary>
        Public Enum FileOpenStatus
            Unknown
            Success
            Opened
            DoesNotExist
            LockedByOtherProcess
            ErrorDuringRead
            UnhandledErrorDuringRead
            NoFileDefined
            ErrorDuringWrite
            UnhandledErrorDuringWrite
            CompareFailed
        End Enum

    End Structure

    ''' <summary>
    ''' Appends FileContents to one log exactly as given (Write, not WriteLine, so callers supply
    ''' line endings) and counts the call as one line. With validateLineCountFlg, a log whose count
    ''' already exceeds MaxLineCount first moves to its next sequence number, and HeaderList goes to
    ''' the new file. With ForceOpen, a closed log is opened from its stored parts; without it, a
    ''' write to a closed log does nothing but still returns True. Returns False for unknown types
    ''' or caught exceptions.
    ''' </summary>
    Public Shared Function WriteFile(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer, ByVal validateLineCountFlg As Boolean, ByVal FileContents As String, ByVal HeaderList As String, Optional ByVal ForceOpen As Boolean = False) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.Log_
                    ' Rollover example: a header sets the count to 1 and each write adds 1, so
                    ' after 32000 writes the count is 32001 and the next call opens file n+1
                    ' before writing. It gets the new number through the single-step bump in
                    ' OpenFile, since file n exists. Without a header, 32001 writes fit before
                    ' rollover.
                    If validateLineCountFlg = True Then
                        If TestLogs(DUTIdx).FileLineCount > MaxLineCount Then
                            OpenFile(DUTIdx, LogIdx, LogFileType, TestLogs(DUTIdx).FilePath, TestLogs(DUTIdx).FileName, TestLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    ' The rollover above runs before this lock is taken. OpenFile enters SyncRoot
                    ' again for its own swap, which the same thread is allowed to do.
                    SyncLock SyncRoot
                        If TestLogs(DUTIdx).FileOpenedFlg = False Then
                            ' Reopens from the stored parts with sequence numbering on, so a
                            ' closed log resumes at its stored number, or at the next one if that
                            ' file already exists.
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, TestLogs(DUTIdx).FilePath, TestLogs(DUTIdx).FileName, TestLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If TestLogs(DUTIdx).FileOpenedFlg = True Then
                            ' StreamWriter buffers this text. It reaches disk when the buffer
                            ' fills or the writer is closed by CloseFile, a rollover or a reopen;
                            ' the error log is the exception, since it flushes after every write.
                            TestLogs(DUTIdx).StreamWriter.Write(FileContents)
                            TestLogs(DUTIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                Case LogFileTypes.LogData_
                    If validateLineCountFlg = True Then
                        If DataLogs(DUTIdx, LogIdx).FileLineCount > MaxLineCount Then
                            ' With saving enabled, the full path of the file being left is queued
                            ' before OpenFile moves the entry to the new name; after OpenFile,
                            ' CurrentFilePathAndFullFileName already names the new file. Only the
                            ' data, CAN and PWMIO kinds queue on rollover.
                            If SaveLogsFilenames Then
                                DataLogsFileNames(DUTIdx, LogIdx).Enqueue(DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName)
                            End If
                            OpenFile(DUTIdx, LogIdx, LogFileType, DataLogs(DUTIdx, LogIdx).FilePath, DataLogs(DUTIdx, LogIdx).FileName, DataLogs(DUTIdx, LogIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    SyncLock SyncRoot
                        If DataLogs(DUTIdx, LogIdx).FileOpenedFlg = False Then
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, DataLogs(DUTIdx, LogIdx).FilePath, DataLogs(DUTIdx, LogIdx).FileName, DataLogs(DUTIdx, LogIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If DataLogs(DUTIdx, LogIdx).FileOpenedFlg = True Then
                            DataLogs(DUTIdx, LogIdx).StreamWriter.Write(FileContents)
                            DataLogs(DUTIdx, LogIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                Case LogFileTypes.CAN_
                    If validateLineCountFlg = True Then
                        If CANLogs(DUTIdx).FileLineCount > MaxLineCount Then
                            If SaveLogsFilenames Then
                                ' Same rollover queueing, for the DUT's CAN log.
                                CANLogsFileNames(DUTIdx).Enqueue(CANLogs(DUTIdx).CurrentFilePathAndFullFileName)
                            End If
                            OpenFile(DUTIdx, LogIdx, LogFileType, CANLogs(DUTIdx).FilePath, CANLogs(DUTIdx).FileName, CANLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    SyncLock SyncRoot
                        If CANLogs(DUTIdx).FileOpenedFlg = False Then
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, CANLogs(DUTIdx).FilePath, CANLogs(DUTIdx).FileName, CANLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If CANLogs(DUTIdx).FileOpenedFlg = True Then
                            CANLogs(DUTIdx).StreamWriter.Write(FileContents)
                            CANLogs(DUTIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                Case LogFileTypes.PWMIO_
                    If validateLineCountFlg = True Then
                        If PWMIOLogs(DUTIdx).FileLineCount > MaxLineCount Then
                            If SaveLogsFilenames Then
                                ' Same rollover queueing, for the DUT's PWMIO log.
                                PWMIOLogsFileNames(DUTIdx).Enqueue(PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName)
                            End If
                            OpenFile(DUTIdx, LogIdx, LogFileType, PWMIOLogs(DUTIdx).FilePath, PWMIOLogs(DUTIdx).FileName, PWMIOLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    SyncLock SyncRoot
                        If PWMIOLogs(DUTIdx).FileOpenedFlg = False Then
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, PWMIOLogs(DUTIdx).FilePath, PWMIOLogs(DUTIdx).FileName, PWMIOLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If PWMIOLogs(DUTIdx).FileOpenedFlg = True Then
                            PWMIOLogs(DUTIdx).StreamWriter.Write(FileContents)
                            PWMIOLogs(DUTIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                Case LogFileTypes.Error_
                    If validateLineCountFlg = True Then
                        ' Error logs roll over like the others, but their old paths are not
                        ' queued.
                        If ErrorLogs(DUTIdx).FileLineCount > MaxLineCount Then
                            OpenFile(DUTIdx, LogIdx, LogFileType, ErrorLogs(DUTIdx).FilePath, ErrorLogs(DUTIdx).FileName, ErrorLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    SyncLock SyncRoot
                        If ErrorLogs(DUTIdx).FileOpenedFlg = False Then
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, ErrorLogs(DUTIdx).FilePath, ErrorLogs(DUTIdx).FileName, ErrorLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If ErrorLogs(DUTIdx).FileOpenedFlg = True Then
                            ErrorLogs(DUTIdx).StreamWriter.Write(FileContents)
                            ' The error log is flushed after each write, so its entries reach disk
                            ' even if the process ends before the writer is closed.
                            ErrorLogs(DUTIdx).StreamWriter.Flush()
                            ErrorLogs(DUTIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                Case LogFileTypes.ExtraCAN_
                    If validateLineCountFlg = True Then
                        If ExtraCAN(DUTIdx).FileLineCount > MaxLineCount Then
                            OpenFile(DUTIdx, LogIdx, LogFileType, ExtraCAN(DUTIdx).FilePath, ExtraCAN(DUTIdx).FileName, ExtraCAN(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    SyncLock SyncRoot
                        If ExtraCAN(DUTIdx).FileOpenedFlg = False Then
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, ExtraCAN(DUTIdx).FilePath, ExtraCAN(DUTIdx).FileName, ExtraCAN(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If ExtraCAN(DUTIdx).FileOpenedFlg = True Then
                            ExtraCAN(DUTIdx).StreamWriter.Write(FileContents)
                            ExtraCAN(DUTIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                Case LogFileTypes.ControlLog_
                    If validateLineCountFlg = True Then
                        ' A control log rolls over like any other. The new file again gets the
                        ' title line and the header when HeaderList is non-empty.
                        If ControlLogs(DUTIdx).FileLineCount > MaxLineCount Then
                            OpenFile(DUTIdx, LogIdx, LogFileType, ControlLogs(DUTIdx).FilePath, ControlLogs(DUTIdx).FileName, ControlLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    SyncLock SyncRoot
                        If ControlLogs(DUTIdx).FileOpenedFlg = False Then
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, ControlLogs(DUTIdx).FilePath, ControlLogs(DUTIdx).FileName, ControlLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If ControlLogs(DUTIdx).FileOpenedFlg = True Then
                            ControlLogs(DUTIdx).StreamWriter.Write(FileContents)
                            ControlLogs(DUTIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                Case LogFileTypes.PassFail_
                    If validateLineCountFlg = True Then
                        If PassFailLogs(DUTIdx).FileLineCount > MaxLineCount Then
                            OpenFile(DUTIdx, LogIdx, LogFileType, PassFailLogs(DUTIdx).FilePath, PassFailLogs(DUTIdx).FileName, PassFailLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    SyncLock SyncRoot
                        If PassFailLogs(DUTIdx).FileOpenedFlg = False Then
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, PassFailLogs(DUTIdx).FilePath, PassFailLogs(DUTIdx).FileName, PassFailLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If PassFailLogs(DUTIdx).FileOpenedFlg = True Then
                            PassFailLogs(DUTIdx).StreamWriter.Write(FileContents)
                            PassFailLogs(DUTIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True

                Case LogFileTypes.TesterCOM_
                    If validateLineCountFlg = True Then
                        ' Tester COM logs roll over per (DUTIdx, LogIdx), so each of the eight COM
                        ' logs of a DUT keeps its own count.
                        If TesterCOMLogs(DUTIdx, LogIdx).FileLineCount > MaxLineCount Then
                            OpenFile(DUTIdx, LogIdx, LogFileType, TesterCOMLogs(DUTIdx, LogIdx).FilePath, TesterCOMLogs(DUTIdx, LogIdx).FileName, TesterCOMLogs(DUTIdx, LogIdx).FileExt, True, False, False, HeaderList, 0)
                        End If
                    End If

                    SyncLock SyncRoot
                        If TesterCOMLogs(DUTIdx, LogIdx).FileOpenedFlg = False Then
                            If ForceOpen Then
                                OpenFile(DUTIdx, LogIdx, LogFileType, TesterCOMLogs(DUTIdx, LogIdx).FilePath, TesterCOMLogs(DUTIdx, LogIdx).FileName, TesterCOMLogs(DUTIdx, LogIdx).FileExt, True, False, False, HeaderList, 0)
                            End If
                        End If

                        If TesterCOMLogs(DUTIdx, LogIdx).FileOpenedFlg = True Then
                            TesterCOMLogs(DUTIdx, LogIdx).StreamWriter.Write(FileContents)
                            TesterCOMLogs(DUTIdx, LogIdx).FileLineCount += 1
                        End If
                    End SyncLock
                    Return True
            End Select
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the raw, unpadded sequence number of a DUT's error, test or pass/fail log. Every
    ''' other type gives 0, the same value a never-opened entry holds. There is no Try here, so a
    ''' bad DUTIdx or unset arrays throw to the caller.
    ''' </summary>
    Public Shared Function GetFileIncrement(ByVal DUTIdx As Integer, ByVal LogFileType As LogFileTypes) As Integer
        Select Case LogFileType
            Case LogFileTypes.Error_
                Return ErrorLogs(DUTIdx).FileSequenceNumber
            Case LogFileTypes.Log_
                Return TestLogs(DUTIdx).FileSequenceNumber
            Case LogFileTypes.PassFail_
                Return PassFailLogs(DUTIdx).FileSequenceNumber
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Holds one file name per ExtraFileNameTypes member for a DUT: GraphIMG at index 0 and
    ''' GraphData at index 1 of FileName.
    ''' </summary>
    Public Structure ExtraFileNamesStruct
        Enum ExtraFileNameTypes
            GraphIMG
            GraphData
        End Enum
        Dim FileName() As String
        Dim FileNameLength As Integer
        ''' <summary>
        ''' Must run before GetFileNames. It sizes FileName to the member count (2) and fills it
        ''' with empty strings, because GetFileNames reads each entry's Length. SetupLogDimensions
        ''' calls it for every DUT.
        ''' </summary>
        Public Sub Initialize()
            FileNameLength = System.Enum.GetNames(GetType(ExtraFileNameTypes)).Length
            ReDim FileName(FileNameLength - 1)
            For Idx As Integer = 0 To FileNameLength - 1
                FileName(Idx) = ""
            Next
        End Sub
        ''' <summary>
        ''' Joins the non-empty names, each followed by ';'. If only the image name img.png is set,
        ''' the result is img.png;. If both names are empty, the result is an empty string.
        ''' </summary>
        Public Function GetFileNames() As String
            Dim FileNamesSB As New Text.StringBuilder
            For Idx As Integer = 0 To FileNameLength - 1
                If FileName(Idx).Length > 0 Then
                    FileNamesSB.Append(FileName(Idx))
                    FileNamesSB.Append(";")
                End If
            Next
            Return FileNamesSB.ToString
        End Function
    End Structure

    ''' <summary>
    ''' ExtraFileNameType is the index into FileName (0 for the graph image, 1 for graph data); any
    ''' other value throws, since there is no Try. The array element is written in place, so the
    ''' stored struct changes. FileName must not be Nothing, because GetFileNames reads its Length.
    ''' </summary>
    Public Shared Sub SetExtraFileName(ByVal DUTIdx As Integer, ByVal ExtraFileNameType As Integer, ByVal FileName As String)
        ExtraFileNames(DUTIdx).FileName(ExtraFileNameType) = FileName
    End Sub

    ''' <summary>
    ''' Builds a list of bare file names, with no directory and each ending in ';', for one DUT. It
    ''' lists the test, error and pass/fail logs at their current padded numbers, each data log that
    ''' has lines, the CAN log, then the extra names. Names are rebuilt from the stored parts with
    ''' padding even for logs opened without sequence numbers. There is no Try, so unset arrays or a
    ''' bad index throw.
    ''' </summary>
    Public Shared Function GetAllOpenFileNames(ByVal DUTIdx As Integer) As String
        Dim FileNamesSB As New Text.StringBuilder

        FileNamesSB.Append(TestLogs(DUTIdx).FileName)
        FileNamesSB.Append(TestLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")))
        FileNamesSB.Append(".")
        FileNamesSB.Append(TestLogs(DUTIdx).FileExt)
        FileNamesSB.Append(";")

        FileNamesSB.Append(ErrorLogs(DUTIdx).FileName)
        FileNamesSB.Append(ErrorLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")))
        FileNamesSB.Append(".")
        FileNamesSB.Append(ErrorLogs(DUTIdx).FileExt)
        FileNamesSB.Append(";")

        FileNamesSB.Append(PassFailLogs(DUTIdx).FileName)
        FileNamesSB.Append(PassFailLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")))
        FileNamesSB.Append(".")
        FileNamesSB.Append(PassFailLogs(DUTIdx).FileExt)
        FileNamesSB.Append(";")

        ' For each data log with a non-zero count, lists the previous number (when above 1), the
        ' current one and the next one: number 4 gives ...003, ...004 and ...005. The next number
        ' is listed whether or not that file exists. A data log with count 0, as after CloseFile,
        ' is left out.
        For Idx As Integer = 0 To MaxNoOfDataLogs - 1
            If DataLogs(DUTIdx, Idx).FileLineCount > 0 Then
                If DataLogs(DUTIdx, Idx).FileSequenceNumber > 1 Then
                    FileNamesSB.Append(DataLogs(DUTIdx, Idx).FileName)
                    FileNamesSB.Append((DataLogs(DUTIdx, Idx).FileSequenceNumber - 1).ToString.PadLeft(TotalSequenceDigits, CChar("0")))
                    FileNamesSB.Append(".")
                    FileNamesSB.Append(DataLogs(DUTIdx, Idx).FileExt)
                    FileNamesSB.Append(";")
                End If

                FileNamesSB.Append(DataLogs(DUTIdx, Idx).FileName)
                FileNamesSB.Append(DataLogs(DUTIdx, Idx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")))
                FileNamesSB.Append(".")
                FileNamesSB.Append(DataLogs(DUTIdx, Idx).FileExt)
                FileNamesSB.Append(";")

                FileNamesSB.Append(DataLogs(DUTIdx, Idx).FileName)
                FileNamesSB.Append((DataLogs(DUTIdx, Idx).FileSequenceNumber + 1).ToString.PadLeft(TotalSequenceDigits, CChar("0")))
                FileNamesSB.Append(".")
                FileNamesSB.Append(DataLogs(DUTIdx, Idx).FileExt)
                FileNamesSB.Append(";")
            End If
        Next

        ' The CAN log is listed the same way but without the line-count test, so it appears even
        ' if it was never written.
        If CANLogs(DUTIdx).FileSequenceNumber > 1 Then
            FileNamesSB.Append(CANLogs(DUTIdx).FileName)
            FileNamesSB.Append((CANLogs(DUTIdx).FileSequenceNumber - 1).ToString.PadLeft(TotalSequenceDigits, CChar("0")))
            FileNamesSB.Append(".")
            FileNamesSB.Append(CANLogs(DUTIdx).FileExt)
            FileNamesSB.Append(";")
        End If

        FileNamesSB.Append(CANLogs(DUTIdx).FileName)
        FileNamesSB.Append(CANLogs(DUTIdx).FileSequenceNumber.ToString.PadLeft(TotalSequenceDigits, CChar("0")))
        FileNamesSB.Append(".")
        FileNamesSB.Append(CANLogs(DUTIdx).FileExt)
        FileNamesSB.Append(";")

        ' With a CAN number of 1, only ...001 and ...002 are listed, because the previous-number
        ' step needs a number above 1.
        FileNamesSB.Append(CANLogs(DUTIdx).FileName)
        FileNamesSB.Append((CANLogs(DUTIdx).FileSequenceNumber + 1).ToString.PadLeft(TotalSequenceDigits, CChar("0")))
        FileNamesSB.Append(".")
        FileNamesSB.Append(CANLogs(DUTIdx).FileExt)
        FileNamesSB.Append(";")

        ' Extra names come last and already carry their own ';' separators.
        FileNamesSB.Append(ExtraFileNames(DUTIdx).GetFileNames)

        Return FileNamesSB.ToString
    End Function

    ''' <summary>
    ''' Allocates every per-DUT array from NoOfDuts and MaxNoOfDataLogs, creates empty name queues
    ''' and initializes the extra-name slots. ReDim without Preserve replaces all entries, so
    ''' writers still open are dropped without being closed; close files before calling it again. A
    ''' NoOfDuts of 0 gives empty arrays.
    ''' </summary>
    Public Shared Sub SetupLogDimensions()
        ReDim TestLogs(NoOfDuts - 1)
        ReDim DataLogs(NoOfDuts - 1, MaxNoOfDataLogs - 1)
        ReDim ErrorLogs(NoOfDuts - 1)
        ReDim ExtraCAN(NoOfDuts - 1)
        ' Only one control log exists, whatever the DUT count.
        ReDim ControlLogs(0)
        ReDim CANLogs(NoOfDuts - 1)
        ReDim PassFailLogs(NoOfDuts - 1)
        ' The second bound comes from the TesterCOMLogIndexes member count: 8 members give LogIdx
        ' 0 to 7.
        ReDim TesterCOMLogs(NoOfDuts - 1, System.Enum.GetNames(GetType(TesterCOMLogIndexes)).Length - 1)
        ReDim PWMIOLogs(NoOfDuts - 1)

        ReDim DataLogsFileNames(NoOfDuts - 1, MaxNoOfDataLogs - 1)
        ReDim CANLogsFileNames(NoOfDuts - 1)
        ReDim PWMIOLogsFileNames(NoOfDuts - 1)
        ReDim ExtraFileNames(NoOfDuts - 1)

        ' Each queue is created here so that WriteFile's enqueue and ClearLogsFileNames can use it
        ' without a Nothing check.
        For DutIdx As Integer = 0 To NoOfDuts - 1
            For LogIdx As Integer = 0 To MaxNoOfDataLogs - 1
                DataLogsFileNames(DutIdx, LogIdx) = New Queue(Of String)()
            Next
            CANLogsFileNames(DutIdx) = New Queue(Of String)()
            PWMIOLogsFileNames(DutIdx) = New Queue(Of String)()
            ExtraFileNames(DutIdx).Initialize()
        Next

        ' Queueing is switched off on every setup.
        SaveLogsFilenames = False
    End Sub

    ''' <summary>
    ''' Controls whether WriteFile queues the paths of data, CAN and PWMIO files it rolls away from.
    ''' Call it after SetupLogDimensions, which resets the setting.
    ''' </summary>
    Public Shared Sub SaveLogsFileNamesEnabled(ByVal Enable As Boolean)
        SaveLogsFilenames = Enable
    End Sub

    ''' <summary>
    ''' Reopens one log from its stored path parts with sequence numbering on and no scan. If the
    ''' file for the current number exists, the log moves to the next number and its header is
    ''' written; otherwise the current number is reused and the file is appended to. OpenFile's
    ''' result is not passed back.
    ''' </summary>
    Public Shared Function ForceNewFile(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer, ByVal validateLineCountFlg As Boolean, ByVal HeaderList As String) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.Log_
                    OpenFile(DUTIdx, LogIdx, LogFileType, TestLogs(DUTIdx).FilePath, TestLogs(DUTIdx).FileName, TestLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True

                Case LogFileTypes.LogData_
                    OpenFile(DUTIdx, LogIdx, LogFileType, DataLogs(DUTIdx, LogIdx).FilePath, DataLogs(DUTIdx, LogIdx).FileName, DataLogs(DUTIdx, LogIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True

                Case LogFileTypes.CAN_
                    OpenFile(DUTIdx, LogIdx, LogFileType, CANLogs(DUTIdx).FilePath, CANLogs(DUTIdx).FileName, CANLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True

                Case LogFileTypes.PWMIO_
                    OpenFile(DUTIdx, LogIdx, LogFileType, PWMIOLogs(DUTIdx).FilePath, PWMIOLogs(DUTIdx).FileName, PWMIOLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True

                Case LogFileTypes.Error_
                    OpenFile(DUTIdx, LogIdx, LogFileType, ErrorLogs(DUTIdx).FilePath, ErrorLogs(DUTIdx).FileName, ErrorLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True

                Case LogFileTypes.ExtraCAN_
                    OpenFile(DUTIdx, LogIdx, LogFileType, ExtraCAN(DUTIdx).FilePath, ExtraCAN(DUTIdx).FileName, ExtraCAN(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True

                Case LogFileTypes.ControlLog_
                    OpenFile(DUTIdx, LogIdx, LogFileType, ControlLogs(DUTIdx).FilePath, ControlLogs(DUTIdx).FileName, ControlLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True

                Case LogFileTypes.PassFail_
                    OpenFile(DUTIdx, LogIdx, LogFileType, PassFailLogs(DUTIdx).FilePath, PassFailLogs(DUTIdx).FileName, PassFailLogs(DUTIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True

                Case LogFileTypes.TesterCOM_
                    OpenFile(DUTIdx, LogIdx, LogFileType, TesterCOMLogs(DUTIdx, LogIdx).FilePath, TesterCOMLogs(DUTIdx, LogIdx).FileName, TesterCOMLogs(DUTIdx, LogIdx).FileExt, True, False, False, HeaderList, 0)
                    Return True
            End Select
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Queues the current file of a data, CAN or PWMIO log as path|ExtraFileDeleteInfo, for example
    ''' logs\Run000000003.txt|info. Nothing is queued before the log's first OpenFile. Other known
    ''' types do nothing and return True. This ignores SaveLogsFilenames, and the '|' suffix sets
    ''' these entries apart from the bare paths that WriteFile queues on rollover.
    ''' </summary>
    Public Shared Function AddCurrentFilePathAndFullFileNameToDeleteFileNames(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer, ByVal ExtraFileDeleteInfo As String) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.Log_
                    Return True

                Case LogFileTypes.LogData_
                    If IsNothing(DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName) = False Then
                        DataLogsFileNames(DUTIdx, LogIdx).Enqueue(DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName & "|" & ExtraFileDeleteInfo)
                    End If
                    Return True

                Case LogFileTypes.CAN_
                    If IsNothing(CANLogs(DUTIdx).CurrentFilePathAndFullFileName) = False Then
                        CANLogsFileNames(DUTIdx).Enqueue(CANLogs(DUTIdx).CurrentFilePathAndFullFileName & "|" & ExtraFileDeleteInfo)
                    End If
                    Return True

                Case LogFileTypes.PWMIO_
                    If IsNothing(PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName) = False Then
                        PWMIOLogsFileNames(DUTIdx).Enqueue(PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName & "|" & ExtraFileDeleteInfo)
                    End If
                    Return True

                Case LogFileTypes.Error_
                    Return True

                Case LogFileTypes.ExtraCAN_
                    Return True

                Case LogFileTypes.ControlLog_
                    Return True

                Case LogFileTypes.PassFail_
                    Return True

                Case LogFileTypes.TesterCOM_
                    Return True
            End Select
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Queues any PWMIO file as Filename|ExtraFileDeleteInfo when both strings are non-empty; if
    ''' either is empty nothing is queued, but True is still returned. Any other type gives False,
    ''' as does a Nothing string, whose Length read throws into the Catch.
    ''' </summary>
    Public Shared Function AddPWMIOFileNameToDeleteFileNames(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer, ByVal Filename As String, ByVal ExtraFileDeleteInfo As String) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.PWMIO_
                    If Filename.Length > 0 AndAlso ExtraFileDeleteInfo.Length > 0 Then
                        PWMIOLogsFileNames(DUTIdx).Enqueue(Filename & "|" & ExtraFileDeleteInfo)
                    End If
                    Return True
            End Select
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the current full path of a data, CAN or PWMIO log. Any other type, a log never
    ''' opened, or an exception gives an empty string. The path is the one OpenFile last built, even
    ''' if the log has since been closed.
    ''' </summary>
    Public Shared Function GetCurrentFilePathAndFullFileName(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer) As String
        Try
            Select Case LogFileType
                Case LogFileTypes.LogData_
                    If IsNothing(DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName) = False Then
                        Return DataLogs(DUTIdx, LogIdx).CurrentFilePathAndFullFileName
                    End If

                Case LogFileTypes.CAN_
                    If IsNothing(CANLogs(DUTIdx).CurrentFilePathAndFullFileName) = False Then
                        Return CANLogs(DUTIdx).CurrentFilePathAndFullFileName
                    End If

                Case LogFileTypes.PWMIO_
                    If IsNothing(PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName) = False Then
                        Return PWMIOLogs(DUTIdx).CurrentFilePathAndFullFileName
                    End If
            End Select
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Resets the number to 0 without touching the open writer or the line count. The next OpenFile
    ''' turns 0 into 1, so an open without the scan lands on file 1, or on file 2 if file 1 exists.
    ''' </summary>
    Public Shared Function InitializeFileSequenceNumber(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.Log_
                    TestLogs(DUTIdx).FileSequenceNumber = 0
                    Return True

                Case LogFileTypes.LogData_
                    DataLogs(DUTIdx, LogIdx).FileSequenceNumber = 0
                    Return True

                Case LogFileTypes.CAN_
                    CANLogs(DUTIdx).FileSequenceNumber = 0
                    Return True

                Case LogFileTypes.PWMIO_
                    PWMIOLogs(DUTIdx).FileSequenceNumber = 0
                    Return True

                Case LogFileTypes.Error_
                    ErrorLogs(DUTIdx).FileSequenceNumber = 0
                    Return True

                Case LogFileTypes.ExtraCAN_
                    ExtraCAN(DUTIdx).FileSequenceNumber = 0
                    Return True

                Case LogFileTypes.ControlLog_
                    ControlLogs(DUTIdx).FileSequenceNumber = 0
                    Return True

                Case LogFileTypes.PassFail_
                    PassFailLogs(DUTIdx).FileSequenceNumber = 0
                    Return True

                Case LogFileTypes.TesterCOM_
                    TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber = 0
                    Return True
            End Select
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Advances the number and zeroes the line count but leaves the current writer on the old file.
    ''' The new name takes effect at the next OpenFile, which may bump once more if that numbered
    ''' file already exists, and the zeroed count makes that open write the header.
    ''' </summary>
    Public Shared Function IncrementFileSequenceNumber(ByVal DUTIdx As Integer, ByVal LogIdx As Integer, ByVal LogFileType As Integer) As Boolean
        Try
            Select Case LogFileType
                Case LogFileTypes.Log_
                    TestLogs(DUTIdx).FileSequenceNumber += 1
                    TestLogs(DUTIdx).FileLineCount = 0
                    Return True

                Case LogFileTypes.LogData_
                    DataLogs(DUTIdx, LogIdx).FileSequenceNumber += 1
                    DataLogs(DUTIdx, LogIdx).FileLineCount = 0
                    Return True

                Case LogFileTypes.CAN_
                    CANLogs(DUTIdx).FileSequenceNumber += 1
                    CANLogs(DUTIdx).FileLineCount = 0
                    Return True

                Case LogFileTypes.PWMIO_
                    PWMIOLogs(DUTIdx).FileSequenceNumber += 1
                    PWMIOLogs(DUTIdx).FileLineCount = 0
                    Return True

                Case LogFileTypes.Error_
                    ErrorLogs(DUTIdx).FileSequenceNumber += 1
                    ErrorLogs(DUTIdx).FileLineCount = 0
                    Return True

                Case LogFileTypes.ExtraCAN_
                    ExtraCAN(DUTIdx).FileSequenceNumber += 1
                    ExtraCAN(DUTIdx).FileLineCount = 0
                    Return True

                Case LogFileTypes.ControlLog_
                    ControlLogs(DUTIdx).FileSequenceNumber += 1
                    ControlLogs(DUTIdx).FileLineCount = 0
                    Return True

                Case LogFileTypes.PassFail_
                    PassFailLogs(DUTIdx).FileSequenceNumber += 1
                    PassFailLogs(DUTIdx).FileLineCount = 0
                    Return True

                Case LogFileTypes.TesterCOM_
                    TesterCOMLogs(DUTIdx, LogIdx).FileSequenceNumber += 1
                    TesterCOMLogs(DUTIdx, LogIdx).FileLineCount = 0
                    Return True
            End Select
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Moves every queued name of the DUT into one new queue: data logs in LogIdx order, then CAN,
    ''' then PWMIO, oldest first within each. The source queues are left empty, so each name is
    ''' handed out once. Before SetupLogDimensions it returns an empty queue.
    ''' </summary>
    Public Shared Function RetrieveLogsFileNames(ByVal DUTIdx As Integer) As Queue(Of String)
        Dim FileNames As New Queue(Of String)
        If IsNothing(DataLogsFileNames) = False AndAlso DataLogsFileNames.Length > 0 Then
            For LogIdx As Integer = 0 To MaxNoOfDataLogs - 1
                If IsNothing(DataLogsFileNames(DUTIdx, LogIdx)) = False AndAlso DataLogsFileNames(DUTIdx, LogIdx).Count > 0 Then
                    ' The Count test before this loop matters, because Dequeue on an empty queue
                    ' throws.
                    Do
                        FileNames.Enqueue(DataLogsFileNames(DUTIdx, LogIdx).Dequeue)
                    Loop While DataLogsFileNames(DUTIdx, LogIdx).Count <> 0
                End If
            Next
        End If
        ' Each guard checks the outer array and the DUT's queue for Nothing before reading Count,
        ' so an unset array is skipped instead of throwing.
        If IsNothing(CANLogsFileNames) = False AndAlso CANLogsFileNames.Length > 0 AndAlso IsNothing(CANLogsFileNames(DUTIdx)) = False AndAlso CANLogsFileNames(DUTIdx).Count > 0 Then
            Do
                FileNames.Enqueue(CANLogsFileNames(DUTIdx).Dequeue)
            Loop While CANLogsFileNames(DUTIdx).Count <> 0
        End If
        If IsNothing(PWMIOLogsFileNames) = False AndAlso PWMIOLogsFileNames.Length > 0 AndAlso IsNothing(PWMIOLogsFileNames(DUTIdx)) = False AndAlso PWMIOLogsFileNames(DUTIdx).Count > 0 Then
            Do
                FileNames.Enqueue(PWMIOLogsFileNames(DUTIdx).Dequeue)
            Loop While PWMIOLogsFileNames(DUTIdx).Count <> 0
        End If
        Return FileNames
    End Function

    ''' <summary>
    ''' Discards the DUT's queued names without returning them. Unlike RetrieveLogsFileNames it does
    ''' not check each queue for Nothing; SetupLogDimensions creates all of them.
    ''' </summary>
    Public Shared Sub ClearLogsFileNames(ByVal DUTIdx As Integer)
        If IsNothing(DataLogsFileNames) = False AndAlso DataLogsFileNames.Length > 0 Then
            For LogIdx As Integer = 0 To MaxNoOfDataLogs - 1
                DataLogsFileNames(DUTIdx, LogIdx).Clear()
            Next
        End If
        If IsNothing(CANLogsFileNames) = False AndAlso CANLogsFileNames.Length > 0 Then
            CANLogsFileNames(DUTIdx).Clear()
        End If
        If IsNothing(PWMIOLogsFileNames) = False AndAlso PWMIOLogsFileNames.Length > 0 Then
            PWMIOLogsFileNames(DUTIdx).Clear()
        End If
    End Sub

    ''' <summary>
    ''' Rollover threshold, compared with FileLineCount using &gt;, so a log is rolled over at its
    ''' next write once its count reaches 32001.
    ''' </summary>
    Public Const MaxLineCount As Integer = 32000
    ''' <summary>
    ''' The width of the zero-padded sequence number in file names.
    ''' </summary>
    Public Const TotalSequenceDigits As Integer = 9
    ''' <summary>
    ''' Upper bound for the forced scan. 999999999 is the largest value that fits in
    ''' TotalSequenceDigits (nine) digits, so padded names keep a fixed width up to it.
    ''' </summary>
    Private Const MaxSequenceCount As Integer = 999999999

    Public Const CANMaxLogRecordLength As Integer = 70
    Private Const DataRandomAccessLogRecordSizeDefault As Integer = 1024
    Private Const DataRandomAccessLogMaxRecordCountDefault As Integer = 1000

End Class
