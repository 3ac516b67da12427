' Builds the control tree for the GlobalExceptionHandler.aspx page on top of
' GlobalExceptionHandler. The tree holds a doctype literal, a head with a meta tag and a title, an
' opening body literal, a form holding an empty div, and the closing tags. FrameworkInitialize
' drives the build: it runs base initialization, builds the tree, registers the file dependencies
' the constructor captured once per type, and turns on request input validation. Each built
' control is also passed to an optional tracing helper that is found by reflection; when that
' helper cannot be loaded, the trace calls do nothing.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class globalexceptionhandler_aspx
        Inherits Global.GlobalExceptionHandler

        ''' <summary>
        ''' Shared by all instances: the first constructor fills the dependency list, and every
        ''' later instance reuses it without rebuilding it.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once, when the type is first used. It stays Nothing if the helper type or
        ''' method cannot be found, which makes every trace call a no-op.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/GlobalExceptionHandler.aspx"
            ' Only the first construction wraps the two paths, the .aspx markup and its .vb code
            ' file.
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/GlobalExceptionHandler.aspx"
                dependencies(1) = "~/GlobalExceptionHandler.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Unlike the dependency list, this is set on every construction, so each page instance
            ' applies it.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False stops the framework from wiring Page_ methods by name, so the base class's
        ''' Page_Init runs only through its Handles clause.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            ' Each trace array holds the control, Nothing, two integers and a flag. In this file
            ' the flag is True for literal markup and False for server controls.
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 125, 68, True})
            Return literal
        End Function

        ''' <summary>
        ''' Type.GetType is called with throwOnError False, so a missing assembly returns Nothing
        ''' instead of throwing. GetMethod can also return Nothing if no method has that name.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' The target is Nothing because the helper method is static.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlMeta
            Dim meta As New System.Web.UI.HtmlControls.HtmlMeta()
            ' The attribute is set as raw markup through IAttributeAccessor, so it renders
            ' verbatim next to the Content value.
            DirectCast(meta, System.Web.UI.IAttributeAccessor).SetAttribute("http-equiv", "Content-Type")
            meta.Content = "text/html; charset=utf-8"
            Me.__PageInspector_SetTraceData(New Object() {meta, Nothing, 216, 68, False})
            Return meta
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control5() As System.Web.UI.HtmlControls.HtmlTitle
            Dim title As New System.Web.UI.HtmlControls.HtmlTitle()
            ' The title has no text here, so the page title stays empty unless page code sets it.
            Me.__PageInspector_SetTraceData(New Object() {title, Nothing, 290, 15, False})
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlHead
            Dim head As New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim meta As System.Web.UI.HtmlControls.HtmlMeta = __BuildControl__control4()
            Dim title As System.Web.UI.HtmlControls.HtmlTitle
            Dim parser As System.Web.UI.IParserAccessor = head
            ' Children render in the order they are added, so the meta tag comes before the title
            ' inside the head.
            parser.AddParsedSubObject(meta)
            title = __BuildControl__control5()
            parser.AddParsedSubObject(title)
            Me.__PageInspector_SetTraceData(New Object() {head, Nothing, 193, 121, False})
            Return head
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 314, 14, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    <div>" & vbCrLf & "    " & vbCrLf & "    </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 360, 35, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim form As New System.Web.UI.HtmlControls.HtmlForm()
            ' The form is assigned to form1 before its children are added, so page code can reach
            ' the form through that field.
            form1 = form
            form.ID = "form1"
            ' The form's only child is the literal containing the empty div.
            Dim content As System.Web.UI.LiteralControl = __BuildControl__control7()
            Dim parser As System.Web.UI.IParserAccessor = form
            parser.AddParsedSubObject(content)
            Me.__PageInspector_SetTraceData(New Object() {form, Nothing, 328, 74, False})
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 402, 20, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As globalexceptionhandler_aspx)
            ' Culture is set up before any control is created.
            InitializeCulture()
            Dim doctype As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim head As System.Web.UI.HtmlControls.HtmlHead
            Dim bodyStart As System.Web.UI.LiteralControl
            Dim form As System.Web.UI.HtmlControls.HtmlForm
            Dim bodyEnd As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' Each AddParsedSubObject call appends to the page, so the call order fixes the
            ' rendered document order: doctype, head, body start, form, body end. Swapping two
            ' calls moves their markup.
            parser.AddParsedSubObject(doctype)
            head = __BuildControl__control3()
            parser.AddParsedSubObject(head)
            bodyStart = __BuildControl__control6()
            parser.AddParsedSubObject(bodyStart)
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            bodyEnd = __BuildControl__control8()
            parser.AddParsedSubObject(bodyEnd)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The tree is built after base initialization, so the base page is ready before
            ' controls are attached, and before the dependencies are registered.
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput makes the form, query string and cookie collections validate their
            ' contents when they are first read. The services page does not make this call.
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -134377919
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
