Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

''' <summary>
''' PopupContextMenuItem を縦に並べて表示するポップアップメニュー（サブメニューにも使う）。
''' </summary>
Public Class PopupContextMenu
    Inherits Popup

    Public Sub New()
        '項目は Child の StackPanel に追加する
        Me.Child = New StackPanel
        Me.StaysOpen = False
    End Sub

End Class

''' <summary>
''' メニュー項目の種類（文字のみ・リンク）
''' </summary>
Public Enum ContextMenuTypeList
    Text
    Hyperlink
End Enum
