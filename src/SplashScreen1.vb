Public NotInheritable Class SplashScreen1

  Private Sub SplashScreen1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Set up the dialog text at runtime according to the application's assembly information.  
    Version.Text = Application.ProductName & " v" & Application.ProductVersion
    Version.ForeColor = Color.Red
    Copyright.Text = My.Application.Info.Copyright
    ' The box shows whatever RenderScreenSize returns for this literal, which is not plain text,
    ' so the message has to be changed in the form that function expects.
    rtbSplashScreen.Text = TesterCommonFunctions.RenderScreenSize("¾©«ß»–ž˜ß«oolß×¾»«Öß–ŒßžßŒ‹ž‘›Òžlo‘šßžppl–œž‹–o‘ßo‘ßžß‡ÉËßb–‹ßœo’pŠ‹šrÑòõòõßßßßßÒß«—šß¾»«ßžppl–œž‹–o‘ß–ŒßŒŠppl–š›ßn¾¬ß¶¬mßˆ–‹—ß‘oßš‡pršŒŒš›ßorß–’pl–š›ßˆžrrž‘‹†ÑòõòõßßßßßÒß«—šßŒoŠrœšßœo›šß™orß‹—šß¾»«ßžppl–œž‹–o‘ß–Œß‘o‹ßpro‰–›š›ÑòõòõßßßßßÒß¾ß‘o‘Òš‡œlŠŒ–‰šÓß‘o‘Òß‹rž‘Œ™šržblšßl–œš‘Œšß–Œß˜rž‘‹š›ß‹oßŠŒšß‹—šßŒo™‹ˆžršßo‘ß’Šl‹–plšßœo’pŠ‹šrŒÑòõòõ«—šß¾»«ßžppl–œž‹–o‘ß–Œß›šŒ–˜‘š›ß‹oßbšßŠŒš›ßˆ–‹—ß‹—šß°²¬ß¾©«ÒËÍÊß‹oß—šlpßˆ–‹—ß›š‰šlop’š‘‹ßš™™or‹ŒÓßž‘›ßŠ‘›šrŒ‹ž‘›ß‹—šß°²¬ß¾©«ÒËÍÊßpro‹oœolÑòõ")
    Me.rtbSplashScreen.Font = New Drawing.Font("MS Sans Serif", 10, FontStyle.Bold)
    Me.rtbSplashScreen.ReadOnly = True
    ' With the box read-only and its scroll bars off, any text past the visible area cannot be
    ' reached.
    Me.rtbSplashScreen.ScrollBars = RichTextBoxScrollBars.None
  End Sub

  Public Sub New()
    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Me.Height = 900
    ' This is set after InitializeComponent, so it overrides any size the designer gives.
    Me.Width = 1024
  End Sub

  Private Sub btnCloseAbout_Click(sender As Object, e As EventArgs) Handles btnCloseAbout.Click
    btnCloseAbout.Visible = False
    Me.Close()
  End Sub
End Class
