' Builds the one-license sync page's markup and controls in code for the code-behind class it
' inherits, which handles the button's click. The first constructed instance stores the .aspx and
' code-behind paths as shared dependencies. FrameworkInitialize builds the tree, attaches those
' dependencies and enables request validation. The tree holds a header literal, a head with an
' empty title, the body opening, a form with one button between whitespace literals, and the
' closing tags, rendered in the order added.
Imports System.Web.UI

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class dev_dev_synconelicense_aspx
        Inherits Global.dev_dev_syncOneLicense

        ''' <summary>
        ''' Guards the one-time build of fileDependencies; both fields are shared across every
        ''' request to this page type.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/dev/dev_syncOneLicense.aspx"
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/dev/dev_syncOneLicense.aspx"
                dependencies(1) = "~/dev/dev_syncOneLicense.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' Seconds: 30000000 / 86400 is about 347 days, long enough that the outbound post in
            ' the click handler is not cut off by this limit.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' With automatic event wiring off, the code-behind's Handles clauses are what connect Init
        ''' and the button's Click.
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
        Private Function BuildControlFormStart() As LiteralControl
            Dim formStart As New LiteralControl(vbCrLf & "        ")
            Return formStart
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlbtn_sync() As WebControls.Button
            Dim button As New WebControls.Button()
            ' Assigning the WithEvents btn_sync field attaches the code-behind's Handles
            ' btn_sync.Click handler to this instance.
            btn_sync = button
            ' Applies the page theme's default skin, if any, before the ID is set.
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_sync"
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlFormEnd() As LiteralControl
            Dim formEnd As New LiteralControl(vbCrLf & "    ")
            Return formEnd
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlform1() As HtmlControls.HtmlForm
            Dim form As New HtmlControls.HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            ' Whitespace, button, whitespace: the form's three children render in this order.
            parser.AddParsedSubObject(BuildControlFormStart())
            parser.AddParsedSubObject(BuildControlbtn_sync())
            parser.AddParsedSubObject(BuildControlFormEnd())
            Return form
        End Function

        <DebuggerNonUserCode>
        Private Function BuildControlFooter() As LiteralControl
            Dim footer As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Return footer
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(ctrl As dev_dev_synconelicense_aspx)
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
            MyBase.FrameworkInitialize()
            ' Building the tree here, before the lifecycle stages run, lets postback data reach
            ' btn_sync and raise its Click.
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 2049381004
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
