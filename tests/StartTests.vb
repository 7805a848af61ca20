''' <summary>J1: the program's start and its shell.</summary>
<Collection("Program")>
Public Class StartTests
    Private ReadOnly P As ProgramFixture

    Public Sub New(Fixture As ProgramFixture)
        P = Fixture
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithItsFourTabsAndParts()
        Dim Tabs = P.Ui(Function() P.Form.tcTestForm.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
        Assert.Equal({"GARVIDEX", "COM", "Config", "Application Log"}, Tabs)
        Assert.Same(TestForm.PIF.GARVIDEX.GARVIDEXControl, P.Ui(Function() P.Form.tpGARVIDEX.Controls(0)))
        Assert.Same(TestForm.PIF.GARVIDEX.COMControl, P.Ui(Function() P.Form.tpCOM.Controls(0)))
        Assert.IsType(Of ConfigControl)(P.Ui(Function() P.Form.tpConfig.Controls(0)))
        Assert.NotNull(ClassGARVIDEX.Configuration.GARVIDEX(0, 0).COMHandler)
    End Sub

    <Fact>
    Public Sub AboutShowsTheSplashScreenAndCloseAboutClosesIt()
        P.UiBegin(Sub() P.Form.mnuAbout.PerformClick())
        Dim About = P.WaitForWindow("SplashScreen1")
        Assert.IsType(Of SplashScreen1)(About)
        P.Ui(Sub() CType(About, SplashScreen1).btnCloseAbout.PerformClick())
        Assert.True(ProgramFixture.WaitFor(Function() Not P.Ui(Function() About.Visible)))
    End Sub
End Class
