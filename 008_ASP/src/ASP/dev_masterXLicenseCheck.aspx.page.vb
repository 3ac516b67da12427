' Builds the license-check page's markup and server controls in code and connects them to the
' code-behind class it inherits. The constructor sets the virtual path. On the first instance
' only, it also stores the .aspx and code-behind paths as a wrapped dependency list in shared
' state. FrameworkInitialize then builds the tree, attaches that list and turns on request
' validation. BuildControlTree adds a header literal, the head with an empty title, the body
' opening, the form and the closing tags, and they render in that order.
Imports System.Web.UI

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class dev_dev_masterxlicensecheck_aspx
        Inherits Global.dev_dev_masterXLicenseCheck

        ''' <summary>
        ''' Shared by all instances of this page type; it is set once fileDependencies is filled, so
        ''' later constructors skip rebuilding the list.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/dev/dev_masterXLicenseCheck.aspx"
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/dev/dev_masterXLicenseCheck.aspx"
                dependencies(1) = "~/dev/dev_masterXLicenseCheck.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout counts seconds, so 30000000 allows about 347 days (30000000 / 86400);
            ' it is reset on every construction, not only the first.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False stops the runtime from binding Page_ methods by name; the code-behind uses a
        ''' Handles clause for its Init handler instead.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function BuildControlHeader() As LiteralControl
            Dim header As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            Return header
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlTitle() As HtmlControls.HtmlTitle
            Dim title As New HtmlControls.HtmlTitle()
            Return title
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlHead() As HtmlControls.HtmlHead
            Dim head As New HtmlControls.HtmlHead("head")
            Dim title As HtmlControls.HtmlTitle = BuildControlTitle()
            DirectCast(head, IParserAccessor).AddParsedSubObject(title)
            Return head
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlBodyStart() As LiteralControl
            Dim bodyStart As New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Return bodyStart
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlFormContent() As LiteralControl
            ' The form holds only an empty div, so the page renders no visible content.
            Dim formContent As New LiteralControl(vbCrLf & "    <div>" & vbCrLf & "    " & vbCrLf & "    </div>" & vbCrLf & "    ")
            Return formContent
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlform1() As HtmlControls.HtmlForm
            Dim form As New HtmlControls.HtmlForm()
            ' Fills the inherited form1 field so code-behind handlers can reach this form.
            form1 = form
            form.ID = "form1"
            Dim formContent As LiteralControl = BuildControlFormContent()
            DirectCast(form, IParserAccessor).AddParsedSubObject(formContent)
            Return form
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlFooter() As LiteralControl
            Dim footer As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Return footer
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(ctrl As dev_dev_masterxlicensecheck_aspx)
            InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(BuildControlHeader())
            parser.AddParsedSubObject(BuildControlHead())
            parser.AddParsedSubObject(BuildControlBodyStart())
            parser.AddParsedSubObject(BuildControlform1())
            parser.AddParsedSubObject(BuildControlFooter())
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' The tree is built after base setup. The dependencies make edits to either listed
            ' file invalidate this page, and ValidateInput makes Form, QueryString and Cookies
            ' values get checked for dangerous input when they are read.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1616687229
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
