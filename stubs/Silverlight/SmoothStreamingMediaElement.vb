' Stand-in for the media element of the Smooth Streaming SDK (Microsoft.Web.Media.SmoothStreaming).
' It renders no adaptive stream: plain media files play through WPF's MediaElement, and setting
' SmoothStreamingSource only asks SmoothStreamingCache for the manifest and reports the answer.
Imports System.Windows
Imports System.Windows.Controls

Namespace Global.Microsoft.Web.Media.SmoothStreaming

    ''' <summary>
    ''' Hosts a MediaElement in manual load mode as the Border's child, passes playback properties
    ''' and commands straight to it, and raises its opened, ended and failed events again with this
    ''' element as sender.
    ''' </summary>
    Public Class SmoothStreamingMediaElement
        Inherits Border

        Private WithEvents objMedia As New MediaElement With {.LoadedBehavior = MediaState.Manual, .UnloadedBehavior = MediaState.Manual}
        Private objSmoothStreamingSource As Uri

        Public Event MediaOpened As RoutedEventHandler
        Public Event MediaEnded As RoutedEventHandler
        Public Event MediaFailed(sender As Object, e As EventArgs)

        Public Sub New()
            Me.Child = objMedia
        End Sub

        Public Property SmoothStreamingCache As ISmoothStreamingCache

        ''' <summary>
        ''' マニフェストをキャッシュに問い合わせ、200 なら開いた、それ以外は失敗として通知する
        ''' </summary>
        Public Property SmoothStreamingSource As Uri
            Get
                Return objSmoothStreamingSource
            End Get
            Set(value As Uri)
                objSmoothStreamingSource = value
                ' The retrieve is ended at once on the setter's thread, so SmoothStreamingCache
                ' must be set before SmoothStreamingSource.
                Dim objResponse As CacheResponse = SmoothStreamingCache.EndRetrieve(SmoothStreamingCache.BeginRetrieve(New CacheRequest(value), Nothing, Nothing))
                If objResponse.StatusCode = Net.HttpStatusCode.OK Then
                    RaiseEvent MediaOpened(Me, New RoutedEventArgs())
                Else
                    RaiseEvent MediaFailed(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property Source As Uri
            Get
                Return objMedia.Source
            End Get
            Set(value As Uri)
                ' 同じ Uri でも開き直す
                objMedia.Source = Nothing
                objMedia.Source = value
            End Set
        End Property

        Public Property Position As TimeSpan
            Get
                Return objMedia.Position
            End Get
            Set(value As TimeSpan)
                objMedia.Position = value
            End Set
        End Property

        Public ReadOnly Property NaturalDuration As Duration
            Get
                Return objMedia.NaturalDuration
            End Get
        End Property

        Public Property IsMuted As Boolean
            Get
                Return objMedia.IsMuted
            End Get
            Set(value As Boolean)
                objMedia.IsMuted = value
            End Set
        End Property

        Public Sub Play()
            objMedia.Play()
        End Sub

        Public Sub Pause()
            objMedia.Pause()
        End Sub

        Public Sub [Stop]()
            objMedia.Stop()
        End Sub

        Private Sub objMedia_MediaOpened(sender As Object, e As RoutedEventArgs) Handles objMedia.MediaOpened
            RaiseEvent MediaOpened(Me, e)
        End Sub

        Private Sub objMedia_MediaEnded(sender As Object, e As RoutedEventArgs) Handles objMedia.MediaEnded
            RaiseEvent MediaEnded(Me, e)
        End Sub

        Private Sub objMedia_MediaFailed(sender As Object, e As ExceptionRoutedEventArgs) Handles objMedia.MediaFailed
            RaiseEvent MediaFailed(Me, e)
        End Sub

    End Class

End Namespace
