Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class dev_xmlaccountsimporter_sendaccounts_aspx
    Inherits Global.dev_xmlAccountsImporter_sendAccounts

    Private Shared __initialized As Boolean

    Private Shared __fileDependencies As Object

    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/dev/xmlAccountsImporter/sendAccounts.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/dev/xmlAccountsImporter/sendAccounts.aspx"
            dependencies(1) = "~/dev/xmlAccountsImporter/sendAccounts.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As LiteralControl
        Dim control As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 129, 68, True})
        Return control
    End Function

    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
        Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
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
    Private Function __BuildControl__control4() As HtmlTitle
        Dim control As New HtmlTitle()
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 224, 15, False})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As LiteralControl
        Dim control As New LiteralControl(vbCrLf & "    <script src=""../../js/jquery.js""></script>" & vbCrLf & "    <script src=""../../js/jquery.snippet.js""></script>" & vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 239, 110, True})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As HtmlLink
        Dim control As New HtmlLink()
        control.Href = "../../css/jquery.snippet.css"
        CType(control, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 349, 61, False})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlHead
        Dim control As New HtmlHead("head")
        Dim title As HtmlTitle = Me.__BuildControl__control4()
        Dim scripts As LiteralControl
        Dim link As HtmlLink
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(title)
        scripts = Me.__BuildControl__control5()
        parser.AddParsedSubObject(scripts)
        link = Me.__BuildControl__control6()
        parser.AddParsedSubObject(link)
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 197, 222, False})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As LiteralControl
        Dim control As New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 419, 14, True})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As LiteralControl
        Dim control As New LiteralControl(vbCrLf & "        <div>" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 465, 29, True})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlfile_upload() As FileUpload
        Dim control As New FileUpload()
        Me.file_upload = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = "file_upload"
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 494, 50, False})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As LiteralControl
        Dim control As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 544, 14, True})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_send() As Button
        Dim control As New Button()
        Me.btn_send = control
        control.ApplyStyleSheetSkin(Me)
        control.ID = "btn_send"
        control.Text = "Send"
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 558, 55, False})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As LiteralControl
        Dim control As New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        <pre>" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 613, 45, True})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllit_xml() As Literal
        Dim control As New Literal()
        Me.lit_xml = control
        control.ID = "lit_xml"
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 658, 43, False})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As LiteralControl
        Dim control As New LiteralControl(vbCrLf & "        </pre>" & vbCrLf & "        <script type=""text/javascript"">" & vbCrLf & "            $(function(){" & vbCrLf & "                $('pre').snippet('xml', { style: 'acid' })" & vbCrLf & "            });" & vbCrLf & "        </script>" & vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 701, 186, True})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim control As New HtmlForm()
        Me.form1 = control
        control.ID = "form1"
        Dim divStart As LiteralControl = Me.__BuildControl__control8()
        Dim upload As FileUpload
        Dim spacer As LiteralControl
        Dim send As Button
        Dim preStart As LiteralControl
        Dim xml As Literal
        Dim script As LiteralControl
        Dim parser As IParserAccessor = control
        parser.AddParsedSubObject(divStart)
        upload = Me.__BuildControlfile_upload()
        parser.AddParsedSubObject(upload)
        spacer = Me.__BuildControl__control9()
        parser.AddParsedSubObject(spacer)
        send = Me.__BuildControlbtn_send()
        parser.AddParsedSubObject(send)
        preStart = Me.__BuildControl__control10()
        parser.AddParsedSubObject(preStart)
        xml = Me.__BuildControllit_xml()
        parser.AddParsedSubObject(xml)
        script = Me.__BuildControl__control11()
        parser.AddParsedSubObject(script)
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 433, 461, False})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As LiteralControl
        Dim control As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 894, 20, True})
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As dev_xmlaccountsimporter_sendaccounts_aspx)
        Me.InitializeCulture()
        Dim header As LiteralControl = Me.__BuildControl__control2()
        Dim head As HtmlHead
        Dim bodyStart As LiteralControl
        Dim form As HtmlForm
        Dim footer As LiteralControl
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(header)
        head = Me.__BuildControl__control3()
        parser.AddParsedSubObject(head)
        bodyStart = Me.__BuildControl__control7()
        parser.AddParsedSubObject(bodyStart)
        form = Me.__BuildControlform1()
        parser.AddParsedSubObject(form)
        footer = Me.__BuildControl__control12()
        parser.AddParsedSubObject(footer)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1219757622
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
