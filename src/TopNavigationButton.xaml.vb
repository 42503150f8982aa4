' A navigation tile with a title, a background brush and an optional notice, shown either as a
' plain button or as a hyperlink button. The constructor sets the defaults: placeholder title
' text, no background, the plain button visible, the hyperlink hidden and the notice area
' collapsed. Assigning NavigateUri chooses which of the two buttons is visible. ButtonImage is
' applied to both buttons, so switching between them keeps the same look. Only the plain button's
' click is re-raised as Click; the hyperlink button navigates through its NavigateUri and raises
' nothing here.
Imports System.Windows
Imports System.Windows.Media

Partial Public Class TopNavigationButton
Inherits System.Windows.Controls.UserControl

#Region "Public Event"
Public Event Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
#End Region

#Region "Public Constructor"

Public Sub New()
    'クラスが初期化されるとき呼び出されます。
    InitializeComponent()

    'デフォルトは、Buttonを表示する
    txtNavigateTitle.Text = "タイトル"
    btnNavigateButton.Background = Nothing
    btnHyperlinkButton.Background = Nothing
    btnNavigateButton.Visibility = Windows.Visibility.Visible
    btnHyperlinkButton.Visibility = Windows.Visibility.Collapsed

    txtNoticeText.Text = ""
    grdNoticeArea.Visibility = Windows.Visibility.Collapsed
End Sub
#End Region


#Region "Dependency Properties"
''' <summary>
''' ButtonTitle プロパティー
''' </summary>

Public Shared ReadOnly ButtonTitleProperty As DependencyProperty = _
                       DependencyProperty.Register("ButtonTitle", _
                                                    GetType(String), _
                                                    GetType(TopNavigationButton), _
                                                    New PropertyMetadata(Nothing, _
                                                                         AddressOf OnButtonTitleChanged))

#End Region


#Region "Public Instance Property"


<System.ComponentModel.Bindable(True)> _
Public Property ButtonTitle() As String
    Get
        Return CStr(Me.GetValue(ButtonTitleProperty))
    End Get
    Set(ByVal value As String)
        SetValue(ButtonTitleProperty, value)
    End Set
End Property

Private Shared Sub OnButtonTitleChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
    Dim uc As TopNavigationButton = DirectCast(d, TopNavigationButton)
    Dim value As String = CStr(e.NewValue)
    uc.txtNavigateTitle.Text = If(value Is Nothing, "", value)
End Sub


''' <summary>
''' The getter reads only the plain button's background. Because the setter writes to both buttons,
''' the two stay equal unless one is changed elsewhere.
''' </summary>
Public Property ButtonImage() As Brush
    Get
        ButtonImage = btnNavigateButton.Background
    End Get
    Set(ByVal value As Brush)
        btnNavigateButton.Background = value
        btnHyperlinkButton.Background = value
    End Set
End Property

Public Property NavigateUri() As System.Uri
    Get
        NavigateUri = btnHyperlinkButton.NavigateUri
    End Get
    Set(ByVal value As System.Uri)
        btnHyperlinkButton.NavigateUri = value

        ' Nothing keeps the plain button visible. Any URI switches to the hyperlink button, and
        ' assigning Nothing again switches back.
        btnNavigateButton.Visibility = If(value Is Nothing, _
                                          Windows.Visibility.Visible, _
                                          Windows.Visibility.Collapsed)
        btnHyperlinkButton.Visibility = If(value Is Nothing, _
                                           Windows.Visibility.Collapsed, _
                                           Windows.Visibility.Visible)
        

    End Set
End Property

Public Property NoticeText() As String
    Get
        NoticeText = txtNoticeText.Text
    End Get
    Set(ByVal value As String)
        txtNoticeText.Text = If(value Is Nothing, "", value)

        ' Visibility follows the stored text rather than the raw argument. Nothing and "" both
        ' collapse the area, while "x" shows it.
        grdNoticeArea.Visibility = If(txtNoticeText.Text <> "", _
                                      Windows.Visibility.Visible, _
                                      Windows.Visibility.Collapsed)
    End Set
End Property
#End Region

#Region "Public Instance Method"

#End Region

#Region "Event Handler"

 Private Sub btnNavigateButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNavigateButton.Click
     RaiseEvent Click(sender, e)
 End Sub

#End Region

#Region "Private Instance Method"

#End Region

End Class
