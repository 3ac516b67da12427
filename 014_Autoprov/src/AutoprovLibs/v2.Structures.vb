Namespace AutoprovLibs.v2.Structures

    ''' <summary>Rows of the tables the libraries read and write, one property per column.</summary>
    Public Class DB

        ''' <summary>How a key's Factor is counted.</summary>
        Public Enum ninja_keys_license_type
            ''' <summary>
            ''' The only named member is 1, so a zero, which is the default of any enum field,
            ''' matches no named member.
            ''' </summary>
            Percustomer = 1
        End Enum

        ''' <summary>
        ''' Serializable is set on this class and on the phone-id and params rows, the three row
        ''' types that SyncResponse carries in its lists, so a serializer that requires the
        ''' attribute can handle a whole SyncResponse; the other row classes here lack it.
        ''' </summary>
        <Serializable>
        Public Class ninja_keys_license_codes
            Public Property GUID As String
            Public Property CustomerGUID As String
            Public Property ShopCustomerGUID As String
            Public Property ShopInvoiceGUID As String
            Public Property ShopArticleGUID As String
            Public Property CustomerNumber As String
            Public Property InvoiceNumber As String
            Public Property SchemeGUID As String
            Public Property BrandID As Integer
            ''' <summary>
            ''' Among these string columns only LicenseKey defaults to an empty string; the others
            ''' start as Nothing until they are filled.
            ''' </summary>
            Public Property LicenseKey As String = ""
            Public Property LicenseCounter As Integer
            Public Property Factor As Double
            Public Property IgnoreLicenseCounter As Boolean
            Public Property IsActive As Boolean
            Public Property IsTestKey As Boolean
            Public Property Deleted As Boolean
            ''' <summary>
            ''' These dates default to Date.MinValue, not the fixed default date that Scheme and
            ''' LicenseKeyStatusFromPoll give their date properties, so an unfilled date here
            ''' differs from an unfilled date there.
            ''' </summary>
            Public Property RequestedOn As Date
            Public Property LicenseDate As Date
            Public Property ValidUntil As Date
            Public Property DeletedDate As Date
            Public Property CreatedDate As Date
            Public Property Firstname As String
            Public Property Lastname As String
            Public Property Company As String
        End Class

        <Serializable>
        Public Class ninja_keys_license_codes_phoneids
            Public Property GUID As String
            Public Property LicenseKey As String
            Public Property PhoneId As String
            ''' <summary>0 registered, 1 unregistered, 2 deregistered.</summary>
            Public Property PhoneStatus As Integer
            Public Property SoftwareVersion As String
            Public Property LocalIP As String
            Public Property WinUser As String
        End Class

        <Serializable>
        Public Class ninja_keys_license_codes_params
            Public Property GUID As String
            Public Property LicenseKey As String
            Public Property Name As String
            Public Property Value As String
        End Class

        Public Class ninja_keys_request_license_history
            Public Property RequestType As Integer
            Public Property DateOfTermination As Date
            Public Property CreatedDate As Date
        End Class

        Public Class ninja_keys_request_license_terminations
            Public Property GUID As String
            Public Property CustomerGUID As String
            Public Property SchemeGUID As String
            Public Property LicenseKey As String
            Public Property DateOfTermination As Date
            Public Property TerminatedAt As Date
            Public Property IsTerminated As Boolean
        End Class

        Public Class ninja_keys_license_API_IP_restrictions
            Public Property GUID As String
            Public Property SchemeGUID As String
            ''' <summary>
            ''' IPs starts as an empty list, so a row with no restrictions gives zero entries rather
            ''' than Nothing, and callers can add to it directly.
            ''' </summary>
            Public Property IPs As New List(Of String)
        End Class

        Public Class Scheme
            ''' <summary>
            ''' GUID defaults to an empty string, not Nothing, so even an empty scheme has a GUID
            ''' that can be compared as a string.
            ''' </summary>
            Public Property GUID As String = ""
            Public Property Description As String
            Public Property active As Boolean
            Public Property validUntil As Date = New Date(1899, 12, 31)
            Public Property isBrand As Boolean
            Public Property trialDays As Integer
            Public Property maxLicences As Integer
            Public Property pollTimer As Integer
            Public Property disablePoll As Boolean
            Public Property ACSActive As Boolean
            Public Property ACSServer As String
            Public Property forceDisplayName As Boolean
            Public Property forceUsername As Boolean
            Public Property forceAuthUsername As Boolean
            Public Property forcePassword As Boolean

            ''' <summary>
            ''' Declaring New(row) removes the implicit parameterless constructor, so this empty one
            ''' keeps New DB.Scheme working, as AutoprovProfile uses it.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>The scheme of a NinjaSchemes row; Nothing gives an empty scheme.</summary>
            Public Sub New(row As DataRow)
                ' Property initializers run before this call, so any property that Sql.Fill does
                ' not set keeps its initializer value: an empty GUID and the fixed default
                ' validUntil.
                Sql.Fill(Me, row)
            End Sub
        End Class

        Public Class AprValue
            Public Property Name As String
            Public Property Value As String
        End Class

        Public Class Accounts
            Public Property GUID As String
            Public Property PcInfo As String
        End Class

        Public Class AccountCredentials
            Public Property AccountGUID As String
            Public Property CredentialsIndex As Integer
            Public Property DisplayName As String
            Public Property Username As String
            Public Property AuthUsername As String
            Public Property Password As String
        End Class

        ''' <summary>
        ''' Adds only GroupGUID; as a subclass it can be passed wherever an AccountCredentials is
        ''' expected.
        ''' </summary>
        Public Class AccountCrredentialsExtended
            Inherits AccountCredentials
            Public Property GroupGUID As String
        End Class

        Public Class AccountExtended
            Public Property GroupGUID As String = ""
            Public Property AccountPollIndex As Integer
            Public Property GroupPollIndex As Integer
            Public Property SchemePollIndex As Integer
            Public Property BoolGroupPriorPoll As Boolean
            Public Property BoolSchemePriorPoll As Boolean
        End Class

        ''' <summary>
        ''' The defaults describe a key with no data: an empty key, not deleted, not active, not a
        ''' test key, both dates at the fixed default date, and PhoneStatus 1, which the phone-id
        ''' row's status comment defines as unregistered.
        ''' </summary>
        Public Class LicenseKeyStatusFromPoll
            Public Property LicenseKey As String = ""
            Public Property Deleted As Boolean
            Public Property IsActive As Boolean
            Public Property IsTestKey As Boolean
            Public Property LicenseDate As Date = New Date(1899, 12, 31)
            Public Property ValidUntil As Date = New Date(1899, 12, 31)
            Public Property PhoneStatus As Integer = 1
        End Class

        Public Class poll_message_extended
            Public Property PollMessageID As String = ""
            Public Property Message As String = ""
            Public Property Width As Integer
            Public Property Height As Integer
            Public Property Modal As Boolean
            Public Property FadeInMS As Integer
            Public Property FormBorder As Boolean
            Public Property Position As Integer
            Public Property TopMost As Boolean
        End Class

        Public Class poll_reload
            Public Property PollActionID As String = ""
        End Class

        Public Class poll_requests_counter
            Public Property SchemeGUID As String
            Public Property PollCount As Integer
        End Class
    End Class

    ''' <summary>
    ''' Every property is initialized, so a new profile has an empty scheme with an empty GUID, an
    ''' empty parameter list and a new libParams instead of Nothing.
    ''' </summary>
    Public Class AutoprovProfile
        Public Property Scheme As New DB.Scheme
        Public Property AprParams As New List(Of HelpersAutoprov.PhoneParams.AprParam)
        Public Property LibParams As New libParams
    End Class

    Public Class BrandParamSalt
        Public Property GUID As String
        Public Property Salt As String

        ''' <summary>
        ''' This is the only constructor, so every instance is created with both values given.
        ''' </summary>
        Public Sub New(guid As String, salt As String)
            Me.GUID = guid
            Me.Salt = salt
        End Sub
    End Class

    ''' <summary>The server's configuration, stored as XML in the Settings table.</summary>
    Public Class Config
        ''' <summary>
        ''' LicenseCheck, its Polling and each Switch in PollingSettings have no initializer and
        ''' stay Nothing unless set, so reading LicenseCheck.Polling.ForceDemo.Enabled needs a
        ''' Nothing check at each step; only Services starts as an empty list.
        ''' </summary>
        Public Property LicenseCheck As LicenseCheckSettings
        Public Property Services As New List(Of Service)

        ''' <summary>
        ''' Wrapping the Boolean in a class lets a switch be absent (Nothing) as well as on or off.
        ''' </summary>
        Public Class Switch
            Public Property Enabled As Boolean
        End Class
        Public Class LicenseCheckSettings
            Public Property Polling As PollingSettings
        End Class
        Public Class PollingSettings
            Public Property ForceDemo As Switch
            Public Property ForceDemo_LicenseDeleted As Switch
            Public Property ForceDemo_LicenseDeactivated As Switch
            Public Property ForceDemo_LicenseExpired As Switch
            Public Property ForceDemo_PhoneUnregistered As Switch
            Public Property ForceDemo_PhoneBanned As Switch
        End Class
        Public Class Service
            Public Property Enabled As Boolean
            ''' <summary>
            ''' CallInThirdPartiesType names only the value 1, so a Service whose Type was never set
            ''' holds 0, which is no named member.
            ''' </summary>
            Public Property Type As Enums.CallInThirdPartiesType
            Public Property URI As String
        End Class
    End Class

    Public Class License
        Public Enum ExceptionCode
            ''' <summary>
            ''' NotSet = 0 is the only member and also the default value of any ExceptionCode field.
            ''' </summary>
            NotSet = 0
        End Enum
    End Class

    Public Class Sync
        <Serializable>
        Public Class SyncResponse
            ''' <summary>
            ''' All four lists start empty, so a response with nothing to sync holds empty lists
            ''' rather than Nothing.
            ''' </summary>
            Public Property LicenseCodes As New List(Of DB.ninja_keys_license_codes)
            Public Property LicenseCodesParams As New List(Of DB.ninja_keys_license_codes_params)
            Public Property LicenseCodesPhoneIDs As New List(Of DB.ninja_keys_license_codes_phoneids)
            ''' <summary>GUIDs of phone rows to delete.</summary>
            Public Property PhoneIdsDeletes As New List(Of String)
        End Class
        Public Class SyncResult
            Public Property Errors As New List(Of String)
            Public Property CountLicenseCodesPhoneIDs As Integer
        End Class
    End Class

    Public Class XmlAccountsImporter_Response
        Public Enum ExType
            ''' <summary>
            ''' InternalServerError is the only member and so has the value 0;
            ''' XmlAccountsImporter.Import uses it for every exception it catches.
            ''' </summary>
            InternalServerError
        End Enum
        Public Class Exception
            Public Property ExceptionType As ExType
            Public Property ExceptionMessage As String
        End Class
        ''' <summary>
        ''' The list is empty after a successful import, and Import adds at most one entry, since a
        ''' single Try covers its whole run.
        ''' </summary>
        Public Property Exceptions As New List(Of Exception)
    End Class

    Public Class API_Licensing
        Public Class ResponseObjects
            Public Class ActivatePreparingLicense
                Public Property LicenseKey As String
                Public Property LicenseDate As Date
                Public Property CustomerNumber As String
                Public Property SchemeGUID As String
                Public Property LICID As String
                Public Property LicenseStatus As Enums.LicenseStatus
                Public Property LicenseCount As Integer
                Public Property Registered As Boolean
                Public Property RegisteredItems As Integer
            End Class
        End Class
    End Class
End Namespace

Namespace AutoprovLibs.v2.Enums
    ''' <summary>
    ''' The values are set explicitly, so a stored or transmitted number keeps its meaning if the
    ''' members are reordered.
    ''' </summary>
    Public Enum LicenseStatus
        WrongLicenseCode = 0
        DeactivatedLicense = 1
        Registered = 2
        SaveLicenseError = 3
        LicenseOverused = 4
        DeregisteredLicense = 5
    End Enum

    Public Enum ForceDemoReason
        NotSet = 0
        ShutdownDeleted = 1
        LicenseNotActive = 2
        ExpiredValidUntil = 3
        PhoneStatus = 4
        UnregisteredPhone = 5
    End Enum

    Public Enum CallInThirdPartiesType
        ObnorelAdmin = 1
    End Enum
End Namespace
