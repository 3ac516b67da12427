Namespace HelpersAutoprov.Formatting
    Public Module AprFormatting
        ''' <summary>A date as the .apr files and the phone's XML write it, e.g. 2024-05-01T13-45-00.</summary>
        Public Function AprDate(value As Date) As String
            Return value.ToString("yyyy-MM-dd\THH-mm-ss", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Module
End Namespace

Namespace HelpersAutoprov.Software
    Public Module LicenseWizard
        ''' <summary>
        ''' Values of \License\Wizard2: enabled when licensing and the scheme's wizard are on; the
        ''' config is Base64 of "URLs=...;UseOnlyHttpRequests=0|1", the URLs being the forced list
        ''' or the scheme's licence page.
        ''' </summary>
        Public Sub SetLicenseWizardValues(ByRef enabled As Boolean, ByRef config As String, licensingEnabled As Boolean, autoprovURL As String, schemeGUID As String,
                                          wizardEnabled As Boolean, useOnlyHttpRequests As Boolean, forceLicenseURLs As Boolean, forceLicenseURLsList As String)
            enabled = licensingEnabled AndAlso wizardEnabled
            If Not enabled Then Return
            Dim urls As String = If(forceLicenseURLs AndAlso forceLicenseURLsList > "", forceLicenseURLsList, String.Format("{0}licensing/default/license.aspx?id={1}", autoprovURL, schemeGUID))
            config = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(String.Format("URLs={0};UseOnlyHttpRequests={1}", urls, If(useOnlyHttpRequests, 1, 0))))
        End Sub
    End Module
End Namespace

Namespace HelpersAutoprov.Services
    Public Module ServiceURLs
        ''' <summary>URL of a service of the site at baseURL: services.aspx?&lt;service&gt;&amp;sessionid=&amp;server_guid= plus extra.</summary>
        Public Function BuildServiceURL(baseURL As String, service As AutoprovSharedLibs.Enums.Services.ServiceType, sessionID As String, serverGUID As String, extra As String) As String
            Return String.Format("{0}services.aspx?{1}&sessionid={2}&server_guid={3}{4}", baseURL, service, Web.HttpUtility.UrlEncode(sessionID), Web.HttpUtility.UrlEncode(serverGUID), extra)
        End Function
    End Module
End Namespace

Namespace HelpersAutoprov.LICID
    ''' <summary>A phone ID (LICID) is "&lt;machine&gt;-&lt;rest&gt;"; its left part is the machine part, an earlier ID of the phone.</summary>
    Public Module PhoneIDs
        Public Sub ParseLICID(ByRef licid As String, ByRef licidLeft As String)
            licid = If(licid, "").Trim()
            Dim i As Integer = licid.IndexOf("-"c)
            licidLeft = If(i > 0, licid.Substring(0, i), "")
        End Sub

        ''' <summary>Status of the phone on the key, found by its ID, else its machine part, else (with usePrevious) its previous ID; unknown when the key does not list it.</summary>
        Public Function GetPhoneStatus(key As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey, licid As String, licidLeft As String, previousLicid As String, usePrevious As Boolean) As Enums.PhoneStatus
            Dim phone = {licid, licidLeft, If(usePrevious, previousLicid, "")}.Where(Function(id) id > "").
                Select(Function(id) key.PhoneIDs.Find(Function(x) x.PhoneId = id)).FirstOrDefault(Function(x) x IsNot Nothing)
            Return If(phone Is Nothing, Enums.PhoneStatus.unknown, CType(phone.PhoneStatus, Enums.PhoneStatus))
        End Function
    End Module
End Namespace
