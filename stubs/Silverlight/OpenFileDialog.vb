' Stand-in for Silverlight's System.Windows.Controls.OpenFileDialog, over WPF's
' Microsoft.Win32.OpenFileDialog: the chosen files come back as FileInfo.
Namespace Global.System.Windows.Controls

    ''' <summary>
    ''' Forwards its settings and ShowDialog to a WPF dialog it owns; each read of Files builds a
    ''' new FileInfo list from FileNames.
    ''' </summary>
    Public Class OpenFileDialog
        Private ReadOnly objDialog As New Global.Microsoft.Win32.OpenFileDialog()

        Public Property Filter As String
            Get
                Return objDialog.Filter
            End Get
            Set(value As String)
                objDialog.Filter = value
            End Set
        End Property

        Public Property FilterIndex As Integer
            Get
                Return objDialog.FilterIndex
            End Get
            Set(value As Integer)
                objDialog.FilterIndex = value
            End Set
        End Property

        Public Property Multiselect As Boolean
            Get
                Return objDialog.Multiselect
            End Get
            Set(value As Boolean)
                objDialog.Multiselect = value
            End Set
        End Property

        Public Function ShowDialog() As Nullable(Of Boolean)
            Return objDialog.ShowDialog()
        End Function

        Public ReadOnly Property Files As IEnumerable(Of IO.FileInfo)
            Get
                Return objDialog.FileNames.Select(Function(strFile) New IO.FileInfo(strFile)).ToList()
            End Get
        End Property

    End Class

End Namespace
