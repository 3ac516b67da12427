Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class for ~/dev/dev_RequestFromObnorel.aspx, derived from dev_dev_RequestFromObnorel.
    ''' Its tree is a head holding only a title, and a form with one button.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dev_dev_requestfromobnorel_aspx
        Inherits Global.dev_dev_RequestFromObnorel

        ''' <summary>
        ''' Shared across instances: the first constructor call builds the dependency list for the
        ''' .aspx and .aspx.vb files, and later calls reuse it.
        ''' </summary>
        Private Shared _initialized As Boolean
        Private Shared _fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/dev/dev_RequestFromObnorel.aspx"
            If Not _initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/dev/dev_RequestFromObnorel.aspx"
                dependencies(1) = "~/dev/dev_RequestFromObnorel.aspx.vb"
                _fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            ' Counted in seconds, so this is about 347 days; it applies only when debugging is
            ' off.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Page_ methods are not wired by name; handlers need Handles or AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function Build_btn_request() As Button
            Dim element As New Button()
            btn_request = element
            ' Applies the stylesheet-theme skin first, so the Text set below wins over any value
            ' from the skin.
            element.ApplyStyleSheetSkin(Me)
            element.ID = "btn_request"
            element.Text = "Send request"
            Return element
        End Function

        Private Function Build_form1() As HtmlForm
            Dim element As New HtmlForm()
            form1 = element
            element.ID = "form1"
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div>" & vbCrLf & "    "))
            ' The button sits inside form1, so clicking it posts the form back to this page.
            parser.AddParsedSubObject(Build_btn_request())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    "))
            Return element
        End Function

        Private Sub BuildControlTree(page As dev_dev_requestfromobnorel_aspx)
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            ' Head built inline, holding only an empty title element.
            Dim head As New HtmlHead("head")
            DirectCast(head, IParserAccessor).AddParsedSubObject(New HtmlTitle())
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(Build_form1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' Order: base setup, tree, file dependencies, then request validation of form, query
        ''' string and cookie values.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(_fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Constant for this page type, used by ASP.NET in view-state checks.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 873415219
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
