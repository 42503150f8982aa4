Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' 画面全体を覆い、処理中のメッセージを表示する。
''' </summary>
Partial Public Class LoadingBox
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Show(ByVal strMessage As String)
        ' The text is set before the box becomes visible, so the previous message never flashes.
        Me.txbLoadingMessage.Text = strMessage
        Me.Visibility = Visibility.Visible
    End Sub

    Public Sub Hide()
        ' Collapsed also releases the overlay's layout space.
        Me.Visibility = Visibility.Collapsed
    End Sub

End Class
