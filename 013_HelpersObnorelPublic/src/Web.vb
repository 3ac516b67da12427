Imports System.IO
Imports System.Net
Imports System.Resources
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Newtonsoft.Json

Namespace HelpersObnorelPublic
    ''' <summary>Answers of the current request, and requests to other servers.</summary>
    Public Class HTTP

        Public Enum ResponseType
            DownloadFile
            Xml
            xml1252
            Attachment
            TextPlain
            StreamExcel
            StreamXML
        End Enum

        Public Enum ServerVariablesOutputFormat
            PlainText
        End Enum

        ''' <summary>Replaces the response's content with text.</summary>
        Public Shared Sub ResponseString(text As String)
            With HttpContext.Current.Response
                .Clear()
                .Write(text)
            End With
        End Sub

        ''' <summary>
        ''' Replaces the response with data (bytes, or text in enc: UTF-8 by default, Windows-1252 for xml1252),
        ''' typed by type; the download types name fileName as an attachment. endResponse ends the request.
        ''' </summary>
        Public Shared Sub ResponseBYTE(data As Object, fileName As String, type As ResponseType, enc As Encoding, Optional endResponse As Boolean = False)
            enc = If(enc, If(type = ResponseType.xml1252, Encoding.GetEncoding(1252), Encoding.UTF8))
            Dim bytes As Byte() = If(TryCast(data, Byte()), enc.GetBytes(If(data, "").ToString()))
            With HttpContext.Current.Response
                .Clear()
                Select Case type
                    Case ResponseType.Xml, ResponseType.xml1252
                        .ContentType = "text/xml"
                    Case ResponseType.TextPlain
                        .ContentType = "text/plain"
                    Case ResponseType.StreamXML
                        .ContentType = "application/xml"
                    Case ResponseType.StreamExcel
                        .ContentType = "application/vnd.ms-excel"
                    Case Else
                        .ContentType = "application/octet-stream"
                End Select
                .Charset = enc.WebName
                If type = ResponseType.DownloadFile OrElse type = ResponseType.Attachment OrElse type = ResponseType.StreamExcel OrElse type = ResponseType.StreamXML Then
                    .AddHeader("Content-Disposition", "attachment; filename=" & fileName)
                End If
                .BinaryWrite(bytes)
                If endResponse Then
                    ' Mono's End only aborts the thread while a request timeout is possible; otherwise it returns and
                    ' the page would render after the data, so the data is sent (with its length) and what follows is suppressed.
                    .AddHeader("Content-Length", bytes.Length.ToString())
                    .Flush()
                    .SuppressContent = True
                    .End()
                End If
            End With
        End Sub

        ''' <summary>Posts body to url and gives back the answer's bytes and status, or the exception.</summary>
        Public Shared Sub RequestPostFromURL(url As String, body As Byte(), timeoutSeconds As Integer, ByRef response As Byte(), ByRef status As HttpStatusCode, ByRef exception As Exception)
            Try
                Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
                request.Method = "POST"
                request.ContentType = "application/octet-stream"
                request.Timeout = timeoutSeconds * 1000
                Using stream = request.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
                Using answer = CType(request.GetResponse(), HttpWebResponse), ms As New MemoryStream
                    answer.GetResponseStream().CopyTo(ms)
                    status = answer.StatusCode
                    response = ms.ToArray()
                End Using
            Catch ex As Exception
                exception = ex
                Dim answer = TryCast(TryCast(ex, WebException)?.Response, HttpWebResponse)
                If answer IsNot Nothing Then status = answer.StatusCode
            End Try
        End Sub

        ''' <summary>The request's server variables, one "name: value" a line.</summary>
        Public Shared Function GetServerVariables(format As ServerVariablesOutputFormat) As String
            Dim variables = HttpContext.Current.Request.ServerVariables
            Return String.Join(Environment.NewLine, variables.AllKeys.Select(Function(k) k & ": " & variables(k)))
        End Function

    End Class

    Public Class HTML

        ''' <summary>Adds a cell to the table's last row, or to a new row.</summary>
        Public Shared Sub AddTD(table As Table, newRow As Boolean, text As String, Optional cssClass As String = "", Optional style As String = "")
            If newRow OrElse table.Rows.Count = 0 Then table.Rows.Add(New TableRow)
            Dim cell As New TableCell With {.Text = text, .CssClass = cssClass}
            If style > "" Then cell.Attributes("style") = style
            table.Rows(table.Rows.Count - 1).Cells.Add(cell)
        End Sub

        Public Shared Function RenderControl(control As Control) As String
            Using sw As New StringWriter, writer As New HtmlTextWriter(sw)
                control.RenderControl(writer)
                Return sw.ToString()
            End Using
        End Function

        Public Shared Sub AddCssClass(control As HtmlControl, cssClass As String)
            Dim classes = CssClasses(control)
            If Not classes.Contains(cssClass) Then classes.Add(cssClass)
            control.Attributes("class") = String.Join(" ", classes)
        End Sub

        Public Shared Sub RemoveCssClass(control As HtmlControl, cssClass As String)
            control.Attributes("class") = String.Join(" ", CssClasses(control).Where(Function(c) c <> cssClass))
        End Sub

        Private Shared Function CssClasses(control As HtmlControl) As List(Of String)
            Return If(control.Attributes("class"), "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Function

    End Class

    Public Class Scripts

        ''' <summary>Links the script file to the page's head (its ~ resolved when resolveUrl).</summary>
        Public Shared Sub RegisterFileHeader(page As Page, url As String, resolveUrl As Boolean)
            Dim script As New HtmlGenericControl("script")
            script.Attributes("type") = "text/javascript"
            script.Attributes("src") = If(resolveUrl, page.ResolveUrl(url), url)
            page.Header.Controls.Add(script)
        End Sub

        ''' <summary>Runs js once the current page has loaded.</summary>
        Public Shared Sub RegStartupScript(js As String, key As String)
            Dim page As Page = CType(HttpContext.Current.Handler, Page)
            page.ClientScript.RegisterStartupScript(page.GetType(), key, js, True)
        End Sub

    End Class

    Public Class Styles

        ''' <summary>Links the style sheet to the page's head (its ~ resolved when resolveUrl).</summary>
        Public Shared Sub RegisterStyleFile(page As Page, url As String, resolveUrl As Boolean)
            Dim link As New HtmlLink With {.Href = If(resolveUrl, page.ResolveUrl(url), url)}
            link.Attributes("rel") = "stylesheet"
            link.Attributes("type") = "text/css"
            page.Header.Controls.Add(link)
        End Sub

    End Class

    Public Class jQuery

        ''' <summary>
        ''' A $.ajax GET of url (~ resolved to the site's root) expecting JSON. data is the text of the
        ''' request's data object (e.g. 'form_data': JSON.stringify(...)); onSuccess runs with the answer in
        ''' data, onError with xhr, onComplete after either.
        ''' </summary>
        Public Shared Function jQueryAjax(url As String, timeoutSeconds As Integer, data As String, onSuccess As String, onError As String, onComplete As String) As StringBuilder
            If url.StartsWith("~/") Then url = VirtualPathUtility.ToAbsolute("~/") & url.Substring(2)
            Dim js As New StringBuilder
            js.AppendLine("$.ajax({")
            js.AppendFormat("  url: {0},", HttpUtility.JavaScriptStringEncode(url, True)).AppendLine()
            js.AppendLine("  type: 'GET',")
            js.AppendLine("  dataType: 'json',")
            js.AppendLine("  cache: false,")
            js.AppendFormat("  timeout: {0},", timeoutSeconds * 1000).AppendLine()
            js.AppendFormat("  data: {{ {0} }},", data).AppendLine()
            js.AppendFormat("  success: function (data, textStatus, xhr) {{ {0}", onSuccess).AppendLine().AppendLine("  },")
            js.AppendFormat("  error: function (xhr, textStatus, errorThrown) {{ {0}", onError).AppendLine().AppendLine("  },")
            js.AppendFormat("  complete: function (xhr, textStatus) {{ {0}", onComplete).AppendLine().AppendLine("  }")
            js.AppendLine("});")
            Return js
        End Function

    End Class

    Public Module json

        ''' <summary>Replaces the response with obj as JSON.</summary>
        Public Sub ResponseJSonObject(obj As Object)
            With HttpContext.Current.Response
                .Clear()
                .ContentType = "application/json"
                .Charset = "utf-8"
                .Write(JsonConvert.SerializeObject(obj))
            End With
        End Sub

    End Module

    Public Class Resources

        ''' <summary>
        ''' The text under prefix_NNN for the enum value (its number, three digits at least); defaultText, else the
        ''' member's name, when there is none. noWrap keeps it on one line.
        ''' </summary>
        Public Shared Function GetString(rm As ResourceManager, prefix As String, defaultText As String, value As [Enum], noWrap As Boolean) As String
            Dim text As String = rm.GetString(String.Format("{0}_{1:000}", prefix, Convert.ToInt64(value)))
            If String.IsNullOrEmpty(text) Then text = If(String.IsNullOrEmpty(defaultText), value.ToString(), defaultText)
            Return If(noWrap, text.Replace(" ", "&nbsp;"), text)
        End Function

    End Class
End Namespace
