''' <summary>
''' Reads two version strings from the MySQL database the global connection string points to: the
''' configured one from the WV_Config row for the global email address, and the published one from
''' the WV_CustomClient row for the global client name. Each call opens and disposes its own
''' connection. Each returns an empty string when no row matches.
''' </summary>
Public Class CustomClient_AddChecker
    Public Shared Function GetCustomClientVersionFromConfig() As String
        Dim query As String = "SELECT CustomClientVersion FROM WV_Config WHERE emailAddress = @Email"

        Using connection As New MySql.Data.MySqlClient.MySqlConnection(GlobalData.connectionString)
            Using command As New MySql.Data.MySqlClient.MySqlCommand(query, connection)
                command.Parameters.AddWithValue("@Email", GlobalData.emailAddress)

                connection.Open()

                ' ExecuteScalar yields the first column of the first row, and Nothing when no row
                ' matches; a database NULL comes back as DBNull, whose ToString is also empty.
                Dim result = command.ExecuteScalar()
                Return If(result IsNot Nothing, result.ToString(), String.Empty)
            End Using
        End Using
    End Function
    Public Shared Function GetVersionFromCustomClient() As String
        ' The column name is backtick-quoted because it contains a space.
        Dim query As String = "SELECT Version FROM WV_CustomClient WHERE `Client Name` = @ClientName"

        Using connection As New MySql.Data.MySqlClient.MySqlConnection(GlobalData.connectionString)
            Using command As New MySql.Data.MySqlClient.MySqlCommand(query, connection)
                command.Parameters.AddWithValue("@ClientName", GlobalData.clientName)

                connection.Open()

                Dim result = command.ExecuteScalar()
                Return If(result IsNot Nothing, result.ToString(), String.Empty)
            End Using
        End Using
    End Function


End Class
