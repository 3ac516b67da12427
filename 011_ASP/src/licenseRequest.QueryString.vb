Imports System.Collections.Specialized
Imports AutoprovLibs.v1
Imports HelpersAutoprov.Enums

Partial Public Class licenseRequest

    ''' <summary>
    ''' A request licenseRequest.aspx?&lt;request type&gt;&amp;sid=&amp;aid=&amp;cunr=&amp;invnr=&amp;qty=&amp;firstname=&amp;lastname=&amp;company=&amp;dateoftermination=&amp;partnerid=&amp;test=1:
    ''' the item without a value names the request type; cunr, invnr, firstname, lastname and company
    ''' are Base64 of UTF-8 text. QueryStringError holds the first fault found.
    ''' </summary>
    Partial Private Class QueryString

        ''' <summary>
        ''' Error-only instance: only QueryStringErrorString is set, and no parameter is read.
        ''' </summary>
        Public Sub New(errorString As String)
            QueryStringErrorString = errorString
        End Sub

        ''' <summary>
        ''' Parses and checks every parameter in one pass. Each failing check goes through Check,
        ''' which keeps only the first error, so the order of the checks below decides which error a
        ''' request reports. Checks still run after a failure.
        ''' </summary>
        Public Sub New(customerGUID As String, saltKey As String, qs As NameValueCollection)
            Me.CustomerGUID = customerGUID
            SchemeGUID = qs("sid")
            PartnerID = qs("partnerid")
            ' Only the exact value 1 marks a test; a missing test item compares as empty and gives
            ' False.
            IsTestRequest = qs("test") = "1"
            ' A null key fetches the query items written without '='. For example, in
            ' licenseRequest.aspx?x&sid=1 that is x; several such items come back joined by
            ' commas.
            Dim isNewKey As Boolean = GetRequestType(qs(CStr(Nothing))) = ServiceRequestType.Request_new_Key
            Check(RequestType = ServiceRequestType.No_Request_type, [Error].No_request_type_defined)
            Check(String.IsNullOrEmpty(customerGUID), [Error].Partner_GUID_not_found_or_empty_in_the_autoprovisioning_license)
            Check(String.IsNullOrEmpty(SchemeGUID), [Error].Scheme_GUID_is_empty_in_the_request_url_please_check_parameter_named_SID)
            JugglerKey = New KeysLicense.Autoprovisioning().GetJugglerKey(JugglerLicenser.GetClearCode(qs("aid")), "", "", "")
            CustomerNumber = Decode(qs("cunr"), [Error].Cannot_decrypt_parameter_CUNR_please_use_BASE64_UTF8_encoding)
            InvoiceNumber = Decode(qs("invnr"), [Error].Cannot_decrypt_parameter_INVNR_please_use_BASE64_UTF8_encoding)
            Firstname = Decode(qs("firstname"), [Error].Cannot_decrypt_parameter_FIRSTNAME_please_use_BASE64_UTF8_encoding)
            Lastname = Decode(qs("lastname"), [Error].Cannot_decrypt_parameter_LASTNAME_please_use_BASE64_UTF8_encoding)
            Company = Decode(qs("company"), [Error].Cannot_decrypt_parameter_COMPANY_please_use_BASE64_UTF8_encoding)
            ' A new key needs customer and invoice numbers. Every other request type needs an
            ' existing key that is not deleted and belongs to the same scheme as sid.
            If isNewKey Then
                Check(CustomerNumber = "", [Error].Customer_number_is_empty_in_the_request_url_please_check_parameter_named_CUNR)
                Check(InvoiceNumber = "", [Error].Invoice_number_is_empty_in_the_request_url_please_check_parameter_named_INVNR)
            Else
                Check(String.IsNullOrEmpty(qs("aid")), [Error].License_key_is_empty_in_the_request_url_please_check_parameter_named_AID)
                Check(JugglerKey.LicenseKey = "", [Error].License_key_cannot_be_found_in_the_database)
                Check(JugglerKey.SchemeGUID <> SchemeGUID, [Error].No_matching_between_license_key_and_request_scheme_GUID)
                Check(JugglerKey.Deleted, [Error].License_key_has_already_been_deleted)
            End If
            ' Quantity is required for new and update keys: '0', '-2', 'ten' or a missing qty all
            ' fail.
            If isNewKey OrElse RequestType = ServiceRequestType.Update_Key Then
                Check(Not Integer.TryParse(qs("qty"), Quantity) OrElse Quantity < 1, [Error].Quantity_is_empty_or_not_in_the_correct_format_in_the_request_url_please_check_parameter_named_QTY)
            End If

            Dim profile = HelpersAutoprov.Profiles.GetProfile(SchemeGUID)
            Check(profile Is Nothing, [Error].Profile_not_found)
            ' Guards the profile checks, so a missing profile reports Profile_not_found and
            ' Nothing is never dereferenced.
            If profile IsNot Nothing Then
                Check(Not profile.Scheme.active, [Error].Profile_is_not_active)
                Check(profile.Scheme.isBrand, [Error].Profile_is_flagged_as_brand)
                ' Years up to 1899 count as no end date; any other date before today fails.
                Check(profile.Scheme.validUntil.Year > 1899 AndAlso profile.Scheme.validUntil < Today, [Error].Profile_validation_date_expired)
                ' A missing or non-numeric BrandID leaves 0, which only new-key requests reject.
                Integer.TryParse(HelpersAutoprov.PhoneParams.GetAprParamValue(profile.AprParams, "\Brand\BrandID"), BrandID)
                Check(isNewKey AndAlso BrandID = 0, [Error].Brand_ID_is_0_or_not_defined)
            End If
            ' AndAlso limits the database lookup to new-key requests.
            Check(isNewKey AndAlso Queries2.NinjaLicensing.HasAlreadyRequested(InvoiceNumber, CustomerNumber, SchemeGUID), [Error].Found_a_previous_request_for_these_customer__invoice__profile_in_the_database)

            If RequestType = ServiceRequestType.Termination_Key Then
                Check(Not Date.TryParse(qs("dateoftermination"), DateOfTermination), [Error].DateOfTermination_is_empty_or_not_in_the_correct_format_in_the_request_url_please_check_parameter_named_DATEOFTERMINATION)
                ' Today is midnight, so any time on the current day still passes.
                Check(DateOfTermination < Today, [Error].DateOfTermination_cannot_be_in_the_past)
            End If
        End Sub

        ''' <summary>
        ''' First failure wins: once QueryStringError differs from NotSet, later codes are dropped.
        ''' </summary>
        Private Sub Check(failed As Boolean, code As [Error])
            If failed AndAlso QueryStringError = [Error].NotSet Then QueryStringError = code
        End Sub

        Private Function Decode(value As String, code As [Error]) As String
            Try
                ' Nothing becomes an empty string, which decodes to empty without error. Spaces
                ' are turned back into '+', because URL decoding turns a literal '+' into a space;
                ' for example, 'a bc' is read as 'a+bc'.
                Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(If(value, "").Replace(" ", "+")))
            Catch ex As FormatException
                Check(True, code)
                Return ""
            End Try
        End Function

    End Class

End Class
