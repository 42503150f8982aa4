''' <summary>
''' ISO_StorageCache の Begin～ が返す IAsyncResult。Complete で結果を保持して待機ハンドルを通知する。
''' </summary>
Public Class CacheAsyncResult
    Implements IAsyncResult

    ''' <summary>
    ''' 要求された URL（CanonicalUri）
    ''' </summary>
    Public strUrl As String

    ''' <summary>
    ''' Only Complete sets this, and it is exposed as AsyncState. Callers therefore read the
    ''' operation's result there, not a caller-supplied state.
    ''' </summary>
    Private objResult As Object = Nothing
    Private blnCompleted As Boolean = False
    Private blnCompletedSynchronously As Boolean = False
    ''' <summary>
    ''' The event starts unsignalled and nothing resets it. After Complete, every wait returns at
    ''' once.
    ''' </summary>
    Private ReadOnly objWaitHandle As New System.Threading.ManualResetEvent(False)

    ''' <summary>
    ''' The result and flags are stored before Set, so a thread woken by the wait handle already
    ''' sees them. A second call overwrites the result and signals again.
    ''' </summary>
    Public Sub Complete(result As Object, completedSynchronously As Boolean)
        objResult = result
        blnCompletedSynchronously = completedSynchronously
        blnCompleted = True
        objWaitHandle.Set()
    End Sub

    ''' <summary>
    ''' Complete に渡された結果
    ''' </summary>
    Public ReadOnly Property AsyncState As Object Implements IAsyncResult.AsyncState
        Get
            Return objResult
        End Get
    End Property

    Public ReadOnly Property AsyncWaitHandle As System.Threading.WaitHandle Implements IAsyncResult.AsyncWaitHandle
        Get
            Return objWaitHandle
        End Get
    End Property

    Public ReadOnly Property CompletedSynchronously As Boolean Implements IAsyncResult.CompletedSynchronously
        Get
            Return blnCompletedSynchronously
        End Get
    End Property

    Public ReadOnly Property IsCompleted As Boolean Implements IAsyncResult.IsCompleted
        Get
            Return blnCompleted
        End Get
    End Property

End Class
