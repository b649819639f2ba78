Partial Public Class Layout_Tools
End Class
