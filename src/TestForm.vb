Imports System.IO
Imports System.Threading
''' <summary>
''' The program's main window. It holds the Shared state that every part reads (worker threads
''' included), creates and hosts the parts in its tabs, and serves on its timer the flags that the
''' parts raise for their host.
''' </summary>
Public Class TestForm

#Region "..Shared state.."
    Public Class TestInfo
        Public Shared LogApplicationError As ClassErrorLog
        ''' <summary>
        ''' Passed to ClassFileHandlerForLogs.SetNoOfDuts once in the constructor, so a later change
        ''' here does not reach that call.
        ''' </summary>
        Public Shared NoOfDUTs As Integer = 1
        ''' <summary>
        ''' A request flag raised by the parts. The tick clears it and then calls
        ''' WriteGARVIDEXConfig, so several requests between two ticks give one write.
        ''' </summary>
        Public Shared GARVIDEXSaveConfigFileFlg As Boolean
        Public Shared GARVIDEXDebugCOMSND As ClassGARVIDEX.ClassCOMMessage
        Public Shared AppFlags As AppFlagsStruct
        Public Shared SystemDiagnosticsProcess As SystemDiagnosticsProcessStruct
        Public Shared DriveSpace As DriveSpaceStruct

        Public Structure AppFlagsStruct
            Dim MultipleInstance As Boolean
            Dim SetFormDefaults As Boolean
        End Structure

        Public Structure SystemDiagnosticsProcessStruct
            Dim AutoUpdateProcess As Process
            Dim IPSetupProcess As Process
        End Structure

        ''' <summary>
        ''' ValueGB is the free space of the program's drive; logging starts only above LowLimit.
        ''' </summary>
        Public Structure DriveSpaceStruct
            ''' <summary>
            ''' Free bytes divided by 1024^3, e.g. 2147483648 bytes gives 2.0. It is measured in the
            ''' constructor and again on every tick.
            ''' </summary>
            Dim ValueGB As Double
            Dim LowLimit As Double
        End Structure
    End Class

    ''' <summary>
    ''' PIF is a Structure in a Shared field, so writes through PIF.GARVIDEX change the shared value
    ''' in place. A flag set on a local copy of PIF.GARVIDEX would never be seen by the tick.
    ''' </summary>
    Public Shared PIF As PIFStruct
    Public Shared MachInfo As MachInfoStruct

    Public Structure PIFStruct
        Dim GARVIDEX As GARVIDEXStruct
        Public Structure GARVIDEXStruct
            Dim GARVIDEXControl As GARVIDEXControl
            Dim GARVIDEXClass As ClassGARVIDEX
            Dim COMControl As COMAVTControl
            ''' <summary>
            ''' A request flag that the tick clears before it refreshes the COM port list.
            ''' </summary>
            Dim GARVIDEXUpdateCom As Boolean
        End Structure
        Public Structure TestScriptStruct
            Public Structure TestScriptsContentStatusStruct
                ''' <summary>
                ''' The constructor passes a fresh instance to SetupInfo.
                ''' CompareIfFilesContentsAreTheSameAndSaveIfNot sets ChangesDetected when a
                ''' compared file differed.
                ''' </summary>
                Dim ChangesDetected As Boolean
            End Structure
        End Structure
    End Structure

    Public Structure MachInfoStruct
        Dim GARVIDEX_SplitterDistanceEnabled As Boolean
    End Structure
#End Region

    ''' <summary>
    ''' Holds the last ServeConnections pass. The tick starts a new pass only when this is Nothing
    ''' or completed, so two passes never overlap, and FormClosing waits on it.
    ''' </summary>
    Private ConnectionTask As Tasks.Task

    Public Sub New()
        InitializeComponent()

        ' A threshold of 1 GB, set before the first measurement and before the log setup below.
        TestInfo.DriveSpace.LowLimit = 1
        UpdateDriveSpace()
        ClassFileHandlerForLogs.SetNoOfDuts(TestInfo.NoOfDUTs)
        ClassFileHandlerForLogs.SetMaxNoOfDataLogs(1)
        ' Runs after both setters, so the dimensions are built for one DUT and at most one data
        ' log.
        ClassFileHandlerForLogs.SetupLogDimensions()

        ' The log's handle must exist before worker threads report through it.
        Dim AppLog As New ApplicationLogControl With {.Dock = DockStyle.Fill}
        tpApplicationLog.Controls.Add(AppLog)
        AppLog.CreateControl()
        TestInfo.LogApplicationError = New ClassErrorLog(AppLog)

        PIF.GARVIDEX.GARVIDEXClass = New ClassGARVIDEX()
        ClassGARVIDEX.ClassCOMHandler.DBConfiguration.SetupInfo(New PIFStruct.TestScriptStruct.TestScriptsContentStatusStruct)
        ' Creates a handler for every slot of the GARVIDEXCnt by NoOfAVTsPerDut grid, using the
        ' counts left by the ClassGARVIDEX constructor and SetupInfo above. ServeConnections and
        ' FormClosing skip any slot whose handler is Nothing.
        For j As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
            For i As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                ClassGARVIDEX.Configuration.GARVIDEX(j, i).COMHandler = New ClassGARVIDEX.ClassCOMHandler(j, i)
            Next
        Next

        PIF.GARVIDEX.COMControl = New COMAVTControl With {.Dock = DockStyle.Fill}
        tpCOM.Controls.Add(PIF.GARVIDEX.COMControl)
        ' Gets the same ClassGARVIDEX instance that PIF holds, so the control and the tick's
        ' config write work on one object.
        PIF.GARVIDEX.GARVIDEXControl = New GARVIDEXControl(PIF.GARVIDEX.GARVIDEXClass) With {.Dock = DockStyle.Fill}
        tpGARVIDEX.Controls.Add(PIF.GARVIDEX.GARVIDEXControl)
        tpConfig.Controls.Add(New ConfigControl With {.Dock = DockStyle.Fill})
    End Sub

    Private Sub TestForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The title is the product name, then " v", then the version.
        Text = Application.ProductName & " v" & Application.ProductVersion
        With PIF.GARVIDEX
            .COMControl.UpdatecbPortNameItems()
            .COMControl.SetControlBackColor()
            .COMControl.Resize_Invoke()
            .GARVIDEXControl.SetControlBackColor()
            .GARVIDEXControl.UpdateNetworkStatus()
            .GARVIDEXControl.UpdateDisplayAVTCMDMessageTrafficEnabled()
            .GARVIDEXControl.Resize_Invoke()
            ' Starts the update thread that FormClosing stops through StopUpdateComThreadHandler.
            .GARVIDEXControl.StartUpdateComThreadHandler()
        End With
        ' The timer starts last, so the first tick finds every control set up.
        tmrTestForm.Start()
    End Sub

    Private Sub UpdateDriveSpace()
        TestInfo.DriveSpace.ValueGB = New DriveInfo(Path.GetPathRoot(Application.StartupPath)).AvailableFreeSpace / 1024 ^ 3
    End Sub

    ''' <summary>
    ''' Serves the flags that the parts set for their host.
    ''' </summary>
    Private Sub tmrTestForm_Tick(sender As Object, e As EventArgs) Handles tmrTestForm.Tick
        With PIF.GARVIDEX
            ' Each flag is cleared before it is served. A flag raised again while it is being
            ' served is then handled on the next tick instead of being lost.
            If ClassGARVIDEX.Configuration.NetworkStateChangedFlg Then
                ClassGARVIDEX.Configuration.NetworkStateChangedFlg = False
                .GARVIDEXControl.UpdateNetworkStatus()
                .GARVIDEXControl.UpdateDisplayAVTCMDMessageTrafficEnabled()
                ' A network change also refreshes the port list, as the GARVIDEXUpdateCom request
                ' does.
                .COMControl.UpdatecbPortNameItems()
            End If
            If .GARVIDEXUpdateCom Then
                .GARVIDEXUpdateCom = False
                .COMControl.UpdatecbPortNameItems()
            End If
            If TestInfo.GARVIDEXSaveConfigFileFlg Then
                TestInfo.GARVIDEXSaveConfigFileFlg = False
                .GARVIDEXClass.WriteGARVIDEXConfig()
            End If
        End With
        If TestInfo.AppFlags.SetFormDefaults Then
            TestInfo.AppFlags.SetFormDefaults = False
            SetFormDefaults()
        End If
        UpdateDriveSpace()
        ' Connecting blocks, so the devices are served off the UI thread, one pass at a time.
        If ConnectionTask Is Nothing OrElse ConnectionTask.IsCompleted Then
            ' The pass runs on a thread-pool thread and reads PIF.GARVIDEX.GARVIDEXControl.Info
            ' from there.
            ConnectionTask = Tasks.Task.Run(AddressOf ServeConnections)
        End If
    End Sub

    ''' <summary>
    ''' Connects and disconnects each device as its flags and the connection settings ask.
    ''' </summary>
    Private Shared Sub ServeConnections()
        With ClassGARVIDEX.Configuration
            For j As Integer = 0 To .GARVIDEXCnt - 1
                For i As Integer = 0 To .NoOfAVTsPerDut - 1
                    If .GARVIDEX(j, i).COMHandler Is Nothing Then Continue For
                    ' Disconnect happens only for a device that is flagged to disconnect and is
                    ' currently up. DisconnectFlg is not cleared here.
                    If .GARVIDEX(j, i).DisconnectFlg AndAlso .GARVIDEX(j, i).DeviceStatusFlg Then
                        .GARVIDEX(j, i).COMHandler.Disconnect()
                    End If
                    ' Devices that are up or already connecting get no connect request on this
                    ' pass.
                    If .GARVIDEX(j, i).DeviceStatusFlg OrElse .GARVIDEX(j, i).isInConnect Then Continue For
                    ' The power-up connect fires once per device, because PowerUpAttempedFlg is
                    ' set here. For example, with ConnectOnPowerupTime at 5 it fires on the first
                    ' pass after that timer reaches 5 seconds.
                    If .ConnectOnPowerup AndAlso Not .GARVIDEX(j, i).PowerUpAttempedFlg AndAlso
                        .GARVIDEX(j, i).ConnectOnPowerupTimer.Elapsed.TotalSeconds >= .ConnectOnPowerupTime Then
                        .GARVIDEX(j, i).PowerUpAttempedFlg = True
                        .GARVIDEX(j, i).ConnectFlg = True
                    End If
                    ' Nothing here marks this request as done. It is raised again on every pass
                    ' while the device stays down and the DisconnectedTimer is past
                    ' DisconnectedTime.
                    If .ConnectOnLostConnectionAutomatic AndAlso .GARVIDEX(j, i).PowerUpConnectedFlg AndAlso
                        .GARVIDEX(j, i).DisconnectedTimer.Elapsed.TotalSeconds >= .DisconnectedTime Then
                        .GARVIDEX(j, i).ConnectFlg = True
                    End If
                    ' A failed attempt ends the attempts until the user asks again, which clears ErrorFlg.
                    If .GARVIDEX(j, i).ConnectFlg AndAlso Not .GARVIDEX(j, i).ErrorFlg AndAlso
                        .GARVIDEX(j, i).ConnectBetweenAttemptTimer.Elapsed.TotalSeconds >= .ConnectBetweenAttemptTime Then
                        ' SendInitializeFlg is raised only when Connect returns True and
                        ' SendOnConnect is set.
                        If .GARVIDEX(j, i).COMHandler.Connect() AndAlso PIF.GARVIDEX.GARVIDEXControl.Info.SendOnConnect Then
                            .GARVIDEX(j, i).SendInitializeFlg = True
                        End If
                    End If
                Next
            Next
        End With
    End Sub

    Private Sub SetFormDefaults()
        ' The window is restored first, so the 1270 by 990 client size and the centring apply to a
        ' normal window.
        WindowState = FormWindowState.Normal
        ClientSize = New Size(1270, 990)
        CenterToScreen()
        ' The splitter goes back to its default, and the Resize_Invoke calls below lay the
        ' controls out again.
        PIF.GARVIDEX.GARVIDEXControl.Info.sc1GARVIDEX_SplitterDistance = GARVIDEXControl.InfoStruct.Defaults.sc1GARVIDEX_SplitterDistance
        PIF.GARVIDEX.GARVIDEXControl.Resize_Invoke()
        PIF.GARVIDEX.COMControl.Resize_Invoke()
    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As EventArgs) Handles mnuAbout.Click
        ' Using disposes the box once its modal dialog closes.
        Using About As New SplashScreen1
            ' The box has no control box: as the About box it is closed with its Close About button.
            About.btnCloseAbout.Visible = True
            About.ShowDialog(Me)
        End Using
    End Sub

    Private Sub mnuSpreadSheetExample_Click(sender As Object, e As EventArgs) Handles mnuSpreadSheetExample.Click
        Dim Example As New MessageInput(New SpreadSheetInput.InfoStruct.InputArrayStruct, "SpreadSheetInput Example", -1, -1, True)
        ' Shown modeless, with this form as its owner.
        Example.Show(Me)
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        ' Close raises FormClosing, so the menu goes through the same shutdown as closing the
        ' window.
        Close()
    End Sub

    ''' <summary>
    ''' None of the parts' threads is a background thread: each is stopped here, the devices are
    ''' disconnected and what the parts marked as changed is saved, so that the process ends.
    ''' </summary>
    Private Sub TestForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The timer stops first so that no new connection pass can start. The wait then allows a
        ' running pass up to 10000 ms, and shutdown goes on even if that pass is still running.
        tmrTestForm.Stop()
        ConnectionTask?.Wait(10000)
        With PIF.GARVIDEX
            .GARVIDEXControl.StopUpdateComThreadHandler()
            COMAVTControl.Configuration.UpdateCOMThreadKill = True
            ' The diagnostic defaults are written only when marked as changed, while WriteConfig
            ' runs every time.
            If .GARVIDEXControl.Info.DiagnosticCOMCommands_UpdatedFlg Then .GARVIDEXControl.WriteDiagnosticAVTCMDMsgsDefault()
            If COMAVTControl.Configuration.DiagnosticCOMCommands_UpdatedFlg Then .COMControl.WriteDiagnosticCOMMsgsDefault()
            .GARVIDEXControl.WriteConfig()
        End With
        For j As Integer = 0 To ClassGARVIDEX.Configuration.GARVIDEXCnt - 1
            For i As Integer = 0 To ClassGARVIDEX.Configuration.NoOfAVTsPerDut - 1
                With ClassGARVIDEX.Configuration.GARVIDEX(j, i)
                    If .COMHandler Is Nothing Then Continue For
                    ' A slot with a created network connection is disconnected, and any other slot
                    ' only has its threads closed.
                    If .nwIsCreated Then .COMHandler.Disconnect() Else .COMHandler.CloseThreads()
                End With
            Next
        Next
    End Sub
End Class
