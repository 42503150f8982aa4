' Shows an alert message as an overlay by making this control visible, then hides it and runs an
' optional callback when the left mouse button is released on the OK image. The OK image swaps
' bitmaps for the hover, pressed and normal states.
Option Strict On
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Imaging
Imports System

Partial Public Class AlertDialogBox
    Inherits UserControl
    ''' <summary>
    ''' Set by each Show call; calling Show without a callback resets it to Nothing.
    ''' </summary>
    Private CallBackAction As Action = Nothing
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Show(ByVal strDialogMessage As String, Optional ByVal objCallBackAction As Action = Nothing)
        Me.txbMessage.Text = strDialogMessage
        Me.CallBackAction = objCallBackAction
        Me.Visibility = Windows.Visibility.Visible
    End Sub

    Public Sub Hide()
        Me.Visibility = Windows.Visibility.Collapsed
    End Sub

    Private Sub imgOK_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles imgOK.MouseEnter
        Me.imgOK.Source = New BitmapImage(New Uri("../Images/dialogbutton2.png", UriKind.Relative))
    End Sub

    Private Sub imgOK_MouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs) Handles imgOK.MouseLeave
        Me.imgOK.Source = New BitmapImage(New Uri("../Images/dialogbutton1.png", UriKind.Relative))
    End Sub

    Private Sub imgOK_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles imgOK.MouseLeftButtonDown
        Me.imgOK.Source = New BitmapImage(New Uri("../Images/dialogbutton3.png", UriKind.Relative))
    End Sub

    Private Sub imgOK_MouseLeftButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles imgOK.MouseLeftButtonUp
        Me.imgOK.Source = New BitmapImage(New Uri("../Images/dialogbutton1.png", UriKind.Relative))
        ' The control is collapsed before the callback runs, so a callback that calls Show again
        ' leaves the dialog visible.
        Me.Visibility = Windows.Visibility.Collapsed
        If (Not Me.CallBackAction Is Nothing) Then
            Me.CallBackAction.Invoke()
        End If
    End Sub


End Class
