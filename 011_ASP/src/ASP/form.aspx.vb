' Builds the fixed markup of the form page as a server control tree: literal HTML text, a head
' holding a title, and a server form containing a placeholder and a save button.
' FrameworkInitialize calls BuildControlTree, which asks each Build function for one control and
' appends it to the page in document order; BuildHead and BuildForm1 do the same for their own
' children. Every Build function also hands its control to SetTraceData, which forwards to an
' optional helper method resolved once by reflection and does nothing when that helper is absent.
' Shared fields hold the dependency list and the helper, filled on first use and reused by every
' later instance.
Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class for "~/form.aspx" that inherits form, so the ph_form, btn_save and form1 controls
    ''' it creates are stored in members reachable from that base type's code.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class form_aspx
        Inherits Global.form

        ''' <summary>
        ''' Set by the first constructor run so the dependency list is built only once per
        ''' application domain; later instances reuse fileDependencies.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Wrapped form of the page and code-behind paths, registered with
        ''' AddWrappedFileDependencies on every instance.
        ''' </summary>
        Private Shared fileDependencies As Object
        ''' <summary>
        ''' Resolved once when the type is first used; it stays Nothing when the helper type cannot
        ''' be found, which turns every SetTraceData call into a no-op.
        ''' </summary>
        Private Shared setTraceDataMethod As MethodInfo = LoadPageInspectorHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/form.aspx"
            ' Only the first instance pays for wrapping the two paths; later constructors skip
            ' straight to the timeout.
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/form.aspx"
                dependencies(1) = "~/form.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' Runs for every instance, outside the one-time block, so each request gets this
            ' script timeout, which is measured in seconds.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False means handlers such as Page_Load are not bound to events by their names; any event
        ''' handling must be wired explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Dim result As Boolean = False
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Produces the literal text that opens the document, the doctype and the opening html
        ''' element, before the head. Each Build function follows the same pattern: create the
        ''' control, report it through SetTraceData, then return it for the caller to attach.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildDocumentStart() As LiteralControl
            Dim result As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf)
            Dim page As form_aspx = Me
            ' Five arguments go to the helper in this order: the control, Nothing, two integers
            ' and a flag that is True for the literal-text controls and False for the title, head,
            ' placeholder, button and form; nothing here reads them back.
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 89
            traceData(3) = 69
            traceData(4) = True
            page.SetTraceData(traceData)
            result = literal
            Return result
        End Function

        ''' <summary>
        ''' Looks the helper type up by its assembly-qualified name with throwOnError False, so a
        ''' missing assembly yields Nothing instead of an exception; GetMethod likewise returns
        ''' Nothing if no public method has that name.
        ''' </summary>
        Private Shared Function LoadPageInspectorHelper(helperName As String) As MethodInfo
            Dim result As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                result = helperType.GetMethod(helperName)
            Else
                result = Nothing
            End If
            Return result
        End Function

        ''' <summary>
        ''' Invokes the helper with no target instance, as a shared call; when the helper was not
        ''' found the trace step is skipped and page building continues unaffected.
        ''' </summary>
        Private Sub SetTraceData(parameters As Object())
            If setTraceDataMethod IsNot Nothing Then
                setTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildTitle() As HtmlTitle
            Dim result As HtmlTitle
            Dim title As New HtmlTitle()
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = title
            traceData(1) = Nothing
            traceData(2) = 185
            traceData(3) = 15
            traceData(4) = False
            page.SetTraceData(traceData)
            result = title
            Return result
        End Function

        ''' <summary>
        ''' Builds the head element with the title as its only child, so the title is attached to
        ''' the head before the head itself is reported and returned.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildHead() As HtmlHead
            Dim result As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = head
            traceData(1) = Nothing
            traceData(2) = 158
            traceData(3) = 51
            traceData(4) = False
            page.SetTraceData(traceData)
            result = head
            Return result
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBodyStart() As LiteralControl
            Dim result As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 209
            traceData(3) = 14
            traceData(4) = True
            page.SetTraceData(traceData)
            result = literal
            Return result
        End Function

        <DebuggerNonUserCode>
        Private Function BuildFormStart() As LiteralControl
            Dim result As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 255
            traceData(3) = 10
            traceData(4) = True
            page.SetTraceData(traceData)
            result = literal
            Return result
        End Function

        ''' <summary>
        ''' Creates the empty placeholder and stores it in ph_form before setting the ID, so the
        ''' member and the control tree share one instance.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildPhForm() As PlaceHolder
            Dim result As PlaceHolder
            Dim holder As New PlaceHolder()
            ph_form = holder
            holder.ID = "ph_form"
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = holder
            traceData(1) = Nothing
            traceData(2) = 265
            traceData(3) = 47
            traceData(4) = False
            page.SetTraceData(traceData)
            result = holder
            Return result
        End Function

        <DebuggerNonUserCode>
        Private Function BuildFormSpacer() As LiteralControl
            Dim result As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 312
            traceData(3) = 10
            traceData(4) = True
            page.SetTraceData(traceData)
            result = literal
            Return result
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBtnSave() As Button
            Dim result As Button
            Dim saveButton As New Button()
            btn_save = saveButton
            ' Applies the page's style sheet theme skin first; the ID assigned afterwards and any
            ' properties set later by page code take effect on top of the skin.
            saveButton.ApplyStyleSheetSkin(Me)
            saveButton.ID = "btn_save"
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = saveButton
            traceData(1) = Nothing
            traceData(2) = 322
            traceData(3) = 43
            traceData(4) = False
            page.SetTraceData(traceData)
            result = saveButton
            Return result
        End Function

        <DebuggerNonUserCode>
        Private Function BuildFormEnd() As LiteralControl
            Dim result As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    ")
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 365
            traceData(3) = 6
            traceData(4) = True
            page.SetTraceData(traceData)
            result = literal
            Return result
        End Function

        ''' <summary>
        ''' Builds the server form and fills it in markup order: leading whitespace, the
        ''' placeholder, a spacer, the save button and trailing whitespace. The order of the
        ''' AddParsedSubObject calls is the rendered order, so moving the BuildBtnSave call above
        ''' BuildPhForm would render the button before the placeholder's content.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function BuildForm1() As HtmlForm
            Dim result As HtmlForm
            Dim htmlForm As New HtmlForm()
            form1 = htmlForm
            htmlForm.ID = "form1"
            Dim formStart As LiteralControl = BuildFormStart()
            Dim holder As PlaceHolder
            Dim spacer As LiteralControl
            Dim saveButton As Button
            Dim formEnd As LiteralControl
            Dim parser As IParserAccessor = htmlForm
            parser.AddParsedSubObject(formStart)
            holder = BuildPhForm()
            parser.AddParsedSubObject(holder)
            spacer = BuildFormSpacer()
            parser.AddParsedSubObject(spacer)
            saveButton = BuildBtnSave()
            parser.AddParsedSubObject(saveButton)
            formEnd = BuildFormEnd()
            parser.AddParsedSubObject(formEnd)
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = htmlForm
            traceData(1) = Nothing
            traceData(2) = 223
            traceData(3) = 155
            traceData(4) = False
            page.SetTraceData(traceData)
            result = htmlForm
            Return result
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDocumentEnd() As LiteralControl
            Dim result As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Dim page As form_aspx = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 378
            traceData(3) = 20
            traceData(4) = True
            page.SetTraceData(traceData)
            result = literal
            Return result
        End Function

        ''' <summary>
        ''' Appends the top-level pieces to the page in document order: opening text, head, body
        ''' opening, form and closing text. InitializeCulture runs first so the culture is in place
        ''' before any control is created.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Sub BuildControlTree(control As form_aspx)
            InitializeCulture()
            Dim documentStart As LiteralControl = BuildDocumentStart()
            Dim head As HtmlHead
            Dim bodyStart As LiteralControl
            Dim htmlForm As HtmlForm
            Dim documentEnd As LiteralControl
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(documentStart)
            head = BuildHead()
            parser.AddParsedSubObject(head)
            bodyStart = BuildBodyStart()
            parser.AddParsedSubObject(bodyStart)
            htmlForm = BuildForm1()
            parser.AddParsedSubObject(htmlForm)
            documentEnd = BuildDocumentEnd()
            parser.AddParsedSubObject(documentEnd)
        End Sub

        ''' <summary>
        ''' Runs the base initialization first, then builds the tree, so every control exists before
        ''' later page events run. Dependencies are registered on each instance from the shared
        ''' list.
        ''' </summary>
        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            ' Turns on request validation, so later reads of form, query string or cookie values
            ' are checked for potentially dangerous input and raise an exception when it is found.
            Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a constant value that identifies this page type.
        ''' </summary>
        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Dim result As Integer = -1467667388
            Return result
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
