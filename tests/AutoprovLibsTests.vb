Imports AutoprovLibs
Imports AutoprovLibs.v1
Imports Xunit
Imports Status = HelpersAutoprov.Enums.ResponseStatus

<Collection("site")>
Public Class AutoprovLibsTests

    ''' <summary>
    ''' This one instance is shared by every test in the class.
    ''' </summary>
    Private Shared ReadOnly Autoprov As New KeysLicense.Autoprovisioning

    ''' <summary>Stores a key of one seat for these tests and returns it.</summary>
    Private Shared Function NewKey(isTrial As Boolean, validUntil As Date) As String
        Dim key As String = New KeysLicense(7, "test-seed", "", "", "").GenerateLicenseKey(False, Today, isTrial)
        ' If the key cannot be stored, the test stops here instead of failing later on a missing
        ' key.
        Assert.True(Autoprov.SaveKeyJuggler("test", "", "", "", "CU-TEST", "INV-TEST", "test-scheme", 1, key, 1, 1, False,
                                            Now, validUntil, isTrial, "A", "B", "C", ""))
        Return key
    End Function

    ''' <summary>
    ''' Phone rows go before code rows. Callers run this in Finally, so a failed assertion still
    ''' leaves no test key behind.
    ''' </summary>
    Private Shared Sub RemoveKey(key As String)
        For Each t In {AutoprovConsts.dbTables.ninja_keys_license_codes_phoneids, AutoprovConsts.dbTables.ninja_keys_license_codes}
            HelpersObnorelPublic.SQL2.DELETE_FROM_TABLE(HelpersAutoprov.DB.GetTableName(t), key, "LicenseKey")
        Next
    End Sub

    <Fact>
    Public Sub GeneratedKeyPassesGetClearCodeAndFormatCode()
        For Each allChars In {False, True}
            Dim key As String = New KeysLicense(7, "seed", "", "", "").GenerateLicenseKey(allChars, Today, True)
            ' A 20-character key formats as five groups of four joined by '-', which is 24
            ' characters, as the pattern below requires.
            Assert.Equal(20, key.Length)
            Assert.Equal(key, JugglerLicenser.GetClearCode(key))
            Dim formatted As String = JugglerLicenser.Formating.FormatCode(key)
            Assert.Matches("^[0-9A-Z]{4}(-[0-9A-Z]{4}){4}$", formatted)
            Assert.Equal(key, JugglerLicenser.GetClearCode(formatted))
            ' GetClearCode is expected to undo the formatting and also ignore surrounding spaces
            ' and lower case.
            Assert.Equal(key, JugglerLicenser.GetClearCode(" " & formatted.ToLower() & " "))
        Next
        ' The overload without the trial flag is expected to give only upper-case hex digits.
        Assert.Matches("^[0-9A-F]{20}$", New KeysLicense(7, "seed", "", "", "").GenerateLicenseKey(False, Today))
    End Sub

    <Fact>
    Public Sub RegPhoneRefusesAPhonePastTheSeats()
        ' This is the same 1899 date that GetScheme's query treats as having no expiry.
        Dim key As String = NewKey(False, New Date(1899, 12, 31))
        Try
            Dim jk = Autoprov.GetJugglerKey(key, "", "", "")
            Assert.Equal(key, jk.LicenseKey)
            Assert.True(Autoprov.RegPhone(jk, "PHONE-A", "10.0.0.1", "user"))
            ' Registering the same phone again is expected to succeed without using up a second
            ' seat.
            Assert.True(Autoprov.RegPhone(jk, "PHONE-A", "", ""))
            ' The key has one seat and PHONE-A already holds it, so a second phone must be
            ' refused, both by the check and by RegPhone.
            Assert.Equal(Status.pa_Max_number_of_licenses_reached, Autoprov.CheckRegisterPhone("CU-TEST", key, "PHONE-B", "", "", False))
            Assert.False(Autoprov.RegPhone(jk, "PHONE-B", "", ""))
            ' Reloading reads the stored rows. Exactly one phone row, PHONE-A with status 0,
            ' proves the refused phone left no row.
            jk = Autoprov.GetJugglerKey(key, "", "", "")
            Assert.Equal(1, jk.PhoneIDs.FindAll(Function(x) x.PhoneStatus = 0).Count)
            Assert.Equal("PHONE-A", jk.PhoneIDs.Single().PhoneId)

            Assert.Equal(Status.deregistered_OK, Autoprov.UnregisterPhone(key, "PHONE-A", "", ""))
            ' After unregistering, the seat is free again, so the other phone can now take it.
            Assert.True(Autoprov.RegPhone(jk, "PHONE-B", "", ""))
        Finally
            RemoveKey(key)
        End Try
    End Sub

    <Fact>
    Public Sub ExpiredTrialKeyIsReportedExpired()
        ' A trial key that expired yesterday.
        Dim key As String = NewKey(True, Now.AddDays(-1))
        Try
            Dim jk = Autoprov.GetJugglerKey(key, "PHONE-A", "", "")
            Assert.True(jk.IsTestKey)
            Assert.True(jk.ValidUntil < Now)
            Assert.Equal(Status.pa_License_is_expired, Autoprov.CheckRegisterPhone("CU-TEST", key, "PHONE-A", "", "", False))
            ' With the last argument True, the same expired key is expected not to produce a
            ' status above OK.
            Assert.False(Autoprov.CheckRegisterPhone("CU-TEST", key, "PHONE-A", "", "", True) > Status.OK)
            Assert.False(Autoprov.RegPhone(jk, "PHONE-A", "", ""))
        Finally
            RemoveKey(key)
        End Try
    End Sub

    <Fact>
    Public Sub ReadLicenseOfAMissingOrUnsignedFileIsAnError()
        ' A random file name in the temp folder makes sure no such file exists.
        Dim missing As ServerLicense.Lic = ServerLicense.ReadLicense(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".lic"))
        Assert.NotEqual(ServerLicense.Enums.LicError.Success, missing.Err)
        Assert.False(missing.isValidLicence)

        Dim file As String = IO.Path.GetTempFileName()
        Try
            ' The XML claims 100 seats and licensing enabled, but it has no signature. The asserts
            ' below expect those claims to be ignored: zero seats and licensing off.
            IO.File.WriteAllText(file, "<License><Seats>100</Seats><Licensing Enabled=""1""/></License>")
            Dim unsigned As ServerLicense.Lic = ServerLicense.ReadLicense(file)
            Assert.Equal(ServerLicense.Enums.LicError.InvalidSignature, unsigned.Err)
            Assert.Equal(0, unsigned.seats)
            Assert.False(unsigned.Licensing.Enabled)

            Dim err As ServerLicense.Enums.LicError = ServerLicense.Enums.LicError.Success
            Dim saltKey As String = Nothing
            ' The long overload returns its results through its ByRef arguments. Only saltKey and
            ' err are collected here.
            ServerLicense.ReadLicense(file, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, saltKey, Nothing,
                                      Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                                      Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, err)
            Assert.NotEqual(ServerLicense.Enums.LicError.Success, err)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ModulesCountOnlyUnderAValidLicence()
        ' Only Err is set. The test expects a Success error to be enough for modules to count.
        Dim licensed As New ServerLicense.Lic With {.Err = ServerLicense.Enums.LicError.Success}
        licensed.Modules.Add(New ServerLicense.LicModule With {.Module = ServerLicense.Enums.Modules.ACS_Reload, .Enabled = True})
        Assert.True(ServerLicense.ModuleIsenabled(licensed, ServerLicense.Enums.Modules.ACS_Reload))
        ' The same enabled module stops counting as soon as the licence error is anything other
        ' than Success.
        licensed.Err = ServerLicense.Enums.LicError.InvalidSignature
        Assert.False(ServerLicense.ModuleIsenabled(licensed, ServerLicense.Enums.Modules.ACS_Reload))
    End Sub

    <Fact>
    Public Sub CloudAesRoundTripAndWrongKey()
        Dim cipher As String = v2017.Cloud.AESCrypto.Encryption.String2String("SessionID=1;BrandID=12", "salt")
        Assert.Equal("SessionID=1;BrandID=12", v2017.Cloud.AESCrypto.Decryption.String2String(cipher, "salt"))
        ' Text that cannot be decrypted is expected to come back as a string starting with
        ' "[error]" instead of throwing.
        Assert.StartsWith("[error]", v2017.Cloud.AESCrypto.Decryption.String2String("not base64!", "salt"))
    End Sub
End Class
