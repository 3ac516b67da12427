' Builds the server control tree for the page at ~/dev/dev_sync.aspx on top of the dev_dev_sync
' page class. The result is a static HTML shell whose only server elements are a head with an
' empty title and an empty form. The constructor records the page's file dependencies once per
' type in shared fields. FrameworkInitialize then assembles the tree from the __BuildControl
' functions in document order and registers those dependencies. Each built control is also passed
' to an optional Browser Link tracing helper, which is looked up by reflection once and skipped
' when it cannot be loaded.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dev_dev_sync_aspx
        Inherits Global.dev_dev_sync

        ''' <summary>
        ''' Shared by all instances and set once the first constructor has filled
        ''' __fileDependencies, so later page instances reuse the same dependency object.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once when the type is initialized. It stays Nothing when the tracing assembly
        ''' is absent, which turns every trace call into a no-op.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/dev/dev_sync.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/dev/dev_sync.aspx"
                dependencies(1) = "~/dev/dev_sync.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so 30,000,000 allows about 347 days per
            ' request. It is assigned on every instance, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based event wiring, so base-class handlers run only when
        ''' attached with a Handles clause.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 101, 68, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
            ' Both Boolean arguments are False, so a missing assembly or type yields Nothing
            ' instead of an exception, and the name must match case exactly. GetMethod likewise
            ' returns Nothing when no public method has that name.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            ' Invoke receives Nothing as its target, so the helper is called as a shared method
            ' with the array as its argument list.
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlTitle
            Dim title As New System.Web.UI.HtmlControls.HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {title, Nothing, 196, 15, False})
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlHead
            Dim head As New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = Me.__BuildControl__control4()
            Dim parser As System.Web.UI.IParserAccessor = head
            parser.AddParsedSubObject(title)
            Me.__PageInspector_SetTraceData(New Object() {head, Nothing, 169, 51, False})
            Return head
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 220, 14, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        <div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 266, 37, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim form As New System.Web.UI.HtmlControls.HtmlForm()
            ' Assigning the base class's form1 field before filling the form gives page code a
            ' typed reference to it.
            Me.form1 = form
            form.ID = "form1"
            Dim literal As System.Web.UI.LiteralControl = Me.__BuildControl__control6()
            Dim parser As System.Web.UI.IParserAccessor = form
            parser.AddParsedSubObject(literal)
            Me.__PageInspector_SetTraceData(New Object() {form, Nothing, 234, 76, False})
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 310, 20, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As dev_dev_sync_aspx)
            Me.InitializeCulture()
            Dim header As System.Web.UI.LiteralControl = Me.__BuildControl__control2()
            Dim head As System.Web.UI.HtmlControls.HtmlHead
            Dim bodyStart As System.Web.UI.LiteralControl
            Dim form As System.Web.UI.HtmlControls.HtmlForm
            Dim footer As System.Web.UI.LiteralControl
            ' Children are appended through IParserAccessor, and this order is the rendered order:
            ' doctype and html opening, head, body opening, form, then the closing tags.
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(header)
            head = Me.__BuildControl__control3()
            parser.AddParsedSubObject(head)
            bodyStart = Me.__BuildControl__control5()
            parser.AddParsedSubObject(bodyStart)
            form = Me.__BuildControlform1()
            parser.AddParsedSubObject(form)
            footer = Me.__BuildControl__control7()
            parser.AddParsedSubObject(footer)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The tree is built after base initialization but before the Init event, so handlers
            ' can already use form1. Dependencies and request validation are registered
            ' afterwards.
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput switches on request validation, so form, query string and cookie
            ' values are checked when they are first read.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1616687229
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
