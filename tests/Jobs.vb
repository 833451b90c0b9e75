' One test a job of ../shared/JOBS.md, through the real frmSoundTool2 and the stand-ins, then the
' rules the jobs rest on. Every setting a test writes is put back.
Public Class Jobs
    Implements IDisposable

    Private ReadOnly sKeys() As String = {"Configure\TimerSeconds", "Configure\NumberOfPlayers", "Configure\NumberOfBackgrounds", "Startup\Database", "Tips\GridDrop"}
    Private ReadOnly mySaved As New Dictionary(Of String, String)
    Private ReadOnly sFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private Const sMissing As String = "(missing)"
    Private myForm As frmSoundTool2

    Public Sub New()
        For Each sKey As String In sKeys
            mySaved(sKey) = GetSetting("SoundTool2", sKey.Split("\"c)(0), sKey.Split("\"c)(1), sMissing)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim sPart() As String

        If myForm IsNot Nothing Then myForm.Dispose()
        For Each sKey As String In sKeys
            sPart = sKey.Split("\"c)
            If mySaved(sKey) <> sMissing Then
                SaveSetting("SoundTool2", sPart(0), sPart(1), mySaved(sKey))
            ElseIf GetSetting("SoundTool2", sPart(0), sPart(1), sMissing) <> sMissing Then
                DeleteSetting("SoundTool2", sPart(0), sPart(1))
            End If
            Flush(sPart(0))
        Next
        Directory.Delete(sFolder, True)
    End Sub

    Private Function InFolder(ByVal sName As String) As String
        Return Path.Combine(sFolder, sName)
    End Function

    <Fact>
    Public Sub Job01_OpenAListAtStart()
        Dim sSound As String = Wav(InFolder("twelve.wav"), 12.5)
        Dim myStyle As DataGridTableStyle

        myForm = Start({"", -1, 20, 50, 1, sSound}, {"gone", 0, 5, 50, 1, InFolder("gone.wav")})
        Assert.Equal(2, Sounds(myForm).Rows.Count)
        Assert.Equal({0.0, 12.5}, {Sounds(myForm).Rows(0)("StartSelection"), Sounds(myForm).Rows(0)("EndSelection")})
        Assert.Equal("Not Playable.", Sounds(myForm).Rows(1).RowError)
        Assert.Equal(Environment.GetCommandLineArgs()(1), GetSetting("SoundTool2", "Startup", "Database"))
        myStyle = myForm.Controls.OfType(Of DataGrid)().Single().TableStyles("Sound")
        Assert.Equal(sSound.Length * 6 + 7, myStyle.GridColumnStyles("Path").Width)
        Assert.Equal("Frequency".Length * 6 + 7, myStyle.GridColumnStyles("Frequency").Width)

        File.WriteAllText(Environment.GetCommandLineArgs()(1), "not a list")
        myForm.Dispose()
        myForm = New frmSoundTool2
        Messages.Clear()
        Answering(AddressOf myForm.Show)
        Assert.Equal({"Could not readt file: " & Environment.GetCommandLineArgs()(1)}, Messages)
        Assert.Equal(0, Sounds(myForm).Rows.Count)
    End Sub

    <Fact>
    Public Sub Job02_StartWithoutArgumentReopensTheRememberedList()
        Dim myList As New dsSound
        Dim myStart As New ProcessStartInfo("mono", """" & New Uri(GetType(Jobs).Assembly.CodeBase).LocalPath & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = sFolder}

        myList.Sound.AddSoundRow("", 0, 1, 50, 1, Wav(InFolder("remembered.wav"), 1))
        myList.WriteXml(InFolder("remembered.st2"))
        SaveSetting("SoundTool2", "Startup", "Database", InFolder("remembered.st2"))
        Flush("Startup")
        Using myProgram As Process = Process.Start(myStart)
            Assert.Equal(InFolder("remembered.wav"), myProgram.StandardOutput.ReadToEnd().Trim())
        End Using
    End Sub

    <Fact>
    Public Sub Job03_to_07_NewOpenSaveAsSaveClear()
        Dim sSound As String = Wav(InFolder("one.wav"), 1)

        myForm = Start({"a", 0, 1, 50, 2, sSound})
        Answering(Sub() Choose(myForm, "File", "Save As ..."), sFile:=InFolder("saved.st2"))
        Assert.Equal(InFolder("saved.st2"), GetSetting("SoundTool2", "Startup", "Database"))
        Choose(myForm, "File", "New")
        Assert.Equal(0, Sounds(myForm).Rows.Count)

        Answering(Sub() Choose(myForm, "File", "Open"), sFile:=InFolder("saved.st2"))
        Assert.Equal({"a", 0.0, 1.0, 50, 2, sSound}, Sounds(myForm).Rows(0).ItemArray)
        Assert.Equal(InFolder("saved.st2"), GetSetting("SoundTool2", "Startup", "Database"))
        Sounds(myForm).Rows(0)("Name") = "b"
        Choose(myForm, "File", "Save")
        Choose(myForm, "File", "Clear")
        Assert.Equal(0, Sounds(myForm).Rows.Count)
        Answering(Sub() Choose(myForm, "File", "Open"), sFile:=InFolder("saved.st2"))
        Assert.Equal("b", Sounds(myForm).Rows(0)("Name"))

        ' After New, Save asks for a name like Save As.
        Choose(myForm, "File", "New")
        Answering(Sub() Choose(myForm, "File", "Save"), sFile:=InFolder("new.st2"))
        Assert.Equal(InFolder("new.st2"), GetSetting("SoundTool2", "Startup", "Database"))
        Assert.Contains("<dsSound", File.ReadAllText(InFolder("new.st2")))
    End Sub
End Class
