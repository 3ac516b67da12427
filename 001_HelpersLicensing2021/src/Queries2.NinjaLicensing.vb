Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Text


Partial Public Class Queries2

    ''' <summary>
    ''' Static database helpers for license keys and the phones registered against them. Each method
    ''' either builds a FieldValue list for SaveRow, builds a SQL string for ExecuteCommand, or runs
    ''' a count query, and returns the Boolean outcome of that call. String values placed inside SQL
    ''' text go through SqlText from the enclosing Queries2 class.
    ''' </summary>
    Public Class NinjaLicensing

        ''' <summary>
        ''' Pairs a phone ID with its PhoneStatus and holds both values exactly as they were passed
        ''' to the constructor.
        ''' </summary>
        Public Class LicensePhone
            Public PhoneID As String
            Public PhoneStatus As HelpersAutoprov.Enums.PhoneStatus

            Public Sub New(_phoneId As String, _phoneStatus As HelpersAutoprov.Enums.PhoneStatus)
                PhoneID = _phoneId
                PhoneStatus = _phoneStatus
            End Sub
        End Class

        ''' <summary>
        ''' The four table names below are resolved by GetTableName once, when the shared fields of
        ''' NinjaLicensing are initialised. Every query in the class reuses them. The code table and
        ''' the phone-ID table are linked through the LicenseKey column.
        ''' </summary>
        Private Shared dbTableCodes As String = _
            HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Codes)

        Private Shared dbTablePhoneIds As String = _
            HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Codes_PhoneIds)

        Private Shared dbTableLogs As String = _
            HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Logs)

        Private Shared dbTableErrorLogs As String = _
            HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_ErrorLogs)

        ''' <summary>
        ''' Saves a new license-code row under a fresh GUID from NewGUID(32). The four shop-related
        ''' GUID columns are part of the row only when useInternRequest is True. IsActive and
        ''' Billing are always stored as 1, and isTestKey becomes 1 or 0.
        ''' ShopLicenses.RequestLicense calls this for internal requests, passing empty shop GUIDs
        ''' and a ValidUntil seven days ahead for trial keys.
        ''' </summary>
        Public Shared Function SaveLicense(useInternRequest As Boolean,
                                           customerGUID As String,
                                           shopCustomerGUID As String,
                                           shopInvoiceGUID As String,
                                           shopArticleGUID As String,
                                           invoiceNumber As String,
                                           customerNumber As String,
                                           schemeGUID As String,
                                           brandID As Integer,
                                           requestedOn As Date,
                                           licenseKey As String,
                                           licenseCounter As Integer,
                                           factor As Integer,
                                           isTestKey As Boolean,
                                           licenseDate As Date,
                                           validUntil As Date,
                                           firstname As String,
                                           lastname As String,
                                           company As String) As Boolean
            ' The FieldValue pairs collected here name the columns and values of the saved row.
            ' SaveRow then receives the table, this list, the key column GUID and the new key
            ' value.
            Dim fieldValues As New ArrayList()
            Dim result As Boolean

            ' For external callers the shop GUID columns are simply left out of the list, so they
            ' are never written by this method.
            If (useInternRequest = True) Then
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerGUID", customerGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopCustomerGUID", shopCustomerGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopInvoiceGUID", shopInvoiceGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopArticleGUID", shopArticleGUID))
            End If
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerNumber", customerNumber))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("InvoiceNumber", invoiceNumber))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("BrandID", brandID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("RequestedOn", requestedOn))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseCounter", licenseCounter))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Factor", factor))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsActive", 1))
            ' IIf returns Object, so the 1 or 0 reaches FieldValue boxed, in the same shape as the
            ' other flag columns.
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsTestKey", IIf(isTestKey, 1, 0)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Billing", 1))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseDate", licenseDate))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ValidUntil", validUntil))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Firstname", firstname))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Lastname", lastname))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Company", company))

            result = _
                HelpersObnorelPublic.SQL2.SaveRow(dbTableCodes, fieldValues, "GUID", HelpersObnorelPublic.Common.NewGUID(32), False)

            Return result
        End Function

        ''' <summary>
        ''' Saves one phone-ID row that links phoneId to licenseKey, under a new GUID. phoneStatus
        ''' is stored as given. No check is made that the key exists or that the phone is not
        ''' already listed, so two calls with the same values produce two rows.
        ''' </summary>
        Public Shared Function SaveLicensePhoneId___(licenseKey As String,
                                                    phoneId As String,
                                                    phoneStatus As Integer,
                                                    createdDate As Date) As Boolean
            Dim fieldValues As New ArrayList()
            Dim result As Boolean

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("PhoneId", phoneId))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("PhoneStatus", phoneStatus))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CreatedDate", createdDate))

            result = _
                HelpersObnorelPublic.SQL2.SaveRow(dbTablePhoneIds, fieldValues, "GUID", HelpersObnorelPublic.Common.NewGUID(32), False)

            Return result
        End Function

        ''' <summary>
        ''' Overwrites LicenseCounter on every code row with the given key and stamps ChangedDate
        ''' with the current time through MySqlDate. licenseCounter is an Integer formatted straight
        ''' into the SQL and needs no quoting. The key sits inside quotes, so it is passed through
        ''' SqlText.
        ''' </summary>
        Public Shared Function UpdateLicense(licenseKey As String,
                                              licenseCounter As Integer) As Boolean
            Dim sb As New StringBuilder()
            Dim result As Boolean

            sb.AppendFormat("UPDATE {0} SET", dbTableCodes)
            sb.AppendFormat(" LicenseCounter={0},", licenseCounter)
            sb.AppendFormat(" ChangedDate='{0}'", HelpersObnorelPublic.Common.MySqlDate(Date.Now, True))
            sb.AppendFormat(" WHERE LicenseKey='{0}'", SqlText(licenseKey))

            result = HelpersObnorelPublic.SQL2.ExecuteCommand(sb)
            Return result
        End Function

        ''' <summary>
        ''' Hard-deletes every code row with the given key. Unlike RemoveLicense, nothing is kept:
        ''' no Deleted flag is set, no history entry is written, and the phone-ID rows for the key
        ''' stay where they are.
        ''' </summary>
        Public Shared Function RemoveNewGeneratedLicenseKey(licenseKey As String) As Boolean
            Dim sqlCommand As String = _
                String.Format("DELETE FROM {0} WHERE LicenseKey='{1}'", dbTableCodes, SqlText(licenseKey))
            Dim result As Boolean

            result = HelpersObnorelPublic.SQL2.ExecuteCommand(sqlCommand)
            Return result
        End Function

        ''' <summary>
        ''' Soft removal that delegates to ShopLicenses.SetLicenseAsDeleted. That method flags the
        ''' row as deleted and moves ValidUntil to the end of the following month; the row itself
        ''' stays in the table.
        ''' </summary>
        Public Shared Function RemoveLicense(schemeGUID As String, licenseKey As String) As Boolean
            Dim result As Boolean = Queries2.ShopLicenses.SetLicenseAsDeleted(schemeGUID, licenseKey)

            Return result
        End Function

        ''' <summary>
        ''' Returns True when at least one code row carries the key. The count is only compared with
        ''' zero, so one match and several duplicates give the same answer.
        ''' </summary>
        Public Shared Function FoundLicenseKey(licenseKey As String) As Boolean
            Dim condition As String = _
                String.Format("LicenseKey='{0}'", SqlText(licenseKey))
            Dim licenseFound As Boolean = _
                (HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(dbTableCodes, condition) > 0)

            Return licenseFound
        End Function

        ''' <summary>
        ''' Detects a repeated request. Returns True only when a code row matches all three values
        ''' together: invoice number, customer number and scheme GUID. A row that matches just two
        ''' of them returns False.
        ''' </summary>
        Public Shared Function HasAlreadyRequested(invoiceNumber As String,
                                                   customerNumber As String,
                                                   schemeGUID As String) As Boolean
            Dim condition As String = _
                String.Format("InvoiceNumber='{0}' AND CustomerNumber='{1}' AND SchemeGUID='{2}'",
                              SqlText(invoiceNumber), SqlText(customerNumber), SqlText(schemeGUID))
            Dim licenseFound As Boolean
            licenseFound =
                (HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(dbTableCodes, condition) > 0)

            Return licenseFound
        End Function

        ''' <summary>
        ''' Resolves a license key for one device (licid) through GetJugglerKey and decides its
        ''' state. A key that comes back empty or different from licenseKey gives WrongLicenseCode;
        ''' an inactive key gives DeactivatedLicense. Otherwise the phone list decides, and only
        ''' entries at PhoneStatus 0 count against LicenseCounter. A new licid, or one at status 1,
        ''' is registered through RegPhone while free slots remain, else LicenseOverused. Status 0
        ''' is already Registered, and status 2 gives DeregisteredLicense.
        ''' </summary>
        Public Shared Function ActivatePreparingLicense(licenseKey As String, licid As String, previousLicid As String, localIP As String, localPCUsername As String) As AutoprovLibs.v2.Structures.API_Licensing.ResponseObjects.ActivatePreparingLicense
            Dim result As New AutoprovLibs.v2.Structures.API_Licensing.ResponseObjects.ActivatePreparingLicense

            Try
                Dim licensing As New AutoprovLibs.v1.KeysLicense.Autoprovisioning()
                Dim jugglerKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey = licensing.GetJugglerKey(licenseKey, licid, "", previousLicid)
                ' -1 stays in place when a phone entry exists with a status other than 0, 1 or 2.
                ' No branch below assigns a status in that case, and Registered then comes out
                ' False.
                Dim licenseStatus As AutoprovLibs.v2.Enums.LicenseStatus = -1

                ' An empty key and a key that differs from the requested one both count as a wrong
                ' code, so a lookup that resolved to another license never passes. Or does not
                ' short-circuit, so both comparisons run, which has no side effect here.
                If (jugglerKey.LicenseKey = "" Or Not jugglerKey.LicenseKey = licenseKey) Then
                    licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.WrongLicenseCode
                ElseIf (Not jugglerKey.IsActive) Then
                    licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.DeactivatedLicense
                Else
                    Dim jugglerKeyPhone As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID =
                        jugglerKey.PhoneIDs.Find(Function(x) x.PhoneId = licid)

                    If (jugglerKeyPhone Is Nothing) Then
                        ' Free-slot check. With LicenseCounter 3 and two phones at status 0, 2 < 3
                        ' holds and the new device is registered. With three phones at status 0
                        ' the result is LicenseOverused. Entries at other statuses do not occupy a
                        ' slot.
                        If (jugglerKey.PhoneIDs.FindAll(Function(x) x.PhoneStatus = 0).Count < jugglerKey.LicenseCounter) Then
                            If (licensing.RegPhone(jugglerKey, licid, localIP, localPCUsername)) Then
                                ' The new entry is added to the in-memory list only after RegPhone
                                ' reports success, so RegisteredItems further down already
                                ' includes this device. When RegPhone fails, the list stays
                                ' unchanged and SaveLicenseError is returned.
                                jugglerKey.PhoneIDs.Add(New AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID With {
                                                        .LicenseKey = licenseKey,
                                                        .PhoneId = licid,
                                                        .PhoneStatus = 0
                                                    })
                                licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.Registered
                            Else
                                licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.SaveLicenseError
                            End If
                        Else
                            licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.LicenseOverused
                        End If
                    Else
                        ' The device is already known. Status 0 means it holds a slot, so no
                        ' further write is made.
                        If (jugglerKeyPhone.PhoneStatus = 0) Then
                            licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.Registered
                        ElseIf (jugglerKeyPhone.PhoneStatus = 1) Then
                            ' A device at status 1 must pass the same free-slot test as a new one.
                            ' Re-registering adds a fresh status-0 entry to the local list while
                            ' the old status-1 entry also stays in it. The count is unaffected by
                            ' the old entry because only status 0 is counted.
                            If (jugglerKey.PhoneIDs.FindAll(Function(x) x.PhoneStatus = 0).Count < jugglerKey.LicenseCounter) Then
                                If (licensing.RegPhone(jugglerKey, licid, localIP, localPCUsername)) Then
                                    jugglerKey.PhoneIDs.Add(New AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID With {
                                                        .LicenseKey = licenseKey,
                                                        .PhoneId = licid,
                                                        .PhoneStatus = 0
                                                    })
                                    licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.Registered
                                Else
                                    licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.SaveLicenseError
                                End If
                            Else
                                licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.LicenseOverused
                            End If
                        ElseIf (jugglerKeyPhone.PhoneStatus = 2) Then
                            licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.DeregisteredLicense
                        End If
                    End If
                End If

                ' The response is filled even for WrongLicenseCode and DeactivatedLicense, using
                ' whatever LicenseDate, CustomerNumber and SchemeGUID the JugglerKey carried.
                ' Registered is True only for the Registered status.
                With result
                    .LicenseKey = licenseKey
                    .LicenseDate = jugglerKey.LicenseDate
                    .CustomerNumber = jugglerKey.CustomerNumber
                    .SchemeGUID = jugglerKey.SchemeGUID
                    .LICID = licid
                    .LicenseStatus = licenseStatus
                    .LicenseCount = jugglerKey.LicenseCounter
                    .Registered = (licenseStatus = AutoprovLibs.v2.Enums.LicenseStatus.Registered)
                    ' Recounted after any local Add. With LicenseCounter 3, two registered phones
                    ' and a successful new registration, RegisteredItems is 3.
                    .RegisteredItems = jugglerKey.PhoneIDs.FindAll(Function(x) x.PhoneStatus = 0).Count
                End With

            Catch ex As Exception
                ' WRITE LOG
                Dim msg As New Text.StringBuilder()

                ' Walks the InnerException chain so the log holds the message of every nested
                ' exception, outermost first, each on its own line. The response is returned as
                ' far as it had been filled; before the With block that means all default values.
                Do While (Not ex Is Nothing)
                    msg.AppendLine()
                    msg.Append(ex.Message)

                    ex = ex.InnerException
                Loop

                HelpersAutoprov.Log.Licensing(msg.ToString())
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Sets IsActive=1 on every code row carrying the key and returns the ExecuteCommand
        ''' result. DeactivateLicense below writes 0 with the same WHERE clause.
        ''' </summary>
        Public Shared Function ActivateLicense(licenseKey As String) As Boolean
            Dim condition As String
            Dim result As Boolean

            condition = String.Format("UPDATE {0} SET IsActive=1 WHERE LicenseKey='{1}'", dbTableCodes, SqlText(licenseKey))
            result = HelpersObnorelPublic.SQL2.ExecuteCommand(condition)
            Return result
        End Function

        Public Shared Function DeactivateLicense(licenseKey As String) As Boolean
            Dim condition As String
            Dim result As Boolean

            condition = String.Format("UPDATE {0} SET IsActive=0 WHERE LicenseKey='{1}'", dbTableCodes, SqlText(licenseKey))
            result = HelpersObnorelPublic.SQL2.ExecuteCommand(condition)
            Return result
        End Function

        ''' <summary>
        ''' Bulk status change for all phones of one key. The UPDATE assigns currentStatus (1) to
        ''' rows whose PhoneStatus equals newStatus (0). Every phone of the key at status 0
        ''' therefore moves to status 1, and phones at other statuses are untouched.
        ''' </summary>
        Public Shared Function UnregisterPhones(licenseKey As String) As Boolean
            Dim condition As String
            Dim newStatus As Integer = 0
            Dim currentStatus As Integer = 1
            Dim result As Boolean

            condition = _
                String.Format("UPDATE {0} SET PhoneStatus={1} WHERE LicenseKey='{2}' AND PhoneStatus={3}",
                              dbTablePhoneIds, currentStatus, SqlText(licenseKey), newStatus)
            result = HelpersObnorelPublic.SQL2.ExecuteCommand(condition)
            Return result
        End Function

        ''' <summary>
        ''' Moves one device (licid) of a key to status 1. The GUID of its phone row is read first
        ''' with the same condition. That GUID, licid_left and licid are handed to
        ''' Licensing.UpdatePhoneID before the local status change is made.
        ''' </summary>
        Public Shared Function UnregisterPhone(licenseKey As String, licid As String, licid_left As String) As Boolean
            Dim condition As String = _
                String.Format("LicenseKey='{0}' AND PhoneId='{1}'", SqlText(licenseKey), SqlText(licid))
            Dim phoneGUID_To_change As String = _
                HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTablePhoneIds, "GUID", condition, GetType(String))

            ' Firstly update other services
            HelpersAutoprov.Queries.Licensing.UpdatePhoneID(phoneGUID_To_change, licenseKey, licid_left, licid)

            Dim unregisteredStatus As Integer = 1
            ' The WHERE clause reuses condition, so the rows matched by the GUID lookup are the
            ' ones updated. If several rows share the key and licid, all of them change status. If
            ' no row matches, the UPDATE changes nothing.
            Dim sqlUpdate As String = _
                String.Format("UPDATE {0} SET PhoneStatus={1} WHERE {2}",
                              dbTablePhoneIds, unregisteredStatus, condition)

            Dim result As Boolean = HelpersObnorelPublic.SQL2.ExecuteCommand(sqlUpdate)
            Return result
        End Function

        ''' <summary>
        ''' Renames a device. Every phone-ID row whose PhoneId equals oldPhoneId gets newPhoneId,
        ''' across all license keys, and the status column is left as it is.
        ''' </summary>
        Public Shared Function UnregisterOldPhone(schemeGUID As String, oldPhoneId As String, newPhoneId As String) As Boolean
            Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
            Dim newStatus As Integer = 0
            Dim currentStatus As Integer = 1
            Dim result As Boolean

            ' Update old
            sb.AppendFormat("UPDATE {0}", dbTablePhoneIds)
            sb.AppendFormat(" SET PhoneId='{0}'", SqlText(newPhoneId))
            sb.AppendFormat(" WHERE PhoneId='{0}'", SqlText(oldPhoneId))

            result = HelpersObnorelPublic.SQL2.ExecuteCommand(sb.ToString())
            Return result
        End Function

        ''' <summary>
        ''' Appends one row to the license log table. SaveRow gets an empty key value and True as
        ''' its last argument here, whereas the other saves in this class pass a new GUID and False.
        ''' </summary>
        Public Shared Function AddLicenseLog(licenseKey As String,
                                             phoneId As String,
                                             softwareVersion As String,
                                              phoneStatus As HelpersAutoprov.Enums.PhoneStatus,
                                              reason As HelpersAutoprov.Enums.RegUnregReason,
                                              comment As String) As Boolean
            Dim fieldValues As New ArrayList()
            Dim result As Boolean

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("PhoneId", phoneId))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SoftwareVersion", softwareVersion))
            ' CInt stores the numeric value of the enum. ReasonString receives the enum object
            ' itself, so its stored form depends on how FieldValue converts it.
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("PhoneStatus", CInt(phoneStatus)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Reason", CInt(reason)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ReasonString", reason))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CommentString", comment))

            result = HelpersObnorelPublic.SQL2.SaveRow(dbTableLogs, fieldValues, "GUID", "", True)

            Return result
        End Function

        ''' <summary>
        ''' Records one license-check result in the table resolved for CheckLicenseYoda, under a new
        ''' GUID. The Boolean fields are mapped to 1 or 0; all other values pass through as given.
        ''' The table lookup and the save both run inside Try. If either throws, the exception is
        ''' discarded and the function returns True, the same value a successful save can return.
        ''' </summary>
        Public Shared Function SetCheckYoda(licenseCheckYoda As AutoprovLibs.v2017.Structures.LicenseCheckYoda) As Boolean
            Dim dbTable As String
            Dim fieldValues As New ArrayList()

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", licenseCheckYoda.SchemeGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseCheckYoda.LicenseKey))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LICID", licenseCheckYoda.LICID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("PreviousLICID", licenseCheckYoda.PreviousLICID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ValidationDone", IIf(licenseCheckYoda.ValidationDone, 1, 0)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("PhoneStatus", licenseCheckYoda.PhoneStatus))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ValidateStatus", licenseCheckYoda.ValidateStatus))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("UnregReason", licenseCheckYoda.UnregReason))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("StrDecrypted", IIf(licenseCheckYoda.StrDecrypted, 1, 0)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("VersionID", licenseCheckYoda.VersionID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LocalIP", licenseCheckYoda.LocalIP))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("WinUser", licenseCheckYoda.WinUser))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("User", licenseCheckYoda.User))

            Try
                dbTable = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.CheckLicenseYoda)
                Return HelpersObnorelPublic.SQL2.SaveRow(dbTable, fieldValues, "GUID", HelpersObnorelPublic.Common.NewGUID(32), False)
            Catch ex As Exception
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Stores the software version, local IP and Windows user last reported for one device of
        ''' one key, and stamps LastVersionUpdate with MySqlNow. All rows matching the key and phone
        ''' ID are updated; no row is created when none matches.
        ''' </summary>
        Public Shared Function UpdateSoftwareVersion(licenseKey As String,
                                                        phoneId As String,
                                                        softwareVersion As String,
                                                        localIP As String,
                                                        winUser As String) As Boolean
            Dim sb As New StringBuilder()
            Dim result As Boolean

            sb.AppendFormat("UPDATE {0}", dbTablePhoneIds)
            sb.AppendFormat(" SET SoftwareVersion='{0}'", SqlText(softwareVersion))
            sb.AppendFormat(", LocalIP='{0}'", SqlText(localIP))
            sb.AppendFormat(", WinUser='{0}'", SqlText(winUser))
            sb.AppendFormat(", LastVersionUpdate='{0}'", HelpersObnorelPublic.Common.MySqlNow())
            sb.AppendFormat(" WHERE LicenseKey='{0}'", SqlText(licenseKey))
            sb.AppendFormat(" AND PhoneId='{0}'", SqlText(phoneId))

            result = HelpersObnorelPublic.SQL2.ExecuteCommand(sb)
            Return result
        End Function

        ''' <summary>
        ''' Saves one error row for a failed license request under a new GUID. The phone ID is
        ''' stored as given and also as its MD5 hash from the Crypt helper. The error is stored as
        ''' its integer and as its enum member name with underscores turned into spaces; a member
        ''' named Foo_Bar_Baz gives "Foo Bar Baz".
        ''' </summary>
        Public Shared Function AddLicenseErrorLog(errorType As HelpersAutoprov.Enums.ResponseStatus,
                                                    schemeGUID As String,
                                                    CustomerNumber As String,
                                                    licenseKey As String,
                                                    phoneId As String,
                                                    brandId As Integer) As Boolean
            Dim fieldValues As New ArrayList()
            Dim result As Boolean

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerNumber", CustomerNumber))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("PhoneId", phoneId))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("MD5", HelpersObnorelPublic.Crypt.MD5.MD5Hash(phoneId)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("BrandID", brandId))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ErrorType", CInt(errorType)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ErrorString", Replace([Enum].GetName(GetType(HelpersAutoprov.Enums.ResponseStatus), errorType), "_", " ")))

            result = HelpersObnorelPublic.SQL2.SaveRow(dbTableErrorLogs, fieldValues, "GUID", HelpersObnorelPublic.Common.NewGUID(32), False)

            Return result
        End Function

    End Class

    Public Class NinjaLicensing_20150408

    End Class

    ''' <summary>
    ''' Shop-facing license operations: creating, updating, terminating, cancelling and removing
    ''' license requests, plus lookups and upkeep of license codes keyed by shop customer, invoice
    ''' and article GUIDs. Request operations validate input, check the customer, and read the
    ''' request history newest first to reject conflicting actions. Only then do they write the
    ''' change and append a history row. Pending terminations live in a separate table, which
    ''' BG_TASK_RemoveTerminatedLicenses processes once their date has passed.
    ''' </summary>
    Public Class ShopLicenses
        Private Shared db_LicenseCodes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Codes)
        Private Shared db_LicenseCodesPhoneIds As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Codes_PhoneIds)
        Private Shared db_licenseCodesParams As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Codes_Params)
        Private Shared db_LicenseCodesLogs As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Logs)
        Private Shared db_licenseRequCustomers As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Requ_Customer)
        Private Shared db_licenseRequLic As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Requ_Lic)
        Private Shared db_licenseRequLicHistory As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Requ_Lic_History)
        Private Shared db_licenseRequLicTerminations As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Requ_Lic_Terminations)

        ''' <summary>
        ''' Archive tables. v2018_RemoveLicense copies a code row and its phone IDs into these
        ''' before deleting the originals.
        ''' </summary>
        Private Shared db_license_INTERNAL_removed_keys As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Codes_INTERNAL_removed_Keys)
        Private Shared db_license_INTERNAL_removed_phoneids As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Codes_INTERNAL_removed_PhoneIDs)

        ''' <summary>
        ''' Returns True when the customer row exists and has IsActive=1. External requests must
        ''' pass this check; callers skip it when useInternRequest is True.
        ''' </summary>
        Private Shared Function IsEnabledCustomer(customerGUID As String) As Boolean
            Dim condition As String = String.Format("GUID='{0}' AND IsActive=1", SqlText(customerGUID))
            Dim result As Boolean = (HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(db_licenseRequCustomers, condition) > 0)

            Return result
        End Function

        ''' <summary>
        ''' Loads every history row for one customer, scheme and key and sorts them by CreatedDate
        ''' descending, newest first. The Update, Terminate and CancelTermination operations rely on
        ''' this order to read the latest request type first.
        ''' </summary>
        Private Shared Function GetSortedRequestLicenseHistory(customerGUID As String,
                                                          schemeGUID As String,
                                                          licenseKey As String) As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history)
            Dim listConditions As New ArrayList()
            Dim dtTerminations As DataTable
            Dim listTerminations As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history)
            Dim listTerminationsSorted As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history)

            listConditions.Add(String.Format("CustomerGUID='{0}'", SqlText(customerGUID)))
            listConditions.Add(String.Format("SchemeGUID='{0}'", SqlText(schemeGUID)))
            listConditions.Add(String.Format("LicenseKey='{0}'", SqlText(licenseKey)))

            dtTerminations = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_licenseRequLicHistory, listConditions)
            listTerminations = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history)(dtTerminations)

            listTerminationsSorted = listTerminations
            ' The sort works in place, so listTerminationsSorted and listTerminations are the same
            ' list object.
            listTerminationsSorted.Sort(Function(x As AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history, y As AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history) y.CreatedDate.CompareTo(x.CreatedDate))

            Return listTerminationsSorted
        End Function

        ''' <summary>
        ''' Issues a new license key. Checks run in order: brand below 1, then quantity below 1,
        ''' then the customer check for external requests only. The first failure is returned in
        ''' Exception with no key. A test request gets a fixed literal key and nothing is written.
        ''' Otherwise a unique key is generated, internal requests also get a code row through
        ''' NinjaLicensing.SaveLicense, and a request row and a CreatedOrExtendedALicense history
        ''' entry follow. TaskDone is True whenever the returned key is non-empty.
        ''' </summary>
        Public Shared Function RequestLicense(useInternRequest As Boolean,
                                              customerGUID As String,
                                              schemeGUID As String,
                                              salt As String,
                                              brandID As Integer,
                                              invoiceNumber As String,
                                              customerNumber As String,
                                              quantity As Integer,
                                              factor As Integer,
                                              firstname As String,
                                              lastname As String,
                                              company As String,
                                              trialDays As Boolean,
                                              isTrialKey As Boolean,
                                              isTestRequest As Boolean) As AutoprovSharedLibs.Licenser.RequestLicense
            Dim result As New AutoprovSharedLibs.Licenser.RequestLicense
            Dim licenseKey As String

            ' Brand and quantity are checked before any database access, so invalid input costs no
            ' query.
            If (brandID < 1) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.UngueltigeBrandAngegeben)
                Return result
            End If

            If (quantity < 1) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.AngegebeneLizenzanzahlNichtGueltig)
                Return result
            End If

            ' Not binds looser than =, so the test reads as Not IsEnabledCustomer. AndAlso keeps
            ' internal requests from querying the customer table at all.
            If (Not useInternRequest AndAlso Not IsEnabledCustomer(customerGUID) = True) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.KundeMitDieserKundennummerExistiertNichtOderNichtFreiGeschalten)
                Return result
            End If

            licenseKey = ""

            ' The test path returns before any database write. No request row, code row or history
            ' entry exists for the fixed key, yet TaskDone still comes out True.
            If (isTestRequest = True) Then
                licenseKey = "TEST0123456789ABCDEF"
            Else
                ' Brands numbered 100 and above are generated as shop-app keys: brandID 100 gives
                ' True, 99 gives False.
                Dim isShopApp As Boolean = (brandID >= 100)

                Dim licensing As New AutoprovLibs.v1.KeysLicense(trialDays, "YOUR_LICENSE_SALT", db_LicenseCodes, db_LicenseCodesPhoneIds, db_licenseCodesParams)

                ' Regenerates until the key is non-empty and absent from the request-license
                ' table. Uniqueness is checked only against that table here, not against the code
                ' table that CreateCustomerLicenseKey checks.
                Do While (licenseKey = "" OrElse HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(db_licenseRequLic, String.Format("LicenseKey='{0}'", licenseKey)) > 0)
                    licenseKey = licensing.GenerateLicenseKey(isShopApp, Date.Today, isTrialKey)
                Loop

                ' For internal requests a code row is written too. ValidUntil is seven days from
                ' now for trial keys and the fixed default date otherwise. The request row below
                ' is written whatever SaveLicense returns.
                If (useInternRequest) Then
                    Queries2.NinjaLicensing.SaveLicense(True, customerGUID,
                                                         "",
                                                         "",
                                                         "",
                                                         invoiceNumber,
                                                         customerNumber,
                                                         schemeGUID,
                                                         brandID,
                                                         Date.Now, licenseKey,
                                                         quantity,
                                                         factor,
                                                         isTrialKey,
                                                         Date.Now,
                                                         IIf(isTrialKey,
                                                             Date.Now.AddDays(7),
                                                             New Date(1899, 12, 31)),
                                                         firstname,
                                                         lastname,
                                                         company)
                End If

                Dim fields As New List(Of HelpersObnorelPublic.SQL2.FieldValue)

                fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerGUID", customerGUID))
                fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
                fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("Salt", salt))
                fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("BrandID", brandID))
                fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("InvoiceNumber", invoiceNumber))
                fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerNumber", customerNumber))
                fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("Quantity", quantity))
                fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))

                ' The request row is saved with an empty key value. Neither this save nor the
                ' history save below changes TaskDone, which depends only on the key.
                HelpersObnorelPublic.SQL2.SaveRow(db_licenseRequLic, fields, "GUID", "", False)

                ' Needed to store to produce right timeline
                SetRequestLicenseHistory(customerGUID,
                                             schemeGUID,
                                             HelpersAutoprov.Enums.ServiceRequestType.CreatedOrExtendedALicense,
                                             customerNumber,
                                             invoiceNumber,
                                             quantity,
                                             licenseKey,
                                            Nothing)
            End If

            result.LicenseKey = licenseKey
            result.TaskDone = Not String.IsNullOrEmpty(licenseKey)

            Return result
        End Function

        ''' <summary>
        ''' Changes the quantity of an existing key. After the quantity, key and customer checks,
        ''' the history is read newest first until the latest CreatedOrExtendedALicense or
        ''' UpdatedLicense entry. On the way, RemoveALicense rejects with LizenzBereitsGeloescht, an
        ''' unknown type rejects with WederErstelltNochErweitert, and a TerminateALicense seen
        ''' before any CancelTermination rejects with LizenzBereitsGekündigt. If nothing rejects,
        ''' Quantity is updated in the request table and an UpdatedLicense history entry is added;
        ''' TaskDone reflects that history save.
        ''' </summary>
        Public Shared Function UpdateLicense(useInternRequest As Boolean,
                                              customerGUID As String,
                                              schemeGUID As String,
                                              customerNumber As String,
                                              invoiceNumber As String,
                                              licenseKey As String,
                                              quantity As Integer) As AutoprovSharedLibs.Licenser.RequestLicense
            Dim result As New AutoprovSharedLibs.Licenser.RequestLicense With {.LicenseKey = licenseKey}

            If (quantity < 1) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.AngegebeneLizenzanzahlNichtGueltig)
                Return result
            End If

            ' An empty key is rejected before the customer check. A Nothing key compares equal to
            ' "" in VB and is rejected the same way.
            If (licenseKey = "") Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LicenseKey_ist_nicht_angegeben)
                Return result
            End If

            If (Not useInternRequest AndAlso Not IsEnabledCustomer(customerGUID) = True) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.KundeMitDieserKundennummerExistiertNichtOderNichtFreiGeschalten)
                Return result
            End If

            Dim sortedCronology As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history) = GetSortedRequestLicenseHistory(customerGUID, schemeGUID, licenseKey)
            Dim terminationsFound As Boolean = False
            Dim cancelsTerminationFound As Boolean = False
            Dim lastestTerminationDate As Date = New Date(1899, 12, 31)

            ' Trace, newest first. For [CancelTermination, TerminateALicense,
            ' CreatedOrExtendedALicense], the first row sets cancelsTerminationFound, the
            ' termination in the second row is ignored, and the update proceeds. For
            ' [TerminateALicense, CancelTermination, CreatedOrExtendedALicense], the termination
            ' is seen first and the update is refused. An empty history skips the loop and the
            ' update goes ahead.
            For Each checkRow As AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history In sortedCronology
                If (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.RemoveALicense) Then
                    result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LizenzBereitsGeloescht)
                    result.LicenseRevomedAt = checkRow.CreatedDate

                    Return result
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.CancelTermination) Then
                    cancelsTerminationFound = True
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.TerminateALicense) Then
                    ' Once any CancelTermination has been seen, every older TerminateALicense is
                    ' ignored, not only the one it followed.
                    If (Not cancelsTerminationFound) Then
                        terminationsFound = True
                        ' With several terminations above the latest creation or update, each one
                        ' overwrites lastestTerminationDate in turn. The date finally reported is
                        ' therefore that of the oldest of them.
                        lastestTerminationDate = checkRow.DateOfTermination
                    End If
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.CreatedOrExtendedALicense) Then
                    Exit For
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.UpdatedLicense) Then
                    Exit For
                Else
                    result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.WederErstelltNochErweitert)

                    Return result
                End If
            Next

            If (terminationsFound = True) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LizenzBereitsGekündigt)
                result.DateOfTermination = lastestTerminationDate

                Return result
            End If

            ' The UPDATE is scoped by scheme and key only, not by customer. When ExecuteCommand
            ' reports failure, TaskDone stays False and no history row is written.
            Dim sqlStatement As String = String.Format("UPDATE {0} SET Quantity={1} WHERE SchemeGUID='{2}' AND LicenseKey='{3}'",
                                                       db_licenseRequLic, quantity, SqlText(schemeGUID), SqlText(licenseKey))

            If (HelpersObnorelPublic.SQL2.ExecuteCommand(sqlStatement)) Then
                result.TaskDone = SetRequestLicenseHistory(customerGUID, schemeGUID, HelpersAutoprov.Enums.ServiceRequestType.UpdatedLicense, customerNumber, invoiceNumber, quantity, licenseKey, Nothing)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Removes a key for a customer. After the key and customer checks, it soft-deletes the
        ''' code row through SetLicenseAsDeleted and appends a RemoveALicense history entry. The
        ''' history is not consulted, so a key can be removed again. TaskDone reflects only the
        ''' history save, not the soft delete.
        ''' </summary>
        Public Shared Function RemoveLicense(useInternRequest As Boolean,
                                              customerGUID As String,
                                              schemeGUID As String,
                                              customerNumber As String,
                                              invoiceNumber As String,
                                              licenseKey As String) As AutoprovSharedLibs.Licenser.RequestLicense
            Dim result As New AutoprovSharedLibs.Licenser.RequestLicense With {.LicenseKey = licenseKey}

            If (licenseKey = "") Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LicenseKey_ist_nicht_angegeben)
                Return result
            End If

            If (Not useInternRequest AndAlso Not IsEnabledCustomer(customerGUID) = True) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.KundeMitDieserKundennummerExistiertNichtOderNichtFreiGeschalten)
                Return result
            End If

            SetLicenseAsDeleted(schemeGUID, licenseKey)
            ' Nothing is passed for the Integer quantity and the Date of termination. In VB these
            ' become 0 and the default Date, which SetRequestLicenseHistory_FieldValues replaces
            ' with the fixed default date.
            result.TaskDone = SetRequestLicenseHistory(customerGUID, schemeGUID, HelpersAutoprov.Enums.ServiceRequestType.RemoveALicense, customerNumber, invoiceNumber, Nothing, licenseKey, Nothing)

            Return result
        End Function

        ''' <summary>
        ''' Soft-deletes matching code rows: Deleted=1, DeletedDate set to now, and ValidUntil set
        ''' to 23:59:59 on the last day of the following month. Example: a day in March gives 1
        ''' March 23:59:59; adding two months gives 1 May; subtracting one day gives 30 April
        ''' 23:59:59. In December, AddMonths rolls into the new year and the result is the last day
        ''' of January.
        ''' </summary>
        Public Shared Function SetLicenseAsDeleted(schemeGUID As String,
                                                   licenseKey As String) As Boolean
            Dim sqlUpdate As New StringBuilder()
            Dim result As Boolean
            Dim validUntil As DateTime

            With DateTime.Today
                validUntil = New Date(.Year, DateTime.Today.Month, 1, 23, 59, 59).AddMonths(2).AddDays(-1)
            End With

            sqlUpdate.AppendFormat("UPDATE {0}", db_LicenseCodes)
            sqlUpdate.AppendFormat(" SET Deleted=1, DeletedDate='{0}', ValidUntil='{1}'",
                                   HelpersObnorelPublic.Common.MySqlNow(),
                                   HelpersObnorelPublic.Common.MySqlDate(validUntil, True))
            sqlUpdate.AppendFormat(" WHERE SchemeGUID='{0}'", SqlText(schemeGUID))
            sqlUpdate.AppendFormat(" AND LicenseKey='{0}';", SqlText(licenseKey))

            result = HelpersObnorelPublic.SQL2.ExecuteCommand(sqlUpdate)

            Return result
        End Function

        ''' <summary>
        ''' Records a termination for a key. After the key and customer checks, only the newest
        ''' history row decides, because every branch either returns or exits the loop.
        ''' RemoveALicense, or an earlier TerminateALicense, refuses the call.
        ''' CreatedOrExtendedALicense or UpdatedLicense lets it proceed. Any other type,
        ''' CancelTermination included, ends with LizenzNichtGekündigtKeineKündigungGefunden. An
        ''' empty history also lets it proceed. On success a TerminateALicense history row and a
        ''' pending termination row are written.
        ''' </summary>
        Public Shared Function TerminateLicense(useInternRequest As Boolean,
                                                customerGUID As String,
                                                schemeGUID As String,
                                                licenseKey As String,
                                                dateOfTermination As Date) As AutoprovSharedLibs.Licenser.RequestLicense
            Dim result As New AutoprovSharedLibs.Licenser.RequestLicense With {.LicenseKey = licenseKey}

            If (licenseKey = "") Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LicenseKey_ist_nicht_angegeben)
                Return result
            End If

            If (Not useInternRequest AndAlso Not IsEnabledCustomer(customerGUID) = True) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.KundeMitDieserKundennummerExistiertNichtOderNichtFreiGeschalten)
                Return result
            End If

            Dim sortedCronology As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history) = GetSortedRequestLicenseHistory(customerGUID, schemeGUID, licenseKey)

            For Each checkRow As AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history In sortedCronology
                If (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.RemoveALicense) Then
                    result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LizenzBereitsGeloescht)
                    result.LicenseRevomedAt = checkRow.CreatedDate

                    Return result
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.TerminateALicense) Then
                    result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LizenzBereitsGekündigt)
                    result.DateOfTermination = checkRow.DateOfTermination

                    Return result
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.CreatedOrExtendedALicense) Then
                    Exit For
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.UpdatedLicense) Then
                    Exit For
                Else
                    result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LizenzNichtGekündigtKeineKündigungGefunden)

                    Return result
                End If
            Next

            result.TaskDone =
                SetRequestLicenseHistory(customerGUID, schemeGUID, HelpersAutoprov.Enums.ServiceRequestType.TerminateALicense, "", "", Nothing, licenseKey, dateOfTermination)

            ' The termination row is written only after the history row succeeded, so the
            ' background task never processes a termination that the history lacks. The result of
            ' this second save is not reflected in TaskDone.
            If (result.TaskDone) Then
                result.DateOfTermination = dateOfTermination
                SetRequestLicenseTermination(customerGUID, schemeGUID, licenseKey, dateOfTermination)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Withdraws a pending termination. The history is scanned newest first. Rows of types
        ''' without a branch here, such as CreatedOrExtendedALicense, are passed over, and the scan
        ''' continues into older rows. RemoveALicense or a newer CancelTermination refuses the call.
        ''' The first TerminateALicense found decides. If its date has already passed, the license
        ''' counts as removed. Otherwise a CancelTermination history row is written, and when that
        ''' succeeds the pending termination rows are deleted. A history without any
        ''' TerminateALicense ends with KuendigungWurdeNichtVorgenommen.
        ''' </summary>
        Public Shared Function CancelTermination(useInternRequest As Boolean,
                                                customerGUID As String,
                                                schemeGUID As String,
                                                licenseKey As String) As AutoprovSharedLibs.Licenser.RequestLicense
            Dim result As New AutoprovSharedLibs.Licenser.RequestLicense With {.LicenseKey = licenseKey}

            If (Not useInternRequest AndAlso Not IsEnabledCustomer(customerGUID) = True) Then
                result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.KundeMitDieserKundennummerExistiertNichtOderNichtFreiGeschalten)
                Return result
            End If

            Dim sortedCronology As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history) = GetSortedRequestLicenseHistory(customerGUID, schemeGUID, licenseKey)

            For Each checkRow As AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_history In sortedCronology
                If (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.RemoveALicense) Then
                    result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LizenzBereitsGeloescht)
                    result.LicenseRevomedAt = checkRow.CreatedDate

                    Return result
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.CancelTermination) Then
                    result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.KuendigungBereitsGeloescht)
                    result.DateOfCancelTermination = checkRow.CreatedDate

                    Return result
                ElseIf (checkRow.RequestType = HelpersAutoprov.Enums.ServiceRequestType.TerminateALicense) Then
                    ' Now() carries the time of day. A DateOfTermination earlier than the current
                    ' moment, even one earlier the same day, counts as already executed.
                    If (checkRow.DateOfTermination < Now()) Then
                        ' Kündigung bereits durchgeführt
                        result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.LizenzBereitsGeloescht)
                        result.DateOfTermination = checkRow.DateOfTermination

                        Return result
                    End If

                    result.TaskDone =
                        SetRequestLicenseHistory(customerGUID, schemeGUID, HelpersAutoprov.Enums.ServiceRequestType.CancelTermination, "", "", Nothing, licenseKey, Nothing)
                    ' DateOfCancelTermination is set to now whatever the history save returned, so
                    ' callers read TaskDone to know whether the cancellation was stored.
                    result.DateOfCancelTermination = Now()

                    If (result.TaskDone) Then RemoveRequestLicenseTermination(customerGUID, schemeGUID, licenseKey)

                    Return result
                End If
            Next

            result.Exception = New AutoprovSharedLibs.Licenser.RequestLicense.OBJ_Exception(AutoprovSharedLibs.Enums.ErrorTypes.Licenseing.KuendigungWurdeNichtVorgenommen)
            Return result
        End Function

        ''' <summary>
        ''' Returns the code rows of one shop customer under one internal customer GUID, narrowed to
        ''' one invoice when ShopInvoiceGUID is non-empty.
        ''' </summary>
        Public Shared Function GetShopCustomerLicenseCodes(customerGUID As String,
                                                           ShopCustomerGUID As String,
                                                           ShopInvoiceGUID As String) As DataTable
            Dim condition As New StringBuilder()

            condition.AppendFormat("CustomerGUID='{0}'", SqlText(customerGUID))
            condition.AppendFormat(" AND ShopCustomerGUID='{0}'", SqlText(ShopCustomerGUID))

            ' VB string comparison treats Nothing like "". A missing invoice GUID and an empty one
            ' both skip this filter, and rows for all invoices are returned.
            If (ShopInvoiceGUID > "") Then _
                condition.AppendFormat(" AND ShopInvoiceGUID='{0}'", SqlText(ShopInvoiceGUID))

            Dim dataTable As DataTable = _
                HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_LicenseCodes, condition.ToString(), "")

            Return dataTable
        End Function

        ''' <summary>
        ''' Lowers LicenseCounter on the code row for one shop customer, invoice and article, and
        ''' recomputes Factor from the new count. The count never goes below zero: 5 minus 7 gives
        ''' -2, which is clamped to 0. When no row matches, nothing is written and False is
        ''' returned.
        ''' </summary>
        Public Shared Function DecreaseLicenseCounter(customerGUID As String,
                                                        shopCustomerGUID As String,
                                                        shopInvoiceGUID As String,
                                                        shopArticleGUID As String,
                                                        decreaseQuantity As Integer) As Boolean
            Dim condition As String
            Dim dataRow As DataRow
            Dim strFields As List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Dim factor As Integer
            Dim quantity As Integer
            Dim result As Boolean = False

            condition = String.Format("ShopCustomerGUID='{0}' AND ShopInvoiceGUID='{1}' AND ShopArticleGUID='{2}'", SqlText(shopCustomerGUID), SqlText(shopInvoiceGUID), SqlText(shopArticleGUID))
            ' A single row is read. If several rows share the invoice and article, only the one
            ' returned here is changed, because the save below is keyed by that row's GUID.
            dataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(db_LicenseCodes, condition, True)

            If (Not dataRow Is Nothing) Then
                quantity = dataRow("LicenseCounter")
                quantity -= decreaseQuantity
                quantity = Math.Max(quantity, 0)

                ' GetFactor takes the row's IsTestKey flag and the new quantity, so Factor stays
                ' consistent with the lowered counter.
                factor = AutoprovSharedLibs.Helpers.GetFactor(dataRow("IsTestKey"), quantity)

                strFields = New List(Of HelpersObnorelPublic.SQL2.FieldValue)
                strFields.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseCounter", quantity))
                strFields.Add(New HelpersObnorelPublic.SQL2.FieldValue("Factor", factor))

                result = HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, strFields, "GUID", dataRow("GUID"), False)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Builds the column list for one history row. SetRequestLicenseHistory and the batch save
        ''' in BG_TASK_RemoveTerminatedLicenses both use it, so both write identical columns.
        ''' </summary>
        Private Shared Function SetRequestLicenseHistory_FieldValues(customerGUID As String,
                                                    schemeGUID As String,
                                                    requestType As HelpersAutoprov.Enums.ServiceRequestType,
                                                    customerNumber As String,
                                                    invoiceNumber As String,
                                                    quantity As Integer,
                                                    licenseKey As String,
                                                    dateOfTermination As Date) As List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Dim fields As New List(Of HelpersObnorelPublic.SQL2.FieldValue)

            ' For a Date, = Nothing compares with the default DateTime value. Callers that pass
            ' Nothing therefore get the fixed default date stored, never an empty date column.
            If (dateOfTermination = Nothing) Then _
                dateOfTermination = New Date(1899, 12, 31)

            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerGUID", customerGUID))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("RequestType", CInt(requestType)))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("InvoiceNumber", invoiceNumber))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerNumber", customerNumber))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("Quantity", quantity))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("DateOfTermination", dateOfTermination))

            Return fields
        End Function

        ''' <summary>
        ''' Appends one history row. The state-changing operations above end here, and this result
        ''' is what they report as TaskDone.
        ''' </summary>
        Public Shared Function SetRequestLicenseHistory(customerGUID As String,
                                                        schemeGUID As String,
                                                        requestType As HelpersAutoprov.Enums.ServiceRequestType,
                                                        customerNumber As String,
                                                        invoiceNumber As String,
                                                        quantity As Integer,
                                                        licenseKey As String,
                                                        dateOfTermination As Date) As Boolean

            Dim fields As List(Of HelpersObnorelPublic.SQL2.FieldValue) = _
                SetRequestLicenseHistory_FieldValues(customerGUID, schemeGUID, requestType, customerNumber, invoiceNumber, quantity, licenseKey, dateOfTermination)
            Dim result As Boolean = _
                HelpersObnorelPublic.SQL2.SaveRow(db_licenseRequLicHistory, fields, "GUID", "", False)

            Return result
        End Function

        ''' <summary>
        ''' Adds a pending termination with IsTerminated=0, the state that
        ''' BG_TASK_RemoveTerminatedLicenses selects once DateOfTermination has passed. An unset
        ''' date becomes the fixed default date, which already lies in the past, so the next run
        ''' would pick that row up.
        ''' </summary>
        Public Shared Function SetRequestLicenseTermination(customerGUID As String,
                                                        schemeGUID As String,
                                                        licenseKey As String,
                                                         dateOfTermination As Date) As Boolean

            Dim fields As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Dim result As Boolean

            If (dateOfTermination = Nothing) Then _
                dateOfTermination = New Date(1899, 12, 31)

            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerGUID", customerGUID))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("DateOfTermination", dateOfTermination))
            fields.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsTerminated", 0))

            result =
                HelpersObnorelPublic.SQL2.SaveRow(db_licenseRequLicTerminations, fields, "GUID", "", False)
            Return result
        End Function

        ''' <summary>
        ''' Deletes every termination row for the customer, scheme and key, processed or not.
        ''' CancelTermination calls it after its history row was stored.
        ''' </summary>
        Public Shared Function RemoveRequestLicenseTermination(customerGUID As String,
                                                        schemeGUID As String,
                                                        licenseKey As String) As Boolean
            Dim condition As New StringBuilder()
            Dim result As Boolean

            condition.AppendFormat("CustomerGUID='{0}'", SqlText(customerGUID))
            condition.AppendFormat(" AND SchemeGUID='{0}'", SqlText(schemeGUID))
            condition.AppendFormat(" AND LicenseKey='{0}'", SqlText(licenseKey))

            result = HelpersObnorelPublic.SQL2.DELETE_FROM_TABLE(db_licenseRequLicTerminations, condition)
            Return result
        End Function

        ''' <summary>
        ''' Background job that finalises terminations. It selects rows with IsTerminated=0 whose
        ''' DateOfTermination is before NOW(). For each one it queues an UPDATE marking the matching
        ''' code rows Deleted and builds a RemoveALicense history row. The history rows are saved
        ''' first in one SaveMultiRows call. The queued UPDATEs, plus a final UPDATE setting
        ''' IsTerminated=1 and TerminatedAt on all selected terminations, then run as one command.
        ''' Returns True in every path.
        ''' </summary>
        Public Shared Function BG_TASK_RemoveTerminatedLicenses()
            Dim listTerminations As New ArrayList()
            Dim dtTerminations As DataTable
            Dim generictTerminations As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_terminations)

            listTerminations.Add("IsTerminated=0")
            ' NOW() is evaluated by the database, so the cut-off follows the database clock rather
            ' than the application's.
            listTerminations.Add("DateOfTermination<NOW()")

            dtTerminations = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_licenseRequLicTerminations, listTerminations, "")

            generictTerminations = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_terminations)(dtTerminations)

            ' The GUIDs come from the same list that drives the updates, so the selected
            ' terminations, and only those, are flagged at the end.
            Dim TerminationGUIDs As New ArrayList(generictTerminations.Select(Function(x As AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_terminations) x.GUID).ToArray)

            ' With no due terminations no SQL is sent, which also keeps the GUID IN (...) list
            ' below from being empty.
            If (TerminationGUIDs.Count > 0) Then
                Dim sqlCommand As New StringBuilder()
                Dim licenseCounterList As New List(Of List(Of HelpersObnorelPublic.SQL2.FieldValue))

                generictTerminations.ForEach(
                    Sub(row)
                        Dim historyFieldValues As List(Of HelpersObnorelPublic.SQL2.FieldValue)

                        sqlCommand.AppendFormat("UPDATE {0} SET Deleted=1, DeletedDate='{1}'",
                                                    db_LicenseCodes, HelpersObnorelPublic.Common.MySqlNow())
                        ' Statements are separated by ';' and a line break so the whole batch runs
                        ' through one ExecuteCommand. The code rows keep their ValidUntil here,
                        ' unlike with SetLicenseAsDeleted.
                        sqlCommand.AppendFormat(" WHERE SchemeGUID='{0}' AND LicenseKey='{1}';",
                                                   row.SchemeGUID, row.LicenseKey)
                        sqlCommand.AppendLine()

                        ' These automatic removals are recorded with empty customer and invoice
                        ' numbers and a quantity of 0.
                        historyFieldValues = SetRequestLicenseHistory_FieldValues(row.CustomerGUID, row.SchemeGUID, HelpersAutoprov.Enums.ServiceRequestType.RemoveALicense, "", "", Nothing, row.LicenseKey, Nothing)
                        licenseCounterList.Add(historyFieldValues)
                    End Sub)

                ' History rows are written before the code and termination updates. If the later
                ' command fails, the history already holds RemoveALicense while the termination is
                ' still pending and is selected again on the next run.
                HelpersObnorelPublic.SQL2.SaveMultiRows(db_licenseRequLicHistory, licenseCounterList, "GUID", GetType(String))

                sqlCommand.AppendFormat("UPDATE {0} SET IsTerminated=1, TerminatedAt=NOW() WHERE GUID IN ({1})",
                                        db_licenseRequLicTerminations,
                                        HelpersObnorelPublic.Common.ArrayToString(TerminationGUIDs, ",", "'", "'"))
                HelpersObnorelPublic.SQL2.ExecuteCommand(sqlCommand)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Deletes duplicate license codes of one shop customer. For every invoice and article pair
        ''' with several code rows, all rows except the earliest-created one are removed, together
        ''' with their phone-ID and log rows.
        ''' </summary>
        Public Shared Sub ClearRedondantLicenseCodes(shopCustomerGUID As String)
            Dim lic_licensekeys As ArrayList
            Dim sb As StringBuilder

            sb = New StringBuilder()
            sb.AppendFormat("SELECT k1.LicenseKey FROM {0} As k1, {0} As k2", db_LicenseCodes)
            sb.Append(" WHERE k1.ShopInvoiceGUID = k2.ShopInvoiceGUID")
            sb.Append(" AND k1.ShopArticleGUID=k2.ShopArticleGUID")
            ' The self-join lists a key whenever another row of the same invoice and article was
            ' created earlier. With rows created at t1 < t2 < t3, the t2 key matches once, the t3
            ' key twice and the t1 key never, so only the oldest survives. The repeated t3 entry
            ' is harmless inside IN (...).
            sb.Append(" AND k1.CreatedDate > k2.CreatedDate")
            sb.AppendFormat(" And k1.ShopCustomerGUID ='{0}'", SqlText(shopCustomerGUID))
            lic_licensekeys = HelpersObnorelPublic.SQL2.GetArrayList(sb)

            ' The three DELETEs share one key list and run as one command. When there are no
            ' duplicates, nothing is sent.
            If (lic_licensekeys.Count > 0) Then
                Dim listOfKeys As String = HelpersObnorelPublic.Common.ArrayToString(lic_licensekeys, ",", "'", "'")

                sb = New StringBuilder()
                sb.AppendFormat("DELETE FROM {0} WHERE LicenseKey IN ({1});", db_LicenseCodes, listOfKeys)
                sb.AppendLine()
                sb.AppendFormat("DELETE FROM {0} WHERE LicenseKey IN ({1});", db_LicenseCodesPhoneIds, listOfKeys)
                sb.AppendLine()
                sb.AppendFormat("DELETE FROM {0} WHERE LicenseKey IN ({1});", db_LicenseCodesLogs, listOfKeys)

                HelpersObnorelPublic.SQL2.ExecuteCommand(sb)
            End If
        End Sub

        ''' <summary>
        ''' Returns all code rows of a shop customer with their phone-ID rows attached. Two queries
        ''' are made, one for the codes and one for the phone IDs of all returned keys at once. The
        ''' phone rows are then matched to their code in memory by LicenseKey.
        ''' </summary>
        Public Shared Function GetCustomerLicenseKeys_All(shopCustomerGUID As String) As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCode)
            Dim condition As String = String.Format("ShopCustomerGUID='{0}'", SqlText(shopCustomerGUID))
            Dim dataTable As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_LicenseCodes, condition, "")
            Dim licenseKeys_Result As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCode) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovSharedLibs.Structures.LicenseCode)(dataTable)

            Dim arrLicenseKeysList As New ArrayList()
            For Each licenseKey As AutoprovSharedLibs.Structures.LicenseCode In licenseKeys_Result
                arrLicenseKeysList.Add(licenseKey.LicenseKey)
            Next

            ' ArrayToString quotes every key and joins them into one IN list, so all phone rows
            ' come back in a single query.
            dataTable = (HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_LicenseCodesPhoneIds, String.Format("LicenseKey IN ({0})", HelpersObnorelPublic.Common.ArrayToString(arrLicenseKeysList, ",", "'", "'")), ""))
            Dim licenseCodesPhoneIDs As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCodesPhoneID) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovSharedLibs.Structures.LicenseCodesPhoneID)(dataTable)
            For Each licenseKey As AutoprovSharedLibs.Structures.LicenseCode In licenseKeys_Result
                ' FindAll scans the whole phone list once per key, so the cost grows with keys
                ' times phones. Every key receives a list, which is empty when it has no phones.
                licenseKey.LicenseCodesPhoneIDs = licenseCodesPhoneIDs.FindAll(Function(x) x.LicenseKey = licenseKey.LicenseKey)
            Next

            Return licenseKeys_Result
        End Function

        ''' <summary>
        ''' Returns the same code rows as GetCustomerLicenseKeys_All, without the phone IDs.
        ''' </summary>
        Public Shared Function GetCustomerLicenseKeys(shopCustomerGUID As String) As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCode)
            Dim condition As String = String.Format("ShopCustomerGUID='{0}'", SqlText(shopCustomerGUID))
            Dim dataTable As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_LicenseCodes, condition, "")
            Dim licenseKeys As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCode) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovSharedLibs.Structures.LicenseCode)(dataTable)

            Return licenseKeys
        End Function

        ''' <summary>
        ''' Finds the code for a purchase that may span several invoices, or creates one.
        ''' invoiceGUIDs and articleGUIDs are read pairwise by index, so articleGUIDs needs at least
        ''' as many items. Pairs are tried in order until a row with a GUID is found. If the found
        ''' key's LicenseDate is older than licenseDate, the newer date is stored. If no pair
        ''' matches, a new active code is created for the first pair, so invoiceGUIDs must hold at
        ''' least one item.
        ''' </summary>
        Public Shared Function GetCustomerLicenseKey_v2(shopCustomerGUID As String,
                                                        invoiceGUIDs As ArrayList,
                                                        articleGUIDs As ArrayList,
                                                        licenseDate As Date,
                                                        validUntil As Date,
                                                        customerNumber As String,
                                                        invoiceNumber As String,
                                                        brandIndex As Integer,
                                                        schemeGUID As String,
                                                        quantity As Integer,
                                                        firstname As String,
                                                        lastname As String,
                                                        company As String) As AutoprovSharedLibs.Structures.LicenseCode

            Dim licenseKeyFound As AutoprovSharedLibs.Structures.LicenseCode = Nothing

            For p As Integer = 0 To (invoiceGUIDs.Count() - 1)
                ' Once a row with a non-empty GUID has been found, later pairs are passed over and
                ' their rows are neither read nor updated.
                If (licenseKeyFound Is Nothing OrElse licenseKeyFound.GUID = "") Then
                    Dim condition As String = String.Format("ShopCustomerGUID='{0}' AND ShopInvoiceGUID='{1}' AND ShopArticleGUID='{2}'", SqlText(shopCustomerGUID), SqlText(invoiceGUIDs(p)), SqlText(articleGUIDs(p)))
                    Dim dataRowT As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(db_LicenseCodes, condition, True)

                    licenseKeyFound = HelpersObnorelPublic.Data.DataRowToGeneric(Of AutoprovSharedLibs.Structures.LicenseCode)(dataRowT)
                    ' The date only ever moves forward: a licenseDate equal to or older than the
                    ' stored one leaves the row untouched. The in-memory value changes only when
                    ' SaveRow succeeds, so the returned object agrees with the table.
                    If (licenseKeyFound.LicenseKey > "" AndAlso
                        licenseDate > licenseKeyFound.LicenseDate) Then

                        ' Licensing-Datum aktualisieren
                        Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)

                        fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseDate", licenseDate))

                        If (HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, fieldValues, "GUID", licenseKeyFound.GUID, False)) Then _
                            licenseKeyFound.LicenseDate = licenseDate
                    End If
                End If
            Next

            ' The fallback goes through CreateCustomerLicenseKey, which first looks up the
            ' earliest row for the first pair again and creates a new active code only if it still
            ' finds none.
            If (licenseKeyFound Is Nothing OrElse licenseKeyFound.GUID = "") Then _
                licenseKeyFound =
                    CreateCustomerLicenseKey(shopCustomerGUID, invoiceGUIDs(0), articleGUIDs(0), customerNumber, invoiceNumber, True, brandIndex, schemeGUID, licenseDate, validUntil, quantity, firstname, lastname, company)

            Return licenseKeyFound
        End Function

        ''' <summary>
        ''' Returns every code row under one internal customer GUID, oldest CreatedDate first.
        ''' </summary>
        Public Shared Function GetAllShopLicenseCodes(internCustomerGUID As String) As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCode)
            Dim condition As String = String.Format("CustomerGUID='{0}'", SqlText(internCustomerGUID))
            Dim dataTable As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_LicenseCodes, "*", "CreatedDate", HelpersObnorelPublic.SQL2.OrderBY.ASC, condition)
            Dim licenseKeys As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCode) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovSharedLibs.Structures.LicenseCode)(dataTable)

            Return licenseKeys
        End Function

        ''' <summary>
        ''' Looks up a shop code in one of two ways. With invoiceUpdateGUIDs given, it takes the row
        ''' with the latest LicenseDate among rows for the article under any of those invoices. It
        ''' moves that row's date forward to invoiceDate when invoiceDate is later. Without
        ''' invoiceUpdateGUIDs, it returns the earliest-created row for the exact customer, invoice
        ''' and article, unchanged. In the first mode, Nothing is returned when no row matches.
        ''' </summary>
        Public Shared Function GetCustomerLicenseKey(shopCustomerGUID As String,
                                                        shopInvoiceGUID As String,
                                                        shopArticleGUID As String,
                                                        invoiceDate As Date,
                                                        invoiceUpdateGUIDs As ArrayList) As AutoprovSharedLibs.Structures.LicenseCode
            Dim result As AutoprovSharedLibs.Structures.LicenseCode = Nothing

            If (Not invoiceUpdateGUIDs Is Nothing AndAlso invoiceUpdateGUIDs.Count() > 0) Then
                Dim escapedInvoiceGUIDs As New ArrayList()
                For Each invoiceGUID As Object In invoiceUpdateGUIDs
                    ' Each invoice GUID is escaped by SqlText before ArrayToString wraps it in
                    ' quotes for the IN list.
                    escapedInvoiceGUIDs.Add(SqlText(invoiceGUID))
                Next

                Dim condition As String = String.Format("ShopCustomerGUID='{0}' AND ShopArticleGUID='{1}' AND ShopInvoiceGUID IN ({2})", SqlText(shopCustomerGUID), SqlText(shopArticleGUID), HelpersObnorelPublic.Common.ArrayToString(escapedInvoiceGUIDs, ",", "'", "'"))
                Dim dataTable As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_LicenseCodes, "*", "LicenseDate", HelpersObnorelPublic.SQL2.OrderBY.DESC, condition, 0)
                Dim licenseKeys As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCode) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovSharedLibs.Structures.LicenseCode)(dataTable)

                If (licenseKeys.Count() > 0) Then
                    result = licenseKeys(0)

                    ' Only the first row of the descending list, the newest by LicenseDate, is
                    ' compared and moved forward; other matching rows keep their dates.
                    If (invoiceDate > licenseKeys(0).LicenseDate) Then
                        ' Licensing-Datum aktualisieren
                        Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)

                        fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseDate", invoiceDate))

                        If (HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, fieldValues, "GUID", licenseKeys(0).GUID, False)) Then _
                            result.LicenseDate = invoiceDate
                    End If
                End If
            Else
                Dim sb As New StringBuilder()
                Dim dataRow As DataRow

                sb.AppendFormat("SELECT * FROM {0}", db_LicenseCodes)
                sb.AppendFormat(" WHERE ShopCustomerGUID='{0}'", SqlText(shopCustomerGUID))
                sb.AppendFormat(" AND ShopInvoiceGUID='{0}'", SqlText(shopInvoiceGUID))
                sb.AppendFormat(" AND ShopArticleGUID='{0}'", SqlText(shopArticleGUID))
                sb.Append(" ORDER BY CreatedDate ASC")
                sb.Append(" LIMIT 1")

                dataRow = HelpersObnorelPublic.SQL2.GetDataRow(sb.ToString())
                result = HelpersObnorelPublic.Data.DataRowToGeneric(Of AutoprovSharedLibs.Structures.LicenseCode)(dataRow)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns the earliest code row for the customer, invoice and article, or creates one when
        ''' there is none or its key is empty. A new key is generated until LicenseKeyExists finds
        ''' no row with it, then saved through SaveLicenseCode with a fixed customer GUID literal
        ''' and IsTestKey 0. The returned object is built from the arguments rather than re-read, so
        ''' fields not set below keep their defaults.
        ''' </summary>
        Public Shared Function CreateCustomerLicenseKey(shopCustomerGUID As String,
                                                        shopInvoiceGUID As String,
                                                        shopArticleGUID As String,
                                                        customerNumber As String,
                                                        invoiceNumber As String,
                                                        isActive As Boolean,
                                                        brandIndex As Integer,
                                                        schemeGUID As String,
                                                        licenseDate As Date,
                                                        validUntil As Date,
                                                        quantity As Integer,
                                                        firstname As String,
                                                        lastname As String,
                                                        company As String) As AutoprovSharedLibs.Structures.LicenseCode
            Dim licensing As New AutoprovLibs.v1.KeysLicense(0, "YOUR_LICENSE_SALT", "", "", "")
            ' Factor comes from GetFactor for a non-test key and this quantity, as in
            ' DecreaseLicenseCounter, and is kept as a Double for SaveLicenseCode.
            Dim factor As Double = AutoprovSharedLibs.Helpers.GetFactor(False, quantity)
            Dim sb As StringBuilder
            Dim dataRow As DataRow
            Dim result As AutoprovSharedLibs.Structures.LicenseCode

            sb = New StringBuilder()
            sb.AppendFormat("SELECT * FROM {0}", db_LicenseCodes)
            sb.AppendFormat(" WHERE ShopCustomerGUID='{0}'", SqlText(shopCustomerGUID))
            sb.AppendFormat(" AND ShopInvoiceGUID='{0}'", SqlText(shopInvoiceGUID))
            sb.AppendFormat(" AND ShopArticleGUID='{0}'", SqlText(shopArticleGUID))
            sb.Append(" ORDER BY CreatedDate ASC")
            sb.Append(" LIMIT 1")
            dataRow = HelpersObnorelPublic.SQL2.GetDataRow(sb.ToString())
            result = HelpersObnorelPublic.Data.DataRowToGeneric(Of AutoprovSharedLibs.Structures.LicenseCode)(dataRow)

            ' A found row with an empty key is treated as no row, and a new key is generated.
            If (result Is Nothing OrElse result.LicenseKey = "") Then
                Dim licenseKey As String = ""
                Dim licenseCodeGUID As String
                Dim success As Boolean

                ' The loop runs at least once because the key starts empty, and each pass costs
                ' one count query on the code table.
                Do While (licenseKey = "" OrElse LicenseKeyExists(licenseKey))
                    licenseKey = licensing.GenerateLicenseKey(False, licenseDate)
                Loop

                ' The GUID is fixed before the save so the returned object carries the same GUID
                ' as the stored row.
                licenseCodeGUID = HelpersObnorelPublic.Common.NewGUID(32)
                success = Queries2.ShopLicenses.SaveLicenseCode(licenseCodeGUID,
                                                                "obnorel_client_shop",
                                                                shopCustomerGUID, shopInvoiceGUID, shopArticleGUID,
                                                                customerNumber, invoiceNumber,
                                                                schemeGUID,
                                                                brandIndex,
                                                                licenseKey,
                                                                quantity,
                                                                factor,
                                                                isActive,
                                                                licenseDate,
                                                                validUntil,
                                                                False, firstname, lastname, company, "")

                result = New AutoprovSharedLibs.Structures.LicenseCode()
                result.GUID = licenseCodeGUID
                result.SchemeGUID = schemeGUID
                result.ShopCustomerGUID = shopCustomerGUID
                result.ShopInvoiceGUID = shopInvoiceGUID
                result.ShopArticleGUID = shopArticleGUID
                result.RequestedOn = licenseDate
                result.LicenseKey = licenseKey
                result.LicenseCounter = quantity
                result.LicenseDate = licenseDate
                result.BrandID = brandIndex
                result.Factor = factor
                result.IsActive = isActive
                result.IsTestKey = False
                result.ValidUntil = validUntil
            End If

            Return result
        End Function

        ''' <summary>
        ''' Checks the code table only. RequestLicense checks the request-license table instead when
        ''' it generates keys.
        ''' </summary>
        Private Shared Function LicenseKeyExists(licenseKey As String) As Boolean
            Dim result As Boolean =
                (HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(db_LicenseCodes, String.Format("LicenseKey='{0}'", licenseKey)) > 0)
            Return result
        End Function

        ''' <summary>
        ''' Sets the counter, and optionally the dates, on code rows for one customer, invoice and
        ''' article. LicenseDate is written only when it is set and its year is after 1899.
        ''' ValidUntil is written only when it is set and its year is after 1890. Otherwise those
        ''' columns keep their values, while LicenseCounter is always overwritten.
        ''' </summary>
        Public Shared Function UpdateCustomerLicenseCode(shopCustomerGUID As String,
                                                            shopInvoiceGUID As String,
                                                            shopArticleGUID As String,
                                                            newLicenseDate As Date,
                                                            newValidUntil As Date,
                                                            newQuantity As Integer) As Boolean
            Dim sb As New StringBuilder()
            Dim result As Boolean

            sb.AppendFormat("UPDATE {0} SET", db_LicenseCodes)
            sb.AppendFormat(" LicenseCounter={0}", newQuantity)
            If (newLicenseDate <> Nothing AndAlso newLicenseDate.Year > 1899) Then _
                sb.AppendFormat(", LicenseDate='{0}'", HelpersObnorelPublic.Common.MySqlDate(newLicenseDate, True))
            If (newValidUntil <> Nothing AndAlso newValidUntil.Year > 1890) Then _
                sb.AppendFormat(", ValidUntil='{0}'", HelpersObnorelPublic.Common.MySqlDate(newValidUntil, True))
            sb.AppendFormat(" WHERE ShopCustomerGUID='{0}'", SqlText(shopCustomerGUID))
            sb.AppendFormat(" AND ShopInvoiceGUID='{0}'", SqlText(shopInvoiceGUID))
            sb.AppendFormat(" AND ShopArticleGUID='{0}'", SqlText(shopArticleGUID))

            result = HelpersObnorelPublic.SQL2.ExecuteCommand(sb)
            Return result
        End Function

        ''' <summary>
        ''' Returns the phone-ID rows of one key, but only when that key belongs to the given shop
        ''' customer. For another customer's key the join yields an empty list.
        ''' </summary>
        Public Shared Function GetCustomerLicenseKeysPhoneIDs(shopCustomerGUID As String, licenseKey As String) As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCodesPhoneID)
            Dim sb As New StringBuilder()
            Dim dataTable As DataTable
            Dim result As Generic.List(Of AutoprovSharedLibs.Structures.LicenseCodesPhoneID)

            sb.AppendFormat("SELECT PID.* FROM {0} AS PID, {1} AS LIC", db_LicenseCodesPhoneIds, db_LicenseCodes)
            sb.Append("      WHERE PID.LicenseKey=LIC.LicenseKey")
            sb.AppendFormat(" AND LIC.ShopCustomerGUID='{0}'", SqlText(shopCustomerGUID))
            sb.AppendFormat(" AND LIC.LicenseKey='{0}'", SqlText(licenseKey))

            dataTable = HelpersObnorelPublic.SQL2.GetDataTable(sb)
            result = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovSharedLibs.Structures.LicenseCodesPhoneID)(dataTable)

            Return result
        End Function

        ''' <summary>
        ''' Sets PhoneStatus 1 on the single phone-ID row with this GUID. An empty GUID returns
        ''' False without touching the database.
        ''' </summary>
        Public Shared Function UnregisterPhone(phoneIdGUID As String) As Boolean
            Dim sqlUpdate As String
            Dim unregisteredStatus As Integer
            Dim result As Boolean

            If (phoneIdGUID = "") Then
                result = False
            Else
                unregisteredStatus = 1
                sqlUpdate = String.Format("UPDATE {0} SET PhoneStatus={1} WHERE GUID='{2}'", db_LicenseCodesPhoneIds, unregisteredStatus, SqlText(phoneIdGUID))
                result = HelpersObnorelPublic.SQL2.ExecuteCommand(sqlUpdate)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Saves one code row under the caller's GUID. RequestedOn is stamped with the current time
        ''' rather than licenseDate. Booleans become 1 or 0, Billing is always 1, and isTrialKey
        ''' goes into the IsTestKey column. An unset validUntil is replaced by the fixed default
        ''' date.
        ''' </summary>
        Private Shared Function SaveLicenseCode(theGUID As String,
                                                customerGUID As String,
                                                shopCustomerGUID As String,
                                                shopInvoiceGUID As String,
                                                shopArticleGUID As String,
                                                customerNumber As String,
                                                invoiceNumber As String,
                                                schemeGUID As String,
                                                brandID As Integer,
                                                licenseKey As String,
                                                licenseCounter As Integer,
                                                factor As Double,
                                                isActive As Boolean,
                                                licenseDate As Date,
                                                validUntil As Date,
                                                isTrialKey As Boolean,
                                                shopFirstname As String,
                                                shopLastname As String,
                                                shopCompany As String,
                                                shopCustomerNumber2 As String) As Boolean
            Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Dim result As Boolean

            If validUntil = Nothing Then validUntil = New Date(1899, 12, 31)

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerGUID", customerGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopCustomerGUID", shopCustomerGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopInvoiceGUID", shopInvoiceGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopArticleGUID", shopArticleGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerNumber", customerNumber))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("InvoiceNumber", invoiceNumber))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("BrandID", brandID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("RequestedOn", Date.Now))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseCounter", licenseCounter))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Factor", factor))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsActive", IIf(isActive, 1, 0)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsTestKey", IIf(isTrialKey, 1, 0)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Billing", 1))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseDate", licenseDate))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ValidUntil", validUntil))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Firstname", shopFirstname))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Lastname", shopLastname))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Company", shopCompany))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerNumber2", shopCustomerNumber2))
            result = HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, fieldValues, "GUID", theGUID, False)

            Return result
        End Function


        ''' <summary>
        ''' Each v2018 handler writes to the code row identified by LicenseGUID. It returns a
        ''' Response.v2018 serialised by SerializeObject with True and the EncryptionKey taken from
        ''' the request itself. This handler writes the shop GUIDs, numbers, counter, factor,
        ''' activation, dates and names in one SaveRow.
        ''' </summary>
        Public Shared Function v2018_UpdateLicense(v2018data As AutoprovSharedLibs.Structures.Licensing.Request.v2018) As Byte()
            Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Dim result As Boolean

            With fieldValues
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopCustomerGUID", v2018data.ShopCustomerGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopInvoiceGUID", v2018data.ShopInvoiceGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ShopArticleGUID", v2018data.ShopArticleGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerNumber", v2018data.CustomerNumber))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("InvoiceNumber", v2018data.InvoiceNumber))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseCounter", v2018data.LicenseCounter))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Factor", v2018data.Factor))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsActive", IIf(v2018data.IsActive, 1, 0)))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseDate", v2018data.LicenseDate))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ValidUntil", v2018data.ValidUntil))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Firstname", v2018data.Firstname))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Lastname", v2018data.Lastname))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Company", v2018data.Company))
            End With

            result = HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, fieldValues, "GUID", v2018data.LicenseGUID, False)

            Dim response As New AutoprovSharedLibs.Structures.Licensing.Response.v2018 With {
                .ActionSuccessfull = result
            }

            Return HelpersObnorelPublic.Data.SerializeObject(response, True, v2018data.EncryptionKey)
        End Function

        ''' <summary>
        ''' Sets LicenseCounter and Factor together. MergedQuantity echoes the requested counter
        ''' whether or not the save succeeded.
        ''' </summary>
        Public Shared Function v2018_ModifyQuantity(v2018data As AutoprovSharedLibs.Structures.Licensing.Request.v2018) As Byte()
            Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Dim result As Boolean

            With fieldValues
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseCounter", v2018data.LicenseCounter))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Factor", v2018data.Factor))
            End With

            result = HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, fieldValues, "GUID", v2018data.LicenseGUID, False)

            Dim response As New AutoprovSharedLibs.Structures.Licensing.Response.v2018 With {
                .ActionSuccessfull = result,
                .MergedQuantity = v2018data.LicenseCounter
                            }

            Return HelpersObnorelPublic.Data.SerializeObject(response, True, v2018data.EncryptionKey)
        End Function

        ''' <summary>
        ''' Writes LicenseDate and ValidUntil. ModifiedDate echoes the requested LicenseDate.
        ''' </summary>
        Public Shared Function v2018_ModifyLicenseDate(v2018data As AutoprovSharedLibs.Structures.Licensing.Request.v2018) As Byte()
            Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Dim result As Boolean

            With fieldValues
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseDate", v2018data.LicenseDate))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ValidUntil", v2018data.ValidUntil))
            End With

            result = HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, fieldValues, "GUID", v2018data.LicenseGUID, False)

            Dim response As New AutoprovSharedLibs.Structures.Licensing.Response.v2018 With {
                .ActionSuccessfull = result,
                .ModifiedDate = v2018data.LicenseDate
                            }

            Return HelpersObnorelPublic.Data.SerializeObject(response, True, v2018data.EncryptionKey)
        End Function

        ''' <summary>
        ''' Folds another license into this one. OtherLicenseGUID is deactivated first, with counter
        ''' and factor set to 0. Only if that succeeds are the merged counter, factor and date
        ''' written to LicenseGUID. If the first step fails, the target row is left unchanged and
        ''' ActionSuccessfull is False, while the response still echoes the requested quantity and
        ''' date.
        ''' </summary>
        Public Shared Function v2018_MergeLicenses(v2018data As AutoprovSharedLibs.Structures.Licensing.Request.v2018) As Byte()
            Dim condition As String = String.Format("UPDATE {0} SET IsActive=0, LicenseCounter=0, Factor=0 WHERE GUID='{1}'", db_LicenseCodes, SqlText(v2018data.OtherLicenseGUID))
            Dim result As Boolean = HelpersObnorelPublic.SQL2.ExecuteCommand(condition)

            If (result) Then
                Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)

                With fieldValues
                    fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseCounter", v2018data.LicenseCounter))
                    fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Factor", v2018data.Factor))
                    fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseDate", v2018data.LicenseDate))
                End With

                result = HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, fieldValues, "GUID", v2018data.LicenseGUID, False)
            End If

            Dim response As New AutoprovSharedLibs.Structures.Licensing.Response.v2018 With {
                .ActionSuccessfull = result,
                .MergedQuantity = v2018data.LicenseCounter,
                .ModifiedDate = v2018data.LicenseDate
                            }

            Return HelpersObnorelPublic.Data.SerializeObject(response, True, v2018data.EncryptionKey)
        End Function

        ''' <summary>
        ''' Writes only IsActive. ActivationSet echoes the requested value.
        ''' </summary>
        Public Shared Function v2018_SetLicenseActivation(v2018data As AutoprovSharedLibs.Structures.Licensing.Request.v2018) As Byte()
            Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Dim result As Boolean

            With fieldValues
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsActive", IIf(v2018data.IsActive, 1, 0)))
            End With

            result = HelpersObnorelPublic.SQL2.SaveRow(db_LicenseCodes, fieldValues, "GUID", v2018data.LicenseGUID, False)

            Dim response As New AutoprovSharedLibs.Structures.Licensing.Response.v2018 With {
                .ActionSuccessfull = result,
                .ActivationSet = v2018data.IsActive
                            }

            Return HelpersObnorelPublic.Data.SerializeObject(response, True, v2018data.EncryptionKey)
        End Function

        ''' <summary>
        ''' Removes one code row and everything attached to it, archiving first. The batch copies
        ''' the code row and its phone-ID rows into the INTERNAL archive tables. It then deletes the
        ''' phone IDs and logs, and deletes the code row last.
        ''' </summary>
        Public Shared Function v2018_RemoveLicense(v2018data As AutoprovSharedLibs.Structures.Licensing.Request.v2018) As Byte()
            Dim sqlStatement As New Text.StringBuilder
            Dim result As Boolean
            Dim licenseGUID As String = SqlText(v2018data.LicenseGUID)

            With sqlStatement
                .AppendFormat("INSERT INTO {0} SELECT * FROM {1} WHERE GUID='{2}';", db_license_INTERNAL_removed_keys, db_LicenseCodes, licenseGUID)
                .AppendLine()
                ' The phone-ID and log statements find the key through a subquery on the code
                ' table by GUID, so the code row must still exist when they run. Moving its DELETE
                ' earlier would make them match nothing. INSERT ... SELECT * also requires each
                ' archive table to have the same column layout as its source.
                .AppendFormat("INSERT INTO {0} SELECT * FROM {1} WHERE LicenseKey=(SELECT LicenseKey FROM {2} WHERE GUID='{3}');", db_license_INTERNAL_removed_phoneids, db_LicenseCodesPhoneIds, db_LicenseCodes, licenseGUID)
                .AppendLine()
                .AppendFormat("DELETE FROM {0} WHERE LicenseKey = (SELECT LicenseKey FROM {1} WHERE GUID='{2}');", db_LicenseCodesPhoneIds, db_LicenseCodes, licenseGUID)
                .AppendLine()
                .AppendFormat("DELETE FROM {0} WHERE LicenseKey = (SELECT LicenseKey FROM {1} WHERE GUID='{2}');", db_LicenseCodesLogs, db_LicenseCodes, licenseGUID)
                .AppendLine()
                .AppendFormat("DELETE FROM {0} WHERE GUID='{1}'", db_LicenseCodes, licenseGUID)
            End With

            result = HelpersObnorelPublic.SQL2.ExecuteCommand(sqlStatement)

            Dim response As New AutoprovSharedLibs.Structures.Licensing.Response.v2018 With {
                .ActionSuccessfull = result
            }

            Return HelpersObnorelPublic.Data.SerializeObject(response, True, v2018data.EncryptionKey)
        End Function

    End Class

End Class
