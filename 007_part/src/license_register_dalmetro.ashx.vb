Imports AutoprovLibs.v1.KeysLicense.Autoprovisioning
Imports AutoprovLibs.v2.Structures

Imports HelpersObnorelPublic

Imports System.Web.Script.Serialization
Imports AutoprovLibs.ServerLicense
Imports HelpersLicenseForm
Imports System.Web.HttpContext
Imports HelpersAutoprov.Enums
Imports HelpersLicensing_2015.structures.HandlerResponse

''' <summary>
''' Demo - Register Mobile - Using demo APR (Autoprov)
'''     Response: JSON object
''' </summary>
Public Class license_register_dalmetro
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim r As New ResponseSoftphoneAPI

        Dim _jScriptSerial As New JavaScriptSerializer
        Dim dateEx As Date

        Dim err_status As ResponseStatus = ResponseStatus.Initial
        Dim softKey As Byte() = Nothing
        Dim err_msg As String = ""

        Dim serverLic As Lic = HttpContext.Current.Application("AppVarName_License")
        Dim p As New RequestUrlParams(HttpContext.Current.Request, 1033)

        Dim iTrialDays As Integer = Math.Max(p.scheme.trialDays, 7)
        Dim licAction As HelpersLicensing_2015.DoAction = New HelpersLicensing_2015.DoAction(iTrialDays)

        Dim jLicKey As JugglerKey

        If p.LicenseKey = "" Then
            p.LicenseKey = licAction.GetExistingLicenseKey(p.scheme.GUID, p.LicID, p.LicID_Left, p.PreviousLicID)
        End If

        dateEx = New DateTime(2099, 12, 31, 23, 59, 59)

        If p.LicenseKey = "" Then
            'generate license key
            'REQUIREMENT: generate new license key for current device
            ' 1. based on activation code (GetActivationKey)
            ' 2. based on Keys.txt (GenerateLicenseKey)

            Dim brandTest As Boolean = p.BrandID >= 100 And p.BrandID < 600
            Dim nowStr As String = Format(Now, "yyMMddHHmm")

            Dim formatGUID As String = "4160261_{0}{1}"
            Dim customerNumber As String = String.Format(formatGUID, nowStr, NewGUID(4).ToUpper())
            Dim invoiceNumber As String = String.Format(formatGUID, nowStr, NewGUID(4).ToUpper())

            Dim Firstname As String = String.Format(formatGUID, "", NewGUID(10).ToUpper())
            Dim Lastname As String = String.Format(formatGUID, "", NewGUID(10).ToUpper())
            Dim Company As String = ""

            Dim strLic As String = licAction.GenerateLicenseKey(brandTest, Now(), False)

            If Queries2.NinjaLicensing.SaveLicense(serverLic.Licensing.UseInternRequest, serverLic.customerGUID, "", "", "", invoiceNumber, customerNumber, p.scheme.GUID, p.BrandID, Now(), strLic, 1, 1, False, Now(), New DateTime(1899, 12, 31), Firstname, Lastname, Company) Then
                'license saved
                licAction.GenerateKeyAPR(strLic, dateEx, RegUnregReason.NERequest, False, p.LicID, p.LicID_Left, p.PreviousLicID, err_status, softKey, err_msg)

                'when execute Generate_pkt return something in err_msg, so the key is invalid
                If err_msg = "" And Not softKey Is Nothing AndAlso softKey.Length > 0 Then
                    'will register phone after all steps (APR, regiserPhone, update license codes table in db)
                    licAction.RegisterPhone("", strLic, p.LicID, True)
                Else
                    Queries2.NinjaLicensing.RemoveNewGeneratedLicenseKey(strLic)
                End If
            Else
                'license not saved
                err_status = ResponseStatus.Error_SecReq_SaveLicenseFailed
            End If
        Else
            'licese exist -> generate APR with old license
            ' 1. check license key and device
            ' 2. generate new APR (expired in 2099-12-31 23:59:59)
            ' 3. register phone

            jLicKey = licAction.GetActivationKey(p.LicenseKey, p.scheme.GUID, p.LicID, p.LicID_Left, p.PreviousLicID)

            If jLicKey.LicenseKey = "" Then
                err_status = ResponseStatus.ServerError_SecReq_LicenseKeyInvalid
            Else
                If Not jLicKey.IsActive Then
                    'this license is not active
                    err_status = ResponseStatus.ServerError_SecReq_LicenseInactive
                Else
                    licAction.GenerateKeyAPR(jLicKey.LicenseKey, dateEx, RegUnregReason.NERequest, False, p.LicID, p.LicID_Left, p.PreviousLicID, err_status, softKey, err_msg)

                    'when execute Generate_pkt return something in err_msg, so the key is invalid
                    If err_msg = "" And Not softKey Is Nothing AndAlso softKey.Length > 0 Then
                        'will register phone after all steps (APR, regiserPhone, update license codes table in db)
                        licAction.RegisterPhone(jLicKey, p.LicID)
                    End If
                End If
            End If
        End If

        r.Error = err_msg
        r.ResponseStatus = err_status
        r.ResponseStatusString = System.Enum.GetName(GetType(ResponseStatus), err_status)

        If Not softKey Is Nothing AndAlso softKey.Length > 0 Then
            r.LicenseKey = Convert.ToBase64String(softKey, Base64FormattingOptions.None)
            r.SoftphoneAPI = BuildXmlSoftphoneApi(p.SessionID, SoftphoneApiResponses.ValidateKey, True, True)
        End If

        ResponseJSonObject(r)
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
