' Stand-in for the maker's version page, a server that can't be had here.
'   mono VersionPage.exe PORT VERSION
' listens on 127.0.0.1:PORT and answers every request, whatever host it names, with a page titled
' "Soundtool2 VER: VERSION". Start SoundTool2 with http_proxy=http://127.0.0.1:PORT to reach it.
Public Module VersionPage

    Public Sub Main(ByVal args() As String)
        Dim myListener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        Dim myReader As StreamReader
        Dim sPage As String
        Dim bAnswer() As Byte

        myListener.Start()
        Do
            Using myClient As TcpClient = myListener.AcceptTcpClient()
                'read the request up to its blank line
                myReader = New StreamReader(myClient.GetStream())
                Do While myReader.ReadLine() <> ""
                Loop
                sPage = "<html><head><title>Soundtool2 VER: " & args(1) & "</title></head></html>"
                bAnswer = Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: text/html" & vbCrLf & _
                    "Content-Length: " & sPage.Length & vbCrLf & vbCrLf & sPage)
                myClient.GetStream().Write(bAnswer, 0, bAnswer.Length)
            End Using
        Loop
    End Sub

End Module
