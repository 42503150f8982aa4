Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' ページ左側のメニュー。選択が変わると SelectionChanged、選択中の項目をもう一度押すと Reselected を通知する。
''' </summary>
Partial Public Class LeftMenu
    Inherits UserControl

    Public Event SelectionChanged(ByVal key As String)
    Public Event Reselected(ByVal key As String)

    Private objLeftMenuItems As New MainClass.LeftMenuItems

    Public Sub New()
        InitializeComponent()

        ' The list shows the same collection that AddItem appends to and that the selection
        ' handler walks.
        Me.lsvLeftMenu.ItemsSource = objLeftMenuItems
    End Sub

#Region "Public Method"
    ''' <summary>
    ''' 項目を追加する。選択済みとして作られた項目は選択し、SelectionChanged を通知する。
    ''' </summary>
    Public Sub AddItem(ByVal key As String, ByVal objItem As MainClass.LeftMenuItem)
        objItem.Key = key
        objLeftMenuItems.Add(objItem)

        If objItem.Selected Then
            ' Setting SelectedItem fires lsvLeftMenu_SelectionChanged. That handler clears
            ' Selected on the other items and raises SelectionChanged with this key.
            Me.lsvLeftMenu.SelectedItem = objItem
        End If
    End Sub
#End Region

#Region "Event Handler"
    Private Sub lsvLeftMenu_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles lsvLeftMenu.SelectionChanged
        Dim objSelectedItem As MainClass.LeftMenuItem = TryCast(Me.lsvLeftMenu.SelectedItem, MainClass.LeftMenuItem)
        ' A cleared selection yields Nothing here. It raises nothing and leaves the Selected flags
        ' as they were.
        If objSelectedItem Is Nothing Then
            Return
        End If

        '選択中の項目だけを太字にする
        For Each objItem As MainClass.LeftMenuItem In objLeftMenuItems
            ' Comparison is by reference, so exactly the selected instance ends up with Selected
            ' True.
            objItem.Selected = (objItem Is objSelectedItem)
        Next

        RaiseEvent SelectionChanged(objSelectedItem.Key)
    End Sub

    ''' <summary>
    ''' 押された項目が既に選択中なら、選択は変わらないので Reselected を通知する。
    ''' </summary>
    Private Sub lsvLeftMenu_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles lsvLeftMenu.PreviewMouseLeftButtonDown
        ' ContainerFromElement climbs from the clicked element to its ListBoxItem. A click on
        ' empty list area gives Nothing.
        Dim objContainer As ListBoxItem = TryCast(ItemsControl.ContainerFromElement(Me.lsvLeftMenu, TryCast(e.OriginalSource, DependencyObject)), ListBoxItem)
        ' The Preview event runs before the ListBox changes selection. IsSelected therefore
        ' reflects the state before this click, and a first click is left to SelectionChanged.
        If objContainer Is Nothing OrElse Not objContainer.IsSelected Then
            Return
        End If

        ' Each container's DataContext is the LeftMenuItem it displays.
        RaiseEvent Reselected(CType(objContainer.DataContext, MainClass.LeftMenuItem).Key)
    End Sub
#End Region

End Class
