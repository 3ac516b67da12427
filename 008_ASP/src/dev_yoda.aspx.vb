' Decodes encrypted key/value payloads into small property-bag classes. The QueryString
' constructor reads sessionid, str and chk from the live request. It decrypts chk with a fixed key
' and str with the session ID, parses them with ';' separators, and falls back to a Base64 decode
' of str when no aid is found. The Init handler runs a similar chain on a hard-coded sample
' through the NinjaTools COM class, swapping ';' for '&' before parsing, and then constructs
' QueryString to repeat the work on real input.
Imports System.Text
Imports System.Web


Public Class dev_dev_yoda

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Parse target for the decrypted str and str64 payloads in the Init handler.
    ''' </summary>
    Private Class qsParams
        Public Property aid As String
        Public Property licid As String
        Public Property prevlicid As String
        Public Property lcid As String
        Public Property tagstr As String
        Public Property vid As String
        Public Property winuser As String
        Public Property localip As String

        Public Property user As String
    End Class

    Private Class qsParamsChk
        Public Property tagstr As String
        Public Property cu As String
    End Class


    Private Class QueryString
        Private Class qsParamsStr
            Public Property aid As String
            Public Property licid As String
            Public Property prevlicid As String
            Public Property lcid As String
            Public Property tagstr As String
            Public Property vid As String
            Public Property winuser As String
            Public Property localip As String
            Public Property user As String
        End Class

        Private Class qsParamsChk
            Public Property tagstr As String
            Public Property cu As String
        End Class
        Public Sub New()
            ' CType throws InvalidCastException if the Application entry holds another type.
            ' Nothing passes through.
            Dim lic = CType(HttpContext.Current.Application("AppVarName_License"), AutoprovLibs.ServerLicense.Lic)

            Dim req As HttpRequest = HttpContext.Current.Request
            ' The request indexer checks query string, form, cookies and server variables. An
            ' absent name yields Nothing.
            Dim sessionid As String = req("sessionid")
            Dim str As String = req("str")
            Dim chk As String = req("chk")

            Try
                ' UrlDecode turns '+' into a space, so Replace restores the '+' characters of the
                ' ciphertext. If decryption throws, chk keeps its raw value.
                chk = HelpersAutoprov.HelpersNinjaTools.DecryptString(Replace(HttpUtility.UrlDecode(chk, System.Text.Encoding.UTF8), " ", "+"), "YOUR_ENCRYPTION_KEY")
            Catch ex As Exception

            End Try


            Try
                ' Decrypting with sessionid means the sender must have encrypted str with that
                ' same session ID.
                str = HelpersAutoprov.HelpersNinjaTools.DecryptString(Replace(HttpUtility.UrlDecode(str, System.Text.Encoding.UTF8), " ", "+"), sessionid)
            Catch ex As Exception

            End Try

            Dim obj = HelpersObnorelPublic.Data.QueryStringToObject(Of qsParamsStr)(str, ";")
            Dim objchk = HelpersObnorelPublic.Data.QueryStringToObject(Of qsParamsChk)(chk, ";")

            ' An empty aid is taken to mean str was Base64 text, so it is decoded and parsed
            ' again.
            If String.IsNullOrEmpty(obj.aid) Then
                str = HelpersObnorelPublic.Common.Base64Decode(str, HelpersObnorelPublic.Common.Base64Coding.URL_XML)
                obj = HelpersObnorelPublic.Data.QueryStringToObject(Of qsParamsStr)(str, ";")
            End If


        End Sub


    End Class
    Private Sub dev_dev_yoda_Init(sender As Object, e As EventArgs) Handles Me.Init
        Dim chk As String

        ' The sample has str64, chk and sessionid but no str key, so strnormal below is Nothing.
        Dim str = "str64=Cf5Z73YiCO5kuzqluDQ62gRaCimmu00l4d44PwYUfPtkgNp32rUonnSMyVesQb6Gg7ta/KUmQ7rSdFEvsxHWDlSZAu6KUfP2mxu4VmJ16JfebGC15LFySPKPWh1oIs5JCrwppMVDqBZOU3RKlR9OiWIFul6yperm52M4T5FWfmJmiDRjpH4qDra/4xArjg8F0WyyDRhswSzGM9TonMyyupRxfwHb0RZm3prl2Y1YP4E/55eG%2BoKgMszwdB9D9%2Bel5jNeDV7LiXDelaHuabyyYBZkNMh2urz3NDoAOjVEGGRMrdgfjjzeZY6CF68a19VsfgTVNw==&chk=%2BLfVrmMXegbxpwDJeb2po8QP9YJ1jJQDX9b1s4GseB2qwjostL2yrdQyaQ7QPH7cUQ8=&sessionid=58738390"
        Dim col = HttpUtility.ParseQueryString(str)


        Dim _ninjatools = New NinjaTools.NinjaComToolsClass()
        Dim key As String = "YOUR_ENCRYPTION_KEY"
        chk = col("chk")
        Dim sessionid As String = col("sessionid")
        Dim strnormal As String = col("str")
        Dim str64 As String = col("str64")


        ' chk uses the fixed key, while the str values use sessionid. ';' becomes '&' to match the
        ' parse separator below.
        chk = Replace(_ninjatools.DecryptString(Replace(HttpUtility.UrlDecode(chk, System.Text.Encoding.UTF8), " ", "+"), key), ";", "&")
        strnormal = Replace(_ninjatools.DecryptString(Replace(HttpUtility.UrlDecode(strnormal, System.Text.Encoding.UTF8), " ", "+"), sessionid), ";", "&")
        ' str64 goes through two layers: decryption with sessionid, then a URL_XML Base64 decode.
        str64 = _ninjatools.DecryptString(Replace(HttpUtility.UrlDecode(str64, System.Text.Encoding.UTF8), " ", "+"), sessionid)
        str64 = Replace(HelpersObnorelPublic.Common.Base64Decode(str64, HelpersObnorelPublic.Common.Base64Coding.URL_XML), ";", "&")


        Dim objNormal = HelpersObnorelPublic.Data.QueryStringToObject(Of qsParams)(strnormal, "&")
        Dim obj64 = HelpersObnorelPublic.Data.QueryStringToObject(Of qsParams)(str64, "&")
        Dim objchk = HelpersObnorelPublic.Data.QueryStringToObject(Of qsParamsChk)(chk, "&")


        ' Construction runs the decoding chain on the current request's own parameters.
        Dim qs As New QueryString
    End Sub


End Class
