' Stand-in for the Windows Media Player ActiveX control (AxMediaPlayer, MediaPlayer), a device and
' renderer that can't be had here. Only the members SoundTool2 calls. Setting FileName reads the
' sound's real length; with no sound device, Play and Stop each print one line to standard output.
Namespace MediaPlayer

    Public Enum MPPlayStateConstants
        mpStopped
        mpPlaying
        mpClosed
    End Enum

End Namespace

Namespace AxMediaPlayer

    Public Class AxMediaPlayer
        Inherits Control

        Public AutoStart As Boolean
        Public Volume As Integer
        Public Balance As Integer
        Public PlayCount As Integer = 1
        Public SelectionStart As Double
        Public SelectionEnd As Double
        Private sFileName As String
        Private myState As MediaPlayer.MPPlayStateConstants = MediaPlayer.MPPlayStateConstants.mpClosed
        Private myClock As New Stopwatch

        Public Property FileName() As String
            Get
                Return sFileName
            End Get
            Set(ByVal value As String)
                'load the sound: the selection becomes all of it, -1 when it can not be read
                sFileName = value
                SelectionStart = 0
                SelectionEnd = ReadLength(value)
                myState = MediaPlayer.MPPlayStateConstants.mpStopped
            End Set
        End Property

        Public ReadOnly Property PlayState() As MediaPlayer.MPPlayStateConstants
            Get
                ' The selection plays PlayCount times; a PlayCount of 0 loops until Stop.
                If myState = MediaPlayer.MPPlayStateConstants.mpPlaying AndAlso PlayCount > 0 AndAlso _
                        myClock.Elapsed.TotalSeconds >= (SelectionEnd - SelectionStart) * PlayCount Then
                    myState = MediaPlayer.MPPlayStateConstants.mpStopped
                End If
                Return myState
            End Get
        End Property

        Public Sub Play()
            Console.WriteLine("Play {0} from {1} to {2}, volume {3}, balance {4}, play count {5}", _
                sFileName, SelectionStart, SelectionEnd, Volume, Balance, PlayCount)
            myState = MediaPlayer.MPPlayStateConstants.mpPlaying
            myClock.Restart()
        End Sub

        Public Sub [Stop]()
            Console.WriteLine("Stop {0}", sFileName)
            myState = MediaPlayer.MPPlayStateConstants.mpStopped
        End Sub

        Private Shared Function ReadLength(ByVal sPath As String) As Double
            'length in seconds of a WAV, MIDI or Sun .au file
            Try
                Using myReader As New WaveFileReader(sPath)
                    Return myReader.TotalTime.TotalSeconds
                End Using
            Catch
            End Try
            Try
                Return MidiLength(New MidiFile(sPath, False))
            Catch
            End Try
            Try
                Return AuLength(sPath)
            Catch
                Return -1
            End Try
        End Function

        Private Shared Function MidiLength(ByVal myMidi As MidiFile) As Double
            ' Ticks become seconds at the tempo in force, 120 beats a minute until a tempo event.
            Dim dSeconds As Double = 0
            Dim dTempo As Double = 500000
            Dim lLastTick As Long = 0

            For Each myEvent As MidiEvent In myMidi.Events.SelectMany(Function(track) track).OrderBy(Function(e) e.AbsoluteTime)
                dSeconds += (myEvent.AbsoluteTime - lLastTick) * dTempo / myMidi.DeltaTicksPerQuarterNote / 1000000
                lLastTick = myEvent.AbsoluteTime
                If TypeOf myEvent Is TempoEvent Then dTempo = CType(myEvent, TempoEvent).MicrosecondsPerQuarterNote
            Next
            Return dSeconds
        End Function

        Private Shared Function AuLength(ByVal sPath As String) As Double
            ' The header holds ".snd", then big-endian words: data offset, data size (all ones when
            ' unknown), encoding (1 to 7), sample rate and channels.
            Dim bHeader(23) As Byte
            Dim iBytesPerSample() As Integer = {1, 1, 2, 3, 4, 4, 8}
            Dim lSize As Long

            Using myFile As FileStream = File.OpenRead(sPath)
                If myFile.Read(bHeader, 0, 24) < 24 OrElse Encoding.ASCII.GetString(bHeader, 0, 4) <> ".snd" Then Return -1
                lSize = Word(bHeader, 8)
                If lSize = &HFFFFFFFFL Then lSize = myFile.Length - Word(bHeader, 4)
                Return lSize / iBytesPerSample(CInt(Word(bHeader, 12)) - 1) / Word(bHeader, 20) / Word(bHeader, 16)
            End Using
        End Function

        Private Shared Function Word(ByVal bHeader() As Byte, ByVal iAt As Integer) As Long
            Return CLng(bHeader(iAt)) << 24 Or CLng(bHeader(iAt + 1)) << 16 Or CLng(bHeader(iAt + 2)) << 8 Or bHeader(iAt + 3)
        End Function

    End Class

End Namespace
