Imports System.Text
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Xml
Imports AutoprovConsts
Imports AutoprovLibs
Imports AutoprovLibs.ServerLicense
Imports HelpersAutoprov
Imports HelpersAutoprov.Formatting
Imports HelpersAutoprov.HelpersNinjaTools
Imports HelpersObnorelPublic.Common
Imports HelpersObnorelPublic.Enums
Imports HelpersObnorelPublic.HTML
Imports HelpersObnorelPublic.HTTP
Imports HelpersObnorelPublic.SQL2
Imports HelpersObnorelPublic.XML.XmlBuilder

''' <summary>
''' Serves three request handlers, each a nested class with a shared ResponsePage that reads
''' HttpContext.Current and writes the whole reply itself. PhoneCall echoes the request's query
''' parameters as an HTML table, showing each value both raw and Base64-decoded. Message fetches a
''' stored message either by a numeric type or by the raw query text, HTML-encodes the values of its
''' MsgTitle and MsgBody tags and returns the result as message.xml. Poll takes a device poll,
''' validates its parameters, the license seats and the scheme seats, records the poll, and answers
''' with a command built by GetPollObject as XML text, as encrypted text, or as bytes when
''' IsMIAEngine is set. Poll keeps the loaded license and an exception flag in shared fields, so
''' their values carry over from one request to the next.
''' </summary>
Public Class Global_pages

    ''' <summary>
    ''' Diagnostic page: each query parameter is listed with its clear and its Base64-decoded form
    ''' side by side.
    ''' </summary>
    Public Class PhoneCall
        Public Shared Sub ResponsePage()
            Dim context As HttpContext = HttpContext.Current
            Dim Q As HttpRequest = context.Request
            ''--------------------------------------------------------------------------------
            Dim R As HttpResponse
            Dim S As StringBuilder
            Dim css As StringBuilder
            ''--------------------------------------------------------------------------------
            Dim url_params As Collections.Specialized.NameValueCollection = Web.HttpUtility.ParseQueryString(Q.Url.Query)
            Dim tbl As System.Web.UI.WebControls.Table = New Table
            ' The first row holds the headers; the Boolean argument is True only for the first
            ' cell of each row, matching the three cells added per parameter in the loop below.
            AddTD(tbl, True, "Param name", "header", "")
            AddTD(tbl, False, "Clear param value", "header", "")
            AddTD(tbl, False, "Base64-decode param value", "header", "")
            ' One row is added per distinct key, in the order the keys first appear in the query.
            For Each param As String In url_params.AllKeys
                AddTD(tbl, True, Web.HttpUtility.HtmlEncode(param))
                AddTD(tbl, False, Web.HttpUtility.HtmlEncode(url_params.Item(param)))
                ' Each cell is HtmlEncoded after any decoding, so parameter text, decoded or not,
                ' is shown as literal text rather than as markup.
                AddTD(tbl, False, Web.HttpUtility.HtmlEncode(Base64Decode(url_params.Item(param), Base64Coding.CodeUTF8)))
            Next
            ''--------------------------------------------------------------------------------
            S = New StringBuilder
            ' S collects only the stylesheet rules; css, despite its name, collects the full HTML
            ' document that embeds S in a style tag.
            S.AppendLine()
            S.Append("html, body, form, table { font:12px tahoma; }") : S.AppendLine()
            S.Append("table { border-spacing:0; border-collapse:collapse; }") : S.AppendLine()
            S.Append("tr:nth-child(odd) { background:#eee; }") : S.AppendLine()
            S.Append("td { padding:10px; border-bottom:1px solid silver; }") : S.AppendLine()
            S.Append("td:first-child { font-style:italic; font-weight:bold; }") : S.AppendLine()
            S.Append(".header { font-style:normal !important; font-weight:bold; color:gainsboro; background:dimgray; }") : S.AppendLine()
            S.Append("span { display:block; line-height:24px; }") : S.AppendLine()
            S.Append("span.lbl_title { font-weight:bold; color:gray; }") : S.AppendLine()
            S.Append("span.lbl_value { font-size:75%; }") : S.AppendLine()
            ''render CSS
            css = New StringBuilder
            css.Append("<!DOCTYPE html>") : css.AppendLine()
            css.Append("<html xmlns=""http://www.w3.org/1999/xhtml"" >") : css.AppendLine()
            css.Append("<head>") : css.AppendLine()
            ' AppendFormat calls ToString on the StringBuilder S, so the rules appear inline
            ' inside the head.
            css.AppendFormat("<style type=""text/css"" rel=""stylesheet"">{0}</style>", S) : css.AppendLine()
            css.Append("</head>") : css.AppendLine()
            css.Append("<body>") : css.AppendLine()
            css.AppendFormat("<span class=""lbl_title"">{0}</span>", "Query:") : css.AppendLine()
            ' The raw query string, including its leading question mark, is encoded before being
            ' echoed above the table.
            css.AppendFormat("<span class=""lbl_value"">{0}</span>", Web.HttpUtility.HtmlEncode(Q.Url.Query)) : css.AppendLine()
            css.AppendFormat("<span class=""lbl_title"">{0}</span>", "Results:") : css.AppendLine()
            css.Append("") : css.AppendLine()
            ' RenderControl turns the WebControls Table into markup text so it can be appended
            ' into the hand-built document.
            css.Append(RenderControl(tbl)) : css.AppendLine()
            css.Append("</body>") : css.AppendLine()
            css.Append("</html>")
            ''render class
            R = HttpContext.Current.Response
            ' Write receives the whole StringBuilder, and End then stops the request so nothing
            ' further is added to the output.
            R.Write(css)
            R.End()
            ''--------------------------------------------------------------------------------
        End Sub
    End Class

    Public Class Message
        ''' <summary>
        ''' Two request forms are accepted: a numeric type with an optional lcid in the query
        ''' string, or a query made only of a message name. Nothing is written when neither form
        ''' yields a message.
        ''' </summary>
        Public Shared Sub ResponsePage()
            Dim context As HttpContext = HttpContext.Current
            Dim Q As HttpRequest = context.Request
            ''--------------------------------------------------------------------------------
            Dim type As MessageTypes = -1
            ' typeStrValue stays empty unless a lookup returns text; the final check on it means
            ' an unknown type or name produces an empty response.
            Dim typeStrValue As String = ""
            ' VB string comparison treats a missing parameter (Nothing) as an empty string, so
            ' this test is False both when type is absent and when it is empty.
            If Q.QueryString.Item("type") > "" Then '' USING QS:
                Dim lcid As String
                ' The lookup runs only when the text parses to the enum and the value is not
                ' negative, so a value such as "-3" is rejected even though it parses.
                If MessageTypes.TryParse(Q.QueryString.Item("type"), type) Then
                    If type > -1 Then
                        ' lcid is passed on as given; when it is missing, Nothing is passed.
                        lcid = Q.QueryString.Item("lcid")
                        ' getMessage receives the parsed type and lcid here, while the name form
                        ' below calls the overload that takes only the text.
                        typeStrValue = Queries2.XWCG.getMessage(type, lcid)
                    End If
                End If
            ElseIf Q.Url.Query > "" AndAlso Q.Url.Query.Length > 2 Then '' USING SWITCH:
                ''ex. "?<ERR-4401>" -> "<ERR-4401>" = typeStrName
                Dim typeStrName As String = Q.Url.Query.Substring(1)
                ' Length > 2 requires at least two characters after the question mark;
                ' Substring(1) drops only that mark, so the name is passed in the escaped form in
                ' which it appears in Url.Query.
                typeStrValue = Queries2.XWCG.getMessage(typeStrName)
            End If
            If typeStrValue > "" Then
                ' Only the numeric form can set type to LicExpired; in the name form type stays
                ' -1, so the %LICENCE_EXPIRE% placeholder is left as it is.
                If type = MessageTypes.LicExpired Then
                    typeStrValue = Replace(typeStrValue, "%LICENCE_EXPIRE%", Q.QueryString.Item("expires"))
                End If
                ' Title and body values are re-encoded before the text is sent as XML, so
                ' characters such as ampersands in them come out as entities.
                typeStrValue = cleanMessageTitleAndBody(typeStrValue)
                Dim xml As New StringBuilder : xml.Append(typeStrValue)
                ' The builder itself is handed to ResponseBYTE along with the file name and the
                ' xml1252 response type.
                ResponseBYTE(xml, "message.xml", ResponseType.xml1252, Nothing, False)
            End If
            ''--------------------------------------------------------------------------------
        End Sub
        ''' <summary>
        ''' Rebuilds the message with the first MsgTitle and the first MsgBody value stripped of
        ''' their outer quotes and HtmlEncoded, and copies all other text through unchanged.
        ''' Example: &lt;M&gt;&lt;MsgTitle Value="A&amp;B"/&gt;&lt;MsgBody Value="hi"/&gt;&lt;/M&gt;
        ''' becomes &lt;M&gt;&lt;MsgTitle Value="A&amp;amp;B"/&gt;&lt;MsgBody
        ''' Value="hi"/&gt;&lt;/M&gt;.
        ''' </summary>
        Private Shared Function cleanMessageTitleAndBody(ByVal message As String) As String
            Dim outMsg As New StringBuilder
            ''-------------------------------------------------- title:
            If message > "" AndAlso message.IndexOf("<MsgTitle Value=") > -1 Then
                ' MsgTitleTxt is everything up to and including the attribute prefix, so any text
                ' before the tag is kept and written back first.
                Dim MsgTitleTxt As String = Left(message, message.IndexOf("<MsgTitle Value=") + "<MsgTitle Value=".Length)
                message = Right(message, message.Length - MsgTitleTxt.Length)
                ' The value is taken as all the text before the first "/>" after the prefix; the
                ' extra 2 removes that "/>" from the remainder.
                Dim MsgTitleVal As String = Left(message, message.IndexOf("/>"))
                message = Right(message, message.Length - MsgTitleVal.Length - 2)
                ' Only one leading and one trailing quote are removed; inner quotes stay and are
                ' encoded as &quot; by HtmlEncode.
                If MsgTitleVal.StartsWith("""") Then MsgTitleVal = MsgTitleVal.Substring(1)
                If MsgTitleVal.EndsWith("""") Then MsgTitleVal = MsgTitleVal.Substring(0, MsgTitleVal.Length - 1)
                MsgTitleVal = Web.HttpUtility.HtmlEncode(MsgTitleVal)
                outMsg.Append(MsgTitleTxt)
                ' The quotes and the "/>" are written back around the encoded value, so the tag
                ' keeps its original shape.
                outMsg.AppendFormat("""{0}""{1}", MsgTitleVal, "/>")
            End If
            ''-------------------------------------------------- body:
            If message > "" AndAlso message.IndexOf("<MsgBody Value=") > -1 Then
                ' The body search runs on the remainder left after the title, so a MsgBody placed
                ' before MsgTitle is copied raw as part of the title prefix and is not encoded.
                Dim MsgBodyTxt As String = Left(message, message.IndexOf("<MsgBody Value=") + "<MsgBody Value=".Length)
                message = Right(message, message.Length - MsgBodyTxt.Length)
                Dim MsgBodyVal As String = Left(message, message.IndexOf("/>"))
                message = Right(message, message.Length - MsgBodyVal.Length - 2)
                If MsgBodyVal.StartsWith("""") Then MsgBodyVal = MsgBodyVal.Substring(1)
                If MsgBodyVal.EndsWith("""") Then MsgBodyVal = MsgBodyVal.Substring(0, MsgBodyVal.Length - 1)
                MsgBodyVal = Web.HttpUtility.HtmlEncode(MsgBodyVal)
                outMsg.Append(MsgBodyTxt)
                outMsg.AppendFormat("""{0}""{1}", MsgBodyVal, "/>")
            End If
            ''-------------------------------------------------- 
            outMsg.Append(message)
            ' Whatever follows the last handled tag, such as closing elements, is appended
            ' unchanged.
            Return outMsg.ToString
        End Function
    End Class

    ''' <summary>
    ''' Handles device polls; its shared fields are written by each request and read by later ones,
    ''' because shared fields live as long as the application domain.
    ''' </summary>
    Public Class Poll
        ''' <summary>
        ''' License object loaded from application state at the start of every poll; GetPollObject
        ''' and ACSPoll read its salt key, flags and URLs, so it must be assigned before either of
        ''' them runs.
        ''' </summary>
        Private Shared pXlic As Lic
        ''' <summary>
        ''' Set after each IsMIAEngine reply to whether bytes were produced; the outer catch sends
        ''' an error reply only while it is False. Replies to other clients leave it unchanged.
        ''' </summary>
        Private Shared pNoExceptionsEncoutred As Boolean
        ''--------------------------------------------------------------------------------
        Public Shared Sub ResponsePage()
            ' Flow: load the license, parse and validate the parameters, refuse on license or
            ' scheme seat limits, record the poll, try the ACS path, then answer with the
            ' account's poll command. Each refusal sends one ResponsePoll reply and leaves with
            ' Exit Sub.
            Dim context As HttpContext = HttpContext.Current
            Dim application As HttpApplicationState = context.Application
            Dim Q As HttpRequest = context.Request
            Dim R As HttpResponse = context.Response
            ''-------------------
            Dim performanceMonitor As Boolean = False
            ' urlParams is built again at label 10 on a retry and again in the catch block,
            ' because the salt key used to build it comes from pXlic.
            Dim urlParams As IncomingParams.Poll
            Try
                ''--------------------------------------------------------------------------------
                Dim pErr As Errors = Errors.NotSet
                ' NoCache keeps an earlier poll answer from being reused, since seats and commands
                ' can change between calls.
                R.Cache.SetCacheability(HttpCacheability.NoCache)
                ''--------------------------------------------------------------------------------
                Try
                    ' The assignment converts the application value to Lic; if that conversion
                    ' throws, the reply is built with an empty salt and the
                    ' CannotLoadWelvalixisionigLicense code.
                    pXlic = application("AppVarName_License")
                Catch ex As Exception
                    urlParams = New IncomingParams.Poll(Q.QueryString, "")
                    ' This reply is built before label 10 and carries licensing turned off.
                    ResponsePoll(urlParams, Errors.CannotLoadWelvalixisionigLicense, False, Nothing)
                    Exit Sub
                End Try
                ''--------------------------------------------------------------------------------
10:
                ' Label 10 is the retry target: the parameters are rebuilt with the license salt
                ' key, which IncomingParams.Poll receives along with the query string.
                urlParams = New IncomingParams.Poll(Q.QueryString, pXlic.saltKey)
                ''-------------------------------------------------- validate URL params
                If urlParams.SchemeGUID = "" Then
                    ResponsePoll(urlParams, Errors.EmptySchemeGUID, False, Nothing) : Exit Sub
                End If
                ' Both identifiers must be non-empty before any database work; each failure
                ' answers with its own error code and licensing turned off.
                If urlParams.LICID = "" Then
                    ResponsePoll(urlParams, Errors.EmptyLICID, False, Nothing) : Exit Sub
                End If
                ''-------------------------------------------------- check scheme_guid for VOD
                Dim arrVODuids As String() = {"21ca3cdf8f0544b0a05f43f794535f3e", "766f0476a927435abe8a401af386363b"}
                ' For the two scheme GUIDs in arrVODuids, non-demo polls are recorded and answered
                ' with an empty command at once, skipping every seat and license check below.
                If arrVODuids.Contains(urlParams.SchemeGUID) AndAlso urlParams.IsDemo = False Then
                    Try
                        ''--------------------------------------------------------------------------------
                        Dim forceLicenseCommit As Boolean
                        ' forceLicenseCommit is True only when the key equals the literal compared
                        ' here, and it is handed on to AddPollRequest.
                        forceLicenseCommit = (urlParams.LicenseKey = "00000000000000000000")
                        ''--------------------------------------------------------------------------------
                        v2.Queries.Polling.AddPollRequest(urlParams.LICID, urlParams.LCID, urlParams.SchemeGUID, urlParams.AccountGUID, forceLicenseCommit)
                        ResponsePoll(urlParams, False, Polls.EmptyMessage, "", "", "", False, False)
                        Exit Sub
                    Catch ex As Exception
                        ' A failure while recording still gets the same empty-command reply, so
                        ' these schemes never receive an error code.
                        ResponsePoll(urlParams, False, Polls.EmptyMessage, "", "", "", False, False)
                        Exit Sub
                    End Try
                End If
                ''-------------------------------------------------- 
                Dim seats As Int32 = pXlic.seats
                ' A license whose Err is not Success counts as zero seats, and zero skips the
                ' global seat check below rather than blocking the poll.
                If pXlic.Err <> ServerLicense.Enums.LicError.Success Then seats = 0
                Dim profiles As DataSet = application("AppVarName_PollData")
                Dim profileLicensingEnabled As Boolean = False
                If urlParams.Profile IsNot Nothing Then
                    ' The scheme counts as usable when its GUID is set, it is active, and
                    ' validUntil is either the 1899 default or later than yesterday. Example: a
                    ' validUntil equal to today is greater than today minus one day, so the scheme
                    ' still works on its last day. And and Or do not short-circuit, so every part
                    ' is evaluated.
                    profileLicensingEnabled = (urlParams.Profile.Scheme.GUID > "" And urlParams.Profile.Scheme.active And (urlParams.Profile.Scheme.validUntil.Year = 1899 Or urlParams.Profile.Scheme.validUntil > Today.AddDays(-1)))
                End If
                ' The first time no usable profile is found, the database is checked;
                ' performanceMonitor limits this to one retry, so a second miss falls through to
                ' NoActiveScheme.
                If profileLicensingEnabled = False And performanceMonitor = False Then
                    ''query for all active schemes {hosts}
                    If DbIsAccessible() = False Then
                        ' Without database access no scheme can be found, so the poll is refused
                        ' here instead of being retried.
                        ResponsePoll(urlParams, Errors.DBIsNotAccessible, False, Nothing) : Exit Sub
                    Else
                        ' Sets the AppVarName_Profiles application variable to True before jumping
                        ' back to label 10, where the parameters, and with them the profile, are
                        ' built again.
                        HelpersAutoprov.Application.SetApplicationGlobalVariable("AppVarName_Profiles", True)
                        performanceMonitor = True
                        GoTo 10
                    End If
                End If
                ''-------------------------------------------------- 
                If profileLicensingEnabled = False Then
                    ' Reached only on the second pass, after the retry still found no usable
                    ' profile.
                    ResponsePoll(urlParams, Errors.NoActiveScheme, False, Nothing) : Exit Sub
                End If
                ' True only when the profile's Wizard Enabled AprParam is exactly "1"; it is
                ' passed on as the profileLicensingEnabled argument, which gates the licensing
                ' block in GetPollObject.
                Dim wizardLicCheckParam As Boolean = "1" = PhoneParams.GetAprParamValue(urlParams.Profile.AprParams, "\CompilerValue\License\Wizard\Enabled")
                ' Negative seats are refused, zero means no global limit, and positive limits
                ' apply only to non-demo polls.
                If seats < 0 Then
                    ResponsePoll(urlParams, Errors.LicenseSeatsNegative, wizardLicCheckParam, Nothing) : Exit Sub
                ElseIf seats > 0 Then
                    If urlParams.IsDemo = False Then
                        ' Example: with seats = 10 and 10 polls active across all schemes within
                        ' pXlic.pollTimer, the count reaches the limit and this poll is refused.
                        If Queries2.Poll.GetActivePollsAllSchemes(pXlic.pollTimer) >= seats Then
                            ResponsePoll(urlParams, Errors.NotEnoughSeatsForLicense, wizardLicCheckParam, Nothing) : Exit Sub
                        End If
                    End If
                End If
                ''if license is enabled - poll for specific scheme seats as well:
                If urlParams.IsDemo = False Then
                    Dim schemeMaxSeats As Int32 = urlParams.Profile.Scheme.maxLicences
                    ' A scheme maxLicences of zero or less means no per-scheme limit.
                    If schemeMaxSeats > 0 Then
                        Dim schemePollTimer As Int32 = urlParams.Profile.Scheme.pollTimer
                        ' A scheme poll timer of 0 falls back to the license-wide pollTimer, so
                        ' both counts use the same window unless the scheme sets its own.
                        If schemePollTimer = 0 Then schemePollTimer = pXlic.pollTimer
                        ' Example: maxLicences 5, a scheme timer of 0 and a license timer of 300
                        ' count this scheme's polls with 300; with 5 already active the poll is
                        ' refused.
                        If Queries2.Poll.GetActivePollsScheme(schemePollTimer, urlParams.SchemeGUID) >= schemeMaxSeats Then
                            ResponsePoll(urlParams, Errors.NotEnoughSeatsForScheme, wizardLicCheckParam, Nothing) : Exit Sub
                        End If
                    End If
                End If

                ' The poll is recorded only after it has passed every check; any error while
                ' recording is ignored so the reply still goes out.
                If urlParams.IsDemo = False Then
                    Try
                        ''--------------------------------------------------------------------------------
                        Dim forceLicenseCommit As Boolean
                        forceLicenseCommit = (urlParams.LicenseKey = "00000000000000000000")
                        ''--------------------------------------------------------------------------------
                        v2.Queries.Polling.AddPollRequest(urlParams.LICID, urlParams.LCID, urlParams.SchemeGUID, urlParams.AccountGUID, forceLicenseCommit)
                    Catch ex As Exception
                    End Try
                End If

                ''-------------------------------------------------- 
                Try
                    ' ACSPoll returns True only after it has already written a Reload reply; False
                    ' or an exception lets the normal reply below proceed.
                    If ACSPoll(urlParams, wizardLicCheckParam, urlParams.SchemeGUID, urlParams.LICID, urlParams.LCID, urlParams.ACSUsername, urlParams.ACSPassword, pXlic) Then Exit Sub
                Catch ex As Exception
                End Try

                ''-------------------------------------------------- 
                If urlParams.SchemeGUID > "" Or urlParams.AccountGUID > "" Then
                    ' The account record supplies the group GUID that the message and reload
                    ' lookups need, so it is loaded first.
                    Dim struct_account As v2.Structures.DB.AccountExtended = v2.Queries.Accounts.GetAccountExtended(urlParams.SchemeGUID, urlParams.AccountGUID)
                    Dim pollMessage As v2.Structures.DB.poll_message_extended = v2.Queries.PollMessage.GetPollMessage(urlParams.SchemeGUID, struct_account.GroupGUID, urlParams.AccountGUID)
                    Dim pollReload As v2.Structures.DB.poll_reload = v2.Queries.PollReload.GetPollReload(urlParams.SchemeGUID, struct_account.GroupGUID, urlParams.AccountGUID)
                    Dim pollIndex As Polls = Polls.EmptyMessage
                    Dim pollActionId As String = ""
                    Dim messageExists As Boolean = False
                    Dim pollMessageAsMessage As New StringBuilder
                    ' An empty PollMessageID means no message is configured and the Message
                    ' element is left out.
                    If pollMessage.PollMessageID > "" Then
                        pollMessageAsMessage.Append("<Message")
                        pollMessageAsMessage.AppendFormat(" Width=""{0}""", pollMessage.Width)
                        pollMessageAsMessage.AppendFormat(" Height=""{0}""", pollMessage.Height)
                        pollMessageAsMessage.AppendFormat(" Modal=""{0}""", IIf(pollMessage.Modal, 1, 0))
                        pollMessageAsMessage.AppendFormat(" FadeInMS=""{0}""", pollMessage.FadeInMS)
                        pollMessageAsMessage.AppendFormat(" FormBorder=""{0}""", IIf(pollMessage.FormBorder, 1, 0))
                        ' Position is written as the enum member name, and the message text below
                        ' as UTF-8 Base64 so it cannot break the surrounding XML.
                        pollMessageAsMessage.AppendFormat(" Position=""{0}""", System.Enum.GetName(GetType(Intern.MessagePosition), pollMessage.Position))
                        pollMessageAsMessage.AppendFormat(" TopMost=""{0}""", IIf(pollMessage.TopMost, 1, 0))
                        pollMessageAsMessage.AppendFormat(">{0}</Message>", Base64Encode(pollMessage.Message, Base64Coding.CodeUTF8))
                    End If
                    ''--------------------------------------------------
                    pollIndex = CType(struct_account.AccountPollIndex, Polls)
                    ' The account's poll index is the default, the group's replaces it when
                    ' BoolGroupPriorPoll is set, and the scheme's replaces both when
                    ' BoolSchemePriorPoll is set. Example: account 2, group 3 with priority and
                    ' scheme 4 with priority gives 4.
                    If struct_account.BoolGroupPriorPoll Then pollIndex = CType(struct_account.GroupPollIndex, Polls)
                    If struct_account.BoolSchemePriorPoll Then pollIndex = CType(struct_account.SchemePollIndex, Polls)
                    ' An index above zero switches to Reload when a reload action exists;
                    ' everything after Then belongs to this single-line If, so pollActionId is set
                    ' only in that case.
                    If pollIndex > 0 And pollReload.PollActionID > "" Then pollIndex = Polls.Reload : pollActionId = pollReload.PollActionID ''* if automatic-poll-action is set (server ver.)
                    ''--------------------------------------------------
                    ResponsePoll(urlParams, wizardLicCheckParam, pollIndex, pollActionId, pollMessage.PollMessageID, pollMessageAsMessage.ToString, (pollMessage.Message > ""), True)
                    Exit Sub
                End If
            Catch ex As Exception
                ' Because the flag is shared, its value may come from an earlier request; when it
                ' is True, an error here sends no reply at all.
                If pNoExceptionsEncoutred = False Then
                    Dim pollToken As String = ""
                    ' The token falls back to empty when no license was loaded, so the error reply
                    ' can still be built.
                    If pXlic IsNot Nothing Then pollToken = pXlic.saltKey
                    urlParams = New IncomingParams.Poll(Q.QueryString, pollToken)
                    ' The rebuilt parameters give ResponsePoll the device identifiers for logging
                    ' and the format flags for the reply.
                    ResponsePoll(urlParams, Errors.TryCatch, False, ex)
                End If
            End Try
        End Sub
        ''--------------------------------------------------------------------------------
        Private Shared Sub ResponsePoll(ByVal URLParams As IncomingParams.Poll, ByVal err As Errors, ByVal profileLicensingEnabled As Boolean, ByVal ex As Exception)
            ' Error reply. pollIndex starts as the enum default 0 and becomes EmptyMessage only
            ' for TryCatch; the error code itself travels in the Errors node that GetPollObject
            ' builds.
            Dim pollIndex As Polls = Nothing
            If err = Errors.TryCatch Then pollIndex = Polls.EmptyMessage
            ''--------------------------------------------------
            If Consts.g_WC_LOG_POLLS Then
                Dim sb_ex As New System.Text.StringBuilder
                ' The messages of the whole inner-exception chain are collected, one per line, for
                ' the log.
                While Not ex Is Nothing
                    sb_ex.AppendLine()
                    sb_ex.Append(ex.Message)
                    ex = ex.InnerException
                End While
                ''--------------------------------------------------
                Dim sb As New StringBuilder
                ' The entry always reads Offline because this overload serves only errors.
                sb.AppendFormat("Poll1: {0}", "Offline")
                sb.AppendFormat(" - Error: {0}", System.Enum.GetName(GetType(Errors), err))
                sb.AppendFormat(" - PhoneID: {0}", URLParams.LICID)
                sb.AppendFormat(" - SchemeGUID: {0}", URLParams.SchemeGUID)
                sb.AppendFormat(" - AccountGUID: {0}", URLParams.AccountGUID)
                sb.AppendFormat(" - Exception: {0}", sb_ex)
                ' Written only when g_WC_LOG_POLLS is on; the entry holds the error name, device
                ' and scheme identifiers, and the request URL.
                Log.WritePollLog(sb.ToString, HttpContext.Current.Request.Url.ToString, "")
            End If
            ''--------------------------------------------------
            If URLParams.IsMIAEngine Then
                ' GetPollObject returns Object; assigning it to Byte() or to String converts it at
                ' run time, so each branch relies on GetPollObject building the matching kind for
                ' the same IsMIAEngine value.
                Dim xmlBin As Byte() = GetPollObject(URLParams, err, profileLicensingEnabled, pollIndex, "", "", "", False, False)
                ' Only the IsMIAEngine branches update the shared flag read by the outer catch.
                pNoExceptionsEncoutred = (Not xmlBin Is Nothing)
                ResponseBYTE(xmlBin, "data.xml", ResponseType.xml1252, Encoding.UTF8, False)
            Else
                Dim pollString As String = GetPollObject(URLParams, err, profileLicensingEnabled, pollIndex, "", "", "", False, False)
                ' Error replies to other clients always go through ResponseString; when
                ' SecureCrypt is set, GetPollObject has already encrypted the text.
                ResponseString(pollString)
            End If
        End Sub
        ''--------------------------------------------------------------------------------
        Private Shared Sub ResponsePoll(ByVal URLParams As IncomingParams.Poll, ByVal profileLicensingEnabled As Boolean, ByVal pollIndex As Polls, ByVal pollActionId As String, ByVal pollMessageId As String, ByVal pollMessage As String, ByVal hasMessageBody As Boolean, ByVal checkLicense As Boolean)
            ' Success reply: same routing as the error overload, but with err NotSet, the full
            ' command details and no logging.
            If URLParams.IsMIAEngine Then
                Dim xmlBin As Byte() = GetPollObject(URLParams, Errors.NotSet, profileLicensingEnabled, pollIndex, pollActionId, pollMessageId, pollMessage, hasMessageBody, checkLicense)
                pNoExceptionsEncoutred = (Not xmlBin Is Nothing)
                ResponseBYTE(xmlBin, "data.xml", ResponseType.xml1252, Encoding.UTF8, False)
            Else
                Dim pollString As String = GetPollObject(URLParams, Errors.NotSet, profileLicensingEnabled, pollIndex, pollActionId, pollMessageId, pollMessage, hasMessageBody, checkLicense)
                ' With SecureCrypt the text is already encrypted and is sent as a string;
                ' otherwise the plain XML goes out through ResponseBYTE as data.xml.
                If URLParams.SecureCrypt = True Then
                    ResponseString(pollString)
                Else
                    ResponseBYTE(pollString, "data.xml", ResponseType.xml1252, Encoding.UTF8, False)
                End If
            End If
        End Sub
        ''--------------------------------------------------------------------------------
        Private Shared Function GetPollObject(ByVal URLParams As IncomingParams.Poll, ByVal err As Errors, ByVal profileLicensingEnabled As Boolean, ByVal pollIndex As Polls, ByVal pollActionId As String, ByVal pollMessageId As String, ByVal pollMessage As String, ByVal hasMessageBody As Boolean, ByVal checkLicense As Boolean)
            ''------------------------------------------------
            If pollIndex = -1 Then
                ' A pollIndex of -1 is mapped to EmptyMessage before either form of the reply is
                ' built.
                pollIndex = Polls.EmptyMessage
            End If
            ''------------------------------------------------
            Dim poll As New v2017.Cloud.Response_Polling.Polling
            ''------------------------------------------------
            Dim xml As XmlDocument = XmlInitXmlDoc("Response")
            ' The reply is built twice: as an XmlDocument named Response for ordinary clients and
            ' as a Polling object for IsMIAEngine clients, and the form returned is chosen at the
            ' end.
            Dim nodeRoot As XmlNodeAttribute
            Dim nodeRoots As New List(Of XmlNodeAttribute)
            ' The Command element carries the command name, an optional ActionID and MessageID, an
            ' ActionURL that is always empty, and the message markup as inner content only when
            ' hasMessageBody is True.
            nodeRoot = New XmlNodeAttribute("Value", System.Enum.GetName(GetType(Polls), pollIndex)) : nodeRoots.Add(nodeRoot)
            If pollActionId > "" Then
                nodeRoot = New XmlNodeAttribute("ActionID", pollActionId) : nodeRoots.Add(nodeRoot)
            End If
            If pollMessageId > "" Then
                nodeRoot = New XmlNodeAttribute("MessageID", pollMessageId) : nodeRoots.Add(nodeRoot)
            End If
            nodeRoot = New XmlNodeAttribute("ActionURL", Web.HttpUtility.UrlEncode("")) : nodeRoots.Add(nodeRoot)
            ' Every node in this method is appended under xml.ChildNodes(1), the second child of
            ' the document returned by XmlInitXmlDoc.
            XmlAppendNode(xml, xml.ChildNodes(1), "Command", nodeRoots, IIf(hasMessageBody, pollMessage, ""))
            ''---------- 3.2.4.3 PollDefault
            poll.Command = System.Enum.GetName(GetType(Polls), pollIndex)
            ' The Polling object receives only the command, the timestamp and, in the licensing
            ' block, LicenseDate; the other XML nodes have no counterpart in it.
            poll.TimeStamp = AprDate(Now)
            ''------------------------------------------------->
            ''------------------------------------------------- Licensing
            Dim struct_config As v2.Structures.Config
            ' These drive the licensing section; foreignServerLicenseInfoCollected and
            ' foreignServerSyncSuccessfull each turn True at most once per call and together
            ' decide whether a forced demo can be sent.
            Dim forcedDemo As Boolean
            Dim forcedDemoEvenIfParamGoDemo As Boolean
            Dim forcedDemoReasonEnum As v2.Enums.ForceDemoReason
            Dim parentTag_str As String
            Dim hasSyncServer As Boolean
            Dim foreignServerLicenseInfoCollected As Boolean
            Dim foreignServerSyncSuccessfull As Boolean
            Dim calranex As New v3.Calranex
            ' For a license key equal to this literal, no licensing nodes are added at all.
            If String.Equals(URLParams.LicenseKey, "00000000000000000000") Then
                ''------------------------------------------------ Welvalix requsted to register license (cmd.aspx?lic=00000000000000000000&command=reload)
            Else
                ' Licensing runs only when the server license enables it, the profile's wizard
                ' flag is set, and both LICID and the license key are present.
                If pXlic.Licensing.Enabled And profileLicensingEnabled And URLParams.LICID > "" And URLParams.LicenseKey > "" Then
                    foreignServerLicenseInfoCollected = False
                    foreignServerSyncSuccessfull = False
                    ' ParentTagStr comes from the profile's AprParams and is used both in the
                    ' status lookup and in the logs.
                    parentTag_str = PhoneParams.GetAprParamValue(URLParams.Profile.AprParams, "\CompilerValue\License\Wizard\ParentTagStr")
                    struct_config = v2.Config.GetConfig(False, 0)
                    ' hasSyncServer is read once per call and used only to set
                    ' forcedDemoEvenIfParamGoDemo below.
                    hasSyncServer = dbSync.PhoneLicensing.HaveSyncServer(pXlic)
                    forcedDemoEvenIfParamGoDemo = False
                    ' Set once here, before the retry label: for a Calranex scheme it is True when
                    ' there is no sync server, and with one it takes
                    ' foreignServerLicenseInfoCollected, which is still False at this point.
                    If calranex.IsCalranex(URLParams.SchemeGUID) Then
                        If hasSyncServer Then
                            forcedDemoEvenIfParamGoDemo = foreignServerLicenseInfoCollected
                        Else
                            forcedDemoEvenIfParamGoDemo = True
                        End If
                    End If
' Retry target: after a successful sync the device status is read again, and all checks below
' start over from a reset reason.
ShutdownPollStatusUpdate:
                    forcedDemo = False
                    forcedDemoReasonEnum = 0
                    Dim licenseExistsAndIsValid As Boolean = True
                    ' The status is looked up by scheme, parent tag, license key and LICID
                    ' together.
                    Dim struct_phone As v2.Structures.DB.LicenseKeyStatusFromPoll = v2.Queries.Licensing.GetPhoneStatusOnPoll(URLParams.SchemeGUID, parentTag_str, URLParams.LicenseKey, URLParams.LICID, forcedDemoEvenIfParamGoDemo)
                    ''------------------------------------------------ license is being deleted:
                    If struct_phone.Deleted Then
                        ' A deleted license stays usable while its ValidUntil lies in the future;
                        ' a year of 1899 means no date was set, and deletion then takes effect at
                        ' once.
                        If struct_phone.ValidUntil.Year = 1899 Or (struct_phone.ValidUntil.Year > 1899 And struct_phone.ValidUntil < Now) Then
                            licenseExistsAndIsValid = False
                            forcedDemoReasonEnum = v2.Enums.ForceDemoReason.ShutdownDeleted
                        Else
                            ' Clearing Deleted here keeps the key-match block below from treating
                            ' the license as deleted.
                            struct_phone.Deleted = False
                        End If
                    End If
                    ''------------------------------------------------ license is being deactivated:
                    If struct_phone.IsActive = False Then
                        ' The checks do not stop at the first failure; each later match overwrites
                        ' the reason, so the last failing check decides it. Example: an inactive
                        ' license that is also past ValidUntil ends with ExpiredValidUntil.
                        licenseExistsAndIsValid = False
                        forcedDemoReasonEnum = v2.Enums.ForceDemoReason.LicenseNotActive
                    End If
                    ''------------------------------------------------ license is being valid until a specified date:
                    If struct_phone.ValidUntil.Year > 1899 And struct_phone.ValidUntil < Today Then
                        ' Expiry compares against Today while the deletion check used Now, so a
                        ' ValidUntil of today at midnight counts as deleted-and-ended but not as
                        ' expired.
                        licenseExistsAndIsValid = False
                        forcedDemoReasonEnum = v2.Enums.ForceDemoReason.ExpiredValidUntil
                    End If
                    ''------------------------------------------------ phone has status:
                    If struct_phone.PhoneStatus Then
                        ' PhoneStatus is used as a Boolean here, so any nonzero status marks the
                        ' license invalid.
                        licenseExistsAndIsValid = False
                        forcedDemoReasonEnum = v2.Enums.ForceDemoReason.PhoneStatus
                    End If
                    ''------------------------------------------------ license exists and is valid:
                    If licenseExistsAndIsValid Then GoTo ReadShutdownVariables
                    ''------------------------------------------------ license does not exists or is not valid:
                    If foreignServerLicenseInfoCollected = False Then   ''*
                        ''------------------------------------------------ try to query infromation about device's license status from distributor-server ...
                        foreignServerLicenseInfoCollected = True
                        ''------------------------------------------------ ...
                        Dim syncRetries As Int32 = 5
                        ' The sync is tried at most once per call because the flag above is set
                        ' before it, and only when the local status is invalid; SyncLicenses gets
                        ' five retries and the device's key.
                        Dim struct_sync As List(Of v2.Structures.Sync.SyncResult) = dbSync.PhoneLicensing.SyncLicenses(pXlic, struct_config, syncRetries, HelpersAutoprov.Enums.Sync.RequestType.ClientCheckLicense, URLParams.LicenseKey)
                        ''------------------------------------------------ ...
                        If struct_sync.Count > 0 AndAlso struct_sync.Item(0).Errors.Count = 0 Then    ''* operation successfull
                            ''------------------------------------------------ sync and commit was successfull
                            foreignServerSyncSuccessfull = True
                            ' Success means at least one result with no errors on the first; the
                            ' status is then read again. A failed sync falls through to
                            ' ReadShutdownVariables with the status already loaded.
                            GoTo ShutdownPollStatusUpdate
                        End If
                    End If
' Reached either directly for a valid license or after the sync step.
ReadShutdownVariables:
                    ''------------------------------------------------ 
                    Dim ForceDemoEnabled As Boolean = False
                    Dim ShutdownDemoIfDeviceDeleted As Boolean = False
                    Dim ShutdownDemoIfDeviceDeactivated As Boolean = False
                    Dim ShutdownDemoIfDeviceLicenseExpired As Boolean = False
                    Dim ShutdownDemoIfDeviceIsUnregistered As Boolean = False
                    Dim ShutdownDemoIfDeviceIsBanned As Boolean = False
                    ''------------------------------------------------ 
                    If struct_config.LicenseCheck Is Nothing = False AndAlso struct_config.LicenseCheck.Polling Is Nothing = False Then
                        ' Each switch is read only if its node exists, so a missing section or
                        ' node leaves that switch False.
                        If struct_config.LicenseCheck.Polling.ForceDemo Is Nothing = False Then ForceDemoEnabled = struct_config.LicenseCheck.Polling.ForceDemo.Enabled
                        If struct_config.LicenseCheck.Polling.ForceDemo_LicenseDeleted Is Nothing = False Then ShutdownDemoIfDeviceDeleted = struct_config.LicenseCheck.Polling.ForceDemo_LicenseDeleted.Enabled
                        If struct_config.LicenseCheck.Polling.ForceDemo_LicenseDeactivated Is Nothing = False Then ShutdownDemoIfDeviceDeactivated = struct_config.LicenseCheck.Polling.ForceDemo_LicenseDeactivated.Enabled
                        If struct_config.LicenseCheck.Polling.ForceDemo_LicenseExpired Is Nothing = False Then ShutdownDemoIfDeviceLicenseExpired = struct_config.LicenseCheck.Polling.ForceDemo_LicenseExpired.Enabled
                        If struct_config.LicenseCheck.Polling.ForceDemo_PhoneUnregistered Is Nothing = False Then ShutdownDemoIfDeviceIsUnregistered = struct_config.LicenseCheck.Polling.ForceDemo_PhoneUnregistered.Enabled
                        If struct_config.LicenseCheck.Polling.ForceDemo_PhoneBanned Is Nothing = False Then ShutdownDemoIfDeviceIsBanned = struct_config.LicenseCheck.Polling.ForceDemo_PhoneBanned.Enabled
                    End If
                    ''------------------------------------------------ 
                    If struct_phone.LicenseKey = URLParams.LicenseKey Then
                        ' When the stored key matches the request, the first matching condition
                        ' picks the reason and its config switch: deleted, then inactive, then
                        ' expired, then unregistered, then banned. If none applies, forcedDemo
                        ' stays False and the reason from the checks above is kept.
                        If struct_phone.Deleted Then
                            forcedDemo = ShutdownDemoIfDeviceDeleted
                            forcedDemoReasonEnum = v2.Enums.ForceDemoReason.ShutdownDeleted
                        ElseIf Not struct_phone.IsActive Then
                            forcedDemo = ShutdownDemoIfDeviceDeactivated
                            forcedDemoReasonEnum = v2.Enums.ForceDemoReason.LicenseNotActive
                        ElseIf struct_phone.ValidUntil.Year > 1899 And struct_phone.ValidUntil < Today Then
                            forcedDemo = ShutdownDemoIfDeviceLicenseExpired
                            forcedDemoReasonEnum = v2.Enums.ForceDemoReason.ExpiredValidUntil
                        ElseIf struct_phone.PhoneStatus = HelpersAutoprov.Enums.PhoneStatus.NotRegistered Then
                            forcedDemo = ShutdownDemoIfDeviceIsUnregistered
                            forcedDemoReasonEnum = v2.Enums.ForceDemoReason.PhoneStatus
                        ElseIf struct_phone.PhoneStatus = HelpersAutoprov.Enums.PhoneStatus.Blacklisted Then
                            forcedDemo = ShutdownDemoIfDeviceIsBanned
                            forcedDemoReasonEnum = v2.Enums.ForceDemoReason.PhoneStatus
                        End If
                    Else
                        ' A different stored key never forces demo by itself but is logged as
                        ' UnregisteredPhone.
                        forcedDemo = False
                        forcedDemoReasonEnum = v2.Enums.ForceDemoReason.UnregisteredPhone
                    End If
                    ''------------------------------------------------ 
                    forcedDemo = forcedDemo And ForceDemoEnabled And foreignServerLicenseInfoCollected And foreignServerSyncSuccessfull
                    ''------------------------------------------------ 
                    If forcedDemoReasonEnum > 0 Then
                        ''------------------------------------------------ log invalid license:
                        Dim url_current As String = HttpContext.Current.Request.Url.ToString

                        ''------------------------------------------------
                        Dim sb As New System.Text.StringBuilder
                        ' Logging happens for any reason, forced or not; forcedDemo is True only
                        ' when the switch for the reason, the global ForceDemo switch and a
                        ' successful sync in this call all hold. Example: an expired key with both
                        ' switches on but a failed sync is logged with FORCE-DEMO = False.
                        sb.AppendLine()
                        sb.AppendLine(String.Concat("Global_pages.vb > GetPollXml() >>> FORCE-DEMO = ", forcedDemo.ToString()))
                        sb.AppendLine(url_current)
                        sb.AppendLine(String.Concat(vbTab & "Reason:" & vbTab & vbTab, System.Enum.GetName(GetType(v2.Enums.ForceDemoReason), forcedDemoReasonEnum)))
                        sb.AppendLine(String.Concat(vbTab & "Params-Key:" & vbTab, URLParams.LicenseKey))
                        sb.AppendLine(String.Concat(vbTab & "Params-LICID:" & vbTab, URLParams.LICID))
                        sb.AppendLine(String.Concat(vbTab & "Params-Scheme:" & vbTab, URLParams.SchemeGUID, vbTab, URLParams.Profile.Scheme.Description))
                        sb.AppendLine(String.Concat(vbTab & "ParentTagStr:" & vbTab, parentTag_str))
                        ' The stored key is logged only for a key mismatch, and the ValidUntil
                        ' date only for expiry.
                        If forcedDemoReasonEnum = v2.Enums.ForceDemoReason.UnregisteredPhone Then
                            sb.AppendLine(String.Concat(vbTab & "DB-Key:" & vbTab, struct_phone.LicenseKey))
                        ElseIf forcedDemoReasonEnum = v2.Enums.ForceDemoReason.ExpiredValidUntil Then
                            sb.AppendLine(String.Concat(vbTab & "License valid until:" & vbTab, CStr(struct_phone.ValidUntil)))
                        End If
                        sb.AppendLine(String.Concat(vbTab & "foreignServerLicenseInfoCollected:" & vbTab, foreignServerLicenseInfoCollected.ToString))
                        sb.AppendLine(String.Concat(vbTab & "foreignServerSyncSuccessfull:" & vbTab, foreignServerSyncSuccessfull.ToString))
                        ' A forced-demo entry ends with a semicolon-separated line of the key and
                        ' the LICID.
                        If forcedDemo Then sb.AppendLine(String.Concat(";", URLParams.LicenseKey, ";", URLParams.LICID))
                        Log.LicenseCheckPoll(sb.ToString)
                        ' Every invalid-license case is also saved to the database, with the
                        ' reason code and whether the sync was attempted.
                        v2.Queries.Licensing.Save_logs_poll_force_demo(URLParams.LicenseKey, URLParams.LICID, URLParams.SchemeGUID, parentTag_str, forcedDemoReasonEnum, foreignServerLicenseInfoCollected, url_current)
                        ''------------------------------------------------ append <LIC> node:
                        If forcedDemo Then
                            ' The LicenseUnregister node is added only for a forced demo and
                            ' carries Force = 1 and the reason name.
                            Dim nodesLIC As New List(Of XmlNodeAttribute)
                            nodesLIC.Add(New XmlNodeAttribute("Value", "1"))
                            nodesLIC.Add(New XmlNodeAttribute("Force", "1"))
                            nodesLIC.Add(New XmlNodeAttribute("Reason", System.Enum.GetName(GetType(v2.Enums.ForceDemoReason), forcedDemoReasonEnum)))
                            XmlAppendNode(xml, xml.ChildNodes(1), "LicenseUnregister", nodesLIC, "")
                        End If
                    End If
                    ''------------------------------------------
                    ''------------------------------------------
                    Dim nodes_LIC As New List(Of XmlNodeAttribute)
                    ' For non-test keys whose scheme is listed in pXlic.skipLicenseDateCheck, the
                    ' license date is replaced with the fixed far-future date in the code and
                    ' marked invisible.
                    If struct_phone.IsTestKey = False Then
                        If pXlic.skipLicenseDateCheck IsNot Nothing AndAlso pXlic.skipLicenseDateCheck.Find(Function(x As LicSkipLicenseDateCheck) x.SchemeGUID = URLParams.SchemeGUID) IsNot Nothing Then
                            struct_phone.LicenseDate = New DateTime(2099, 12, 31)
                            nodes_LIC.Add(New XmlNodeAttribute("invisible", "true"))
                        End If
                    End If
                    ' Value is inserted at index 0 so it precedes any invisible attribute; the
                    ' same date goes to the LICCAt node and to poll.LicenseDate.
                    nodes_LIC.Insert(0, New XmlNodeAttribute("Value", AprDate(struct_phone.LicenseDate)))
                    XmlAppendNode(xml, xml.ChildNodes(1), "LICCAt", nodes_LIC, "")
                    poll.LicenseDate = AprDate(struct_phone.LicenseDate)
                End If
            End If
            ''------------------------------------------------< 
            ''------------------------------------------------> TimeStamp
            XmlAppendNode(xml, xml.ChildNodes(1), "TimeStamp", New XmlNodeAttribute("Value", AprDate(Now)), "")
            ''------------------------------------------------< 
            ''------------------------------------------------> Message
            XmlAppendNode(xml, xml.ChildNodes(1), "Message", New XmlNodeAttribute("Value", String.Concat(pXlic.autoprovURL, "message.aspx?type=8&lcid=", URLParams.LCID)), "")
            ''------------------------------------------------< 
            ''------------------------------------------------< 
            Dim errorsCloud As New List(Of v2017.Cloud.Exception)
            ' Errors are added only for codes above NotSet, so success replies have no Errors
            ' node; Code is the numeric value and Description its name, e.g. Code 8 with
            ' NotEnoughSeatsForLicense.
            If err > Errors.NotSet Then
                Dim i_Err As XmlNode = XmlAppendNode(xml, xml.ChildNodes(1), "Errors", "")
                Dim nodeRootErr As List(Of XmlNodeAttribute)
                nodeRootErr = New List(Of XmlNodeAttribute) : nodeRootErr.Add(New XmlNodeAttribute("Code", CStr(err))) : nodeRootErr.Add(New XmlNodeAttribute("Description", System.Enum.GetName(GetType(Errors), err)))
                XmlAppendNode(xml, i_Err, "Error", nodeRootErr, "")
                ' The same error is mirrored into errorsCloud for the IsMIAEngine output.
                errorsCloud.Add(New v2017.Cloud.Exception With {.Code = err, .Message = System.Enum.GetName(GetType(Errors), err)})
            End If
            ' The function declares no return type, so it returns Object and callers convert the
            ' result.
            Dim xmlCloudResult As Object = Nothing
            If URLParams.IsMIAEngine Then
                ' IsMIAEngine clients get the Polling object and errors built by BuildXML in zip
                ' format; the XmlDocument is not used for them.
                xmlCloudResult = v2017.Cloud.Tools.BuildXML(errorsCloud, v2017.Cloud.Enums.RequestType.__POLLING, Nothing, poll, v2017.Cloud.Enums.XmlOutputFormat.Zip)
            Else
                xmlCloudResult = xml.OuterXml()
                If URLParams.SecureCrypt Then
                    ' Other clients get the document text, encrypted with the request's SaltKey
                    ' when SecureCrypt is set.
                    xmlCloudResult = EncryptString(xmlCloudResult, URLParams.SaltKey)
                End If
            End If
            ''--------------
            Return xmlCloudResult
        End Function
        ''--------------------------------------------------------------------------------
        Private Shared Function ACSPoll(ByVal URLParams As IncomingParams.Poll, ByVal profileLicensingEnabled As Boolean, ByVal schemeGUID As String, ByVal licid As String, ByVal lcid As Int32, ByVal acs_username As String, ByVal acs_password As String, ByVal lic As Lic) As Boolean
            ' Returns True only after sending a Reload reply; every other path ends without Return
            ' and so yields the Boolean default False. Both credentials must be non-empty, the
            ' ACS_Reload module enabled and an ACS server set for the scheme.
            If acs_username > "" And acs_password > "" Then
                If ModuleIsenabled(lic, ServerLicense.Enums.Modules.ACS_Reload) Then
                    ' An empty server name from GetACSServer ends the method with False.
                    Dim ACSServer As String = Queries2.Poll.GetACSServer(schemeGUID)
                    If ACSServer > "" Then
                        ''---------- decrypt acs_username, acs_password
                        acs_username = DecryptString(acs_username, lic.saltKey)
                        ' Both credentials arrive encrypted with the license salt key.
                        acs_password = DecryptString(acs_password, lic.saltKey)
                        ''---------- do polling
                        Dim xml As System.Collections.ArrayList = ACS.RequestParams(ACSServer, schemeGUID, licid, lcid, acs_username, acs_password, ACS.EventCodes.Polling, False, False, "")
                        ' The first returned parameter decides: a name of error or faultcode, in
                        ' any letter case, means the ACS request failed and the normal poll path
                        ' continues.
                        If xml.Count > 0 Then
                            Dim f As ACS.ACSParam = xml(0)
                            Dim paramName As String = f.Name
                            If Not paramName.ToLower = "error" And Not paramName.ToLower = "faultcode" Then
                                ''------ poll:
                                Dim actionId As String = GetRandomString(6, RamdomType.All_chars)
                                ' A random six-character action ID is sent with the Reload
                                ' command, since no stored reload action applies here; no message
                                ' is attached.
                                ResponsePoll(URLParams, profileLicensingEnabled, Polls.Reload, actionId, "", "", False, False)
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
        End Function
        ''--------------------------------------------------------------------------------
        Private Enum Errors As Int32
            ''' <summary>
            ''' Codes go into the reply as both number and name, and GetPollObject adds an Errors
            ''' node only for values above NotSet, so NotSet must stay 0 and every other code
            ''' positive.
            ''' </summary>
            NotSet = 0
            DBIsNotAccessible = 1
            CannotLoadWelvalixisionigLicense = 2
            EmptyLICID = 3
            EmptySchemeGUID = 4
            WrongLICID = 5
            LicenseSeatsNegative = 6
            TooMuchPolls = 7
            NotEnoughSeatsForLicense = 8
            NoActiveScheme = 9
            NotEnoughSeatsForScheme = 10
            NoPollFoundForScheme = 11
            SomethingElseIsFuckedOff = 12
            TryCatch = 13
        End Enum
    End Class

End Class
