''' <summary>
''' Edits or shows a text, used through its default instance. The callers set the options before
''' each showing; they go back to their defaults when the window closes.
''' </summary>
Public Class TextEditor
    ''' <summary>Only hex digits and spaces can be typed.</summary>
    Public HexValuesOnly As Boolean
    ''' <summary>The most bytes (two hex digits each) that can be typed; 0 means no limit.</summary>
    Public MaxLength As Integer
    ''' <summary>Use the size and position given below instead of the window's own.</summary>
    Public DoNotUseMySettings As Boolean
    Public HideFontButton As Boolean
    Public HideCancelButton As Boolean
    Public TextEditorHeight As Integer
    Public TextEditorWidth As Integer
    Public TextEditorTop As Integer
    Public TextEditorLeft As Integer

    Private Sub TextEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Font_Button.Visible = Not HideFontButton
        Cancel_Button.Visible = Not HideCancelButton
        If DoNotUseMySettings Then
            If TextEditorHeight > 0 Then Height = TextEditorHeight
            If TextEditorWidth > 0 Then Width = TextEditorWidth
            If TextEditorTop > 0 OrElse TextEditorLeft > 0 Then
                StartPosition = FormStartPosition.Manual
                Location = New Point(TextEditorLeft, TextEditorTop)
            End If
        End If
    End Sub

    Private Sub TextEditor_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        HexValuesOnly = False
        MaxLength = 0
        DoNotUseMySettings = False
        HideFontButton = False
        HideCancelButton = False
        TextEditorHeight = 0
        TextEditorWidth = 0
        TextEditorTop = 0
        TextEditorLeft = 0
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub tbTextEditor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbTextEditor.KeyPress
        ' The digits are counted only when a limit is set and a digit is typed.
        If HexValuesOnly AndAlso Not (Char.IsControl(e.KeyChar) OrElse e.KeyChar = " "c OrElse Uri.IsHexDigit(e.KeyChar)) OrElse
            MaxLength > 0 AndAlso Uri.IsHexDigit(e.KeyChar) AndAlso
            tbTextEditor.Text.Count(AddressOf Uri.IsHexDigit) - tbTextEditor.SelectedText.Count(AddressOf Uri.IsHexDigit) >= 2 * MaxLength Then
            e.Handled = True
        End If
    End Sub

    Private Sub Font_Button_Click(sender As Object, e As EventArgs) Handles Font_Button.Click
        Using dlgFont As New FontDialog With {.Font = tbTextEditor.Font}
            If dlgFont.ShowDialog(Me) = DialogResult.OK Then tbTextEditor.Font = dlgFont.Font
        End Using
    End Sub
End Class
