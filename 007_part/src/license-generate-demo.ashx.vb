Imports AutoprovLibs
Imports HelpersAutoprov
Imports HelpersAutoprov.Enums
Imports HelpersLicensing_2015
Imports HelpersLicensing_2015.structures.HandlerRequest
Imports HelpersLicensing_2015.structures.HandlerResponse
Imports HelpersObnorelPublic
Imports System.Web
Imports System.Web.Script.Serialization
Imports HelpersLicenseForm

Public Class license_generate_demo
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Unregisters a phone as a demo license. The customer number and key come from the form_data
    ''' JSON in the query string, and the key is passed through GetClearCode. The XMLLicense
    ''' parameter then chooses between an unregister licensing response and a generated demo APR
    ''' returned as bytes.
    ''' </summary>
    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim rp As ResponseSoftphoneAPI = New ResponseSoftphoneAPI()
        Dim serializer As New JavaScriptSerializer()
        Dim form_data As String = context.Request.QueryString("form_data")
        Dim deserialized As RegisterPhone = serializer.Deserialize(Of RegisterPhone)(form_data)
        deserialized.LicenseKey = v1.JugglerLicenser.GetClearCode(deserialized.LicenseKey)

        Dim lic As ServerLicense.Lic = CType(System.Web.HttpContext.Current.Application("AppVarName_License"), ServerLicense.Lic)
        Dim userParams As New RequestUrlParams(System.Web.HttpContext.Current.Request, 1033)
        ' The same seven-day floor applies: a trialDays of 0 gives 7.
        Dim TrialDays As Integer = Math.Max(userParams.scheme.trialDays, 7)
        Dim doaction As New DoAction(TrialDays)
        Dim ret As ResponseStatus = Nothing

        Dim xml As Byte() = Nothing
        Dim error_string As String = ""

        Dim XMLLicense As Boolean = userParams.libParams.ParamValueIsTrue("\CompilerValue\License\ResponseMethod\XMLLicense")

        Dim calranex As New v3.Calranex()

        ' For brand IDs 12 or 652, or for a Calranex scheme with this GUID whose SoftwareType is
        ' CalranexOfficeIntergration, the submitted customer number and key are overwritten with
        ' fixed zero strings before either branch uses them. Because of VB's Or, the Find call
        ' runs even when a brand ID already matched.
        If userParams.BrandID = 12 Or userParams.BrandID = 652 Or
           Not calranex.Schemes.Find(Function(x) x.GUID = userParams.scheme.GUID And x.SoftwareType = v3.Calranex.SoftwareTypes.CalranexOfficeIntergration) Is Nothing Then

            deserialized.CustomerNumber = "00000000"
            deserialized.LicenseKey = "00000000000000000000"

        End If


        If XMLLicense Then

            ' This key object is built locally from request values and dated now, only to describe
            ' the response; it is not loaded from storage.
            Dim _k As New v1.KeysLicense.Autoprovisioning.JugglerKey

            With _k
                .LicenseDate = Now
                .BrandID = userParams.BrandID
                .SchemeGUID = userParams.SchemeGUID
                .CustomerNumber = deserialized.CustomerNumber
                .LicenseKey = deserialized.LicenseKey
            End With

            ' In the XML branch, unregistration always runs before the response, with no check of
            ' any earlier result.
            doaction.UnregisterPhone(deserialized.LicenseKey, userParams.LicID, userParams.LicID_Left, userParams.PreviousLicID)
            ret = ResponseStatus.UnregisterPhone__Success_LicensePhone_Demo
            HelpersLicensing_2015.Response.DoResponse(ret, userParams, _k, AutoprovLibs.v2017.Cloud.Response_Licensing.License.ActionType.unregister_remote, False, error_string)

        Else
            HelpersLicensing_2015.GenarateDemoAPR(context.Request.PhysicalApplicationPath, deserialized.CustomerNumber, deserialized.LicenseKey, userParams.BrandID, userParams.scheme.GUID, lic.autoprovURL, userParams.schemeParams, xml, error_string)

            ' Unregistration and the success status happen only when GenarateDemoAPR reported no
            ' error and filled xml with at least one byte. AndAlso keeps Length from being read on
            ' Nothing.
            If String.IsNullOrEmpty(error_string) And Not xml Is Nothing AndAlso xml.Length > 0 Then
                doaction.UnregisterPhone(deserialized.LicenseKey, userParams.LicID, userParams.LicID_Left, userParams.PreviousLicID)
                ret = ResponseStatus.UnregisterPhone__Success_LicensePhone_Demo
            End If

            ' A Window value of 2 is the only one that asks DoResponse to show the result in the
            ' parent window.
            Dim ShowInParentWindow As Boolean = userParams.Window = 2
            HelpersLicensing_2015.Response.DoResponse(ret, xml, userParams.SessionID, ShowInParentWindow, error_string)
        End If

    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
