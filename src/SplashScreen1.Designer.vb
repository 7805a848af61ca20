<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial NotInheritable Class SplashScreen1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents Copyright As System.Windows.Forms.Label
    Friend WithEvents DetailsLayoutPanel As System.Windows.Forms.TableLayoutPanel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen1))
      Me.tblAppTitle = New System.Windows.Forms.TableLayoutPanel()
      Me.btnCloseAbout = New System.Windows.Forms.Button()
      Me.rtbSplashScreen = New System.Windows.Forms.RichTextBox()
      Me.tlpLogo = New System.Windows.Forms.TableLayoutPanel()
      Me.MainLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
      Me.DetailsLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
      Me.lblDevelopment = New System.Windows.Forms.Label()
      Me.Copyright = New System.Windows.Forms.Label()
      Me.lblAddress = New System.Windows.Forms.Label()
      Me.lblPhone = New System.Windows.Forms.Label()
      Me.Version = New System.Windows.Forms.Label()
      Me.tblAppTitle.SuspendLayout()
      Me.tlpLogo.SuspendLayout()
      Me.DetailsLayoutPanel.SuspendLayout()
      Me.SuspendLayout()
      '
      'tblAppTitle
      '
      Me.tblAppTitle.BackColor = System.Drawing.Color.Transparent
      Me.tblAppTitle.ColumnCount = 4
      Me.tblAppTitle.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
      Me.tblAppTitle.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
      Me.tblAppTitle.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
      Me.tblAppTitle.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
      Me.tblAppTitle.Controls.Add(Me.btnCloseAbout, 3, 2)
      Me.tblAppTitle.Controls.Add(Me.rtbSplashScreen, 0, 1)
      Me.tblAppTitle.Controls.Add(Me.tlpLogo, 0, 0)
      Me.tblAppTitle.Cursor = System.Windows.Forms.Cursors.Default
      Me.tblAppTitle.Dock = System.Windows.Forms.DockStyle.Fill
      Me.tblAppTitle.Location = New System.Drawing.Point(0, 0)
      Me.tblAppTitle.Name = "tblAppTitle"
      Me.tblAppTitle.RowCount = 4
      Me.tblAppTitle.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
      Me.tblAppTitle.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
      Me.tblAppTitle.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
      Me.tblAppTitle.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
      Me.tblAppTitle.Size = New System.Drawing.Size(624, 482)
      Me.tblAppTitle.TabIndex = 2
      '
      'btnCloseAbout
      '
      Me.btnCloseAbout.Dock = System.Windows.Forms.DockStyle.Right
      Me.btnCloseAbout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.btnCloseAbout.Location = New System.Drawing.Point(527, 447)
      Me.btnCloseAbout.Name = "btnCloseAbout"
      Me.btnCloseAbout.Size = New System.Drawing.Size(94, 22)
      Me.btnCloseAbout.TabIndex = 11
      Me.btnCloseAbout.Text = "&Close About"
      Me.btnCloseAbout.UseVisualStyleBackColor = True
      Me.btnCloseAbout.Visible = False
      '
      'rtbSplashScreen
      '
      Me.rtbSplashScreen.BackColor = System.Drawing.Color.White
      Me.tblAppTitle.SetColumnSpan(Me.rtbSplashScreen, 4)
      Me.rtbSplashScreen.Dock = System.Windows.Forms.DockStyle.Fill
      Me.rtbSplashScreen.Location = New System.Drawing.Point(3, 203)
      Me.rtbSplashScreen.Name = "rtbSplashScreen"
      Me.rtbSplashScreen.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal
      Me.rtbSplashScreen.Size = New System.Drawing.Size(618, 238)
      Me.rtbSplashScreen.TabIndex = 6
      Me.rtbSplashScreen.Text = ""
      '
      'tlpLogo
      '
      Me.tlpLogo.ColumnCount = 2
      Me.tblAppTitle.SetColumnSpan(Me.tlpLogo, 4)
      Me.tlpLogo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 500.0!))
      Me.tlpLogo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
      Me.tlpLogo.Controls.Add(Me.MainLayoutPanel, 0, 0)
      Me.tlpLogo.Controls.Add(Me.DetailsLayoutPanel, 1, 0)
      Me.tlpLogo.Dock = System.Windows.Forms.DockStyle.Fill
      Me.tlpLogo.Location = New System.Drawing.Point(3, 3)
      Me.tlpLogo.Name = "tlpLogo"
      Me.tlpLogo.RowCount = 1
      Me.tlpLogo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
      Me.tlpLogo.Size = New System.Drawing.Size(618, 194)
      Me.tlpLogo.TabIndex = 10
      '
      'MainLayoutPanel
      '
      Me.MainLayoutPanel.BackgroundImage = CType(resources.GetObject("MainLayoutPanel.BackgroundImage"), System.Drawing.Image)
      Me.MainLayoutPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
      Me.MainLayoutPanel.ColumnCount = 1
      Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 618.0!))
      Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
      Me.MainLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
      Me.MainLayoutPanel.Location = New System.Drawing.Point(3, 3)
      Me.MainLayoutPanel.Name = "MainLayoutPanel"
      Me.MainLayoutPanel.Size = New System.Drawing.Size(494, 188)
      Me.MainLayoutPanel.TabIndex = 9
      '
      'DetailsLayoutPanel
      '
      Me.DetailsLayoutPanel.BackColor = System.Drawing.Color.Transparent
      Me.DetailsLayoutPanel.ColumnCount = 3
      Me.DetailsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
      Me.DetailsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
      Me.DetailsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 112.0!))
      Me.DetailsLayoutPanel.Controls.Add(Me.lblDevelopment, 0, 8)
      Me.DetailsLayoutPanel.Controls.Add(Me.Copyright, 1, 1)
      Me.DetailsLayoutPanel.Controls.Add(Me.lblAddress, 1, 2)
      Me.DetailsLayoutPanel.Controls.Add(Me.lblPhone, 1, 4)
      Me.DetailsLayoutPanel.Controls.Add(Me.Version, 0, 0)
      Me.DetailsLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
      Me.DetailsLayoutPanel.Location = New System.Drawing.Point(503, 3)
      Me.DetailsLayoutPanel.Name = "DetailsLayoutPanel"
      Me.DetailsLayoutPanel.RowCount = 9
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
      Me.DetailsLayoutPanel.Size = New System.Drawing.Size(112, 188)
      Me.DetailsLayoutPanel.TabIndex = 1
      '
      'lblDevelopment
      '
      Me.lblDevelopment.BackColor = System.Drawing.Color.Transparent
      Me.DetailsLayoutPanel.SetColumnSpan(Me.lblDevelopment, 3)
      Me.lblDevelopment.Dock = System.Windows.Forms.DockStyle.Fill
      Me.lblDevelopment.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblDevelopment.Location = New System.Drawing.Point(3, 160)
      Me.lblDevelopment.Name = "lblDevelopment"
      Me.lblDevelopment.Size = New System.Drawing.Size(286, 28)
      Me.lblDevelopment.TabIndex = 2
      Me.lblDevelopment.Text = ".NET 2017 : x64"
      '
      'Copyright
      '
      Me.Copyright.BackColor = System.Drawing.Color.Transparent
      Me.DetailsLayoutPanel.SetColumnSpan(Me.Copyright, 2)
      Me.Copyright.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Copyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Copyright.Location = New System.Drawing.Point(33, 48)
      Me.Copyright.Name = "Copyright"
      Me.Copyright.Size = New System.Drawing.Size(256, 24)
      Me.Copyright.TabIndex = 2
      Me.Copyright.Text = "Copyright"
      Me.Copyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'lblAddress
      '
      Me.lblAddress.AutoSize = True
      Me.DetailsLayoutPanel.SetColumnSpan(Me.lblAddress, 2)
      Me.lblAddress.Dock = System.Windows.Forms.DockStyle.Fill
      Me.lblAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblAddress.ForeColor = System.Drawing.Color.Black
      Me.lblAddress.Location = New System.Drawing.Point(33, 72)
      Me.lblAddress.Name = "lblAddress"
      Me.DetailsLayoutPanel.SetRowSpan(Me.lblAddress, 2)
      Me.lblAddress.Size = New System.Drawing.Size(256, 48)
      Me.lblAddress.TabIndex = 7
      Me.lblAddress.Text = "100 Example Rd  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Springfield, ST 00000"
      Me.lblAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'lblPhone
      '
      Me.lblPhone.AutoSize = True
      Me.lblPhone.Dock = System.Windows.Forms.DockStyle.Fill
      Me.lblPhone.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblPhone.ForeColor = System.Drawing.Color.Crimson
      Me.lblPhone.Location = New System.Drawing.Point(33, 120)
      Me.lblPhone.Name = "lblPhone"
      Me.lblPhone.Size = New System.Drawing.Size(144, 24)
      Me.lblPhone.TabIndex = 4
      Me.lblPhone.Text = "555.010.0100"
      Me.lblPhone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'Version
      '
      Me.Version.BackColor = System.Drawing.Color.Transparent
      Me.DetailsLayoutPanel.SetColumnSpan(Me.Version, 3)
      Me.Version.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Version.Location = New System.Drawing.Point(3, 0)
      Me.Version.Name = "Version"
      Me.Version.Size = New System.Drawing.Size(286, 48)
      Me.Version.TabIndex = 1
      Me.Version.Text = "Version {0}"
      Me.Version.TextAlign = System.Drawing.ContentAlignment.BottomLeft
      '
      'SplashScreen1
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.White
      Me.ClientSize = New System.Drawing.Size(624, 482)
      Me.ControlBox = False
      Me.Controls.Add(Me.tblAppTitle)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "SplashScreen1"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.TopMost = True
      Me.tblAppTitle.ResumeLayout(False)
      Me.tlpLogo.ResumeLayout(False)
      Me.DetailsLayoutPanel.ResumeLayout(False)
      Me.DetailsLayoutPanel.PerformLayout()
      Me.ResumeLayout(False)

  End Sub

    Friend WithEvents tblAppTitle As TableLayoutPanel
    Friend WithEvents lblDevelopment As Label
    Friend WithEvents lblPhone As Label
    Friend WithEvents rtbSplashScreen As RichTextBox
    Friend WithEvents lblAddress As Label
    Friend WithEvents MainLayoutPanel As TableLayoutPanel
    Friend WithEvents tlpLogo As TableLayoutPanel
    Friend WithEvents btnCloseAbout As Button
End Class
