''' <summary>
''' Keeps a list of sound files in the typed dataset shown in the grid, reads and writes that list
''' as XML, and plays the sounds as a random soundscape. Load reads the registry settings, builds
''' two pools of hidden media-player controls, and loads the command-line or last-used file. It then
''' checks each row by opening it on player 0. Start plays each frequency-zero row as a looping
''' background on the lowest players, totals the other frequencies, and starts a timer; each tick
''' gives every row a chance to play on a free player from the same pool. Double-click and a menu
''' item play the current row once on a separate interactive pool, and both paths add to a usage
''' counter that periodically hard-stops playback with a message. A hidden browser reads a version
''' string from a page title.
''' </summary>
Public Class frmSoundTool2
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region
    '----------------------------------------------------------------------------------
    'MAIN GLOBAL DECLARATIONS
    '----------------------------------------------------------------------------------
    Dim iRegistrationCounter As Integer = 0
    ''' <summary>
    ''' True only while CheckRegistration's reminder box is open.
    ''' </summary>
    Dim bMsgBoxUp As Boolean = False
    Private Shared myTimer As Timer = New Timer()
    ''' <summary>
    ''' Its Sound table is the grid's data source, and it is what Open, Save and Save As read and
    ''' write as XML.
    ''' </summary>
    Private gdsSound As New dsSound
    Private gPlaying As Boolean = False
    ''' <summary>
    ''' Sum of every row's Frequency, set on each Start; the tick plays a row when Rnd() times this
    ''' is below the row's Frequency.
    ''' </summary>
    Dim dNormalizeFrequency As Double
    ''' <summary>
    ''' Path that Save writes to; an empty value makes Save ask for a name.
    ''' </summary>
    Dim gCurrentFile As String
    Dim gNumberOfBackgrounds As Integer
    ''' <summary>
    ''' Keeps the title-change handler from showing the newer-version message more than once per
    ''' run.
    ''' </summary>
    Dim gNewVersionShown As Boolean = False


    ''' <summary>
    ''' Declared with 11 slots, then resized in Initilize to NumberOfPlayers+1. Backgrounds take the
    ''' low slots and random sounds take the rest; slot 0 also serves to measure files.
    ''' </summary>
    Private myMMC(10) As MMCstruc
    ''' <summary>
    ''' A fixed pool of 11 players used only by InteractivePlay, so Stop_all leaves these sounds
    ''' playing.
    ''' </summary>
    Private interactiveMMC(10) As MMCstruc
    Private myConfigure As ConfigureStuct
    Private bInitilized As Boolean = False

    ''' <summary>
    ''' bInUse is held True by a background player, and by a tick player only while it is being set
    ''' up.
    ''' </summary>
    Private Structure MMCstruc
        Dim mmc As AxMediaPlayer.AxMediaPlayer
        Dim bInUse As Boolean
    End Structure

    Private Structure ConfigureStuct
        Dim iTimerSeconds As Integer
        Dim iNumberOfBackgrounds As Integer
        Dim iNumberOfPlayers As Integer
    End Structure
    ''' <summary>
    ''' cycle toggles between playing and stopped; HardStop always stops.
    ''' </summary>
    Private Enum CycleEvent
        HardStop
        cycle
    End Enum

    '----------------------------------------------------------------------------------
    'MAIN BODY
    '----------------------------------------------------------------------------------


    Private Sub initilizeMMC()
        'this sub creates the MMC players, Is called when the num of players is changed, Is called
        'when the program starts.
        Dim i As Integer

        ' AutoStart is False, so setting FileName only opens the file. That is what lets player 0
        ' measure lengths and lets the tick set volume and selection before Play. CreateControl
        ' gives each hidden control its handle so its properties can be used without it being
        ' shown.
        For i = 0 To myMMC.Length - 1
            Me.myMMC(i).mmc = New AxMediaPlayer.AxMediaPlayer
            Me.myMMC(i).mmc.Parent = Me.dgSounds.Parent
            Me.myMMC(i).mmc.Visible = False
            Me.myMMC(i).mmc.CreateControl()
            Me.myMMC(i).mmc.AutoStart = False
            Me.myMMC(i).mmc.FileName = "c:\windows\media\chimes.wav"
            Me.myMMC(i).bInUse = False
        Next i

        ' Same set-up for the interactive pool, which keeps its declared size.
        For i = 0 To interactiveMMC.Length - 1
            Me.interactiveMMC(i).mmc = New AxMediaPlayer.AxMediaPlayer
            Me.interactiveMMC(i).mmc.Parent = Me.dgSounds.Parent
            Me.interactiveMMC(i).mmc.Visible = False
            Me.interactiveMMC(i).mmc.CreateControl()
            Me.interactiveMMC(i).mmc.AutoStart = False
            Me.interactiveMMC(i).mmc.FileName = "c:\windows\media\chimes.wav"
            Me.interactiveMMC(i).bInUse = False
        Next i

    End Sub


    Private Sub Initilize()
        'read settings

        'check version against poll on web
        Me.VersionCheck()
        'randomize random numbers
        Randomize()

        'read settings and update if needed
        Me.myConfigure.iTimerSeconds = GetSetting("SoundTool2", "Configure", "TimerSeconds", "1")
        ' GetSetting returns text that is converted to Integer here; the defaults give a 1-second
        ' timer and 10 players.
        Me.myConfigure.iNumberOfPlayers = GetSetting("SoundTool2", "Configure", "NumberOfPlayers", "10")
        ' The ReDim below gives NumberOfPlayers+1 slots (10 gives indexes 0 to 10). It must come
        ' before initilizeMMC, which creates a control for every slot present when it runs.
        Me.myConfigure.iNumberOfBackgrounds = GetSetting("SoundTool2", "Configure", "NumberOfBackgrounds", "5")

        'redim arrays for speed
        ReDim Me.myMMC(Me.myConfigure.iNumberOfPlayers)

        'now initilze MMC players
        Call initilizeMMC()

        'Assign settings to settings
        Me.tmrMain.Interval = Me.myConfigure.iTimerSeconds * 1000

    End Sub


    ''' <summary>
    ''' Initilize runs first because checkAll measures files on myMMC(0). The DataSource is set
    ''' before ResizeColOnGrid because that method reads it back as a DataTable.
    ''' </summary>
    Private Sub frmSoundTool2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'read startup settings and databse
        Call Initilize()

        'point initially grid to DS
        Me.dgSounds.DataSource = gdsSound.Sound

        ' A file named on the command line wins and becomes the remembered startup file, even if
        ' it then fails to load.
        If System.Environment.GetCommandLineArgs().Length > 1 Then
            'load database from command line
            gCurrentFile = System.Environment.GetCommandLineArgs()(1)
            SaveSetting("SoundTool2", "Startup", "Database", gCurrentFile)
        Else
            'load current database
            gCurrentFile = GetSetting("SoundTool2", "Startup", "Database", "./Sample.st2")
        End If


        ' Cleared first because ReadXml adds to the rows already in the table.
        If gdsSound.Sound.Count > 0 Then
            gdsSound.Sound.Clear()
        End If
        ' Any error in reading, checking or sizing ends in this one message; rows read before the
        ' failure stay in the list.
        Try
            gdsSound.ReadXml(gCurrentFile)
            Call checkAll()
            Call ResizeColOnGrid(Me.dgSounds)
        Catch
            MsgBox("Could not readt file: " & gCurrentFile)
        End Try

        'Move myform to screen if not visible
        Call VerifyFormCanBeSeen(Me)

    End Sub

    Private Sub checkAll()
        'this sub checks al files in the database, so it is possible to play them
        Dim i As Long
        Dim myRow As dsSound.SoundRow


        ' Player 0 serves as a probe to read each file's length. The rows are checked from the
        ' last, so removing one leaves the rows still to check where they were.
        For i = gdsSound.Sound.Rows.Count - 1 To 0 Step -1
            myRow = gdsSound.Sound(i)
            Try
                Me.myMMC(0).mmc.FileName = myRow.Path
                'now check minima and maxima against this song and reset
                If Me.myMMC(0).mmc.SelectionEnd = -1 Then
                    ' The row is kept but flagged; the tick skips rows with errors, and
                    ' InteractivePlay skips rows whose RowError is set.
                    myRow.RowError = "Not Playable."
                End If
                ' Example: a file that reports 30 with a stored EndSelection of 45 gets 30, and a
                ' StartSelection of 40 is then above 30 and becomes 0. An unplayable file (-1)
                ' pulls EndSelection down to -1.
                If Me.myMMC(0).mmc.SelectionEnd < myRow.EndSelection Then
                    myRow.EndSelection = Me.myMMC(0).mmc.SelectionEnd
                End If
                If myRow.StartSelection < 0 Or myRow.StartSelection > myRow.EndSelection Then
                    myRow.StartSelection = 0
                End If
            Catch myException As Exception
                ' A row whose file or fields throw is removed from the table.
                myRow.Delete()
            End Try
        Next i
    End Sub


    ''' <summary>
    ''' Keeps the grid filling the form, less 10 px in width and 55 px in height.
    ''' </summary>
    Private Sub frmSoundTool2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.dgSounds.Width = Me.Width - 10
        Me.dgSounds.Height = Me.Height - 55
    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        Dim myResult As DialogResult

        SaveFileDialog1.Filter = "SoundTool2 (*.st2)|*.st2|All files (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True

        myResult = SaveFileDialog1.ShowDialog()
        If myResult = DialogResult.OK Then
            Try
                ' The file name and startup setting change only after the write succeeds.
                Me.gdsSound.WriteXml(SaveFileDialog1.FileName)
                gCurrentFile = SaveFileDialog1.FileName
                SaveSetting("SoundTool2", "Startup", "Database", gCurrentFile)

            Catch myException As Exception
                MsgBox(myException.ToString)

            End Try
        End If
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim myResult As DialogResult

        OpenFileDialog1.Filter = "SoundTool2 (*.st2)|*.st2|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True

        myResult = OpenFileDialog1.ShowDialog()
        If myResult = DialogResult.OK Then
            Try
                If gdsSound.Sound.Count > 0 Then
                    gdsSound.Sound.Clear()
                End If
                gdsSound.ReadXml(OpenFileDialog1.FileName)
                Call ResizeColOnGrid(Me.dgSounds)
                gCurrentFile = OpenFileDialog1.FileName

                SaveSetting("SoundTool2", "Startup", "Database", gCurrentFile)
            Catch myException As Exception
                ' The list no longer holds the old file's rows, so the next Save asks for a name.
                gCurrentFile = ""
                MsgBox(myException.ToString)
            End Try
        End If
        ' Runs even after Cancel or a failed read, rechecking whatever rows are present.
        Call checkAll()
    End Sub

    Private Sub dgSounds_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgSounds.Navigate

    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Dim myResult As DialogResult

        ' No file name (after New, a failed Open, or before any save), so this branch behaves like
        ' Save As.
        If gCurrentFile = "" Then
            SaveFileDialog1.Filter = "SoundTool2 (*.st2)|*.st2|All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            SaveFileDialog1.RestoreDirectory = True

            myResult = SaveFileDialog1.ShowDialog()
            If myResult = DialogResult.OK Then
                Try
                    Me.gdsSound.WriteXml(SaveFileDialog1.FileName)
                    gCurrentFile = SaveFileDialog1.FileName
                    SaveSetting("SoundTool2", "Startup", "Database", gCurrentFile)

                Catch myException As Exception
                    MsgBox(myException.ToString)

                End Try
            End If
        Else
            Try
                ' Overwrites the current file without asking; the startup setting already names
                ' it.
                Me.gdsSound.WriteXml(Me.gCurrentFile)
            Catch myException As Exception
                MsgBox(myException.ToString)

            End Try
        End If

    End Sub

    ''' <summary>
    ''' The counter lives only for this run. A tick adds 1, so with the 1-second default the 1801st
    ''' tick trips it; an interactive play adds 100, so the 19th play alone brings it to 1900. It
    ''' returns False only when it trips, after stopping playback and resetting to 0.
    ''' </summary>
    Private Function CheckRegistration(ByVal count As Integer) As Boolean
        Dim successCount As Integer

        iRegistrationCounter += count


        If iRegistrationCounter > 1800 Then

            bMsgBoxUp = True
            ' Playback stops before the modal box opens, so nothing keeps sounding behind it.
            Call CyclePlaying(CycleEvent.HardStop)
            MsgBox("Thank you for using SoundTool2. Please register at www.SyraTra.com.")
            iRegistrationCounter = 0
            bMsgBoxUp = False
            CheckRegistration = False
        Else
            CheckRegistration = True
        End If


    End Function

    Private Sub TimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs) Handles tmrMain.Tick
        Dim iNewThread As Integer = 0
        Dim i As Integer
        Dim RealPos As Integer
        Dim myRandom As Double

        ' After the reminder's hard stop nothing more is started this tick.
        If Not CheckRegistration(1) Then Exit Sub

        ' Rnd() is in [0,1) and the conversion to Integer rounds, so the start is 0 to Count; the
        ' Mod below wraps a start of Count. With an empty table the loop runs 0 to -1, zero times,
        ' so Mod never divides by zero.
        i = Me.gdsSound.Sound.Count * Rnd()
        ' Example: with 4 rows and start 2, RealPos runs 2 to 5, giving rows 2, 3, 0, 1. Every row
        ' is tried once per tick; the start only decides which row gets first pick of the free
        ' players.
        For RealPos = i To Me.gdsSound.Sound.Count - 1 + i
            ' A row plays with chance Frequency/total. With frequencies 1 and 3 (total 4), the
            ' second plays when myRandom < 0.75. Frequency 0 never passes, since 0 < 0 is false,
            ' and a zero total plays nothing.
            myRandom = Rnd()
            ' ascertain real position in grid
            i = RealPos Mod Me.gdsSound.Sound.Count
            ' if random number is less or equal to sound, play
            If ((myRandom * Me.dNormalizeFrequency) < Me.gdsSound.Sound(i).Frequency) And Not gdsSound.Sound(i).HasErrors Then
                'find free player
                For iNewThread = 0 To Me.myMMC.Length - 1
                    ' Background players fail the bInUse test. A random sound that is still
                    ' playing fails the PlayState test, because its flag is cleared right after
                    ' Play.
                    If Not Me.myMMC(iNewThread).bInUse And _
                            (Me.myMMC(iNewThread).mmc.PlayState = MediaPlayer.MPPlayStateConstants.mpStopped Or Me.myMMC(iNewThread).mmc.PlayState = MediaPlayer.MPPlayStateConstants.mpClosed) Then
                        Me.myMMC(iNewThread).bInUse = True
                        'player found, play sound on player#iNewThread
                        Me.myMMC(iNewThread).mmc.FileName = Me.gdsSound.Sound(i).Path
                        ' Exit For leaves the player search, so this row is skipped for this tick
                        ' and no other player is tried.
                        If Me.myMMC(iNewThread).mmc.SelectionEnd = -1 Then
                            'this sound can not be played (deleted or moved?)
                            Me.myMMC(iNewThread).bInUse = False
                            Exit For
                        End If

                        ' VolumeMax times Rnd() gives a random volume between 0 and VolumeMax.
                        If Me.gdsSound.Sound(i).VolumeMax = 0 Then
                            Me.myMMC(iNewThread).mmc.Volume = 0
                        Else
                            Me.myMMC(iNewThread).mmc.Volume = CInt(Me.gdsSound.Sound(i).VolumeMax * Rnd())
                        End If

                        ' The magnitude is 0 to 10000, and the sign is flipped half the time,
                        ' giving -10000 to 10000.
                        Me.myMMC(iNewThread).mmc.Balance = 10000 * Rnd()
                        If Rnd() > 0.5 Then
                            Me.myMMC(iNewThread).mmc.Balance *= -1
                        End If
                        Me.myMMC(iNewThread).mmc.FileName = Me.gdsSound.Sound(i).Path
                        ' The selection comes from the row as clamped by checkAll.
                        Me.myMMC(iNewThread).mmc.SelectionStart = Me.gdsSound.Sound(i).StartSelection
                        Me.myMMC(iNewThread).mmc.SelectionEnd = Me.gdsSound.Sound(i).EndSelection
                        'now start playing
                        Me.myMMC(iNewThread).mmc.Play()
                        ' The flag guards only the set-up above; later ticks see the player as
                        ' busy through its PlayState until it stops.
                        Me.myMMC(iNewThread).bInUse = False
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub ResizeColOnGrid(ByVal datagrid1 As System.Windows.Forms.DataGrid)

        Dim longest As Object
        Dim row As Integer
        Dim rows As Integer
        Dim strvalue As String
        Dim dt As DataTable
        Dim sb As New DataGridTableStyle
        Dim tc As DataGridTextBoxColumn
        Dim i As Integer

        datagrid1.TableStyles.Clear()
        dt = datagrid1.DataSource
        ' Samples rows 0 to Count-1 when there are under 20, otherwise rows 0 to 20. An empty
        ' table gives -1 and no sampling. With exactly 20 rows, index 20 throws and counts as
        ' empty text.
        If dt.Rows.Count < 20 Then
            rows = dt.Rows.Count - 1
        Else
            rows = 20
        End If
        For i = 0 To dt.Columns.Count - 1
            longest = 0 'always set to zero
            For row = 0 To rows
                'store value in string
                Try
                    ' A cell that does not convert to String, such as a null, counts as length 0.
                    strvalue = dt.Rows(row)(i)
                Catch
                    strvalue = ""
                End Try
                If longest < strvalue.Length Then
                    'store length if greater
                    longest = strvalue.Length
                End If
            Next
            tc = New DataGridTextBoxColumn
            ' The style's MappingName must be "Sound", matching the table name, for the grid to
            ' apply these columns.
            tc.MappingName = dt.Columns(i).Caption
            tc.HeaderText = dt.Columns(i).Caption
            If tc.HeaderText.Length > longest Then
                longest = tc.HeaderText.Length
            End If
            ' 6 px per character plus 7; a longest text of 10 characters gives 67 px.
            tc.Width = longest * 6 + 7
            sb.GridColumnStyles.Add(tc)
        Next
        sb.MappingName = "Sound"
        datagrid1.TableStyles.Add(sb)

    End Sub

    Private Sub dgSounds_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgSounds.DragEnter
    End Sub

    Private Sub dgSounds_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgSounds.DragDrop

        Dim datafiles As Object
        Dim lastFile As Boolean
        Dim i As Integer

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            datafiles = e.Data.GetData(DataFormats.FileDrop)
            i = 0
            lastFile = False
            ' The loop runs until indexing past the dropped files throws. An error on a file before
            ' that is shown, and the next file is tried.
            Do Until lastFile
                Try 'this trys will be false if nothing more to copy
                    ' Player 0 opens the file only to read its length.
                    Me.myMMC(0).mmc.FileName = datafiles(i)
                    If Me.myMMC(0).mmc.SelectionEnd = -1 Then
                        'this sound can notbe played (deleted or moved?)
                        MsgBox(datafiles(i).ToString & " is not playable.")
                    Else
                        ' The new row spans the whole file, from 0 to the length the player
                        ' reports.
                        Me.gdsSound.Sound.AddSoundRow("", 0, Me.myMMC(0).mmc.SelectionEnd, 0, 1, datafiles(i))
                    End If
                Catch myException As Exception
                    ' Example: with 2 files, i = 0 and 1 are added, i = 2 throws, and 2 >= 2 ends
                    ' the loop without a message.
                    lastFile = i >= datafiles.Length
                    If Not lastFile Then MsgBox(myException.ToString)
                End Try
                i += 1
            Loop
            Call ResizeColOnGrid(Me.dgSounds)
        End If
    End Sub

    Private Sub dgSounds_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgSounds.DragOver
        ' Without an effect other than None the grid would refuse the drop and DragDrop would not
        ' fire.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub mnuSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelected.Click
        Call InteractivePlay()
    End Sub

    Private Sub mnuClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClear.Click
        ' gCurrentFile is kept, so a later Save writes the empty list over that file.
        If Me.gdsSound.Sound.Count > 0 Then
            Me.gdsSound.Sound.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Example: frequencies 0, 2 and 3 give a total of 5. It is called only at Start, so edits made
    ''' while playing change the odds only after Stop and Start.
    ''' </summary>
    Private Sub Normalize_Frequency()
        'this sub calculates normalisation figure to
        'use in the random picking, Is called before playinng

        Dim myNum As Long = 0
        Dim i As Integer
        For i = 0 To Me.gdsSound.Sound.Count - 1
            myNum += Me.gdsSound.Sound(i).Frequency
        Next
        Me.dNormalizeFrequency = myNum
    End Sub

    ''' <summary>
    ''' Frequency-0 rows take players 0, 1, 2 and so on in table order at a fixed volume of
    ''' VolumeMax. The bInUse flag left True keeps the tick off those players.
    ''' </summary>
    Private Sub Play_Backgrounds()
        ' Initialize background players
        Dim iBackgrounds As Integer = 0
        Dim i As Integer

        For i = 0 To Me.gdsSound.Sound.Count - 1
            If Me.gdsSound.Sound(i).Frequency = 0 Then
                ' if pbacke then it is a background
                Me.myMMC(iBackgrounds).bInUse = True
                Me.myMMC(iBackgrounds).mmc.FileName = Me.gdsSound.Sound(i).Path
                Me.myMMC(iBackgrounds).mmc.SelectionStart = Me.gdsSound.Sound(i).StartSelection
                Me.myMMC(iBackgrounds).mmc.SelectionEnd = Me.gdsSound.Sound(i).EndSelection
                Me.myMMC(iBackgrounds).mmc.Volume = Me.gdsSound.Sound(i).VolumeMax
                Me.myMMC(iBackgrounds).mmc.PlayCount = 0 'infinite launch loop
                Me.myMMC(iBackgrounds).mmc.Play()
                iBackgrounds += 1
                ' Once every slot holds a background, the loop ends with this message, later rows
                ' are not examined, and the tick finds no free player.
                If iBackgrounds > Me.myMMC.Length - 1 Then
                    'maximum ammount of players is depleeted, exit
                    MsgBox("The amount of background sounds (Frequency zero) is greater then the amount of players.")
                    Exit For
                End If
            End If
            Me.gNumberOfBackgrounds = iBackgrounds
        Next
    End Sub

    ''' <summary>
    ''' Only the myMMC pool is stopped; interactive plays continue, and bInUse flags are left as
    ''' they are.
    ''' </summary>
    Private Sub Stop_all()
        'this sub stops all soundfiles
        Dim iNewThread As Integer

        For iNewThread = 0 To Me.myMMC.Length - 1
            Me.myMMC(iNewThread).mmc.Stop()
        Next

    End Sub


    ''' <summary>
    ''' Backgrounds start first so they claim the low slots, and the total is computed before the
    ''' timer starts because each tick uses it.
    ''' </summary>
    Private Sub CyclePlaying(ByVal code As CycleEvent)
        If code = CycleEvent.cycle Then
            If Not Me.gPlaying Then
                Call Play_Backgrounds()
                Call Normalize_Frequency()
                Me.tmrMain.Start()
                Me.gPlaying = True
                Me.mnuStart.Text = "Stop"
            Else
                Call Stop_all()
                Me.tmrMain.Stop()
                Me.gPlaying = False
                Me.mnuStart.Text = "Start"
            End If
        End If

        ' Stops regardless of gPlaying, leaving the state ready for the next Start.
        If code = CycleEvent.HardStop Then
            Call Stop_all()
            Me.tmrMain.Stop()
            Me.gPlaying = False
            Me.mnuStart.Text = "Start"

        End If
    End Sub

    Private Sub mnuStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStart.Click
        Call Me.CyclePlaying(CycleEvent.cycle)

    End Sub

    Private Sub dgSounds_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgSounds.DoubleClick
        Call InteractivePlay()
    End Sub

    Private Sub InteractivePlay()
        Dim i As Integer
        Dim iCurrentRow As Integer

        ' The result is not tested, so this play still goes ahead after a reminder.
        CheckRegistration(100)
        iCurrentRow = dgSounds.CurrentRowIndex
        ' Column 5 holds the path; DBNull there means the grid's empty new row is current.
        If IsDBNull(dgSounds.Item(iCurrentRow, 5)) Then Exit Sub 'No sound present
        ' DefaultView maps the grid's position to a row in view order, so rows flagged by checkAll
        ' are skipped silently.
        If Me.gdsSound.Sound.DefaultView(iCurrentRow).Row.RowError <> "" Then
            Exit Sub
        End If

        'find free player
        For i = 0 To Me.interactiveMMC.Length - 1
            ' Only a player in the stopped state qualifies here; if all 11 are busy, nothing
            ' plays.
            If Me.interactiveMMC(i).mmc.PlayState = MediaPlayer.MPPlayStateConstants.mpStopped Then
                'player found, play sound on player#iNewThread
                Try
                    Me.interactiveMMC(i).mmc.FileName = Me.dgSounds.Item(iCurrentRow, 5)
                    If Me.interactiveMMC(i).mmc.SelectionEnd = -1 Then
                        'this sound can not be played (deleted or moved?)
                        MsgBox("Sound file '" & dgSounds.Item(iCurrentRow, 5) & "' can not be played")
                    Else

                        ' Columns 1, 2 and 3 give start, end and volume. PlayCount 1 plays the
                        ' selection once.
                        Me.interactiveMMC(i).mmc.SelectionStart = CDbl(Me.dgSounds.Item(iCurrentRow, 1))
                        Me.interactiveMMC(i).mmc.SelectionEnd = CDbl(Me.dgSounds.Item(iCurrentRow, 2))
                        Me.interactiveMMC(i).mmc.Volume = CInt(Me.dgSounds.Item(iCurrentRow, 3))

                        Me.interactiveMMC(i).mmc.PlayCount = 1
                        Me.interactiveMMC(i).mmc.Play()
                    End If
                Catch myException As Exception
                    MsgBox(myException.ToString)
                End Try
                ' The search ends at the first stopped player, even when that attempt failed.
                Exit For
            End If
        Next i
    End Sub


    ''' <summary>
    ''' Within this form, settings are read only by Initilize during Load, so changes made in the
    ''' dialog take effect at the next start.
    ''' </summary>
    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
        Dim Configure As New FrmConfigure

        Configure.ShowDialog()
    End Sub

    Friend Sub VerifyFormCanBeSeen(ByRef myForm As Form)
        'this sub cheks if coordinates of a form are on the visible screen
        'if not it will move the form so it can be acessed
        Dim maximumReach As Rectangle

        ' Screen.GetBounds gives the bounds of the display holding the largest part of the form.
        maximumReach = Screen.GetBounds(myForm)
        With myForm
            ' The form is moved to 0 if its corner is off its screen or within 50 px of that screen's
            ' far edge. Example: on a 1920-wide screen, Left = 1900 is past 1870, so it becomes 0.
            If .Top < maximumReach.Top Or .Top > maximumReach.Bottom - 50 Then .Top = 0
            If .Left < maximumReach.Left Or .Left > maximumReach.Right - 50 Then .Left = 0
        End With
    End Sub

    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click

        ' An empty name makes the next Save ask for one.
        gCurrentFile = ""
        If Me.gdsSound.Sound.Count > 0 Then
            Me.gdsSound.Sound.Clear()
        End If
    End Sub

    Private Sub mnuAddSound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddSound.Click
        Dim result As DialogResult

        ' The tip shows before the dialog unless it was dismissed for good earlier.
        Call showTip("You can also add sounds by dropping 1 or more sound files on the main grid.", "GridDrop")
        ofdAdd.Filter = "Audio files|*.au;*.wav;*.mid|Audio U-law (*.au)|*.au|MIDI music (*.mid)|*.mid|Waveform sound (*.wav)|*.wav|All files (*.*)|*.*"
        ofdAdd.FilterIndex = 1
        ofdAdd.RestoreDirectory = True

        result = ofdAdd.ShowDialog()
        If result = DialogResult.OK Then
            Try
                Me.myMMC(0).mmc.FileName = Me.ofdAdd.FileName
                If Me.myMMC(0).mmc.SelectionEnd = -1 Then
                    'this sound can not be played (deleted or moved?)
                    MsgBox(Me.ofdAdd.FileName.ToString & " is not playable.")
                Else
                    Me.gdsSound.Sound.AddSoundRow("", 0, Me.myMMC(0).mmc.SelectionEnd, 0, 1, Me.ofdAdd.FileName)
                End If
            Catch myException As Exception
                MsgBox(myException.ToString)
            End Try
            ' Runs even when the add failed or was refused.
            Call ResizeColOnGrid(Me.dgSounds)
        End If

    End Sub

    Private Sub showTip(ByVal sTip As String, ByVal sTracker As String)
        Dim sOption As String
        Dim sMsg As Object

        ' Each tip has its own key. The default "False" shows the tip, and only a Yes stores
        ' "True", so answering No shows it again next time.
        sOption = GetSetting("SoundTool2", "Tips", sTracker, "False")
        If sOption = "False" Then
            sMsg = "Tip: " & sTip & vbNewLine & vbNewLine & "Don't show this tip again?"
            If MsgBox(sMsg, MsgBoxStyle.YesNo, "Tip") = MsgBoxResult.Yes Then
                ' The differing case of the application name still reaches the same key, because
                ' registry key names ignore case.
                SaveSetting("Soundtool2", "Tips", sTracker, "True")
            End If
        End If
    End Sub

    Private Sub dgSounds_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgSounds.Click

    End Sub

    Private Sub VersionCheck()
        ' Errors are ignored so startup continues; any result arrives later through TitleChange.
        Try
            Me.AxBrowserVersion.Navigate("http://www.dorberio.com/webapplication1/soundtool2.aspx")
            Me.AxBrowserVersion.Visible = True
        Catch

        End Try
    End Sub

    Private Sub AxBrowserVersion_TitleChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_TitleChangeEvent) Handles AxBrowserVersion.TitleChange
        Dim newversion As String
        Dim myMessage As String

        If Me.gNewVersionShown = True Then
            Exit Sub
        End If

        newversion = e.text
        ' The title must start with the 15-character prefix and have at least 16 characters; the
        ' character at index 15 is skipped and the rest is the version.
        If newversion.Length < 16 OrElse newversion.Substring(0, 15) <> "Soundtool2 VER:" Then
            Me.AxBrowserVersion.Quit()
            Exit Sub
        End If
        ' Compared as exact text with ProductVersion, so any difference in form counts as a newer
        ' version.
        If newversion.Substring(16) = Application.ProductVersion Then
            Me.AxBrowserVersion.Quit()
            Exit Sub
        Else
            ' The flag is set so later title changes do not repeat the message; the browser is not
            ' closed on this path.
            Me.gNewVersionShown = True
            myMessage = "There is a newer version of Soundtool2 (" & newversion.Substring(16) & ") available from SoundTool2.SyraTra.com." & vbCrLf & "This version is " & Application.ProductVersion & "."
            MsgBox(myMessage)
        End If

    End Sub

End Class
