' Stand-in for the Internet Explorer ActiveX control (AxSHDocVw), a renderer that can't be had here.
' Only the members SoundTool2 calls: Navigate fetches the page in the background and raises
' TitleChange with its <title> on the form's thread; a failed fetch raises nothing.
Namespace AxSHDocVw

    Public Class DWebBrowserEvents2_TitleChangeEvent
        Public text As String

        Public Sub New(ByVal text As String)
            Me.text = text
        End Sub
    End Class

    Public Class AxWebBrowser
        Inherits Control
        Implements ISupportInitialize

        Public ContainingControl As ContainerControl
        Public OcxState As AxHost.State
        Public Event TitleChange(ByVal sender As Object, ByVal e As DWebBrowserEvents2_TitleChangeEvent)
        Private WithEvents myClient As New WebClient

        Public Sub Navigate(ByVal sUrl As String)
            Me.myClient.DownloadStringAsync(New Uri(sUrl))
        End Sub

        Public Sub Quit()
            Me.myClient.CancelAsync()
        End Sub

        Private Sub myClient_DownloadStringCompleted(ByVal sender As Object, ByVal e As DownloadStringCompletedEventArgs) Handles myClient.DownloadStringCompleted
            Dim myTitle As Match

            If e.Error Is Nothing AndAlso Not e.Cancelled Then
                myTitle = Regex.Match(e.Result, "<title>(.*?)</title>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If myTitle.Success Then RaiseEvent TitleChange(Me, New DWebBrowserEvents2_TitleChangeEvent(myTitle.Groups(1).Value.Trim()))
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
