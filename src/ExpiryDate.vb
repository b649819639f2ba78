''' <summary>
''' Looks up a license key's expiryDate through ExecuteReader and returns it as text, or an empty
''' string when no row matches.
''' </summary>
Module ExpiryDate
    Public Function GetExpiryDate(LK As String) As String
        Dim expiryDate As String = String.Empty

        ExecuteReader("SELECT expiryDate FROM WV_license WHERE license_key = @LK", New Dictionary(Of String, Object) From {
        {"@LK", LK}
    },
    Sub(reader)
        If reader.Read() Then
            expiryDate = reader("expiryDate").ToString()
        End If
    End Sub)

        Return expiryDate
    End Function

End Module
