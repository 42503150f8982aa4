' Stand-in for Silverlight's System.Windows.Controls.HyperlinkButton, which WPF lacks:
' a Button whose click opens NavigateUri in the default browser.
Namespace Global.System.Windows.Controls

    Public Class HyperlinkButton
        Inherits Button

        Public Property NavigateUri As Uri

        Protected Overrides Sub OnClick()
            MyBase.OnClick()
            ' リンク先が無い場合は Click だけを起こす
            If NavigateUri IsNot Nothing Then Global.System.Diagnostics.Process.Start(NavigateUri.AbsoluteUri)
        End Sub

    End Class

End Namespace
