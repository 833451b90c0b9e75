' What a person does with SoundTool2, through the real frmSoundTool2 and the stand-ins, then the
' rules it rests on. Every setting a test writes is put back.
Public Class SoundTool2Tests
    Implements IDisposable

    ''' <summary>
    ''' Each entry is "Section\Name" under the SoundTool2 settings. The constructor saves each one
    ''' and Dispose puts it back, so a test that changes a setting leaves it as it found it.
    ''' </summary>
    Private ReadOnly sKeys() As String = {"Configure\TimerSeconds", "Configure\NumberOfPlayers", "Configure\NumberOfBackgrounds", "Startup\Database", "Tips\GridDrop"}
    Private ReadOnly mySaved As New Dictionary(Of String, String)
    ''' <summary>
    ''' The field initializer creates a fresh, randomly named folder under the temp path for each
    ''' instance. Dispose deletes it along with every file the test wrote there.
    ''' </summary>
    Private ReadOnly sFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' Stands for a setting that did not exist, so Dispose can tell a value to restore from a key
    ''' to delete.
    ''' </summary>
    Private Const sMissing As String = "(missing)"
    Private myForm As frmSoundTool2

    ''' <summary>
    ''' The saved values are read when the instance is built, before any of its test changes them.
    ''' </summary>
    Public Sub New()
        For Each sKey As String In sKeys
            mySaved(sKey) = GetSetting("SoundTool2", sKey.Split("\"c)(0), sKey.Split("\"c)(1), sMissing)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim sPart() As String

        ' The form is disposed before the settings are restored, so the restore is the last write.
        If myForm IsNot Nothing Then myForm.Dispose()
        For Each sKey As String In sKeys
            sPart = sKey.Split("\"c)
            ' A key that existed gets its old value back. A key that did not exist is deleted, but
            ' only if the test created it; the GetSetting check keeps DeleteSetting from being
            ' asked for an absent key.
            If mySaved(sKey) <> sMissing Then
                SaveSetting("SoundTool2", sPart(0), sPart(1), mySaved(sKey))
            ElseIf GetSetting("SoundTool2", sPart(0), sPart(1), sMissing) <> sMissing Then
                DeleteSetting("SoundTool2", sPart(0), sPart(1))
            End If
            ' Flushed so that a separate process started later sees the restored values.
            Flush(sPart(0))
        Next
        Directory.Delete(sFolder, True)
    End Sub

    Private Function InFolder(ByVal sName As String) As String
        Return Path.Combine(sFolder, sName)
    End Function

    <Fact>
    Public Sub OpenAListAtStart()
        Dim sSound As String = Wav(InFolder("twelve.wav"), 12.5)
        Dim myStyle As DataGridTableStyle

        ' A row typed in with no path is dropped; the rows after it are still checked.
        myForm = Start({"typed", 0, 1, 50, 1, DBNull.Value}, {"", -1, 20, 50, 1, sSound}, {"gone", 0, 5, 50, 1, InFolder("gone.wav")})
        ' No dialog appears on start, even though one row is dropped and another points at a
        ' missing file.
        Assert.Empty(Messages)
        Assert.Equal(2, Sounds(myForm).Rows.Count)
        ' The first remaining row was stored as -1 to 20. After loading it reads 0 to 12.5, the
        ' file's real length.
        Assert.Equal({0.0, 12.5}, {Sounds(myForm).Rows(0)("StartSelection"), Sounds(myForm).Rows(0)("EndSelection")})
        ' The missing file stays in the grid, marked with a row error instead of being removed.
        Assert.Equal("Not Playable.", Sounds(myForm).Rows(1).RowError)
        Assert.Equal(Environment.GetCommandLineArgs()(1), GetSetting("SoundTool2", "Startup", "Database"))
        myStyle = Grid(myForm).TableStyles("Sound")
        ' A column's width is 6 pixels a character plus 7, taken from its longest text. For
        ' Frequency the header, 9 characters, is longer than the value "1": 9 * 6 + 7 = 61.
        Assert.Equal(sSound.Length * 6 + 7, myStyle.GridColumnStyles("Path").Width)
        Assert.Equal("Frequency".Length * 6 + 7, myStyle.GridColumnStyles("Frequency").Width)

        ' Text that is not XML in the listed file gives one message naming it and an empty grid;
        ' the message is matched character for character.
        File.WriteAllText(Environment.GetCommandLineArgs()(1), "not a list")
        myForm.Dispose()
        myForm = New frmSoundTool2
        Messages.Clear()
        Answering(AddressOf myForm.Show)
        Assert.Equal({"Could not readt file: " & Environment.GetCommandLineArgs()(1)}, Messages)
        Assert.Equal(0, Sounds(myForm).Rows.Count)
    End Sub

    <Fact>
    Public Sub StartWithoutArgumentReopensTheRememberedList()
        Dim myList As New dsSound
        ' Runs this same assembly under mono with no argument, so Program.Main starts the form as
        ' a person would, with the temp folder as its working folder.
        Dim myStart As New ProcessStartInfo("mono", """" & New Uri(GetType(SoundTool2Tests).Assembly.CodeBase).LocalPath & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = sFolder}

        myList.Sound.AddSoundRow("", 0, 1, 50, 1, Wav(InFolder("remembered.wav"), 1))
        myList.WriteXml(InFolder("remembered.st2"))
        SaveSetting("SoundTool2", "Startup", "Database", InFolder("remembered.st2"))
        ' The child process reads the remembered list from the registry as soon as it starts,
        ' hence the flush.
        Flush("Startup")
        Using myProgram As Process = Process.Start(myStart)
            ' The child prints one line per loaded row; with one row, the trimmed output is
            ' exactly its path.
            Assert.Equal(InFolder("remembered.wav"), myProgram.StandardOutput.ReadToEnd().Trim())
        End Using
    End Sub

    <Fact>
    Public Sub NewThenSaveAsksForAName()
        myForm = Start({"a", 0, 1, 50, 2, Wav(InFolder("one.wav"), 1)})
        ' New empties the grid and forgets the current file, so the Save that follows opens a
        ' dialog, which Answering fills with new.st2.
        Choose(myForm, "File", "New")
        Assert.Equal(0, Sounds(myForm).Rows.Count)
        Answering(Sub() Choose(myForm, "File", "Save"), sFile:=InFolder("new.st2"))
        Assert.Equal(InFolder("new.st2"), GetSetting("SoundTool2", "Startup", "Database"))
        Assert.Contains("<dsSound", File.ReadAllText(InFolder("new.st2")))
    End Sub

    <Fact>
    Public Sub SaveAsThenOpenGivesTheSameRows()
        Dim sSound As String = Wav(InFolder("one.wav"), 1)

        myForm = Start({"a", 0, 1, 50, 2, sSound})
        ' Save As records the name it was given as the list to reopen at the next start.
        Answering(Sub() Choose(myForm, "File", "Save As ..."), sFile:=InFolder("saved.st2"))
        Assert.Equal(InFolder("saved.st2"), GetSetting("SoundTool2", "Startup", "Database"))
        myForm.Dispose()
        ' Start with no rows writes an empty list to the command-line path before showing the
        ' form.
        myForm = Start()
        Answering(Sub() Choose(myForm, "File", "Open"), sFile:=InFolder("saved.st2"))
        ' The doubles come back as 0.0 and 1.0 and the integers as integers, so the column types
        ' survive the XML round trip.
        Assert.Equal({"a", 0.0, 1.0, 50, 2, sSound}, Sounds(myForm).Rows(0).ItemArray)
        Assert.Equal(InFolder("saved.st2"), GetSetting("SoundTool2", "Startup", "Database"))

        ' A file that fails to open leaves the saved list alone: the next Save asks for a name.
        File.WriteAllText(InFolder("bad.st2"), "not a list")
        Answering(Sub() Choose(myForm, "File", "Open"), sFile:=InFolder("bad.st2"))
        Answering(Sub() Choose(myForm, "File", "Save"), sFile:=InFolder("other.st2"))
        Assert.True(File.Exists(InFolder("other.st2")))
        ' saved.st2 still holds the earlier row, so the failed open wrote nothing there.
        Assert.Contains(sSound, File.ReadAllText(InFolder("saved.st2")))
    End Sub

    <Fact>
    Public Sub SaveWritesTheCurrentFileAndClearEmpties()
        Dim myList As New dsSound

        myForm = Start({"a", 0, 1, 50, 2, Wav(InFolder("one.wav"), 1)})
        Sounds(myForm).Rows(0)("Name") = "b"
        ' Not wrapped in Answering: with a current file, Save writes without a dialog. A modal
        ' dialog here would leave the call waiting.
        Choose(myForm, "File", "Save")
        Choose(myForm, "File", "Clear")
        Assert.Equal(0, Sounds(myForm).Rows.Count)
        ' Reads back the command-line path, which is the current file since Start.
        myList.ReadXml(Environment.GetCommandLineArgs()(1))
        Assert.Equal("b", myList.Sound.Rows(0)("Name"))
    End Sub

    <Fact>
    Public Sub AddSound()
        Dim sSound As String = Wav(InFolder("two.wav"), 2)

        ' The tip appears while this setting is "False"; it is answered Yes at the next line.
        SaveSetting("SoundTool2", "Tips", "GridDrop", "False")
        myForm = Start()
        Answering(Sub() Choose(myForm, "File", "Add Sound ..."), "Yes", sSound)
        Assert.StartsWith("Tip: You can also add sounds by dropping", Messages.Single())
        ' The added row gets an empty name, a selection of 0 to 2 from the file's length, volume 0
        ' and frequency 1.
        Assert.Equal({"", 0.0, 2.0, 0, 1, sSound}, Sounds(myForm).Rows(0).ItemArray)

        ' Answered Yes, the tip is not shown again; a file that is no sound is not added.
        File.WriteAllText(InFolder("text.wav"), "no sound")
        Messages.Clear()
        ' The message box is answered with the default "OK".
        Answering(Sub() Choose(myForm, "File", "Add Sound ..."), sFile:=InFolder("text.wav"))
        Assert.Equal({InFolder("text.wav") & " is not playable."}, Messages)
        Assert.Equal(1, Sounds(myForm).Rows.Count)
    End Sub

    <Fact>
    Public Sub DropSounds()
        ' One file of each kind the player can measure, plus a text file. The MIDI file is 960
        ' ticks at 480 a quarter note and 1,000,000 microseconds a quarter, which is 2 seconds.
        Dim sFiles() As String = {Wav(InFolder("a.wav"), 0.5), Au(InFolder("b.au"), 1.5), Midi(InFolder("c.mid")), InFolder("d.txt")}

        File.WriteAllText(sFiles(3), "no sound")
        myForm = Start()
        ' The drop is delivered through the grid's OnDragDrop by reflection. Rows are added in the
        ' order of the dropped paths.
        Answering(Sub() Hidden(Grid(myForm), "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, sFiles), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)))
        Assert.Equal({0.5, 1.5, 2.0}, Sounds(myForm).Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("EndSelection"))))
        Assert.Equal(sFiles.Take(3), Sounds(myForm).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Path"))))
        ' The text file gives one message and no row.
        Assert.Equal({sFiles(3) & " is not playable."}, Messages)
    End Sub

    <Fact>
    Public Sub Options()
        ' The dialog's controls for the three settings, in the same order as the keys.
        Dim sNames() As String = {"nudTimerSeconds", "nudNumberOfPlayers", "nudNumberOfBackgrounds"}
        Dim sShown As String = ""

        SaveSetting("SoundTool2", "Configure", "TimerSeconds", "3")
        SaveSetting("SoundTool2", "Configure", "NumberOfPlayers", "4")
        SaveSetting("SoundTool2", "Configure", "NumberOfBackgrounds", "2")
        myForm = Start()
        ' The dialog shows the saved values. Changing one and pressing Cancel leaves the setting
        ' untouched.
        Answering(Sub() Choose(myForm, "File", "Options..."), other:=Sub(f)
                                                                        sShown = String.Join(",", sNames.Select(Function(n) CType(f.Controls(n), NumericUpDown).Value.ToString()).ToArray())
                                                                        CType(f.Controls("nudTimerSeconds"), NumericUpDown).Value = 5
                                                                        CType(f.Controls("btnCancel"), Button).PerformClick()
                                                                    End Sub)
        Assert.Equal("3,4,2", sShown)
        Assert.Equal("3", GetSetting("SoundTool2", "Configure", "TimerSeconds"))

        ' Pressing OK with 2, 6 and 1 saves all three and gives one message that they take effect
        ' at the next launch.
        Answering(Sub() Choose(myForm, "File", "Options..."), other:=Sub(f)
                                                                        For i As Integer = 0 To 2
                                                                            CType(f.Controls(sNames(i)), NumericUpDown).Value = {2, 6, 1}(i)
                                                                        Next
                                                                        CType(f.Controls("btnOK"), Button).PerformClick()
                                                                    End Sub)
        Assert.Equal({"Settings will not take affect until next launch."}, Messages)
        Assert.Equal({"2", "6", "1"}, {"TimerSeconds", "NumberOfPlayers", "NumberOfBackgrounds"}.Select(Function(k) GetSetting("SoundTool2", "Configure", k)))
        myForm.Dispose()
        myForm = Start()
        ' A setting of 2 seconds becomes a 2000 ms timer interval, read only when a new form
        ' starts.
        Assert.Equal(2000, CType(Hidden(myForm, "tmrMain"), Timer).Interval)
        Assert.Equal(7 + 11, Players(myForm).Count)
    End Sub

    <Fact>
    Public Sub Preview()
        Dim sSound As String = Wav(InFolder("long.wav"), 30)
        Dim myPlayer As AxMediaPlayer.AxMediaPlayer

        ' Three rows: a 1 to 2.5 second selection of a long sound at volume 40, a file to be
        ' deleted later, and a file missing from the start.
        myForm = Start({"", 1, 2.5, 40, 1, sSound}, {"", 0, 1, 40, 1, Wav(InFolder("gone.wav"), 1)}, {"", 0, 1, 40, 1, InFolder("missing.wav")})
        Choose(myForm, "PlaySelected")
        ' Only one player runs the preview, and it takes the row's path, selection and volume,
        ' playing once.
        myPlayer = Players(myForm).Single(Function(p) p.PlayState = MediaPlayer.MPPlayStateConstants.mpPlaying)
        Assert.Equal({sSound, 1.0, 2.5, 40, 1}, {myPlayer.FileName, myPlayer.SelectionStart, myPlayer.SelectionEnd, myPlayer.Volume, myPlayer.PlayCount})

        ' A file gone since the start gives a message; a row marked with an error plays nothing.
        File.Delete(InFolder("gone.wav"))
        ' A double-click on the grid previews the current row just as PlaySelected does.
        Grid(myForm).CurrentRowIndex = 1
        Answering(Sub() Hidden(Grid(myForm), "OnDoubleClick", EventArgs.Empty))
        Grid(myForm).CurrentRowIndex = 2
        Answering(Sub() Choose(myForm, "PlaySelected"))
        ' Only the deleted file gives a message. The row marked at start plays nothing and says
        ' nothing.
        Assert.Equal({"Sound file '" & InFolder("gone.wav") & "' can not be played"}, Messages)
        ' The first preview, 1.5 seconds long, is still the only player playing.
        Assert.Equal(1, Players(myForm).Where(Function(p) p.PlayState = MediaPlayer.MPPlayStateConstants.mpPlaying).Count())
    End Sub

    <Fact>
    Public Sub PlayTheSoundscapeWithFewPlayers()
        Dim sSound As String = Wav(InFolder("long.wav"), 30)
        Dim myPlayers As List(Of AxMediaPlayer.AxMediaPlayer)

        SaveSetting("SoundTool2", "Configure", "NumberOfPlayers", "2")
        ' The frequency-0 row, at volume 60, is played alongside rows with frequencies 1 and 3.
        myForm = Start({"", 0, 30, 60, 0, sSound}, {"", 0, 30, 50, 1, sSound}, {"", 0, 30, 50, 3, sSound})
        Choose(myForm, "Start")
        ' More sounds are picked than the three players hold.
        Tick(myForm, 20)
        myPlayers = Players(myForm).Take(3).ToList()
        Assert.All(myPlayers, Sub(p) Assert.Equal(MediaPlayer.MPPlayStateConstants.mpPlaying, p.PlayState))
        ' The frequency-0 row loops (PlayCount 0) at its own volume. The others get a volume up to
        ' their row's 50 and a balance within the player's full range.
        Assert.Equal({0, 60}, {myPlayers(0).PlayCount, myPlayers(0).Volume})
        Assert.All(myPlayers.Skip(1), Sub(p)
                                          Assert.InRange(p.Volume, 0, 50)
                                          Assert.InRange(p.Balance, -10000, 10000)
                                      End Sub)
        Choose(myForm, "Stop")
        ' Stop halts every player, preview players included.
        Assert.All(Players(myForm), Sub(p) Assert.NotEqual(MediaPlayer.MPPlayStateConstants.mpPlaying, p.PlayState))
    End Sub

    <Fact>
    Public Sub RandomRowsArePickedWithChanceFrequencyOverTotal()
        ' A 30-second background and two sounds of no length. A zero-length selection reads as
        ' stopped as soon as PlayState is asked, so its player is free again at the next tick.
        Dim sSounds() As String = {Wav(InFolder("background.wav"), 30), Wav(InFolder("one.wav"), 0), Wav(InFolder("three.wav"), 0)}
        Dim myConsole As TextWriter = Console.Out
        Dim myOutput As New StringWriter

        myForm = Start({"", 0, 30, 50, 0, sSounds(0)}, {"", 0, 0, 50, 1, sSounds(1)}, {"", 0, 0, 50, 3, sSounds(2)})
        ' Console output is captured because each Play prints one line beginning "Play " and the
        ' path.
        Console.SetOut(myOutput)
        Try
            Choose(myForm, "Start")
            ' The ranges are centred on 400 × 1/4 = 100 and 400 × 3/4 = 300 plays, wide enough for
            ' random variation.
            Tick(myForm, 400)
        Finally
            Console.SetOut(myConsole)
        End Try
        ' The trailing space after the path keeps one path from matching another that begins with
        ' it.
        Dim iPlays() As Integer = sSounds.Select(Function(s) myOutput.ToString().Split(vbLf.ToCharArray()).Where(Function(l) l.StartsWith("Play " & s & " ")).Count()).ToArray()
        ' The background starts once and loops for the whole run.
        Assert.Equal(1, iPlays(0))
        Assert.InRange(iPlays(1), 50, 150)
        Assert.InRange(iPlays(2), 250, 350)
    End Sub

    <Fact>
    Public Sub RegistrationReminder()
        Dim sSound As String = Wav(InFolder("long.wav"), 30)

        myForm = Start({"", 0, 30, 50, 0, sSound}, {"", 0, 30, 50, 1, sSound})
        Choose(myForm, "Start")
        ' 1800 ticks pass without a message; the tick after them shows the reminder and stops
        ' every player.
        Answering(Sub() Tick(myForm, 1800))
        Assert.Empty(Messages)
        Answering(Sub() Tick(myForm, 1))
        Assert.Equal({"Thank you for using SoundTool2. Please register at www.SyraTra.com."}, Messages)
        Assert.All(Players(myForm), Sub(p) Assert.NotEqual(MediaPlayer.MPPlayStateConstants.mpPlaying, p.PlayState))

        ' The count starts again; a preview counts 100.
        Answering(Sub()
                      ' After the count restarts, 18 previews at 100 each make 1800, still without
                      ' a message; the 19th brings it to 1900 and shows the second reminder.
                      For i As Integer = 1 To 18
                          Choose(myForm, "PlaySelected")
                      Next
                  End Sub)
        Assert.Single(Messages)
        Answering(Sub() Choose(myForm, "PlaySelected"))
        Assert.Equal(2, Messages.Count)
    End Sub

    <Fact>
    Public Sub VersionCheck()
        ' The default proxy is shared by the whole process, so it is saved here and restored in
        ' Finally.
        Dim myProxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy

        Try
            ' Every request the form makes through the proxy, whatever host it names, reaches the
            ' local page announcing 9.9.9.
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", StartVersionPage("9.9.9"))
            myForm = Start()
            ' The fetch runs in the background, so events are pumped for up to 10 seconds until a
            ' message arrives.
            Answering(Sub() Pump(10, Function() Messages.Count > 0))
            Assert.Equal({"There is a newer version of Soundtool2 (9.9.9) available from SoundTool2.SyraTra.com." & vbCrLf & "This version is " & Application.ProductVersion & "."}, Messages)

            ' The same version says nothing.
            myForm.Dispose()
            ' A page giving this build's own version must leave Messages empty after 3 seconds of
            ' pumping.
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", StartVersionPage(Application.ProductVersion))
            myForm = Start()
            Answering(Sub() Pump(3, Function() Messages.Count > 0))
            Assert.Empty(Messages)
        Finally
            Net.WebRequest.DefaultWebProxy = myProxy
        End Try
    End Sub

    ' Runs the version page stand-in on a free port of this machine.
    Private Function StartVersionPage(ByVal sVersion As String) As Integer
        ' Port 0 lets the system pick a free port. The listener is stopped again so the page can
        ' bind that port.
        Dim myPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Dim iPort As Integer

        myPort.Start()
        iPort = CType(myPort.LocalEndpoint, Net.IPEndPoint).Port
        myPort.Stop()
        ' A background thread, since the page's accept loop never ends and must not keep the
        ' process alive.
        Call New Threading.Thread(Sub() Global.VersionPage.Main({iPort.ToString(), sVersion})) With {.IsBackground = True}.Start()
        ' Gives the page half a second to start listening before the form asks for it.
        Threading.Thread.Sleep(500)
        Return iPort
    End Function

    <Fact>
    Public Sub Window()
        ' A corner off screen, or within 50 pixels of its far edge, is moved back to 0.
        For Each myCorner As Drawing.Point() In {({New Drawing.Point(Screen.PrimaryScreen.Bounds.Width - 40, 100), New Drawing.Point(0, 100)}), ({New Drawing.Point(100, -20), New Drawing.Point(100, 0)})}
            ' Manual start position makes Show keep the corner set here.
            myForm = New frmSoundTool2 With {.StartPosition = FormStartPosition.Manual, .Location = myCorner(0)}
            Answering(AddressOf myForm.Show)
            Assert.Equal(myCorner(1), myForm.Location)
        Next
        myForm.Size = New Drawing.Size(800, 600)
        ' The grid fills the form less 10 pixels of width and 55 of height: 800 - 10 = 790 and 600
        ' - 55 = 545.
        Assert.Equal(New Drawing.Size(790, 545), Grid(myForm).Size)
    End Sub
End Class
