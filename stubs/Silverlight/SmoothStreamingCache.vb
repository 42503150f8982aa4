' Stand-in for the cache types of the Smooth Streaming SDK (Microsoft.Web.Media.SmoothStreaming):
' ISmoothStreamingCache, CacheRequest and CacheResponse, with what ISO_StorageCache uses.
Namespace Global.Microsoft.Web.Media.SmoothStreaming

    ''' <summary>
    ''' Declares the cache contract the player drives in Begin/End pairs, plus the request and
    ''' response it passes; CacheRequest holds only the canonical Uri, and CacheResponse only what
    ''' its constructor receives.
    ''' </summary>
    Public Interface ISmoothStreamingCache
        Function BeginRetrieve(request As CacheRequest, callback As AsyncCallback, state As Object) As IAsyncResult
        Function EndRetrieve(ar As IAsyncResult) As CacheResponse
        Function BeginPersist(request As CacheRequest, response As CacheResponse, callback As AsyncCallback, state As Object) As IAsyncResult
        Function EndPersist(ar As IAsyncResult) As Boolean
        Sub OpenMedia(manifestUri As Uri)
        Sub CloseMedia(manifestUri As Uri)
    End Interface

    Public Class CacheRequest
        Private ReadOnly objCanonicalUri As Uri

        Public Sub New(canonicalUri As Uri)
            objCanonicalUri = canonicalUri
        End Sub

        Public ReadOnly Property CanonicalUri As Uri
            Get
                Return objCanonicalUri
            End Get
        End Property
    End Class

    Public Class CacheResponse
        Public ReadOnly Property ContentLength As Long
        Public ReadOnly Property ContentType As String
        Public ReadOnly Property Headers As System.Net.WebHeaderCollection
        Public ReadOnly Property Response As IO.Stream
        Public ReadOnly Property StatusCode As System.Net.HttpStatusCode
        Public ReadOnly Property StatusDescription As String
        Public ReadOnly Property Timestamp As DateTime
        Public ReadOnly Property Complete As Boolean

        Public Sub New(contentLength As Long, contentType As String, headers As System.Net.WebHeaderCollection, response As IO.Stream, statusCode As System.Net.HttpStatusCode, statusDescription As String, timestamp As DateTime, complete As Boolean)
            Me.ContentLength = contentLength
            Me.ContentType = contentType
            Me.Headers = headers
            Me.Response = response
            Me.StatusCode = statusCode
            Me.StatusDescription = statusDescription
            Me.Timestamp = timestamp
            Me.Complete = complete
        End Sub
    End Class

End Namespace
