' Handles license-key requests arriving as URL parameters and answers each one with an XML
' document, either a LicenseKeys result or an Errors block. Page_Init gates the request: the SID
' must be non-empty and the caller's address must match the scheme's IP restrictions, the
' application license must be readable, and licensing must be enabled. RequestLicenseKey then
' parses the parameters into a QueryString object and fetches the result either through internal
' queries or through an encrypted HTTP POST to a remote licensing server. Finally it applies local
' database changes and writes the response. Every failure path writes its own XML error response
' and stops.
Imports AutoprovLibs.v1.JugglerLicenser
Imports AutoprovLibs
Imports AutoprovLibs.ServerLicense
Imports HelpersObnorelPublic
Imports System.Net
Imports System.Web
Imports HelpersAutoprov
Imports HelpersAutoprov.Enums
Imports System.IO
Imports HelpersObnorelPublic.Enums
Imports AutoprovSharedLibs
Imports AutoprovLibs.v1
Imports AutoprovLibs.v2
Imports AutoprovLibs.v2.Structures.DB
Imports AutoprovLibs.v1.KeysLicense.Autoprovisioning
Imports System.Data
Imports HelpersObnorelPublic.XML

Partial Public Class licenseRequest
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Application-level license settings read in Page_Init; RequestLicenseKey and the request
    ''' helpers depend on it being assigned first.
    ''' </summary>
    Private _lic As Lic

    ''' <summary>
    ''' Processing runs in Init rather than Load, so the whole request is decided and answered
    ''' before the later page events.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' IsAllowedToUseThisService has already written the error XML when it returns False, so
        ' this only has to stop.
        If IsAllowedToUseThisService(Me.Request.QueryString("sid")) = False Then
            Exit Sub
        End If

        Try
            ' Any exception raised while reading the application variable becomes
            ' Cannot_read_application_license instead of an unhandled error page.
            _lic = Application("AppVarName_License")
        Catch ex As Exception
            Dim QS As New QueryString("")
            QS.QueryStringError = QueryString.Error.Cannot_read_application_license
            ResponseXML(QS)

            Exit Sub
        End Try

        ' With licensing switched off, every caller gets Service_is_disabled, even those that
        ' passed the IP check.
        If _lic.Licensing.Enabled = False Then
            Dim QS As New QueryString("")
            QS.QueryStringError = QueryString.Error.Service_is_disabled
            ResponseXML(QS)

            Exit Sub
        End If

        ' Requests are processed only on the first load. A postback writes no response from this
        ' handler.
        If Me.IsPostBack = False Then
            Try
                RequestLicenseKey()
            Catch ex As Exception
                Dim err As Exception = ex
                Dim ex_Messages As New Collections.ArrayList

                ' Walks the InnerException chain so that nested causes are reported too. For
                ' example, outer "A" with inner "B" becomes the text "A ////// B".
                Do While err IsNot Nothing
                    ex_Messages.Add(err.Message)
                    err = err.InnerException
                Loop

                ' The joined messages go to the single-argument QueryString constructor, and the
                ' error code is then forced to Try_catch_error.
                Dim QS As New QueryString(Common.ArrayToString(ex_Messages, " ////// "))
                QS.QueryStringError = QueryString.Error.Try_catch_error
                ResponseXML(QS)
            End Try
        End If
    End Sub

    Partial Private Class QueryString
        ''' <summary>
        ''' Stays NotSet while the request is valid. RequestLicenseKey and the full ResponseXML both
        ''' treat any other value as "answer with an error".
        ''' </summary>
        Public QueryStringError As [Error]
        Public QueryStringErrorString As String
        ''' <summary>
        ''' Set by GetRequestType. An empty or unrecognised value leaves No_Request_type.
        ''' </summary>
        Public RequestType As ServiceRequestType
        ''' <summary>
        ''' For requests on an existing key, the key record is expected to be a
        ''' ninja_keys_license_codes, because the page DirectCasts it to that type to read
        ''' LicenseKey and LicenseDate.
        ''' </summary>
        Public JugglerKey As JugglerKey
        Public CustomerGUID As String
        Public PartnerID As String
        Public SchemeGUID As String
        Public BrandID As Integer
        Public InvoiceNumber As String
        Public CustomerNumber As String
        Public Firstname As String
        Public Lastname As String
        Public Company As String
        Public Quantity As Integer
        Public IsTestRequest As Boolean

        ''' <summary>
        ''' Only used by Termination_Key, where it is passed to TerminateLicense or sent in the
        ''' server request row.
        ''' </summary>
        Public DateOfTermination As Date

        ''' <summary>
        ''' The numeric values go out as ErrorCode, and when no explicit text is set, ResponseXML
        ''' turns the member name into the ErrorString. Renaming or renumbering a member therefore
        ''' changes what callers receive.
        ''' </summary>
        Public Enum [Error]
            NotSet = 0

            ''' <summary>
            ''' 1xx covers access and request-type problems, 2xx the key lookup, 3xx missing or
            ''' undecodable parameters, 5xx profile checks, 6xx duplicates and 7xx termination
            ''' dates.
            ''' </summary>
            Service_is_disabled = 100
            Remote_host_not_allowed_to_use_this_service = 101
            No_request_type_defined = 102

            Partner_GUID_not_found_or_empty_in_the_autoprovisioning_license = 109
            Scheme_GUID_is_empty_in_the_request_url_please_check_parameter_named_SID = 111
            License_key_is_empty_in_the_request_url_please_check_parameter_named_AID = 211
            License_key_cannot_be_found_in_the_database = 212
            No_matching_between_license_key_and_request_scheme_GUID = 213
            License_key_has_already_been_deleted = 251
            Customer_number_is_empty_in_the_request_url_please_check_parameter_named_CUNR = 301
            Invoice_number_is_empty_in_the_request_url_please_check_parameter_named_INVNR = 311
            Quantity_is_empty_or_not_in_the_correct_format_in_the_request_url_please_check_parameter_named_QTY = 321

            Cannot_decrypt_parameter_CUNR_please_use_BASE64_UTF8_encoding = 351
            Cannot_decrypt_parameter_INVNR_please_use_BASE64_UTF8_encoding = 353
            Cannot_decrypt_parameter_FIRSTNAME_please_use_BASE64_UTF8_encoding = 355
            Cannot_decrypt_parameter_LASTNAME_please_use_BASE64_UTF8_encoding = 357
            Cannot_decrypt_parameter_COMPANY_please_use_BASE64_UTF8_encoding = 359

            Profile_not_found = 501
            Profile_is_not_active = 503
            Profile_is_flagged_as_brand = 505
            Profile_validation_date_expired = 507
            Brand_ID_is_0_or_not_defined = 511
            ''' <summary>
            ''' The double underscores become hyphens in the error text, so this reads
            ''' "customer-invoice-profile".
            ''' </summary>
            Found_a_previous_request_for_these_customer__invoice__profile_in_the_database = 601

            'function
            DateOfTermination_is_empty_or_not_in_the_correct_format_in_the_request_url_please_check_parameter_named_DATEOFTERMINATION = 701
            DateOfTermination_cannot_be_in_the_past = 705


            'remote application error
            Cannot_read_application_license = 1011
            ''' <summary>
            ''' 10xx codes come from this page itself, and 15xx codes from the remote licensing
            ''' server or its reply.
            ''' </summary>
            Try_catch_error = 1021

            'ServerErrors
            Remote_server_not_accessible_500 = 1500
            ''' <summary>
            ''' When this code is set, ResponseXML tries to take the real code and text from the
            ''' server's ";"-separated error string.
            ''' </summary>
            Remote_server_error_response = 1511
            Remote_server_returns_wrong_key_format = 1521

        End Enum

        ''' <summary>
        ''' Assigns the RequestType field as a side effect and also returns it, so callers can use
        ''' either.
        ''' </summary>
        Private Function GetRequestType(ByVal strRequestType As String) As ServiceRequestType
            RequestType = ServiceRequestType.No_Request_type
            ' An empty or Nothing input skips all comparisons and keeps No_Request_type.
            If strRequestType > "" Then
                strRequestType = strRequestType.ToLower
                ' The lowercased input is compared with the enum member names from Enum.GetName.
                ' If nothing matches, RequestType stays No_Request_type.
                If strRequestType = [Enum].GetName(GetType(ServiceRequestType), ServiceRequestType.Request_new_Key) Then
                    RequestType = ServiceRequestType.Request_new_Key
                ElseIf strRequestType = [Enum].GetName(GetType(ServiceRequestType), ServiceRequestType.Update_Key) Then
                    RequestType = ServiceRequestType.Update_Key
                ElseIf strRequestType = [Enum].GetName(GetType(ServiceRequestType), ServiceRequestType.Delete_Key) Then
                    RequestType = ServiceRequestType.Delete_Key
                ElseIf strRequestType = [Enum].GetName(GetType(ServiceRequestType), ServiceRequestType.Termination_Key) Then
                    RequestType = ServiceRequestType.Termination_Key

                ElseIf strRequestType = [Enum].GetName(GetType(ServiceRequestType), ServiceRequestType.Cancel_Termination_Key) Then
                    RequestType = ServiceRequestType.Cancel_Termination_Key

                End If
            End If


            Return RequestType
        End Function

    End Class

    ''' <summary>
    ''' Returns True only if the caller's REMOTE_ADDR matches an entry in the scheme's API IP
    ''' restrictions. On every False path it has already written the XML error itself.
    ''' </summary>
    Private Function IsAllowedToUseThisService(ByVal schemeGUID As String) As Boolean
        ' An empty SID cannot select a restriction list, so the request is rejected before any
        ' database lookup.
        If String.IsNullOrEmpty(schemeGUID) Then
            Dim QS = New QueryString("")
            QS.QueryStringError = QueryString.Error.Scheme_GUID_is_empty_in_the_request_url_please_check_parameter_named_SID
            QS.QueryStringErrorString = "Please check the SID-param in the uri! This param cannot be empty!"
            ResponseXML(QS)

            Return False
        End If

        Dim hasRestrictions As Boolean
        Dim allowedToAccess As Boolean = False

        Dim RemoteHost As HttpRequest = HttpContext.Current.Request
        ' The raw REMOTE_ADDR server variable is used for the match, and all comparisons against
        ' it are exact string comparisons.
        Dim strRemoteAddr As String = RemoteHost.ServerVariables("REMOTE_ADDR")

        'hat das lizenzschema IP restrictions?
        Dim restrictions = v2.Queries.Licensing.Get_API_IP_Restrictions(False, schemeGUID)

        ' If the scheme has no restriction entries, or none match, allowedToAccess stays False and
        ' the caller is refused. No entries therefore means no access.
        For Each restriction In restrictions
            ' An entry whose text is all digits once the dots are removed is taken as a literal IP
            ' and compared directly. Any other entry is resolved through DNS, and each returned
            ' address is compared as a string.
            For Each allowed_address In restriction.IPs
                'allowed_address kann eine ip adresse oder domain sein!
                If IsNumeric(Replace(allowed_address, ".", "")) = False Then
                    'ist keine ip sondern eine domain name. so source ip holen!
                    Dim IP_Addresses() As System.Net.IPAddress = System.Net.Dns.GetHostAddresses(allowed_address)
                    For Each IP_Address In IP_Addresses
                        If IP_Address.ToString = strRemoteAddr Then
                            allowedToAccess = True
                            Exit For
                        End If
                    Next
                ElseIf allowed_address = strRemoteAddr Then
                    allowedToAccess = True
                    Exit For
                End If
            Next
        Next

        'hier ip restriction prüfung:
        If allowedToAccess = False Then
            ' Echoes the rejected address back in the error text so the caller can see which IP
            ' needs authorising.
            Dim QS = New QueryString("")
            QS.QueryStringError = QueryString.Error.Remote_host_not_allowed_to_use_this_service
            QS.QueryStringErrorString = $"Not allowed to use this service. IP ""{strRemoteAddr}"" not authorized! Please check the SID-param in the uri!"
            ResponseXML(QS)
        End If

        ' Callers rely on this value only to stop, since the error response has already been
        ' written.
        Return allowedToAccess
    End Function

    ''' <summary>
    ''' Turns the parsed request into a key operation, validates the returned key, applies local
    ''' database changes, and writes the success or error XML.
    ''' </summary>
    Private Sub RequestLicenseKey()
        ' This constructor parses and validates Request.QueryString using the application's
        ' customer GUID and salt key, and it reports problems through QueryStringError.
        Dim QS = New QueryString(_lic.customerGUID, _lic.saltKey, Me.Request.QueryString)

        If QS.QueryStringError <> QueryString.Error.NotSet Then
            ResponseXML(QS)
            Exit Sub
        End If

        'prüfen über welche schnittstelle der key abgefragt werden soll
        Dim obj_AutoProvRequestLicense As AutoprovSharedLibs.Licenser.RequestLicense
        ' UseInternRequest chooses between direct database queries and the encrypted POST to
        ' Licensing.RequestURL. Both paths return the same RequestLicense shape.
        If _lic.Licensing.UseInternRequest = True Then
            obj_AutoProvRequestLicense = RequestKeyFromInternal(QS)
        Else
            obj_AutoProvRequestLicense = RequestKeyFromServer(QS)
        End If

        Dim licenseKey As String = obj_AutoProvRequestLicense.LicenseKey

        ' A key beginning with "error" in any case is the server's error text. It is passed on
        ' whole so that ResponseXML can split out its code and message.
        If licenseKey > "" AndAlso licenseKey.ToLower.StartsWith("error") Then
            'es ist ein error beim serverrequest aufgetreten!
            Dim qs_ As New QueryString("")
            qs_.QueryStringError = QueryString.Error.Remote_server_error_response
            qs_.QueryStringErrorString = licenseKey
            ResponseXML(qs_)
            Exit Sub
        End If

        ' Only new keys come back encoded. The other request types answer with the key and date
        ' already stored on QS.JugglerKey.
        If QS.RequestType = ServiceRequestType.Request_new_Key Then
            ' The key is decoded before the length check and before it is saved, so the database
            ' and the response hold the decoded form.
            licenseKey = JugglerLicenser.GetClearCode(licenseKey)

            Dim licenseDate As Date = Date.Now

            ' Accepts decoded keys of 16 to 32 characters. For example, a 15-character result is
            ' blanked and reported as Remote_server_returns_wrong_key_format.
            If licenseKey = "" OrElse licenseKey.Length < 16 OrElse licenseKey.Length > 32 Then
                licenseKey = "" 'ungültiger key
            End If

            If licenseKey = "" Then
                Dim qs_ As New QueryString("")
                qs_.QueryStringError = QueryString.Error.Remote_server_returns_wrong_key_format
                ResponseXML(qs_) : Exit Sub
            End If


            ' The key is stored locally only for real, non-test requests on the server path.
            If QS.IsTestRequest = False And _lic.Licensing.UseInternRequest = False Then
                ' The same fixed date is used as ValidUntil in the SDK license built by
                ' ResponseXML.
                Dim sqlValidUntil As Date = New Date(1899, 12, 31)

                Queries2.NinjaLicensing.SaveLicense(_lic.Licensing.UseInternRequest, QS.CustomerGUID, "", "", "", QS.InvoiceNumber, QS.CustomerNumber, QS.SchemeGUID, QS.BrandID, licenseDate, licenseKey, QS.Quantity, ninja_keys_license_type.Percustomer, False, licenseDate, sqlValidUntil, QS.Firstname, QS.Lastname, QS.Company)
            End If

            ResponseXML(QS, licenseKey, licenseDate, obj_AutoProvRequestLicense)
        ElseIf QS.RequestType = ServiceRequestType.Update_Key Then
            ' After the remote or internal update, the local quantity for the same key is set to
            ' match the request.
            Queries2.NinjaLicensing.UpdateLicense((DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey, QS.Quantity)
            ResponseXML(QS, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseDate, obj_AutoProvRequestLicense)
        ElseIf QS.RequestType = ServiceRequestType.Delete_Key Then
            ' Removes the local record for the key under this scheme. The response still reports
            ' the deleted key and its original date.
            Queries2.NinjaLicensing.RemoveLicense(QS.SchemeGUID, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey)
            ResponseXML(QS, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseDate, obj_AutoProvRequestLicense)
        ElseIf QS.RequestType = ServiceRequestType.Termination_Key Then
            'kündigung einrichten
            ResponseXML(QS, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseDate, obj_AutoProvRequestLicense)

        ElseIf QS.RequestType = ServiceRequestType.Cancel_Termination_Key Then
            'kündigung erfolgreich zurücknehmen
            ResponseXML(QS, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseDate, obj_AutoProvRequestLicense)

        End If
    End Sub

    ''' <summary>
    ''' Runs the requested operation directly through Queries2.ShopLicenses and returns its
    ''' RequestLicense result. A request type it does not handle returns an empty RequestLicense.
    ''' </summary>
    Private Function RequestKeyFromInternal(ByVal QS As QueryString) As AutoprovSharedLibs.Licenser.RequestLicense
        Dim AutoProvLicense As New AutoprovSharedLibs.Licenser.RequestLicense

        ' QS is a class instance shared with the caller, so overwriting CustomerGUID with the
        ' partner ID here also changes what RequestLicenseKey and ResponseXML later see.
        If String.IsNullOrEmpty(QS.PartnerID) = False Then
            QS.CustomerGUID = QS.PartnerID
        End If

        ' Update, delete, termination and cancel all read LicenseKey from JugglerKey through the
        ' cast. Only the new-key case works without an existing key.
        Select Case QS.RequestType
            Case ServiceRequestType.Request_new_Key
                'nur wenn lizenzen verfügbar sind
                '(intern oder extern)
                AutoProvLicense = Queries2.ShopLicenses.RequestLicense(_lic.Licensing.UseInternRequest, QS.CustomerGUID, QS.SchemeGUID, _lic.saltKey, QS.BrandID, QS.InvoiceNumber, QS.CustomerNumber, QS.Quantity, ninja_keys_license_type.Percustomer, QS.Firstname, QS.Lastname, QS.Company, False, False, QS.IsTestRequest)

            Case ServiceRequestType.Update_Key
                AutoProvLicense = Queries2.ShopLicenses.UpdateLicense(_lic.Licensing.UseInternRequest, QS.CustomerGUID, QS.SchemeGUID, QS.CustomerNumber, QS.InvoiceNumber, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey, QS.Quantity)
            Case ServiceRequestType.Delete_Key
                AutoProvLicense = Queries2.ShopLicenses.RemoveLicense(_lic.Licensing.UseInternRequest, QS.CustomerGUID, QS.SchemeGUID, QS.CustomerNumber, QS.InvoiceNumber, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey)
            Case ServiceRequestType.Termination_Key
                'Kündigung einrichten
                AutoProvLicense = Queries2.ShopLicenses.TerminateLicense(_lic.Licensing.UseInternRequest, QS.CustomerGUID, QS.SchemeGUID, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey, QS.DateOfTermination)
            Case ServiceRequestType.Cancel_Termination_Key
                AutoProvLicense = Queries2.ShopLicenses.CancelTermination(_lic.Licensing.UseInternRequest, QS.CustomerGUID, QS.SchemeGUID, (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey)
        End Select

        ' Whatever the chosen query returns, including its LicenseKey, TaskDone and Exception,
        ' feeds the caller's checks and the XML response.
        Return AutoProvLicense
    End Function


    ''' <summary>
    ''' Sends the request as an encrypted serialized DataSet over HTTPS POST, then decrypts the
    ''' reply into a RequestLicense using the same key.
    ''' </summary>
    Private Function RequestKeyFromServer(ByVal QS As QueryString) As AutoprovSharedLibs.Licenser.RequestLicense
        Dim AutoProvLicense As New AutoprovSharedLibs.Licenser.RequestLicense

        Dim aesSaltKey As String

        ' A fresh 12-character alphanumeric value per call makes the encryption key differ from
        ' request to request.
        Dim aesSessionIdInternal = Common.GetRandomString(12, RamdomType.AlphaNumeric)
        Const aesSaltKey_Test As String = "LICENSING_SESSION_KEY_PLACEHOLDER"

        ' Request and response are both encrypted with this combined key. Only the random part
        ' travels in the URL, as the sessionid parameter.
        aesSaltKey = aesSessionIdInternal & aesSaltKey_Test

        Dim dataContext() As Byte = BuildRequestData(aesSaltKey, QS)
        ' RequestURL must already contain a query string, because "&sessionid=" is appended
        ' directly.
        Dim strURL As String = String.Format("{0}&sessionid={1}", _lic.Licensing.RequestURL, aesSessionIdInternal)

        ' ServicePointManager is process-wide, so this setting affects every later outgoing
        ' connection in the application, not only this request.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
        Dim l_HTTP_Request As HttpWebRequest = HttpWebRequest.Create(strURL)
        Dim l_DataStream As IO.Stream

        ' 300000 ms is five minutes, and it applies to both the connect/response wait and the
        ' stream reads.
        Dim timeOutInMilliseconds As Integer = 300000
        l_HTTP_Request.Method = "POST"
        l_HTTP_Request.ContentType = "Application/Octet-Stream"
        l_HTTP_Request.ContentLength = dataContext.Length
        l_HTTP_Request.Timeout = timeOutInMilliseconds
        l_HTTP_Request.ReadWriteTimeout = timeOutInMilliseconds

        ' The body is written outside the Try, so failures while opening the request stream are
        ' not caught here. They reach Page_Init's catch and become Try_catch_error.
        l_DataStream = l_HTTP_Request.GetRequestStream
        l_DataStream.Write(dataContext, 0, dataContext.Length)
        l_DataStream.Flush()
        l_DataStream.Close()

        Try
            ' A non-success HTTP status raises WebException and goes to the catch below. Any
            ' non-OK response that does not throw leaves the empty RequestLicense.
            Dim l_HTTP_Response As HttpWebResponse = l_HTTP_Request.GetResponse()

            If l_HTTP_Response IsNot Nothing AndAlso l_HTTP_Response.StatusCode = HttpStatusCode.OK Then
                Dim l_Response_Stream As IO.Stream = l_HTTP_Response.GetResponseStream
                Dim l_Binary_Reader As New BinaryReader(l_Response_Stream)
                ' The reply is read using exactly the length the server declares in
                ' Content-Length.
                Dim l_Length As Integer = Convert.ToInt32(l_HTTP_Response.ContentLength)

                Dim l_Response_Data() As Byte
                l_Response_Data = l_Binary_Reader.ReadBytes(l_Length)

                Dim exMessage As String = ""
                ' The reply is deserialized with the same salt key used to build the request. The
                ' out message in exMessage is not inspected.
                AutoProvLicense = HelpersObnorelPublic.Data.DeserializeObject(exMessage, l_Response_Data, aesSaltKey)

                l_Response_Stream.Dispose() : l_Response_Stream.Close()
                l_HTTP_Response.Dispose() : l_HTTP_Response.Close()
            End If
        Catch ex As System.Net.WebException
            ' The message chain is joined with " ////// " and sent as an error response. The empty
            ' RequestLicense created at the start is still returned to the caller.
            Dim ex_Messages As New Collections.ArrayList
            Dim err As System.Net.WebException = ex
            Do While err IsNot Nothing
                ex_Messages.Add(err.Message)
                err = err.InnerException
            Loop

            ResponseXML(New QueryString(Common.ArrayToString(ex_Messages, " ////// ")))
        End Try

        Return AutoProvLicense
    End Function

    ''' <summary>
    ''' Packs one request into a DataSet named Licensing holding a single-row table named Data, then
    ''' serializes it with the salt key.
    ''' </summary>
    Private Function BuildRequestData(ByVal saltKey As String, ByVal QS As QueryString) As Byte()
        Dim requestDataset As New DataSet("Licensing")
        Dim requestTable As New DataTable("Data")

        With requestTable
            .Columns.Add(New DataColumn("RequestType", GetType(Integer)))
            .Columns.Add(New DataColumn("LicenseKey", GetType(String)))
            .Columns.Add(New DataColumn("SaltKey", GetType(String)))
            .Columns.Add(New DataColumn("CustomerGUID", GetType(String)))
            .Columns.Add(New DataColumn("SchemeGUID", GetType(String)))
            .Columns.Add(New DataColumn("BrandID", GetType(Integer)))
            .Columns.Add(New DataColumn("InvoiceNumber", GetType(String)))
            .Columns.Add(New DataColumn("CustomerNumber", GetType(String)))
            .Columns.Add(New DataColumn("Quantity", GetType(Integer)))
            .Columns.Add(New DataColumn("IsTest", GetType(Integer)))
            .Columns.Add(New DataColumn("DateOfTermination", GetType(Date)))
        End With

        Dim outDataRow As DataRow = requestTable.NewRow

        outDataRow("RequestType") = CInt(QS.RequestType)
        ' JugglerKey must hold a ninja_keys_license_codes here. Any other type raises
        ' InvalidCastException, and Nothing raises NullReferenceException on LicenseKey.
        outDataRow("LicenseKey") = (DirectCast(QS.JugglerKey, ninja_keys_license_codes)).LicenseKey
        outDataRow("SaltKey") = saltKey
        outDataRow("CustomerGUID") = QS.CustomerGUID
        outDataRow("SchemeGUID") = QS.SchemeGUID
        outDataRow("BrandID") = QS.BrandID
        outDataRow("InvoiceNumber") = QS.InvoiceNumber
        outDataRow("CustomerNumber") = QS.CustomerNumber
        outDataRow("Quantity") = QS.Quantity
        ' The test flag travels as an integer, 1 for a test request and 0 otherwise.
        outDataRow("IsTest") = IIf(QS.IsTestRequest, 1, 0)
        outDataRow("DateOfTermination") = QS.DateOfTermination

        requestTable.Rows.Add(outDataRow)
        requestDataset.Tables.Add(requestTable)

        ' The True argument and saltKey go to SerializeDataset, and RequestKeyFromServer must
        ' decrypt the reply with the same key.
        Return HelpersObnorelPublic.Data.SerializeDataset(requestDataset, True, saltKey)
    End Function

    ''' <summary>
    ''' Builds the success document for a finished request, but defers to the error overload
    ''' whenever QS still carries an error.
    ''' </summary>
    Private Sub ResponseXML(ByVal QS As QueryString, ByVal licenseKey As String, ByVal licenseDate As Date, ByVal retObj As AutoprovSharedLibs.Licenser.RequestLicense)
        ' This check keeps a request that failed parsing from ever being reported as successful.
        If QS.QueryStringError <> QueryString.Error.NotSet Then
            ResponseXML(QS)
            Exit Sub
        End If

        Dim xmldoc As System.Xml.XmlDocument = XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        ' The LicenseKeys node is appended to ChildNodes(1) of the document from XmlInitXmlDoc,
        ' and every result field goes under it.
        Dim xmlnode_LicenseKey As System.Xml.XmlNode = XmlBuilder.XmlAppendNode(xmldoc, xmldoc.ChildNodes(1), "LicenseKeys", "")

        ' The timestamp is the server's local time as 14 digits, year through seconds, with no
        ' separators.
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "TimeStamp", Format(Now(), "yyyyMMddHHmmss"))
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "RequestType", [Enum].GetName(GetType(ServiceRequestType), QS.RequestType))
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "TaskDone", retObj.TaskDone.ToString)
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "SchemeGUID", QS.SchemeGUID)
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "InvoiceNumber", QS.InvoiceNumber)
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "CustomerNumber", QS.CustomerNumber)
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "Firstname", QS.Firstname)
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "Lastname", QS.Lastname)
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "Company", QS.Company)
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "Quantity", QS.Quantity)

        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "LicenseKey", licenseKey)
        ' Both the plain key and the FormatCode version of it are returned, so callers can use
        ' either.
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "LicenseKeyFormated", AutoprovLibs.v1.JugglerLicenser.Formating.FormatCode(licenseKey))

        ' The dates come from the RequestLicense result, not from the request. The format uses a
        ' literal T and hyphens in the time part.
        If QS.RequestType = ServiceRequestType.Termination_Key Then
            XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "DateOfTermination", Format(retObj.DateOfTermination, "yyyy-MM-ddTHH-mm-ss"))
        End If

        If QS.RequestType = ServiceRequestType.Cancel_Termination_Key Then
            XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "DateOfCancelTermination", Format(retObj.DateOfCancelTermination, "yyyy-MM-ddTHH-mm-ss"))
        End If


        ' Only new keys get an embedded SDK license, built as a license-check result marked
        ' active, registered and non-trial for QS.Quantity licenses.
        If QS.RequestType = ServiceRequestType.Request_new_Key Then
            Dim cloudLicense As New v2017.Cloud.Response_Licensing.License
            cloudLicense.BrandID = QS.BrandID
            cloudLicense.CustomerNumber = QS.CustomerNumber
            cloudLicense.InvoiceNumber = QS.InvoiceNumber
            cloudLicense.IsActive = True
            cloudLicense.LicenseKey = licenseKey
            cloudLicense.IsTrial = False
            cloudLicense.LicenseDate = licenseDate
            cloudLicense.ExpiryDays = 0
            cloudLicense.ExpiryHours = 0
            cloudLicense.ExpiryMinutes = 0
            cloudLicense.MachineID = ""
            cloudLicense.SchemeGUID = QS.SchemeGUID
            cloudLicense.TrialRequestedOn = New Date(1899, 12, 31)
            cloudLicense.ValidUntil = New Date(1899, 12, 31)
            cloudLicense.Registered = True
            cloudLicense.RegisteredPhones = 0
            cloudLicense.NumberOfLicenses = QS.Quantity

            ' The licensed SDK functionality is looked up per scheme GUID, so the embedded license
            ' reflects that scheme's settings.
            cloudLicense.SDKLicensedFunctionality = v2017.Cloud.Tools.GetSDKFunctionality(QS.SchemeGUID, False)

            cloudLicense.ActionLicenseCheckSuccess = True

            ' BuildXML returns the whole SDK document as a string, which is stored as the text of
            ' the SDKLicense node.
            Dim sdk_license As String = v2017.Cloud.Tools.BuildXML(New List(Of v2017.Cloud.Exception), v2017.Cloud.Enums.RequestType.LicenseCheck, New v2017.Cloud.IncomingParams.Licensing With {.BrandID = QS.BrandID, .SchemeGUID = QS.SchemeGUID, .CustomerNumber = QS.CustomerNumber}, cloudLicense, v2017.Cloud.Enums.XmlOutputFormat.NinjaOneFile)
            XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "SDKLicense", sdk_license)
        End If

        '========================
        '>>>Added a check for exceptions raised during generation of the license.
        '=========================
        If (IsNothing(retObj.Exception) = False) Then
            ' An Exception node is added only when the result carries an exception object whose
            ' code is not NotSet. Otherwise no exception information appears.
            If (retObj.Exception.ExceptionCode <> v2.Structures.License.ExceptionCode.NotSet) Then
                Dim ExceptionNode As System.Xml.XmlNode = XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "Exception", "")

                XmlBuilder.XmlAppendNode(xmldoc, ExceptionNode, "ExceptionCode", retObj.Exception.ExceptionCode)
                XmlBuilder.XmlAppendNode(xmldoc, ExceptionNode, "ExceptionString", retObj.Exception.ExceptionString)
            End If
        End If


        ' The TestRequest node is written only for test requests, so its absence means a normal
        ' request.
        If QS.IsTestRequest = True Then
            XmlBuilder.XmlAppendNode(xmldoc, xmlnode_LicenseKey, "TestRequest", QS.IsTestRequest.ToString)
        End If

        ' Only successful responses are logged through Log.LicenseRequestInternal. The error
        ' overload writes its XML without logging.
        Log.LicenseRequestInternal(xmldoc)
        XmlBuilder.XmlResponseToPage(xmldoc, True)

    End Sub

    ''' <summary>
    ''' Writes an Errors document containing a timestamp, the request type, an error code and a
    ''' readable error string taken from QS.
    ''' </summary>
    Private Sub ResponseXML(ByVal QS As QueryString)
        Dim xmldoc As System.Xml.XmlDocument = XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")

        Dim errorCode As Integer = QS.QueryStringError
        Dim errorString As String = QS.QueryStringErrorString

        ' The server's error text is split on ";". For example, "error;1234;Bad__key_format" gives
        ' ErrorCode 1234 and ErrorString "Bad-key format".
        If QS.QueryStringError = QueryString.Error.Remote_server_error_response Then
            'aufsplitten und anzeigen
            Dim strArr As String() = Split(QS.QueryStringErrorString, ";")
            ' If the second part is missing or not numeric, the code stays
            ' Remote_server_error_response (1511).
            If strArr.Length > 1 AndAlso IsNumeric(strArr(1)) Then
                errorCode = CInt(strArr(1))
            End If
            If strArr.Length > 2 Then
                errorString = strArr(2)
            End If

            ' "__" is replaced before "_", so double underscores become hyphens instead of two
            ' spaces.
            errorString = Replace(errorString, "__", "-")
            errorString = Replace(errorString, "_", " ")
        End If

        ' Without explicit text, the enum member name is used. For example, Service_is_disabled
        ' becomes "Service is disabled".
        If errorString = "" Then
            errorString = [Enum].GetName(GetType(QueryString.Error), QS.QueryStringError)
            errorString = Replace(errorString, "__", "-")
            errorString = Replace(errorString, "_", " ")
        End If

        ' Hangs under the same ChildNodes(1) node used by the success response, so both documents
        ' share one top-level layout.
        Dim xmlnode_Errors As System.Xml.XmlNode = XmlBuilder.XmlAppendNode(xmldoc, xmldoc.ChildNodes(1), "Errors", "")

        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_Errors, "TimeStamp", Format(Now(), "yyyyMMddHHmmss"))
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_Errors, "RequestType", [Enum].GetName(GetType(ServiceRequestType), QS.RequestType))

        ' The numeric code is written even when the text comes from the server, so callers should
        ' rely on ErrorCode for decisions.
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_Errors, "ErrorCode", errorCode)
        XmlBuilder.XmlAppendNode(xmldoc, xmlnode_Errors, "ErrorString", errorString)

        XmlBuilder.XmlResponseToPage(xmldoc, True)
    End Sub

End Class
