Imports System.Threading
''' <summary>
''' Runs the program as its start does: the device stand-in on 127.0.0.1, the stand-in settings
''' pointing at it, and TestForm on a UI thread of its own. The tests reach the window through Ui.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    Public Const DevicePort As Integer = 10003
    ''' <summary>Any loopback address; SOLDABEX_TEST_ADDRESS lets runs side by side use their own.</summary>
    Public Shared ReadOnly DeviceAddress As String = If(Environment.GetEnvironmentVariable("SOLDABEX_TEST_ADDRESS"), "127.0.0.1")
    Public Form As TestForm
    Private ReadOnly UiThread As Thread
    Private ReadOnly Device As Process
    Private ReadOnly DeviceLines As New List(Of String)

    Public Sub New()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        File.WriteAllText("GARVIDEXConfiguration.ini", File.ReadAllText("../../stubs/GARVIDEXConfiguration.ini").
            Replace("IPPort = 10001", "IPPort = " & DevicePort).Replace("IpAddresses = 127.0.0.1", "IpAddresses = " & DeviceAddress))
        Device = Process.Start(New ProcessStartInfo("mono", "../../stubs/Device/bin/Debug/GARVIDEXDevice.exe " & DevicePort & " GARVIDEX423 " & DeviceAddress) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler Device.OutputDataReceived, Sub(s, e)
                                                  SyncLock DeviceLines
                                                      If e.Data IsNot Nothing Then DeviceLines.Add(e.Data)
                                                  End SyncLock
                                              End Sub
        Device.BeginOutputReadLine()
        Dim Shown As New ManualResetEventSlim
        UiThread = New Thread(Sub()
                                  Form = New TestForm
                                  AddHandler Form.Shown, Sub() Shown.Set()
                                  Application.Run(Form)
                              End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.Start()
        If Not Shown.Wait(120000) Then Throw New TimeoutException("TestForm did not open")
    End Sub

    ''' <summary>Runs on the UI thread and returns its result.</summary>
    Public Function Ui(Of T)(Work As Func(Of T)) As T
        Return CType(Form.Invoke(Work), T)
    End Function

    Public Sub Ui(Work As Action)
        Form.Invoke(Work)
    End Sub

    ''' <summary>Starts work on the UI thread without waiting, for work that opens a modal window.</summary>
    Public Sub UiBegin(Work As Action)
        Form.BeginInvoke(Work)
    End Sub

    Public Shared Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Double = 15) As Boolean
        Dim Timer = Stopwatch.StartNew()
        Do Until Condition()
            If Timer.Elapsed.TotalSeconds > Seconds Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>Waits for an open window whose title holds TitlePart, or of that type, and returns it.</summary>
    Public Function WaitForWindow(TitlePart As String, Optional Seconds As Double = 15) As Form
        Dim Found As Form = Nothing
        WaitFor(Function()
                    Found = Ui(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso (f.Text.Contains(TitlePart) OrElse f.GetType.Name = TitlePart)))
                    Return Found IsNot Nothing
                End Function, Seconds)
        Return Found
    End Function

    ''' <summary>Closes a window (a message box, a dialog) on the UI thread.</summary>
    Public Sub CloseWindow(Window As Form, Optional Result As DialogResult = DialogResult.OK)
        Ui(Sub()
               Window.DialogResult = Result
               Window.Close()
           End Sub)
    End Sub

    ''' <summary>Keys and clicks as the user gives them, through the X server.</summary>
    Public Shared Function Xdotool(Arguments As String) As String
        Using Run = Process.Start(New ProcessStartInfo("xdotool", Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim Output = Run.StandardOutput.ReadToEnd()
            Run.WaitForExit()
            Return Output
        End Using
    End Function

    ''' <summary>The lines the device stand-in has printed so far.</summary>
    Public Function DeviceOutput() As String
        SyncLock DeviceLines
            Return String.Join(vbLf, DeviceLines)
        End SyncLock
    End Function

    ''' <summary>Whether the device printed Text after position From of its output.</summary>
    Public Function DeviceGot(From As Integer, Text As String, Optional Seconds As Double = 15) As Boolean
        Return WaitFor(Function() DeviceOutput().Substring(From).Contains(Text), Seconds)
    End Function

    ''' <summary>
    ''' The GARVIDEX tab's network button as a user presses it (it takes the click only while its tab
    ''' is shown); waits until the device is connected and, with SendOnConnect, initialized.
    ''' </summary>
    Public Sub Connect()
        Dim G = TestForm.PIF.GARVIDEX.GARVIDEXControl
        Ui(Sub()
               Form.tcTestForm.SelectedIndex = 0
               G.btnNetworkState.PerformClick()
           End Sub)
        Assert.True(WaitFor(Function() Ui(Function() G.lblNetworkState.Text = "Connected" AndAlso G.btnNetworkState.Text = "Disconnect"), 30))
        With ClassGARVIDEX.Configuration.GARVIDEX(0, 0)
            Assert.True(WaitFor(Function() .InitializedFlg AndAlso Not .IsInitializingFlg AndAlso .CommandsToSend.Count = 0, 30))
        End With
    End Sub

    Public Sub Disconnect()
        Dim G = TestForm.PIF.GARVIDEX.GARVIDEXControl
        If Ui(Function() G.lblNetworkState.Text) <> "Connected" Then Return
        Ui(Sub()
               Form.tcTestForm.SelectedIndex = 0
               G.btnNetworkState.PerformClick()
           End Sub)
        Assert.True(WaitFor(Function() Ui(Function() G.lblNetworkState.Text) = "Disconnected", 30))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Ui(Sub() Form.Close())
            UiThread.Join(60000)
        Finally
            If Not Device.HasExited Then Device.Kill()
        End Try
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
