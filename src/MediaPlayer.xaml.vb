Imports System.Windows.Controls

Partial Public Class MediaPlayer
	Inherits UserControl


	''' <summary>
	''' Every field below is declared WithEvents, so Handles clauses bind to whatever object the
	''' field currently holds. Assigning a new instance moves those handlers to it and detaches them
	''' from the old one. While a field is Nothing, none of its handlers run. Friend access lets any
	''' code in this assembly replace a field, which also rewires its handlers.
	''' </summary>
	Friend WithEvents medMain As Microsoft.Web.Media.SmoothStreaming.SmoothStreamingMediaElement
	Friend WithEvents ctlLoadingMessage As LorvaRio.LoadingLabel
	Friend WithEvents grdControler As System.Windows.Controls.Grid
	Friend WithEvents btnChapterPrev As System.Windows.Controls.Button
	Friend WithEvents btnSeekPrev As System.Windows.Controls.Button
	Friend WithEvents btnPlayButton As System.Windows.Controls.Button
	Friend WithEvents btnSeekNext As System.Windows.Controls.Button
	Friend WithEvents btnChapterNext As System.Windows.Controls.Button
	Friend WithEvents stpChapterRec As System.Windows.Controls.StackPanel
	Friend WithEvents Image4 As System.Windows.Controls.Image
	Friend WithEvents btnChapterSet As System.Windows.Controls.Button
	Friend WithEvents btnRec As System.Windows.Controls.Button
	Friend WithEvents stpShuffleRepeat As System.Windows.Controls.StackPanel
	Friend WithEvents Image6 As System.Windows.Controls.Image
	Friend WithEvents btnRepeat As System.Windows.Controls.Button
	Friend WithEvents btnShuffle As System.Windows.Controls.Button
	Friend WithEvents Image5 As System.Windows.Controls.Image
	Friend WithEvents lblPlayTime As System.Windows.Controls.TextBlock
	Friend WithEvents btnVolume As System.Windows.Controls.Button
	Friend WithEvents btnFullScreen As System.Windows.Controls.Button
	Friend WithEvents grdProgress As System.Windows.Controls.Grid
	Friend WithEvents brdProgressBg As System.Windows.Controls.Border
	Friend WithEvents brdDownloadFg As System.Windows.Controls.Border
	Friend WithEvents brdProgressFg As System.Windows.Controls.Border
	Friend WithEvents brdRecordFg As System.Windows.Controls.Border
	Friend WithEvents grdChapterArea As System.Windows.Controls.Grid
	Friend WithEvents imgProgressButton As System.Windows.Controls.Image
	Friend WithEvents grdTitle As System.Windows.Controls.Grid
	Friend WithEvents BackPageArea As System.Windows.Controls.StackPanel
	Friend WithEvents btnPageBack As System.Windows.Controls.Button
	Friend WithEvents lblTitle As System.Windows.Controls.Label
	Friend WithEvents cmbChangeBitRate As System.Windows.Controls.ComboBox
	Friend WithEvents ClosePlayerArea As System.Windows.Controls.StackPanel
	Friend WithEvents btnClosePlayer As System.Windows.Controls.Button
	Friend WithEvents grdPreviewImageBox As System.Windows.Controls.Grid
	Friend WithEvents grdPreviewImageArea As System.Windows.Controls.Grid
	Friend WithEvents PreviewImageLoadingCircle As System.Windows.Shapes.Ellipse
	Friend WithEvents LoadingCircleRotate As System.Windows.Media.RotateTransform
	Friend WithEvents grdPreviewImageAreaSub As System.Windows.Controls.Grid

	''' <summary>
	''' Set before LoadComponent, so a second InitializeComponent call returns without loading the
	''' XAML or looking up fields again.
	''' </summary>
	Private _contentLoaded As Boolean

	'''<summary>
	''' InitializeComponent
	'''</summary>
	<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
	Public Sub InitializeComponent()
		If _contentLoaded Then
			Return
		End If
		_contentLoaded = True
		System.Windows.Application.LoadComponent(Me, New System.Uri("/LorvaRio;component/UserControl/MediaPlayer.xaml", System.UriKind.Relative))

		Me.medMain = CType(Me.FindName("medMain"), Microsoft.Web.Media.SmoothStreaming.SmoothStreamingMediaElement)
		Me.ctlLoadingMessage = CType(Me.FindName("ctlLoadingMessage"), LorvaRio.LoadingLabel)
		Me.grdControler = CType(Me.FindName("grdControler"), System.Windows.Controls.Grid)
		Me.btnChapterPrev = CType(Me.FindName("btnChapterPrev"), System.Windows.Controls.Button)
		Me.btnSeekPrev = CType(Me.FindName("btnSeekPrev"), System.Windows.Controls.Button)
		Me.btnPlayButton = CType(Me.FindName("btnPlayButton"), System.Windows.Controls.Button)
		Me.btnSeekNext = CType(Me.FindName("btnSeekNext"), System.Windows.Controls.Button)
		Me.btnChapterNext = CType(Me.FindName("btnChapterNext"), System.Windows.Controls.Button)
		Me.stpChapterRec = CType(Me.FindName("stpChapterRec"), System.Windows.Controls.StackPanel)
		Me.Image4 = CType(Me.FindName("Image4"), System.Windows.Controls.Image)
		Me.btnChapterSet = CType(Me.FindName("btnChapterSet"), System.Windows.Controls.Button)
		Me.btnRec = CType(Me.FindName("btnRec"), System.Windows.Controls.Button)
		Me.stpShuffleRepeat = CType(Me.FindName("stpShuffleRepeat"), System.Windows.Controls.StackPanel)
		Me.Image6 = CType(Me.FindName("Image6"), System.Windows.Controls.Image)
		Me.btnRepeat = CType(Me.FindName("btnRepeat"), System.Windows.Controls.Button)
		Me.btnShuffle = CType(Me.FindName("btnShuffle"), System.Windows.Controls.Button)
		Me.Image5 = CType(Me.FindName("Image5"), System.Windows.Controls.Image)
		Me.lblPlayTime = CType(Me.FindName("lblPlayTime"), System.Windows.Controls.TextBlock)
		Me.btnVolume = CType(Me.FindName("btnVolume"), System.Windows.Controls.Button)
		Me.btnFullScreen = CType(Me.FindName("btnFullScreen"), System.Windows.Controls.Button)
		Me.grdProgress = CType(Me.FindName("grdProgress"), System.Windows.Controls.Grid)
		Me.brdProgressBg = CType(Me.FindName("brdProgressBg"), System.Windows.Controls.Border)
		Me.brdDownloadFg = CType(Me.FindName("brdDownloadFg"), System.Windows.Controls.Border)
		Me.brdProgressFg = CType(Me.FindName("brdProgressFg"), System.Windows.Controls.Border)
		Me.brdRecordFg = CType(Me.FindName("brdRecordFg"), System.Windows.Controls.Border)
		Me.grdChapterArea = CType(Me.FindName("grdChapterArea"), System.Windows.Controls.Grid)
		Me.imgProgressButton = CType(Me.FindName("imgProgressButton"), System.Windows.Controls.Image)
		Me.grdTitle = CType(Me.FindName("grdTitle"), System.Windows.Controls.Grid)
		Me.BackPageArea = CType(Me.FindName("BackPageArea"), System.Windows.Controls.StackPanel)
		Me.btnPageBack = CType(Me.FindName("btnPageBack"), System.Windows.Controls.Button)
		Me.lblTitle = CType(Me.FindName("lblTitle"), System.Windows.Controls.Label)
		Me.cmbChangeBitRate = CType(Me.FindName("cmbChangeBitRate"), System.Windows.Controls.ComboBox)
		Me.ClosePlayerArea = CType(Me.FindName("ClosePlayerArea"), System.Windows.Controls.StackPanel)
		Me.btnClosePlayer = CType(Me.FindName("btnClosePlayer"), System.Windows.Controls.Button)
		Me.grdPreviewImageBox = CType(Me.FindName("grdPreviewImageBox"), System.Windows.Controls.Grid)
		Me.grdPreviewImageArea = CType(Me.FindName("grdPreviewImageArea"), System.Windows.Controls.Grid)
		Me.PreviewImageLoadingCircle = CType(Me.FindName("PreviewImageLoadingCircle"), System.Windows.Shapes.Ellipse)
		Me.LoadingCircleRotate = CType(Me.FindName("LoadingCircleRotate"), System.Windows.Media.RotateTransform)
		Me.grdPreviewImageAreaSub = CType(Me.FindName("grdPreviewImageAreaSub"), System.Windows.Controls.Grid)
	End Sub

#Region "プレーヤーの状態"
	Private Const SeekStepSec As Double = 10                                '早送り・早戻しの秒数
	Private objPlayList As New List(Of MainClass.PlayListData)              'プレイリスト
	Private objPlayOrder As New List(Of Integer)                            '再生順（プレイリストの番号）
	Private intPlayIndex As Integer = 0                                     '再生中のプレイリストの番号
	Private objChapterList As New List(Of MainClass.ChapterData)            'チャプター（ContentsID はプレイリストの番号）
	Private objRecordList As New List(Of MainClass.RecordData)              'レコード（ContentsID はプレイリストの番号）
	Private objRecordData As MainClass.RecordData = Nothing                 '開始だけ決まったレコード
	Private dblStartMilliSec As Double = 0                                  '開いた後の再生開始位置
	Private blnPlaying As Boolean = False
	Private blnRepeat As Boolean = False
	Private blnShuffle As Boolean = False
	Private objRandom As New Random
	''' <summary>
	''' Ticks every 250 ms to refresh the time label, progress bar and record range; Play starts it
	''' and the close handler stops it.
	''' </summary>
	Private WithEvents objPlayTimer As New System.Windows.Threading.DispatcherTimer With {.Interval = TimeSpan.FromMilliseconds(250)}

	'ボタン名と画像名（ホバー時は「（白マスク）」付き）
	Private Shared ReadOnly objButtonImageName As New Dictionary(Of String, String) From {
		{"btnPageBack", "共通_戻る"},
		{"btnChapterPrev", "プレーヤー_前のチャプター"},
		{"btnSeekPrev", "プレーヤー_早戻し"},
		{"btnPlayButton", "プレーヤー_再生"},
		{"btnSeekNext", "プレーヤー_早送り"},
		{"btnChapterNext", "プレーヤー_次のチャプター"},
		{"btnChapterSet", "プレーヤー_チャプター設定"},
		{"btnRec", "プレーヤー_レコード"},
		{"btnRepeat", "プレーヤー_リピート"},
		{"btnShuffle", "プレーヤー_シャッフル"},
		{"btnVolume", "プレーヤー_音量"},
		{"btnFullScreen", "プレーヤー_全画面"}}
#End Region

#Region "Initialize"
	''' <summary>
	''' The constructor loads the XAML and fills the WithEvents fields, so every Handles clause
	''' below is bound from here on.
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	Private Sub medMain_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles medMain.Loaded
		'ボタンの通常画像を設定する
		For Each strName As String In objButtonImageName.Keys
			' Each dictionary key must match an x:Name in the XAML, because FindName looks the
			' button up by that name before its default image is set.
			SetButtonImage(CType(FindName(strName), Button), "")
		Next
	End Sub
#End Region

#Region "再生"
	''' <summary>
	''' 選択されたファイルをプレイリストとして順に再生する
	''' </summary>
	Public Sub Play(ByVal objFiles As IEnumerable(Of IO.FileInfo))
		' Chapters and records store a play list index as ContentsID, so old entries are cleared
		' here; otherwise they would attach to the new files at the same indexes.
		objPlayList.Clear()
		objChapterList.Clear()
		objRecordList.Clear()
		For Each objFile As IO.FileInfo In objFiles
			objPlayList.Add(New MainClass.PlayListData With {.Uri = New Uri(objFile.FullName), .FileName = objFile.Name})
		Next
		' The order is built with index 0 as the current item, so even with shuffle on, the first
		' selected file plays first.
		objPlayOrder = CreatePlayOrder(objPlayList.Count, 0, blnShuffle, objRandom)

		'ローカルファイルにはビットレートの選択肢が無い
		cmbChangeBitRate.ItemsSource = New List(Of MainClass.BitrateListData)
		cmbChangeBitRate.Visibility = Windows.Visibility.Collapsed

		' The first item is opened before the timer starts, so the first tick already sees a
		' source on the element.
		OpenPlayItem(0, 0)
		objPlayTimer.Start()
	End Sub

	'プレイリストの項目を開いて再生する
	Private Sub OpenPlayItem(ByVal intIndex As Integer, ByVal dblStart As Double)
		' Storing the index here lets MediaEnded, chapter, record and shuffle logic find the
		' current item, because they all key off intPlayIndex.
		intPlayIndex = intIndex
		' The start offset cannot be applied yet, so it is kept until MediaOpened assigns it to
		' Position.
		dblStartMilliSec = dblStart
		' Any record that was started but not finished is dropped when an item is opened, so an
		' unfinished range never carries over to another file.
		objRecordData = Nothing
		lblTitle.Content = objPlayList(intIndex).FileName
		ctlLoadingMessage.Visibility = Windows.Visibility.Visible
		medMain.Source = objPlayList(intIndex).Uri
		medMain.Play()
		blnPlaying = True
	End Sub

	''' <summary>
	''' Runs after OpenPlayItem's source change has loaded, which is when the stored start position
	''' and the natural duration become usable.
	''' </summary>
	Private Sub medMain_MediaOpened(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles medMain.MediaOpened
		ctlLoadingMessage.Visibility = Windows.Visibility.Collapsed
		' A fresh item passes 0 here; a reopen from the bitrate box passes the old position, so
		' playback resumes at the same point.
		medMain.Position = TimeSpan.FromMilliseconds(dblStartMilliSec)
		' Chapter marks are drawn again here because GetProgressX returns 0 for every mark until
		' the duration is known.
		DrawChapterMarks()
	End Sub

	''' <summary>
	''' Only the loading message and the play flag are reset; the play order and index stay, so a
	''' later play click calls Play on the same source.
	''' </summary>
	Private Sub medMain_MediaFailed(ByVal sender As Object, ByVal e As EventArgs) Handles medMain.MediaFailed
		ctlLoadingMessage.Visibility = Windows.Visibility.Collapsed
		blnPlaying = False
	End Sub

	'終わったら再生順の次へ、無ければ停止
	Private Sub medMain_MediaEnded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles medMain.MediaEnded
		' The next item comes from the play order, not from index + 1, so shuffle and repeat both
		' take effect at the end of each item.
		Dim intNext As Integer = GetNextPlayIndex(objPlayOrder, intPlayIndex, blnRepeat)
		If intNext < 0 Then
			medMain.Stop()
			blnPlaying = False
		Else
			OpenPlayItem(intNext, 0)
		End If
	End Sub

	''' <summary>
	''' Clicking the video surface toggles playback like the button does; the flag is flipped by
	''' itself, without reading the element's actual state.
	''' </summary>
	Private Sub btnPlayButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnPlayButton.Click, medMain.MouseLeftButtonUp
		If blnPlaying Then
			medMain.Pause()
		Else
			medMain.Play()
		End If
		' If Play is called on an element with no source, the flag still flips, so it can get out
		' of step with what the element is doing.
		blnPlaying = Not blnPlaying
	End Sub

	Private Sub btnSeekPrev_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSeekPrev.Click
		' Clamped at zero, so at 4 seconds a 10-second step back lands on 0 instead of a negative
		' time.
		medMain.Position = TimeSpan.FromSeconds(Math.Max(medMain.Position.TotalSeconds - SeekStepSec, 0))
	End Sub

	Private Sub btnSeekNext_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSeekNext.Click
		medMain.Position = TimeSpan.FromSeconds(medMain.Position.TotalSeconds + SeekStepSec)
	End Sub

	Private Sub btnVolume_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnVolume.Click
		'消音の切り替え
		medMain.IsMuted = Not medMain.IsMuted
		' A half-transparent button shows the muted state; the opacity follows IsMuted after each
		' toggle.
		btnVolume.Opacity = If(medMain.IsMuted, 0.5, 1)
	End Sub

	'ローカルファイルはビットレート別のソースを持たないので、同じ項目を同じ位置から開き直す
	Private Sub cmbChangeBitRate_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles cmbChangeBitRate.SelectionChanged
		' Replacing ItemsSource can fire this event with no selection, and this guard skips the
		' reopen in that case.
		If cmbChangeBitRate.SelectedItem Is Nothing Then Exit Sub
		OpenPlayItem(intPlayIndex, medMain.Position.TotalMilliseconds)
	End Sub

	''' <summary>
	''' The back button and the close button share this handler; both stop playback and the position
	''' timer before hiding the player.
	''' </summary>
	Private Sub btnClosePlayer_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnClosePlayer.Click, btnPageBack.Click
		medMain.Stop()
		objPlayTimer.Stop()
		blnPlaying = False
		'全画面のまま閉じると戻すボタンが隠れるため、全画面を解除する
		If Windows.Application.Current.MainWindow.WindowStyle = Windows.WindowStyle.None Then btnFullScreen_Click(sender, e)
		MediaPlayerControl.Visibility = Windows.Visibility.Collapsed
	End Sub
#End Region

#Region "再生位置の表示"
	Private Sub objPlayTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles objPlayTimer.Tick
		' Before MediaOpened the duration is zero, so the label reads 00:00:00 and the bar width
		' comes out as 0.
		Dim dblPosition As Double = medMain.Position.TotalMilliseconds
		Dim objDuration As TimeSpan = If(medMain.NaturalDuration.HasTimeSpan, medMain.NaturalDuration.TimeSpan, TimeSpan.Zero)
		lblPlayTime.Text = medMain.Position.ToString("hh\:mm\:ss") & " / " & objDuration.ToString("hh\:mm\:ss")
		brdProgressFg.Width = GetProgressX(dblPosition)
		' The progress knob is placed at the right edge of the filled bar by using that width as
		' its left margin.
		imgProgressButton.Margin = New Windows.Thickness(brdProgressFg.Width, 0, 0, 0)

		'記録中は開始位置から現在位置まで、それ以外は再生中の項目の最後のレコードを表示する
		Dim objRecord As MainClass.RecordData = If(objRecordData, objRecordList.LastOrDefault(Function(r) r.ContentsID = intPlayIndex))
		If objRecord Is Nothing Then
			brdRecordFg.Visibility = Windows.Visibility.Collapsed
			Exit Sub
		End If
		Dim dblStartX As Double = GetProgressX(objRecord.RecordStartMilliSec)
		' An in-progress record ends at the current position; for example, a start of 10000 ms and
		' a position of 25000 ms on a 100000 ms item in a 500 px bar gives X values of 50 and 125.
		Dim dblEndX As Double = GetProgressX(If(objRecord Is objRecordData, dblPosition, objRecord.RecordEndMilliSec))
		' Min and Abs keep the range drawable when the end lies before the start, which happens
		' after seeking back past the start of a record.
		brdRecordFg.Margin = New Windows.Thickness(Math.Min(dblStartX, dblEndX), 0, 0, 0)
		brdRecordFg.Width = Math.Abs(dblEndX - dblStartX)
		brdRecordFg.Visibility = Windows.Visibility.Visible
	End Sub

	'再生位置（ミリ秒）をプログレスバー上の横位置にする
	Private Function GetProgressX(ByVal dblMilliSec As Double) As Double
		' Until the element reports a duration, every position maps to X = 0, which avoids
		' dividing by an unknown length.
		If Not medMain.NaturalDuration.HasTimeSpan Then Return 0
		' The result scales linearly; for example, with a 600 px width, 30000 ms into a 120000 ms
		' item gives 150.
		Return grdProgress.ActualWidth * dblMilliSec / medMain.NaturalDuration.TimeSpan.TotalMilliseconds
	End Function
#End Region

#Region "チャプター・レコード"
	Private Sub btnChapterSet_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnChapterSet.Click
		' ChapterID counts chapters across all items, while ContentsID ties the chapter to the
		' current play list index so that only this item shows it.
		objChapterList.Add(New MainClass.ChapterData With {.ChapterID = objChapterList.Count + 1, .ContentsID = intPlayIndex, .PositionMilliSec = medMain.Position.TotalMilliseconds})
		DrawChapterMarks()
	End Sub

	'前のチャプターへ、無ければ先頭へ
	Private Sub btnChapterPrev_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnChapterPrev.Click
		Dim dblPosition As Double = GetChapterPosition(GetChapterPositions(), medMain.Position.TotalMilliseconds, False)
		' A result of -1 means there is no earlier chapter, and Math.Max turns that into 0, the
		' start of the item.
		medMain.Position = TimeSpan.FromMilliseconds(Math.Max(dblPosition, 0))
	End Sub

	'次のチャプターへ、無ければ再生順の次の項目へ
	Private Sub btnChapterNext_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnChapterNext.Click
		Dim dblPosition As Double = GetChapterPosition(GetChapterPositions(), medMain.Position.TotalMilliseconds, True)
		' A negative result means there is no later chapter in this item, so the code falls
		' through to the next item in the play order.
		If dblPosition >= 0 Then
			medMain.Position = TimeSpan.FromMilliseconds(dblPosition)
			Exit Sub
		End If
		Dim intNext As Integer = GetNextPlayIndex(objPlayOrder, intPlayIndex, blnRepeat)
		' At the end of the order with repeat off, the next index is -1 and the click does
		' nothing.
		If intNext >= 0 Then OpenPlayItem(intNext, 0)
	End Sub

	'1回目でレコード開始、2回目で終了
	Private Sub btnRec_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnRec.Click
		If objRecordData Is Nothing Then
			' RecordID counts only finished records, because an unfinished one is not added to
			' objRecordList until the second press.
			objRecordData = New MainClass.RecordData With {.RecordID = objRecordList.Count + 1, .ContentsID = intPlayIndex, .RecordStartMilliSec = medMain.Position.TotalMilliseconds}
		Else
			' The end is taken as-is and may be earlier than the start; the timer drawing handles
			' either order.
			objRecordData.RecordEndMilliSec = medMain.Position.TotalMilliseconds
			objRecordList.Add(objRecordData)
			objRecordData = Nothing
		End If
	End Sub

	'再生中の項目のチャプター位置（昇順）
	Private Function GetChapterPositions() As List(Of Double)
		' Ascending order is required by GetChapterPosition, which returns the first later
		' position it finds and keeps the last earlier one.
		Return objChapterList.Where(Function(c) c.ContentsID = intPlayIndex).Select(Function(c) c.PositionMilliSec).OrderBy(Function(d) d).ToList()
	End Function

	Private Sub DrawChapterMarks()
		' Marks are rebuilt from scratch each time, so removed or moved positions never leave
		' stale rectangles.
		grdChapterArea.Children.Clear()
		For Each dblPosition As Double In GetChapterPositions()
			' Each mark is a 2 px white bar, left-aligned and offset by its progress X, so it
			' lines up with the progress bar fill.
			grdChapterArea.Children.Add(New Windows.Shapes.Rectangle With {.Width = 2, .Fill = Windows.Media.Brushes.White, .HorizontalAlignment = Windows.HorizontalAlignment.Left, .Margin = New Windows.Thickness(GetProgressX(dblPosition), 0, 0, 0)})
		Next
	End Sub

	''' <summary>
	''' X offsets depend on the control width, so marks are recomputed whenever the chapter area is
	''' resized.
	''' </summary>
	Private Sub grdChapterArea_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs) Handles grdChapterArea.SizeChanged
		DrawChapterMarks()
	End Sub
#End Region

#Region "リピート・シャッフル"
	Private Sub btnRepeat_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnRepeat.Click
		blnRepeat = Not blnRepeat
		' Repeat is read only when the end of the play order is reached, in MediaEnded and in
		' chapter-next.
		btnRepeat.Opacity = If(blnRepeat, 1, 0.5)
	End Sub

	Private Sub btnShuffle_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnShuffle.Click
		blnShuffle = Not blnShuffle
		btnShuffle.Opacity = If(blnShuffle, 1, 0.5)
		' The order is rebuilt around the current item, so playback continues from it; turning
		' shuffle off gives 0..n-1, and the next item becomes the current index + 1.
		objPlayOrder = CreatePlayOrder(objPlayList.Count, intPlayIndex, blnShuffle, objRandom)
	End Sub

	''' <summary>
	''' 再生順を作る。シャッフルでは intCurrent を先頭にして残りを並べ替える
	''' </summary>
	Private Shared Function CreatePlayOrder(ByVal intCount As Integer, ByVal intCurrent As Integer, ByVal blnShuffle As Boolean, ByVal objRandom As Random) As List(Of Integer)
		' The order starts as the indexes 0..intCount-1 in sequence.
		Dim objOrder As List(Of Integer) = Enumerable.Range(0, intCount).ToList()
		If blnShuffle Then
			objOrder.Remove(intCurrent)
			' Each element gets one random sort key; for example, count 4 with current 2 removes
			' 2, shuffles [0,1,3] to something like [3,0,1], then inserts 2 to give [2,3,0,1].
			objOrder = objOrder.OrderBy(Function(i) objRandom.Next()).ToList()
			objOrder.Insert(0, intCurrent)
		End If
		Return objOrder
	End Function

	''' <summary>
	''' 再生順で次の番号。最後ならリピート時は先頭、それ以外は -1
	''' </summary>
	Private Shared Function GetNextPlayIndex(ByVal objOrder As List(Of Integer), ByVal intCurrent As Integer, ByVal blnRepeat As Boolean) As Integer
		' If intCurrent is not in the order, IndexOf gives -1, so intPos is 0 and the first entry
		' is returned.
		Dim intPos As Integer = objOrder.IndexOf(intCurrent) + 1
		If intPos < objOrder.Count Then Return objOrder(intPos)
		' With order [2,3,0,1] and current 1, intPos equals Count (4), so repeat returns 2 and
		' otherwise -1 is returned.
		If blnRepeat Then Return objOrder(0)
		Return -1
	End Function

	''' <summary>
	''' 昇順のチャプター位置から、次は現在位置より後の最初、前は現在位置より1秒以上前の最後を返す。無ければ -1
	''' </summary>
	Private Shared Function GetChapterPosition(ByVal objPositions As List(Of Double), ByVal dblCurrent As Double, ByVal blnNext As Boolean) As Double
		Dim dblResult As Double = -1
		For Each dblPosition As Double In objPositions
			' For positions [5000, 20000, 40000] and a current position of 21500, next returns
			' 40000.
			If blnNext AndAlso dblPosition > dblCurrent Then Return dblPosition
			' The 1000 ms margin lets repeated presses step back past a chapter just jumped to; at
			' 20500 ms the threshold is 19500, so 5000 is returned instead of 20000.
			If Not blnNext AndAlso dblPosition < dblCurrent - 1000 Then dblResult = dblPosition
		Next
		Return dblResult
	End Function
#End Region

#Region "表示切り替え"
	Private Sub btnFullScreen_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnFullScreen.Click
		Dim objWindow As Windows.Window = Windows.Application.Current.MainWindow
		If objWindow.WindowStyle = Windows.WindowStyle.None Then
			' Leaving full screen restores a bordered window in the Normal state, not any earlier
			' maximized state.
			objWindow.WindowStyle = Windows.WindowStyle.SingleBorderWindow
			objWindow.WindowState = Windows.WindowState.Normal
		Else
			'最大化済みでもタスクバーまで覆うように一度戻してから最大化する
			objWindow.WindowState = Windows.WindowState.Normal
			objWindow.WindowStyle = Windows.WindowStyle.None
			objWindow.WindowState = Windows.WindowState.Maximized
		End If
	End Sub

	'マウスが乗ったときだけコントロールバーとタイトルバーを表示する
	Private Sub grdControler_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles grdControler.MouseEnter, grdTitle.MouseEnter
		' The title bar and the control bar share these handlers; sender is whichever grid the
		' mouse entered or left.
		CType(sender, Grid).Opacity = 1
	End Sub

	Private Sub grdControler_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles grdControler.MouseLeave, grdTitle.MouseLeave
		' Opacity 0 hides the grid but still lets it take hit tests, so MouseEnter can fire again
		' to show it.
		CType(sender, Grid).Opacity = 0
	End Sub

	Private Sub Button_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles btnChapterNext.MouseEnter, btnChapterPrev.MouseEnter, btnChapterSet.MouseEnter, btnFullScreen.MouseEnter, btnPlayButton.MouseEnter, btnRec.MouseEnter, btnRepeat.MouseEnter, btnShuffle.MouseEnter, btnSeekNext.MouseEnter, btnSeekPrev.MouseEnter, btnVolume.MouseEnter
		' The hover image is the normal image name with this suffix added before the .png
		' extension.
		SetButtonImage(CType(sender, Button), "（白マスク）")
	End Sub

	Private Sub Button_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles btnChapterNext.MouseLeave, btnChapterPrev.MouseLeave, btnChapterSet.MouseLeave, btnFullScreen.MouseLeave, btnPlayButton.MouseLeave, btnRec.MouseLeave, btnRepeat.MouseLeave, btnShuffle.MouseLeave, btnSeekNext.MouseLeave, btnSeekPrev.MouseLeave, btnVolume.MouseLeave
		SetButtonImage(CType(sender, Button), "")
	End Sub

	Private Sub SetButtonImage(ByVal objButton As Button, ByVal strSuffix As String)
		' The path comes from objButtonImageName by the button's Name, so a button whose name is
		' not a key throws KeyNotFoundException.
		SetBackgroundImage(objButton, "/LorvaRio;component/NavigationImage/" & objButtonImageName(objButton.Name) & strSuffix & ".png")
	End Sub
#End Region
End Class
