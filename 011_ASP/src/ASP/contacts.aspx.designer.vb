Option Strict On
Option Explicit On


Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class contacts_aspx
    Inherits Global.contacts

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/contacts.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/contacts.aspx"
            dependencies(1) = "~/contacts.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf)
        Dim page As contacts_aspx = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 97
        traceData(3) = 69
        traceData(4) = True
        page.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
        Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlTitle
        Dim title As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
        Dim page As contacts_aspx = Me
        Dim traceData(4) As Object
        traceData(0) = title
        traceData(1) = Nothing
        traceData(2) = 193
        traceData(3) = 15
        traceData(4) = False
        page.__PageInspector_SetTraceData(traceData)
        Return title
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlHead
        Dim head As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
        Dim title As System.Web.UI.HtmlControls.HtmlTitle = __BuildControl__control4()
        Dim parser As System.Web.UI.IParserAccessor = head
        parser.AddParsedSubObject(title)
        Dim page As contacts_aspx = Me
        Dim traceData(4) As Object
        traceData(0) = head
        traceData(1) = Nothing
        traceData(2) = 166
        traceData(3) = 51
        traceData(4) = False
        page.__PageInspector_SetTraceData(traceData)
        Return head
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        Dim page As contacts_aspx = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 217
        traceData(3) = 14
        traceData(4) = True
        page.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "    ")
        Dim page As contacts_aspx = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 263
        traceData(3) = 8
        traceData(4) = True
        page.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
        Dim form As System.Web.UI.HtmlControls.HtmlForm = New System.Web.UI.HtmlControls.HtmlForm()
        form1 = form
        form.ID = "form1"
        Dim literal As System.Web.UI.LiteralControl = __BuildControl__control6()
        Dim parser As System.Web.UI.IParserAccessor = form
        parser.AddParsedSubObject(literal)
        Dim page As contacts_aspx = Me
        Dim traceData(4) As Object
        traceData(0) = form
        traceData(1) = Nothing
        traceData(2) = 231
        traceData(3) = 47
        traceData(4) = False
        page.__PageInspector_SetTraceData(traceData)
        Return form
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
        Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        Dim page As contacts_aspx = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 278
        traceData(3) = 20
        traceData(4) = True
        page.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As contacts_aspx)
        InitializeCulture()
        Dim header As System.Web.UI.LiteralControl = __BuildControl__control2()
        Dim head As System.Web.UI.HtmlControls.HtmlHead
        Dim bodyStart As System.Web.UI.LiteralControl
        Dim form As System.Web.UI.HtmlControls.HtmlForm
        Dim footer As System.Web.UI.LiteralControl
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(header)
        head = __BuildControl__control3()
        parser.AddParsedSubObject(head)
        bodyStart = __BuildControl__control5()
        parser.AddParsedSubObject(bodyStart)
        form = __BuildControlform1()
        parser.AddParsedSubObject(form)
        footer = __BuildControl__control7()
        parser.AddParsedSubObject(footer)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
        Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1616687229
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
