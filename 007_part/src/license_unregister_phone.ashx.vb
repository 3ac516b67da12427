Imports AutoprovLibs.v2.Structures
Imports AutoprovLibs.v1.KeysLicense.Autoprovisioning
Imports System.Web.Script.Serialization
Imports AutoprovLibs.ServerLicense
Imports HelpersLicenseForm
Imports System.Web.HttpContext
Imports HelpersAutoprov.Enums
Imports HelpersLicensing_2015.structures.HandlerRequest
Imports HelpersLicensing_2015.structures.HandlerResponse
Imports AutoprovLibs.v1
Imports AutoprovLibs.v3
Imports HelpersLicensing_2015.structures


''' <summary>
''' Unregister phone
'''     Request URL params: form_data
'''         Request params:
'''             CustomerNumber
'''             LicenseKey
''' </summary>
Public Class license_unregister_phone
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Unregisters a device. It reads a RegisterPhone request from form_data JSON, normalizes the
    ''' customer number and key, then takes the JugglerKey flow or the demo-APR flow according to a
    ''' library parameter.
    ''' </summary>
    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Try

            Dim r As New ResponseSoftphoneAPI

            Dim jScriptSerial As New JavaScriptSerializer
            Dim message As String = context.Request.QueryString("form_data")
            ' A missing or malformed form_data makes deserialization throw, which ends in the
            ' Catch.
            Dim req As RegisterPhone = jScriptSerial.Deserialize(Of RegisterPhone)(message)

            ' VB Trim turns Nothing into an empty string, so the comparisons below never see
            ' Nothing.
            req.CustomerNumber = Trim(req.CustomerNumber)
            ' Only the first "7107-" is removed: "7107-12345" becomes "12345".
            If req.CustomerNumber > "" AndAlso req.CustomerNumber.StartsWith("7107-") Then
                req.CustomerNumber = Replace(req.CustomerNumber, "7107-", "", 1, 1)
            End If

            req.LicenseKey = JugglerLicenser.GetClearCode(req.LicenseKey)

            Dim serverLic As Lic = HttpContext.Current.Application("AppVarName_License")
            Dim p As New RequestUrlParams(HttpContext.Current.Request, 1033)

            Dim useLiisseano As Boolean = p.libParams.ParamValueIsTrue("\CompilerValue\License\ResponseMethod\XMLLicense")

            Dim err_status As ResponseStatus = ResponseStatus.Initial
            Dim softKey As Byte() = Nothing
            Dim err_msg As String = ""

            ' A String greater than "" is any non-empty string. Both the key and the device ID are
            ' required; otherwise only the Initial status and the language code are returned.
            If req.LicenseKey > "" And p.LicID > "" Then
                Dim lickey As String = req.LicenseKey

                ' The 7-day floor only feeds the DoAction constructor; no trial is created here.
                Dim iTrialDays As Integer = Math.Max(p.scheme.trialDays, 7)
                Dim licAction As HelpersLicensing_2015.DoAction = New HelpersLicensing_2015.DoAction(iTrialDays)

                If useLiisseano Then
                    Dim autoprov As New AutoprovLibs.v1.KeysLicense.Autoprovisioning
                    ' The stored key is looked up by the license key and all three device IDs.
                    Dim jLicKey As JugglerKey = autoprov.GetJugglerKey(req.LicenseKey, p.LicID, p.LicID_Left, p.PreviousLicID)

                    HelpersAutoprov.Log.LicenseSDK($"UnregisterPhone XXX {jLicKey.GUID} {jLicKey.LicenseKey} {p.LicID}")

                    ' The unregistration result goes straight into the response status.
                    err_status = licAction.UnregisterPhone(jLicKey, p.LicID)

                    HelpersLicensing_2015.Response.DoResponse(err_status, p, jLicKey, AutoprovLibs.v2017.Cloud.Response_Licensing.License.ActionType.UnregisterPhone, False, err_msg)
                Else
                    Dim calranexConfig As New Calranex
                    Dim oScheme As Calranex.Scheme = calranexConfig.Schemes.Find(Function(x) x.GUID = p.scheme.GUID And x.SoftwareType = Calranex.SoftwareTypes.OneSip)

                    ' Brands 12 and 652, or a OneSip scheme matching this GUID, send placeholder
                    ' zero values to APR generation. lickey still holds the cleared key for
                    ' unregistration.
                    If p.BrandID = 12 Or p.BrandID = 652 Or Not oScheme Is Nothing Then
                        req.CustomerNumber = "00000000"
                        req.LicenseKey = "00000000000000000000"
                    End If

                    GenarateDemoAPR(context.Request.PhysicalApplicationPath, req.CustomerNumber, req.LicenseKey, p.BrandID, p.scheme.GUID, serverLic.autoprovURL, p.schemeParams, softKey, err_msg)

                    'when execute Generate_pkt return something in err_msg, so the key is invalid
                    If String.IsNullOrEmpty(err_msg) And Not softKey Is Nothing AndAlso softKey.Length > 0 Then
                        ' Unregistration runs only after a good demo APR, using the cleared key
                        ' from before any placeholder swap.
                        err_status = licAction.UnregisterPhone(lickey, p.LicID, p.LicID_Left, p.PreviousLicID)
                    End If

                    ' The soft key is returned with the status, whether or not unregistration ran.
                    HelpersLicensing_2015.Response.DoResponse(err_status, softKey, p.SessionID, True, err_msg)
                End If

            Else
                HelpersLicensing_2015.Response.DoResponse(err_status, p.LangCode)
            End If
        Catch ex As Exception
            Dim exc As New Exception("Try/catch error on license_register_phone.ashx", ex)
            HelpersAutoprov.Log.LicenseSDK(exc)
        End Try

    End Sub

    ''' <summary>
    ''' False means ASP.NET does not pool this instance, so each request gets its own handler.
    ''' </summary>
    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
