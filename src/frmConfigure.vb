' Lets the user view and change three numeric settings kept in the per-user application settings
' store under the SoundTool2 Configure section. Load fills the spin boxes, Apply and OK both write
' through the shared save routine, OK then closes, and Cancel closes without writing.
Option Explicit On 
Option Strict On

Public Class FrmConfigure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FrmConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        'Load your saved settings
        nudTimerSeconds.Value = CDec(GetSetting("SoundTool2", "Configure", "TimerSeconds", "1"))
        ' The last argument is used only when nothing is saved yet, so a first run shows 10
        ' players.
        nudNumberOfPlayers.Value = CDec(GetSetting("SoundTool2", "Configure", "NumberOfPlayers", "10"))
        nudNumberOfBackgrounds.Value = CDec(GetSetting("SoundTool2", "Configure", "NumberOfBackgrounds", "5"))

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        'Apply selected settings

        'Save Settings
        SaveSettings()

    End Sub

    Private Sub SaveSettings()
        SaveSetting("SoundTool2", "Configure", "TimerSeconds", nudTimerSeconds.Value.ToString)
        SaveSetting("SoundTool2", "Configure", "NumberOfPlayers", nudNumberOfPlayers.Value.ToString)
        SaveSetting("SoundTool2", "Configure", "NumberOfBackgrounds", nudNumberOfBackgrounds.Value.ToString)

        ' Shown after every save, whether from Apply or OK.
        MsgBox("Settings will not take affect until next launch.")

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Save Settings
        SaveSettings()
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Edits are discarded, and the next Load shows the last saved values.
        Me.Close()

    End Sub
End Class
