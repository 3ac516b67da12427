' Builds the client-side JavaScript that the licensing pages use to call the licensing handlers,
' and supplies the server-side helpers those pages rely on. These helpers cover request logging to
' a text file, locale- and scheme-aware resource lookup that fills control texts, and reading
' single values from an XML configuration file. jQueryAjaxFunctions is set up once with the query
' string, timeout, hidden-field client IDs and localized labels. Each of its builders then
' combines a handler URL, a request payload and success and error script into one block through
' jQuery.jQueryAjax. Logging is done in two steps: entries are collected with log_addStrings and
' then written together by log_writeFile. Resource text goes through GetResourceManager first and
' then through GetString, SetString or SetControlString.
Imports System.Web
Imports System.Text
Imports HelpersObnorelPublic

Imports System.Resources

Namespace HelpersLicensing2021
    Public Class Liensing2021

        ''' <summary>
        ''' Every builder emits the same client-side logic. When data.ResponseStatus exceeds 9000 it
        ''' copies data.LicenseKey and data.SoftphoneAPI into two hidden fields; otherwise it shows
        ''' a non-empty data.Error, or else getResponseStatusString of the status; in all cases it
        ''' ends with _fn_showMessage. The page must therefore define _fn_showMessage,
        ''' getResponseStatusString, GLOBAL_messageSuccess and the GLOBAL_ values used in the
        ''' payloads.
        ''' </summary>
        Public Class jQueryAjaxFunctions
            Dim pURL_ASHX As New URL_ASHX
            Dim pRequestUrlQuery As String
            Dim pJS_ajax_timeout As Integer
            ''' <summary>
            ''' These must be the rendered id attributes of the hidden inputs, because they are used
            ''' as '#id' jQuery selectors.
            ''' </summary>
            Dim phid_License_clientID As String
            Dim phid_SoftphoneApi_clientID As String
            ''' <summary>
            ''' Label texts are placed inside single-quoted JavaScript literals without escaping, so
            ''' they must already be JavaScript-safe, for example fetched with Resources.SetString
            ''' and isJavascriptString = True.
            ''' </summary>
            Dim pLabels As c_labels

            Public Sub New(requestUrlQuery As String,
                           JsAjaxTimeout As Integer,
                           hid_License_clientID As String,
                           hid_SoftphoneApi_clientID As String,
                           labels As c_labels)

                ' This is appended verbatim to every handler path, so it must carry its own
                ' leading '?': "?id=5" gives
                ' "~/licensing/handlers/license_register_phone.ashx?id=5".
                pRequestUrlQuery = requestUrlQuery
                pJS_ajax_timeout = JsAjaxTimeout

                phid_License_clientID = hid_License_clientID
                phid_SoftphoneApi_clientID = hid_SoftphoneApi_clientID

                pLabels = labels
            End Sub

            Private Function jQueryAjax_RegisterPhone() As StringBuilder
                Dim sURL = pURL_ASHX.RegisterPhone & pRequestUrlQuery
                ' The payload is JavaScript source, not data: the object is built and serialized
                ' in the browser from page globals and placed under the form_data key.
                Dim sData = "'form_data': JSON.stringify({ CustomerNumber:GLOBAL_customerNumber, LicenseKey:GLOBAL_licenseKey, LicenseKeyGUID:GLOBAL_licenseKeyGUID })"
                Dim sErrorFN As New Text.StringBuilder
                ' {{ and }} escape braces for AppendFormat, so the output reads _fn_showMessage({
                ' html:'<label>', ... }). The name xhr must be in scope wherever jQueryAjax places
                ' this text.
                sErrorFN.AppendFormat(" _fn_showMessage({{ html:'{0}', status:xhr.status, statusText:xhr.statusText }});", pLabels.pt_handlerError)

                Dim sProcessor As New Text.StringBuilder
                ' AppendLine and AppendFormat are mixed, so several JavaScript statements can
                ' share a line; this still parses because each ends in a semicolon or a brace.
                sProcessor.AppendLine("  var check_message = 'jqx no data (register phone)';")
                sProcessor.AppendLine("  var isSuccess = false;")
                sProcessor.AppendLine("  if (data) {")
                ' This renders as if ((data.ResponseStatus)>9000) {, so a status of 9001 takes the
                ' success branch while 9000 itself does not.
                sProcessor.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
                sProcessor.AppendLine("          isSuccess = true;")
                sProcessor.AppendLine("          check_message = GLOBAL_messageSuccess;")
                sProcessor.AppendFormat("        $('#{0}').val(data.LicenseKey);", phid_License_clientID)
                sProcessor.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", phid_SoftphoneApi_clientID)
                sProcessor.AppendLine("      } else if (data.Error>'') {")
                sProcessor.AppendLine("          check_message = data.Error;")
                sProcessor.AppendFormat("        if ((data.ResponseStatus) == {0}) {{", 3061)
                sProcessor.AppendLine("          }")
                sProcessor.AppendLine("      } else {")
                sProcessor.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
                sProcessor.AppendLine("      }")
                sProcessor.AppendLine("  }")
                sProcessor.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

                Return jQuery.jQueryAjax(sURL, pJS_ajax_timeout, sData, sProcessor.ToString, sErrorFN.ToString, "")
            End Function

            ''' <summary>
            ''' No form_data payload is sent, so anything the handler needs must come through
            ''' pRequestUrlQuery.
            ''' </summary>
            Private Function jQueryAjax_ActivateNewTrial() As StringBuilder
                Dim sURL = pURL_ASHX.ActivateNewLicense & pRequestUrlQuery

                Dim sErrorFN As New Text.StringBuilder
                sErrorFN.AppendFormat(" _fn_showMessage({{ html:'{0}', status:xhr.status, statusText:xhr.statusText }});", pLabels.pt_handlerError)

                Dim sProcessor As New Text.StringBuilder
                sProcessor.AppendLine("  var check_message = 'jqx no data (new trial)';")
                sProcessor.AppendLine("  var isSuccess = false;")
                sProcessor.AppendLine("  if (data) {")
                sProcessor.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
                sProcessor.AppendLine("          isSuccess = true;")
                sProcessor.AppendLine("          check_message = GLOBAL_messageSuccess;")
                sProcessor.AppendFormat("        $('#{0}').val(data.LicenseKey);", phid_License_clientID)
                sProcessor.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", phid_SoftphoneApi_clientID)
                sProcessor.AppendLine("      } else if (data.Error>'') {")
                sProcessor.AppendLine("          check_message = data.Error;")
                sProcessor.AppendLine("      } else {")
                sProcessor.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
                sProcessor.AppendLine("      }")
                sProcessor.AppendLine("  }")
                sProcessor.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

                Return jQuery.jQueryAjax(sURL, pJS_ajax_timeout, "", sProcessor.ToString, sErrorFN.ToString, "")
            End Function

            ''' <summary>
            ''' Unlike registration, this payload omits LicenseKeyGUID, and success shows the
            ''' deactivation label instead of GLOBAL_messageSuccess.
            ''' </summary>
            Private Function jQueryAjax_UnegisterPhone() As StringBuilder
                Dim sURL = pURL_ASHX.UnregisterPhone & pRequestUrlQuery
                Dim sData = "'form_data': JSON.stringify({ CustomerNumber:GLOBAL_customerNumber, LicenseKey:GLOBAL_licenseKey })"

                Dim sErrorFN As New Text.StringBuilder
                sErrorFN.AppendFormat(" _fn_showMessage({{ html:'{0}', status:xhr.status, statusText:xhr.statusText }});", pLabels.pt_handlerError)

                Dim sProcessor As New Text.StringBuilder
                sProcessor.AppendLine("  var check_message = 'jqx no data (unregister phone)';")
                sProcessor.AppendLine("  var isSuccess = false;")
                sProcessor.AppendLine("  if (data) {")
                sProcessor.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
                sProcessor.AppendLine("          isSuccess = true;")
                sProcessor.AppendFormat("        check_message = '{0}';", pLabels.pt_deactivationSuccess)
                sProcessor.AppendFormat("        $('#{0}').val(data.LicenseKey);", phid_License_clientID)
                sProcessor.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", phid_SoftphoneApi_clientID)
                sProcessor.AppendLine("      } else if (data.Error>'') {")
                sProcessor.AppendLine("          check_message = data.Error;")
                sProcessor.AppendLine("      } else {")
                sProcessor.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
                sProcessor.AppendLine("      }")
                sProcessor.AppendLine("  }")
                sProcessor.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

                Return jQuery.jQueryAjax(sURL, pJS_ajax_timeout, sData, sProcessor.ToString, sErrorFN.ToString, "")
            End Function

            ''' <summary>
            ''' Like ActivateNewTrial this sends an empty payload, and on success it shows the
            ''' demo-mode label that GenerateDemo also uses.
            ''' </summary>
            Private Function jQueryAjax_ResetLITE() As StringBuilder
                Dim sURL = pURL_ASHX.ResetLite & pRequestUrlQuery

                Dim sErrorFN As New Text.StringBuilder
                sErrorFN.AppendFormat(" _fn_showMessage({{ html:'{0}', status:xhr.status, statusText:xhr.statusText }});", pLabels.pt_handlerError)

                Dim sProcessor As New Text.StringBuilder
                sProcessor.AppendLine("  var check_message = 'jqx no data (unregister phone)';")
                sProcessor.AppendLine("  var isSuccess = false;")
                sProcessor.AppendLine("  if (data) {")
                sProcessor.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
                sProcessor.AppendFormat("        check_message = '{0}';", pLabels.pt_phoneSetInDemoMode)
                sProcessor.AppendLine("          isSuccess = true;")
                sProcessor.AppendFormat("        $('#{0}').val(data.LicenseKey);", phid_License_clientID)
                sProcessor.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", phid_SoftphoneApi_clientID)
                sProcessor.AppendLine("      } else if (data.Error>'') {")
                sProcessor.AppendLine("          check_message = data.Error;")
                sProcessor.AppendLine("      } else {")
                sProcessor.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
                sProcessor.AppendLine("      }")
                sProcessor.AppendLine("  }")
                sProcessor.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

                Return jQuery.jQueryAjax(sURL, pJS_ajax_timeout, "",
                                         sProcessor.ToString, sErrorFN.ToString, "")
            End Function

            Private Function jQueryAjax_GenerateDemo() As StringBuilder
                Dim sURL = pURL_ASHX.GenerateDemo & pRequestUrlQuery
                ' The payload serializes to {"temp":""}, so form_data is present but carries no
                ' values.
                Dim sData = "'form_data': JSON.stringify({ temp:'' })"

                Dim sErrorFN As New Text.StringBuilder
                sErrorFN.AppendFormat(" _fn_showMessage({{ html:'{0}', status:xhr.status, statusText:xhr.statusText }});", pLabels.pt_handlerError)

                Dim sProcessor As New Text.StringBuilder
                sProcessor.AppendLine("  var check_message = 'jqx no data (generate demo)';")
                sProcessor.AppendLine("  var isSuccess = false;")
                sProcessor.AppendLine("  if (data) {")
                sProcessor.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
                sProcessor.AppendLine("          isSuccess = true;")
                sProcessor.AppendFormat("        check_message = '{0}';", pLabels.pt_phoneSetInDemoMode)
                sProcessor.AppendFormat("        $('#{0}').val(data.LicenseKey);", phid_License_clientID)
                sProcessor.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", phid_SoftphoneApi_clientID)
                sProcessor.AppendLine("      } else if (data.Error>'') {")
                sProcessor.AppendLine("          check_message = data.Error;")
                sProcessor.AppendLine("      } else {")
                sProcessor.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
                sProcessor.AppendLine("      }")
                sProcessor.AppendLine("  }")
                sProcessor.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

                Return jQuery.jQueryAjax(sURL, pJS_ajax_timeout, sData, sProcessor.ToString, sErrorFN.ToString, "")
            End Function

            Private Class URL_ASHX
                Friend ActivateNewLicense As String = "~/licensing/handlers/license_activate_new_trial.ashx"
                Friend RegisterPhone As String = "~/licensing/handlers/license_register_phone.ashx"
                Friend UnregisterPhone As String = "~/licensing/handlers/license_unregister_phone.ashx"
                Friend GenerateDemo As String = "~/licensing/handlers/license_generate_demo.ashx"
                Friend ResetLite As String = "~/licensing/handlers/license_reset_lite.ashx"
            End Class

            ''' <summary>
            ''' The Friend fields can only be read back by code in this assembly, which is how the
            ''' builders above reach them.
            ''' </summary>
            Public Class c_labels
                Friend pt_handlerError As String
                Friend pt_deactivationSuccess As String
                Friend pt_phoneSetInDemoMode As String

                Public Sub New(in_handlerError As String, in_deactivationSuccess As String, in_phoneSetInDemoMode As String)
                    pt_handlerError = in_handlerError
                    pt_deactivationSuccess = in_deactivationSuccess
                    pt_phoneSetInDemoMode = in_phoneSetInDemoMode
                End Sub
            End Class


        End Class

    End Class
End Namespace

Namespace HelpersAutoprov
    Public Class Helpers
        ''' <summary>
        ''' ByRef lets the first call create the list and hand it back, so a caller can start with
        ''' Nothing. Each entry is a two-element array of label and value, which log_writeFile reads
        ''' as as1(0) and as1(1).
        ''' </summary>
        Shared Sub log_addStrings(ByRef arrLog As ArrayList, arg1 As String, arg2 As String)
            If arrLog Is Nothing Then arrLog = New ArrayList
            arrLog.Add(New String() {arg1, arg2})
        End Sub
        ''' <summary>
        ''' arrLog must not be Nothing, because it is enumerated after the file has been opened;
        ''' build it with log_addStrings.
        ''' </summary>
        Shared Sub log_writeFile(arrLog As ArrayList, logFilePath As String)
            ' A path whose text after the first character does not start with ":\" is treated as
            ' relative. For example, "logs\req.log" is prefixed with PhysicalApplicationPath,
            ' while "D:\logs\req.log" is kept as it is. Empty, Nothing or very short paths are not
            ' prefixed. This needs HttpContext.Current, so it only works during a request.
            If logFilePath > "" AndAlso logFilePath.Length > 2 AndAlso Not logFilePath.Substring(1).StartsWith(":\") Then
                logFilePath = HttpContext.Current.Request.PhysicalApplicationPath & logFilePath
            End If

            Dim sw As IO.StreamWriter
            Try
                ' Opening in append mode (True) keeps earlier blocks, so each call adds one block
                ' to the end of the file.
                sw = New IO.StreamWriter(logFilePath, True)
            Catch ex As Exception ' can't create file due to dir. rights?
                ' Any failure to open the file, including an empty or Nothing path, drops this
                ' block silently instead of raising an error to the caller.
                Exit Sub
            End Try

            Dim sLogLine As String
            sLogLine = ""
            sLogLine += Environment.NewLine
            sLogLine += "-------------------------------------------"
            sLogLine += Environment.NewLine
            sLogLine += "requested:" & vbTab & vbTab & Format(Now(), "yyyy-MM-dd HH:mm:ss")
            sLogLine += Environment.NewLine
            sLogLine += "-------------------------------------------"

            Dim s1, s2 As String
            Dim numTabs As Integer
            For Each as1() As String In arrLog
                s1 = as1(0)
                s2 = as1(1)
                ' Labels are padded so values line up on tab stops of eight. The loop runs from 0
                ' to 2 - numTabs, so a 5-character label (numTabs 0) gets 3 tabs, 10 characters
                ' get 2, 20 get 1, and 24 or more get none.
                numTabs = Math.Floor(s1.Length / 8)
                sLogLine += Environment.NewLine
                sLogLine += s1.ToUpper
                For i = 0 To 1 - numTabs + 1
                    sLogLine += vbTab
                Next
                sLogLine += s2
            Next

            sLogLine += Environment.NewLine

            sw.Write(sLogLine)
            sw.Flush()
            sw.Close()

        End Sub

        Public Class Resources
            ''' <summary>
            ''' Tries four resource base names in order and returns the first whose resources can be
            ''' found. For LCID 1031, default 1033 and scheme "ab" these are Resources.res_1031_ab,
            ''' Resources.res_1033_ab, Resources.res_1031 and Resources.res_1033. The last name is
            ''' returned without being tested. With an empty schemeGUID the first two names end in a
            ''' bare underscore, as in Resources.res_1031_.
            ''' </summary>
            Public Shared Function GetResourceManager(defaultLCID As Integer, LCID As Integer, Optional schemeGUID As String = "") As ResourceManager
                Dim rmName = String.Format("Resources.res_{0}{1}", LCID, "_" & schemeGUID)
                Dim rmName_default = String.Format("Resources.res_{0}{1}", defaultLCID, "_" & schemeGUID)
                Dim rmName_notScheme = String.Format("Resources.res_{0}{1}", LCID, "")
                Dim rmName_default_notScheme = String.Format("Resources.res_{0}{1}", defaultLCID, "")

                ' Creating a ResourceManager looks nothing up; GetString is what throws when no
                ' resources exist under the name, which is why each candidate is probed with key
                ' "1". A set that exists but lacks key "1" returns Nothing, so it is still
                ' accepted.
                Dim rm = New ResourceManager(rmName, Reflection.Assembly.Load("App_GlobalResources"))
                Try
                    Dim x4Test = rm.GetString("1")
                Catch ex As Exception
                    rm = New ResourceManager(rmName_default, Reflection.Assembly.Load("App_GlobalResources"))
                    Try
                        Dim x4Test = rm.GetString("1")
                    Catch ex2 As Exception
                        rm = New ResourceManager(rmName_notScheme, Reflection.Assembly.Load("App_GlobalResources"))
                        Try
                            Dim x4Test = rm.GetString("1")
                        Catch ex3 As Exception
                            rm = New ResourceManager(rmName_default_notScheme, Reflection.Assembly.Load("App_GlobalResources"))
                        End Try
                    End Try
                End Try
                Return rm
            End Function

            ''' <summary>
            ''' Makes text that HTML will not wrap at spaces or at -, + and *, so "a-b c" becomes
            ''' "a&amp;minus;b&amp;nbsp;c". The entities only render correctly in HTML output.
            ''' </summary>
            Private Shared Sub SetNoWrap(ByRef inStr As String)
                inStr = Replace(inStr, " ", "&nbsp;")
                inStr = Replace(inStr, "-", "&minus;")
                inStr = Replace(inStr, "+", "&plus;")
                inStr = Replace(inStr, "*", "&ast;")
            End Sub

            Public Shared Function GetString(rm As ResourceManager, noWrap As Boolean, name As String) As String
                Dim s As String
                s = rm.GetString(String.Format("license_{0}", name))
                ' A missing key returns Nothing, which VB treats as equal to "", so both missing
                ' and empty entries produce the visible (NOT FOUND!) marker. Keys carry the
                ' license_ prefix, so name "title" reads license_title.
                If s = "" Then
                    s = String.Format("(NOT FOUND!) license_{0}", name)
                End If
                If noWrap Then SetNoWrap(s)
                Return s
            End Function
            Public Shared Sub SetString(rm As ResourceManager, noWrap As Boolean, name As String, ByRef var As String)
                Dim s As String
                s = rm.GetString(String.Format("license_{0}", name))
                If s = "" Then s = String.Format("(NOT FOUND!) license_{0}", name)
                If noWrap Then SetNoWrap(s)
                var = s
            End Sub
            Public Shared Sub SetString(rm As ResourceManager, noWrap As Boolean, isJavascriptString As Boolean, name As String, ByRef var As String)
                Dim s As String
                s = rm.GetString(String.Format("license_{0}", name))
                If s = "" Then s = String.Format("(NOT FOUND!) license_{0}", name)
                ' Both quote kinds are backslash-escaped before SetNoWrap runs, and the entities
                ' SetNoWrap adds contain no quotes, so this order keeps the escaping intact.
                ' Backslashes already present in the text are not escaped.
                If isJavascriptString Then
                    s = Replace(s, "'", "\'")
                    s = Replace(s, """", "\""")
                End If
                If noWrap Then SetNoWrap(s)
                var = s
            End Sub

            ''' <summary>
            ''' The resource key comes from the control's ID, so a control with ID lblTitle reads
            ''' license_lblTitle.
            ''' </summary>
            Public Shared Sub SetControlString(rm As ResourceManager, noWrap As Boolean, ByRef ctrl As Web.UI.Control)
                Dim s As String
                s = rm.GetString(String.Format("license_{0}", ctrl.ID))

                If s = "" Then s = String.Format("(NOT FOUND!) license_{0}", ctrl.ID)
                If noWrap Then SetNoWrap(s)

                ' The first matching type wins, which is why ImageButton is tested before its base
                ' class Image. Controls of any other type are left unchanged.
                If TypeOf ctrl Is Web.UI.WebControls.Label Then
                    CType(ctrl, Web.UI.WebControls.Label).Text = s
                ElseIf TypeOf ctrl Is Web.UI.WebControls.Literal Then
                    CType(ctrl, Web.UI.WebControls.Literal).Text = s
                ElseIf TypeOf ctrl Is Web.UI.WebControls.CheckBox Then
                    CType(ctrl, Web.UI.WebControls.CheckBox).Text = s
                ElseIf TypeOf ctrl Is Web.UI.WebControls.RadioButton Then
                    CType(ctrl, Web.UI.WebControls.RadioButton).Text = s
                ElseIf TypeOf ctrl Is Web.UI.WebControls.Button Then
                    CType(ctrl, Web.UI.WebControls.Button).Text = s
                    CType(ctrl, Web.UI.WebControls.Button).ToolTip = s
                ElseIf TypeOf ctrl Is Web.UI.WebControls.ImageButton Then
                    CType(ctrl, Web.UI.WebControls.ImageButton).AlternateText = s
                    CType(ctrl, Web.UI.WebControls.ImageButton).ToolTip = s
                ElseIf TypeOf ctrl Is Web.UI.WebControls.Image Then
                    CType(ctrl, Web.UI.WebControls.Image).AlternateText = s
                    CType(ctrl, Web.UI.WebControls.Image).ToolTip = s
                ElseIf TypeOf ctrl Is Web.UI.WebControls.HyperLink Then
                    CType(ctrl, Web.UI.WebControls.HyperLink).Text = s
                ElseIf TypeOf ctrl Is Web.UI.WebControls.LinkButton Then
                    CType(ctrl, Web.UI.WebControls.LinkButton).Text = s
                ElseIf TypeOf ctrl Is Web.UI.HtmlControls.HtmlAnchor Then
                    CType(ctrl, Web.UI.HtmlControls.HtmlAnchor).InnerHtml = s
                ElseIf TypeOf ctrl Is Web.UI.HtmlControls.HtmlButton Then
                    CType(ctrl, Web.UI.HtmlControls.HtmlButton).InnerHtml = s
                ElseIf TypeOf ctrl Is Web.UI.HtmlControls.HtmlInputControl Then
                    ' HtmlInputControl covers the text, hidden and button inputs, whose visible
                    ' text is their value.
                    CType(ctrl, Web.UI.HtmlControls.HtmlInputControl).Value = s
                ElseIf TypeOf ctrl Is Web.UI.HtmlControls.HtmlTableCell Then
                    CType(ctrl, Web.UI.HtmlControls.HtmlTableCell).InnerHtml = s
                ElseIf TypeOf ctrl Is Web.UI.HtmlControls.HtmlGenericControl Then
                    CType(ctrl, Web.UI.HtmlControls.HtmlGenericControl).InnerHtml = s
                End If
            End Sub
        End Class

        Public Class Sys
            ''' <summary>
            ''' This applies the same relative-path rule as log_writeFile to the CONFIG_DATA_PATH
            ''' setting, and likewise needs HttpContext.Current.
            ''' </summary>
            Private Shared Function GetXmlPath() As String
                Dim x = Consts.g_WC_CONFIG_DATA_PATH
                If x > "" AndAlso x.Length > 2 AndAlso Not x.Substring(1).StartsWith(":\") Then
                    x = HttpContext.Current.Request.PhysicalApplicationPath & x
                End If
                Return x
            End Function

            ''' <summary>
            ''' Member names are compared as text against each field's id in the XML, so renaming a
            ''' member breaks its lookup.
            ''' </summary>
            Public Enum FieldID
                page_title
                software_folder_path
                recordset_count_schemes
                recordset_count_groups
                recordset_count_accounts
                recordset_count_agents
                recordset_count_logs
                recordset_count_alllogs
            End Enum
            ''' <summary>
            ''' Reads and deserializes the whole file on every call, then returns the value of the
            ''' first field whose id equals the enum member's name. For example, FieldID.page_title
            ''' matches id page_title, and "" is returned when nothing matches. The file's root
            ''' element must be the one given to XmlRootAttribute.
            ''' </summary>
            Public Shared Function GetValue(fieldId As FieldID) As String
                Dim fieldValue As String = ""
                Dim serializer = New System.Xml.Serialization.XmlSerializer(GetType(List(Of [field])), New System.Xml.Serialization.XmlRootAttribute("NinjaAutoprov"))
                Dim reader = New IO.StreamReader(GetXmlPath())
                Dim lstFields As List(Of [field])
                lstFields = serializer.Deserialize(reader)
                reader.Close()
                Dim oField As [field]
                oField = lstFields.Find(Function(x) x.id = [Enum].GetName(GetType(FieldID), fieldId))
                If oField IsNot Nothing Then
                    fieldValue = oField.value
                End If

                Return fieldValue
            End Function

            ''' <summary>
            ''' XmlSerializer needs these public read/write properties and the implicit
            ''' parameterless constructor to fill the class. List items are read as elements named
            ''' field, with id, value, type and columns as child elements.
            ''' </summary>
            Public Class [field]
                Private _id As String
                Public Property id() As String
                    Get
                        Return _id
                    End Get
                    Set(ByVal Value As String)
                        _id = Value
                    End Set
                End Property

                Private _value As String
                Public Property value() As String
                    Get
                        Return _value
                    End Get
                    Set(ByVal Value As String)
                        _value = Value
                    End Set
                End Property

                ''' <summary>
                ''' XmlSerializer writes this enum by member name, so the XML must hold TextBox or
                ''' DropDownList.
                ''' </summary>
                Private _type As SystemFieldType
                Public Property type() As SystemFieldType
                    Get
                        Return _type
                    End Get
                    Set(ByVal Value As SystemFieldType)
                        _type = Value
                    End Set
                End Property

                Private _columns As Integer
                Public Property columns() As Integer
                    Get
                        Return _columns
                    End Get
                    Set(ByVal Value As Integer)
                        _columns = Value
                    End Set
                End Property

                Public Enum SystemFieldType
                    TextBox
                    DropDownList
                End Enum
            End Class

        End Class

    End Class
End Namespace
