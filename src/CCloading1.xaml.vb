Imports System.Windows

Public Class CCloading1
    ' The text shown above the progress bar, also when changed while the window is open
    Public Property LoadingMessage As String
        Get
            Return MessageText.Text
        End Get
        Set(value As String)
            MessageText.Text = value
        End Set
    End Property
End Class
