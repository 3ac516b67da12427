Imports System.Security.Cryptography
Imports System.Text
Imports AutoprovLibs.v2.Structures
Imports Status = HelpersAutoprov.Enums.ResponseStatus

Namespace AutoprovLibs.v1

    ''' <summary>The licence keys this server issues: their characters, format and generation.</summary>
    Public Class JugglerLicenser
        Private Const HexChars As String = "0123456789ABCDEF"
        ''' <summary>
        ''' This set has 32 characters, a divisor of 256 like the 16 hex digits, so b Mod
        ''' chars.Length spreads the 256 byte values evenly over the characters.
        ''' </summary>
        Private Const ShopChars As String = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789"

        ''' <summary>The key as stored: upper case, letters and digits only.</summary>
        Public Shared Function GetClearCode(code As String) As String
            ' Example: "ab12-cd34" becomes "AB12CD34". Anything outside 0-9 and A-Z, including
            ' dashes and spaces, is dropped.
            Return RegularExpressions.Regex.Replace(UCase(code), "[^0-9A-Z]", "")
        End Function

        ''' <summary>
        ''' A 20-character key: an HMAC keyed with the seed over the key date, the trial flag and a
        ''' random nonce, written in hex digits, or for shop keys in 32 letters and digits that can't
        ''' be mistaken for each other.
        ''' </summary>
        Friend Shared Function GenerateKey(seed As String, allChars As Boolean, keyDate As Date, isTrial As Boolean) As String
            Dim chars As String = If(allChars, ShopChars, HexChars)
            ' The nonce is 16 fresh random bytes, so two calls with the same seed, date and trial
            ' flag still give different keys. A key can't be rebuilt from its inputs and has to be
            ' stored.
            Dim nonce(15) As Byte
            Using rng = RandomNumberGenerator.Create()
                rng.GetBytes(nonce)
            End Using
            ' A Nothing seed keys the HMAC with no bytes instead of failing.
            Using h As New HMACSHA256(Encoding.UTF8.GetBytes(If(seed, "")))
                ' The hashed message is the date as yyyyMMdd, then the Boolean as "True" or
                ' "False", then the Base64 nonce, e.g. "20240102False" followed by the nonce text.
                Dim d As Byte() = h.ComputeHash(Encoding.UTF8.GetBytes(String.Concat(keyDate.ToString("yyyyMMdd"), isTrial, Convert.ToBase64String(nonce))))
                ' Only the first 20 of the 32 hash bytes are used, one character each. Example:
                ' byte 200 gives 200 Mod 16 = 8, the digit "8", or for shop keys 200 Mod 32 = 8,
                ' the letter "J".
                Return New String(d.Take(20).Select(Function(b) chars(b Mod chars.Length)).ToArray())
            End Using
        End Function

        Public Class Formating
            ''' <summary>The clear key in groups of four joined by '-'.</summary>
            Public Shared Function FormatCode(code As String) As String
                Dim c As String = GetClearCode(code)
                ' Example: "abcd-efgh-ij" is cleaned to "ABCDEFGHIJ" (10 characters), (10+3)\4 = 3
                ' groups are taken, and the result is "ABCD-EFGH-IJ". An empty code gives "".
                Return String.Join("-", Enumerable.Range(0, (c.Length + 3) \ 4).Select(Function(i) c.Substring(i * 4, Math.Min(4, c.Length - i * 4))))
            End Function
        End Class
    End Class

    ''' <summary>
    ''' The licence keys this server issues, in the tables that DB.GetTableName names for them; the
    ''' table names that callers pass are not used.
    ''' </summary>
    Public Class KeysLicense
        ''' <summary>
        ''' The names are resolved once, when the type is first used. If GetTableName throws, the
        ''' type can't be initialized and every later use fails.
        ''' </summary>
        Private Shared ReadOnly TableCodes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes)
        Private Shared ReadOnly TablePhoneIds As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes_phoneids)
        Private Shared ReadOnly TableParams As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes_params)
        Private Shared ReadOnly TableTerminations As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLicenses_Requ_Lic_Terminations)
        ''' <summary>
        ''' The seed is the HMAC key for every key this instance generates.
        ''' </summary>
        Private ReadOnly pSeed As String

        Public Sub New(trialDays As Integer, seed As String, tableCodes As String, tablePhoneIds As String, tableParams As String)
            ' Of the constructor's arguments only the seed is kept.
            pSeed = seed
        End Sub

        Public Function GenerateLicenseKey(allChars As Boolean, keyDate As Date, Optional isTrialKey As Boolean = False) As String
            Return JugglerLicenser.GenerateKey(pSeed, allChars, keyDate, isTrialKey)
        End Function

        ''' <summary>Sets the registered phones of a test key to unregistered.</summary>
        Public Sub UnregisterTestPhones(licenseKey As String)
            ' Only phones at status 0 on a key with IsTestKey=1 move to 1. Deregistered phones (2)
            ' and phones of normal keys are left as they are.
            Sql.Execute(String.Format("UPDATE {0} p JOIN {1} c ON c.LicenseKey=p.LicenseKey SET p.PhoneStatus=1 WHERE p.LicenseKey=@p0 AND c.IsTestKey=1 AND p.PhoneStatus=0",
                                      TablePhoneIds, TableCodes), licenseKey)
        End Sub

        ''' <summary>
        ''' Keys and the phones registered on them. A phone's status is 0 registered, 1 unregistered,
        ''' 2 deregistered; a key holds at most LicenseCounter registered phones unless it ignores
        ''' the counter.
        ''' </summary>
        Public Class Autoprovisioning

            Public Class JugglerKey
                Inherits DB.ninja_keys_license_codes
                ''' <summary>
                ''' LoadKey sets this to the counter as read from the database; later changes to
                ''' LicenseCounter on the object leave it unchanged.
                ''' </summary>
                Public Property LicenseCounterOrig As Integer
                ''' <summary>
                ''' LoadKey orders the phones by CreatedDate, so Find on this list returns the
                ''' oldest matching row.
                ''' </summary>
                Public Property PhoneIDs As New List(Of JugglerKeyPhoneID)
                Public Property Params As New List(Of DB.ninja_keys_license_codes_params)

                Public Class JugglerKeyPhoneID
                    Inherits DB.ninja_keys_license_codes_phoneids
                End Class
            End Class

            Public Class LicenseKeyListFilter
                Public Enum DeletedKeys
                    ''' <summary>
                    ''' A value of -1 makes the corresponding SQL clause in GetLicenseKeyList true
                    ''' for every row. 0 and 1 are compared with the column itself.
                    ''' </summary>
                    All = -1
                    Hide = 0
                    Only = 1
                End Enum
                Public Enum ActiveKeys
                    All = -1
                    Inactive = 0
                    Active = 1
                End Enum
                Public Enum TrialKeys
                    All = -1
                    Hide = 0
                    Only = 1
                End Enum
                Public Property SchemeGUID As String
                Public Property LicenseKey As String
                Public Property DisplayLicenseKeys As Boolean
                Public Property DisplayDeletedKeys As DeletedKeys = DeletedKeys.All
                Public Property DisplayActiveKeys As ActiveKeys = ActiveKeys.All
                Public Property DisplayTrialKeys As TrialKeys = TrialKeys.All
            End Class

            Private Shared Function LoadKey(where As String, ParamArray values() As Object) As JugglerKey
                ' The WHERE text is built by the callers in this class, and the values are bound
                ' to @p0, @p1 and so on in order. If no row matches, the key is empty.
                Dim key As JugglerKey = Sql.First(Of JugglerKey)(String.Format("SELECT * FROM {0} WHERE {1} LIMIT 1", TableCodes, where), values)
                ' For an empty key the phone and parameter queries are skipped. VB compares a
                ' Nothing string as "", so this test also holds when the property was never set.
                If key.LicenseKey > "" Then
                    key.LicenseCounterOrig = key.LicenseCounter
                    key.PhoneIDs = Sql.List(Of JugglerKey.JugglerKeyPhoneID)(String.Format("SELECT * FROM {0} WHERE LicenseKey=@p0 ORDER BY CreatedDate", TablePhoneIds), key.LicenseKey)
                    key.Params = Sql.List(Of DB.ninja_keys_license_codes_params)(String.Format("SELECT * FROM {0} WHERE LicenseKey=@p0", TableParams), key.LicenseKey)
                End If
                Return key
            End Function

            ''' <summary>
            ''' The key with its phones and parameters, or an empty key. A phone listed under one of
            ''' the earlier IDs of this machine and not under licid moves to licid.
            ''' </summary>
            Public Function GetJugglerKey(licenseKey As String, licid As String, licidLeft As String, previousLicid As String) As JugglerKey
                ' Loading the key can write: MovePhone may rewrite a phone row's ID in the
                ' database before the key is returned.
                Return MovePhone(LoadKey("LicenseKey=@p0", licenseKey), licid, licidLeft, previousLicid)
            End Function

            ''' <summary>As above, for a key of the scheme and, when given, of the customer number.</summary>
            Public Function GetJugglerKey(licenseKey As String, schemeGUID As String, customerNumber As String, licid As String, licidLeft As String, previousLicid As String) As JugglerKey
                Dim key As JugglerKey = LoadKey("LicenseKey=@p0 AND SchemeGUID=@p1", licenseKey, schemeGUID)
                ' The customer number is checked after the key is loaded. On a mismatch an empty
                ' key is returned and MovePhone never runs, so nothing is rewritten.
                If customerNumber > "" AndAlso Not CustomerNumberMatches(customerNumber, key.CustomerNumber) Then Return New JugglerKey
                Return MovePhone(key, licid, licidLeft, previousLicid)
            End Function

            ''' <summary>The key by the GUID of its row.</summary>
            Public Function GetJugglerKey(licenseKeyGUID As String, licid As String, previousLicid As String) As JugglerKey
                ' Without a licidLeft, only previousLicid can move a phone here, because rows with
                ' an empty PhoneId never match.
                Return MovePhone(LoadKey("GUID=@p0", licenseKeyGUID), licid, "", previousLicid)
            End Function

            Private Shared Function MovePhone(key As JugglerKey, licid As String, licidLeft As String, previousLicid As String) As JugglerKey
                ' Nothing moves when licid is empty or is already listed on the key, so a key
                ' holds at most one row for a given ID after a move.
                If licid > "" AndAlso Not key.PhoneIDs.Exists(Function(x) x.PhoneId = licid) Then
                    ' Example: the key lists "X1", previousLicid is "X1" and licid is "X2". The
                    ' oldest such row is found, and its GUID and status are kept while its ID
                    ' changes.
                    Dim earlier As JugglerKey.JugglerKeyPhoneID = key.PhoneIDs.Find(Function(x) x.PhoneId > "" AndAlso (x.PhoneId = previousLicid OrElse x.PhoneId = licidLeft))
                    If earlier IsNot Nothing Then
                        Sql.Execute(String.Format("UPDATE {0} SET PhoneId=@p0 WHERE GUID=@p1", TablePhoneIds), licid, earlier.GUID)
                        ' The in-memory list is updated as well as the database, so the checks
                        ' that follow see licid on the key.
                        earlier.PhoneId = licid
                    End If
                End If
                Return key
            End Function

            Public Function CustomerNumberMatches(customerNumber As String, keyCustomerNumber As String) As Boolean
                ' Both numbers are trimmed and compared ignoring case, so " ab12 " matches "AB12".
                ' Nothing counts as "".
                Return String.Equals(Trim(customerNumber), Trim(keyCustomerNumber), StringComparison.OrdinalIgnoreCase)
            End Function

            ''' <summary>Whether the phone may be registered on the key, and how.</summary>
            Public Function CheckRegisterPhone(customerNumber As String, licenseKey As String, licid As String, licidLeft As String,
                                               previousLicid As String, dontCheckLicenseCount As Boolean) As Status
                ' The checks run in this order, and the first one that fails decides the answer.
                ' Nothing is written except a possible phone move during loading.
                If String.IsNullOrEmpty(licid) Then Return Status.pa_Empty_phone_id
                Dim key As JugglerKey = GetJugglerKey(licenseKey, licid, licidLeft, previousLicid)
                If key.LicenseKey = "" Then Return Status.pa_No_corresponding_license_found_into_db
                If Not CustomerNumberMatches(customerNumber, key.CustomerNumber) Then Return Status.pa_Customer_does_not_match
                If key.Deleted Then Return Status.pa_License_has_been_deleted
                If Not key.IsActive Then Return Status.pa_License_is_not_active
                ' A ValidUntil in the year 1899 or earlier means no end date. Only a later date in
                ' the past makes the key expired.
                If key.ValidUntil.Year > 1899 AndAlso key.ValidUntil < Now Then Return Status.pa_License_is_expired
                Dim phone As JugglerKey.JugglerKeyPhoneID = key.PhoneIDs.Find(Function(x) x.PhoneId = licid)
                ' A phone that is already registered succeeds before the count check, so it passes
                ' even on a full key.
                If phone IsNot Nothing AndAlso phone.PhoneStatus = 0 Then Return Status.SUCCESS_Registered
                If phone IsNot Nothing AndAlso phone.PhoneStatus = 2 Then Return Status.pa_Phone_banned
                ' Example: with LicenseCounter 3 and three phones at status 0, a new or
                ' unregistered phone gets the maximum-reached status. With only two registered, a
                ' new phone gets SUCCESS_Registrated and an unregistered one gets SUCCESS_Updated.
                If Not (dontCheckLicenseCount OrElse key.IgnoreLicenseCounter) AndAlso
                   key.PhoneIDs.FindAll(Function(x) x.PhoneStatus = 0).Count >= key.LicenseCounter Then Return Status.pa_Max_number_of_licenses_reached
                Return If(phone Is Nothing, Status.SUCCESS_Registrated, Status.SUCCESS_Updated)
            End Function

            ''' <summary>
            ''' Registers the phone on the key (status 0), or with registered False adds it as
            ''' unregistered (1). Refuses a phone past the key's seats, a deregistered phone, and a
            ''' key that doesn't exist or (to register) is deleted, inactive or expired.
            ''' </summary>
            Private Shared Function SetPhone(licenseKey As String, licid As String, phoneIdGUID As String, localIP As String, pcUser As String, registered As Boolean) As Boolean
                If String.IsNullOrEmpty(licenseKey) OrElse String.IsNullOrEmpty(licid) Then Return False
                Dim key As DB.ninja_keys_license_codes = Sql.First(Of DB.ninja_keys_license_codes)(String.Format("SELECT * FROM {0} WHERE LicenseKey=@p0 LIMIT 1", TableCodes), licenseKey)
                ' The checks for deleted, inactive and expired keys apply only when registering,
                ' so adding a phone as unregistered works on any key that exists. A 1899 date
                ' again means no end.
                If key.LicenseKey = "" OrElse registered AndAlso (key.Deleted OrElse Not key.IsActive OrElse key.ValidUntil.Year > 1899 AndAlso key.ValidUntil < Now) Then Return False
                Dim phones As List(Of DB.ninja_keys_license_codes_phoneids) = Sql.List(Of DB.ninja_keys_license_codes_phoneids)(String.Format("SELECT * FROM {0} WHERE LicenseKey=@p0", TablePhoneIds), licenseKey)
                Dim phone As DB.ninja_keys_license_codes_phoneids = phones.Find(Function(x) x.PhoneId = licid)
                If phone IsNot Nothing AndAlso phone.PhoneStatus = 2 Then Return False
                ' The phone itself is left out of the count, so registering an already-registered
                ' phone again is not refused. Example: with LicenseCounter 2 and A and B
                ' registered, A passes (1 < 2) but C fails (2 >= 2).
                If registered AndAlso Not key.IgnoreLicenseCounter AndAlso
                   phones.FindAll(Function(x) x.PhoneStatus = 0 AndAlso x.PhoneId <> licid).Count >= key.LicenseCounter Then Return False
                If phone Is Nothing Then
                    ' A new row gets the given GUID, or a new one in 32-digit hex ("N") form. The
                    ' result is True only when exactly one row was inserted.
                    Return Sql.Execute(String.Format("INSERT INTO {0} (GUID, LicenseKey, PhoneId, PhoneStatus, LocalIP, WinUser, CreatedDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, NOW())", TablePhoneIds),
                                       If(phoneIdGUID > "", phoneIdGUID, Guid.NewGuid().ToString("N")), licenseKey, licid, If(registered, 0, 1), If(localIP, ""), If(pcUser, "")) = 1
                End If
                ' Empty IP or user values keep what the row already holds. The row's own GUID is
                ' kept even if phoneIdGUID was given.
                Return Sql.Execute(String.Format("UPDATE {0} SET PhoneStatus=@p0, LocalIP=IF(@p1='', LocalIP, @p1), WinUser=IF(@p2='', WinUser, @p2) WHERE GUID=@p3", TablePhoneIds),
                                   If(registered, 0, 1), If(localIP, ""), If(pcUser, ""), phone.GUID) = 1
            End Function

            Public Function RegPhone(key As JugglerKey, licid As String, localIP As String, pcUser As String) As Boolean
                ' Only the key's LicenseKey is used. The key is read again from the database, so
                ' unsaved changes on the object are ignored.
                Return SetPhone(key.LicenseKey, licid, "", localIP, pcUser, True)
            End Function

            ''' <summary>Registers the phone (setInitiated) or adds it unregistered, keeping the row's GUID.</summary>
            Public Function RegPhone(phoneIdGUID As String, licenseKey As String, licid As String, setInitiated As Boolean) As Boolean
                Return SetPhone(licenseKey, licid, phoneIdGUID, "", "", setInitiated)
            End Function

            ''' <summary>Adds the phone to the key as unregistered.</summary>
            Public Function UnregisterPhoneForceAdd(licenseKey As String, licid As String) As Boolean
                Return SetPhone(licenseKey, licid, "", "", "", False)
            End Function

            Public Function UnregisterPhone(key As JugglerKey, licid As String) As Status
                ' No earlier phone IDs are passed, so no phone is moved before unregistering.
                Return UnregisterPhone(key.LicenseKey, licid, "", "")
            End Function

            Public Function UnregisterPhone(licenseKey As String, licid As String, licidLeft As String, previousLicid As String) As Status
                ' Loading the key may first move a phone that is listed under licidLeft or
                ' previousLicid to licid.
                Dim key As JugglerKey = GetJugglerKey(licenseKey, licid, licidLeft, previousLicid)
                If key.LicenseKey = "" Then Return Status.pa_No_corresponding_license_found_into_db
                Dim phone As JugglerKey.JugglerKeyPhoneID = key.PhoneIDs.Find(Function(x) x.PhoneId = licid)
                If phone Is Nothing Then Return Status.pa_Phone_license_combination_not_found
                ' Only a registered phone changes. The OK status is returned even when the phone
                ' was already unregistered or deregistered and no row changed.
                Sql.Execute(String.Format("UPDATE {0} SET PhoneStatus=1 WHERE GUID=@p0 AND PhoneStatus=0", TablePhoneIds), phone.GUID)
                Return Status.deregistered_OK
            End Function

            Public Sub UpdatePhoneIdInfo(phoneIdGUID As String, softwareVersion As String, localIP As String, winUser As String)
                ' Unlike SetPhone, empty values overwrite what is stored: Nothing becomes "", not
                ' the old value.
                Sql.Execute(String.Format("UPDATE {0} SET SoftwareVersion=@p0, LocalIP=@p1, WinUser=@p2, LastVersionUpdate=NOW() WHERE GUID=@p3", TablePhoneIds),
                            If(softwareVersion, ""), If(localIP, ""), If(winUser, ""), phoneIdGUID)
            End Sub

            ''' <summary>The key given and the keys of the scheme that list this phone under licid or its previous ID.</summary>
            Public Function GetPossibleLicenseKeys(schemeGUID As String, licid As String, previousLicid As String, licenseKey As String,
                                                   lic As ServerLicense.Lic) As List(Of JugglerKey)
                ' The LEFT JOIN keeps the given key even when it has no phones, and DISTINCT lists
                ' a key once even when several of its phones match. A Nothing licid or
                ' previousLicid is bound as "".
                Dim keys As DataTable = Sql.Table(String.Format("SELECT DISTINCT c.LicenseKey FROM {0} c LEFT JOIN {1} p ON p.LicenseKey=c.LicenseKey " &
                                                                "WHERE c.LicenseKey=@p0 OR (c.SchemeGUID=@p1 AND p.PhoneId IN (@p2, @p3))", TableCodes, TablePhoneIds),
                                                  If(licenseKey, ""), schemeGUID, If(licid, ""), If(previousLicid, ""))
                ' Each key is loaded through GetJugglerKey, so each load may move a phone listed
                ' under previousLicid to licid.
                Return keys.Rows.Cast(Of DataRow)().Select(Function(r) GetJugglerKey(CStr(r(0)), licid, "", previousLicid)).ToList()
            End Function

            ''' <summary>The key of the scheme and customer number that this phone is registered on, or "".</summary>
            Public Function GetActivationKeyString(schemeGUID As String, customerNumber As String, licid As String, licidLeft As String, previousLicid As String) As String
                ' Among matching keys, the newest by CreatedDate wins. Only phones at status 0 on
                ' keys that are not deleted count, and the phone may match licid, licidLeft or
                ' previousLicid.
                Return Sql.First(Of DB.ninja_keys_license_codes)(String.Format(
                    "SELECT c.LicenseKey FROM {0} c JOIN {1} p ON p.LicenseKey=c.LicenseKey WHERE c.SchemeGUID=@p0 AND c.CustomerNumber=@p1 " &
                    "AND p.PhoneId IN (@p2, @p3, @p4) AND p.PhoneStatus=0 AND c.Deleted=0 ORDER BY c.CreatedDate DESC LIMIT 1", TableCodes, TablePhoneIds),
                    schemeGUID, If(customerNumber, ""), If(licid, ""), If(licidLeft, ""), If(previousLicid, "")).LicenseKey
            End Function

            ''' <summary>The key already issued for this shop order, or "".</summary>
            Public Function GetExistingLicenseKey(customerGUID As String, shopCustomerGUID As String, shopInvoiceGUID As String, shopArticleGUID As String,
                                                  customerNumber As String, invoiceNumber As String) As String
                ' Each of the six order fields is compared with "=", so a Nothing argument is
                ' bound as NULL and matches nothing. Among duplicates, the oldest key wins.
                Return Sql.First(Of DB.ninja_keys_license_codes)(String.Format(
                    "SELECT LicenseKey FROM {0} WHERE CustomerGUID=@p0 AND ShopCustomerGUID=@p1 AND ShopInvoiceGUID=@p2 AND ShopArticleGUID=@p3 " &
                    "AND CustomerNumber=@p4 AND InvoiceNumber=@p5 AND Deleted=0 ORDER BY CreatedDate LIMIT 1", TableCodes),
                    customerGUID, shopCustomerGUID, shopInvoiceGUID, shopArticleGUID, customerNumber, invoiceNumber).LicenseKey
            End Function

            ''' <summary>Stores a new active key for a shop order.</summary>
            Public Function SaveKeyJuggler(customerGUID As String, shopCustomerGUID As String, shopInvoiceGUID As String, shopArticleGUID As String,
                                           customerNumber As String, invoiceNumber As String, schemeGUID As String, brandID As Integer,
                                           licenseKey As String, quantity As Integer, factor As Double, ignoreLicenseCounter As Boolean,
                                           licenseDate As Date, validUntil As Date, isTrialKey As Boolean, firstname As String,
                                           lastname As String, company As String, customerNumber2 As String) As Boolean
                ' The key is stored as active and not deleted. quantity becomes LicenseCounter and
                ' isTrialKey becomes IsTestKey. The result is True when exactly one row was
                ' inserted.
                Return Sql.Execute(String.Format("INSERT INTO {0} (GUID, CustomerGUID, ShopCustomerGUID, ShopInvoiceGUID, ShopArticleGUID, CustomerNumber, " &
                    "InvoiceNumber, SchemeGUID, BrandID, LicenseKey, LicenseCounter, Factor, IgnoreLicenseCounter, LicenseDate, ValidUntil, IsTestKey, " &
                    "Firstname, Lastname, Company, CustomerNumber2, IsActive, Deleted, RequestedOn, CreatedDate) " &
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, 1, 0, NOW(), NOW())", TableCodes),
                    Guid.NewGuid().ToString("N"), customerGUID, shopCustomerGUID, shopInvoiceGUID, shopArticleGUID, customerNumber, invoiceNumber,
                    schemeGUID, brandID, licenseKey, quantity, factor, ignoreLicenseCounter, licenseDate, validUntil, isTrialKey,
                    firstname, lastname, company, customerNumber2) = 1
            End Function

            Public Function GetLicenseKeyList(filter As LicenseKeyListFilter) As List(Of DB.ninja_keys_license_codes)
                ' SchemeGUID is always required, so a Nothing scheme (bound as NULL) returns an
                ' empty list. An empty LicenseKey filter matches every key.
                Return Sql.List(Of DB.ninja_keys_license_codes)(String.Format(
                    "SELECT * FROM {0} WHERE SchemeGUID=@p0 AND (@p1='' OR LicenseKey=@p1) AND (@p2=-1 OR Deleted=@p2) " &
                    "AND (@p3=-1 OR IsActive=@p3) AND (@p4=-1 OR IsTestKey=@p4) ORDER BY CreatedDate", TableCodes),
                    filter.SchemeGUID, If(filter.LicenseKey, ""), filter.DisplayDeletedKeys, filter.DisplayActiveKeys, filter.DisplayTrialKeys)
            End Function

            Public Function GetLicenseTerminationsList(schemeGUID As String, licenseKeys As List(Of String)) As List(Of DB.ninja_keys_request_license_terminations)
                ' All termination rows of the scheme are read, and only those whose key is in
                ' licenseKeys are kept, using exact, case-sensitive matching.
                Return Sql.List(Of DB.ninja_keys_request_license_terminations)(String.Format("SELECT * FROM {0} WHERE SchemeGUID=@p0", TableTerminations), schemeGUID).
                    FindAll(Function(x) licenseKeys.Contains(x.LicenseKey))
            End Function
        End Class
    End Class

    ''' <summary>The answer to a shop's key request: a table "Data" serialized and encrypted with the session.</summary>
    Public Class KeyRequester
        Public Shared Function BuildResponse(session As String, requestType As Integer, useExistingKey As Boolean, licenseKey As String, isTest As Boolean) As Byte()
            Dim ds As New DataSet
            Dim dt As DataTable = ds.Tables.Add("Data")
            dt.Columns.Add("RequestType", GetType(Integer))
            dt.Columns.Add("UseExistingKey", GetType(Boolean))
            dt.Columns.Add("LicenseKey", GetType(String))
            dt.Columns.Add("IsTest", GetType(Boolean))
            dt.Columns.Add("TimeStamp", GetType(Date))
            ' The values are added in the order the columns were declared. TimeStamp is the
            ' server's local time when the answer is built.
            dt.Rows.Add(requestType, useExistingKey, licenseKey, isTest, Now)
            ' The encryption with the session happens in SerializeDataset, and the byte array it
            ' returns is the whole answer.
            Return HelpersObnorelPublic.Data.SerializeDataset(ds, True, session)
        End Function
    End Class
End Namespace
