Imports AutoprovLibs

''' <summary>
''' The site's application class: loads the server licence, the profiles and the poll data into
''' Application state, and serves the URLs that have no page class.
''' </summary>
Public Class Global_asax
    Inherits HttpApplication

    Sub Application_Start(sender As Object, e As EventArgs)
        Application("AppVarName_License") = ServerLicense.ReadLicense(Consts.g_WC_LICENCE_DATA_PATH)
        Application("AppVarName_PollData") = Queries2.Poll.GetPollData()
        HelpersAutoprov.Application.SetApplicationGlobalVariable("AppVarName_Profiles", True)
    End Sub

    Sub Application_BeginRequest(sender As Object, e As EventArgs)
        Select Case Request.AppRelativeCurrentExecutionFilePath.ToLowerInvariant()
            Case "~/poll.aspx", "~/poll2.aspx" : Global_pages.Poll.ResponsePage()
            Case "~/message.aspx" : Global_pages.Message.ResponsePage()
            Case "~/phonecall.aspx" : Global_pages.PhoneCall.ResponsePage()
            Case "~/quickvalidation.aspx" : global_quickvalidation.ResponsePage()
            Case "~/webphoneapi.aspx" : Global_WebPhoneAPI.Handler.HandleRequest()
            Case Else : Return
        End Select
        CompleteRequest()
    End Sub
End Class
