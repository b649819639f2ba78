Module ReadLicenseKey
    Public Function ReadLK(ByVal FileName As String) As String
        Try
            ' Using statements will dispose of the StreamReader and close
            ' the file automatically, even if an exception occurs inside.
            Using sr As New System.IO.StreamReader(FileName)
                Dim LicenseKey As String = sr.ReadLine
                Return LicenseKey
            End Using
        Catch ex As Exception
            Debug.WriteLine(FileName & " not found. " & ex.Message)
        End Try
        Return Nothing
    End Function
End Module
