' Shows the WPF Layout_Tools pane in this Windows Forms control through an ElementHost docked to
' fill it.
Imports System.Windows.Forms.Integration
Public Class Layout_Host
    Public Sub New()
        Dim elementHost As New ElementHost()
        elementHost.Dock = DockStyle.Fill
        Dim wpfUserControl As New SelroTro.Layout_Tools()
        elementHost.Child = wpfUserControl
        Me.Controls.Add(elementHost)

    End Sub
End Class
