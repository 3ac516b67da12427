Imports AutoprovLibs.v1.KeysLicense.Autoprovisioning

Imports System.Web.Script.Serialization

Imports AutoprovLibs.ServerLicense
Imports AutoprovLibs.v2.Structures
Imports HelpersAutoprov
Imports HelpersLicensing_2015.structures.HandlerResponse
Imports HelpersLicenseForm
Imports System.Web.HttpContext
Imports HelpersAutoprov.Enums
Imports HelpersObnorelPublic.Enums
Imports AutoprovLibs.v2017.Cloud.Response_Licensing.License
Imports HelpersObnorelPublic

''' <summary>
''' Demo
''' Generating new license key and activate new trial
''' </summary>
Public Class license_activate_new_trial
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Activates a new trial for a device. It checks for an existing brand license, generates and
    ''' saves a trial key, then registers the device through the JugglerKey flow or the APR soft-key
    ''' flow, and answers in that flow's format. Any exception is logged and no response is written
    ''' here.
    ''' </summary>
    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Try
            Dim r As New ResponseSoftphoneAPI

            Dim jsSerializer As New JavaScriptSerializer

            ' The status starts as Initial and changes only where a branch assigns it. If
            ' RegisterPhone returns False, the response still carries Initial.
            Dim err_status As ResponseStatus = ResponseStatus.Initial
            Dim softKey As Byte() = Nothing
            Dim err_msg As String = ""

            ' The server license comes from application state. If nothing is stored under this
            ' key, the later SaveLicense call fails and control lands in the Catch.
            Dim serverLic As Lic = HttpContext.Current.Application("AppVarName_License")
            Dim urlParams As New RequestUrlParams(HttpContext.Current.Request, 1033)

            ' The trial never lasts less than 7 days: a scheme value of 3 gives 7, while 30 stays
            ' 30.
            Dim iTrialDays As Integer = Math.Max(urlParams.scheme.trialDays, 7)

            Dim licAction As DoAction = New DoAction(iTrialDays)

            Dim _newLicKey As String
            Dim _newLicExpiry As DateTime

            Dim _license_saved As Boolean = False
            Dim _isBrandTest As Boolean

            ' This one flag picks both the registration flow below and the response format at the
            ' end of the method.
            Dim _useLiisseano As Boolean = urlParams.libParams.ParamValueIsTrue("\CompilerValue\License\ResponseMethod\XMLLicense")

            'activate new trial
            Dim _jLicKey As New JugglerKey

            ' An existing brand license for the scheme and any of the three device IDs stops the
            ' request. Nothing is generated or saved.
            If licAction.HasBrandLicense(urlParams.scheme.GUID, urlParams.LicID, urlParams.LicID_Left, urlParams.PreviousLicID) Then

                err_status = ResponseStatus.Error_SecReq_LicAlreadyExistForDevice

            Else

                ' Brand IDs 100 through 599 count as test brands: 100 and 599 qualify, 600 does
                ' not.
                _isBrandTest = (urlParams.BrandID >= 100 And urlParams.BrandID < 600)

                ' The reference is "TRIAL_" (6 characters), a 10-digit timestamp and 4 random
                ' letters or digits, 20 characters in all.
                Dim refDemand As String = $"TRIAL_{Now():yyMMddHHmm}{HelpersObnorelPublic.Common.GetRandomString(4, RamdomType.LettersAndNumbers)}"

                'generate license key
                Dim CustomerNumber As String = refDemand
                ' The same reference fills the customer number, invoice number and both names, so
                ' the saved record and the JugglerKey share one identifier.
                Dim Firstname As String = refDemand
                Dim InvoiceNumber As String = refDemand
                Dim Lastname As String = refDemand
                Dim Company As String = ""

                ' The test-brand flag and the current time go into key generation.
                _newLicKey = licAction.GenerateLicenseKey(_isBrandTest, Now(), True)
                ' Expiry is the request time plus the trial days; with the 7-day floor that is one
                ' week ahead.
                _newLicExpiry = Now().AddDays(iTrialDays)

                ' The key is stored with counters 1 and 1 and marked active. Device registration
                ' runs only when this returns True.
                _license_saved = Queries2.NinjaLicensing.SaveLicense(serverLic.Licensing.UseInternRequest, serverLic.customerGUID, "", "", "", InvoiceNumber, CustomerNumber, urlParams.scheme.GUID, urlParams.BrandID, Now(), _newLicKey, 1, 1, True, Now(), _newLicExpiry, Firstname, Lastname, Company)

                If _license_saved Then
                    ' license saved!

                    If _useLiisseano Then
                        ' new license Liiisseano keys based
                        _jLicKey = New JugglerKey With {
                            .LicenseDate = Now(),
                            .BrandID = urlParams.BrandID,
                            .SchemeGUID = urlParams.SchemeGUID,
                            .LicenseKey = _newLicKey,
                            .CustomerNumber = CustomerNumber,
                            .InvoiceNumber = InvoiceNumber,
                            .Firstname = Firstname,
                            .Lastname = Lastname,
                            .Company = Company,
                            .ValidUntil = _newLicExpiry,
                            .IsActive = True,
                            .IsTestKey = True,
                            .RequestedOn = Now(),
                            .LicenseCounter = 1,
                            .LicenseCounterOrig = 1,
                            .Factor = 1,
                            .CreatedDate = Now()
                        }

                        'old license Liiisseano keys based (New license data flow)
                        If licAction.RegisterPhone(_jLicKey, urlParams.LicID) Then
                            ' Success is reported only when registration returns True. The saved
                            ' license stays in place either way in this branch.
                            err_status = ResponseStatus.StatusOK_SecRes
                        End If
                    Else    'new license flow and needs old flow response
                        ' use this key as new license
                        ' generate APR with new license key
                        ' response this APR license key to the device
                        licAction.GenerateKeyAPR(_newLicKey, Now(), RegUnregReason.NERequest, False, urlParams.LicID, urlParams.LicID_Left, urlParams.PreviousLicID, err_status, softKey, err_msg)

                        ' The APR counts as good only with no error text and a non-empty soft key.
                        ' Otherwise the key saved above is removed, so no license remains without
                        ' an APR.
                        If err_msg = "" And Not softKey Is Nothing AndAlso softKey.Length > 0 Then
                            licAction.RegisterPhone("", _newLicKey, urlParams.LicID, True)
                        Else
                            'something wrong at time of APR generation
                            Queries2.NinjaLicensing.RemoveNewGeneratedLicenseKey(_newLicKey)
                        End If
                    End If
                Else
                    'license not saved
                    err_status = ResponseStatus.Error_SecReq_SaveLicenseFailed
                End If
            End If

            ' The response format follows the same flag as the registration flow. The JugglerKey
            ' flow first rewrites the URI with the key and customer number.
            If _useLiisseano Then
                SET_UriReplaced(urlParams, _jLicKey.LicenseKey, _jLicKey.CustomerNumber)
                HelpersLicensing_2015.Response.DoResponse(err_status, urlParams, _jLicKey, ActionType.RequestNewTrial, True, err_msg)
            Else
                ' On the first-setup window, only the soft key and status are sent back.
                Dim responseSoftKeyAndStatusOnly As Boolean = (urlParams.Window = ParentWindow.first_setup)
                HelpersLicensing_2015.Response.DoResponse(err_status, softKey, urlParams.SessionID, responseSoftKeyAndStatusOnly, err_msg)
            End If

        Catch ex As Exception
            ' The exception is wrapped and logged, and the client gets no response body from this
            ' path.
            Dim exc As New Exception("Try/catch error on license_register_phone.ashx", ex)
            Log.LicenseSDK(exc)
        End Try

    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
