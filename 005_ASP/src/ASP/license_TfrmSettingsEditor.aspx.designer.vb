Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_classic_license_tfrmsettingseditor_aspx
        Inherits Global.licensing_classic_license_TfrmSettingsEditor

        Private Shared __initialized As Boolean

        Private Shared __fileDependencies As Object

        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/licensing/classic/license_TfrmSettingsEditor.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/classic/license_TfrmSettingsEditor.aspx"
                dependencies(1) = "~/licensing/classic/license_TfrmSettingsEditor.aspx.vb"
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
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 151, 68, True})
            Return __ctrl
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
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 246, 15, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlHead
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = Me.__BuildControl__control4()
            Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(title)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 219, 51, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 270, 14, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 316, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_SoftphoneSession() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
            Me.hid_SoftphoneSession = __ctrl
            __ctrl.ID = "hid_SoftphoneSession"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 326, 60, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 386, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_SoftphoneApi() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
            Me.hid_SoftphoneApi = __ctrl
            __ctrl.ID = "hid_SoftphoneApi"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 396, 56, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 452, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_License() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
            Me.hid_License = __ctrl
            __ctrl.ID = "hid_License"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 462, 51, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 513, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_customerNumber() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
            Me.hid_customerNumber = __ctrl
            __ctrl.ID = "hid_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 523, 58, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 581, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_licenseKey() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
            Me.hid_licenseKey = __ctrl
            __ctrl.ID = "hid_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 591, 54, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 645, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_stillValidTrial_customerNumber() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
            Me.hid_stillValidTrial_customerNumber = __ctrl
            __ctrl.ID = "hid_stillValidTrial_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 655, 74, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 729, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_stillValidTrial_licenseKey() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
            Me.hid_stillValidTrial_licenseKey = __ctrl
            __ctrl.ID = "hid_stillValidTrial_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 739, 70, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 809, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_disableSoftphoneApiStart() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField = New System.Web.UI.WebControls.HiddenField()
            Me.hid_disableSoftphoneApiStart = __ctrl
            __ctrl.ID = "hid_disableSoftphoneApiStart"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 819, 68, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 887, 12, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_status() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlGenericControl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            Me.div_status = __ctrl
            __ctrl.ID = "div_status"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 899, 42, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 941, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "            <div class=""summary_item"">" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1013, 58, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_summary_cnt_licenseCounter() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Me.lbl_summary_cnt_licenseCounter = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_summary_cnt_licenseCounter"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1071, 64, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1135, 18, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlval_summary_cnt_licenseCounter() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Me.val_summary_cnt_licenseCounter = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "val_summary_cnt_licenseCounter"
            __ctrl.CssClass = "summary_value blue"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1153, 94, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "            </div>" & vbCrLf & "            <div class=""summary_item"">" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1247, 78, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_summary_cnt_registeredPhones() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Me.lbl_summary_cnt_registeredPhones = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_summary_cnt_registeredPhones"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1325, 66, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1391, 18, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlval_summary_cnt_registeredPhones() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Me.val_summary_cnt_registeredPhones = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "val_summary_cnt_registeredPhones"
            __ctrl.CssClass = "summary_value red"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1409, 95, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "            </div>" & vbCrLf & "            <div class=""summary_item"">" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1504, 78, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_summary_cnt_available() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Me.lbl_summary_cnt_available = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_summary_cnt_available"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1582, 59, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1641, 18, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlval_summary_cnt_available() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
            Me.val_summary_cnt_available = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "val_summary_cnt_available"
            __ctrl.CssClass = "summary_value green"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1659, 90, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "            </div>" & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1749, 30, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_summary() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlGenericControl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            Me.div_summary = __ctrl
            __ctrl.ID = "div_summary"
            CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "summary clearfix")
            Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(Me.__BuildControl__control16())
            __parser.AddParsedSubObject(Me.__BuildControllbl_summary_cnt_licenseCounter())
            __parser.AddParsedSubObject(Me.__BuildControl__control17())
            __parser.AddParsedSubObject(Me.__BuildControlval_summary_cnt_licenseCounter())
            __parser.AddParsedSubObject(Me.__BuildControl__control18())
            __parser.AddParsedSubObject(Me.__BuildControllbl_summary_cnt_registeredPhones())
            __parser.AddParsedSubObject(Me.__BuildControl__control19())
            __parser.AddParsedSubObject(Me.__BuildControlval_summary_cnt_registeredPhones())
            __parser.AddParsedSubObject(Me.__BuildControl__control20())
            __parser.AddParsedSubObject(Me.__BuildControllbl_summary_cnt_available())
            __parser.AddParsedSubObject(Me.__BuildControl__control21())
            __parser.AddParsedSubObject(Me.__BuildControlval_summary_cnt_available())
            __parser.AddParsedSubObject(Me.__BuildControl__control22())
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 951, 834, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1785, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_trial_info() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlGenericControl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            Me.div_trial_info = __ctrl
            __ctrl.ID = "div_trial_info"
            CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "trial_info clearfix")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1795, 70, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1865, 8, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlForm = New System.Web.UI.HtmlControls.HtmlForm()
            Me.form1 = __ctrl
            __ctrl.ID = "form1"
            Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(Me.__BuildControl__control6())
            __parser.AddParsedSubObject(Me.__BuildControlhid_SoftphoneSession())
            __parser.AddParsedSubObject(Me.__BuildControl__control7())
            __parser.AddParsedSubObject(Me.__BuildControlhid_SoftphoneApi())
            __parser.AddParsedSubObject(Me.__BuildControl__control8())
            __parser.AddParsedSubObject(Me.__BuildControlhid_License())
            __parser.AddParsedSubObject(Me.__BuildControl__control9())
            __parser.AddParsedSubObject(Me.__BuildControlhid_customerNumber())
            __parser.AddParsedSubObject(Me.__BuildControl__control10())
            __parser.AddParsedSubObject(Me.__BuildControlhid_licenseKey())
            __parser.AddParsedSubObject(Me.__BuildControl__control11())
            __parser.AddParsedSubObject(Me.__BuildControlhid_stillValidTrial_customerNumber())
            __parser.AddParsedSubObject(Me.__BuildControl__control12())
            __parser.AddParsedSubObject(Me.__BuildControlhid_stillValidTrial_licenseKey())
            __parser.AddParsedSubObject(Me.__BuildControl__control13())
            __parser.AddParsedSubObject(Me.__BuildControlhid_disableSoftphoneApiStart())
            __parser.AddParsedSubObject(Me.__BuildControl__control14())
            __parser.AddParsedSubObject(Me.__BuildControldiv_status())
            __parser.AddParsedSubObject(Me.__BuildControl__control15())
            __parser.AddParsedSubObject(Me.__BuildControldiv_summary())
            __parser.AddParsedSubObject(Me.__BuildControl__control23())
            __parser.AddParsedSubObject(Me.__BuildControldiv_trial_info())
            __parser.AddParsedSubObject(Me.__BuildControl__control24())
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 284, 1596, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As System.Web.UI.LiteralControl
            Dim __ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1880, 20, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As licensing_classic_license_tfrmsettingseditor_aspx)
            Me.InitializeCulture()
            Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(Me.__BuildControl__control2())
            __parser.AddParsedSubObject(Me.__BuildControl__control3())
            __parser.AddParsedSubObject(Me.__BuildControl__control5())
            __parser.AddParsedSubObject(Me.__BuildControlform1())
            __parser.AddParsedSubObject(Me.__BuildControl__control25())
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
            Return 1831706286
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
