''' <summary>The program's start and its shell.</summary>
<Collection("Program")>
Public Class StartTests
    ''' <summary>
    ''' Shared fixture that xUnit passes to every test in the "Program" collection; all tests below
    ''' reach the running form through it.
    ''' </summary>
    Private ReadOnly P As ProgramFixture

    Public Sub New(Fixture As ProgramFixture)
        P = Fixture
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithItsFourTabsAndParts()
        ' Captions are read in tab order into an array, so the assertion checks both names and
        ' order.
        Dim Tabs = P.Ui(Function() P.Form.tcTestForm.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
        Assert.Equal({"GARVIDEX", "COM", "Config", "Application Log"}, Tabs)
        ' Assert.Same checks reference identity: the tab hosts the very control instance held on
        ' TestForm.PIF.GARVIDEX.
        Assert.Same(TestForm.PIF.GARVIDEX.GARVIDEXControl, P.Ui(Function() P.Form.tpGARVIDEX.Controls(0)))
        Assert.Same(TestForm.PIF.GARVIDEX.COMControl, P.Ui(Function() P.Form.tpCOM.Controls(0)))
        Assert.IsType(Of ConfigControl)(P.Ui(Function() P.Form.tpConfig.Controls(0)))
        Assert.NotNull(ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler)
    End Sub

    <Fact>
    Public Sub AboutShowsTheSplashScreenAndCloseAboutClosesIt()
        ' The About window is afterwards located by name through WaitForWindow, not taken from the
        ' click.
        P.UiBegin(Sub() P.Form.mnuAbout.PerformClick())
        Dim About = P.WaitForWindow("SplashScreen1")
        Assert.IsType(Of SplashScreen1)(About)
        P.Ui(Sub() CType(About, SplashScreen1).btnCloseAbout.PerformClick())
        ' Closing is confirmed by polling Visible until it turns false.
        Assert.True(ProgramFixture.WaitFor(Function() Not P.Ui(Function() About.Visible)))
    End Sub
    <Fact>
    Public Sub SetDefaultsResetsTheWindowLayout()
        P.Ui(Sub()
                 ' Start from a size other than the default, so the later 1270x990 check can only
                 ' pass if the button reset it.
                 P.Form.ClientSize = New Size(700, 500)
                 P.Form.tcTestForm.SelectedTab = P.Form.tpConfig
                 CType(P.Form.tpConfig.Controls(0), ConfigControl).btnSetDefaultFormSettings.PerformClick()
                 P.Form.tcTestForm.SelectedTab = P.Form.tpGARVIDEX
             End Sub)
        Assert.True(ProgramFixture.WaitFor(Function() P.Ui(Function() P.Form.ClientSize) = New Size(1270, 990)))
        ' After the reset the SetFormDefaults flag is expected to be cleared.
        Assert.False(TestForm.TestInfo.AppFlags.SetFormDefaults)
    End Sub

    ''' <summary>
    ''' File > Exit, pressed as a user does in a second copy of the program: the process ends, so
    ''' every thread stopped, and the control's settings file is saved.
    ''' </summary>
    <Fact>
    Public Sub FileExitEndsTheProcessAndSavesTheSettings()
        ' The process id in the folder name keeps concurrent runs apart; a leftover folder is
        ' removed first.
        Dim Folder = Path.Combine(Path.GetTempPath(), "SoldaBexExit" & Process.GetCurrentProcess().Id)
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        For Each FileName In Directory.GetFiles(".").Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe") OrElse f.EndsWith(".config") OrElse f.EndsWith(".ini"))
            File.Copy(FileName, Path.Combine(Folder, Path.GetFileName(FileName)))
        Next
        ' Removing the settings file means its later presence proves the exiting program wrote it.
        File.Delete(Path.Combine(Folder, "GARVIDEXControlConfig.ini"))
        Dim Program = Process.Start(New ProcessStartInfo("mono", "SoldaBex.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False})
        Try
            Dim Window = ""
            Assert.True(ProgramFixture.WaitFor(Function()
                                                   ' xdotool prints matching visible window ids of that
                                                   ' process; empty output means the window is not up
                                                   ' yet.
                                                   Window = ProgramFixture.Xdotool("search --onlyvisible --pid " & Program.Id & " --name ""SoldaBex v""").Trim()
                                                   Return Window <> ""
                                               End Function, 60))
            ' Several ids may come back, one per line; only the first is focused.
            ProgramFixture.Xdotool("windowfocus --sync " & Window.Split(CChar(vbLf))(0))
            ProgramFixture.Xdotool("key alt+f")
            ' The pause lets the File menu open before "x" selects Exit.
            Threading.Thread.Sleep(500)
            ProgramFixture.Xdotool("key x")
            Assert.True(Program.WaitForExit(30000))
            Assert.True(File.Exists(Path.Combine(Folder, "GARVIDEXControlConfig.ini")))
        Finally
            ' The process is killed if still running, so nothing outlives the test and the folder
            ' can be deleted.
            If Not Program.HasExited Then Program.Kill()
            Directory.Delete(Folder, True)
        End Try
    End Sub
End Class
