Imports System.Configuration
Imports System.Net
Imports System.Reflection
Imports MySqlConnector
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Every test class belongs to the collection "site", so that SiteFixture runs before any test.</summary>
<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

Public Class SiteFixture
    Public Sub New()
        ' On first use System.Web swaps in a configuration system that needs a hosted site; the tests keep
        ' reading their own App.config (the connection string of the test database).
        Dim unused = ConfigurationManager.ConnectionStrings
        Dim field = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim client = field.GetValue(Nothing)
        Dim context As New System.Web.HttpContext(New System.Web.HttpRequest("", "http://localhost/", ""), New System.Web.HttpResponse(IO.TextWriter.Null))
        field.SetValue(Nothing, client)
    End Sub
End Class

''' <summary>The site that ./test runs (SITE_URL) and its database, as a phone or a partner reaches them.</summary>
Public Module TestSite
    Public ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8081/")

    ''' <summary>GET (or POST of body) of a site-relative URL: the status and the body, redirects not followed.</summary>
    Public Function Http(url As String, Optional body As Byte() = Nothing, Optional ByRef location As String = Nothing) As (Status As Integer, Body As String)
        Dim request = CType(WebRequest.Create(BaseUrl & url), HttpWebRequest)
        request.AllowAutoRedirect = False
        request.Timeout = 120000
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/octet-stream"
            Using s = request.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            location = response.Headers("Location")
            Using reader As New IO.StreamReader(response.GetResponseStream())
                Return (CInt(response.StatusCode), reader.ReadToEnd())
            End Using
        End Using
    End Function

    ''' <summary>Runs SQL on the test database with @p0, @p1 … bound to values; answers the first column of the first row.</summary>
    Public Function RunSql(sql As String, ParamArray values As Object()) As Object
        Using conn As New MySqlConnection(ConfigurationManager.ConnectionStrings("autoprov").ConnectionString)
            conn.Open()
            Using cmd As New MySqlCommand(sql, conn)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function NewGuid() As String
        Return Guid.NewGuid().ToString("N")
    End Function
End Module
