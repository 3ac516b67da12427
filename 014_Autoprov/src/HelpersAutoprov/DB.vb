Imports AutoprovConsts

Namespace HelpersAutoprov.DB
    Public Module TableNames
        ''' <summary>Physical table of a dbTables member; the names of one table in its other spellings map to it.</summary>
        Public Function GetTableName(table As dbTables) As String
            ' Cases match by the enum's numeric value, so a dbTables member equal in value to a
            ' listed one takes that Case's table name too.
            Select Case table
                Case dbTables.NinjaSchemes, dbTables.ninja_autoprovisioning_schemes
                    Return "ninja_schemes"
                Case dbTables.NinjaLicenses_Codes, dbTables.ninja_key_license_codes, dbTables.ldkl_license_codes
                    Return "ninja_keys_license_codes"
                Case dbTables.NinjaLicenses_Codes_PhoneIds, dbTables.ninja_key_license_codes_phoneids, dbTables.ldkl_license_codes_phoneids
                    Return "ninja_keys_license_codes_phoneids"
                Case dbTables.NinjaLicenses_Codes_Params
                    Return "ninja_keys_license_codes_params"
                Case dbTables.NinjaLicenses_Requ_Lic_History
                    Return "ninja_keys_request_license_history"
                Case dbTables.NinjaLicenses_Requ_Lic_Terminations
                    Return "ninja_keys_request_license_terminations"
                ' Any member not listed, such as dbTables.NinjaParams that
                ' SetApplicationGlobalVariable queries, becomes the table name through
                ' Enum.ToString, so renaming such a member changes the table that the SQL reads.
                Case Else
                    Return table.ToString()
            End Select
        End Function
    End Module
End Namespace
