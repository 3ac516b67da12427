Imports AutoprovLibs.v1.KeysLicense.Autoprovisioning

Imports HelpersObnorelPublic
Imports ObnorelPublic.MySQL.Access

Imports System.Web.Script.Serialization

Imports AutoprovLibs.ServerLicense
Imports AutoprovLibs.v2.Structures
Imports AutoprovLibs.v3
Imports System.Web.HttpContext
Imports HelpersAutoprov.Enums
Imports HelpersAutoprov
Imports HelpersLicensing_2015.structures.HandlerResponse
Imports HelpersLicenseForm
Imports HelpersObnorelPublic.Enums
Imports AutoprovLibs.v2017.Cloud.Response_Licensing.License

''' <summary>
''' License Lite - Reset demo APR
''' </summary>
Public Class license_reset_lite
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Resets a device to a demo APR: it builds a demo APR with an empty customer number and
    ''' license key, then writes a JSON object with the status, the error text and, on success, the
    ''' Base64 key plus the softphone API XML.
    ''' </summary>
    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim r As New ResponseSoftphoneAPI
        Dim jss As New JavaScriptSerializer

        Dim serverLic As Lic = HttpContext.Current.Application("AppVarName_License")
        Dim p As New RequestUrlParams(HttpContext.Current.Request, 1033)

        Dim err_status As ResponseStatus = ResponseStatus.Initial
        Dim softKey As Byte() = Nothing
        Dim err_msg As String = ""

        GenarateDemoAPR(context.Request.PhysicalApplicationPath, "", "", p.BrandID, p.scheme.GUID, serverLic.autoprovURL, p.schemeParams, softKey, err_msg)

        ' The APR counts as good only when there is no error text and the soft key is non-empty.
        ' Otherwise the status stays Initial.
        If err_msg = "" And Not softKey Is Nothing AndAlso softKey.Length > 0 Then err_status = ResponseStatus.StatusOK_SecRes

        r.Error = err_msg
        r.ResponseStatus = err_status
        ' This gives the enum member's name as text, for example "StatusOK_SecRes" for a good
        ' result, next to its numeric status.
        r.ResponseStatusString = System.Enum.GetName(GetType(ResponseStatus), err_status)

        If Not softKey Is Nothing AndAlso softKey.Length > 0 Then
            ' The Base64 output has no line breaks. The API XML is attached only when there is a
            ' key to validate.
            r.LicenseKey = Convert.ToBase64String(softKey, Base64FormattingOptions.None)
            r.SoftphoneAPI = BuildXmlSoftphoneApi(p.SessionID, SoftphoneApiResponses.ValidateKey, True, True)
        End If

        ResponseJSonObject(r)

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
