Imports System.Configuration
Imports System.IO
Imports System.Web

Namespace HelpersAutoprov.Log
    ''' <summary>
    ''' Log files, one per kind and day, in the folder that the setting LOG_REQUESTS_FILE_PATH names
    ''' (relative to the site's root), named &lt;yyyyMMdd&gt;_&lt;number of the kind&gt;_&lt;kind&gt;.log (the
    ''' numbers of services.LogFileType). Each entry ends with a line "###". A write that fails is dropped.
    ''' </summary>
    Public Module LogFiles
        Private ReadOnly writeLock As New Object
        Private ReadOnly kinds As String() = {"error", "poll", "licensecheckpoll", "licensing", "licensesdk", "licenserequest"}

        Private Sub Write(kind As String, ParamArray lines As String())
            Try
                Dim folder As String = Path.Combine(If(HttpRuntime.AppDomainAppPath, AppDomain.CurrentDomain.BaseDirectory), If(ConfigurationManager.AppSettings("LOG_REQUESTS_FILE_PATH"), "App_Data/logs/"))
                SyncLock writeLock
                    Directory.CreateDirectory(folder)
                    File.AppendAllText(Path.Combine(folder, String.Format("{0:yyyyMMdd}_{1}_{2}.log", Now, Array.IndexOf(kinds, kind) + 1, kind)),
                                       String.Format("{0:yyyy-MM-dd HH:mm:ss}{1}{2}{3}###{3}", Now, vbTab, String.Join(vbTab, lines), Environment.NewLine))
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub

        Public Sub WriteLog(source As String, message As String)
            Write("error", source, message)
        End Sub

        Public Sub WriteLog(ex As Exception)
            Write("error", ex.ToString())
        End Sub

        Public Sub WritePollLog(message As String, url As String, info As String)
            Write("poll", message, url, info)
        End Sub

        Public Sub LicenseCheckPoll(message As String)
            Write("licensecheckpoll", message)
        End Sub

        Public Sub Licensing(message As String, Optional info As String = "")
            Write("licensing", message, info)
        End Sub

        Public Sub LicenseSDK(message As String)
            Write("licensesdk", message)
        End Sub

        Public Sub LicenseSDK(ex As Exception)
            Write("licensesdk", ex.ToString())
        End Sub

        ''' <summary>A licence request that another server sent, one row of name=value pairs per line.</summary>
        Public Sub LicenseRequestExternal(data As DataTable)
            For Each row As DataRow In data.Rows
                Write("licenserequest", String.Join(";", data.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName & "=" & Convert.ToString(row(c)))))
            Next
        End Sub

        Public Sub LicenseRequestInternal(doc As Xml.XmlDocument)
            Write("licenserequest", doc.OuterXml)
        End Sub
    End Module
End Namespace
