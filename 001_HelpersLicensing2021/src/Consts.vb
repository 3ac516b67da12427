' Holds application-wide settings and fixed paths for the licensing pages. These are configuration
' values read from the appSettings section, app-relative script, style and handler URLs, image
' URLs resolved to absolute paths, and names that generated client-side JavaScript depends on.
' Because this is a module, its members are reachable without qualification. The
' appSettings-backed fields are read once, when the module is initialized, and are not reread
' afterwards.
Imports System.Configuration
Imports System.Web

Public Module Consts
    Public Const g_WebMaster As String = "webmaster@mail.example"
    ''' <summary>
    ''' The {0} argument must end in a path separator, since none is added here: "C:\site\" gives
    ''' "C:\site\App_Data\xwcg_demo.apr".
    ''' </summary>
    Public Const format_xwcg_demo_apr As String = "{0}App_Data\xwcg_demo.apr"
    Public Const masterLicenseOnlineCheck As String = "MasterLicenseOnlineCheck.xml"

    ''' <summary>
    ''' AppSettings.Get returns Nothing for an absent key, so any of the string fields below may be
    ''' Nothing.
    ''' </summary>
    Dim appSetts As Specialized.NameValueCollection = ConfigurationManager.AppSettings
    Public g_WC_LICENCE_DATA_PATH As String = appSetts.Get("LICENCE_DATA_PATH")         'license data path
    ''' <summary>
    ''' Sys.GetXmlPath resolves this against the application's physical folder unless the text after
    ''' its first character starts with ":\", so a value like "App_Data\cfg.xml" is relative to the
    ''' site root.
    ''' </summary>
    Public g_WC_CONFIG_DATA_PATH As String = appSetts.Get("CONFIG_DATA_PATH")           'config data path
    Public g_WC_LOG_REQUESTS As String = appSetts.Get("LOG_REQUESTS")                   'logging requests
    Public g_WC_LOG_REQUESTS_FILE_PATH As String = appSetts.Get("LOG_REQUESTS_FILE_PATH") 'logging file path
    ''' <summary>
    ''' This is True only for the exact text "1". A missing key, "true" or " 1" all give False,
    ''' because VB compares Nothing as an empty string.
    ''' </summary>
    Public g_WC_LOG_POLLS As Boolean = "1" = appSetts.Get("LOG_POLLS")                   'logging up polls
    Public g_WC_LOG_POLLS_SUCCESS As Boolean = "1" = appSetts.Get("LOG_POLLS_SUCCESS")   'logging successful up polls
    ''' <summary>
    ''' These are kept as raw strings, so any numeric parsing is left to whoever reads them.
    ''' </summary>
    Public g_WC_BAND_WIDTH_MUST_AGENT As String = appSetts.Get("BAND_WIDTH_MUST_AGENT")
    Public g_WC_BAND_WIDTH_MUST_AGENT_DATA_SIZE As String = appSetts.Get("BAND_WIDTH_MUST_AGENT_DATA_SIZE")
    Public g_WC_BAND_WIDTH_OTHER_AGENTS_DATA_SIZE As String = appSetts.Get("BAND_WIDTH_OTHER_AGENTS_DATA_SIZE")
    Public g_WC_ACS_REQUESTS_LOG_BOOTSTRAP As String = appSetts.Get("ACS_REQUESTS_LOG_BOOTSTRAP")
    Public g_WC_ACS_REQUESTS_LOG_PERIODIC As String = appSetts.Get("ACS_REQUESTS_LOG_PERIODIC")
    Public g_WC_ACS_REQUESTS_LOG_EXTERNAL As String = appSetts.Get("ACS_REQUESTS_LOG_EXTERNAL")
    Public g_WC_ACS_REQUESTS_LOG_FOLDER As String = appSetts.Get("ACS_REQUESTS_LOG_FOLDER")

    ''' <summary>
    ''' These are app-relative ("~/") paths that are not resolved here, so callers must map them to
    ''' real URLs.
    ''' </summary>
    Public Class URLs
        Public Class ASHX
            ''' <summary>
            ''' The private URL_ASHX class inside jQueryAjaxFunctions repeats these paths, so the
            ''' two sets must be kept in step.
            ''' </summary>
            Public Const ActivateNewLicense = "~/licensing/handlers/license_activate_new_trial.ashx"
            Public Const RegisterPhone = "~/licensing/handlers/license_register_phone.ashx"
            Public Const UnregisterPhone = "~/licensing/handlers/license_unregister_phone.ashx"
            Public Const GenerateDemo = "~/licensing/handlers/license_generate_demo.ashx"
            Public Const ResetLite = "~/licensing/handlers/license_reset_lite.ashx"
        End Class

        Public Class JSx
            ''' <summary>
            ''' Concatenating constants is folded at compile time, so each member is still a
            ''' constant string.
            ''' </summary>
            Public Const jQuery = "~/js/" & "jquery.js"
            Public Const jQueryAK = "~/js/" & "jquery.ak.js"

            Public Const jsonParser = "~/js/" & "json_parser.js"
            Public Const qwebchannel = "~/js/" & "qwebchannel.js"

            Public Const bootstrap = "~/licensing/devMIA/bootstrap/" & "bootstrap.min.js"
            Public Const bootstrap_3_4_1 = "~/licensing/calranex/assets/" & "bootstrap-3.4.1.js"
            Public Const ak_countdown = "~/js/" & "jquery.ak_countdown_1_2.js"
            Public Const ak_countdown_1_1 = "~/js/" & "jquery.ak_countdown_1_1.js"

            Public Const jQueryClipboard = "~/js/" & "jquery.clipboard.js"
        End Class

        Public Class CSSx

            Public Class Licensing
                Public Class [Default]
                    Public Const Style = "~/licensing/default/" & "style.css"
                End Class
                Public Class dalmeTro
                    Public Const Style = "~/licensing/dalmetro/" & "style.css"
                End Class
                Public Class calranex
                    Public Const Bootstrap_3_4_1 = "~/licensing/calranex/assets/" & "bootstrap-3.4.1.css"
                    Public Const Styles = "~/licensing/calranex/assets/" & "styles.css"
                    Public Const Styles_v2 = "~/licensing/calranex-v2/assets/" & "styles.css"
                End Class
                Public Class Classic
                    Public Const Style = "~/licensing/classic/styles/" & "classic.css"
                    Public Const StyleBrowser = "~/licensing/classic/styles/" & "classic_browser.css"
                End Class
                Public Class MIA
                    Public Const Style = "~/licensing/devMIA/styles/" & "styles.css"
                    Public Const Bootstrap = "~/licensing/devMIA/bootstrap/" & "bootstrap.css"
                    Public Const FontAwesome = "~/licensing/devMIA/font-awesome/" & "font-awesome-all.css"
                End Class
            End Class
        End Class

        Public Class Images
            ''' <summary>
            ''' These are Shared fields rather than constants because VirtualPathUtility.ToAbsolute
            ''' runs at run time against the running web application, so this class can only be
            ''' initialized inside one.
            ''' </summary>
            Public Class calranex
                ''' <summary>
                ''' The path is resolved against the application's virtual root when this class is
                ''' first used. For example, an application at /app gives
                ''' "/app/licensing/calranex/assets/ico32_white_ok.png".
                ''' </summary>
                Public Shared ico32_white_OK As String = VirtualPathUtility.ToAbsolute("~/licensing/calranex/assets/" & "ico32_white_ok.png")
                Public Shared ico32_white_NOK As String = VirtualPathUtility.ToAbsolute("~/licensing/calranex/assets/" & "ico32_white_nok.png")

                Public Shared ico32_green_OK As String = VirtualPathUtility.ToAbsolute("~/licensing/calranex/assets/" & "ico32_green_ok.png")
                Public Shared ico32_red_NOK As String = VirtualPathUtility.ToAbsolute("~/licensing/calranex/assets/" & "ico32_red_nok.png")

                Public Shared img_loading As String = VirtualPathUtility.ToAbsolute("~/images/" & "loading_metro.gif")
            End Class
        End Class
    End Class

    ''' <summary>
    ''' These names are written into generated JavaScript, so they must match the functions and
    ''' variables the page scripts define.
    ''' </summary>
    Public Class Licensing
        Public Const DefaultLCID = 1033

        Public Const pJS_requestCounterVariableName = "cnt_ajax_request"
        Public Const pJS_requestMaxCount = 10
        Public Const pJS_requestRecallTimeout = 2
        Public Const pJS_fn_jQueryAjax_ReRegisterPhone = "_fn_jQueryAjax_ReRegisterPhone"
        Public Const pJS_fn_jQueryAjax_RegisterPhone = "_fn_jQueryAjax_RegisterPhone"
        ''' <summary>
        ''' The spelling must match the JavaScript function name exactly, as must every name in this
        ''' group.
        ''' </summary>
        Public Const pJS_fn_jQueryAjax_UnegisterPhone = "_fn_jQueryAjax_UnegisterPhone"
        Public Const pJS_fn_jQueryAjax_GenerateDemo = "_fn_jQueryAjax_GenerateDemo"
        Public Const pJS_fn_jQueryAjax_ActivateNewTrial = "_fn_jQueryAjax_ActivateNewTrial"
        Public Const pJS_fn_jQueryAjax_ResetLITE = "_fn_jQueryAjax_ResetLITE"

        ''' <summary>
        ''' Because it is Shared, a single counter serves every request in the application domain
        ''' and keeps its value between requests.
        ''' </summary>
        Public Shared TEMP_Counter As Integer = 0
    End Class

    Public Enum CloudRequestTypes
        WFTB_CP = 12051
    End Enum

End Module
