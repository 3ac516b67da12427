Namespace AutoprovLibs
    ''' <summary>
    ''' The server's own licence. It is issued and signed by the maker with a key that this program
    ''' does not hold, so no file can be verified: a missing file answers FileNotFound, a present one
    ''' InvalidSignature, and the site runs unlicensed.
    ''' </summary>
    Public Class ServerLicense

        Public Class Enums
            Public Enum LicError
                ''' <summary>
                ''' Success is the only state for which Lic.isValidLicence is True.
                ''' </summary>
                Success = 0
                FileNotFound = 1
                InvalidSignature = 2
            End Enum
            Public Enum ServerType
                Primary = 0
                Secondary = 1
            End Enum
            Public Enum Modules
                ''' <summary>
                ''' ACS_Reload starts at 1, so a LicModule whose Module was never set (0) matches no
                ''' named module.
                ''' </summary>
                ACS_Reload = 1
            End Enum
        End Class

        Public Class Lic
            Public Enum Lic_phoneIdStatus
                ePhoneIdStatus_Enabled = 0
            End Enum

            ''' <summary>
            ''' A new Lic counts as invalid (FileNotFound) until Err is set, so an object built
            ''' without ReadLicense does not pass isValidLicence or ModuleIsenabled.
            ''' </summary>
            Public Err As Enums.LicError = Enums.LicError.FileNotFound
            Public allowDisablePoll As Boolean
            Public activatePollTimer As Boolean
            Public enableBranding As Boolean
            Public enableACS As Boolean
            ''' <summary>
            ''' A licence that was never read carries the date 1899-12-31 rather than Date.MinValue.
            ''' </summary>
            Public validUntil As Date = New Date(1899, 12, 31)
            Public defaultSchemeGUID As String = ""
            Public xwcgPath As String = ""
            Public customerGUID As String = ""
            Public saltKey As String = ""
            ''' <summary>
            ''' An unread licence reports Primary, since that is the value 0.
            ''' </summary>
            Public serverType As Enums.ServerType = Enums.ServerType.Primary
            Public serverGUID As String = ""
            Public enableFallback As Boolean
            Public seats As Integer
            Public enableSync As Boolean
            Public isTestLicence As Boolean
            Public pollTimer As Integer
            Public autoprovURL As String = ""
            Public fallbackAutoprovURL As String = ""
            Public customerName As String = ""
            Public customerCompany As String = ""
            Public AppendIsDemoToPollFetchURL As Boolean
            ''' <summary>
            ''' The lists and the nested objects are created with the Lic itself, so callers can
            ''' iterate or call Find without testing for Nothing.
            ''' </summary>
            Public MasterLicenseOnlineCheck As New LicMasterLicenseOnlineCheck
            Public Brands As New List(Of LicBrand)
            Public PrimaryServers As New List(Of LicPrimaryServer)
            Public Params As New List(Of LicParam)
            Public Modules As New List(Of LicModule)
            Public Licensing As New LicLicensing
            Public dalmeTro As New List(Of LicDalmetro)
            Public skipLicenseDateCheck As New List(Of LicSkipLicenseDateCheck)

            Public ReadOnly Property isValidLicence As Boolean
                Get
                    ' Only Err is checked here. The dates, seats and modules play no part in
                    ' validity.
                    Return Err = Enums.LicError.Success
                End Get
            End Property
        End Class

        Public Class LicLicensing
            Public Enabled As Boolean
            Public UseInternRequest As Boolean
            Public RequestURL As String = ""
        End Class
        Public Class LicDalmetro
            Public SchemeGUID As String
        End Class
        Public Class LicParam
            Public Name As String
            Public Value As String
        End Class
        Public Class LicBrand
        End Class
        Public Class LicModule
            ''' <summary>
            ''' Module is bracketed because Module is a Visual Basic keyword.
            ''' </summary>
            Public [Module] As Enums.Modules
            Public Enabled As Boolean
        End Class
        Public Class LicPrimaryServer
            Public Enabled As Boolean
            Public AutoprovURL As String
        End Class
        Public Class LicMasterLicenseOnlineCheck
        End Class
        Public Class LicSkipLicenseDateCheck
            Public SchemeGUID As String
        End Class

        ''' <summary>Reads the licence file at path (relative paths from the application folder).</summary>
        Public Shared Function ReadLicense(path As String) As Lic
            ' An empty or Nothing path gives "", and File.Exists("") is False, which yields
            ' FileNotFound. Path.Combine returns an absolute path unchanged, so only relative
            ' paths are taken from the application folder.
            Dim file As String = If(String.IsNullOrEmpty(path), "", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, path))
            ' Only the file's existence is tested; its contents are never opened or read.
            Return New Lic With {.Err = If(IO.File.Exists(file), Enums.LicError.InvalidSignature, Enums.LicError.FileNotFound)}
        End Function

        Public Shared Sub ReadLicense(path As String, ByRef isValidLicence As Boolean, ByRef allowDisablePoll As Boolean,
                                      ByRef activatePollTimer As Boolean, ByRef enableBranding As Boolean, ByRef enableACS As Boolean,
                                      ByRef validUntil As Date, ByRef defaultSchemeGUID As String, ByRef xwcgPath As String,
                                      ByRef customerGUID As String, ByRef saltKey As String, ByRef serverType As Enums.ServerType,
                                      ByRef serverGUID As String, ByRef enableFallback As Boolean, ByRef seats As Integer,
                                      ByRef enableSync As Boolean, ByRef isTestLicence As Boolean, ByRef pollTimer As Integer,
                                      ByRef autoprovURL As String, ByRef fallbackAutoprovURL As String, ByRef customerName As String,
                                      ByRef customerCompany As String, ByRef appendIsDemoToPollFetchURL As Boolean,
                                      ByRef masterLicenseOnlineCheck As LicMasterLicenseOnlineCheck, ByRef brands As List(Of LicBrand),
                                      ByRef primaryServers As List(Of LicPrimaryServer), ByRef params As List(Of LicParam),
                                      ByRef modules As List(Of LicModule), ByRef licensing As LicLicensing,
                                      ByRef dalmeTro As List(Of LicDalmetro), ByRef skipLicenseDateCheck As List(Of LicSkipLicenseDateCheck),
                                      ByRef err As Enums.LicError)
            ' This overload copies every field of the Lic from the function overload into the
            ' ByRef arguments. The list and object arguments receive the same instances the Lic
            ' held, not copies.
            Dim l As Lic = ReadLicense(path)
            isValidLicence = l.isValidLicence : allowDisablePoll = l.allowDisablePoll : activatePollTimer = l.activatePollTimer
            enableBranding = l.enableBranding : enableACS = l.enableACS : validUntil = l.validUntil
            defaultSchemeGUID = l.defaultSchemeGUID : xwcgPath = l.xwcgPath : customerGUID = l.customerGUID : saltKey = l.saltKey
            serverType = l.serverType : serverGUID = l.serverGUID : enableFallback = l.enableFallback : seats = l.seats
            enableSync = l.enableSync : isTestLicence = l.isTestLicence : pollTimer = l.pollTimer : autoprovURL = l.autoprovURL
            fallbackAutoprovURL = l.fallbackAutoprovURL : customerName = l.customerName : customerCompany = l.customerCompany
            appendIsDemoToPollFetchURL = l.AppendIsDemoToPollFetchURL : masterLicenseOnlineCheck = l.MasterLicenseOnlineCheck
            brands = l.Brands : primaryServers = l.PrimaryServers : params = l.Params : modules = l.Modules
            licensing = l.Licensing : dalmeTro = l.dalmeTro : skipLicenseDateCheck = l.skipLicenseDateCheck : err = l.Err
        End Sub

        ''' <summary>The value of the licence parameter named like the enum member, or "".</summary>
        Public Shared Function GetParamValue(params As List(Of LicParam), param As [Enum]) As String
            ' The lookup matches the enum member's name exactly and case-sensitively, and Find
            ' returns the first match. A Nothing list, or a parameter with a Nothing Value, yields
            ' "".
            Dim p As LicParam = params?.Find(Function(x) x.Name = param.ToString())
            Return If(p?.Value, "")
        End Function

        Public Shared Function ModuleIsenabled(lic As Lic, m As Enums.Modules) As Boolean
            ' A Nothing licence, or any Err other than Success, yields False. Otherwise one
            ' enabled entry for the module is enough, even if another entry for the same module is
            ' disabled.
            Return lic IsNot Nothing AndAlso lic.Err = Enums.LicError.Success AndAlso lic.Modules.Exists(Function(x) x.Module = m AndAlso x.Enabled)
        End Function
    End Class
End Namespace
