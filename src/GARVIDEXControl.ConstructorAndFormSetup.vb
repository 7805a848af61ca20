' Sets up the GARVIDEX control once, when it is built: the constructor creates the designer
' controls, stores the passed ClassGARVIDEX and runs SetupFormInformation. That routine fills the
' port combo box from the shared ClassGARVIDEX.Configuration, fixes table row heights and seeds
' Info defaults. It then loads or rewrites the diagnostic command messages, calls LoadConfig,
' makes sure the command log folder exists and builds a timestamped log file name.
Imports SoldaBex.ClassFileHandlerForLogs
Imports System.Threading
Imports SoldaBex.ClassGARVIDEX.Configuration

Partial Public Class GARVIDEXControl
    Inherits System.Windows.Forms.UserControl

    Private _SetupPortInformation As Boolean = False

    Private cbDisplayCOMEnabled_CheckedChanged_BypassAction As Boolean = False

    Private CANWriteSync As Object = New Object

    Private _AVTidx As Integer = 0

    Private _GARVIDEXOffsetOfDUTIdx As Integer = 0

    Private _ExtraGARVIDEXNo As Integer = -1

    Private _HasFocusTabIndex As Integer = -1

    ''' <summary>
    ''' The designer controls must exist before SetupFormInformation runs, because it fills
    ''' cbGARVIDEXPortName and sets the row heights of tblGARVIDEXSettings and tlpPorts.
    ''' </summary>
    Public Sub New(ByVal GARVIDEXClass As ClassGARVIDEX)
        InitializeComponent()
        _GARVIDEXClass = GARVIDEXClass
        SetupFormInformation()
    End Sub

    ''' <summary>
    ''' Info fields get their defaults before LoadConfig is called, and SendOnConnect is copied to
    ''' its checkbox only after that call, so the checkbox shows the value as it stands once
    ''' LoadConfig has run.
    ''' </summary>
    Private Sub SetupFormInformation()
        Dim i, GARVIDEXNo, CANCnt, LINCnt As Integer
        Dim FOS As ClassFileHandlerForLogs.FileOpenStatusStruct
        Dim ScreenRes As Double

        ScreenRes = 1.0
        ' With ScreenRes fixed at 1.0 the height is unchanged; because Height is an Integer, any
        ' other factor would have its product rounded back on assignment.
        Me.Height *= ScreenRes

        cbGARVIDEXPortName.Items.Clear()

        ' GARVIDEXNo is never changed below, so the combo box lists ports from the first GARVIDEX
        ' row only, across every AVT index i, in the order all CAN, then all LIN, then K-Line.
        GARVIDEXNo = 0
        For i = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
            For CANCnt = 0 To ClassGARVIDEX.Configuration.NoOfCANPortsPerGARVIDEX - 1
                ' When GARVIDEXCnt is 0, numbered simulated names are listed in place of the configured
                ' port names, one for every CAN slot.
                If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 Then
                    ' Names repeat for each AVT: with 2 AVTs and 2 CAN ports the list gets
                    ' SimCAN1, SimCAN2, SimCAN1, SimCAN2.
                    cbGARVIDEXPortName.Items.Add("SimCAN" + (CANCnt + 1).ToString)
                Else
                    If ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXNo, i).CAN(CANCnt).Use = True Then
                        cbGARVIDEXPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXNo, i).CAN(CANCnt).PortName)
                    End If
                End If
            Next
        Next

        For i = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
            For LINCnt = 0 To ClassGARVIDEX.Configuration.NoOfLINPortsPerGARVIDEX - 1
                If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 Then
                    cbGARVIDEXPortName.Items.Add("SimLIN" + (LINCnt + 1).ToString)
                Else
                    If ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXNo, i).LIN(LINCnt).Use = True Then
                        cbGARVIDEXPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXNo, i).LIN(LINCnt).PortName)
                    End If
                End If
            Next
        Next

        For i = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
            ' Unlike CAN and LIN, the K-Line entry depends on its Use flag in simulated mode too,
            ' and its simulated name is always SimKLINE1.
            If ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXNo, i).KLINE.Use = True Then
                If ClassGARVIDEX.Configuration.GARVIDEXCnt = 0 Then
                    cbGARVIDEXPortName.Items.Add("SimKLINE1")
                Else
                    cbGARVIDEXPortName.Items.Add(ClassGARVIDEX.Configuration.GARVIDEX(GARVIDEXNo, i).KLINE.PortName)
                End If
            End If
        Next

        ' The index is set only when the list holds at least one item, since setting
        ' ComboBox.SelectedIndex to 0 on an empty list throws ArgumentOutOfRangeException.
        _GARVIDEX.Port.Idx = 0

        If cbGARVIDEXPortName.Items.Count > 0 Then cbGARVIDEXPortName.SelectedIndex = _GARVIDEX.Port.Idx

        tblGARVIDEXSettings.RowStyles(0).Height = 200
        tblGARVIDEXSettings.RowStyles(1).Height = 376
        tblGARVIDEXSettings.RowStyles(2).Height = 100
        tblGARVIDEXSettings.RowStyles(3).Height = 48

        tlpPorts.RowStyles(0).Height = 48
        tlpPorts.RowStyles(1).Height = 48
        tlpPorts.RowStyles(2).Height = 130
        tlpPorts.RowStyles(3).Height = 1


        Info.UpdateCOMMaxRows = 200
        Info.UpdateCOMThreadSleepTime = 0.1  '0.1 Seconds (100 mS)

        ' The download folder is stored as a full path under the startup folder, while the log
        ' folder on the next line is only a name that is joined to StartupPath when it is checked
        ' below.
        Info.AVTDWNFileFolder = Application.StartupPath & "\AVTdwnFiles"
        Info.AVTCMDLogFileFolder = "AVTCMDLogFiles"
        Info.ControlBackColorName = "Wheat"
        Info.SendOnConnect = True

        Info.sc1GARVIDEX_SplitterDistance = 340

        FormatDisplayCOMSpreadSpreadSheet()

        FOS = New ClassFileHandlerForLogs.FileOpenStatusStruct
        FOS = LoadDiagnosticAVTCMDMsgs()

        ' Both a missing file and a successful load lead to the defaults being set up, written and
        ' loaded again, so a file that loaded successfully is overwritten with defaults; every
        ' other status goes to the error branch.
        If (FOS.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.DoesNotExist) Or
                (FOS.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success) Then
            SetupDiagnosticAVTCMDMsgsDefault()
            WriteDiagnosticAVTCMDMsgsDefault()
            LoadDiagnosticAVTCMDMsgs()
        Else
            If FOS.Status <> ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success Then
                ' The error text is saved and opened only when _Error is non-empty, but the
                ' message box below is shown for every failing status.
                If FOS._Error.Length > 0 Then
                    Dim ErrorList As New List(Of String)
                    Dim FName As String

                    ErrorList.Add(FOS._Error)

                    FName = ("DiagnosticAVTCMDMsgsErrors_<Guid>.~sv".Replace("<Guid>", TesterCommonFunctions.GetUniqueFileName))
                    TesterCommonFunctions.SaveErrorListToCSVFile(FName, ErrorList)

                    ' Quoting the path keeps a StartupPath that contains spaces as a single
                    ' Notepad argument.
                    Process.Start("NotePad.exe", """" & Application.StartupPath & "\" & FName & """")

                End If

                MessageBox.Show("Error: " & FOS.Status.ToString & Environment.NewLine & Environment.NewLine &
                    "See Notepad for further Error information.",
                    "Error Opening File: " & FOS.FileName.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        Dim TmpPortType, PortIdx As Integer

        TmpPortType = -1
        PortIdx = -1

        SetupcbDiagnosticCOMMsg(TmpPortType, PortIdx)

        ' DWNFileCommands is replaced with an empty list before LoadConfig and CreateDWNfiles run.
        DWNFileCommands = New List(Of DWNFileCommandStruct)
        LoadConfig()
        Try  'Check to see if directory exists. If not, set to default directory name.
            ' If the folder named after LoadConfig, for example Logs2, is missing, the name falls
            ' back to AVTCMDLogFiles and that folder is created. Errors are swallowed, so a failed
            ' create leaves the name reset but no folder on disk.
            If System.IO.Directory.Exists(Application.StartupPath & "\" & Info.AVTCMDLogFileFolder) = False Then
                Info.AVTCMDLogFileFolder = "AVTCMDLogFiles"
                System.IO.Directory.CreateDirectory(Application.StartupPath & "\AVTCMDLogFiles")
            End If
        Catch ex As Exception

        End Try

        CreateDWNfiles()
        ' The 14-digit stamp from Now runs from year to second, so names from separate sessions
        ' differ to the second; "<GARVIDEX#>" stays in the name as literal text.
        Info.AVTCMDLogFileName = Format(Now, "yyyyMMddHHmmss") & " <GARVIDEX#>_AVTCMDMessages_Log_.csv"

        cbSendInitializeOnConnect.Checked = Info.SendOnConnect

        ' The format "#0.000" always shows three decimals and at least one integer digit: 0.05
        ' shows as 0.050 and 12.3456 as 12.346.
        tbCommandsInBetweenTime.Text = ClassGARVIDEX.Configuration.CommandsInBetweenTime.ToString("#0.000")

        ClassGARVIDEX.Configuration.NetworkStateChangedFlg = True

    End Sub

End Class
