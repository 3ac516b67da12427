Imports AutoprovLibs
Imports AutoprovSharedLibs.Structures
Imports HelpersLicenseForm
Imports HelpersAutoprov
Imports HelpersAutoprov.Enums
Imports HelpersLicensing_2015
Imports HelpersLicensing_2015.structures.HandlerRequest
Imports HelpersLicensing_2015.structures.HandlerResponse
Imports HelpersObnorelPublic
Imports System.Web
Imports System.Web.Script.Serialization

Public Class license_register_phone
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Registers a phone to a license key. It takes the customer number and key from URL parameters
    ''' or from form_data JSON, resolves the key record, and checks the customer number and the
    ''' scheme or brand ownership. CheckRegisterPhone then decides whether registration may go on.
    ''' The phone is registered with either an XML licensing response or a generated APR. Each
    ''' rejected check sends its own ResponseStatus and returns at once.
    ''' </summary>
    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        ' Any exception is wrapped with the handler name and logged through Log.LicenseSDK; this
        ' catch writes no response of its own.
        Try

            Dim lic As ServerLicense.Lic = CType(System.Web.HttpContext.Current.Application("AppVarName_License"), ServerLicense.Lic)
            Dim userParams As New RequestUrlParams(System.Web.HttpContext.Current.Request, 1033)

            Dim TrialDays As Integer = Math.Max(userParams.scheme.trialDays, 7)

            Dim TableLicenseCodes As String = DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes)
            Dim TablePhoneLicense As String = DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_phones_license)
            Dim TableSchemeRegCodes As String = DB.GetTableName(AutoprovConsts.dbTables.ninja_schemes_regcodes)

            Dim keysLicense As New v1.KeysLicense(TrialDays, "<QUERY_KEY>", TableLicenseCodes, TablePhoneLicense, TableSchemeRegCodes)
            Dim autoprov As New AutoprovLibs.v1.KeysLicense.Autoprovisioning()

            Dim form_data As String = context.Request.QueryString("form_data")

            Dim serializer As New JavaScriptSerializer()

            Dim CustomerNumber As String = ""
            Dim LicenseKey As String = ""
            Dim LicenseKeyGUID As String = ""

            Dim XMLLicense As Boolean = userParams.libParams.ParamValueIsTrue("\CompilerValue\License\ResponseMethod\XMLLicense")

            ' Without form_data, the customer number and key come from the parsed URL parameters
            ' CuNr and LicenseKey, and LicenseKeyGUID stays empty.
            If form_data Is Nothing Then

                CustomerNumber = userParams.CuNr
                LicenseKey = userParams.LicenseKey

            Else

                Dim RegisterPhone As RegisterPhone = serializer.Deserialize(Of RegisterPhone)(form_data)

                ' A Nothing result from deserialization leaves all three values as empty strings.
                If Not RegisterPhone Is Nothing Then

                    CustomerNumber = Trim(RegisterPhone.CustomerNumber)

                    ' Comparing against "" is true for any non-empty string, so the prefix check
                    ' runs only when a value exists.
                    If CustomerNumber > "" Then
                        If CustomerNumber.StartsWith("7107-") Then
                            ' Only the first occurrence of the prefix is removed, for example
                            ' "7107-12345" becomes "12345".
                            CustomerNumber = Replace(CustomerNumber, "7107-", "", 1, 1)
                        End If
                    End If

                    LicenseKey = RegisterPhone.LicenseKey
                    LicenseKeyGUID = RegisterPhone.LicenseKeyGUID

                End If

            End If

            ' The key is passed through GetClearCode whichever way it arrived, before the lookup.
            LicenseKey = v1.JugglerLicenser.GetClearCode(LicenseKey)

            Dim jugglerKey As New v1.KeysLicense.Autoprovisioning.JugglerKey

            ' When a GUID is given, the lookup uses it instead of the key, and that overload
            ' receives LicID and PreviousLicID but not LicID_Left.
            If String.IsNullOrEmpty(LicenseKeyGUID) Then
                jugglerKey = autoprov.GetJugglerKey(LicenseKey, userParams.LicID, userParams.LicID_Left, userParams.PreviousLicID)
            Else
                jugglerKey = autoprov.GetJugglerKey(LicenseKeyGUID, userParams.LicID, userParams.PreviousLicID)
            End If

            ' An empty LicenseKey on the returned key object means no key was resolved.
            If String.IsNullOrEmpty(jugglerKey.LicenseKey) Then
                HelpersLicensing_2015.Response.DoResponse(ResponseStatus.LicenseKey__Invalid, userParams.LangCode) : Return
            End If

            ' The customer number is checked against the one stored on the resolved key, not
            ' against another request value.
            If Not autoprov.CustomerNumberMatches(CustomerNumber, jugglerKey.CustomerNumber) Then
                HelpersLicensing_2015.Response.DoResponse(ResponseStatus.CustomerNumber__KeyMissmatch, userParams.LangCode) : Return
            End If

            ' Test keys and schemes that are not brands are checked by scheme: the key's
            ' SchemeGUID must equal the scheme GUID or the ParentTagStr parameter. Branded schemes
            ' are checked by brand ID. Both sides of this Or are evaluated.
            If jugglerKey.IsTestKey Or Not userParams.scheme.isBrand Then
                'IF NO BRAND, USE CLASSIC SCHEMEGUID

                If jugglerKey.SchemeGUID <> userParams.scheme.GUID And jugglerKey.SchemeGUID <> PhoneParams.GetAprParamValue(userParams.schemeParams, "\CompilerValue\License\Wizard\ParentTagStr") Then
                    HelpersLicensing_2015.Response.DoResponse(ResponseStatus.KeySchemeMismatch, userParams.LangCode) : Return
                End If

            Else
                'IF BRAND, CHECK BRAND_ID

                Dim absrv As Integer = -1
                Dim sbrv As String
                Dim schemeParams As List(Of PhoneParams.AprParam)

                schemeParams = userParams.schemeParams
                sbrv = PhoneParams.GetAprParamValue(userParams.schemeParams, "\Brand\BrandID")

                ' An empty or non-numeric BrandID parameter gives ParamBrandID__Missing. A numeric
                ' but negative value such as "-3" passes this check and is then rejected as
                ' ParamBrandID__Invalid.
                If IsNumeric(sbrv) Then
                    absrv = CInt(sbrv)
                Else
                    HelpersLicensing_2015.Response.DoResponse(ResponseStatus.ParamBrandID__Missing, userParams.LangCode) : Return
                End If

                If absrv < 0 Then
                    HelpersLicensing_2015.Response.DoResponse(ResponseStatus.ParamBrandID__Invalid, userParams.LangCode) : Return
                End If

                ' AlternativeBrandIDs is split on semicolons, and non-numeric entries are skipped.
                ' For example, BrandID "40" with "41;x;42" allows keys of brand 40, 41 or 42.
                Dim AlternativBrandIDs As String() = Split(PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\AlternativeBrandIDs"), ";")
                Dim ArrayPhoneAbrst As New ArrayList
                ArrayPhoneAbrst.Add(absrv)
                For Each sbrv1 As String In AlternativBrandIDs
                    If IsNumeric(sbrv1) Then ArrayPhoneAbrst.Add(CInt(sbrv1))
                Next

                If Not ArrayPhoneAbrst.Contains(jugglerKey.BrandID) Then
                    HelpersLicensing_2015.Response.DoResponse(ResponseStatus.PhoneAlternativeBrandID__Invalid, userParams.LangCode) : Return
                End If

            End If

            Dim ret As Byte() = Nothing
            Dim e As String = ""
            ' active_keys is True only when DontCheckLicenseCount is exactly "1", and it is passed
            ' as the last argument to CheckRegisterPhone.
            Dim active_keys As Boolean = "1" = PhoneParams.GetAprParamValue(userParams.schemeParams, "\CompilerValue\DontCheckLicenseCount")
            Dim rsp As ResponseStatus = autoprov.CheckRegisterPhone(jugglerKey.CustomerNumber, jugglerKey.LicenseKey, userParams.LicID, userParams.LicID_Left, userParams.PreviousLicID, active_keys)

            ' Only these three statuses let registration go on. Any other status is sent back as
            ' it is, in the request's language.
            If rsp = ResponseStatus.CheckPhoneOK Or rsp = ResponseStatus.CheckPhoneOK_ContinueTrial Or rsp = ResponseStatus.KeyExpired_NewActivationRequired Then

                Dim doaction As New DoAction(TrialDays)

                If XMLLicense Then
                    ' On the XML path the phone is registered unconditionally before
                    ' SET_UriReplaced and the response run.
                    doaction.RegisterPhone(jugglerKey, userParams.LicID)
                    SET_UriReplaced(userParams, jugglerKey.LicenseKey, jugglerKey.CustomerNumber)
                    HelpersLicensing_2015.Response.DoResponse(rsp, userParams, jugglerKey, AutoprovLibs.v2017.Cloud.Response_Licensing.License.ActionType.register, True, e)

                Else
                    ' IIf evaluates both arguments. Only for the server license with this one
                    ' fixed customerGUID is the license date set to now instead of the key's
                    ' LicenseDate.
                    Dim LicDate As Date = CDate(IIf(lic.customerGUID = "6147583a1be845a5b015058a12f2844c", Now, jugglerKey.LicenseDate))

                    ' For keys that are not test keys, a skip entry whose SchemeGUID matches this
                    ' scheme replaces the date with a fixed far-future date. This is checked only
                    ' when the server license has a skip list.
                    If Not jugglerKey.IsTestKey AndAlso lic.skipLicenseDateCheck IsNot Nothing Then
                        Dim skip As ServerLicense.LicSkipLicenseDateCheck = lic.skipLicenseDateCheck.Find(Function(x) x.SchemeGUID = userParams.SchemeGUID)
                        If skip IsNot Nothing Then LicDate = New Date(2099, 12, 31)
                    End If

                    ' The P2P flag is asked from a remote service on each activation; any failure
                    ' there yields False.
                    Dim EnableP2PEncryption As Boolean = CheckEnableP2PEncryption(jugglerKey.ShopCustomerGUID, jugglerKey.ShopInvoiceGUID, jugglerKey.ShopArticleGUID)
                    doaction.GenerateKeyAPR(jugglerKey.LicenseKey, LicDate, RegUnregReason.NewActivation, EnableP2PEncryption, userParams.LicID, userParams.LicID_Left, userParams.PreviousLicID, rsp, ret, e)

                    ' The phone is registered only when GenerateKeyAPR reported no error and
                    ' returned at least one byte. The response is still sent otherwise, carrying
                    ' e.
                    If String.IsNullOrEmpty(e) And Not ret Is Nothing AndAlso ret.Length > 0 Then
                        doaction.RegisterPhone(jugglerKey, userParams.LicID)
                    End If

                    Dim ShowInParentWindow As Boolean = userParams.Window = 2
                    HelpersLicensing_2015.Response.DoResponse(rsp, ret, userParams.SessionID, ShowInParentWindow, e)
                End If

            Else
                HelpersLicensing_2015.Response.DoResponse(rsp, userParams.LangCode)
            End If

        Catch ex As Exception
            Dim exn As New Exception("Try/catch error on license_register_phone.ashx", ex)
            Log.LicenseSDK(exn)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the first enabled ObnorelAdmin service in the config and posts it a P2P-encryption
    ''' request for the given customer, invoice and article. It returns the flag from the reply, or
    ''' False when there is no such service with a non-empty URI or when anything throws.
    ''' </summary>
    Private Function CheckEnableP2PEncryption(customerGUID As String, invoiceGUID As String, articleGUID As String) As Boolean

        Try
            Dim cg As v2.Structures.Config = v2.Config.GetConfig(False, 0)
            Dim cs As v2.Structures.Config.Service = cg.Services.Find(Function(x) x.Enabled And x.Type = v2.Enums.CallInThirdPartiesType.ObnorelAdmin)

            If Not cs Is Nothing AndAlso (cs.URI > "") Then

                ' This one NewGUID value fills placeholder {0} of the URI template and is also
                ' passed to both SerializeObject and DeserializeObject, so the same value handles
                ' the request and its reply.
                Dim RequestTimeStamp As String = HelpersObnorelPublic.Common.NewGUID(32)
                ' Placeholder {1} receives the integer value of RequestEnableP2PEncryption.
                Dim URL As String = String.Format(cs.URI, RequestTimeStamp, CInt(ObnorelAdmin.Request.RequestType.RequestEnableP2PEncryption))

                Dim request As New ObnorelAdmin.Request.RequestEnableP2PEncryption() With
                                                                                {.TimeStamp = Now,
                                                                                .RequestType = ObnorelAdmin.Request.RequestType.RequestEnableP2PEncryption,
                                                                                .CustomerGUID = customerGUID,
                                                                                .InvoiceGUID = invoiceGUID,
                                                                                .ArticleGUID = articleGUID}

                Dim dataIn As Byte() = HelpersObnorelPublic.Data.SerializeObject(Of ObnorelAdmin.Request.RequestEnableP2PEncryption)(request, True, RequestTimeStamp)
                Dim dataOut As Byte() = Nothing
                Dim status As Net.HttpStatusCode = Net.HttpStatusCode.OK
                Dim exi As Exception = Nothing

                HelpersObnorelPublic.HTTP.RequestPostFromURL(URL, dataIn, 3, dataOut, status, exi)

                ' status and exi are not read here. The answer comes only from deserializing
                ' dataOut, and any exception on the way falls into the catch, which yields False.
                Dim response As ObnorelAdmin.Response.ResponseEnableP2PEncryption = HelpersObnorelPublic.Data.DeserializeObject(Of ObnorelAdmin.Response.ResponseEnableP2PEncryption)(dataOut, True, RequestTimeStamp)

                Return response.EnableP2PEncryption

            End If

        Catch ex As Exception

        End Try

        ' Reached when no usable service is configured or after an exception was swallowed above.
        Return False

    End Function

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' False keeps ASP.NET from reusing this instance between requests.
            Return False
        End Get
    End Property

End Class
