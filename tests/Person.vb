' What a person does at SoundTool2's screen: starts it with a list, uses its menus, drops files on
' the grid, answers its dialogs and reads its messages.
Friend Module Person

    Friend Messages As New List(Of String)

    ' Starts SoundTool2 as "Soundtool2.exe LIST" does: under the test host the command line's
    ' first argument names the list, so the rows are written there.
    Friend Function Start(ByVal ParamArray myRows()() As Object) As frmSoundTool2
        Dim myList As New dsSound
        Dim myForm As New frmSoundTool2

        For Each myRow As Object() In myRows
            myList.Sound.Rows.Add(myRow)
        Next
        myList.WriteXml(Environment.GetCommandLineArgs()(1))
        Messages.Clear()
        Answering(AddressOf myForm.Show)
        Return myForm
    End Function

    Friend Function Grid(ByVal myForm As Form) As DataGrid
        Return myForm.Controls.OfType(Of DataGrid)().Single()
    End Function

    Friend Function Sounds(ByVal myForm As Form) As DataTable
        Return Grid(myForm).DataSource
    End Function

    ' The timer's players come first, then the preview players.
    Friend Function Players(ByVal myForm As Form) As List(Of AxMediaPlayer.AxMediaPlayer)
        Return myForm.Controls.OfType(Of AxMediaPlayer.AxMediaPlayer)().ToList()
    End Function

    Friend Sub Choose(ByVal myForm As Form, ByVal ParamArray sItems() As String)
        Dim myMenu As Menu = myForm.Menu

        For Each sItem As String In sItems
            myMenu = myMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = sItem)
        Next
        CType(myMenu, MenuItem).PerformClick()
    End Sub

    ' Calls a method that is not public, such as a control's OnDragDrop, or reads such a property.
    Friend Function Hidden(ByVal myObject As Object, ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Const flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim myMethod As MethodInfo = myObject.GetType().GetMethod(sName, flags)

        If myMethod Is Nothing Then Return myObject.GetType().GetProperty(sName, flags).GetValue(myObject)
        Return myMethod.Invoke(myObject, args)
    End Function

    ' Mono writes its registry to disk some seconds after a change; another program reads it at once.
    Friend Sub Flush(ByVal sSection As String)
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\VB and VBA Program Settings\SoundTool2\" & sSection)?.Flush()
    End Sub

    ' What tmrMain does at each tick.
    Friend Sub Tick(ByVal myForm As Form, ByVal iTimes As Integer)
        For i As Integer = 1 To iTimes
            Hidden(myForm, "TimerEventProcessor", Nothing, EventArgs.Empty)
        Next
    End Sub

    Friend Function Wav(ByVal sPath As String, ByVal dSeconds As Double) As String
        Using myWriter As New NAudio.Wave.WaveFileWriter(sPath, New NAudio.Wave.WaveFormat(8000, 8, 1))
            myWriter.Write(New Byte(CInt(8000 * dSeconds) - 1) {}, 0, CInt(8000 * dSeconds))
        End Using
        Return sPath
    End Function

    ' Sun .au: big-endian header, then 8000 8-bit samples a second, one channel.
    Friend Function Au(ByVal sPath As String, ByVal dSeconds As Double) As String
        Dim iSamples As Integer = CInt(8000 * dSeconds)

        Using myWriter As New BinaryWriter(File.Create(sPath))
            For Each iWord As Integer In {&H2E736E64, 24, iSamples, 2, 8000, 1}
                myWriter.Write(BitConverter.GetBytes(iWord).Reverse().ToArray())
            Next
            myWriter.Write(New Byte(iSamples - 1) {})
        End Using
        Return sPath
    End Function

    ' Two quarter notes at one second each: the tempo event doubles the default half second.
    Friend Function Midi(ByVal sPath As String) As String
        Dim myEvents As New NAudio.Midi.MidiEventCollection(0, 480)

        myEvents.AddEvent(New NAudio.Midi.TempoEvent(1000000, 0), 0)
        myEvents.AddEvent(New NAudio.Midi.MetaEvent(NAudio.Midi.MetaEventType.EndTrack, 0, 960), 0)
        NAudio.Midi.MidiFile.Export(sPath, myEvents)
        Return sPath
    End Function

    Friend Sub Pump(ByVal dSeconds As Double, ByVal bDone As Func(Of Boolean))
        Dim myEnd As Date = Now.AddSeconds(dSeconds)

        Do Until bDone() OrElse Now > myEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ' Does act, answering each modal window it opens: a message box is read into Messages and
    ' answered with sButton (or its first button), a file dialog gets sFile typed in and is
    ' confirmed (cancelled when sFile is Nothing), any other window is handed to other.
    Friend Sub Answering(ByVal act As Action, Optional ByVal sButton As String = "OK", Optional ByVal sFile As String = Nothing, Optional ByVal other As Action(Of Form) = Nothing)
        Dim myTimer As New Timer With {.Interval = 20}

        AddHandler myTimer.Tick, Sub()
                                     For Each myWindow As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible AndAlso f.Tag Is Nothing).ToList()
                                         myWindow.Tag = "answered"
                                         myWindow.BeginInvoke(New MethodInvoker(Sub() Answer(myWindow, sButton, sFile, other)))
                                     Next
                                 End Sub
        myTimer.Start()
        Try
            act()
        Finally
            myTimer.Dispose()
        End Try
    End Sub

    Private Sub Answer(ByVal myWindow As Form, ByVal sButton As String, ByVal sFile As String, ByVal other As Action(Of Form))
        Dim myText As FieldInfo = myWindow.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim myButtons As IEnumerable(Of Button) = myWindow.Controls.OfType(Of Button)()

        If myText IsNot Nothing Then
            Messages.Add(myText.GetValue(myWindow))
        ElseIf TypeOf myWindow Is FrmConfigure Then
            other(myWindow)
            Return
        ElseIf sFile Is Nothing Then
            sButton = "Cancel"
        Else
            ' A path in another folder first takes the dialog there: it is answered again while open.
            myWindow.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFile
            myButtons.First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
            myWindow.Tag = Nothing
            Return
        End If
        Call If(myButtons.FirstOrDefault(Function(b) b.Text = sButton), myButtons.First()).PerformClick()
    End Sub

End Module

' Started with no argument, as a person starts SoundTool2, for the test of the remembered list:
' prints the paths of the rows it loaded.
Friend Module Program

    Friend Sub Main()
        Dim myForm As New frmSoundTool2

        myForm.Show()
        For Each myRow As DataRow In Sounds(myForm).Rows
            Console.WriteLine(myRow("Path"))
        Next
        Environment.Exit(0)
    End Sub

End Module
