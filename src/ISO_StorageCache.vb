Imports Microsoft.Web.Media.SmoothStreaming
Imports System.IO.IsolatedStorage
Imports System.Text.RegularExpressions

''' <summary>
''' Answers Smooth Streaming requests from files under the local content store; nothing is ever
''' written, so persist calls always report failure.
''' </summary>
Public Class ISO_StorageCache
    Implements ISmoothStreamingCache
    Private readBytes As Byte() = Nothing
    Private objFileStream As IO.FileStream = Nothing

    Public Sub CloseMedia(manifestUri As Uri) Implements ISmoothStreamingCache.CloseMedia
    End Sub
    Public Sub OpenMedia(manifestUri As Uri) Implements ISmoothStreamingCache.OpenMedia
    End Sub
    ''' <summary>
    ''' Completes at once with no response and only records the URL; the file lookup happens in
    ''' EndRetrieve.
    ''' </summary>
    Public Function BeginRetrieve(request As CacheRequest, callback As AsyncCallback, state As Object) As IAsyncResult Implements ISmoothStreamingCache.BeginRetrieve
        Dim response As CacheResponse = Nothing
        Dim ar As New CacheAsyncResult()
        ar.strUrl = request.CanonicalUri.ToString()
        ar.Complete(response, True)
        Return ar
    End Function
    Public Function EndRetrieve(ar As IAsyncResult) As CacheResponse Implements ISmoothStreamingCache.EndRetrieve
        ar.AsyncWaitHandle.WaitOne()
        Dim asyncResult = DirectCast(ar, CacheAsyncResult)
        Dim uri As New System.Uri(asyncResult.strUrl)
        Dim path As String = uri.AbsolutePath
        Dim id As Long
        Dim hdr As Net.WebHeaderCollection
        Dim mimetype As String
        Dim filepath As String
        Dim sourcefolder As String
        Dim sourcefile As String
        Dim streamingid As String
        ' Expected path: /{id}/{any}/{streamingid}/{folder}/{file}; segment 1 is ignored.
        ' "/123/x/s1/v1/stream.ismc" splits into five parts, and fewer than five gives 404.
        Dim tmp() As String = path.TrimStart("/"c).Split("/"c)
        If tmp.Length < 5 Then
            Return New CacheResponse(0, Nothing, Nothing, Nothing, CType(404, System.Net.HttpStatusCode), "Not Found", DateTime.Now, True)
        End If
        ' A non-numeric first segment makes CLng throw instead of returning 404.
        id = CLng(tmp(0))
        streamingid = tmp(2)
        sourcefolder = tmp(3)
        sourcefile = tmp(4)
        ' These segments are joined into a disk path, so ones that are null, made only of dots
        ' or spaces, or contain \, / or : give 404.
        If Not HasOnlyPlainSegments(New String() {streamingid, sourcefolder}) Then
            Return New CacheResponse(0, Nothing, Nothing, Nothing, CType(404, System.Net.HttpStatusCode), "Not Found", DateTime.Now, True)
        End If
        Dim contentPath As String = GetContentsPath(id) + "\contents\" + id.ToString()
        filepath = contentPath + "\dash\" + streamingid + "\" + sourcefolder
        hdr = New Net.WebHeaderCollection
        hdr.Item("Cache-Control") = "no-cache, no-store"
        hdr.Item("Pragma") = "no-cache"

        ' Stays 404 unless a matching file is found and read below.
        Dim retval As CacheResponse = New CacheResponse(0, Nothing, Nothing, Nothing, CType(404, System.Net.HttpStatusCode), "Not Found", DateTime.Now, True)

        If sourcefile = "stream.ismc" Then
            Dim myFile0 As String
            myFile0 = filepath + "\stream.ismc"
            mimetype = "application/dash+xml"
            If System.IO.File.Exists(myFile0) = True Then
                Dim fileinfo As New IO.FileInfo(myFile0)
                Dim sr As IO.FileStream = IO.File.Open(myFile0, IO.FileMode.Open, IO.FileAccess.Read)
                Dim bytes As New IO.MemoryStream()
                sr.CopyTo(bytes)
                bytes.Position = 0
                retval = New CacheResponse(fileinfo.Length, mimetype, hdr, bytes, CType(200, System.Net.HttpStatusCode), "OK", fileinfo.LastWriteTime, True)

                sr.Close()
                sr.Dispose()
                sr = Nothing
                fileinfo = Nothing
                GC.Collect()
            End If

        Else
            Dim v As String = ""
            ' Only the first "param=" item is used, and its value is taken without URL
            ' decoding.
            For Each Match As String In uri.Query.TrimStart("?"c).Split("&"c)
                Dim numMatch = Regex.Match(Match, "^param=(.*)$")
                If numMatch.Success Then
                    v = numMatch.Groups(1).Value
                    Exit For
                End If
            Next

            If v <> "" Then
                Dim dic As New Dictionary(Of String, String)
                ' "fileno-3+fname-video/seg1.mp4" yields fileno=3 and fname=video/seg1.mp4.
                ' Split limit 2 keeps later dashes in the value, and a repeated key keeps its
                ' last value.
                For Each m As String In v.Split("+"c)
                    Dim t() As String = Split(m, "-", 2)
                    If Not dic.ContainsKey(t(0).ToString()) Then dic.Add(t(0).ToString(), "")
                    dic(t(0)) = t(1)
                Next
                If dic.ContainsKey("fileno") AndAlso dic.ContainsKey("fname") Then
                    Dim t() As String = dic("fname").ToString().Split("/"c)
                    Dim f As String = filepath + "\" + String.Join("\", t)
                    Dim mediamime As String = "video/mp4"
                    ' An fname starting with "audio/" is served as audio; anything else is
                    ' served as video.
                    If t(0) = "audio" Then mediamime = "audio/mp4"
                    If HasOnlyPlainSegments(t) AndAlso System.IO.File.Exists(f) = True Then
                        Dim fileinfo As New IO.FileInfo(f)
                        Dim sr As IO.FileStream = IO.File.Open(f, IO.FileMode.Open, IO.FileAccess.Read)
                        Dim bytes As New IO.MemoryStream()
                        sr.CopyTo(bytes)
                        bytes.Position = 0
                        retval = New CacheResponse(fileinfo.Length, mediamime, hdr, bytes, CType(200, System.Net.HttpStatusCode), "OK", fileinfo.LastWriteTime, True)

                        sr.Close()
                        sr.Dispose()
                        sr = Nothing
                        fileinfo = Nothing
                        GC.Collect()
                    End If


                End If
            End If


        End If
        Return retval

    End Function

    Public Function BeginPersist(request As CacheRequest, response As CacheResponse, callback As AsyncCallback, state As Object) As IAsyncResult Implements ISmoothStreamingCache.BeginPersist
        Dim ar As New CacheAsyncResult()
        ar.strUrl = request.CanonicalUri.ToString()
        ar.Complete(response, True)
        Return ar
    End Function

    ''' <summary>
    ''' Always False, so the player treats every persist as not stored.
    ''' </summary>
    Public Function EndPersist(ar As IAsyncResult) As Boolean Implements ISmoothStreamingCache.EndPersist
        ar.AsyncWaitHandle.WaitOne()
        Return False
    End Function

    Private Shared Function HasOnlyPlainSegments(parts As String()) As Boolean
        For Each part As String In parts
            If part Is Nothing Then Return False
            ' Empty segments pass; ".", ".." and all-space segments do not.
            If part <> "" AndAlso part.Trim(" "c, "."c) = "" Then Return False
            If part.IndexOfAny(New Char() {"\"c, "/"c, ":"c}) >= 0 Then Return False
        Next
        Return True
    End Function


End Class
