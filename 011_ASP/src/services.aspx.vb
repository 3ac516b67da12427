Imports AutoprovLibs
Imports HelpersObnorelPublic

''' <summary>
''' The services of partners and peer servers: the first query item names the request
''' (services.aspx?&lt;request&gt;&amp;…), which its method answers.
''' </summary>
Public Class services
    Inherits System.Web.UI.Page

    ''' <summary>Kinds of log file; the number is part of the file name (&lt;yyyyMMdd&gt;_&lt;number&gt;_&lt;kind&gt;.log).</summary>
    Public Enum LogFileType
        ''' <summary>
        ''' NotSet is 0, the value an unset variable of this type holds.
        ''' </summary>
        NotSet = 0
        [error] = 1
        poll = 2
        licensecheckpoll = 3
        licensing = 4
        licensesdk = 5
        licenserequest = 6
    End Enum

    ''' <summary>
    ''' Trial length, passed only to the request_license handler.
    ''' </summary>
    Private Const LicensingTrialDays As Integer = 7

    ''' <summary>
    ''' Dispatch happens in Init, the page's earliest event.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim lic As ServerLicense.Lic = Application("AppVarName_License")
        ' QueryString(0) is the value of the first item. In services.aspx?activate_license&x=1
        ' that item has no '=', so its value is 'activate_license'. A name that matches no case
        ' runs nothing.
        Select Case If(Request.QueryString.Count > 0, Request.QueryString(0), "")
            Case "activate_preparing_license" : API_v_1_8.ResponseActivatePreparingLicense(lic.Licensing)
            Case "activate_license" : API_v_1_8.ResponseActivateLicense(lic.Licensing)
            Case "deactivate_license" : API_v_1_8.ResponseDeactivateLicense(lic.Licensing)
            Case "unregister_license" : API_v_1_8.ResponseUnregisterLicense(lic.Licensing)
            Case "unregister_phone_id" : API_v_1_8.ResponseUnregisterPhoneID(lic.Licensing)
            Case "license_phone_id_list" : API_v_1_8.ResponseLicensePhoneIdList(lic.Licensing)
            Case "license_key_list" : API_v_1_8.ResponseLicenseKeyList(lic.Licensing)
            Case "request_license" : PhoneLicensing.ResponseRequestLicense(lic.Licensing.UseInternRequest, LicensingTrialDays)
            Case "LicenseCodeSet" : PhoneLicensingX.ResponseActivationKey(lic.Licensing.UseInternRequest)
            ' Both sync handlers receive the whole licence, plus the raw request body and its
            ' length.
            Case "sync_phone_licenses" : Sync.ManageSync(lic, Request.InputStream, Request.ContentLength)
            Case "license_removal" : Sync.LicenseRemoval(lic, Request.InputStream, Request.ContentLength)
            Case "get_log" : Logging.GetLog()
            Case "import_crm_accounts"
                ' Imports accounts from the request body, converts the result to XML and writes it
                ' as the response.
                XML.XmlBuilder.XmlResponseToPage(Data.GenericToXML(v2.XmlAccountsImporter.Import(Request.InputStream, Request.ContentLength), ""), True)
        End Select
    End Sub

End Class
