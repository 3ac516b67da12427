' Posts one P2P_EnableEncryption admin request when the button control initializes, using fixed
' customer, invoice and article GUIDs. A fresh session ID is put into the target URL and is also
' passed to both serialization and deserialization, so request and response are processed with the
' same value. A failed call is written to the page trace, and nothing further happens.
Imports System.Net

Public Class dev_dev_RequestFromObnorel

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' String.Format below fills {0} with the session ID and {1} with the numeric request type. If
    ''' this setting is missing, the value is Nothing and String.Format throws
    ''' ArgumentNullException.
    ''' </summary>
    ReadOnly pServiceURL As String = System.Configuration.ConfigurationManager.AppSettings("OBNOREL_ADMIN_URL")

    Const pCustomerGUID As String = "7fec1696b10d4e4391bb32060342e503"
    Const pInvoiceGUID As String = "ffc1834ef0174e3ba23576244723d54a"
    Const pArticleGUID As String = "fe453616bacd4dab9f45f42b59ea6e4f"


    ''' <summary>
    ''' Init fires on every request that builds the control, not only when the button is clicked.
    ''' </summary>
    Private Sub btn_request_Init(sender As Object, e As EventArgs) Handles btn_request.Init
        Dim cfg = AutoprovLibs.v2.Config.GetConfig(True, 0)


        Dim pSessionID = HelpersObnorelPublic.Common.NewGUID(32)
        ' The enum is converted with CInt so the URL carries its number rather than its name.
        Dim uri = String.Format(pServiceURL, pSessionID, CInt(AutoprovSharedLibs.Structures.ObnorelAdmin.Request.RequestType.P2P_EnableEncryption))


        Dim requ As New AutoprovSharedLibs.Structures.ObnorelAdmin.Request.RequestEnableP2PEncryption()
        requ.TimeStamp = Now()
        requ.RequestType = AutoprovSharedLibs.Structures.ObnorelAdmin.Request.RequestType.P2P_EnableEncryption
        requ.CustomerGUID = pCustomerGUID
        requ.InvoiceGUID = pInvoiceGUID
        requ.ArticleGUID = pArticleGUID


        Dim data = HelpersObnorelPublic.Data.SerializeObject(requ, True, pSessionID)

        Dim response As Byte() = Nothing
        Dim responseCode As HttpStatusCode = HttpStatusCode.OK
        Dim exp As Exception = Nothing
        HelpersObnorelPublic.HTTP.RequestPostFromURL(uri, data, 60, response, responseCode, exp)

        ' A 404 fails on the upper bound, and a 2xx reply without a body fails on the Nothing
        ' check.
        If exp IsNot Nothing OrElse CInt(responseCode) < 200 OrElse CInt(responseCode) >= 300 OrElse response Is Nothing Then
            Me.Trace.Warn("RequestFromObnorel", String.Format("Request failed with status {0}.", responseCode), exp)
            Return
        End If

        Dim objResp = HelpersObnorelPublic.Data.DeserializeObject(Of AutoprovSharedLibs.Structures.ObnorelAdmin.Response.ResponseEnableP2PEncryption)(response, True, pSessionID)
    End Sub

End Class
