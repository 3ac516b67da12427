Imports Xunit
Imports AutoprovConsts
Imports HelpersAutoprov

''' <summary>
''' The "site" collection keeps these tests from running in parallel with other classes in the same
''' collection.
''' </summary>
<Collection("site")>
Public Class AutoprovHelpersTests
    <Fact>
    Public Sub EncryptString_RoundTripsWithItsKey()
        Dim cipher As String = HelpersNinjaTools.EncryptString("aid=ABCD;licid=1-2", "session-1")
        ' The cipher text has to differ from the plain text, and the next line has to decrypt back
        ' to it under the same key.
        Assert.NotEqual("aid=ABCD;licid=1-2", cipher)
        Assert.Equal("aid=ABCD;licid=1-2", HelpersNinjaTools.DecryptString(cipher, "session-1"))
    End Sub

    <Fact>
    Public Sub DecryptString_AnswersEmptyForTextItCannotDecrypt()
        Dim cipher As String = HelpersNinjaTools.EncryptString("secret", "session-1")
        ' A different key is expected to give "", not an exception.
        Assert.Equal("", HelpersNinjaTools.DecryptString(cipher, "session-2"))
        Assert.Equal("", HelpersNinjaTools.DecryptString("PC-1", "session-1"))
        ' Forty Base64 characters are only 30 bytes, so this checks that cut text gives "".
        Assert.Equal("", HelpersNinjaTools.DecryptString(cipher.Substring(0, 40), "session-1"))
    End Sub

    ''' <summary>
    ''' The first row checks trimming and the split at the first '-'. The second row checks that an
    ''' ID without a '-' has an empty machine part.
    ''' </summary>
    <Theory>
    <InlineData(" 1213413511-63415Sd53-544D ", "1213413511-63415Sd53-544D", "1213413511")>
    <InlineData("PHONE42", "PHONE42", "")>
    Public Sub ParseLICID_SplitsOffTheMachinePart(phoneId As String, expectedLicid As String, expectedLeft As String)
        Dim left As String = Nothing
        LICID.ParseLICID(phoneId, left)
        Assert.Equal(expectedLicid, phoneId)
        Assert.Equal(expectedLeft, left)
    End Sub

    <Fact>
    Public Sub GenerateKeyBuffer_WritesTheParametersIntoTheTemplate()
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(path, "[Store]" & vbCrLf & "%%PARAMS%%" & vbCrLf & "[End]")
        Dim [error] As String = "", offset As Integer
        ' The '|'-separated parameters are expected to replace the %%PARAMS%% line, one per line.
        ' The offset should be 9, the length of "[Store]" plus CR LF.
        Dim apr As Byte() = HelpersNinjaTools.GenerateKeyBuffer([error], offset, path, "\System\IsDemoVersion=0|\License\ActivationID=KEY1", "")
        Assert.Equal("", [error])
        Assert.Equal(("[Store]" & vbCrLf).Length, offset)
        Assert.Equal("[Store]" & vbCrLf & "\System\IsDemoVersion=0" & Environment.NewLine & "\License\ActivationID=KEY1" & vbCrLf & "[End]", Text.Encoding.UTF8.GetString(apr))
        IO.File.Delete(path)
        ' Once the template file is deleted, the call is expected to return Nothing and set a
        ' non-empty error.
        Assert.Null(HelpersNinjaTools.GenerateKeyBuffer([error], offset, path, "a=1", ""))
        Assert.NotEqual("", [error])
    End Sub

    <Fact>
    Public Sub GetTableName_MapsBothNamesOfATableToOne()
        Assert.Equal("ninja_keys_license_codes", DB.GetTableName(dbTables.NinjaLicenses_Codes))
        Assert.Equal("ninja_keys_license_codes", DB.GetTableName(dbTables.ninja_keys_license_codes))
    End Sub
End Class
