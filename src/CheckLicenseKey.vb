Imports System.Data.SqlClient
Imports System.IO
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Validates a license key either from a JSON cache under defaultFolder or against the WV_license
''' MySQL table. As a side effect it fills the shared groupClient, emailAddress and alreadyUsed
''' fields. The Execute helpers below each open their own connection from connectionString.
''' </summary>
Module CheckLicenseKey
    ''' <summary>
    ''' Returns True in two cases. The first is a cached valid license with the same key. The second
    ''' is a database row that exists, is not yet used, and is touched by the UPDATE that marks it
    ''' used. Every other outcome returns False. Activation sets alreadyUsed = 1, so another client
    ''' presenting the same key is refused, while this one keeps passing through the cache file.
    ''' </summary>
    Public Function CheckLK(ByVal LK As String) As Boolean
        ' Null or empty keys are rejected before any file or database access.
        If String.IsNullOrEmpty(LK) Then
            Debug.Print("Empty License Key Found")
            Return False
        End If

        Debug.Print("Checking License Key")

        ' This path is read here as a cache and rewritten by UpdateLicenseJson after a successful
        ' database activation.
        Dim licenseFilePath As String = Path.Combine(defaultFolder, "license_info")

        If File.Exists(licenseFilePath) Then
            Dim jsonData As String = File.ReadAllText(licenseFilePath)
            ' Newtonsoft turns nested JSON objects into JObject values inside a Dictionary(Of
            ' String, Object), which is why custom_config is cast to JObject below.
            Dim licenseData As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(jsonData)

            ' is_valid is compared as text because UpdateLicenseJson writes it as the string
            ' "True" or "False". A cache holding a different key falls through to the database
            ' check.
            If licenseData.ContainsKey("license_key") AndAlso licenseData("license_key").ToString() = LK _
       AndAlso licenseData("is_valid").ToString() = "True" Then
                Debug.Print("Using locally cached license.")
                groupClient = licenseData("groupIdentity").ToString()
                emailAddress = licenseData("emailAddress").ToString()
                ' A cached hit resets alreadyUsed to False, so callers see the same state as after
                ' a fresh activation.
                alreadyUsed = False

                ' Apply the cached custom config for CustomClient
                If groupClient = "CustomClient" AndAlso licenseData.ContainsKey("custom_config") Then
                    ' Converts the cached JObject back to string pairs, the same shape the
                    ' database path passes to LoadCustomConfigFromDictionary.
                    Dim customConfigFromCache = CType(licenseData("custom_config"), JObject).ToObject(Of Dictionary(Of String, String))()
                    Globals.Ribbons.WellelinRibbon.LoadCustomConfigFromDictionary(customConfigFromCache)
                End If

                Return True
            End If
        End If

        ' Step 1: Check license validity in the database
        Dim isValid As Boolean = False
        ' Both flags are captured by the reader callback and set inside it. If no row matches,
        ' neither is touched and the function returns False.
        Dim licenseCheckFailed As Boolean = False

        Dim queryCheck As String = "SELECT * FROM WV_license WHERE license_key = @LicenseKey LIMIT 1"
        Dim paramsCheck As New Dictionary(Of String, Object) From {
        {"@LicenseKey", LK}
    }

        ' The callback runs only when the query returns rows, because ExecuteReader skips it on an
        ' empty result.
        ExecuteReader(queryCheck, paramsCheck, Sub(reader)
                                                   If reader.Read() Then
                                                       groupClient = reader("groupIdentity").ToString()
                                                       ' Convert.ToBoolean treats any nonzero numeric value
                                                       ' as True, so any such value counts as used.
                                                       alreadyUsed = Convert.ToBoolean(reader("alreadyUsed"))
                                                       emailAddress = reader("emailAddress").ToString()

                                                       If alreadyUsed Then
                                                           MessageBox.Show("License key already used.", "No Access", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                           licenseCheckFailed = True
                                                           ' Exit Sub leaves only the callback;
                                                           ' licenseCheckFailed carries the refusal out to the
                                                           ' return below.
                                                           Exit Sub
                                                       End If

                                                       ' Get version based on client type
                                                       Dim VersionNow As String

                                                       ' Standard keys record the add-in's own VersionNow.
                                                       ' CustomClient keys record the version stored for
                                                       ' their email in WV_Config, which is Nothing when no
                                                       ' config row exists.
                                                       If groupClient <> "CustomClient" Then
                                                           VersionNow = GlobalData.VersionNow
                                                       Else
                                                           ' ExecuteScalar opens a second connection while the
                                                           ' outer reader is still open on its own.
                                                           VersionNow = ExecuteScalar(Of String)("SELECT CustomClientVersion FROM WV_Config WHERE emailAddress = @Email", New Dictionary(Of String, Object) From {{"@Email", emailAddress}})
                                                       End If

                                                       ' Marking the key used here is what makes later
                                                       ' database checks of the same key stop at the
                                                       ' "already used" message.
                                                       Dim query As String = "UPDATE WV_license SET alreadyUsed = 1, currentVersion = @VersionNow WHERE license_key = @LicenseKey"
                                                       Dim param As New Dictionary(Of String, Object) From {
                                                       {"@LicenseKey", LK},
                                                       {"@VersionNow", VersionNow}
                                                   }

                                                       ' affectedRows is 0 if no row matched the key at
                                                       ' UPDATE time, and the key is then treated as
                                                       ' invalid.
                                                       Dim affectedRows As Integer = ExecuteNonQuery(query, param)

                                                       If affectedRows > 0 Then
                                                           ' For CustomClient, retrieve custom_config from WV_Config table
                                                           Dim customConfig As Dictionary(Of String, String) = Nothing

                                                           ' Retrieve and apply custom config for CustomClient
                                                           If groupClient = "CustomClient" Then
                                                               ' customConfig stays Nothing when the email has no
                                                               ' WV_Config row, and the cache is then written
                                                               ' without custom_config.
                                                               ExecuteReader("SELECT * FROM WV_Config WHERE emailAddress = @Email",
                                                                New Dictionary(Of String, Object) From {{"@Email", emailAddress}},
                                                                Sub(configReader)
                                                                    If configReader.Read() Then
                                                                        customConfig = New Dictionary(Of String, String)

                                                                        ' Each listed column is copied with ToString, and
                                                                        ' DBNull.ToString yields an empty string. The three
                                                                        ' columns below are checked for DBNull explicitly.
                                                                        Dim config() As String = {
                                                                            "custom_Info", "custom_Asset", "custom_Tabletools",
                                                                        "custom_ShapeLayoutTools", "custom_TextDataTools",
                                                                        "custom_SlideTools", "custom_AITools", "custom_OtherTools",
                                                                        "custom_Activation"
                                                                        }

                                                                        For Each key In config
                                                                            customConfig(key) = configReader(key).ToString()
                                                                        Next key

                                                                        ' Add other keys like Tab_Name, CustomClientVersion, etc., if they exist
                                                                        customConfig("Tab_Name") = If(IsDBNull(configReader("Tab_Name")), "", configReader("Tab_Name").ToString())
                                                                        customConfig("CustomClientVersion") = If(IsDBNull(configReader("CustomClientVersion")), "", configReader("CustomClientVersion").ToString())
                                                                        customConfig("InfoImage") = If(IsDBNull(configReader("InfoImage")), "", configReader("InfoImage").ToString())
                                                                        ' "Client Name" contains a space and is read by that
                                                                        ' exact column name.
                                                                        customConfig("Client Name") = configReader("Client Name").ToString()

                                                                        ' Load the custom config into the ribbon
                                                                        Globals.Ribbons.WellelinRibbon.LoadCustomConfigFromDictionary(customConfig)
                                                                    End If
                                                                End Sub)
                                                           End If

                                                           ' Update JSON file with the custom_config
                                                           UpdateLicenseJson(licenseFilePath, LK, groupClient, emailAddress, True, customConfig)
                                                           ' isValid is set after the cache write, and
                                                           ' UpdateLicenseJson only prints write errors, so a
                                                           ' failed write still yields True.
                                                           isValid = True
                                                       Else
                                                           isValid = False
                                                       End If
                                                   End If
                                               End Sub)

        ' Exit if license check failed
        If licenseCheckFailed Then Return False

        ' Step 2: Return license validity result
        Return isValid
    End Function

    ''' <summary>
    ''' Runs a parameterised query on a new connection and hands the open reader to the action only
    ''' when at least one row exists. It returns True in that case and False otherwise. The reader
    ''' and connection are disposed once the action returns, so all reading must happen inside the
    ''' callback.
    ''' </summary>
    Public Function ExecuteReader(query As String, parameters As Dictionary(Of String, Object), action As Action(Of MySqlDataReader)) As Boolean
        Using DBconnection As New MySqlConnection(connectionString)
            Using command As New MySqlCommand(query, DBconnection)
                ' Add parameters to the command
                If parameters IsNot Nothing Then
                    For Each param In parameters
                        ' AddWithValue infers each MySQL parameter type from the value's runtime
                        ' type. The dictionary keys must match the @names in the query text.
                        command.Parameters.AddWithValue(param.Key, param.Value)
                    Next
                End If

                ' Open the database connection
                DBconnection.Open()

                ' Execute the query and process the result
                Using reader As MySqlDataReader = command.ExecuteReader()
                    If reader.HasRows Then
                        action.Invoke(reader)
                        Return True
                    End If
                End Using
            End Using
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Returns the first column of the first row converted to T, or Nothing (the default of T) when
    ''' the query yields no row.
    ''' </summary>
    Public Function ExecuteScalar(Of T)(query As String, parameters As Dictionary(Of String, Object)) As T
        Using DBconnection As New MySqlConnection(connectionString)
            Using command As New MySqlCommand(query, DBconnection)
                ' Add parameters to the command
                If parameters IsNot Nothing Then
                    For Each param In parameters
                        command.Parameters.AddWithValue(param.Key, param.Value)
                    Next
                End If

                ' Open the database connection
                DBconnection.Open()

                ' Execute the query and handle scalar result
                Dim result As Object = command.ExecuteScalar()

                ' Return result based on type
                If result IsNot Nothing AndAlso TypeOf result Is T Then
                    Return CType(result, T)
                ElseIf result IsNot Nothing Then
                    ' Handles values of a different runtime type; for example, a Long count
                    ' requested as Integer goes through Convert.ChangeType.
                    Return CType(Convert.ChangeType(result, GetType(T)), T)
                End If
            End Using
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the number of rows the statement reports as affected; CheckLK uses it to confirm the
    ''' activation UPDATE matched the key.
    ''' </summary>
    Private Function ExecuteNonQuery(query As String, parameters As Dictionary(Of String, Object)) As Integer
        Using DBconnection As New MySqlConnection(connectionString)
            Using command As New MySqlCommand(query, DBconnection)
                ' Add parameters to the command
                If parameters IsNot Nothing Then
                    For Each param In parameters
                        command.Parameters.AddWithValue(param.Key, param.Value)
                    Next
                End If

                ' Open the database connection
                DBconnection.Open()

                ' Execute the query and return the result
                Return command.ExecuteNonQuery()
            End Using
        End Using
    End Function

    ' Function to update the license JSON
    Public Sub UpdateLicenseJson(filePath As String, licenseKey As String, groupIdentity As String, emailAddress As String, isValid As Boolean, Optional customConfig As Dictionary(Of String, String) = Nothing)
        ' Exceptions from building, serialising or writing are caught and only printed, so callers
        ' never learn whether the cache was saved. A successful write replaces the whole file with
        ' indented JSON.
        Try
            ' Create the base dictionary for the license
            Dim licenseToStore As New Dictionary(Of String, Object) From {
            {"license_key", licenseKey},
            {"groupIdentity", groupIdentity},
            {"emailAddress", emailAddress},
            {"is_valid", If(isValid, "True", "False")}
        }

            ' If customConfig is provided, add it to the dictionary
            If customConfig IsNot Nothing Then
                ' Values pass through unchanged except under keys starting with "cf_", which are
                ' normalised to "1" or "0". For example, "True" or "1" becomes "1", and "yes" or
                ' "" becomes "0". The keys CheckLK builds start with "custom_" or are named
                ' columns, so they are copied as they are.
                Dim serializableConfig As New Dictionary(Of String, String)

                For Each kvp In customConfig
                    Dim value As String = kvp.Value

                    ' Check if the key is one of the "cf_" configurations
                    If kvp.Key.StartsWith("cf_") Then
                        ' Convert the "cf_" configuration to "1" or "0"
                        serializableConfig(kvp.Key) = If(value = "1" OrElse value.ToLower() = "true", "1", "0")
                    Else
                        ' For other keys, copy the value as is
                        serializableConfig(kvp.Key) = value
                    End If
                Next

                ' Add the processed custom config to the licenseToStore dictionary
                licenseToStore("custom_config") = serializableConfig
            End If

            ' Serialize the dictionary to JSON
            Dim json As String = JsonConvert.SerializeObject(licenseToStore, Formatting.Indented)

            ' Write the JSON string to the file
            File.WriteAllText(filePath, json)
            Debug.Print("License JSON file updated.")
        Catch ex As Exception
            Debug.Print("Error updating license JSON: " & ex.Message)
        End Try
    End Sub

End Module
