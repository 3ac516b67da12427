Imports System.IO
Imports System.Web
Imports AutoprovLibs
Imports HelpersAutoprov

Friend Class Logging

    ''' <summary>
    ''' Reads log_type and log_date from the query string and looks for a matching log file. If it
    ''' finds one, it splits the file into entries, lays them out newest first as styled HTML, and
    ''' sends that HTML as a mail body. Nothing is written to the HTTP response.
    ''' </summary>
    Friend Shared Sub GetLog()
        Dim request As HttpRequest = HttpContext.Current.Request
        Dim theLogType As services.LogFileType = services.LogFileType.NotSet
        Dim theLogDate As Date

        Dim paramValue = request.QueryString("log_type")
        ' Enum.TryParse accepts either a member name or a numeric string. When parsing fails, it
        ' resets theLogType to the zero value, so the > 0 check below skips the whole method.
        System.Enum.TryParse(Of services.LogFileType)(paramValue, theLogType)

        If theLogType > 0 Then
            ' A missing or unparseable log_date falls back to today's date.
            If Not Date.TryParse(request.QueryString("log_date"), theLogDate) Then
                theLogDate = Today()
            End If
            Dim reportOutput As String
            Dim di As New DirectoryInfo(Path.Combine(HttpRuntime.AppDomainAppPath, g_WC_LOG_REQUESTS_FILE_PATH))
            ' The pattern is the date as yyyyMMdd, an underscore, the numeric type and a wildcard.
            ' Type 3 gives "<date>_3*.log", which also matches type 31 files. Subfolders are
            ' searched too.
            For Each fiLogFile As FileInfo In di.GetFiles(String.Format("{0:yyyyMMdd}_{1}*.log", theLogDate, CInt(theLogType)), SearchOption.AllDirectories)
                reportOutput = ""
                Using sr As StreamReader = New StreamReader(fiLogFile.FullName)
                    reportOutput = sr.ReadToEnd()
                    sr.Close()
                    sr.Dispose()
                End Using

                ' Entries are separated by a line holding only ###. The array is reversed so the
                ' most recently appended entry comes first.
                Dim logEntries = Split(reportOutput, Environment.NewLine + "###" + Environment.NewLine)
                Array.Reverse(logEntries)
                Dim divBody As New Web.UI.HtmlControls.HtmlGenericControl("div")
                divBody.Style.Add("display", "table")
                divBody.Style.Add("border-spacing", "10px")

                For Each logEntry As String In logEntries
                    ' This skips empty pieces, such as the one produced when the file ends with a
                    ' separator. After the reversal that empty piece is the first element.
                    If logEntry > "" Then
                        Dim divLine As New Web.UI.HtmlControls.HtmlGenericControl("div")
                        divBody.Controls.Add(divLine)
                        divLine.Style.Add("display", "table-row")
                        ' A pre element keeps the entry's line breaks and spacing in the mailed
                        ' HTML.
                        Dim xpre As New Web.UI.HtmlControls.HtmlGenericControl("pre")
                        divLine.Controls.Add(xpre)
                        With xpre
                            .InnerHtml = logEntry
                            .Style.Add("background", "gainsboro")
                            .Style.Add("margin", "10px 0 0 10px")
                            .Style.Add("padding", "5px")
                            .Style.Add("border", "solid 1px gray")
                            .Style.Add("border-radius", "5px")
                            .Style.Add("font-size", "10px")
                            .Style.Add("display", "table-cell")
                        End With

                    End If
                Next

                Dim smtpConfig As New HelpersObnorelPublic.Structures.SMTP(
                    "mail.provider.example",
                    25,
                    False,
                    "system@melvarex.com",
                    "SMTP_PASSWORD_PLACEHOLDER",
                    "system@melvarex.com",
                    "weltavo.com")
                Dim lstEmailsReceiver As New List(Of HelpersObnorelPublic.EMail.EmailReceiver)
                lstEmailsReceiver.Add(
                    New HelpersObnorelPublic.EMail.EmailReceiver(
                        HelpersObnorelPublic.EMail.EmailReceiverType.regular,
                        "cytetro@melvarex.com"))

                Dim mailSubject As String = String.Format("weltavo.com logging, log_type {0} ({1})", CInt(theLogType), theLogType)

                ' The finished div tree is rendered to an HTML string for the mail body.
                Dim mailBody As String = HelpersObnorelPublic.HTML.RenderControl(divBody)

                HelpersObnorelPublic.EMail.SendMail(smtpConfig, lstEmailsReceiver, mailSubject, mailBody, Nothing, "")
                ' Only the first file returned by GetFiles is mailed. If no file matches the
                ' pattern, no mail is sent.
                Exit For
            Next

        End If
    End Sub

End Class
