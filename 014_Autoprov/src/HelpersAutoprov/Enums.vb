Imports System.ComponentModel

Namespace HelpersAutoprov.Enums

    ''' <summary>
    ''' Status of a licence action. OK is 9000; values above it are successes, the others errors.
    ''' Description names the resource key (without "license_") whose code is the member's value.
    ''' The CheckRegisterPhone outcomes share their values with the SUCCESS_ statuses that
    ''' GenerateKeyAPR accepts.
    ''' </summary>
    Public Enum ResponseStatus
        Initial = 0
        <Description("ENUMSTR_001")> pa_Phone_license_combination_not_found = 1
        <Description("ENUMSTR_1005")> Error_SecReq_SaveLicenseFailed = 1005
        <Description("ENUMSTR_1015")> CustomerNumber__KeyMissmatch = 1015
        <Description("ENUMSTR_1017")> LicenseKey__Inactive = 1017
        <Description("ENUMSTR_1021")> LICID__UnknowPhoneLICID = 1021
        <Description("ENUMSTR_1023")> InvalidSoftphoneSession = 1023
        <Description("ENUMSTR_1031")> KeySchemeMismatch = 1031
        <Description("ENUMSTR_2021")> ParamBrandID__Invalid = 2021
        <Description("ENUMSTR_2023")> ParamBrandID__Missing = 2023
        <Description("ENUMSTR_2025")> PhoneAlternativeBrandID__Invalid = 2025
        <Description("ENUMSTR_3031")> pa_No_corresponding_license_found_into_db = 3031
        <Description("ENUMSTR_3032")> LicenseKey__Invalid = 3032
        <Description("ENUMSTR_3041")> Error_SecReq_LicAlreadyExistForDevice = 3041
        <Description("ENUMSTR_3051")> pa_Max_number_of_licenses_reached = 3051
        <Description("ENUMSTR_3061")> E_PHONE_MULTIPLEONSAMEPC = 3061
        <Description("ENUMSTR_5001")> ServerError_SecReq_LicenseKeyInvalid = 5001
        pa_Empty_phone_id = 6001
        pa_Customer_does_not_match
        pa_Scheme_does_not_match
        pa_Scheme_brand_id_has_a_wrong_format
        pa_Scheme_brand_id_has_a_negative_value
        pa_Brand_id_is_not_authorized
        pa_Could_not_load_APR_template
        pa_Error_while_generating_license
        pa_License_is_not_active
        pa_License_has_been_deleted
        pa_License_counter_0_cause_of_update
        pa_License_is_expired
        pa_Phone_banned
        pa_Licensing_is_disabled
        pa_Empty_sessionid
        pa_Empty_licid
        pa_Empty_id
        pa_Empty_bid
        pa_Scheme_is_expired
        pa_CloudRequest_InvalidParentWindow
        DEMO_ERR_licensekey_scheme
        BrandID_is_not_an_integer_value
        BrandID_is_0
        DEMO_ERR_licensekey_brandID_is_not_assigned_to_NT4_scheme
        KeyFile_Generationprocess_failed
        Autoprovisioning_InvalidSPURIMParams
        Autoprovisioning_CannotDecryptScheme
        Autoprovisioning_EmptySessionID
        Autoprovisioning_InvalidSPPArams
        PhoneStatus_NoLicID
        MissingLicSession
        MissingLicID_ProviderHeader
        MissingLicVar_ProviderHeader
        MissingBrand_ProviderHeader
        SessionIdBad
        LicenseIdBad
        SchemeIdBad
        BadBrand
        LOST_SESSION
        E_PhoneID_ParamRequired
        E_SchemeGUID_ParamRequired
        E_INVALIDBRANDID
        MissingLicenseID
        MissingBrand
        Bad_Brand
        MissingParms
        SSL_SESSIONIDFailure
        MissingLicIDParm
        SchemeNotFound
        MissingBrandID
        ServerError_SecReq_LicenseInactive
        OK = 9000
        SUCCESS_Registrated = 9101
        CheckPhoneOK = 9101
        SUCCESS_Registered = 9102
        CheckPhoneOK_ContinueTrial = 9102
        SUCCESS_Updated = 9103
        KeyExpired_NewActivationRequired = 9103
        registered_OK = 9104
        registered_updated
        registered_updated_AddLic
        deregistered_OK
        deregistered_updated
        StatusOK_SecRes
        GetDALMETROLicense__Success_LicensePhone_Key
        UnregisterPhone__Success_LicensePhone_Demo
    End Enum

    ''' <summary>
    ''' Status of a phone on a key as stored in the phone IDs table (0 registered, 1 unregistered,
    ''' 2 deleted), which also serves as the licence import result (1 bad brand, 2 too old, 3 error).
    ''' </summary>
    Public Enum PhoneStatus
        unknown = -2
        UnknowLIC = -2
        NotSet = -1
        Registered = 0
        unregistered = 1
        NotRegistered = 1
        Free = 1
        BadBrand = 1
        deleted = 2
        LicenseTooOld = 2
        ImportError = 3
        Blacklisted = 4
    End Enum

    ''' <summary>Why a phone was registered or unregistered; stored as number and name in the licence log.</summary>
    Public Enum RegUnregReason
        NewActivation = 1
        NERequest = 2
        Unregisteredbyserver = 3
    End Enum

    ''' <summary>
    ''' Licence service requests. The lower-case names are the request types that licenseRequest.aspx
    ''' reads from its query; the numbers travel between servers and into the request history.
    ''' </summary>
    Public Enum ServiceRequestType
        No_Request_type = 0
        CreatedOrExtendedALicense = 1
        UpdatedLicense = 2
        RemoveALicense = 3
        TerminateALicense = 4
        CancelTermination = 5
        request_new_key = 11
        update_key = 12
        delete_key = 13
        termination_key = 14
        cancel_termination_key = 15
        CreateLicense = 21
        UpdateLicense = 22
        DeleteLicense = 23
        GetShopCustomerLicenses = 24
        CreateLicenseCodeByInvoice = 25
        DecreaseLicenseCounter = 26
        GetLicenseCodeSetsByPhoneID = 27
    End Enum

    Public Enum DefaultLanguage
        de_DE = 1031
        en_US = 1033
    End Enum

End Namespace

Namespace HelpersAutoprov.Enums.Sync
    ''' <summary>Why a licence is synchronised with the sync peer.</summary>
    Public Enum RequestType
        CheckConnectivity = 1
        ClientCheckLicense = 2
        QuickValidation = 3
        PhoneLicensing_RetrieveLicense = 4
        SyncPhoneLicenseCodeIDs = 5
        LiteTrial_CheckPhoneLicenseCounter = 6
    End Enum
End Namespace
