' A title bar control that shows a bindable Title label beside reload and edit buttons, and
' forwards their clicks as ReloadClick and EditClick. The visibility and enabled properties read
' and write the buttons directly and keep no state of their own. IsEditMode is the only value
' backed by a field; setting it swaps the edit button's caption between two text resources.
' Clicking the edit button never changes IsEditMode, so a host must handle EditClick and assign
' the property itself.
Imports System.Windows

Partial Public Class PageTitleNavigator
Inherits System.Windows.Controls.UserControl


#Region "Public Event"
Public Event ReloadClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
Public Event EditClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
#End Region


#Region "Public Constructor"

Public Sub New()
    'クラスが初期化されるとき呼び出されます。
    InitializeComponent()

End Sub
#End Region

#Region "Dependency Properties"
''' <summary>
''' lblTitle プロパティー
''' </summary>

Public Shared ReadOnly TitleProperty As DependencyProperty = _
                       DependencyProperty.Register("Title", _
                                                    GetType(String), _
                                                    GetType(PageTitleNavigator), _
                                                    New PropertyMetadata(Nothing, _
                                                                         AddressOf OnTitleChanged))

#End Region

#Region "Public Instance Property"

<System.ComponentModel.Bindable(True)> _
Public Property Title() As String
    Get
        Return CStr(Me.GetValue(TitleProperty))
    End Get
    Set(ByVal value As String)
        SetValue(TitleProperty, value)
    End Set
End Property

''' <summary>
''' Called only when the stored value actually changes. A Nothing value is shown as an empty label.
''' </summary>
Private Shared Sub OnTitleChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
    Dim uc As PageTitleNavigator = DirectCast(d, PageTitleNavigator)
    Dim value As String = CStr(e.NewValue)
    uc.lblTitle.Content = If(value Is Nothing, "", value)
End Sub


''' <summary>
''' Passes straight through to btnReload with no cached value, so the getter returns whatever the
''' button currently holds, including changes made to it elsewhere.
''' </summary>
Public Property ReloadVisibility() As Visibility
    Get
        Return Me.btnReload.Visibility
    End Get
    Set(ByVal value As Visibility)
        Me.btnReload.Visibility = value
    End Set
End Property

Public Property EditVisibility() As Visibility
    Get
        Return Me.btnEditMode.Visibility
    End Get
    Set(ByVal value As Visibility)
        Me.btnEditMode.Visibility = value
    End Set
End Property

Public Property ReloadIsEnabled() As Boolean
    Get
        Return Me.btnReload.IsEnabled
    End Get
    Set(ByVal value As Boolean)
        Me.btnReload.IsEnabled = value
    End Set
End Property
Public Property EditIsEnabled() As Boolean
    Get
        Return Me.btnEditMode.IsEnabled
    End Get
    Set(ByVal value As Boolean)
        Me.btnEditMode.IsEnabled = value
    End Set
End Property

''' <summary>
''' Starts as False, but the caption is only written by the setter. Until IsEditMode is first
''' assigned, the edit button shows the content given in markup.
''' </summary>
Dim _iseditmode As Boolean
Public Property IsEditMode() As Boolean
    Get
        IsEditMode = Me._iseditmode
    End Get
    Set(ByVal value As Boolean)
        Me._iseditmode = value
        ' Reads the field just assigned, through the getter. True shows the General_Done resource
        ' text and False shows the General_Rearrange text.
        Me.btnEditMode.Content = If(IsEditMode, GetTextResource("General_Done"), GetTextResource("General_Rearrange"))
    End Set
End Property
#End Region

#Region "Public Instance Method"

#End Region

#Region "Event Handler"

Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnReload.Click
    RaiseEvent ReloadClick(sender, e)
End Sub

Private Sub btnEditMode_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEditMode.Click
    RaiseEvent EditClick(sender, e)
End Sub
#End Region

#Region "Private Instance Method"

#End Region

End Class
