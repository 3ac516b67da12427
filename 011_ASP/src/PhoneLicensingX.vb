Imports System.Web
Imports HelpersObnorelPublic


Friend Class PhoneLicensingX

#Region "Request LicenseCodes by PhoneID"

    ''' <summary>
    ''' Handles GetLicenseCodeSetsByPhoneID only; any other request type produces no response. It
    ''' loads the server's license code row and its phone IDs, then compares their timestamps with
    ''' the client's copy. It always returns the server copy, marked okay when the two match and
    ''' Warning when they differ.
    ''' </summary>
    Friend Shared Sub ResponseActivationKey(useInternRequest As Boolean)
        Dim request As HttpRequest = HttpContext.Current.Request
        ' The session value is used unsuffixed here, unlike in PhoneLicensing.
        Dim legacySession = request.QueryString("sessionid")
        Dim requestData = HelpersObnorelPublic.InOut.StreamToByteArray(request.InputStream, request.ContentLength)

        Dim requestObject = HelpersObnorelPublic.Data.DeserializeObject(Of AutoprovSharedLibs.Structures.Request.LicenseCodeSet)(requestData, True, legacySession)

        If requestObject.RequestType = HelpersAutoprov.Enums.ServiceRequestType.GetLicenseCodeSetsByPhoneID Then

            Dim tmpQuery As String
            Dim serverLicenseCodeSet As AutoprovSharedLibs.Structures.LicenseCode

            '---------------------------------[
            Dim DR = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE("ninja_key_license_codes", requestObject.LicenseCode.GUID, "GUID", "")
            ' The server row is located by the GUID of the client's license code and mapped into a
            ' LicenseCode structure.
            serverLicenseCodeSet = HelpersObnorelPublic.Data.DataRowToGeneric(Of AutoprovSharedLibs.Structures.LicenseCode)(DR)
            ' Phone IDs are selected by the LicenseKey taken from the client request, not from the
            ' server row. Nothing becomes empty, and quotes are doubled, so ab'c becomes 'ab''c'.
            tmpQuery = String.Format("LicenseKey='{0}'", If(requestObject.LicenseCode.LicenseKey, "").Replace("'", "''"))
            Dim DTphoneIDs = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE("ninja_key_license_codes_phoneids", tmpQuery, "")
            serverLicenseCodeSet.LicenseCodesPhoneIDs = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovSharedLibs.Structures.LicenseCodesPhoneID)(DTphoneIDs)

            '<<------------------------------]

            Dim LicenseDataAreEqual As Boolean = True

            ' Equality needs the same top-level timestamp and the same phone ID set in both
            ' directions. If the client has {A} and the server has {A,B}, the first loop passes
            ' and only the second loop finds that B is missing.
            If requestObject.LicenseCode.RoboTimeStamp <> serverLicenseCodeSet.RoboTimeStamp Then
                LicenseDataAreEqual = False
            Else
                For Each phoneID In requestObject.LicenseCode.LicenseCodesPhoneIDs
                    Dim licenseCodesPhoneID = serverLicenseCodeSet.LicenseCodesPhoneIDs.Find(Function(x) x.GUID = phoneID.GUID)
                    If licenseCodesPhoneID Is Nothing Then
                        LicenseDataAreEqual = False
                        Exit For
                    ElseIf phoneID.RoboTimeStamp <> licenseCodesPhoneID.RoboTimeStamp Then
                        LicenseDataAreEqual = False
                        Exit For
                    End If
                Next
                For Each phoneID In serverLicenseCodeSet.LicenseCodesPhoneIDs
                    Dim licenseCodesPhoneID = requestObject.LicenseCode.LicenseCodesPhoneIDs.Find(Function(x) x.GUID = phoneID.GUID)
                    If licenseCodesPhoneID Is Nothing Then
                        LicenseDataAreEqual = False
                        Exit For
                    ElseIf licenseCodesPhoneID.RoboTimeStamp <> phoneID.RoboTimeStamp Then
                        LicenseDataAreEqual = False
                        Exit For
                    End If
                Next

            End If

            If LicenseDataAreEqual = False Then
                If requestObject.LicenseCode.RoboTimeStamp > serverLicenseCodeSet.RoboTimeStamp Then
                Else
                    For Each phoneID In requestObject.LicenseCode.LicenseCodesPhoneIDs
                        Dim licenseCodesPhoneID = serverLicenseCodeSet.LicenseCodesPhoneIDs.Find(Function(x) x.GUID = phoneID.GUID)
                        If licenseCodesPhoneID Is Nothing Then
                        ElseIf phoneID.RoboTimeStamp > licenseCodesPhoneID.RoboTimeStamp Then
                        Else

                        End If
                    Next
                End If
            End If

            ' The response always carries the server's data and the current time, whichever side
            ' is newer.
            Dim response = New AutoprovSharedLibs.Structures.Response.LicenseCodeSet
            response.LicenseCode = serverLicenseCodeSet
            response.TimeStamp = Now
            ' Warning signals to the client that its copy differs from the server copy.
            response.Status = IIf(LicenseDataAreEqual, AutoprovSharedLibs.Structures.Response.ResponseStatus.okay, AutoprovSharedLibs.Structures.Response.ResponseStatus.Warning)

            '-----------------------------------------------------------------------------------

            Dim responseData = HelpersObnorelPublic.Data.SerializeObject(response, True, legacySession)
            HelpersObnorelPublic.HTTP.ResponseBYTE(responseData, "data.bin", HelpersObnorelPublic.HTTP.ResponseType.StreamExcel, Nothing)

        End If
    End Sub


#End Region

End Class
