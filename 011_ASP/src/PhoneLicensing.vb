Imports System.Data
Imports System.Web
Imports HelpersObnorelPublic.Common
Imports AutoprovLibs
Imports HelpersAutoprov
Imports HelpersObnorelPublic

Friend Class PhoneLicensing

#Region "Client Server-communication"

    ''' <summary>
    ''' Takes the field from the first row only when the column exists, and uses Nothing otherwise.
    ''' NotNullValue then converts that to objType. A "Data" table with the column but no rows
    ''' throws here; the caller's Try reports that as SYNC_ERROR_SQL.
    ''' </summary>
    Private Shared Function GetDataFieldValue(DT As DataTable, fieldName As String, objType As Type) As Object
        Dim tmpDataField As Object = Nothing
        If DT.Columns.Contains(fieldName) Then
            tmpDataField = DT.Rows(0)(fieldName)
        End If

        GetDataFieldValue = HelpersObnorelPublic.Common.NotNullValue(tmpDataField, objType)
    End Function

    ''' <summary>
    ''' Deserializes the posted body into a DataSet and dispatches on its RequestType field. It then
    ''' writes a serialized RequestLicense back to the client. The GetShopCustomerLicenses branch
    ''' writes its own payload and returns early. The CreateLicenseCodeByInvoice branch writes its
    ''' own payload and then continues to the shared response at the end.
    ''' </summary>
    Friend Shared Sub ResponseRequestLicense(useInternRequest As Boolean, licensingTrialDays As Integer)

        Dim request As HttpRequest = HttpContext.Current.Request
        Dim response As AutoprovSharedLibs.Licenser.RequestLicense = New AutoprovSharedLibs.Licenser.RequestLicense
        ' The sessionid query value plus a fixed suffix forms the string used both to deserialize
        ' the request and to serialize every response. A client must therefore use the same
        ' suffixed value.
        Dim legacySession = request.QueryString("sessionid") & "LICENSING_SESSION_KEY_PLACEHOLDER"
        Dim requestData = HelpersObnorelPublic.InOut.StreamToByteArray(request.InputStream, request.ContentLength)

        Dim responseData As Byte()
        ' An empty or missing body yields a MISSING_DATA exception in the response. A body without
        ' a "Data" table is answered with an unchanged RequestLicense and no exception.
        If requestData IsNot Nothing AndAlso requestData.Length > 0 Then
            Dim DS As DataSet = HelpersObnorelPublic.Data.DeserializeDataset(requestData, True, legacySession)
            If DS.Tables.Contains("Data") Then
                Dim DT As DataTable = DS.Tables("Data")

                Try
                    ' RequestType is read as Integer and cast to the enum. The If chain below
                    ' compares it against both the newer and the legacy enum names.
                    Dim requestType = CType(GetDataFieldValue(DT, "RequestType", GetType(Integer)), HelpersAutoprov.Enums.ServiceRequestType)
                    Dim licenseKey As String = GetDataFieldValue(DT, "LicenseKey", GetType(String))

                    Dim customerGUID As String = GetDataFieldValue(DT, "CustomerGUID", GetType(String))
                    Dim schemeGUID As String = GetDataFieldValue(DT, "SchemeGUID", GetType(String))
                    Dim brandID As Integer = GetDataFieldValue(DT, "BrandID", GetType(Integer))
                    Dim InvoiceNumber As String = GetDataFieldValue(DT, "InvoiceNumber", GetType(String))
                    Dim CustomerNumber As String = GetDataFieldValue(DT, "CustomerNumber", GetType(String))
                    Dim Quantity As Integer = GetDataFieldValue(DT, "Quantity", GetType(Integer))
                    ' These flags are read as Boolean but held in Integer, so True becomes -1 and
                    ' False becomes 0. A nonzero value turns back into True wherever a Boolean
                    ' parameter is expected.
                    Dim isTrialKey As Integer = GetDataFieldValue(DT, "IsTrialKey", GetType(Boolean))
                    Dim IsTest As Integer = GetDataFieldValue(DT, "IsTest", GetType(Boolean))

                    Dim shopCustomerGUID As String = GetDataFieldValue(DT, "ShopCustomerGUID", GetType(String))
                    Dim shopInvoiceGUID As String = GetDataFieldValue(DT, "ShopInvoiceGUID", GetType(String))
                    Dim shopArticleGUID As String = GetDataFieldValue(DT, "ShopArticleGUID", GetType(String))

                    '**********************************
                    '*
                    '* LEGACY VALUES (from license request 1.0)
                    '**********************************
                    Dim shopFirstname As String = GetDataFieldValue(DT, "ShopFirstname", GetType(String))
                    Dim shopLastname As String = GetDataFieldValue(DT, "ShopLastname", GetType(String))
                    Dim shopCompany As String = GetDataFieldValue(DT, "ShopCompany", GetType(String))
                    Dim shopCustomerNumber2 As String = GetDataFieldValue(DT, "ShopCustomerNumber2", GetType(String))
                    '**********************************
                    '* END: LEGACY VALUES (from license request 1.0)
                    '**********************************

                    Dim licenseDate As DateTime = GetDataFieldValue(DT, "LicenseDate", GetType(DateTime))
                    Dim validUntil As DateTime = GetDataFieldValue(DT, "ValidUntil", GetType(DateTime))
                    Dim DecreaseQuantity As Integer = GetDataFieldValue(DT, "DecreaseQuantity", GetType(Integer))

                    ' The whole DataTable is logged before dispatch, so requests whose type
                    ' matches no branch are logged as well.
                    Log.LicenseRequestExternal(DT)
                    '*****************************************************
                    '* LICENSE REQUESTS
                    '*****************************************************
                    If requestType = HelpersAutoprov.Enums.ServiceRequestType.CreateLicense OrElse requestType = HelpersAutoprov.Enums.ServiceRequestType.request_new_key Then
                        ' CreateLicense and the legacy request_new_key both map to RequestLicense.
                        ' The shop name fields come from the legacy block above.
                        response = Queries2.ShopLicenses.RequestLicense(useInternRequest,
                                                                       customerGUID, schemeGUID, legacySession,
                                                                       brandID, InvoiceNumber, CustomerNumber, Quantity,
                                                                       1,
                                                                       shopFirstname, shopLastname, shopCompany,
                                                                       False, False, IsTest)
                    ElseIf requestType = HelpersAutoprov.Enums.ServiceRequestType.UpdateLicense OrElse requestType = HelpersAutoprov.Enums.ServiceRequestType.update_key Then
                        response = Queries2.ShopLicenses.UpdateLicense(useInternRequest,
                                                                      customerGUID, schemeGUID, CustomerNumber, InvoiceNumber, licenseKey, Quantity)

                    ElseIf requestType = HelpersAutoprov.Enums.ServiceRequestType.DeleteLicense OrElse requestType = HelpersAutoprov.Enums.ServiceRequestType.delete_key Then
                        response = Queries2.ShopLicenses.RemoveLicense(useInternRequest,
                                                                      customerGUID, schemeGUID, CustomerNumber, InvoiceNumber, licenseKey)
                    ElseIf requestType = HelpersAutoprov.Enums.ServiceRequestType.termination_key Then
                        ' DateOfTermination is read only in this branch, because no other request
                        ' type uses it.
                        response = Queries2.ShopLicenses.TerminateLicense(useInternRequest, customerGUID, schemeGUID, licenseKey, GetDataFieldValue(DT, "DateOfTermination", GetType(DateTime)))
                    ElseIf requestType = HelpersAutoprov.Enums.ServiceRequestType.cancel_termination_key Then
                        response = Queries2.ShopLicenses.CancelTermination(useInternRequest, customerGUID, schemeGUID, licenseKey)


                    ElseIf requestType = Enums.ServiceRequestType.GetShopCustomerLicenses Then
                        ' This branch answers with the serialized license code table instead of a
                        ' RequestLicense.
                        Dim DTcodes As System.Data.DataTable = Queries2.ShopLicenses.GetShopCustomerLicenseCodes(customerGUID, shopCustomerGUID, shopInvoiceGUID)
                        Dim caption As String = ""
                        responseData = HelpersObnorelPublic.Data.SerializeObject(caption, DTcodes, legacySession)
                        ' The table is written only when caption is empty after serialization.
                        ' Exit Sub skips the shared response at the end in either case.
                        If String.IsNullOrEmpty(caption) Then
                            response.TaskDone = True
                            HelpersObnorelPublic.HTTP.ResponseBYTE(responseData, "data.bin", HTTP.ResponseType.StreamExcel, Nothing, False)
                        End If
                        Exit Sub

                    ElseIf requestType = HelpersAutoprov.Enums.ServiceRequestType.CreateLicenseCodeByInvoice Then
                        ' The three physical table names are resolved first and handed to the
                        ' KeysLicense constructor, which uses them for key generation and storage.
                        Dim tableName_license_codes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_key_license_codes)
                        Dim tableName_license_codes_files As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_key_license_codes_files)
                        Dim tableName_license_codes_PHONEIDS As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_key_license_codes_phoneids)
                        Dim DB = New AutoprovLibs.v1.KeysLicense.Autoprovisioning
                        Dim tmpLicense As AutoprovLibs.v1.KeysLicense = New AutoprovLibs.v1.KeysLicense(licensingTrialDays, "LICENSE_KEY_SECRET_PLACEHOLDER", tableName_license_codes, tableName_license_codes_files, tableName_license_codes_PHONEIDS)

                        ' Looks up a key already stored for the same customer, shop GUIDs and
                        ' numbers. If one is found, it is returned and nothing new is generated or
                        ' saved.
                        licenseKey = DB.GetExistingLicenseKey(customerGUID, shopCustomerGUID, shopInvoiceGUID, shopArticleGUID, CustomerNumber, InvoiceNumber)
                        Dim useExistingKey = Not String.IsNullOrEmpty(licenseKey)
                        If licenseKey = "" Then
                            ' Brand 100 or higher selects the full character set, so 150 gives
                            ' True and 99 gives False.
                            licenseKey = tmpLicense.GenerateLicenseKey(brandID >= 100,   'Boolean for selecting all characters (need for supporting english licenses for UK and US)
                                                                       licenseDate,      'Needed for calculation a validity (Date of licensing)
                                                                       isTrialKey)       'Boolean for Trial usage (limited in amount of days)

                            ' The factor is derived from the trial flag and the quantity, then
                            ' stored together with the new key.
                            Dim factor = AutoprovSharedLibs.Helpers.GetFactor(isTrialKey, Quantity)
                            Dim IgnoreLicenseCounter = True

                            response.TaskDone = True 'Means the request has been done
                            ' For a new key, the flag passed to BuildResponse is whatever
                            ' SaveKeyJuggler returns. For an existing key it is True.
                            useExistingKey = DB.SaveKeyJuggler(customerGUID, shopCustomerGUID, shopInvoiceGUID, shopArticleGUID, CustomerNumber, InvoiceNumber, schemeGUID, brandID, licenseKey, Quantity, factor, IgnoreLicenseCounter, licenseDate, validUntil, isTrialKey, shopFirstname, shopLastname, shopCompany, shopCustomerNumber2)
                        End If

                        responseData = AutoprovLibs.v1.KeyRequester.BuildResponse(legacySession, HelpersAutoprov.Enums.ServiceRequestType.CreateLicenseCodeByInvoice, useExistingKey, licenseKey, IsTest)
                        ' There is no Exit Sub after this write, so execution continues to the
                        ' shared serialization at the end of the method.
                        HelpersObnorelPublic.HTTP.ResponseBYTE(responseData, "data.bin", HelpersObnorelPublic.HTTP.ResponseType.StreamExcel, Nothing, False)

                    ElseIf requestType = HelpersAutoprov.Enums.ServiceRequestType.DecreaseLicenseCounter Then

                        '#### WORK AROUND)) ##############################
                        Dim result = Queries2.ShopLicenses.DecreaseLicenseCounter(customerGUID, shopCustomerGUID, shopInvoiceGUID, shopArticleGUID, DecreaseQuantity)
                        ' TaskDone is set only when the counter update returns True. Otherwise the
                        ' response leaves with TaskDone unchanged and no exception.
                        If result Then
                            response.TaskDone = True
                        End If
                        '#### (END) WORK AROUND)) ##############################
                    End If

                Catch ex As Exception
                    ' Any exception inside the Try is reported as SYNC_ERROR_SQL, whatever its
                    ' actual cause.
                    response.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.SYNC_ERROR_SQL)
                End Try
            End If
        Else
            response.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.MISSING_DATA)
        End If

        ' This is the shared tail: the RequestLicense is serialized with the suffixed session
        ' string and written as UTF-8.
        responseData = HelpersObnorelPublic.Data.SerializeObject("", response, legacySession)
        HelpersObnorelPublic.HTTP.ResponseBYTE(responseData, "data.bin", HelpersObnorelPublic.HTTP.ResponseType.StreamExcel, System.Text.Encoding.UTF8)
    End Sub

#End Region

End Class
