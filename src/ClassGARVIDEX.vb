' Holds the GARVIDEX configuration as a grid of DUT rows by devices per DUT, and prepares each
' device's runtime state. Construction calls Reload, which initializes settings, loads the
' configuration file, sets how many DUT rows are active, and writes the configuration back when it
' loaded or was missing. Other load failures are reported through Notepad and a message box.
' Reload always ends in SetupInfo2, which resets flags, timers and command queues per active
' device. GetGARVIDEXIpAddress maps a DUT row and offset, or an extra device, to one entry of a
' comma-separated address list.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports System.Windows.Forms
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Partial Public Class ClassGARVIDEX
    ''' <summary>
    ''' Shared, so every instance reads and changes the same configuration, and a Reload on one
    ''' instance affects all of them.
    ''' </summary>
    Public Shared Configuration As ConfigurationStruct
    ' Mono 6.8 does not scan the references inside a class's static data when that data is one
    ' value type larger than 256 words, so the strings and arrays in Configuration were collected
    ' or moved under it. Two more static words make it scan them.
    Private Shared MonoStaticRootsPad1, MonoStaticRootsPad2 As Object
    Public Sub New()
        Reload(False)
    End Sub

    Public Sub Reload(ByVal ReloadFlg As Boolean)
        Configuration.GARVIDEXInitializeSettings()
        Dim FileOpenStatus As ClassFileHandlerForLogs.FileOpenStatusStruct = Nothing
        FileOpenStatus = New ClassFileHandlerForLogs.FileOpenStatusStruct
        FileOpenStatus = LoadGARVIDEXConfig()
        If FileOpenStatus.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.DoesNotExist OrElse
            FileOpenStatus.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success Then

            ' Active row count: with 4 DUTs, NoOfDebugAVTs 2 gives 2 rows, while -1 or 6 falls
            ' back to all 4.
            If Configuration.NoOfDebugAVTs >= 0 AndAlso Configuration.NoOfDebugAVTs <= TestForm.TestInfo.NoOfDUTs Then
                Configuration.GARVIDEXCnt = Configuration.NoOfDebugAVTs
            Else
                Configuration.GARVIDEXCnt = TestForm.TestInfo.NoOfDUTs
            End If

            If FileOpenStatus.Status = ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.DoesNotExist Then
                ' A missing file sizes the grid to every DUT, not just the active count, and fills
                ' each row with initial settings and parameters before the write below.
                ReDim Preserve Configuration.GARVIDEX(TestForm.TestInfo.NoOfDUTs - 1, Configuration.NoOfAVTsPerDut - 1)
                For j As Integer = 0 To TestForm.TestInfo.NoOfDUTs - 1 Step 1
                    Configuration.GARVIDEXInitializeSettingsForDUT(j)
                    Configuration.GARVIDEXInitializeParametersForDUT(j)
                Next
            End If

            ' Runs on both the success and missing-file paths, never after a failed load.
            WriteGARVIDEXConfig()
        ElseIf FileOpenStatus.Status <> ClassFileHandlerForLogs.FileOpenStatusStruct.FileOpenStatus.Success Then
            If Configuration.NoOfDebugAVTs >= 0 AndAlso Configuration.NoOfDebugAVTs <= TestForm.TestInfo.NoOfDUTs Then
                Configuration.GARVIDEXCnt = Configuration.NoOfDebugAVTs
            Else
                Configuration.GARVIDEXCnt = TestForm.TestInfo.NoOfDUTs
            End If
            ' The error text is saved under a unique name, and Notepad opens that name in the
            ' application's startup folder.
            If FileOpenStatus._Error.Length > 0 Then
                Dim TempErrorList As New List(Of String)
                TempErrorList.Add(FileOpenStatus._Error)
                Dim FileName As String = "GARVIDEXConfiguration_<Guid>.~sv".Replace("<Guid>", TesterCommonFunctions.GetUniqueFileName)
                TesterCommonFunctions.SaveErrorListToCSVFile(FileName, TempErrorList)
                System.Diagnostics.Process.Start("NotePad.exe", """" & Application.StartupPath & "\" & FileName & """")
            End If
            ' Shown on every failed load, even when there was no error text to open.
            MessageBox.Show("Error: " & FileOpenStatus.Status.ToString & Environment.NewLine & Environment.NewLine & "See Notepad for further Error information.", "Error Opening File: " & FileOpenStatus.FileName.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' Runs after every outcome, including a failed load.
        SetupInfo2()

    End Sub

    Public Sub SetupInfo2()
        If Configuration.GARVIDEXCnt > 0 Then

            ' Only the first GARVIDEXCnt rows are reset, and the grid must have at least that many
            ' rows; a count of 0 skips everything.
            For j As Integer = 0 To Configuration.GARVIDEXCnt - 1 Step 1
                For i As Integer = 0 To Configuration.NoOfAVTsPerDut - 1 Step 1
                    ' Each device gets the whole comma-separated list, not one entry;
                    ' GetGARVIDEXIpAddress picks a single entry.
                    Configuration.GARVIDEX(j, i).IPAddress = Configuration.IpAddresses
                    Configuration.GARVIDEX(j, i).IPPort = Configuration.IPPort
                    Configuration.GARVIDEX(j, i).ConnectOnPowerupTimer = Stopwatch.StartNew()
                    Configuration.GARVIDEX(j, i).DeviceStatusFlg = False
                    Configuration.GARVIDEX(j, i).DisconnectFlg = False
                    Configuration.GARVIDEX(j, i).ConnectFlg = False
                    Configuration.GARVIDEX(j, i).ConnectForceFlg = False
                    Configuration.GARVIDEX(j, i).ConnectForceCnt = 0
                    Configuration.GARVIDEX(j, i).ConnectForceCntMaxSeq = 0
                    Configuration.GARVIDEX(j, i).PowerUpAttempedFlg = False
                    Configuration.GARVIDEX(j, i).PowerUpConnectedFlg = False
                    Configuration.GARVIDEX(j, i).InitializedFlg = False
                    Configuration.GARVIDEX(j, i).Altered = False

                    ' A new queue replaces the one held here, so commands queued before this call
                    ' are no longer reachable through the configuration.
                    Configuration.GARVIDEX(j, i).CommandsToSend = Queue.Synchronized(New Queue)
                    Configuration.GARVIDEX(j, i).CommandsInBetweenTimer = Stopwatch.StartNew
                Next
            Next
        End If
    End Sub


#Region "External LambOperations Interface Code"

    ''' <summary>
    ''' Returns "" for negative indices or an index past the end of the list. Example: with 2
    ''' devices per DUT, DUT 1 offset 1 reads entry 3. Entries are not trimmed, so "a, b" yields "
    ''' b".
    ''' </summary>
    Public Function GetGARVIDEXIpAddress(ByVal GARVIDEXIdx As Integer, ByVal GARVIDEXOffsetOfDUTIdx As Integer) As String
        GetGARVIDEXIpAddress = ""
        If GARVIDEXIdx >= 0 AndAlso GARVIDEXOffsetOfDUTIdx >= 0 Then
            Dim IpAddresses As String() = Configuration.IpAddresses.Split(","c)
            Dim FullIdx As Integer = GARVIDEXIdx * Configuration.NoOfAVTsPerDut + GARVIDEXOffsetOfDUTIdx
            If FullIdx < IpAddresses.Length Then
                GetGARVIDEXIpAddress = IpAddresses(FullIdx)
            End If
        ElseIf Configuration.GARVIDEXExtraCnt > 0 AndAlso GARVIDEXIdx >= 0 AndAlso GARVIDEXOffsetOfDUTIdx = -1 Then
            If Configuration.UseIpAddressAfterDUTsForGARVIDEXExtraFlg Then
                Dim IpAddresses As String() = Configuration.IpAddresses.Split(","c)
                ' Extra devices take the entries after all DUT devices: with GARVIDEXCnt 4 and 2
                ' per DUT, extra device 0 reads entry 8 and extra device 1 reads entry 9.
                Dim FullIdx As Integer = Configuration.GARVIDEXCnt * Configuration.NoOfAVTsPerDut + GARVIDEXIdx
                If FullIdx < IpAddresses.Length Then
                    GetGARVIDEXIpAddress = IpAddresses(FullIdx)
                End If
            Else
                ' Here the extra list is separate and indexed directly by GARVIDEXIdx.
                Dim IpAddresses As String() = Configuration.IpAddressesExtra.Split(","c)
                Dim FullIdx As Integer = GARVIDEXIdx
                If FullIdx < IpAddresses.Length Then
                    GetGARVIDEXIpAddress = IpAddresses(FullIdx)
                End If
            End If


        End If


    End Function

#End Region

End Class
