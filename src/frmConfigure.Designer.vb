Partial Class FrmConfigure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents lblNumberOfPlayers As System.Windows.Forms.Label
    Friend WithEvents lblNumberOfBackgrounds As System.Windows.Forms.Label
    Friend WithEvents nudNumberOfBackgrounds As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTimerSeconds As System.Windows.Forms.Label
    Friend WithEvents nudTimerSeconds As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudNumberOfPlayers As System.Windows.Forms.NumericUpDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmConfigure))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.nudNumberOfPlayers = New System.Windows.Forms.NumericUpDown
        Me.lblNumberOfPlayers = New System.Windows.Forms.Label
        Me.lblNumberOfBackgrounds = New System.Windows.Forms.Label
        Me.nudNumberOfBackgrounds = New System.Windows.Forms.NumericUpDown
        Me.lblTimerSeconds = New System.Windows.Forms.Label
        Me.nudTimerSeconds = New System.Windows.Forms.NumericUpDown
        CType(Me.nudNumberOfPlayers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNumberOfBackgrounds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTimerSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(24, 232)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(112, 232)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(200, 232)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "Apply"
        '
        'nudNumberOfPlayers
        '
        Me.nudNumberOfPlayers.Location = New System.Drawing.Point(168, 8)
        Me.nudNumberOfPlayers.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudNumberOfPlayers.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNumberOfPlayers.Name = "nudNumberOfPlayers"
        Me.nudNumberOfPlayers.Size = New System.Drawing.Size(40, 20)
        Me.nudNumberOfPlayers.TabIndex = 4
        Me.nudNumberOfPlayers.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblNumberOfPlayers
        '
        Me.lblNumberOfPlayers.Location = New System.Drawing.Point(16, 10)
        Me.lblNumberOfPlayers.Name = "lblNumberOfPlayers"
        Me.lblNumberOfPlayers.Size = New System.Drawing.Size(104, 16)
        Me.lblNumberOfPlayers.TabIndex = 5
        Me.lblNumberOfPlayers.Text = "Number of players"
        '
        'lblNumberOfBackgrounds
        '
        Me.lblNumberOfBackgrounds.Location = New System.Drawing.Point(16, 40)
        Me.lblNumberOfBackgrounds.Name = "lblNumberOfBackgrounds"
        Me.lblNumberOfBackgrounds.Size = New System.Drawing.Size(128, 16)
        Me.lblNumberOfBackgrounds.TabIndex = 7
        Me.lblNumberOfBackgrounds.Text = "Number of backgrounds"
        '
        'nudNumberOfBackgrounds
        '
        Me.nudNumberOfBackgrounds.Location = New System.Drawing.Point(168, 40)
        Me.nudNumberOfBackgrounds.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudNumberOfBackgrounds.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNumberOfBackgrounds.Name = "nudNumberOfBackgrounds"
        Me.nudNumberOfBackgrounds.Size = New System.Drawing.Size(40, 20)
        Me.nudNumberOfBackgrounds.TabIndex = 6
        Me.nudNumberOfBackgrounds.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblTimerSeconds
        '
        Me.lblTimerSeconds.Location = New System.Drawing.Point(16, 72)
        Me.lblTimerSeconds.Name = "lblTimerSeconds"
        Me.lblTimerSeconds.Size = New System.Drawing.Size(104, 16)
        Me.lblTimerSeconds.TabIndex = 9
        Me.lblTimerSeconds.Text = "Timer Seconds"
        '
        'nudTimerSeconds
        '
        Me.nudTimerSeconds.Location = New System.Drawing.Point(168, 72)
        Me.nudTimerSeconds.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudTimerSeconds.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTimerSeconds.Name = "nudTimerSeconds"
        Me.nudTimerSeconds.Size = New System.Drawing.Size(40, 20)
        Me.nudTimerSeconds.TabIndex = 8
        Me.nudTimerSeconds.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'FrmConfigure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.lblTimerSeconds)
        Me.Controls.Add(Me.nudTimerSeconds)
        Me.Controls.Add(Me.lblNumberOfBackgrounds)
        Me.Controls.Add(Me.nudNumberOfBackgrounds)
        Me.Controls.Add(Me.lblNumberOfPlayers)
        Me.Controls.Add(Me.nudNumberOfPlayers)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(300, 300)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "FrmConfigure"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Configure"
        CType(Me.nudNumberOfPlayers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNumberOfBackgrounds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTimerSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
