Namespace AutoprovSharedLibs.Enums.ErrorTypes
    ''' <summary>Errors of the licence request service; the name is the ExceptionString.</summary>
    Public Enum Licenseing
        ''' <summary>
        ''' OBJ_Exception copies the member name into ExceptionString, so renaming a member changes
        ''' the text the caller receives.
        ''' </summary>
        UngueltigeBrandAngegeben = 1
        AngegebeneLizenzanzahlNichtGueltig = 2
        KundeMitDieserKundennummerExistiertNichtOderNichtFreiGeschalten = 3
        LicenseKey_ist_nicht_angegeben = 4
        LizenzBereitsGeloescht = 5
        WederErstelltNochErweitert = 6
        LizenzBereitsGekündigt = 7
        LizenzNichtGekündigtKeineKündigungGefunden = 8
        KuendigungBereitsGeloescht = 9
        KuendigungWurdeNichtVorgenommen = 10
        SYNC_ERROR_SQL = 11
        MISSING_DATA = 12
    End Enum
End Namespace

Namespace AutoprovSharedLibs.Enums.Services
    ''' <summary>Services of services.aspx that another server calls; the name is the request's first query item.</summary>
    Public Enum ServiceType
        LicenseCodeSet = 1
    End Enum
End Namespace

Namespace AutoprovSharedLibs.Licenser
    <Serializable>
    Public Class RequestLicense
        Public Property LicenseKey As String
        Public Property TaskDone As Boolean
        Public Property Exception As OBJ_Exception
        Public Property LicenseRevomedAt As Date
        Public Property DateOfTermination As Date
        Public Property DateOfCancelTermination As Date

        <Serializable>
        Public Class OBJ_Exception
            Public Property ExceptionCode As Enums.ErrorTypes.Licenseing
            Public Property ExceptionString As String

            ''' <summary>
            ''' Declaring the coded constructor removes the implicit parameterless one. This one
            ''' keeps New OBJ_Exception() possible.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' For example, code 4 gives ExceptionString "LicenseKey_ist_nicht_angegeben". Setting
            ''' ExceptionCode later does not update the string.
            ''' </summary>
            Public Sub New(code As Enums.ErrorTypes.Licenseing)
                ExceptionCode = code
                ExceptionString = code.ToString()
            End Sub
        End Class
    End Class
End Namespace

Namespace AutoprovSharedLibs.Helpers
    Public Module LicenseFactor
        ''' <summary>Billing factor of a licence code: 0 for a test key or no seats, else 1.</summary>
        Public Function GetFactor(isTestKey As Boolean, quantity As Integer) As Integer
            ' Examples: a test key with 5 seats gives 0, a normal key with 0 seats gives 0, and a
            ' normal key with 3 seats gives 1. Negative quantities also give 0.
            Return If(isTestKey OrElse quantity < 1, 0, 1)
        End Function
    End Module
End Namespace

Namespace AutoprovSharedLibs.Structures
    ''' <summary>A row of the licence codes table with its phone IDs.</summary>
    <Serializable>
    Public Class LicenseCode
        Public Property GUID As String
        Public Property SchemeGUID As String
        Public Property ShopCustomerGUID As String
        Public Property ShopInvoiceGUID As String
        Public Property ShopArticleGUID As String
        Public Property RequestedOn As Date
        Public Property LicenseKey As String
        Public Property LicenseCounter As Integer
        Public Property LicenseDate As Date
        Public Property BrandID As Integer
        Public Property Factor As Double
        Public Property IsActive As Boolean
        Public Property IsTestKey As Boolean
        Public Property ValidUntil As Date
        Public Property RoboTimeStamp As Date
        ''' <summary>
        ''' Starts as an empty list, so a new instance never has Nothing here. GetLicnseCode
        ''' replaces it with the phone rows of the key.
        ''' </summary>
        Public Property LicenseCodesPhoneIDs As New List(Of LicenseCodesPhoneID)
    End Class

    ''' <summary>A row of the licence codes' phone IDs table.</summary>
    <Serializable>
    Public Class LicenseCodesPhoneID
        Public Property GUID As String
        Public Property LicenseKey As String
        Public Property RoboTimeStamp As Date
    End Class
End Namespace

Namespace AutoprovSharedLibs.Structures.Request
    ''' <summary>Equals HelpersAutoprov.Enums.ServiceRequestType.GetLicenseCodeSetsByPhoneID, which the server compares it with.</summary>
    Public Enum RequestType
        LicenseCodeSet = 27
    End Enum

    <Serializable>
    Public Class LicenseCodeSet
        Public Property TimeStamp As Date
        Public Property RequestType As RequestType
        Public Property LicenseCode As LicenseCode
    End Class
End Namespace

Namespace AutoprovSharedLibs.Structures.Response
    ''' <summary>
    ''' okay is 0, the default, so a new response reads okay until Status is set.
    ''' </summary>
    Public Enum ResponseStatus
        okay = 0
        Warning = 1
    End Enum

    <Serializable>
    Public Class LicenseCodeSet
        Public Property TimeStamp As Date
        Public Property Status As ResponseStatus
        Public Property LicenseCode As LicenseCode
    End Class
End Namespace

Namespace AutoprovSharedLibs.Structures.ObnorelAdmin.Request
    ''' <summary>
    ''' Both names share the value 1, so either one parsed or compared gives the same request type.
    ''' </summary>
    Public Enum RequestType
        RequestEnableP2PEncryption = 1
        P2P_EnableEncryption = 1
    End Enum

    <Serializable>
    Public Class RequestEnableP2PEncryption
        Public Property TimeStamp As Date
        Public Property RequestType As RequestType
        Public Property CustomerGUID As String
        Public Property InvoiceGUID As String
        Public Property ArticleGUID As String
    End Class
End Namespace

Namespace AutoprovSharedLibs.Structures.ObnorelAdmin.Response
    <Serializable>
    Public Class ResponseEnableP2PEncryption
        Public Property EnableP2PEncryption As Boolean
    End Class
End Namespace

Namespace AutoprovSharedLibs.Structures.Licensing.Request
    ''' <summary>A shop's change to a licence code (v2018 protocol); answers are encrypted with EncryptionKey.</summary>
    <Serializable>
    Public Class v2018
        Public Property LicenseGUID As String
        Public Property OtherLicenseGUID As String
        Public Property EncryptionKey As String
        Public Property ShopCustomerGUID As String
        Public Property ShopInvoiceGUID As String
        Public Property ShopArticleGUID As String
        Public Property CustomerNumber As String
        Public Property InvoiceNumber As String
        Public Property LicenseCounter As Integer
        Public Property Factor As Double
        Public Property IsActive As Boolean
        Public Property LicenseDate As Date
        Public Property ValidUntil As Date
        Public Property Firstname As String
        Public Property Lastname As String
        Public Property Company As String
    End Class
End Namespace

Namespace AutoprovSharedLibs.Structures.Licensing.Response
    <Serializable>
    Public Class v2018
        ''' <summary>
        ''' All four values keep their defaults (False, 0, the year-1 date) unless the handler sets
        ''' them.
        ''' </summary>
        Public Property ActionSuccessfull As Boolean
        Public Property MergedQuantity As Integer
        Public Property ModifiedDate As Date
        Public Property ActivationSet As Boolean
    End Class
End Namespace
