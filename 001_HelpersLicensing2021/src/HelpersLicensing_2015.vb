' Builds license key buffers for softphone activations and returns them to the client as JSON.
' DoAction.GenerateKeyAPR checks an activation key against the requesting scheme and registers the
' machine. It then calls the private GenarateAPR, which picks a template file from the scheme
' parameters and passes serialized parameters to the key-buffer generator. GenarateDemoAPR builds
' demo buffers through a chain of fallback templates. The Response.DoResponse overloads wrap the
' status, the buffer and a SoftphoneApi XML command from BuildXmlSoftphoneApi into
' ResponseSoftphoneAPI and write it as JSON, and PageTools turns status codes into text for page
' script. DoAction and GenerateKeyAPR read HttpContext.Current, so they only work inside a web
' request.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Web

Imports AutoprovLibs.v2.Structures.DB


Public Class HelpersLicensing_2015

    ''' <summary>
    ''' Plain data holders. ResponseSoftphoneAPI is the object that every Response.DoResponse
    ''' overload fills and serializes as the JSON reply.
    ''' </summary>
    Public Class structures
        Public Class HandlerRequest
            Public Class RegisterPhone
                Public Property LicenseKeyGUID As String
                Public Property CustomerNumber As String
                Public Property LicenseKey As String
                Public Property RegUnregReason As HelpersAutoprov.Enums.RegUnregReason
            End Class
        End Class
        Public Class HandlerResponse
            ''' <summary>
            ''' Error and the two status fields are always set by DoResponse. LicenseKey and
            ''' SoftphoneAPI are set only when there is something to import, and UriReplaced only by
            ''' the overload that takes request parameters.
            ''' </summary>
            Public Class ResponseSoftphoneAPI
                Public Property [Error] As String
                Public Property ResponseStatus As HelpersAutoprov.Enums.ResponseStatus
                Public Property ResponseStatusString As String
                Public Property LicenseKey As String    'sent to software in base64 format
                Public Property SoftphoneAPI As String
                Public Property UriReplaced As String
            End Class
        End Class
    End Class

    ''' <summary>
    ''' Builds the key buffer for a validated activation key, with the result and any failure text
    ''' returned through APR and error. A path failure leaves APR untouched.
    ''' </summary>
    Private Shared Sub GenarateAPR(schemeParams As List(Of HelpersAutoprov.PhoneParams.AprParam),
                                   activationKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey,
                                   licenseDate As Date,
                                   enableP2PEncryption As Boolean,
                                   ByRef APR() As Byte,
                                   ByRef [error] As String)
        Dim APRXKY_Path As String = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\XKYFile")
        Dim APRXKY_PathTrial As String = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\TrialPeriodXKYFile")
        Dim APRXKY_PathAlternative_1Enabled As Boolean = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\AlternativeXKY_1Enabled") = "1"
        Dim APRXKY_PathAlternative_1 As String = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\AlternativeXKY_1File")
        ' The shop article GUID lists are semicolon-separated, e.g. "g1;g2" becomes {"g1","g2"}.
        ' They are matched exactly against the key's ShopArticleGUID below.
        Dim APRXKY_PathAlternative_1_ShopArticleGUIDs() As String = Split(HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\AlternativeXKY_1GUIDS"), ";")
        Dim APRXKY_PathAlternative_2Enabled As Boolean = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\AlternativeXKY_2Enabled") = "1"
        Dim APRXKY_PathAlternative_2 As String = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\AlternativeXKY_2File")
        Dim APRXKY_PathAlternative_2_ShopArticleGUIDs() As String = Split(HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\AlternativeXKY_2GUIDS"), ";")

        ' Reassigns the ByVal parameter, so the caller's list is not changed. From here the list
        ' holds only the entries written into the key buffer.
        schemeParams = New List(Of HelpersAutoprov.PhoneParams.AprParam)
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\System\IsDemoVersion", "0"))
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\ActivationID", activationKey.LicenseKey))
        ' Uses hyphens in the time part instead of colons, and the same format is used for
        ' TimeBomb. The "T" is not a format specifier, so it is copied literally.
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\CreatedAt", Format(licenseDate, "yyyy-MM-ddTHH-mm-ss")))
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\TimeBomb", Format(activationKey.ValidUntil, "yyyy-MM-ddTHH-mm-ss")))
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\ValidDays", 365))    'license is always valid for one year!!!
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\FirstName", activationKey.Firstname))
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\LastName", activationKey.Lastname))
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\CompanyName", activationKey.Company))
        schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\CustomerNumber", activationKey.CustomerNumber))
        ' The entry is added only when encryption is requested. Otherwise nothing is written for
        ' it, rather than a "0".
        If enableP2PEncryption Then schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam("\P2PEncryption\Enabled", "1"))

        ' The key's own stored parameters are appended after the fixed entries. They are written
        ' with their stored names and values unchanged.
        For Each p In activationKey.Params
            schemeParams.Add(New HelpersAutoprov.PhoneParams.AprParam(p.Name, p.Value))
        Next

        Dim APRparams As String = HelpersAutoprov.PhoneParams.SerializeAprParams(schemeParams)
        ' Chooses the template. A test key uses the trial template only when one is configured and
        ' otherwise keeps the default. Other keys try alternative 1, then alternative 2, then keep
        ' the default. Example: with alternative 1 enabled and GUIDs "a;b", a key with article "b"
        ' gets IndexOf 1, so it uses the alternative 1 file.
        If activationKey.IsTestKey Then
            If APRXKY_PathTrial > "" Then
                APRXKY_Path = APRXKY_PathTrial
            End If
        ElseIf APRXKY_PathAlternative_1Enabled AndAlso Array.IndexOf(APRXKY_PathAlternative_1_ShopArticleGUIDs, activationKey.ShopArticleGUID) > -1 Then
            APRXKY_Path = APRXKY_PathAlternative_1
        ElseIf APRXKY_PathAlternative_2Enabled AndAlso Array.IndexOf(APRXKY_PathAlternative_2_ShopArticleGUIDs, activationKey.ShopArticleGUID) > -1 Then
            APRXKY_Path = APRXKY_PathAlternative_2
        End If

        ' An empty path at this point means the selected template setting is blank, because the
        ' trial template only replaces the default when it is non-empty.
        If APRXKY_Path = "" Then
            [error] = "APR template path is empty"
            HelpersAutoprov.Log.WriteLog("License.aspx().GenarateAPR()", "APR template path is empty")

        ElseIf Not HelpersObnorelPublic.InOut.FileIsAccessible(APRXKY_Path) Then
            [error] = "APR template is not accessible"
            HelpersAutoprov.Log.WriteLog("License.aspx().GenarateAPR()", "APR template is not accessible, path: " & APRXKY_Path)

        Else
            ' The generator reports its own failure through error. The caller GenerateKeyAPR
            ' treats a non-empty error or an empty buffer as a failed generation.
            APR = HelpersAutoprov.HelpersNinjaTools.GenerateKeyBuffer([error], Nothing, APRXKY_Path, APRparams,
                                                                   "")
        End If
    End Sub

    ''' <summary>
    ''' Produces a demo key buffer by trying three templates in turn: the scheme's demo template,
    ''' then the normal template flagged as demo, then App_Data\xwcg_demo.apr with the brand ID. A
    ''' later stage runs only if APR is still Nothing or empty. Every stage adds to the same
    ''' APRparamList.
    ''' </summary>
    Public Shared Sub GenarateDemoAPR(physicalApplicationPath As String,
                                      customerNumber As String,
                                      licenseKey As String,
                                      brandID As Integer,
                                      schemeGUID As String,
                                      autoprovURL As String,
                                      schemeParams As List(Of HelpersAutoprov.PhoneParams.AprParam),
                                      ByRef APR() As Byte,
                                      ByRef [error] As String)
        Dim APRXKY_fullPath As String = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\XKYFile")
        Dim APRXKY_DemoFullPath As String = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\DemoXKYFile")
        ' The application path is joined directly to "App_Data", so it must end with a path
        ' separator.
        Dim XWCGAPRDemoPath As String = $"{physicalApplicationPath}App_Data\xwcg_demo.apr"

        Dim APRparams As String
        Dim APRparamList As New List(Of HelpersAutoprov.PhoneParams.AprParam)


        '       write license wizard values to APR if wanted

        Dim schemeUsesWizard As Boolean = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\WriteLicenseURLswithLicDeregister") = "1"
        ' Writes the Wizard2 entries only when the scheme sets WriteLicenseURLswithLicDeregister
        ' to "1".
        If schemeUsesWizard Then

            Dim Enabled, Enabled2 As Boolean
            Dim WizardEnabled As Boolean
            Dim ForceLicenseURLs As Boolean
            Dim UseOnlyHttpRequests As Boolean
            Dim Config As String
            Dim ForceLicenseURLsList As String

            ' Enabled and Config start as False and empty and are passed to
            ' SetLicenseWizardValues. Whatever values they hold afterwards become the two Wizard2
            ' entries, with Enabled written as 1 or 0.
            Enabled2 = True
            Enabled = False
            Config = ""

            WizardEnabled = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\Enabled") = "1"
            UseOnlyHttpRequests = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\UseOnlyHttpRequests") = "1"
            ForceLicenseURLs = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\ForceLicenseURLs") = "1"
            ForceLicenseURLsList = HelpersAutoprov.PhoneParams.GetAprParamValue(schemeParams, "\CompilerValue\License\Wizard\ForceLicenseURLsList")
            HelpersAutoprov.Software.SetLicenseWizardValues(Enabled, Config, Enabled2, autoprovURL, schemeGUID, WizardEnabled, UseOnlyHttpRequests, ForceLicenseURLs, ForceLicenseURLsList)

            APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\Wizard2\Enabled", IIf(Enabled, 1, 0)))
            APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\Wizard2\Config", Config))
        End If

        ' Customer number and activation ID are added only when non-empty. They go to every
        ' template stage below.
        If customerNumber > "" Then APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\CustomerNumber", customerNumber))
        If licenseKey > "" Then APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\ActivationID", licenseKey))


        ' First stage: the dedicated demo template receives only the wizard, customer and
        ' activation entries, with no demo flag or dates.
        If APRXKY_DemoFullPath > "" AndAlso HelpersObnorelPublic.InOut.FileIsAccessible(APRXKY_DemoFullPath) Then
            APRparams = HelpersAutoprov.PhoneParams.SerializeAprParams(APRparamList)
            APR = HelpersAutoprov.HelpersNinjaTools.GenerateKeyBuffer([error], Nothing, APRXKY_DemoFullPath, APRparams,
                                                                   "")
        End If

        ' Second stage runs only when the first stage was skipped or produced nothing. This also
        ' depends on the APR value the caller passed in, since APR is ByRef and is not cleared
        ' here.
        If APR Is Nothing OrElse APR.Length = 0 Then

            '       check default demo needs
            Dim APRparamListLicense As String

            If APRXKY_fullPath > "" AndAlso HelpersObnorelPublic.InOut.FileIsAccessible(APRXKY_fullPath) Then
                ' Marks the buffer as a demo and writes fixed CreatedAt and TimeBomb values, plus
                ' 365 valid days. The normal template then produces a demo buffer.
                APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\System\IsDemoVersion", "1"))
                APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\CreatedAt", "1899-12-31T00-00-00"))
                APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\TimeBomb", "1899-12-31T00-00-00"))
                APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\License\ValidDays", 365))

                APRparamListLicense = HelpersAutoprov.PhoneParams.SerializeAprParams(APRparamList)
                APR = HelpersAutoprov.HelpersNinjaTools.GenerateKeyBuffer([error], Nothing, APRXKY_fullPath, APRparamListLicense, "")
            End If
        End If

        If APR Is Nothing OrElse APR.Length = 0 Then

            ' Third stage: if the second stage ran but produced nothing, its demo entries remain
            ' in APRparamList and are serialized again here, together with a second IsDemoVersion
            ' entry and the brand ID.
            If XWCGAPRDemoPath > "" AndAlso HelpersObnorelPublic.InOut.FileIsAccessible(XWCGAPRDemoPath) Then
                APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\System\IsDemoVersion", "1"))
                APRparamList.Add(New HelpersAutoprov.PhoneParams.AprParam("\Brand\BrandID", brandID))
                APRparams = HelpersAutoprov.PhoneParams.SerializeAprParams(APRparamList)
                APR = HelpersAutoprov.HelpersNinjaTools.GenerateKeyBuffer([error], Nothing, XWCGAPRDemoPath, APRparams, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the SoftphoneApi XML command that tells the client what to do with the response. It
    ''' is returned as plain OuterXml, or encrypted with the session ID as the key when encrypt is
    ''' True.
    ''' </summary>
    Public Shared Function BuildXmlSoftphoneApi(sessionID As String,
                                                responseType As HelpersLicenseForm.SoftphoneApiResponses,
                                                encrypt As Boolean,
                                                skipResetSettings As Boolean) As String
        Dim m_xmldoc As Xml.XmlDocument
        m_xmldoc = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("SoftphoneApi")

        ' Both nodes are appended under ChildNodes(1) of the document from XmlInitXmlDoc. The
        ' element at that index is the parent for TimeStamp and Command.
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(m_xmldoc, m_xmldoc.ChildNodes(1), "TimeStamp",
                            New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("Value",
                                                               HelpersAutoprov.Formatting.AprDate(DateTime.UtcNow)
                                                               ), "")

        Dim NodeAttributes As New List(Of HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute)
        ' The command value is the enum member's name. For example,
        ' SoftphoneApiResponses.ImportLicense becomes Value="ImportLicense".
        NodeAttributes.Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("Value",
                                                              System.Enum.GetName(
                                                                  GetType(HelpersLicenseForm.SoftphoneApiResponses),
                                                                  responseType)))
        ' SkipResetSettings="1" is added only when requested. When the flag is False the attribute
        ' is left out rather than written as "0".
        If skipResetSettings Then NodeAttributes.Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("SkipResetSettings", "1"))

        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(m_xmldoc, m_xmldoc.ChildNodes(1), "Command", NodeAttributes, "")
        Dim strXmlOriginal As String = m_xmldoc.OuterXml
        Dim strXmlEncrypted As String = strXmlOriginal
        If encrypt Then strXmlEncrypted = HelpersAutoprov.HelpersNinjaTools.EncryptString(strXmlOriginal, sessionID)
        Return strXmlEncrypted
    End Function


    ''' <summary>
    ''' Per-request licensing operations. The field initializers read
    ''' HttpContext.Current.Application and resolve table names when the object is constructed, so
    ''' an instance must be created during a request.
    ''' </summary>
    Public Class DoAction
        Private TrialDays As Integer = 7
        Private pXLicense As AutoprovLibs.ServerLicense.Lic = HttpContext.Current.Application("AppVarName_License")
        Private dbTable_LicenseCodes As String =
            HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes)
        Private dbTable_LicenseCodesPhoneIds As String =
            HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes_phoneids)
        Private dbTable_licenseCodesParams As String =
            HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes_params)

        ''' <summary>
        ''' The key generator is built from the license code, phone ID and parameter table names
        ''' resolved above. The method wrappers below pass their arguments straight through to these
        ''' two helpers.
        ''' </summary>
        Private pHelpersKeysLicense As New AutoprovLibs.v1.KeysLicense(TrialDays,
                                                                       "3800400887653800",
                                                                       dbTable_LicenseCodes,
                                                                       dbTable_LicenseCodesPhoneIds,
                                                                       dbTable_licenseCodesParams)
        Private pHelpersKeysLicenseAutoprovisioning As New AutoprovLibs.v1.KeysLicense.Autoprovisioning()

        Public Sub New(_trialDays As Integer)
            TrialDays = _trialDays
        End Sub

        Public Function GenerateLicenseKey(isJuggler As Boolean, keyDate As Date, isTrialKey As Boolean) As String
            Return pHelpersKeysLicense.GenerateLicenseKey(isJuggler, keyDate, isTrialKey)
        End Function

        Public Function RegisterPhone(activationKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey,
                                      licID As String) _
            As Boolean
            Return pHelpersKeysLicenseAutoprovisioning.RegPhone(activationKey, licID, "", "")
        End Function

        Public Function RegisterPhone(phoneIdGUID As String,
                                      licenseKey As String,
                                      licID As String, setInitiated As Boolean) _
            As Boolean
            Return pHelpersKeysLicenseAutoprovisioning.RegPhone(phoneIdGUID, licenseKey, licID, setInitiated)
        End Function

        Public Function UnregisterPhone(activationKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey,
                                        licID As String) _
            As HelpersAutoprov.Enums.ResponseStatus
            Return pHelpersKeysLicenseAutoprovisioning.UnregisterPhone(activationKey, licID)
        End Function

        Public Function UnregisterPhone(licenseKey As String,
                                        licID As String,
                                        licID_Left As String,
                                        previousLicID As String) _
            As HelpersAutoprov.Enums.ResponseStatus
            Return pHelpersKeysLicenseAutoprovisioning.UnregisterPhone(licenseKey, licID, licID_Left, previousLicID)
        End Function

        Public Function HasBrandLicense(schemeGUID As String,
                                        licID As String,
                                        licID_Left As String,
                                        previousLicID As String) _
            As Boolean
            Return HelpersAutoprov.Queries.Licensing.HasBrandLicense(schemeGUID, licID, licID_Left, previousLicID)
        End Function
        Public Function GetExistingLicenseKey(schemeGUID As String,
                                        licID As String,
                                        licID_Left As String,
                                        previousLidID As String) _
            As String
            Return HelpersAutoprov.Queries.Licensing.GetExistingLicenseKey(schemeGUID, licID, licID_Left, previousLidID)
        End Function

        ''' <summary>
        ''' Overload of GetJugglerKey that also takes the scheme GUID, with an empty string in the
        ''' third position. GenerateKeyAPR uses a different overload without the scheme.
        ''' </summary>
        Public Function GetActivationKey(licenseKey As String,
                                         schemeGUID As String,
                                         licId As String,
                                         licId_Left As String,
                                         previousLicId As String) _
            As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey
            Return pHelpersKeysLicenseAutoprovisioning.GetJugglerKey(licenseKey, schemeGUID, "", licId, licId_Left,
                                                                     previousLicId)
        End Function

        ''' <summary>
        ''' Full activation path. It loads the key, checks that it belongs to the requesting scheme
        ''' or brand, checks and records the machine registration, then builds the buffer. Any
        ''' rejection sets responseStatus and returns early, leaving APR and error unchanged.
        ''' </summary>
        Public Sub GenerateKeyAPR(licenseKey As String,
                                  licenseDate As Date,
                                  regUnregReason As HelpersAutoprov.Enums.RegUnregReason,
                                  enableP2PEncryption As Boolean,
                                  licId As String,
                                  licId_Left As String,
                                  previousLicId As String,
                                  ByRef responseStatus As HelpersAutoprov.Enums.ResponseStatus,
                                  ByRef APR() As Byte,
                                  ByRef [error] As String)

            ' The request parameters are parsed from the current HTTP request with locale 1033.
            ' The scheme, its parameters and the machine IDs used for registration below all come
            ' from this object, not from the licId arguments.
            Dim pRequest As New HelpersLicenseForm.RequestUrlParams(HttpContext.Current.Request, 1033)
            Dim pSchemeParams = pRequest.schemeParams

            Dim activationKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey = pHelpersKeysLicenseAutoprovisioning.GetJugglerKey(licenseKey, licId, licId_Left, previousLicId)

            ' Test keys and non-brand schemes are matched by scheme. The key's SchemeGUID must
            ' equal either the request's scheme GUID or the scheme's ParentTagStr value. Otherwise
            ' the key is rejected.
            If activationKey.IsTestKey Or Not pRequest.scheme.isBrand Then
                If activationKey.SchemeGUID <> pRequest.scheme.GUID And
                   activationKey.SchemeGUID <> HelpersAutoprov.PhoneParams.GetAprParamValue(pRequest.schemeParams, "\CompilerValue\License\Wizard\ParentTagStr") Then
                    responseStatus = HelpersAutoprov.Enums.ResponseStatus.DEMO_ERR_licensekey_scheme
                    Exit Sub
                End If
            Else
                'request is coming from brand scheme
                Dim brandID = -1
                ' Brand schemes are matched by brand ID instead. The scheme's \Brand\BrandID must
                ' be numeric and not negative.
                Dim brandInvInt As String = HelpersAutoprov.PhoneParams.GetAprParamValue(pRequest.schemeParams,
                                                                                         "\Brand\BrandID")
                If IsNumeric(brandInvInt) Then
                    brandID = CType(brandInvInt, Integer)
                Else
                    responseStatus = HelpersAutoprov.Enums.ResponseStatus.BrandID_is_not_an_integer_value
                    Exit Sub
                End If
                If brandID < 0 Then
                    responseStatus = HelpersAutoprov.Enums.ResponseStatus.BrandID_is_0
                    Exit Sub
                End If
                ' Builds the allowed brand IDs from the scheme's own ID plus every numeric entry
                ' of AlternativeBrandIDs. Example: BrandID "12" and alternatives "15;x;20" give
                ' {12, 15, 20}, so a key with brand 20 passes and one with brand 13 fails.
                Dim alternativeBrandIDsStr() As String =
                        Split(HelpersAutoprov.PhoneParams.GetAprParamValue(pSchemeParams,
                                                                           "\CompilerValue\License\Wizard\AlternativeBrandIDs"),
                              ";")
                Dim alternativeBrandIDs As New ArrayList
                alternativeBrandIDs.Add(brandID)
                For Each aBrandID In alternativeBrandIDsStr
                    If IsNumeric(aBrandID) Then
                        alternativeBrandIDs.Add(CType(aBrandID, Integer))
                    End If
                Next

                If Not alternativeBrandIDs.Contains(activationKey.BrandID) Then
                    responseStatus = HelpersAutoprov.Enums.ResponseStatus.DEMO_ERR_licensekey_brandID_is_not_assigned_to_NT4_scheme
                    Exit Sub
                End If
            End If

            ' A key lookup that found nothing yields an empty LicenseKey. This is reported as a
            ' generation failure before any registration is attempted.
            If activationKey.LicenseKey = "" Then
                responseStatus = HelpersAutoprov.Enums.ResponseStatus.KeyFile_Generationprocess_failed
                Exit Sub
            End If

            ' When the scheme sets DontCheckLicenseCount to "1", this flag is passed to
            ' CheckRegisterPhone with the customer, key and machine IDs.
            Dim DontCheckLicenseCount As Boolean = HelpersAutoprov.PhoneParams.GetAprParamValue(pSchemeParams,
                    "\CompilerValue\DontCheckLicenseCount") = "1"

            responseStatus = pHelpersKeysLicenseAutoprovisioning.CheckRegisterPhone(activationKey.CustomerNumber,
                                                                                    activationKey.LicenseKey,
                                                                                    pRequest.LicID,
                                                                                    pRequest.LicID_Left,
                                                                                    pRequest.PreviousLicID,
                                                                                    DontCheckLicenseCount)
            ' Any of these three success codes leads to a log entry with Registered status and
            ' then buffer generation. All other statuses are returned as they are, with no buffer.
            If responseStatus = HelpersAutoprov.Enums.ResponseStatus.SUCCESS_Registrated Or
               responseStatus = HelpersAutoprov.Enums.ResponseStatus.SUCCESS_Registered Or
               responseStatus = HelpersAutoprov.Enums.ResponseStatus.SUCCESS_Updated Then
                Dim sbRet = New Text.StringBuilder
                Queries2.NinjaLicensing.AddLicenseLog(activationKey.LicenseKey, pRequest.LicID,
                                                      pRequest.SoftwareVersion,
                                                      HelpersAutoprov.Enums.PhoneStatus.Registered, regUnregReason,
                                                      sbRet.ToString)
                ' The scheme parameters are passed unchanged. GenarateAPR reads its template
                ' settings from them before building its own entry list.
                GenarateAPR(pRequest.schemeParams, activationKey, licenseDate, enableP2PEncryption, APR, [error])
                ' Downgrades even a successful registration to KeyFile_Generationprocess_failed
                ' when GenarateAPR set an error or returned no bytes. The registration recorded
                ' above is not undone.
                If [error] > "" Or APR Is Nothing OrElse
                   APR.Length = 0 Then responseStatus = HelpersAutoprov.Enums.ResponseStatus.KeyFile_Generationprocess_failed
            End If
        End Sub
    End Class

    Public Class PageTools

        ''' <summary>
        ''' Turns a status into display text. The DescriptionAttribute text is used as a resource
        ''' key, and the enum name is the fallback when there is no attribute, no text, or a "(NOT
        ''' FOUND!)" result. The value must be a defined member, because the field is looked up by
        ''' its name.
        ''' </summary>
        Public Shared Function GetEnumDescription(rm As System.Resources.ResourceManager,
                                                  responseStatus As HelpersAutoprov.Enums.ResponseStatus) As String
            Dim enumStr As String = responseStatus.ToString()
            Dim fi As FieldInfo = responseStatus.GetType().GetField(responseStatus.ToString())

            Dim attributes() As DescriptionAttribute = fi.GetCustomAttributes(GetType(DescriptionAttribute),
                                                                              False)
            If attributes.Length > 0 Then
                enumStr = HelpersAutoprov.Helpers.Resources.GetString(rm, False, attributes(0).Description)
                If enumStr = "" OrElse enumStr.StartsWith("(NOT FOUND!)") Then enumStr = responseStatus.ToString()
            End If

            ' Escapes single and double quotes with a backslash so the text can sit inside a
            ' quoted JavaScript string, as ResponseStatusScript does. The span added next is not
            ' escaped, and its double quotes are harmless inside single quotes.
            enumStr = Replace(enumStr, "'", "\'")
            enumStr = Replace(enumStr, Chr(34), "\" & Chr(34))

            ' Result looks like "<span ...>SUCCESS_Updated</span> " followed by the resolved text.
            ' The code name is shown in small italics before the description.
            enumStr = String.Format("<span style=""font-style:italic; font-size:80%;"">{0}</span> {1}", responseStatus,
                                    enumStr)
            Return enumStr
        End Function

        ''' <summary>Script: the description of every ResponseStatus code and getResponseStatusString(index) that looks one up.</summary>
        Public Shared Function ResponseStatusScript(rm As System.Resources.ResourceManager) As String
            ' Emits one push call per enum value, e.g. "enumResponseStatus.push( { index:3,
            ' desc:'...' } );". The doubled braces produce literal braces in the output.
            Dim js As New Text.StringBuilder
            js.AppendLine("var enumResponseStatus = [];")
            For Each code As Integer In [Enum].GetValues(GetType(HelpersAutoprov.Enums.ResponseStatus))
                js.AppendFormat("enumResponseStatus.push( {{ index:{0}, desc:'{1}' }} );", code, GetEnumDescription(rm, CType(code, HelpersAutoprov.Enums.ResponseStatus)))
                js.AppendLine()
            Next
            js.AppendLine("function getResponseStatusString(index){")
            ' The generated lookup uses jQuery's $.grep, so the page must load jQuery. It returns
            ' the first entry with a matching index, or a fallback message naming the index.
            js.AppendLine(" var result = $.grep(enumResponseStatus, function(e){ return e.index == index });")
            js.AppendLine(" if (result.length == 0) return 'No description found for ResponseStatus index ' + index;")
            js.AppendLine(" else return result[0].desc;")
            js.AppendLine("}")
            Return js.ToString
        End Function
    End Class

    Public Class Response
        ''' <summary>
        ''' Status-only reply. The status is turned into localized text with the "license_ENUMSTR"
        ''' resource and sent through the buffer overload with no buffer, session "0" and no reset
        ''' skipping.
        ''' </summary>
        Public Shared Sub DoResponse(responseStatus As HelpersAutoprov.Enums.ResponseStatus,
                                     lcid As Integer)
            Dim [error] = [Enum].GetName(GetType(HelpersAutoprov.Enums.ResponseStatus), responseStatus)

            [error] = Replace([error], "_", " ")
            Dim rm As System.Resources.ResourceManager = HelpersAutoprov.Helpers.Resources.GetResourceManager(1033, lcid, "")
            [error] = HelpersObnorelPublic.Resources.GetString(rm, "license_ENUMSTR", "", responseStatus, False)
            DoResponse(responseStatus, Nothing, 0, False, [error])
        End Sub

        Public Shared Sub DoResponse(responseStatus As HelpersAutoprov.Enums.ResponseStatus,
                                     APR() As Byte,
                                     sessionID As String,
                                     skipResetSettings As Boolean,
                                     [error] As String)
            ' Serializes the status, optional key buffer and import command as the JSON response.
            ' With no buffer, only Error, ResponseStatus and ResponseStatusString are filled.
            Dim responseSoftphoneAPI As New HelpersLicensing_2015.structures.HandlerResponse.ResponseSoftphoneAPI
            responseSoftphoneAPI.Error = [error]
            responseSoftphoneAPI.ResponseStatus = responseStatus
            responseSoftphoneAPI.ResponseStatusString = [Enum].GetName(GetType(HelpersAutoprov.Enums.ResponseStatus),
                                                                        responseStatus)

            ' A buffer is sent as Base64 together with an encrypted ImportLicense command keyed by
            ' the session ID. Its size is logged.
            If Not APR Is Nothing AndAlso APR.Length > 0 Then
                responseSoftphoneAPI.LicenseKey = Convert.ToBase64String(APR, Base64FormattingOptions.None)
                responseSoftphoneAPI.SoftphoneAPI = BuildXmlSoftphoneApi(sessionID,
                                                                         HelpersLicenseForm.SoftphoneApiResponses.
                                                                             ImportLicense, True, skipResetSettings)
                HelpersAutoprov.Log.Licensing("APR length: " & HelpersObnorelPublic.Common.GetFileSize(APR.Length, False), "")
            End If

            HelpersObnorelPublic.json.ResponseJSonObject(responseSoftphoneAPI)
        End Sub

        ''' <summary>
        ''' Reply for the cloud licensing flow. Instead of a raw buffer, LicenseKey carries the
        ''' license state as encrypted Base64 XML built from the request and the key's data. The
        ''' ImportLicense command skips resetting settings when the request came from the license
        ''' splash window.
        ''' </summary>
        Public Shared Sub DoResponse(responseStatus As HelpersAutoprov.Enums.ResponseStatus,
                                     pRequest As HelpersLicenseForm.RequestUrlParams,
                                     softphoneLicense As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey,
                                     actionType As AutoprovLibs.v2017.Cloud.Response_Licensing.License.ActionType,
                                     registered As Boolean,
                                     [error] As String)
            ' The locale is fixed at 1031 here, whatever the request's language is.
            Dim incParams As New AutoprovLibs.v2017.Cloud.IncomingParams.Licensing
            incParams.BrandID = softphoneLicense.BrandID
            incParams.CustomerNumber = softphoneLicense.CustomerNumber
            incParams.LCID = 1031
            incParams.LicenseKey = softphoneLicense.LicenseKey
            incParams.MachineID = pRequest.LicID
            incParams.PrevMachineID = pRequest.PreviousLicID
            incParams.ParentWindow = pRequest.Window
            incParams.SchemeGUID = softphoneLicense.SchemeGUID
            incParams.SessionID = pRequest.SessionID

            Dim responseStructure As AutoprovLibs.v2017.Cloud.Response_Licensing.License _
                    = AutoprovLibs.v2017.Cloud.Tools.InitResponseLicense(incParams)
            With responseStructure
                ' License details are copied only for a registered machine. An unregistered reply
                ' keeps whatever InitResponseLicense set for them.
                If registered Then
                    .CustomerNumber = softphoneLicense.CustomerNumber
                    .LicenseKey = softphoneLicense.LicenseKey
                    .IsTrial = softphoneLicense.IsTestKey
                    .IsActive = softphoneLicense.IsActive
                    .ValidUntil = softphoneLicense.ValidUntil

                    .InvoiceNumber = softphoneLicense.InvoiceNumber
                    ' A key with no license date reports the fixed default date instead.
                    ' TrialRequestedOn gets the license date only for test keys and the same
                    ' default for others.
                    .LicenseDate = IIf(softphoneLicense.LicenseDate = Nothing, New Date(1899, 12, 31),
                                       softphoneLicense.LicenseDate)
                    .LicenseKey = softphoneLicense.LicenseKey
                    .TrialRequestedOn = IIf(softphoneLicense.IsTestKey, softphoneLicense.LicenseDate,
                                            New Date(1899, 12, 31))
                End If

                ' Exactly one success flag is set for the three listed action types. Any other
                ' action type leaves all three as InitResponseLicense set them.
                Select Case actionType
                    Case AutoprovLibs.v2017.Cloud.Response_Licensing.License.ActionType.Registration
                        .ActionRegistrationSuccess = True
                    Case AutoprovLibs.v2017.Cloud.Response_Licensing.License.ActionType.Unregistration
                        .ActionUnregistrationSuccess = True
                    Case AutoprovLibs.v2017.Cloud.Response_Licensing.License.ActionType.CheckLicense
                        .ActionLicenseCheckSuccess = True
                End Select
            End With
            ' Called after ValidUntil and the other fields are assigned, so the expiry days are
            ' derived from the values filled in above.
            AutoprovLibs.v2017.Cloud.Tools.SetExpiryDays(responseStructure)


            ' Only phone IDs with Registered status are counted. Example: three IDs with one
            ' unregistered gives RegisteredPhones 2.
            Dim Phones As List(Of AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) =
                    softphoneLicense.PhoneIDs.FindAll(
                        Function(x) x.PhoneStatus = HelpersAutoprov.Enums.PhoneStatus.Registered)

            responseStructure.NumberOfLicenses = softphoneLicense.LicenseCounterOrig
            responseStructure.RegisteredPhones = Phones.Count
            responseStructure.Registered = registered
            ' The second argument is the inverse of registered, so an unregistered machine asks
            ' GetSDKFunctionality for the reduced set.
            responseStructure.SDKLicensedFunctionality =
                    AutoprovLibs.v2017.Cloud.Tools.GetSDKFunctionality(pRequest.libParams, Not registered)

            Dim startedBySplash As Boolean = pRequest.Window = HelpersLicenseForm.ParentWindow.TfrmLicenseSplash

            Dim responseSoftphoneAPI As New HelpersLicensing_2015.structures.HandlerResponse.ResponseSoftphoneAPI
            responseSoftphoneAPI.Error = [error]
            responseSoftphoneAPI.ResponseStatus = responseStatus
            responseSoftphoneAPI.ResponseStatusString = [Enum].GetName(GetType(HelpersAutoprov.Enums.ResponseStatus),
                                                                        responseStatus)

            ' BuildXML gets the cloud request data and the completed response structure and
            ' returns them as encrypted Base64, which the client imports as its license.
            responseSoftphoneAPI.LicenseKey = AutoprovLibs.v2017.Cloud.Tools.BuildXML(Nothing,
                                                                                      AutoprovLibs.v2017.Cloud.Enums.
                                                                                          RequestType._License,
                                                                                      pRequest.cloudRequestData,
                                                                                      responseStructure,
                                                                                      AutoprovLibs.v2017.Cloud.Enums.
                                                                                          XmlOutputFormat.EncryptedBase64)
            responseSoftphoneAPI.SoftphoneAPI = BuildXmlSoftphoneApi(pRequest.SessionID,
                                                                     HelpersLicenseForm.SoftphoneApiResponses.
                                                                         ImportLicense, True,
                                                                     startedBySplash)
            responseSoftphoneAPI.UriReplaced = pRequest.UriReplaced
            HelpersObnorelPublic.json.ResponseJSonObject(responseSoftphoneAPI)
        End Sub
    End Class
End Class
