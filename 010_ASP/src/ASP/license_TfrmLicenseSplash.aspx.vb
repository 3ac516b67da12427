Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class for license_TfrmLicenseSplash.aspx. It inherits the code-behind class and builds
    ''' the whole control tree in code, so the order of the AddParsedSubObject calls is the order in
    ''' which the markup renders. Inherited fields such as tbox_customerNumber are assigned here as
    ''' each control is created.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_calranex_license_tfrmlicensesplash_aspx
        Inherits Global.licensing_calranex_license_TfrmLicenseSplash

        ''' <summary>
        ''' Shared by all instances in the AppDomain and set once, by the first constructor to run.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the dependency list wrapped by GetWrappedFileDependencies, which
        ''' FrameworkInitialize passes to AddWrappedFileDependencies on each request. Nothing in
        ''' this class reads its contents; it is only stored and handed on. It stays Nothing until
        ''' the constructor's first-run block has finished.
        ''' </summary>
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Shared, so it is resolved once when the type is first used. If the BrowserLink tracing
        ''' assembly cannot be loaded, this stays Nothing and every __PageInspector_SetTraceData
        ''' call does nothing, so the page renders the same either way.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        ''' <summary>
        ''' ASP.NET creates a new page instance for each request it serves, so this constructor runs
        ''' once per request. Only the block guarded by the shared flag is limited to the first
        ''' instance. The path, the dependency setup and the timeout must all be in place before
        ''' FrameworkInitialize builds the control tree.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Sub New()
            ' Runs the code-behind's constructor first. If that constructor set
            ' AppRelativeVirtualPath or ScriptTimeout, the assignments below overwrite it.
            MyBase.New()
            ' Set before anything else in the constructor. Server-side resolution of relative URLs
            ' for this page starts from this path's folder, ~/licensing/calranex/.
            Me.AppRelativeVirtualPath = "~/licensing/calranex/license_TfrmLicenseSplash.aspx"
            ' The flag is Shared, so this block runs only for the first instance in the AppDomain.
            ' Later instances reuse __fileDependencies exactly as the first one built it.
            If Not __initialized Then
                ' VB array bounds are inclusive, so dependencies(1) holds two elements, at indexes
                ' 0 and 1.
                Dim dependencies(1) As String
                ' Index 0 is the markup file. It is the same string as AppRelativeVirtualPath
                ' above, so the page's own path and its first dependency change together.
                dependencies(0) = "~/licensing/calranex/license_TfrmLicenseSplash.aspx"
                ' Index 1 is the code file, named as the markup path plus ".vb". Both entries are
                ' app-relative ("~"), so they do not name a fixed virtual directory.
                dependencies(1) = "~/licensing/calranex/license_TfrmLicenseSplash.aspx.vb"
                ' Both paths must name the files that make up this page. If the markup or code
                ' file is renamed, this list has to change too, because FrameworkInitialize
                ' attaches the stored result on every request.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is set only after GetWrappedFileDependencies has returned. If that call
                ' throws, the flag stays False and the next instance runs the whole block again.
                ' If two instances reach the block before either sets the flag, each builds a list
                ' from the same two paths, and the later assignment is the one kept.
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30000000 lets a request run for about 347 days
            ' (30,000,000 / 86,400 ≈ 347.2). It is set in the constructor, so every request this
            ' page serves gets it again. ASP.NET ignores this limit when the application runs with
            ' debug compilation.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers in the base class such as Page_Load are not attached by
        ''' method name. They run only if attached explicitly, for example with a Handles clause.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                ' When a lifecycle handler is added to the code-behind, it has to be wired with
                ' Handles or AddHandler. A sub that is only named Page_Init or Page_PreRender is
                ' never called on this page, and nothing reports that.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds the first top-level child: two blank lines, the doctype and the opening html tag,
        ''' as one fixed string. Nothing before the head is a server control, so code cannot change
        ''' this text. Its trace length, 68, equals the literal's character count: 2 + 2 + 15 for
        ''' the doctype + 2 + 2 + 43 for the html tag + 2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            ' The two leading line breaks render before the doctype. Browsers accept whitespace
            ' ahead of a doctype, so the document keeps standards mode.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            ' Each trace entry passes the control, Nothing, two integers and a flag. The flag is
            ' True for LiteralControl entries and False for server controls. A container's pair
            ' covers its children's pairs: form1 has 445 and 7959 (445 to 8404), which encloses
            ' its first child at 477 and its last at 8373 + 24 = 8397. Containers record their
            ' entry after their children are built, so children are traced first.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 147, 68, True})
            ' Each builder returns an unparented control. The parent's AddParsedSubObject call is
            ' what places it in the tree, so a builder must be called from its parent's builder.
            ' Calling a builder twice creates a second control, and for builders that store to a
            ' field, the field then points at the newer one.
            Return ctrl
        End Function

        ''' <summary>
        ''' Finds a public method by name on the BrowserLink trace helper. It returns Nothing when
        ''' the helper type is not available.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            ' With both flags False, GetType returns Nothing instead of throwing when the assembly
            ' or type is missing, and it matches the type name case-sensitively.
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            ' The string names an exact assembly version and public key token, so a helper type is
            ' found only if that identity can be resolved in the running application. When it is
            ' not found, nothing is reported and the page carries on without tracing.
            If helperType IsNot Nothing Then
                ' GetMethod returns Nothing when no public method has this name. It throws
                ' AmbiguousMatchException if more than one overload does.
                Return helperType.GetMethod(helperName)
            Else
                ' The caller stores this Nothing in the shared field. A shared field initializer
                ' runs once per type, so a missing helper is not looked up again for the life of
                ' the AppDomain.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Forwards trace data to the resolved helper, or does nothing when no helper was found.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            ' The check is repeated on each call. When no helper exists, each traced control costs
            ' one comparison, but the caller has still allocated its five-element argument array.
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' The target is Nothing, so the resolved method must be Shared. Anything it throws
                ' arrives wrapped in TargetInvocationException and escapes from the
                ' control-building method that called here.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        ''' <summary>
        ''' Creates the head's title element with no text of its own. It is not stored in a field,
        ''' so code reaches it only through the page's Title or Header, not by name.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlTitle
            Dim ctrl As HtmlTitle = New HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 242, 15, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' HtmlMeta has typed properties for name, content, http-equiv and scheme but none for
        ''' charset. The charset attribute therefore goes through IAttributeAccessor instead of a
        ''' typed setter.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlMeta
            Dim ctrl As HtmlMeta = New HtmlMeta()
            ' Set as a raw attribute, so the tag renders as charset="utf-8" exactly as written.
            CType(ctrl, IAttributeAccessor).SetAttribute("charset", "utf-8")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 263, 24, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Mixes both routes to attributes: http-equiv is written raw, while Content uses the typed
        ''' property. Both end up on the same meta tag. Because this meta sits in the head's first
        ''' children, it stays ahead of anything that code later appends to the header.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlMeta
            Dim ctrl As HtmlMeta = New HtmlMeta()
            CType(ctrl, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
            ' "IE=11" tells Internet Explorer to use its IE11 document mode instead of a
            ' compatibility mode.
            ctrl.Content = "IE=11"
            ' 293 + 53 = 346. The viewport meta is traced at 352, so 6 characters between the two
            ' spans belong to no traced entry; they are whitespace in the head markup.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 293, 53, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Name and Content render as the name and content attributes. "width=device-width,
        ''' initial-scale=1" makes mobile browsers lay out the page at the device width with no
        ''' initial zoom, which the responsive column classes further down (col-xs-6, col-xs-12)
        ''' depend on.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As HtmlMeta
            Dim ctrl As HtmlMeta = New HtmlMeta()
            ctrl.Name = "viewport"
            ctrl.Content = "width=device-width, initial-scale=1"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 352, 70, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the head and its four children in order, then traces the head itself. The pairs
        ''' line up end to end: the doctype literal ends at 147 + 68 = 215, where the head starts,
        ''' and the head ends at 215 + 216 = 431, where the body literal starts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlHead
            ' Built with the tag name "head". Once it is on the page it becomes Page.Header, which
            ' Page.Title and header-level registration depend on.
            Dim ctrl As HtmlHead = New HtmlHead("head")
            Dim parser As IParserAccessor = ctrl
            ' The empty HtmlTitle comes first and is where a title set from code renders. The
            ' charset meta must stay near the top of the head, because browsers look for it only
            ' in the first 1024 bytes.
            parser.AddParsedSubObject(Me.__BuildControl__control4())
            ' The charset meta is added second, straight after the title. This keeps it within the
            ' first bytes of output that the existing note on this method requires.
            parser.AddParsedSubObject(Me.__BuildControl__control5())
            parser.AddParsedSubObject(Me.__BuildControl__control6())
            parser.AddParsedSubObject(Me.__BuildControl__control7())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 215, 216, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the literal between the head and form1. It holds the opening body tag and the
        ''' indentation before the form.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            ' The body tag is plain literal text, not a server control, so its attributes cannot
            ' be changed from code. form1 is the outermost server container.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            ' 431 + 14 = 445, exactly where form1's entry begins. Adjacent siblings' spans meet
            ' with no gap here.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 431, 14, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literals like this one reproduce the markup's line breaks and indentation
        ''' between server controls. Removing one changes only the whitespace in the output, but the
        ''' trace spans of its neighbours would then no longer meet.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 477, 10, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' A HiddenField starts with Value as an empty string. Until code or the browser sets a
        ''' value, it renders an empty value and posts an empty string back.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_SoftphoneSession() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            ' The field is assigned before the ID is set, so it refers to this instance as soon as
            ' the control exists. Every control stored in a field here follows the same order.
            Me.hid_SoftphoneSession = ctrl
            ' The posted value is matched to this field by the name rendered from this ID, so
            ' renaming it changes which posted value the field picks up.
            ctrl.ID = "hid_SoftphoneSession"
            ' 487 + 60 = 547, the start of the next whitespace literal. Each hidden field in form1
            ' and the literal after it follow this end-to-start pattern.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 487, 60, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 547, 10, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Like every control stored in a field here, hid_License is declared in the code-behind
        ''' but only created in this builder. Reading Me.hid_License before FrameworkInitialize has
        ''' built the tree gives Nothing.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_License() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_License = ctrl
            ctrl.ID = "hid_License"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 557, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 608, 10, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The hidden fields render in the order form1 adds them. Scripts that locate these inputs
        ''' by position rather than by id would depend on that order.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_SoftphoneApi() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_SoftphoneApi = ctrl
            ctrl.ID = "hid_SoftphoneApi"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 618, 56, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 674, 10, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' This is the fourth and last hidden field before the blank line in the markup. The next
        ''' four are the real and trial pairs.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_disableSoftphoneApiStart() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_disableSoftphoneApiStart = ctrl
            ctrl.ID = "hid_disableSoftphoneApiStart"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 684, 68, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "        " & vbCrLf & "        ")
            ' The trace length 20 is the literal's length: line break (2) + 8 spaces + line break
            ' (2) + 8 spaces. The ordinary separators are 2 + 8 = 10 characters, as their entries
            ' show.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 752, 20, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The real and trial pairs each keep a customer number and a licence key in separate
        ''' hidden fields. These are distinct from the visible tbox_customerNumber and
        ''' tbox_licenseKey inputs in wizard_option_real, and this class links none of them.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_real_customerNumber() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_real_customerNumber = ctrl
            ctrl.ID = "hid_real_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 772, 63, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 835, 10, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' 845 + 59 = 904, where the following separator begins. The same end-to-start check holds
        ''' for all eight hidden fields.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_real_licenseKey() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_real_licenseKey = ctrl
            ctrl.ID = "hid_real_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 845, 59, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 904, 10, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Only the ID differs between this builder and hid_trial_licenseKey. Each ID must stay
        ''' unique within form1, or building the page fails with a duplicate-ID error.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_trial_customerNumber() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_trial_customerNumber = ctrl
            ctrl.ID = "hid_trial_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 914, 64, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 978, 10, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_trial_licenseKey() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_trial_licenseKey = ctrl
            ctrl.ID = "hid_trial_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 988, 60, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens the page's main container div, which stays open across every remaining child of
        ''' form1. The literal from __BuildControl__control70 closes it. 1048 + 89 = 1137 is where
        ''' div_loading_wrapper starts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "        <div class=""container w-100 TfrmLicenseSplash"">" & vbCrLf & vbCrLf & "            " & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1048, 89, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1210, 18, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The div is built with no children, so it renders empty unless code adds content. It is
        ''' the only server control inside div_loading_wrapper, placed between two whitespace
        ''' literals.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_loading() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_loading = ctrl
            ctrl.ID = "div_loading"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_loading")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1228, 59, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1287, 14, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Children render in the order added: indentation, div_loading, then indentation. The span
        ''' 1137 + 170 = 1307 ends where the logo literal starts. The last child ends at 1287 + 14 =
        ''' 1301, so 6 characters of the wrapper's span come after its children, the length of a
        ''' closing &lt;/div&gt;.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_loading_wrapper() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_loading_wrapper = ctrl
            ctrl.ID = "div_loading_wrapper"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_loading_wrapper")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control18())
            parser.AddParsedSubObject(Me.__BuildControldiv_loading())
            parser.AddParsedSubObject(Me.__BuildControl__control19())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1137, 170, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Besides the logo, this literal opens the "row footer" div and its first col-xs-6 column,
        ''' which stay open around btn_webLink. The next literal closes the first column and opens
        ''' the second, and the one after btn_terminateSoftware closes that column and the row. The
        ''' two half-width columns fill the 12-column row (6 + 6).
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            ' "assets/logo.png" is a relative URL in static markup, so the browser resolves it
            ' against the page URL, giving licensing/calranex/assets/logo.png under the application
            ' root.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            <div class=""logo"">" & vbCrLf & "                <img src=""assets/logo.png"" />" & vbCrLf & "            </div>" & vbCrLf & "            <hr />" & vbCrLf & "            <div class=""row footer"">" & vbCrLf & "                <div class=""col-xs-6"">" & vbCrLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1307, 221, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' HtmlButton renders a button element with its children as content. This one has none, so
        ''' it renders with no caption unless code adds one. Its class differs from
        ''' btn_terminateSoftware only in btn-success versus btn-primary.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_webLink() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btn_webLink = ctrl
            ' type="button" stops the button from submitting form1, since a button element without
            ' a type submits its form by default. Every HtmlButton on this page sets it.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-success btn-w-180")
            ctrl.ID = "btn_webLink"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1528, 97, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            ' Sits between the two footer buttons. It ends the left column and opens a
            ' right-aligned one, so btn_terminateSoftware renders at the row's right edge.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "                <div class=""col-xs-6 text-right"">" & vbCrLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1625, 97, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The second footer button, in the text-right column. Like btn_webLink it starts with no
        ''' content and, being type="button", never submits form1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_terminateSoftware() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btn_terminateSoftware = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-primary btn-w-180")
            ctrl.ID = "btn_terminateSoftware"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1722, 107, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LiteralControl
            ' Closes the footer's right column and the row, then adds the blank line and
            ' indentation that come before the first modal section.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "            </div>" & vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1829, 60, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As LiteralControl
            ' Opens the modal-dialog and modal-content divs, which the literal from
            ' __BuildControl__control29 closes. div_dialog_body and div_dialog_footer sit between
            ' them.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        ")
            ' 1989 + 157 = 2146, the start of div_dialog_body. The dialog section's own span
            ' begins at 1889, so its opening tag takes the first 100 characters before this
            ' literal.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1989, 157, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' An empty modal-body div. Any text the dialog shows has to be added to it at run time.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_dialog_body() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_dialog_body = ctrl
            ctrl.ID = "div_dialog_body"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal-body")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2146, 66, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            ' Indentation between the dialog body and footer. 2212 + 26 = 2238 is where
            ' div_dialog_footer's span starts.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2212, 26, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LiteralControl
            ' data-dismiss="modal" lets Bootstrap close the enclosing modal on click with no
            ' server round trip. The icon and the lit_dialog_deactivate_cancel text share one
            ' button, whose closing tag is in the next literal.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            <button type=""button"" class=""btn btn-secondary"" data-dismiss=""modal""><i class=""fal fa-times""></i>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2302, 127, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Literal's default mode writes Text without HTML encoding, so whatever is assigned here
        ''' is sent as markup. With no Text set it renders nothing, and the cancel button then shows
        ''' only its icon.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllit_dialog_deactivate_cancel() As Literal
            Dim ctrl As Literal = New Literal()
            Me.lit_dialog_deactivate_cancel = ctrl
            ctrl.ID = "lit_dialog_deactivate_cancel"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2429, 64, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            ' Closes the cancel button opened in the literal before lit_dialog_deactivate_cancel.
            ' The opening and closing halves of that plain button are split across the two
            ' literals around the Literal control.
            Dim ctrl As LiteralControl = New LiteralControl("</button>" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2493, 39, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' No whitespace precedes the icon markup, so the check icon and the confirm text render
        ''' next to each other inside the button.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl("<i class=""fal fa-check""></i>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2620, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Same rule as the cancel text: Text is written unencoded, and when it is empty the
        ''' confirm button shows only the check icon.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllit_dialog_deactivate_confirm() As Literal
            Dim ctrl As Literal = New Literal()
            Me.lit_dialog_deactivate_confirm = ctrl
            ctrl.ID = "lit_dialog_deactivate_confirm"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2648, 65, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Unlike the cancel button, this is a server HtmlButton and has no data-dismiss attribute,
        ''' so Bootstrap does not close the dialog when it is clicked. Any response to the click
        ''' comes from code outside this class. 2532 + 190 = 2722 is where the next literal starts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_dialog_deactivate() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btn_dialog_deactivate = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-primary")
            ctrl.ID = "btn_dialog_deactivate"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control27())
            ' The check icon renders before lit_dialog_deactivate_confirm, both inside
            ' btn_dialog_deactivate.
            parser.AddParsedSubObject(Me.__BuildControllit_dialog_deactivate_confirm())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2532, 190, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2722, 26, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Footer order is the cancel button (literal, text, closing literal) and then
        ''' btn_dialog_deactivate. Changing the order of these AddParsedSubObject calls swaps the
        ''' buttons on screen. 2238 + 516 = 2754 is where the literal closing the dialog starts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_dialog_footer() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_dialog_footer = ctrl
            ctrl.ID = "div_dialog_footer"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal-footer")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control25())
            parser.AddParsedSubObject(Me.__BuildControllit_dialog_deactivate_cancel())
            parser.AddParsedSubObject(Me.__BuildControl__control26())
            parser.AddParsedSubObject(Me.__BuildControlbtn_dialog_deactivate())
            parser.AddParsedSubObject(Me.__BuildControl__control28())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2238, 516, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            ' Closes modal-content and then modal-dialog, in reverse order of opening. The section
            ' tag itself is closed by git_section_dialog when it renders.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2754, 66, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The first of three modal sections. Each is a section element with the same three
        ''' attributes, and each is built from an opening literal, server children and a closing
        ''' literal. 1889 + 941 = 2830 is where the separator after it starts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlgit_section_dialog() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("section")
            Me.git_section_dialog = ctrl
            ctrl.ID = "git_section_dialog"
            ' The "modal fade" class with aria-hidden="true" keeps this section hidden until
            ' script shows it as a Bootstrap modal. The loading and message sections follow the
            ' same pattern.
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
            CType(ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
            CType(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control23())
            parser.AddParsedSubObject(Me.__BuildControldiv_dialog_body())
            parser.AddParsedSubObject(Me.__BuildControl__control24())
            parser.AddParsedSubObject(Me.__BuildControldiv_dialog_footer())
            parser.AddParsedSubObject(Me.__BuildControl__control29())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1889, 941, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            ' The same blank-line-plus-indent separator, 2 + 2 + 12 = 16 characters, is used
            ' between the three modal sections.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2830, 16, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            ' Opens three divs that the literal from __BuildControl__control33 closes.
            ' div_loading_body and div_loading_image sit inside the innermost one.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        <div class=""modal-body text-center"">" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2947, 223, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The class value is set even though it is an empty string, so the tag carries a class
        ''' attribute with no value instead of none at all.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_loading_body() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_loading_body = ctrl
            ctrl.ID = "div_loading_body"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3170, 57, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            ' Indentation between the loading text and the image holder. 3227 + 30 = 3257 is where
            ' div_loading_image starts.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3227, 30, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The image is built with no ImageUrl set here. What it shows therefore comes from the
        ''' skin or from code that sets it later.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlimg_loading_image() As Image
            Dim ctrl As Image = New Image()
            Me.img_loading_image = ctrl
            ' ApplyStyleSheetSkin runs before the other properties are set, so values assigned
            ' here or later in code override the StyleSheetTheme skin, not the other way round.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "img_loading_image"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3300, 51, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Holds only img_loading_image and has no class attribute. 3257 + 100 = 3357 is where the
        ''' closing literal starts, and inside it the image spans 3300 to 3351.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_loading_image() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_loading_image = ctrl
            ctrl.ID = "div_loading_image"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControlimg_loading_image())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3257, 100, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            ' Closes modal-body, modal-content and modal-dialog, the three divs that
            ' __BuildControl__control31 opened, innermost first.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3357, 98, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The second modal section, built the same way as git_section_dialog. Its span is 2846 +
        ''' 619 = 3465, which ends where the next separator begins.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlgit_section_loading() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("section")
            Me.git_section_loading = ctrl
            ctrl.ID = "git_section_loading"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
            CType(ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
            CType(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control31())
            parser.AddParsedSubObject(Me.__BuildControldiv_loading_body())
            parser.AddParsedSubObject(Me.__BuildControl__control32())
            parser.AddParsedSubObject(Me.__BuildControldiv_loading_image())
            parser.AddParsedSubObject(Me.__BuildControl__control33())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2846, 619, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3465, 16, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As LiteralControl
            ' Opens three divs. The literal from __BuildControl__control37 closes only the
            ' innermost, modal-body, and the footer sits after it inside modal-content.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        <div class=""modal-body row"">" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3582, 215, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Pairs with div_message_body: col-xs-2 plus col-xs-10 makes 12 columns. Inside the
        ''' "modal-body row" div, the icon and the message text therefore share one row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_message_icon() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_message_icon = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-2")
            ctrl.ID = "div_message_icon"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3797, 65, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3862, 30, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' An empty column for the message text, filled at run time like the other empty divs on
        ''' this page.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_message_body() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_message_body = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-10")
            ctrl.ID = "div_message_body"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3892, 66, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As LiteralControl
            ' Closes only modal-body. modal-content stays open so that div_section_message_footer
            ' sits inside it, below the body.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3958, 58, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As LiteralControl
            ' The same cancel-button markup as __BuildControl__control25. Here the text between
            ' the two halves is lit_error_close, not the dialog's cancel text.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            <button type=""button"" class=""btn btn-secondary"" data-dismiss=""modal""><i class=""fal fa-times""></i>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4089, 127, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Same unencoded-Text rule as the other Literal controls. The close button shows only its
        ''' icon while Text is empty.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllit_error_close() As Literal
            Dim ctrl As Literal = New Literal()
            Me.lit_error_close = ctrl
            ctrl.ID = "lit_error_close"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4216, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl("</button>" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4267, 35, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The message footer holds only the close button. Unlike the dialog footer there is no
        ''' server button, so every way out of this modal in the markup is data-dismiss. 4016 + 292
        ''' = 4308.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_section_message_footer() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_section_message_footer = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal-footer")
            ctrl.ID = "div_section_message_footer"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control38())
            parser.AddParsedSubObject(Me.__BuildControllit_error_close())
            parser.AddParsedSubObject(Me.__BuildControl__control39())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4016, 292, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As LiteralControl
            ' Closes modal-content and modal-dialog. With the modal-body closed earlier, all three
            ' divs that __BuildControl__control35 opened are now closed.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4308, 66, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The third modal section has seven children, two more than the dialog section, because
        ''' the icon and body columns sit side by side. 3481 + 903 = 4384 is where the separator
        ''' after it starts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlgit_section_message() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("section")
            Me.git_section_message = ctrl
            ctrl.ID = "git_section_message"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
            CType(ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
            CType(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control35())
            parser.AddParsedSubObject(Me.__BuildControldiv_message_icon())
            parser.AddParsedSubObject(Me.__BuildControl__control36())
            parser.AddParsedSubObject(Me.__BuildControldiv_message_body())
            parser.AddParsedSubObject(Me.__BuildControl__control37())
            parser.AddParsedSubObject(Me.__BuildControldiv_section_message_footer())
            parser.AddParsedSubObject(Me.__BuildControl__control40())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3481, 903, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "            " & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4384, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens a row and a wizard_box_outer div around btn_wizard_goto_real. The next literal
        ''' closes both, so this first option box sits in a row of its own.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control42() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""row"">" & vbCrLf & "                    <div class=""wizard_box_outer"">" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4475, 113, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' This is a plain div, not a button element. It renders empty, takes no keyboard focus by
        ''' default and never submits form1, so any click handling is attached outside this class.
        ''' The other wizard_box_inner divs are the same.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_wizard_goto_real() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.btn_wizard_goto_real = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "wizard_box_inner")
            ctrl.ID = "btn_wizard_goto_real"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4588, 77, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control43() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4665, 70, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As LiteralControl
            ' Opens the outer box inside wizard_landing_row_lite_disabled. This row holds only the
            ' trial box, with no column class.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <div class=""wizard_box_outer"">" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4805, 78, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_wizard_goto_trial() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.btn_wizard_goto_trial = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "wizard_box_inner")
            ctrl.ID = "btn_wizard_goto_trial"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4883, 78, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control45() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4961, 46, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' This row's class is plain "row", while its sibling also carries lite_enabled. The two
        ''' rows differ only by that class, by whether they have columns, and by whether they
        ''' contain a lite box. 4735 + 278 = 5013.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlwizard_landing_row_lite_disabled() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.wizard_landing_row_lite_disabled = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "row")
            ctrl.ID = "wizard_landing_row_lite_disabled"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control44())
            parser.AddParsedSubObject(Me.__BuildControlbtn_wizard_goto_trial())
            parser.AddParsedSubObject(Me.__BuildControl__control45())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4735, 278, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control46() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5013, 18, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control47() As LiteralControl
            ' Opens the left col-xs-6 box, with pr-8. The next literal opens the right one, with
            ' pl-8, so the lite and trial boxes each take half of the 12-column row (6 + 6).
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <div class=""col-xs-6 wizard_box_outer pr-8"">" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5113, 92, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The only lite box on the page, and it exists only inside the lite_enabled row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_wizard_goto_lite() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.btn_wizard_goto_lite = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "wizard_box_inner")
            ctrl.ID = "btn_wizard_goto_lite"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5205, 77, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control48() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""col-xs-6 wizard_box_outer pl-8"">" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5282, 120, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' A separate ID is needed because both landing rows carry a trial button and IDs must be
        ''' unique on the page. Reusing btn_wizard_goto_trial here would make ASP.NET reject the
        ''' duplicate.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_wizard_goto_trial_2() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.btn_wizard_goto_trial_2 = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "wizard_box_inner")
            ctrl.ID = "btn_wizard_goto_trial_2"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5402, 80, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control49() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5482, 46, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Both the lite-disabled row and this row are always added to wizard_landing. Nothing in
        ''' this class hides either one.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlwizard_landing_row_lite_enabled() As HtmlGenericControl
            ' Builds the two-column row: the lite box on the left, the second trial box on the
            ' right. 5031 + 503 = 5534 is where the closing separator begins.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.wizard_landing_row_lite_enabled = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "row lite_enabled")
            ctrl.ID = "wizard_landing_row_lite_enabled"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control47())
            parser.AddParsedSubObject(Me.__BuildControlbtn_wizard_goto_lite())
            parser.AddParsedSubObject(Me.__BuildControl__control48())
            parser.AddParsedSubObject(Me.__BuildControlbtn_wizard_goto_trial_2())
            parser.AddParsedSubObject(Me.__BuildControl__control49())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5031, 503, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control50() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5534, 14, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Children in order: the real-licence box row, the lite-disabled row and the lite-enabled
        ''' row, each separated by whitespace literals. 4412 + 1142 = 5554 is where the separator
        ''' before wizard_options begins.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlwizard_landing() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.wizard_landing = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "wizard_landing")
            ctrl.ID = "wizard_landing"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control42())
            parser.AddParsedSubObject(Me.__BuildControlbtn_wizard_goto_real())
            parser.AddParsedSubObject(Me.__BuildControl__control43())
            parser.AddParsedSubObject(Me.__BuildControlwizard_landing_row_lite_disabled())
            parser.AddParsedSubObject(Me.__BuildControl__control46())
            parser.AddParsedSubObject(Me.__BuildControlwizard_landing_row_lite_enabled())
            parser.AddParsedSubObject(Me.__BuildControl__control50())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4412, 1142, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control51() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5554, 16, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control52() As LiteralControl
            ' Opens the wizard_back div that holds only btn_wizard_back. The next literal closes
            ' it, before the two option panels.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""wizard_back"">" & vbCrLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5633, 65, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' A type="button" server button with no content. It sits above both option panels and does
        ''' not submit form1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_wizard_back() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btn_wizard_back = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-light")
            ctrl.ID = "btn_wizard_back"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5698, 89, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control53() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                </div>" & vbCrLf & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5787, 44, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control54() As LiteralControl
            ' Opens the h3. lit_option_real_header supplies its text and the next literal closes
            ' it, so the heading is empty until that Literal gets Text.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <h3>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5875, 26, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Text is written unencoded inside the h3. The header therefore accepts markup, and it
        ''' renders as an empty heading when no Text is set.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllit_option_real_header() As Literal
            Dim ctrl As Literal = New Literal()
            Me.lit_option_real_header = ctrl
            ctrl.ID = "lit_option_real_header"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5901, 70, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control55() As LiteralControl
            ' Closes the h3 and opens the first "control-group mt-3 pos-rel" group. The
            ' customer-number label and input share that group.
            Dim ctrl As LiteralControl = New LiteralControl("</h3>" & vbCrLf & "                    " & vbCrLf & "                    <div class=""control-group mt-3 pos-rel"">" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5971, 115, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label renders its Text, so this label is empty until code assigns one. It is built
        ''' before its input, so it comes first in the output.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_customerNumber() As Label
            Dim ctrl As Label = New Label()
            Me.lbl_customerNumber = ctrl
            ' The skin is applied first and CssClass second, so this class replaces any CssClass
            ' the skin supplies.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.CssClass = "control-label pos-abs"
            ' The "for" value is a fixed string, not AssociatedControlID. It points at the input
            ' only while that input renders with the id "tbox_customerNumber". Renaming that
            ' control or changing its ClientIDMode requires updating this string.
            CType(ctrl, IAttributeAccessor).SetAttribute("for", "tbox_customerNumber")
            ctrl.ID = "lbl_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6086, 121, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control56() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6207, 26, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' HtmlInputText already defaults to type "text", and the raw attribute repeats it. No
        ''' value or maxlength is set, so the field starts empty and accepts whatever length the
        ''' browser posts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_customerNumber() As HtmlInputText
            Dim ctrl As HtmlInputText = New HtmlInputText()
            Me.tbox_customerNumber = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "form-control")
            ctrl.ID = "tbox_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6233, 82, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control57() As LiteralControl
            ' Closes the customer-number group and opens an identical one for the licence key, so
            ' both fields get the same spacing and positioning classes.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""control-group mt-3 pos-rel"">" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6315, 116, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_licenseKey() As Label
            Dim ctrl As Label = New Label()
            Me.lbl_licenseKey = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.CssClass = "control-label pos-abs"
            ' Same rule as the customer-number label: this string must match the rendered id of
            ' tbox_licenseKey.
            CType(ctrl, IAttributeAccessor).SetAttribute("for", "tbox_licenseKey")
            ctrl.ID = "lbl_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6431, 113, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control58() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6544, 26, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Built exactly like tbox_customerNumber. On postback its Value holds the posted text,
        ''' read through the request form that request validation checks.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_licenseKey() As HtmlInputText
            Dim ctrl As HtmlInputText = New HtmlInputText()
            Me.tbox_licenseKey = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "form-control")
            ctrl.ID = "tbox_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6570, 78, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control59() As LiteralControl
            ' Closes the licence-key group and opens a text-right group, so btn_activateSoftware
            ' is right-aligned under the two inputs.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""control-group mt-3 text-right"">" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6648, 119, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Being type="button", this button never submits form1 by itself. Anything that sends the
        ''' two inputs to the server has to do so through other code.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_activateSoftware() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btn_activateSoftware = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-secondary btn-w-180")
            ctrl.ID = "btn_activateSoftware"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6767, 108, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control60() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6875, 46, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Unlike wizard_option_trial, this panel has no class attribute. Its thirteen children
        ''' run: heading, two label/input groups, then the activate button. 5831 + 1096 = 6927 is
        ''' where the separator before the trial panel begins.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlwizard_option_real() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.wizard_option_real = ctrl
            ctrl.ID = "wizard_option_real"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control54())
            parser.AddParsedSubObject(Me.__BuildControllit_option_real_header())
            parser.AddParsedSubObject(Me.__BuildControl__control55())
            parser.AddParsedSubObject(Me.__BuildControllbl_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control56())
            parser.AddParsedSubObject(Me.__BuildControltbox_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control57())
            parser.AddParsedSubObject(Me.__BuildControllbl_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control58())
            parser.AddParsedSubObject(Me.__BuildControltbox_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control59())
            parser.AddParsedSubObject(Me.__BuildControlbtn_activateSoftware())
            parser.AddParsedSubObject(Me.__BuildControl__control60())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5831, 1096, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control61() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6927, 20, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control62() As LiteralControl
            ' Opens a row and a full-width centred column for div_trial_hint_text. The next
            ' literal closes both before the countdown's row begins.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <div class=""row"">" & vbCrLf & "                        <div class=""col-xs-12 text-center"">" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7020, 130, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' An empty div, centred by the column around it. Its text is supplied at run time.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_trial_hint_text() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_trial_hint_text = ctrl
            ctrl.ID = "div_trial_hint_text"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "justify-content-center")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7150, 82, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control63() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""row"">" & vbCrLf & "                        <div class=""col-xs-12 text-center"">" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7232, 190, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control64() As LiteralControl
            ' The initial text of div_trial_hint_countdown, in hours:minutes:seconds form. It is a
            ' literal child, so setting the div's InnerText or InnerHtml on the server replaces
            ' it.
            Dim ctrl As LiteralControl = New LiteralControl("00:00:00")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7503, 8, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The countdown's only child is the "00:00:00" literal, whose trace length 8 matches its
        ''' character count. The div spans 7422 + 95 = 7517, and the child ends at 7503 + 8 = 7511,
        ''' leaving 6 characters for the closing tag.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_trial_hint_countdown() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_trial_hint_countdown = ctrl
            ctrl.ID = "div_trial_hint_countdown"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "justify-content-center")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control64())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7422, 95, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control65() As LiteralControl
            ' Opens the row that holds all three start buttons. Each button gets its own col-xs-12
            ' column, so they stack vertically in one row.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""row"">" & vbCrLf & "                        <div class=""col-xs-12 text-center"">" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7517, 190, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' ID is set between the two raw attributes here, but the rendered output is the same
        ''' either way. The ID only decides the id and name, and SetAttribute only adds to the
        ''' attribute collection.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_startTRIAL() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btn_startTRIAL = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btn_startTRIAL"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-secondary btn-w-240")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7707, 102, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control66() As LiteralControl
            ' Closes TRIAL's column and opens LITE's without closing the row, so the three button
            ' columns share the row that __BuildControl__control65 opened.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                        <div class=""col-xs-12 text-center"">" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7809, 123, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_startLITE() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btn_startLITE = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btn_startLITE"
            ' LITE and DEMO get the top margin class mt-3. TRIAL, first in its column, does not.
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-secondary btn-w-240 mt-3")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7932, 106, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control67() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                        <div class=""col-xs-12 text-center"">" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8038, 123, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The last of the three start buttons. The literal after it closes both its column and the
        ''' row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_startDEMO() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btn_startDEMO = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btn_startDEMO"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-secondary btn-w-240 mt-3")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8161, 106, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control68() As LiteralControl
            ' Closes the last column and the shared button row, then indents before the panel's
            ' own closing tag.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8267, 78, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The trial panel has eleven children, alternating literals and server controls. It starts
        ''' and ends with a literal, so every wrapper div that opens inside it also closes inside
        ''' it. 6947 + 1404 = 8351.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlwizard_option_trial() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.wizard_option_trial = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "wizard_option_trial")
            ctrl.ID = "wizard_option_trial"
            Dim parser As IParserAccessor = ctrl
            ' Render order inside the trial panel: hint text, countdown, then the TRIAL, LITE and
            ' DEMO buttons. Each sits in a row or column wrapper opened by the literal just before
            ' it.
            parser.AddParsedSubObject(Me.__BuildControl__control62())
            parser.AddParsedSubObject(Me.__BuildControldiv_trial_hint_text())
            parser.AddParsedSubObject(Me.__BuildControl__control63())
            parser.AddParsedSubObject(Me.__BuildControldiv_trial_hint_countdown())
            parser.AddParsedSubObject(Me.__BuildControl__control65())
            parser.AddParsedSubObject(Me.__BuildControlbtn_startTRIAL())
            parser.AddParsedSubObject(Me.__BuildControl__control66())
            parser.AddParsedSubObject(Me.__BuildControlbtn_startLITE())
            parser.AddParsedSubObject(Me.__BuildControl__control67())
            parser.AddParsedSubObject(Me.__BuildControlbtn_startDEMO())
            parser.AddParsedSubObject(Me.__BuildControl__control68())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6947, 1404, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control69() As LiteralControl
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8351, 16, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' wizard_options contains the back button and both option panels. Its span 5570 + 2803 =
        ''' 8373 ends exactly where __BuildControl__control70 starts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlwizard_options() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.wizard_options = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "wizard_options")
            ctrl.ID = "wizard_options"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control52())
            parser.AddParsedSubObject(Me.__BuildControlbtn_wizard_back())
            parser.AddParsedSubObject(Me.__BuildControl__control53())
            ' Both the real-licence panel and the trial panel are always built, with
            ' btn_wizard_back placed above them.
            parser.AddParsedSubObject(Me.__BuildControlwizard_option_real())
            parser.AddParsedSubObject(Me.__BuildControl__control61())
            parser.AddParsedSubObject(Me.__BuildControlwizard_option_trial())
            parser.AddParsedSubObject(Me.__BuildControl__control69())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5570, 2803, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control70() As LiteralControl
            ' Closes the "container" div opened in the literal from __BuildControl__control17.
            ' Tags are split across separate literals throughout this class, so editing one side
            ' of a pair means editing the other side too.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8373, 24, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Besides its own children, HtmlForm writes the page's view-state hidden field inside the
        ''' form tag. It also owns the postback plumbing for every input listed here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            ' ASP.NET allows only one server form per page, so every input and hidden field on the
            ' page posts back through form1.
            Dim ctrl As HtmlForm = New HtmlForm()
            ' form1 is stored in a field before any child is built. Code in child builders could
            ' reach the form through the field, but not through a parent link until the
            ' AddParsedSubObject calls run.
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = ctrl
            ' Children render in the order added: eight hidden fields, the container opening, the
            ' loading wrapper, the logo and footer buttons, the three modal sections, the landing
            ' and options panels, and the container's closing literal.
            parser.AddParsedSubObject(Me.__BuildControl__control9())
            ' The hidden fields carry values between browser and server. On postback they hold
            ' whatever the browser sends at submit time, not what the server last wrote.
            parser.AddParsedSubObject(Me.__BuildControlhid_SoftphoneSession())
            parser.AddParsedSubObject(Me.__BuildControl__control10())
            parser.AddParsedSubObject(Me.__BuildControlhid_License())
            parser.AddParsedSubObject(Me.__BuildControl__control11())
            parser.AddParsedSubObject(Me.__BuildControlhid_SoftphoneApi())
            parser.AddParsedSubObject(Me.__BuildControl__control12())
            parser.AddParsedSubObject(Me.__BuildControlhid_disableSoftphoneApiStart())
            parser.AddParsedSubObject(Me.__BuildControl__control13())
            parser.AddParsedSubObject(Me.__BuildControlhid_real_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control14())
            parser.AddParsedSubObject(Me.__BuildControlhid_real_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control15())
            parser.AddParsedSubObject(Me.__BuildControlhid_trial_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control16())
            parser.AddParsedSubObject(Me.__BuildControlhid_trial_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control17())
            parser.AddParsedSubObject(Me.__BuildControldiv_loading_wrapper())
            parser.AddParsedSubObject(Me.__BuildControl__control20())
            parser.AddParsedSubObject(Me.__BuildControlbtn_webLink())
            parser.AddParsedSubObject(Me.__BuildControl__control21())
            parser.AddParsedSubObject(Me.__BuildControlbtn_terminateSoftware())
            parser.AddParsedSubObject(Me.__BuildControl__control22())
            parser.AddParsedSubObject(Me.__BuildControlgit_section_dialog())
            parser.AddParsedSubObject(Me.__BuildControl__control30())
            parser.AddParsedSubObject(Me.__BuildControlgit_section_loading())
            parser.AddParsedSubObject(Me.__BuildControl__control34())
            parser.AddParsedSubObject(Me.__BuildControlgit_section_message())
            parser.AddParsedSubObject(Me.__BuildControl__control41())
            ' wizard_landing and wizard_options are both built on every request. This class sets
            ' no visibility on either.
            parser.AddParsedSubObject(Me.__BuildControlwizard_landing())
            parser.AddParsedSubObject(Me.__BuildControl__control51())
            parser.AddParsedSubObject(Me.__BuildControlwizard_options())
            parser.AddParsedSubObject(Me.__BuildControl__control70())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 445, 7959, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control71() As LiteralControl
            ' Closes body and html. 8404 + 18 = 8422, so this literal starts exactly where form1's
            ' span ends and is the last traced text on the page.
            Dim ctrl As LiteralControl = New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8404, 18, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' __ctrl is the page itself. The top-level order is the document order: doctype and html
        ''' tag, head, body literal, form1, closing tags.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As licensing_calranex_license_tfrmlicensesplash_aspx)
            ' InitializeCulture runs before any control is created, so a culture chosen there
            ' already applies while the tree is being built.
            Me.InitializeCulture()
            ' __ctrl and Me are the same object when FrameworkInitialize calls this. Adding
            ' through __ctrl's parser makes these five controls the page's top-level children.
            Dim parser As IParserAccessor = __ctrl
            ' Order matters: doctype and html literal, head, body literal, form, closing literal.
            ' Moving any of these calls reorders the whole document.
            parser.AddParsedSubObject(Me.__BuildControl__control2())
            parser.AddParsedSubObject(Me.__BuildControl__control3())
            parser.AddParsedSubObject(Me.__BuildControl__control8())
            parser.AddParsedSubObject(Me.__BuildControlform1())
            parser.AddParsedSubObject(Me.__BuildControl__control71())
        End Sub

        ''' <summary>
        ''' ASP.NET calls FrameworkInitialize from ProcessRequest before the page lifecycle events.
        ''' Every control field is therefore already filled in when the code-behind's Init handlers
        ''' run.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base call must come first. Then the control tree is built, and only after that
            ' are the file dependencies attached and input validation switched on.
            MyBase.FrameworkInitialize()
            ' The tree is built during FrameworkInitialize, not in the constructor.
            ' AppRelativeVirtualPath and the shared dependency list are therefore already set by
            ' the time controls are created.
            Me.__BuildControlTree(Me)
            ' This passes the list built once by the first constructor, so each request attaches
            ' the same two paths without rebuilding them.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation for this request. From here on, reading Form,
            ' QueryString or Cookies throws HttpRequestValidationException when a value looks like
            ' markup, for example "<b" typed into tbox_customerNumber.
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' The value is a constant that does not depend on the markup. Editing the control tree
        ''' without changing it leaves the number the same, and changing it makes view state from
        ''' earlier renderings fail to load.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' This value is fixed for this page type and is used when view state is checked on
            ' postback. Changing it makes view state posted from an earlier rendering fail to
            ' load.
            Return -1928952025
        End Function

        ''' <summary>
        ''' Called by ASP.NET for each request to this page. The base implementation calls
        ''' FrameworkInitialize and then runs the lifecycle.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Only delegates to the base handler, which runs the page lifecycle.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
