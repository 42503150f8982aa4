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
End Class
