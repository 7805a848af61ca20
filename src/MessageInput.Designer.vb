<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageInput
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MsgInputTimer = New System.Windows.Forms.Timer(Me.components)
        Me.gbMessageInput = New System.Windows.Forms.GroupBox()
        Me.tlpMessageInput = New System.Windows.Forms.TableLayoutPanel()
        Me.gbMessageInput.SuspendLayout()
        Me.SuspendLayout()
        '
        'MsgInputTimer
        '
        Me.MsgInputTimer.Enabled = True
        '
        'gbMessageInput
        '
        Me.gbMessageInput.Controls.Add(Me.tlpMessageInput)
        Me.gbMessageInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbMessageInput.Location = New System.Drawing.Point(0, 0)
        Me.gbMessageInput.Name = "gbMessageInput"
        Me.gbMessageInput.Size = New System.Drawing.Size(738, 698)
        Me.gbMessageInput.TabIndex = 0
        Me.gbMessageInput.TabStop = False
        '
        'tlpMessageInput
        '
        Me.tlpMessageInput.ColumnCount = 1
        Me.tlpMessageInput.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpMessageInput.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpMessageInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpMessageInput.Location = New System.Drawing.Point(3, 16)
        Me.tlpMessageInput.Name = "tlpMessageInput"
        Me.tlpMessageInput.RowCount = 1
        Me.tlpMessageInput.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpMessageInput.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpMessageInput.Size = New System.Drawing.Size(732, 679)
        Me.tlpMessageInput.TabIndex = 0
        '
        'nMessageInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(738, 698)
        Me.Controls.Add(Me.gbMessageInput)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "nMessageInput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MessageInput"
        Me.gbMessageInput.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MsgInputTimer As System.Windows.Forms.Timer
    Friend WithEvents gbMessageInput As System.Windows.Forms.GroupBox
    Friend WithEvents tlpMessageInput As System.Windows.Forms.TableLayoutPanel
End Class
