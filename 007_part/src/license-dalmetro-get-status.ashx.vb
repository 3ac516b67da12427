Imports AutoprovLibs
Imports HelpersAutoprov
Imports HelpersAutoprov.Enums
Imports HelpersLicensing_2015
Imports HelpersLicensing_2015.structures.HandlerResponse
Imports HelpersObnorelPublic
Imports System.Web
Imports System.Web.Script.Serialization
Imports HelpersLicenseForm

Public Class license_dalmetro_get_status
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Answers only with a JSON status. An empty LicenseKey from GetActivationKey gives
    ''' LicenseKey__Invalid and an inactive key gives LicenseKey__Inactive. Otherwise the phone
    ''' status for the three LicID values chooses between the unknown-LicID status and the success
    ''' status.
    ''' </summary>
    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim rp As ResponseSoftphoneAPI = New ResponseSoftphoneAPI()

        Dim serializer As New JavaScriptSerializer()
        Dim ret As ResponseStatus = Nothing
        Dim lic As ServerLicense.Lic = CType(System.Web.HttpContext.Current.Application("AppVarName_License"), ServerLicense.Lic)
        Dim userParams As New RequestUrlParams(System.Web.HttpContext.Current.Request, 1033)
        ' The trial length never drops below seven days: a scheme trialDays of 3 becomes 7, while
        ' 30 stays 30.
        Dim TrialDays As Integer = Math.Max(userParams.scheme.trialDays, 7)
        Dim doaction As New DoAction(TrialDays)

        Dim jk As v1.KeysLicense.Autoprovisioning.JugglerKey = doaction.GetActivationKey(userParams.LicenseKey, userParams.scheme.GUID, userParams.LicID, userParams.LicID_Left, userParams.PreviousLicID)

        If jk.LicenseKey = "" Then
            ret = ResponseStatus.LicenseKey__Invalid

        ElseIf jk.IsActive = False Then
            ret = ResponseStatus.LicenseKey__Inactive

        Else

            Dim status As PhoneStatus = LICID.GetPhoneStatus(jk, userParams.LicID, userParams.LicID_Left, userParams.PreviousLicID, False)

            ' Only UnknowLIC counts as a failure here, so every other PhoneStatus value leads to
            ' the success status.
            If status = PhoneStatus.UnknowLIC Then
                ret = ResponseStatus.LICID__UnknowPhoneLICID
            Else
                ret = ResponseStatus.GetDALMETROLicense__Success_LicensePhone_Key
            End If

        End If

        rp.ResponseStatus = ret
        ' The member name, such as "LicenseKey__Invalid", is sent alongside the numeric status.
        rp.ResponseStatusString = System.Enum.GetName(GetType(ResponseStatus), ret)

        HelpersObnorelPublic.json.ResponseJSonObject(rp)

    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' Returning False tells ASP.NET not to reuse this handler instance for another
            ' request.
            Return False
        End Get
    End Property

End Class
