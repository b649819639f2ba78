Imports System.IO
Imports MySql.Data.MySqlClient

' What the ribbon's Load runs: the licence check, the expiry date and the version reads, against rows a
' test puts into MariaDB and removes again. A licence row here is always already used.
Public Class LicenceTests
    Private Shared Sub Sql(query As String, ParamArray values As Object())
        Using con As New MySqlConnection(connectionString), cmd As New MySqlCommand(query, con)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Runs job with a used licence row for a new made-up key.
    Private Shared Sub WithUsedKey(expiry As Date, job As Action(Of String))
        ' The Guid suffix makes each key unique, so the inserted row cannot clash with real keys
        ' or with rows from other runs. The same pattern gives keys that no row has.
        Dim key = "test-" & Guid.NewGuid().ToString()
        ' The row is inserted with alreadyUsed = 1, so any lookup of this key in the database
        ' meets the used case.
        Sql("INSERT INTO WV_license (license_key, groupIdentity, alreadyUsed, emailAddress, expiryDate) VALUES (@p0, 'Free', 1, 'used@test.local', @p1)", key, expiry)
        Try
            job(key)
        Finally
            ' This sits in Finally so the row goes away even when job's assertions throw.
            Sql("DELETE FROM WV_license WHERE license_key = @p0", key)
        End Try
    End Sub

    <Fact>
    Public Sub CheckLK_RefusesEmptyAndUnknownKeys()
        ' Both the empty key and a key with no row are expected to give False.
        Assert.False(CheckLK(""))
        Assert.False(CheckLK("test-" & Guid.NewGuid().ToString()))
    End Sub

    ' A cache that says "not valid" sends the check to the database, which finds the key used.
    <Fact>
    Public Sub CheckLK_RefusesUsedKey_CachedAsInvalid()
        WithUsedKey(Date.Today.AddYears(1),
            Sub(key)
                Dim cache = Path.Combine(defaultFolder, "license_info")
                ' UpdateLicenseJson writes into defaultFolder, which may not exist yet.
                ' CreateDirectory does nothing when the folder is already there.
                Directory.CreateDirectory(defaultFolder)
                ' The last argument, False, stores the key as not valid, which is what sends
                ' CheckLK on to the database.
                UpdateLicenseJson(cache, key, "Free", "used@test.local", False)
                Try
                    ' ok starts True, so the assert can only pass if CheckLK itself returned
                    ' False.
                    Dim ok = True
                    ' Answering runs the call and collects the messages shown. Assert.Single then
                    ' requires exactly one.
                    Dim said = Dialogs.Answering(Sub() ok = CheckLK(key))
                    Assert.False(ok)
                    Assert.Contains("License key already used.", Assert.Single(said))
                Finally
                    File.Delete(cache)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub GetExpiryDate_ReadsTheKeysDate_EmptyForUnknownKey()
        ' CDate parses whatever string GetExpiryDate returns, so the check holds for any date
        ' format that CDate can read. An unknown key must give an empty string.
        WithUsedKey(#2020-03-31#, Sub(key) Assert.Equal(#2020-03-31#, CDate(GetExpiryDate(key))))
        Assert.Equal("", GetExpiryDate("test-" & Guid.NewGuid().ToString()))
    End Sub

    <Fact>
    Public Sub CheckForUpdates_ReadsTheLatestVersion()
        Sql("INSERT INTO WV_VersionNow (versionNumber, versionDesc) VALUES (@p0, 'test')", "9.9.9-test")
        Try
            ' Other version rows may exist, yet the inserted number is expected to be the one
            ' returned.
            Assert.Equal("9.9.9-test", AddInChecker.CheckForUpdates())
        Finally
            Sql("DELETE FROM WV_VersionNow WHERE versionNumber = @p0", "9.9.9-test")
        End Try
    End Sub

    <Fact>
    Public Sub CustomClientVersions_ReadForTheClientAndItsAddress()
        ' CustomClient_AddChecker reads these shared globals, so they must be set before the
        ' inserts and the reads.
        emailAddress = "client@test.local"
        clientName = "Test Client"
        Sql("INSERT INTO WV_Config (emailAddress, `Client Name`, CustomClientVersion) VALUES (@p0, @p1, '1.0.0')", emailAddress, clientName)
        ' The two tables get different versions, 1.0.0 and 1.1.0, which shows that each method
        ' reads its own table.
        Sql("INSERT INTO WV_CustomClient (`Client Name`, Email, Version) VALUES (@p0, @p1, '1.1.0')", clientName, emailAddress)
        Try
            Assert.Equal("1.0.0", CustomClient_AddChecker.GetCustomClientVersionFromConfig())
            Assert.Equal("1.1.0", CustomClient_AddChecker.GetVersionFromCustomClient())
        Finally
            Sql("DELETE FROM WV_Config WHERE emailAddress = @p0", emailAddress)
            Sql("DELETE FROM WV_CustomClient WHERE `Client Name` = @p0", clientName)
        End Try
    End Sub
End Class
