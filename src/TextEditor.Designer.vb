<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbTextEditor = New System.Windows.Forms.RichTextBox()
        Me.flpTextEditor = New System.Windows.Forms.FlowLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Font_Button = New System.Windows.Forms.Button()
        Me.flpTextEditor.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbTextEditor
        '
        Me.tbTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbTextEditor.Font = New System.Drawing.Font("Courier New", 9.75!)
        Me.tbTextEditor.Location = New System.Drawing.Point(0, 0)
        Me.tbTextEditor.Name = "tbTextEditor"
        Me.tbTextEditor.Size = New System.Drawing.Size(584, 326)
        Me.tbTextEditor.TabIndex = 0
        Me.tbTextEditor.Text = ""
        Me.tbTextEditor.WordWrap = False
        '
        'flpTextEditor
        '
        Me.flpTextEditor.Controls.Add(Me.Cancel_Button)
        Me.flpTextEditor.Controls.Add(Me.OK_Button)
        Me.flpTextEditor.Controls.Add(Me.Font_Button)
        Me.flpTextEditor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.flpTextEditor.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpTextEditor.Location = New System.Drawing.Point(0, 326)
        Me.flpTextEditor.Name = "flpTextEditor"
        Me.flpTextEditor.Size = New System.Drawing.Size(584, 35)
        Me.flpTextEditor.TabIndex = 1
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 25)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 25)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = "OK"
        '
        'Font_Button
        '
        Me.Font_Button.Name = "Font_Button"
        Me.Font_Button.Size = New System.Drawing.Size(75, 25)
        Me.Font_Button.TabIndex = 3
        Me.Font_Button.Text = "Font..."
        '
        'TextEditor
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(584, 361)
        Me.Controls.Add(Me.tbTextEditor)
        Me.Controls.Add(Me.flpTextEditor)
        Me.MinimizeBox = False
        Me.Name = "TextEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TextEditor"
        Me.flpTextEditor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tbTextEditor As System.Windows.Forms.RichTextBox
    Friend WithEvents flpTextEditor As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Font_Button As System.Windows.Forms.Button
End Class
