' A user control made of a back button and a title label, which pages use through a bindable Title
' property and a Click event. Title is a dependency property, and its change callback copies each
' new value into lblTitle. The mouse-enter, mouse-leave and click handlers each pass a resource
' path from the same NavigationImage folder to SetBackgroundImage. The click handler then
' re-raises the button's click as this control's Click, with the original sender and arguments.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Effects

Public Class PageBackNavigator
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' The default is Nothing, so OnTitleChanged first runs when Title is set to a non-Nothing
    ''' value. Until then the label keeps whatever content the markup gives it.
    ''' </summary>
    Public Shared ReadOnly TitleProperty As DependencyProperty = _
                           DependencyProperty.Register("Title", _
                                                         GetType(String), _
                                                         GetType(PageBackNavigator), _
                                                         New PropertyMetadata(Nothing, _
                                                                              AddressOf OnTitleChanged))

    Public Event Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
    Private _pagebackimage As ImageBrush

    Public Sub New()
        ' クラスが初期化されるとき呼び出されます。
        InitializeComponent()

    End Sub

    <System.ComponentModel.Bindable(True)> _
    Public Property Title() As String
        Get
            Return CStr(Me.GetValue(TitleProperty))
        End Get
        Set(ByVal value As String)
            SetValue(TitleProperty, value)
        End Set
    End Property

    Private Shared Sub OnTitleChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim uc As PageBackNavigator = DirectCast(d, PageBackNavigator)
        Dim value As String = CStr(e.NewValue)
        ' A Nothing value is shown as an empty string.
        uc.lblTitle.Content = If(value Is Nothing, "", value)
    End Sub


    Public Property PageBackImage() As ImageBrush
        Get
            Return _pagebackimage
        End Get
        Set(ByVal value As ImageBrush)
            _pagebackimage = value
            btnPageBack.Background = _pagebackimage
        End Set
    End Property

    ''' <summary>
    ''' Passes SetBackgroundImage the same path that the mouse-leave handler uses, then raises
    ''' Click. Listeners receive the inner button as sender, not this control.
    ''' </summary>
    Private Sub btnPageBack_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnPageBack.Click
        SetBackgroundImage(btnPageBack, "/LorvaRio;component/NavigationImage/" & "共通_戻る.png")

        RaiseEvent Click(sender, e)
    End Sub

    Private Sub btnPageBack_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles btnPageBack.MouseEnter

        SetBackgroundImage(btnPageBack, "/LorvaRio;component/NavigationImage/" & "共通_戻る（白マスク）.png")
    End Sub

    Private Sub btnPageBack_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles btnPageBack.MouseLeave
        SetBackgroundImage(btnPageBack, "/LorvaRio;component/NavigationImage/" & "共通_戻る.png")
    End Sub

End Class
