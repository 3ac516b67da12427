Namespace AutoprovConsts

    ''' <summary>Tables by the names the code uses; HelpersAutoprov.DB.GetTableName gives the physical name.</summary>
    Public Enum dbTables
        ''' <summary>
        ''' The members are numbered implicitly from 0 in declared order. Inserting a member
        ''' anywhere but the end shifts the number of every member after it.
        ''' </summary>
        NinjaSchemes
        NinjaFiles
        NinjaMessages
        NinjaConfig
        NinjaAccounts
        NinjaGroups
        NinjaAccountCredentials
        NinjaParams
        NinjaLogs
        NinjaPolls
        NinjaIncomingPolls
        NinjaAccountReloads
        NinjaAccountMessages
        NinjaMessageEditor
        ImportExportAutoBackups
        Settings
        NinjaAgents
        NinjaContactGroups
        NinjaContacts
        NinjaForms
        NinjaLicenses_Codes
        NinjaLicenses_Codes_PhoneIds
        NinjaLicenses_Codes_Params
        NinjaLicenses_Logs
        NinjaLicenses_ErrorLogs
        CheckLicenseYoda
        NinjaLicenses_Requ_Customer
        NinjaLicenses_Requ_Lic
        NinjaLicenses_Requ_Lic_History
        NinjaLicenses_Requ_Lic_Terminations
        NinjaLicenses_Codes_INTERNAL_removed_Keys
        NinjaLicenses_Codes_INTERNAL_removed_PhoneIDs
        ninja_keys_license_codes
        ninja_keys_license_codes_phoneids
        ninja_keys_license_codes_params
        ninja_keys_license_codes_history
        ninja_keys_license_codes_keys
        ninja_keys_phones_license
        ninja_keys_inventory
        ninja_keys_activation_codes
        ninja_schemes_regcodes
        ninja_autoprovisioning_schemes
        ninja_key_license_codes
        ninja_key_license_codes_files
        ninja_key_license_codes_phoneids
        ldkl_license_codes
        ldkl_license_codes_phoneids
        ldkl_license_codes_ordercodes
        tblBrands
        KeysLicGeneration
        tblLicGeneration
    End Enum

    ''' <summary>Message types; the number goes into message.aspx?type= and NinjaParams/NinjaMessages.messageType.</summary>
    Public Enum MessageTypes
        ''' <summary>
        ''' The numbers are stored and passed in URLs, so changing one changes the meaning of data
        ''' already written.
        ''' </summary>
        none = 0
        demomodus = 1
        invalidParamLic_Demo = 2
        invalidParamId_Demo = 3
        licenseExpired_Demo = 4
        licenseExpired_Mandator_Demo = 5
        NoFreeLicences = 6
        licenceWillExpire = 7
        ''' <summary>
        ''' LicExpired and licenceWillExpire share 7. Once stored as a number, the two can't be told
        ''' apart, and ToString of 7 may return either name.
        ''' </summary>
        LicExpired = 7
        ErrorException = 8
        licenseWillExpire_Mandator = 9
    End Enum

    ''' <summary>Error index written to NinjaLogs.errorIndex.</summary>
    Public Enum ErrorTypes
        ''' <summary>
        ''' These numbers end up in log rows, so renumbering a member changes how existing rows
        ''' read.
        ''' </summary>
        no = 0
        invalidParamLic = 1
        invalidParamId = 2
        licenceExpired = 3
        licenseExpired_Mandator = 4
        NoFreeLicences = 5
        noAutoprovHasBeenStarted = 6
        noParams = 7
    End Enum

    ''' <summary>NinjaParams.paramsType; the brand/compiler parameters are one type under two names.</summary>
    Public Enum ParamsTypes
        OriginalType = 0
        ServerType = 1
        DefaultType = 2
        OnlyErrorException = 3
        CompilerParam = 4
        ''' <summary>
        ''' NinjaParams and CompilerParam both equal 4, so the two names compare equal and select
        ''' the same rows.
        ''' </summary>
        NinjaParams = 4
    End Enum

    ''' <summary>Poll commands; the name is the Command sent to the phone, the number is stored as pollIndex.</summary>
    Public Enum Polls
        ''' <summary>
        ''' Because the member name is sent as the command, renaming a member changes what the phone
        ''' receives, while the stored pollIndex stays numeric.
        ''' </summary>
        Unset = 0
        EmptyMessage = 1
        Reload = 2
        StartAuto = 3
    End Enum

    Public Enum FormType
        ''' <summary>
        ''' The brackets are needed because Default is a Visual Basic keyword.
        ''' </summary>
        [Default] = 0
    End Enum

    Public Enum ninja_keys_license_codes_phone_status
        ''' <summary>
        ''' The three statuses are numbered 0 to 2 in declared order; any stored value depends on
        ''' these numbers.
        ''' </summary>
        phone_licensing_usage_status_active = 0
        phone_licensing_usage_status_stopped = 1
        phone_licensing_usage_status_not_activated = 2
    End Enum

    Public Class Params
        ''' <summary>Parameters that only a branded scheme with a branding licence keeps.</summary>
        Public Shared ReadOnly BrandParams As String() = {"\Brand\BrandID", "\Brand\PartnerID", "\CompilerValue\BrandFileName"}
    End Class

    Public Class Intern
        ''' <summary>NinjaMessageEditor.Position; the name goes into the poll's Message node.</summary>
        Public Enum MessagePosition
            ''' <summary>
            ''' Since the member name is written into the poll, renaming a member changes the text
            ''' the phone gets.
            ''' </summary>
            Center = 0
            TopLeft = 1
            TopRight = 2
            BottomLeft = 3
            BottomRight = 4
        End Enum

        Public Enum SettingType
            NotSet = 0
        End Enum
    End Class

    Public Class Ninja
        Public Class Params
            ''' <summary>
            ''' This is the backslash path of a parameter, not a value.
            ''' </summary>
            Public Const WebApp_ParamSalt As String = "\WebApp\ParamSalt"
        End Class
    End Class

    Public Class XWCG
        Public Enum xwcgModule
            NotSet = 0
        End Enum
    End Class

End Namespace
