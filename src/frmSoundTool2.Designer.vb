Partial Class frmSoundTool2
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents dgSounds As System.Windows.Forms.DataGrid
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelected As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClear As System.Windows.Forms.MenuItem
    Friend WithEvents tmrMain As System.Windows.Forms.Timer
    Friend WithEvents mnuStart As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddSound As System.Windows.Forms.MenuItem
    Friend WithEvents ofdAdd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AxBrowserVersion As AxSHDocVw.AxWebBrowser

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSoundTool2))
        Me.dgSounds = New System.Windows.Forms.DataGrid()
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuNew = New System.Windows.Forms.MenuItem()
        Me.mnuOpen = New System.Windows.Forms.MenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem()
        Me.mnuSave = New System.Windows.Forms.MenuItem()
        Me.mnuClear = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuAddSound = New System.Windows.Forms.MenuItem()
        Me.mnuOptions = New System.Windows.Forms.MenuItem()
        Me.mnuSelected = New System.Windows.Forms.MenuItem()
        Me.mnuStart = New System.Windows.Forms.MenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.tmrMain = New System.Windows.Forms.Timer(Me.components)
        Me.ofdAdd = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.AxBrowserVersion = New AxSHDocVw.AxWebBrowser()
        CType(Me.dgSounds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.AxBrowserVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgSounds
        '
        Me.dgSounds.AllowDrop = True
        Me.dgSounds.DataMember = ""
        Me.dgSounds.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgSounds.Location = New System.Drawing.Point(0, 0)
        Me.dgSounds.Name = "dgSounds"
        Me.dgSounds.Size = New System.Drawing.Size(360, 256)
        Me.dgSounds.TabIndex = 0
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuSelected, Me.mnuStart})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuOpen, Me.mnuSaveAs, Me.mnuSave, Me.mnuClear, Me.MenuItem1, Me.mnuAddSound, Me.mnuOptions})
        Me.mnuFile.Text = "File"
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Text = "New"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 1
        Me.mnuOpen.Text = "Open"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 2
        Me.mnuSaveAs.Text = "Save As ..."
        '
        'mnuSave
        '
        Me.mnuSave.Index = 3
        Me.mnuSave.Text = "Save"
        '
        'mnuClear
        '
        Me.mnuClear.Index = 4
        Me.mnuClear.Text = "Clear"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "-"
        '
        'mnuAddSound
        '
        Me.mnuAddSound.Index = 6
        Me.mnuAddSound.Text = "Add Sound ..."
        '
        'mnuOptions
        '
        Me.mnuOptions.Index = 7
        Me.mnuOptions.Text = "Options..."
        '
        'mnuSelected
        '
        Me.mnuSelected.Index = 1
        Me.mnuSelected.Text = "PlaySelected"
        '
        'mnuStart
        '
        Me.mnuStart.Index = 2
        Me.mnuStart.Text = "Start"
        '
        'tmrMain
        '
        Me.tmrMain.Interval = 1000
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.AxBrowserVersion)
        Me.Panel1.Location = New System.Drawing.Point(424, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(184, 184)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Visible = False
        '
        'AxBrowserVersion
        '
        Me.AxBrowserVersion.ContainingControl = Me
        Me.AxBrowserVersion.Enabled = True
        Me.AxBrowserVersion.Location = New System.Drawing.Point(16, 40)
        Me.AxBrowserVersion.OcxState = CType(resources.GetObject("AxBrowserVersion.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxBrowserVersion.Size = New System.Drawing.Size(300, 150)
        Me.AxBrowserVersion.TabIndex = 0
        '
        'frmSoundTool2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 446)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.dgSounds)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "frmSoundTool2"
        Me.Text = "SoundTool2"
        CType(Me.dgSounds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.AxBrowserVersion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
