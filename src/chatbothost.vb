Imports System.Windows.Forms.Integration
Public Class chatbothost
    Inherits UserControl

    Public Sub New()
        ' ElementHost lets this Windows Forms control show the WPF chat.
        Dim elementHost As New ElementHost()
        elementHost.Dock = DockStyle.Fill
        elementHost.Child = New ChatbotUI()
        Me.Controls.Add(elementHost)
    End Sub
End Class
