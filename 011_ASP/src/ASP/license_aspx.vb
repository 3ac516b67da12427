' Builds the control tree of ~/license.aspx on top of the license class. FrameworkInitialize calls
' __BuildControlTree, which asks each __BuildControl function for one piece of the page in
' document order: leading markup, the head with its meta and title, the opening body text, form1
' with its inner div, and the closing tags. It adds each piece to the page as it is returned, so
' the rendered output follows the order of the AddParsedSubObject calls. Every control built is
' also handed to an optional trace helper, which does nothing when its type cannot be loaded.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class license_aspx
        Inherits Global.license

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once when the type initializes. It stays Nothing when the helper type or method
        ''' is absent, which turns every trace call into a no-op.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/license.aspx"
            ' The first instance fills the shared dependency list, and every later instance reuses
            ' it.
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/license.aspx"
                dependencies(1) = "~/license.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' The value is in seconds, so requests to this page get a very long time limit.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                ' Handlers such as Page_Load are not bound by name and must be attached
                ' explicitly.
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            ' The values after the control are passed to the tracer unchanged; nothing in this
            ' class reads them.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 95, 68, True})
            Return ctrl
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            ' With throwOnError False, GetType returns Nothing instead of throwing when the type
            ' cannot be found, so a missing helper just disables tracing.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            ' Without this check the page would fail wherever the helper is missing. Nothing is
            ' passed as the target, so the helper method has to be shared for Invoke to succeed.
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlMeta
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlMeta()
            ' Setting the attribute through IAttributeAccessor renders it with exactly this name
            ' and value.
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("http-equiv", "Content-Type")
            ctrl.Content = "text/html; charset=utf-8"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 186, 68, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.HtmlControls.HtmlTitle
            ' The title is created empty; any title text has to come from code at run time.
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 260, 15, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlHead
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim meta As System.Web.UI.HtmlControls.HtmlMeta = __BuildControl__control4()
            Dim title As System.Web.UI.HtmlControls.HtmlTitle
            Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
            ' The meta is added before the title, so the head renders them in that order.
            parser.AddParsedSubObject(meta)
            title = __BuildControl__control5()
            parser.AddParsedSubObject(title)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 163, 121, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 284, 14, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            ' The form's only content is an empty div.
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "    <div>" & vbCrLf & "    " & vbCrLf & "    </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 330, 35, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlForm()
            ' Storing the control in form1 before its children are added lets the license class
            ' reach the form through that field.
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim content As System.Web.UI.LiteralControl = __BuildControl__control7()
            Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(content)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 298, 74, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 372, 20, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As license_aspx)
            ' Runs before any control is created, so an override can set the request's culture
            ' first.
            InitializeCulture()
            Dim header As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim head As System.Web.UI.HtmlControls.HtmlHead
            Dim bodyStart As System.Web.UI.LiteralControl
            Dim form As System.Web.UI.HtmlControls.HtmlForm
            Dim footer As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
            ' Each piece is added right after it is built. Swapping these calls would change where
            ' the markup appears in the output.
            parser.AddParsedSubObject(header)
            head = __BuildControl__control3()
            parser.AddParsedSubObject(head)
            bodyStart = __BuildControl__control6()
            parser.AddParsedSubObject(bodyStart)
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            footer = __BuildControl__control8()
            parser.AddParsedSubObject(footer)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first. The tree is then built and the dependencies
            ' registered, and request validation is turned on last.
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -134377919
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' This adds no behaviour of its own; the base page runs the full request lifecycle,
            ' including the tree built above.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
