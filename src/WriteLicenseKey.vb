Module WriteLicenseKey
    Public Sub WriteLK(ByVal FileName As String, ByVal LicenseKeyCode As String)
        Try
            ' Using statements will dispose of the StreamWriter and close
            ' the file automatically, even if an exception occurs inside.
            Using sw As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FileName, False)
                sw.WriteLine(LicenseKeyCode)
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Module
