Imports System.Windows.Controls

''' <summary>
''' プレーヤーがメディアを開いている間に表示する「読み込み中」の表示（Visibility で出し入れする）。
''' </summary>
Partial Public Class LoadingLabel
    Inherits UserControl

    ''' <summary>
    ''' Only the XAML is loaded; the control has no logic.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
