Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' The class inherits from licensing_calranex_v2_license_TfrmLicenseSplash, which declares every
''' control field assigned below, such as form1, hid_License and tbox_licenseKey. This class only
''' builds the control tree, records the file dependencies, turns on request validation and sets
''' page-wide options. It leaves event handling to the base class. Changing what a field holds
''' therefore means changing the builder that assigns it here, while the field's type has to keep
''' matching the declaration in the base class.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class licensing_calranex_v2_license_tfrmlicensesplash_aspx
    Inherits Global.licensing_calranex_v2_license_TfrmLicenseSplash

    ''' <summary>
    ''' Guards the one-time setup in the constructor. As a Shared field it starts False when the
    ''' type is loaded. It stays True for the life of the application domain once the first instance
    ''' has stored __fileDependencies. The test and the assignment are not done under a lock, so two
    ''' first requests at the same moment can each build the list. Both build it from the same two
    ''' fixed paths.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Holds the value GetWrappedFileDependencies returns for the two paths. It is typed Object and
    ''' is never inspected in this class. FrameworkInitialize passes it back to
    ''' AddWrappedFileDependencies on every request, so it has to be set before the first
    ''' FrameworkInitialize runs. The constructor ensures this, because a page is always constructed
    ''' before its FrameworkInitialize is called.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' Resolved once per application domain, when the type is first used. The value is Nothing
    ''' whenever the helper assembly cannot be loaded, and every trace call then does nothing.
    ''' </summary>
    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    ''' <summary>
    ''' The debugger steps over methods carrying this attribute unless configured otherwise.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The base constructor runs first, so anything it sets up in the code-behind class already
        ' exists before this constructor assigns the virtual path, fills the Shared dependency
        ' list and sets Server.ScriptTimeout.
        MyBase.New()
        ' The page's path from the application root, where ~ is the root. Controls resolve ~ URLs
        ' against it.
        Me.AppRelativeVirtualPath = "~/licensing/calranex-v2/license_TfrmLicenseSplash.aspx"
        ' Only the first instance in the application domain builds the dependency list; it is then
        ' shared through the Shared fields, and later instances skip to the timeout. The flag is
        ' set only after __fileDependencies has been stored.
        If (__initialized = False) Then
            ' An upper bound of 1 gives two elements, indexes 0 and 1: the markup file and its
            ' code-behind.
            Dim dependencies() As String = New String(1) {}
            ' Both entries use the ~ form, so they resolve from the application root whatever URL
            ' the current request came in on.
            dependencies(0) = "~/licensing/calranex-v2/license_TfrmLicenseSplash.aspx"
            ' Index 1 holds the code-behind source. The array has exactly two slots, so a third
            ' dependency needs the upper bound in the New String(1) expression raised to 2 first,
            ' or the assignment to index 2 throws IndexOutOfRangeException.
            dependencies(1) = "~/licensing/calranex-v2/license_TfrmLicenseSplash.aspx.vb"
            ' Converts the path array once. Every later request reuses the stored result instead
            ' of converting the same two paths again.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' The flag is set only after a successful conversion. If GetWrappedFileDependencies
            ' throws, the flag stays False, the exception leaves the constructor, and the next
            ' construction of this page tries the whole setup again.
            __initialized = True
        End If
        ' ScriptTimeout is in seconds. 30000000 s ÷ 86400 s per day ≈ 347 days, so a long-running
        ' request on this page is in effect never cut off. The value is set on every construction,
        ' which means once per request. ASP.NET ignores it while debug is on in the compilation
        ' configuration.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            ' Returning False means page events are not bound by method name. A handler such as
            ' Page_Load runs only if it is attached explicitly, for example with a Handles clause.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Each __BuildControl function has the same shape. It creates one control and, when the
    ''' control has an ID, stores it in its inherited field. It then sets attributes, builds its
    ''' children and adds them in document order, reports the finished control to the trace helper
    ''' and returns it. The caller adds the returned control to its own Controls. This one returns
    ''' the page's leading text: two blank lines, the DOCTYPE and the opening html tag with its
    ''' XHTML namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As LiteralControl
        ' Only whitespace precedes the DOCTYPE. Anything else placed before it, even an HTML
        ' comment, can push older IE engines into quirks mode.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        ' The trace array holds the control, Nothing, two integers and a Boolean. In this class
        ' the Boolean is True for every LiteralControl and False for every other control, whether
        ' Literal, Label, hidden field or HTML control. The integers differ from control to
        ' control. Nothing in this class reads any of these values; they are only forwarded.
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 150, 68, True})
        ' __BuildControlTree adds this text as the page's first child, ahead of the head.
        Return __ctrl
    End Function

    ''' <summary>
    ''' Called only from the Shared field initializer of __PageInspector_SetTraceDataMethod. The
    ''' type lookup and the method lookup therefore run once per application domain, not once per
    ''' request or per control.
    ''' </summary>
    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
        ' The assembly-qualified name fixes the name, version and public key token. throwOnError
        ' and ignoreCase are both False. A missing or different assembly therefore yields Nothing
        ' instead of an exception, and the type name must match case exactly.
        Dim helperClass As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        ' Type.GetType found the type, which means its assembly loaded. The method lookup that
        ' follows can still find nothing, and that case also leaves tracing off.
        If helperClass IsNot Nothing Then
            ' GetMethod returns Nothing when no public method has that name. That leaves tracing
            ' off, the same as when the type is missing.
            Return helperClass.GetMethod(helperName)
        Else
            ' With no helper type there is nothing to bind. __PageInspector_SetTraceData then
            ' skips every call for the life of the application domain, because the Shared field is
            ' never resolved again.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Each builder calls this only after its control is fully configured and, for containers,
    ''' after all children have been added. Whatever the helper receives is therefore the finished
    ''' subtree for that control. The method reads only the Shared MethodInfo, so it behaves the
    ''' same for every page instance.
    ''' </summary>
    Private Sub __PageInspector_SetTraceData(ByVal parameters() As Object)
        ' Every control-building method ends with this call, so it has to stay a cheap no-op when
        ' the helper is absent.
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            ' The helper is invoked as a Shared method, hence the Nothing target, and the array is
            ' forwarded unread. An exception thrown inside the helper reaches the caller wrapped
            ' in a TargetInvocationException and stops the tree from being built.
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    ''' <summary>
    ''' Builds the title element. It is added as the first child of head, ahead of the three meta
    ''' elements.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlTitle
        ' Built with no text, so the title stays empty unless Page.Title is set.
        Dim __ctrl As HtmlTitle = New HtmlTitle()
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 245, 15, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the charset meta, the second child of head. Name and Content are left unset; only the
    ''' charset attribute is written.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlMeta
        Dim __ctrl As HtmlMeta = New HtmlMeta()
        ' HtmlMeta has no property for charset, so the attribute is written directly.
        CType(__ctrl, IAttributeAccessor).SetAttribute("charset", "utf-8")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 266, 24, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the X-UA-Compatible meta, the third child of head, placed directly after the charset
    ''' meta.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As HtmlMeta
        Dim __ctrl As HtmlMeta = New HtmlMeta()
        ' Set through IAttributeAccessor as a raw attribute name and value, together with the
        ' Content assigned on the next line.
        CType(__ctrl, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
        ' Asks Internet Explorer, and browsers embedding its engine, for the IE 11 document mode;
        ' other engines ignore this meta.
        __ctrl.Content = "IE=11"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 296, 53, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the viewport meta, the last child of head. Without it, mobile browsers lay the page
    ''' out at a desktop width, and the col-xs grid columns used further down would be scaled down
    ''' along with everything else.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As HtmlMeta
        Dim __ctrl As HtmlMeta = New HtmlMeta()
        __ctrl.Name = "viewport"
        ' width=device-width ties the layout width to the screen width, and initial-scale=1 starts
        ' the page at 100 % zoom.
        __ctrl.Content = "width=device-width, initial-scale=1"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 355, 70, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the server-side head. An HtmlHead in the page's tree becomes Page.Header. That lets
    ''' code-behind set Page.Title, which fills the empty HtmlTitle, or add style and script
    ''' controls at run time. A page may contain only one such head.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlHead
        ' The string argument is the tag name written to the output.
        Dim __ctrl As HtmlHead = New HtmlHead("head")
        Dim __ctrl1 As HtmlTitle = Me.__BuildControl__control4()
        ' Children render in the order they are added: title, charset meta, X-UA-Compatible meta,
        ' then viewport meta. IE honours X-UA-Compatible only when it precedes every head element
        ' other than title and meta, so new links or scripts belong after these.
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlMeta = Me.__BuildControl__control5()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As HtmlMeta = Me.__BuildControl__control6()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlMeta = Me.__BuildControl__control7()
        __parser.AddParsedSubObject(__ctrl4)
        ' The head reports itself to the trace helper only after its four children have been
        ' added.
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 218, 216, False})
        ' Returned to __BuildControlTree, which places it between the DOCTYPE text and the body
        ' opening.
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As LiteralControl
        ' Opens body; __BuildControl__control77 closes it along with html.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 434, 14, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Whitespace between the form opening and the first hidden field. Literal text like this only
    ''' keeps the rendered markup indented. Removing it changes spacing in the output and shifts
    ''' child indexes in form1's Controls, but the named fields still reach the same controls.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 480, 10, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the first of the hidden fields in form1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_SoftphoneSession() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        ' The control is stored in the inherited field before its ID is set, so page code reaches
        ' it through hid_SoftphoneSession. A HiddenField's Value is written into the rendered page
        ' and read back from the posted form. It holds only strings, and only what the browser
        ' sends back.
        Me.hid_SoftphoneSession = __ctrl
        ' The rendered name under which the browser posts the value back is derived from this ID.
        ' Any code or script that finds the field by that name depends on the ID staying the same.
        __ctrl.ID = "hid_SoftphoneSession"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 490, 60, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 550, 10, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Second hidden field. Like the other hidden fields it starts with an empty Value. Whatever it
    ''' holds at render time was set by code during this request or carried over from the previous
    ''' post.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_License() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hid_License = __ctrl
        __ctrl.ID = "hid_License"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 560, 51, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 611, 10, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Third hidden field, built exactly like hid_License apart from its ID.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_SoftphoneApi() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hid_SoftphoneApi = __ctrl
        __ctrl.ID = "hid_SoftphoneApi"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 621, 56, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 677, 10, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Fourth hidden field. It holds whatever string code or the browser puts into it. The control
    ''' does not parse that string as a Boolean or any other type, so every reader has to interpret
    ''' the text itself.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_disableSoftphoneApiStart() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hid_disableSoftphoneApiStart = __ctrl
        __ctrl.ID = "hid_disableSoftphoneApiStart"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 687, 68, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As LiteralControl
        ' Two line breaks, which leave a blank line in the output between the first four hidden
        ' fields and the next four.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        " & vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 755, 20, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Fifth hidden field, the first of the real and trial pairs. Nothing in this class copies
    ''' tbox_customerNumber into it. Any link between the visible box and this field is made outside
    ''' this class.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_real_customerNumber() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hid_real_customerNumber = __ctrl
        __ctrl.ID = "hid_real_customerNumber"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 775, 63, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 838, 10, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Sixth hidden field. It is the licence-key counterpart of hid_real_customerNumber, just as
    ''' tbox_licenseKey follows tbox_customerNumber in the visible form.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_real_licenseKey() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hid_real_licenseKey = __ctrl
        __ctrl.ID = "hid_real_licenseKey"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 848, 59, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 907, 10, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Seventh hidden field. No visible input anywhere in the tree has "trial" in its ID, so only
    ''' code or script outside this class can give this field a value.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_trial_customerNumber() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hid_trial_customerNumber = __ctrl
        __ctrl.ID = "hid_trial_customerNumber"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 917, 64, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 981, 10, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Last hidden field. The container markup opened in __BuildControl__control17 follows directly
    ''' after it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_trial_licenseKey() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hid_trial_licenseKey = __ctrl
        __ctrl.ID = "hid_trial_licenseKey"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 991, 60, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As LiteralControl
        ' The "<!--" at the end of this text opens an HTML comment that runs until the "-->" at
        ' the start of __BuildControl__control19. btn_terminateSoftware and its inner divs render
        ' inside that comment. The server control exists and its properties can be set, but the
        ' browser displays none of it. Moving or deleting either marker changes what becomes
        ' visible.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "        <div class=""container w-100 TfrmLicenseSplash"">" & vbCrLf & vbCrLf & "            <!--")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1051, 79, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the inner markup of btn_terminateSoftware: two nested, empty divs. The whole button
    ''' sits inside the HTML comment, so this markup never becomes elements in the browser.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl("<div><div></div></div>")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1203, 22, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds btn_terminateSoftware, a div with the class div_btn_terminate whose only child is the
    ''' nested-div text.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_terminateSoftware() As HtmlGenericControl
        ' The control is a div, not a button element, so it has no built-in click or submit
        ' action.
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.btn_terminateSoftware = __ctrl
        ' Here the class is set before the ID, while most builders set the ID first. The order of
        ' the two calls does not change the output, because the id attribute is written ahead of
        ' the other attributes either way.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "div_btn_terminate")
        __ctrl.ID = "btn_terminateSoftware"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control18()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1130, 101, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As LiteralControl
        ' Closes the HTML comment opened at the end of __BuildControl__control17. The logo path is
        ' relative, so the browser resolves it against the page URL. For this page it loads
        ' /licensing/calranex-v2/assets/logo.png under the application root.
        Dim __ctrl As LiteralControl = New LiteralControl("-->" & vbCrLf & vbCrLf & "            <div class=""logo"">" & vbCrLf & "                <img src=""assets/logo.png"" />" & vbCrLf & "            </div>" & vbCrLf & "            <div class=""sublogo"">" & vbCrLf & "                Softphone" & vbCrLf & "            </div>" & vbCrLf & vbCrLf & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1231, 204, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As LiteralControl
        ' Opens the modal-dialog and modal-content divs. __BuildControl__control26 closes both, so
        ' the two texts must change together.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1535, 157, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the body div of the first modal, the one inside git_section_dialog.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_dialog_body() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        ' Built with no children. It renders empty unless content is added before render.
        Me.div_dialog_body = __ctrl
        __ctrl.ID = "div_dialog_body"
        ' modal-body is the Bootstrap class for the padded content area between a modal's header
        ' and footer.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "modal-body")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1692, 66, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1758, 26, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As LiteralControl
        ' data-dismiss="modal" lets Bootstrap close the enclosing dialog on click, with no request
        ' to the server. The button text after the icon comes from lit_dialog_deactivate_cancel.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            <button type=""button"" class=""btn btn-secondary"" data-dismiss=""modal""><i class=""fal fa-times""></i>")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1848, 127, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the text of the cancel button. With no Text set, it renders nothing. A Literal in its
    ''' default mode writes Text as it is given, so markup placed in Text is rendered as markup, not
    ''' shown as plain characters.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllit_dialog_deactivate_cancel() As Literal
        Dim __ctrl As Literal = New Literal()
        Me.lit_dialog_deactivate_cancel = __ctrl
        __ctrl.ID = "lit_dialog_deactivate_cancel"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1975, 64, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the cancel button opened in __BuildControl__control22. lit_dialog_deactivate_cancel
    ''' renders between the two.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl("</button>" & vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2039, 39, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' The check icon, which becomes the first child of btn_dialog_deactivate, before its text
    ''' literal.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl("<i class=""fal fa-check""></i>")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2166, 28, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the text of the confirm button. It is added after the check icon inside
    ''' btn_dialog_deactivate.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllit_dialog_deactivate_confirm() As Literal
        Dim __ctrl As Literal = New Literal()
        Me.lit_dialog_deactivate_confirm = __ctrl
        __ctrl.ID = "lit_dialog_deactivate_confirm"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2194, 65, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_dialog_deactivate() As HtmlButton
        ' Unlike the cancel button, this button has no data-dismiss attribute, so clicking it does
        ' not close the dialog by itself.
        Dim __ctrl As HtmlButton = New HtmlButton()
        Me.btn_dialog_deactivate = __ctrl
        ' A button inside a form submits that form by default. type="button" turns that off, so a
        ' click does not post form1 by itself.
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ' btn-primary gives the confirm action the main button style. The cancel button beside it
        ' uses btn-secondary.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-primary")
        ' HtmlButton writes an onclick postback script only when a ServerClick handler is
        ' attached. Without one, and with type="button", a click does nothing until client script
        ' acts on it.
        __ctrl.ID = "btn_dialog_deactivate"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control24()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Literal = Me.__BuildControllit_dialog_deactivate_confirm()
        __parser.AddParsedSubObject(__ctrl2)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2078, 190, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2268, 26, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the footer of the first modal. Its children, in order, are the cancel button markup
    ''' around lit_dialog_deactivate_cancel, followed by the server button btn_dialog_deactivate.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_dialog_footer() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_dialog_footer = __ctrl
        __ctrl.ID = "div_dialog_footer"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "modal-footer")
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control22()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Literal = Me.__BuildControllit_dialog_deactivate_cancel()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control23()
        __parser.AddParsedSubObject(__ctrl3)
        ' The confirm button is added after the closing tag of the cancel button, so it renders
        ' after it in the footer.
        Dim __ctrl4 As HtmlButton = Me.__BuildControlbtn_dialog_deactivate()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control25()
        __parser.AddParsedSubObject(__ctrl5)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1784, 516, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As LiteralControl
        ' Closes the modal-content and modal-dialog divs opened in __BuildControl__control20. The
        ' section itself is closed by its own server control, not by this text.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2300, 66, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds git_section_dialog, the first of the three modal sections in form1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlgit_section_dialog() As HtmlGenericControl
        ' HtmlGenericControl writes whatever tag name it is given, here section, and closes it
        ' with a matching end tag after its children.
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("section")
        Me.git_section_dialog = __ctrl
        __ctrl.ID = "git_section_dialog"
        ' Bootstrap's modal classes keep this section hidden until script shows it. aria-hidden
        ' starts as true to match that state.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
        ' role="dialog" tells assistive technology that this section is a dialog.
        CType(__ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
        CType(__ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        ' The children follow in order: the dialog and content openings, div_dialog_body,
        ' whitespace, div_dialog_footer, and then the closing text.
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control20()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlGenericControl = Me.__BuildControldiv_dialog_body()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control21()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlGenericControl = Me.__BuildControldiv_dialog_footer()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control26()
        __parser.AddParsedSubObject(__ctrl5)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1435, 941, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2376, 16, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As LiteralControl
        ' Opens three divs: modal-dialog, modal-content and a centred modal-body.
        ' __BuildControl__control30 closes all three.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        <div class=""modal-body text-center"">" & vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2493, 223, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the text area of the loading modal. It has no children when it is built.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_loading_body() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_loading_body = __ctrl
        __ctrl.ID = "div_loading_body"
        ' An empty class is stored rather than none. Attributes("class") on this div therefore
        ' returns an empty string, not Nothing.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2716, 57, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2773, 30, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the loading image. No ImageUrl is set here, so the image source has to come from a
    ''' skin or from code that sets ImageUrl before render.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlimg_loading_image() As System.Web.UI.WebControls.Image
        Dim __ctrl As System.Web.UI.WebControls.Image = New System.Web.UI.WebControls.Image()
        Me.img_loading_image = __ctrl
        ' The skin from the page's style sheet theme is applied first. The ID and any property set
        ' after it override values coming from the skin.
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "img_loading_image"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2846, 51, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_loading_image() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_loading_image = __ctrl
        __ctrl.ID = "div_loading_image"
        ' The image is the only child of div_loading_image, so hiding that div hides the image
        ' with it.
        Dim __ctrl1 As System.Web.UI.WebControls.Image = Me.__BuildControlimg_loading_image()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2803, 100, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes modal-body, modal-content and modal-dialog in that order, matching the three divs
    ''' opened by __BuildControl__control28.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2903, 98, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds git_section_loading with the same three modal attributes as git_section_dialog. Its
    ''' body holds div_loading_body above div_loading_image.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlgit_section_loading() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("section")
        Me.git_section_loading = __ctrl
        __ctrl.ID = "git_section_loading"
        ' This section uses the same "modal fade" class as the other two sections, so Bootstrap
        ' handles all three the same way.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
        CType(__ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
        CType(__ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control28()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlGenericControl = Me.__BuildControldiv_loading_body()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control29()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlGenericControl = Me.__BuildControldiv_loading_image()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control30()
        __parser.AddParsedSubObject(__ctrl5)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2392, 619, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3011, 16, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As LiteralControl
        ' Opens modal-dialog, modal-content and a modal-body row. __BuildControl__control34 closes
        ' only the body, and __BuildControl__control37 closes the other two. The footer therefore
        ' sits inside modal-content but outside the body.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        <div class=""modal-body row"">" & vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3128, 215, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the left column of the body row in the message modal.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_message_icon() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_message_icon = __ctrl
        ' The icon column and the body column fill the 12 grid columns of the row: 2 + 10 = 12.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-2")
        __ctrl.ID = "div_message_icon"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3343, 65, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3408, 30, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the right column of the message row. It is empty when built, so message content has
    ''' to be added to it before render.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_message_body() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_message_body = __ctrl
        ' col-xs-10 pairs with the col-xs-2 on div_message_icon.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-10")
        __ctrl.ID = "div_message_body"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3438, 66, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control34() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3504, 58, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Same cancel markup as __BuildControl__control22. Here data-dismiss closes the message modal,
    ''' and lit_error_close supplies the button text.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            <button type=""button"" class=""btn btn-secondary"" data-dismiss=""modal""><i class=""fal fa-times""></i>")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3635, 127, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the text of the close button in the message modal. It stays empty until Text is set.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllit_error_close() As Literal
        Dim __ctrl As Literal = New Literal()
        Me.lit_error_close = __ctrl
        __ctrl.ID = "lit_error_close"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3762, 51, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the button opened in __BuildControl__control35.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control36() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl("</button>" & vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3813, 35, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the footer of the message modal. Unlike div_dialog_footer, it contains only the
    ''' dismiss button and no server button.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_section_message_footer() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_section_message_footer = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "modal-footer")
        __ctrl.ID = "div_section_message_footer"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control35()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Literal = Me.__BuildControllit_error_close()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control36()
        __parser.AddParsedSubObject(__ctrl3)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3562, 292, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3854, 66, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds git_section_message, the last of the three modal sections.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlgit_section_message() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("section")
        Me.git_section_message = __ctrl
        __ctrl.ID = "git_section_message"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
        CType(__ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
        CType(__ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        ' The children follow in order: the three openings, div_message_icon, whitespace,
        ' div_message_body, the close of the body, div_section_message_footer, and then the two
        ' remaining closing tags.
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control32()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlGenericControl = Me.__BuildControldiv_message_icon()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control33()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlGenericControl = Me.__BuildControldiv_message_body()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control34()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As HtmlGenericControl = Me.__BuildControldiv_section_message_footer()
        __parser.AddParsedSubObject(__ctrl6)
        Dim __ctrl7 As LiteralControl = Me.__BuildControl__control37()
        __parser.AddParsedSubObject(__ctrl7)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3027, 903, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control38() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "            " & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3930, 28, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Whitespace before the first landing row, the first child of wizard_landing.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control39() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4021, 18, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As LiteralControl
        ' Left spacer column. With the 10-column button and the right spacer, the row totals 1 +
        ' 10 + 1 = 12.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <div class=""col-xs-1""></div>" & vbCrLf & "                    ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4142, 72, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4301, 26, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the main text label of btn_wizard_goto_trial.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_wizard_goto_trial_master() As Label
        ' Label renders a span when AssociatedControlID is empty, as it is here. Its text stays
        ' empty until code sets Text.
        Dim __ctrl As Label = New Label()
        Me.lbl_wizard_goto_trial_master = __ctrl
        ' Applying the skin first lets the CssClass below replace any CssClass the skin sets.
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lbl_wizard_goto_trial_master"
        ' label_master is also the CssClass of lbl_wizard_goto_lite_master and
        ' lbl_wizard_goto_trial_2_master, so a style rule for this class applies to all three main
        ' labels.
        __ctrl.CssClass = "label_master"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4327, 96, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4423, 26, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the secondary label of btn_wizard_goto_trial. label_sub is also the CssClass of the
    ''' sub labels in the other two choice divs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_wizard_goto_trial_sub() As Label
        Dim __ctrl As Label = New Label()
        Me.lbl_wizard_goto_trial_sub = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lbl_wizard_goto_trial_sub"
        __ctrl.CssClass = "label_sub"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4449, 90, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4539, 22, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the clickable area of the first trial choice. It is a div, not a button, holding the
    ''' master label and the sub label.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_wizard_goto_trial() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.btn_wizard_goto_trial = __ctrl
        ' col-xs-10 fills the middle of the row, between the two one-column spacers.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-10 btn_wizard_goto_trial")
        __ctrl.ID = "btn_wizard_goto_trial"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control41()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Label = Me.__BuildControllbl_wizard_goto_trial_master()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control42()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As Label = Me.__BuildControllbl_wizard_goto_trial_sub()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control43()
        __parser.AddParsedSubObject(__ctrl5)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4214, 353, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Right spacer. The row itself is closed by the end tag of the
    ''' wizard_landing_row_lite_disabled control, not by this text.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control44() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <div class=""col-xs-1""></div>" & vbCrLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4567, 68, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds wizard_landing_row_lite_disabled, a server div that holds a spacer, the first trial
    ''' choice and a second spacer.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlwizard_landing_row_lite_disabled() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.wizard_landing_row_lite_disabled = __ctrl
        ' The row class makes the div a grid row for its col-xs children.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "row wizard_landing_row_lite_disabled")
        __ctrl.ID = "wizard_landing_row_lite_disabled"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control40()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlGenericControl = Me.__BuildControlbtn_wizard_goto_trial()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control44()
        __parser.AddParsedSubObject(__ctrl3)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4039, 602, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control45() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4641, 18, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control46() As LiteralControl
        ' Opens the lite row and its left spacer. __BuildControl__control50 closes the row before
        ' div_or, so div_or sits between the lite row and the trial row, outside both.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <div class=""row wizard_landing_row_lite"">" & vbCrLf & "                        <div class=""col-xs-1""></div>" & vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4737, 143, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control47() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4965, 30, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the main text label of btn_wizard_goto_lite.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_wizard_goto_lite_master() As Label
        Dim __ctrl As Label = New Label()
        Me.lbl_wizard_goto_lite_master = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lbl_wizard_goto_lite_master"
        __ctrl.CssClass = "label_master"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4995, 95, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control48() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5090, 30, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the secondary text label of btn_wizard_goto_lite.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_wizard_goto_lite_sub() As Label
        Dim __ctrl As Label = New Label()
        Me.lbl_wizard_goto_lite_sub = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lbl_wizard_goto_lite_sub"
        __ctrl.CssClass = "label_sub"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5120, 89, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control49() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5209, 26, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds btn_wizard_goto_lite, with the same two-label layout as btn_wizard_goto_trial.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_wizard_goto_lite() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.btn_wizard_goto_lite = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-10 btn_wizard_goto_lite")
        __ctrl.ID = "btn_wizard_goto_lite"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control47()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Label = Me.__BuildControllbl_wizard_goto_lite_master()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control48()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As Label = Me.__BuildControllbl_wizard_goto_lite_sub()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control49()
        __parser.AddParsedSubObject(__ctrl5)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4880, 361, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Right spacer of the lite row, followed by the end of that row. Whitespace then comes before
    ''' div_or.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control50() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        <div class=""col-xs-1""></div>" & vbCrLf & "                    </div>" & vbCrLf & "                    ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5241, 104, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds div_or, an empty div between the lite row and the trial row. It shows nothing unless
    ''' code or CSS gives it content.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_or() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_or = __ctrl
        __ctrl.ID = "div_or"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "div_or")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5345, 49, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control51() As LiteralControl
        ' Opens the trial row and its left spacer; __BuildControl__control55 closes the row.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <div class=""row wizard_landing_row_trial"">" & vbCrLf & "                        <div class=""col-xs-1""></div>" & vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5394, 144, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control52() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5627, 30, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the main text label of btn_wizard_goto_trial_2.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_wizard_goto_trial_2_master() As Label
        Dim __ctrl As Label = New Label()
        Me.lbl_wizard_goto_trial_2_master = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lbl_wizard_goto_trial_2_master"
        __ctrl.CssClass = "label_master"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5657, 98, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5755, 30, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the secondary text label of btn_wizard_goto_trial_2.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_wizard_goto_trial_2_sub() As Label
        Dim __ctrl As Label = New Label()
        Me.lbl_wizard_goto_trial_2_sub = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lbl_wizard_goto_trial_2_sub"
        __ctrl.CssClass = "label_sub"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5785, 92, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control54() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5877, 26, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_wizard_goto_trial_2() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.btn_wizard_goto_trial_2 = __ctrl
        ' Reuses the class btn_wizard_goto_trial from the first trial button. A CSS rule or script
        ' selecting by that class hits both buttons; only the IDs tell them apart.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-10 btn_wizard_goto_trial")
        __ctrl.ID = "btn_wizard_goto_trial_2"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control52()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Label = Me.__BuildControllbl_wizard_goto_trial_2_master()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control53()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As Label = Me.__BuildControllbl_wizard_goto_trial_2_sub()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control54()
        __parser.AddParsedSubObject(__ctrl5)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5538, 371, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Right spacer of the trial row, followed by the end of that row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        <div class=""col-xs-1""></div>" & vbCrLf & "                    </div>" & vbCrLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 5909, 100, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds wizard_landing_row_lite_enabled. It is not a grid row itself. It wraps the lite row,
    ''' div_or and the trial row, so hiding this one control hides all three together.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlwizard_landing_row_lite_enabled() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.wizard_landing_row_lite_enabled = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "lite_enabled")
        __ctrl.ID = "wizard_landing_row_lite_enabled"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control46()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlGenericControl = Me.__BuildControlbtn_wizard_goto_lite()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control50()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlGenericControl = Me.__BuildControldiv_or()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control51()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As HtmlGenericControl = Me.__BuildControlbtn_wizard_goto_trial_2()
        __parser.AddParsedSubObject(__ctrl6)
        Dim __ctrl7 As LiteralControl = Me.__BuildControl__control55()
        __parser.AddParsedSubObject(__ctrl7)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4659, 1356, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control56() As LiteralControl
        ' Opens a row that __BuildControl__control57 closes; btn_wizard_goto_real is its only
        ' content.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                <div class=""row"">" & vbCrLf & "                    ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6015, 57, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds btn_wizard_goto_real, a div with no children. Any visible content has to come from
    ''' code or CSS.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_wizard_goto_real() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.btn_wizard_goto_real = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "btn_wizard_goto_real")
        __ctrl.ID = "btn_wizard_goto_real"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6072, 81, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control57() As LiteralControl
        ' Closes the row opened in __BuildControl__control56.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6153, 38, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds wizard_landing, the block that holds every choice div on the landing view.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlwizard_landing() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.wizard_landing = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "wizard_landing")
        __ctrl.ID = "wizard_landing"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control39()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        ' The lite-disabled row and the lite-enabled block are both always added. Nothing in this
        ' class hides either one.
        Dim __ctrl2 As HtmlGenericControl = Me.__BuildControlwizard_landing_row_lite_disabled()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control45()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlGenericControl = Me.__BuildControlwizard_landing_row_lite_enabled()
        ' The lite-enabled block renders after the lite-disabled row, separated from it by
        ' whitespace.
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control56()
        __parser.AddParsedSubObject(__ctrl5)
        ' btn_wizard_goto_real comes last, alone in its own row.
        Dim __ctrl6 As HtmlGenericControl = Me.__BuildControlbtn_wizard_goto_real()
        __parser.AddParsedSubObject(__ctrl6)
        Dim __ctrl7 As LiteralControl = Me.__BuildControl__control57()
        __parser.AddParsedSubObject(__ctrl7)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3958, 2239, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control58() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6197, 16, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Whitespace before wizard_option_real, the first child of wizard_options.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control59() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6276, 20, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Opens the h3 around lit_option_real_header. __BuildControl__control61 closes it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control60() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <h3>")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6340, 26, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the heading text of wizard_option_real. It is empty until Text is set.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllit_option_real_header() As Literal
        Dim __ctrl As Literal = New Literal()
        Me.lit_option_real_header = __ctrl
        __ctrl.ID = "lit_option_real_header"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6366, 70, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control61() As LiteralControl
        ' Closes the h3 around lit_option_real_header and opens the first control-group. Each
        ' following text closes one group and opens the next, and __BuildControl__control67 closes
        ' the last.
        Dim __ctrl As LiteralControl = New LiteralControl("</h3>" & vbCrLf & "                    " & vbCrLf & "                    <div class=""control-group mt-3 pos-rel"">" & vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6436, 115, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the label shown above tbox_customerNumber.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_customerNumber() As Label
        Dim __ctrl As Label = New Label()
        Me.lbl_customerNumber = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.CssClass = "control-label pos-abs"
        ' AssociatedControlID is not set, so Label renders a span. This for attribute is written
        ' onto that span exactly as given, carrying the server ID tbox_customerNumber.
        CType(__ctrl, IAttributeAccessor).SetAttribute("for", "tbox_customerNumber")
        __ctrl.ID = "lbl_customerNumber"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6551, 121, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control62() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6672, 26, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltbox_customerNumber() As HtmlInputText
        ' HtmlInputText takes its Value back from the posted form, so what the user typed is still
        ' there after a postback. The posted value is subject to the request validation armed in
        ' FrameworkInitialize.
        Dim __ctrl As HtmlInputText = New HtmlInputText()
        Me.tbox_customerNumber = __ctrl
        ' HtmlInputText already renders the text type, so this attribute repeats the value it
        ' would have anyway.
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ' form-control is the Bootstrap style for text inputs.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "form-control")
        __ctrl.ID = "tbox_customerNumber"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6698, 82, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the customer-number group and opens the licence-key group.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control63() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""control-group mt-3 pos-rel"">" & vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6780, 116, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the label for tbox_licenseKey, set up the same way as lbl_customerNumber.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_licenseKey() As Label
        Dim __ctrl As Label = New Label()
        Me.lbl_licenseKey = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.CssClass = "control-label pos-abs"
        CType(__ctrl, IAttributeAccessor).SetAttribute("for", "tbox_licenseKey")
        __ctrl.ID = "lbl_licenseKey"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6896, 113, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control64() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7009, 26, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the licence-key box, set up like tbox_customerNumber. Its posted value goes through
    ''' the same request validation.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltbox_licenseKey() As HtmlInputText
        Dim __ctrl As HtmlInputText = New HtmlInputText()
        Me.tbox_licenseKey = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "form-control")
        __ctrl.ID = "tbox_licenseKey"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7035, 78, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the licence-key group and opens the right-aligned group that holds the two buttons.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control65() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""control-group mt-3 text-right"">" & vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7113, 119, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the back button of wizard_option_real. It is built with no children, so its text or
    ''' icon has to be supplied by code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_wizard_back() As HtmlButton
        Dim __ctrl As HtmlButton = New HtmlButton()
        Me.btn_wizard_back = __ctrl
        ' type="button" keeps a click from submitting form1, as on the other server buttons.
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ' btn-link makes the button look like a link. btn-back is shared with
        ' btn_wizard_back_dupl.
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-link btn-back")
        __ctrl.ID = "btn_wizard_back"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7232, 97, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control66() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7329, 26, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_activateSoftware() As HtmlButton
        Dim __ctrl As HtmlButton = New HtmlButton()
        Me.btn_activateSoftware = __ctrl
        ' As with btn_dialog_deactivate, type="button" keeps a click from submitting form1.
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-success btn-w-160")
        __ctrl.ID = "btn_activateSoftware"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7355, 106, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the last control-group, after btn_activateSoftware.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control67() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7461, 46, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds wizard_option_real. Its children are the heading, the customer-number group, the
    ''' licence-key group and the button group, in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlwizard_option_real() As HtmlGenericControl
        ' Unlike wizard_option_trial, this div is given no class attribute.
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.wizard_option_real = __ctrl
        __ctrl.ID = "wizard_option_real"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control60()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Literal = Me.__BuildControllit_option_real_header()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control61()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As Label = Me.__BuildControllbl_customerNumber()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control62()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As HtmlInputText = Me.__BuildControltbox_customerNumber()
        __parser.AddParsedSubObject(__ctrl6)
        Dim __ctrl7 As LiteralControl = Me.__BuildControl__control63()
        __parser.AddParsedSubObject(__ctrl7)
        Dim __ctrl8 As Label = Me.__BuildControllbl_licenseKey()
        __parser.AddParsedSubObject(__ctrl8)
        Dim __ctrl9 As LiteralControl = Me.__BuildControl__control64()
        __parser.AddParsedSubObject(__ctrl9)
        Dim __ctrl10 As HtmlInputText = Me.__BuildControltbox_licenseKey()
        __parser.AddParsedSubObject(__ctrl10)
        Dim __ctrl11 As LiteralControl = Me.__BuildControl__control65()
        __parser.AddParsedSubObject(__ctrl11)
        Dim __ctrl12 As HtmlButton = Me.__BuildControlbtn_wizard_back()
        __parser.AddParsedSubObject(__ctrl12)
        Dim __ctrl13 As LiteralControl = Me.__BuildControl__control66()
        __parser.AddParsedSubObject(__ctrl13)
        Dim __ctrl14 As HtmlButton = Me.__BuildControlbtn_activateSoftware()
        __parser.AddParsedSubObject(__ctrl14)
        Dim __ctrl15 As LiteralControl = Me.__BuildControl__control67()
        __parser.AddParsedSubObject(__ctrl15)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6296, 1217, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control68() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7513, 20, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control69() As LiteralControl
        ' Opens a row and a centred column. Each following text closes that pair and opens the
        ' next, and __BuildControl__control74 closes the last pair.
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    <div class=""row"">" & vbCrLf & "                        <div class=""col-xs-12 text-center"">" & vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7606, 130, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the hint text area of wizard_option_trial. It is empty when built.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_trial_hint_text() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_trial_hint_text = __ctrl
        __ctrl.ID = "div_trial_hint_text"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "justify-content-center")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7736, 82, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the first row and its column, then opens the countdown row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control70() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""row"">" & vbCrLf & "                        <div class=""col-xs-12 text-center"">" & vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7818, 190, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' The initial countdown text. It shows until code or script replaces it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control71() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl("00:00:00")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8089, 8, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_trial_hint_countdown() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.div_trial_hint_countdown = __ctrl
        __ctrl.ID = "div_trial_hint_countdown"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "justify-content-center")
        ' The countdown div starts with "00:00:00" as its only child. Setting InnerText or
        ' InnerHtml on div_trial_hint_countdown replaces that child.
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control71()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8008, 95, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the countdown row and opens the right-aligned button row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control72() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                    <div class=""row"">" & vbCrLf & "                        <div class=""col-xs-12 text-right"">" & vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8103, 189, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_wizard_back_dupl() As HtmlButton
        Dim __ctrl As HtmlButton = New HtmlButton()
        ' Control IDs must be unique within the page, so the trial panel has its own back button
        ' rather than reusing btn_wizard_back. Both share the btn-back class.
        Me.btn_wizard_back_dupl = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-link btn-back")
        __ctrl.ID = "btn_wizard_back_dupl"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8292, 102, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control73() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8394, 30, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the start button of wizard_option_trial. It has the same classes as
    ''' btn_activateSoftware, so both render alike.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_startTRIAL() As HtmlButton
        Dim __ctrl As HtmlButton = New HtmlButton()
        Me.btn_startTRIAL = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-success btn-w-160")
        __ctrl.ID = "btn_startTRIAL"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8424, 100, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the button row and its column.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control74() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8524, 78, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds wizard_option_trial: the hint text row, the countdown row and the button row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlwizard_option_trial() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.wizard_option_trial = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "wizard_option_trial")
        __ctrl.ID = "wizard_option_trial"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control69()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlGenericControl = Me.__BuildControldiv_trial_hint_text()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control70()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlGenericControl = Me.__BuildControldiv_trial_hint_countdown()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control72()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As HtmlButton = Me.__BuildControlbtn_wizard_back_dupl()
        __parser.AddParsedSubObject(__ctrl6)
        Dim __ctrl7 As LiteralControl = Me.__BuildControl__control73()
        __parser.AddParsedSubObject(__ctrl7)
        Dim __ctrl8 As HtmlButton = Me.__BuildControlbtn_startTRIAL()
        __parser.AddParsedSubObject(__ctrl8)
        Dim __ctrl9 As LiteralControl = Me.__BuildControl__control74()
        __parser.AddParsedSubObject(__ctrl9)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 7533, 1075, False})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control75() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8608, 16, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlwizard_options() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.wizard_options = __ctrl
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "wizard_options")
        __ctrl.ID = "wizard_options"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control59()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        ' wizard_option_real renders before wizard_option_trial. Both are always added, and
        ' nothing here hides either one.
        Dim __ctrl2 As HtmlGenericControl = Me.__BuildControlwizard_option_real()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control68()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlGenericControl = Me.__BuildControlwizard_option_trial()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control75()
        __parser.AddParsedSubObject(__ctrl5)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 6213, 2417, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Closes the container div opened in __BuildControl__control17. It is the last child of form1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control76() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "        </div>" & vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8630, 24, True})
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim __ctrl As HtmlForm = New HtmlForm()
        ' form1 is the only server form in the tree. The hidden fields, inputs and buttons are all
        ' its descendants, so their values post back together with it.
        Me.form1 = __ctrl
        __ctrl.ID = "form1"
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control9()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        ' Eight hidden fields come first in the form, ahead of any visible markup, and are sent
        ' with every submit of form1.
        Dim __ctrl2 As HiddenField = Me.__BuildControlhid_SoftphoneSession()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control10()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HiddenField = Me.__BuildControlhid_License()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control11()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As HiddenField = Me.__BuildControlhid_SoftphoneApi()
        __parser.AddParsedSubObject(__ctrl6)
        Dim __ctrl7 As LiteralControl = Me.__BuildControl__control12()
        __parser.AddParsedSubObject(__ctrl7)
        Dim __ctrl8 As HiddenField = Me.__BuildControlhid_disableSoftphoneApiStart()
        __parser.AddParsedSubObject(__ctrl8)
        Dim __ctrl9 As LiteralControl = Me.__BuildControl__control13()
        __parser.AddParsedSubObject(__ctrl9)
        Dim __ctrl10 As HiddenField = Me.__BuildControlhid_real_customerNumber()
        __parser.AddParsedSubObject(__ctrl10)
        Dim __ctrl11 As LiteralControl = Me.__BuildControl__control14()
        __parser.AddParsedSubObject(__ctrl11)
        Dim __ctrl12 As HiddenField = Me.__BuildControlhid_real_licenseKey()
        __parser.AddParsedSubObject(__ctrl12)
        Dim __ctrl13 As LiteralControl = Me.__BuildControl__control15()
        __parser.AddParsedSubObject(__ctrl13)
        Dim __ctrl14 As HiddenField = Me.__BuildControlhid_trial_customerNumber()
        __parser.AddParsedSubObject(__ctrl14)
        Dim __ctrl15 As LiteralControl = Me.__BuildControl__control16()
        __parser.AddParsedSubObject(__ctrl15)
        Dim __ctrl16 As HiddenField = Me.__BuildControlhid_trial_licenseKey()
        __parser.AddParsedSubObject(__ctrl16)
        Dim __ctrl17 As LiteralControl = Me.__BuildControl__control17()
        __parser.AddParsedSubObject(__ctrl17)
        Dim __ctrl18 As HtmlGenericControl = Me.__BuildControlbtn_terminateSoftware()
        __parser.AddParsedSubObject(__ctrl18)
        Dim __ctrl19 As LiteralControl = Me.__BuildControl__control19()
        __parser.AddParsedSubObject(__ctrl19)
        Dim __ctrl20 As HtmlGenericControl = Me.__BuildControlgit_section_dialog()
        __parser.AddParsedSubObject(__ctrl20)
        Dim __ctrl21 As LiteralControl = Me.__BuildControl__control27()
        __parser.AddParsedSubObject(__ctrl21)
        Dim __ctrl22 As HtmlGenericControl = Me.__BuildControlgit_section_loading()
        __parser.AddParsedSubObject(__ctrl22)
        Dim __ctrl23 As LiteralControl = Me.__BuildControl__control31()
        __parser.AddParsedSubObject(__ctrl23)
        Dim __ctrl24 As HtmlGenericControl = Me.__BuildControlgit_section_message()
        __parser.AddParsedSubObject(__ctrl24)
        Dim __ctrl25 As LiteralControl = Me.__BuildControl__control38()
        __parser.AddParsedSubObject(__ctrl25)
        ' The landing block comes before the options block, and the three modal sections come
        ' earlier still, all inside form1.
        Dim __ctrl26 As HtmlGenericControl = Me.__BuildControlwizard_landing()
        __parser.AddParsedSubObject(__ctrl26)
        Dim __ctrl27 As LiteralControl = Me.__BuildControl__control58()
        __parser.AddParsedSubObject(__ctrl27)
        Dim __ctrl28 As HtmlGenericControl = Me.__BuildControlwizard_options()
        __parser.AddParsedSubObject(__ctrl28)
        Dim __ctrl29 As LiteralControl = Me.__BuildControl__control76()
        __parser.AddParsedSubObject(__ctrl29)
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 448, 8213, False})
        Return __ctrl
    End Function

    ''' <summary>
    ''' The last child of the page. No line break follows &lt;/html&gt;.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control77() As LiteralControl
        Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>")
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 8661, 18, True})
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the whole control tree. The argument is the page itself, because FrameworkInitialize
    ''' passes Me.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As licensing_calranex_v2_license_tfrmlicensesplash_aspx)
        ' Runs the culture hook before any control is created, so a Culture or UICulture set there
        ' is already in force while the tree is built and rendered. Page's own InitializeCulture
        ' does nothing; only an override has an effect here.
        Me.InitializeCulture()
        ' The DOCTYPE text has to be the first child, so that it is the first markup in the
        ' response.
        Dim __ctrl1 As LiteralControl = Me.__BuildControl__control2()
        ' The page itself is the root. Its children are the DOCTYPE text, head, the body opening,
        ' form1, and the closing body and html tags, in that order.
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlHead = Me.__BuildControl__control3()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As LiteralControl = Me.__BuildControl__control8()
        __parser.AddParsedSubObject(__ctrl3)
        ' form1 and all of its contents are built in this one call. Its builders in turn build
        ' every named control on the page.
        Dim __ctrl4 As HtmlForm = Me.__BuildControlform1()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As LiteralControl = Me.__BuildControl__control77()
        __parser.AddParsedSubObject(__ctrl5)
    End Sub

    ''' <summary>
    ''' Page calls this before any lifecycle event, so every named field is set before Init handlers
    ''' run.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' Order matters here. Base setup runs first, and the whole control tree exists before the
        ' file dependencies are added. Input validation is armed last, after every control has
        ' been created.
        MyBase.FrameworkInitialize()
        ' After this call, every inherited control field refers to a control that is in the page's
        ' tree.
        Me.__BuildControlTree(Me)
        ' Adds the two paths listed in the constructor as file dependencies of the response.
        ' Output cached for this page is then invalidated when either file changes.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Marks Form, QueryString and Cookies for request validation. The check runs when a
        ' collection is read, not at this point. A posted value that looks like markup, such as a
        ' licence key containing "<" followed by a letter, raises HttpRequestValidationException
        ' when that value is read.
        Me.Request.ValidateInput()
    End Sub

    ''' <summary>
    ''' Returns a fixed number rather than computing one, so the value changes only when this number
    ''' is edited.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Page mixes this value into view state validation. If it changes, view state posted from
        ' a page rendered with the old value no longer validates, and that postback fails.
        Return 743464763
    End Function

    ''' <summary>
    ''' The base implementation runs the request. It calls FrameworkInitialize, raises the page
    ''' events and then renders the tree.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
