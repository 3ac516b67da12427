Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Namespace AutoprovLibs.v2017

    ''' <summary>The XML protocol of the SDK clients ("MIA"): requests, answers and their encryption.</summary>
    Public Class Cloud
        ''' <summary>The key that the SDK clients and this server share for the encrypted answers.</summary>
        Public Const AES_Encryption_SDK_INTERN_KEY As String = "c2f07a9e4b6d4183a5e1d8b39f62c7a4"

        ''' <summary>
        ''' BuildXML writes requestType.ToString() into the RequestType attribute, so clients
        ''' receive these member names, not their numbers. Renaming a member changes the answer
        ''' document.
        ''' </summary>
        Public Class Enums
            Public Enum RequestType
                NotSet = 0
                LicenseUpdate = 12050
                WFTB_CP = 12051
                LicenseCheck = 12052
                _License = 12053
                __POLLING = 12054
                Autoconfig = 21666
            End Enum
            ''' <summary>
            ''' BuildXML compares the format against Zip, NinjaOneFile and EncryptedBase64 in turn.
            ''' Default, or any value outside the list, leaves the XML text unchanged.
            ''' </summary>
            Public Enum XmlOutputFormat
                [Default] = 0
                Zip = 1
                EncryptedBase64 = 2
                NinjaOneFile = 3
            End Enum
        End Class

        ''' <summary>AES-256-CBC with the SHA-256 of the key string; the text is Base64 of IV and cipher.</summary>
        Public Class AESCrypto
            ''' <summary>
            ''' The key string is hashed with SHA-256, giving 32 bytes and so an AES-256 key. A
            ''' Nothing key is hashed as the empty string. The IV is not set here, so Encryption
            ''' gets the fresh IV that Aes.Create makes. The mode and padding keep the Aes defaults,
            ''' CBC and PKCS7.
            ''' </summary>
            Private Shared Function Create(key As String) As Aes
                Dim a As Aes = Aes.Create()
                Using sha = SHA256.Create()
                    a.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(If(key, "")))
                End Using
                Return a
            End Function

            Public Class Encryption
                Public Shared Function String2String(text As String, key As String) As String
                    ' The IV is placed in front of the cipher bytes, so Decryption can split it
                    ' off again. Worked size: a 5-byte text pads to one 16-byte block, plus the
                    ' 16-byte IV gives 32 bytes, or 44 Base64 characters. An empty or Nothing text
                    ' also gives 44, because padding adds a full block.
                    Using a As Aes = Create(key), enc = a.CreateEncryptor()
                        Dim data As Byte() = Encoding.UTF8.GetBytes(If(text, ""))
                        Return Convert.ToBase64String(a.IV.Concat(enc.TransformFinalBlock(data, 0, data.Length)).ToArray())
                    End Using
                End Function
            End Class

            Public Class Decryption
                ''' <summary>The plain text, or "[error] " and the reason when the text can't be decrypted with the key.</summary>
                Public Shared Function String2String(text As String, key As String) As String
                    ' Every failure is turned into a returned string rather than thrown: bad
                    ' Base64, fewer than 16 bytes, a wrong key or bad padding. Callers must check
                    ' for the "[error] " prefix.
                    Try
                        Dim raw As Byte() = Convert.FromBase64String(If(text, ""))
                        Using a As Aes = Create(key)
                            ' The first 16 bytes are the IV, matching the layout Encryption
                            ' writes. With a shorter input, the IV setter rejects the short array
                            ' and the Catch answers.
                            a.IV = raw.Take(16).ToArray()
                            Using dec = a.CreateDecryptor()
                                ' The cipher starts at offset 16 and runs to the end, so its
                                ' length is the total minus the IV.
                                Return Encoding.UTF8.GetString(dec.TransformFinalBlock(raw, 16, raw.Length - 16))
                            End Using
                        End Using
                    Catch ex As System.Exception
                        Return "[error] " & ex.Message
                    End Try
                End Function
            End Class
        End Class

        ''' <summary>
        ''' Inside Cloud this class hides System.Exception, which is why Decryption's Catch names
        ''' System.Exception in full. BuildXML writes Code and Message as the code and message
        ''' attributes of each Exception element.
        ''' </summary>
        Public Class Exception
            Public Property Code As Integer
            Public Property Message As String
        End Class

        ''' <summary>
        ''' BuildXML serializes this object, as passed in, into the answer next to the response.
        ''' ParseRequestData rewrites LicenseKey and LangCode in place beforehand.
        ''' </summary>
        Public Class IncomingParams
            ''' <summary>The parameters of a licence request, sent as Name=Value pairs.</summary>
            Public Class Licensing
                Public Property SessionID As String
                Public Property BrandID As Integer
                Public Property PartnerID As Integer
                Public Property LangCode As Integer
                Public Property LCID As Integer
                Public Property SchemeGUID As String
                Public Property LicenseKey As String
                Public Property CustomerNumber As String
                Public Property PhoneState As Integer
                Public Property BuildNumber As String
                Public Property MachineID As String
                Public Property PrevMachineID As String
                Public Property SDKIsInDemoMode As Boolean
                Public Property SoftwareVersion As String
                Public Property LocalPCUsername As String
                Public Property LocalIP As String
                Public Property LocalUserIPAddress As String
                Public Property ParentWindow As String
            End Class
        End Class

        ''' <summary>The query of a licence page's cloud request (requ, schemeguid, enabletraces, data), as SET_UriReplaced writes it.</summary>
        Public Class Request
            Public Property requ As String
            Public Property SchemeGUID As String
            Public Property EnableTraces As String
            Public Property IsInternalRealod As String
            Public Property Data As String
        End Class

        ''' <summary>
        ''' Params starts as an empty list, so a new answer serializes without a Nothing check.
        ''' </summary>
        Public Class Response_Autoconfig
            Public Class Autoconfig
                Public Class Param
                    Public Property Name As String
                    Public Property Value As String
                End Class
                Public Property Params As New List(Of Param)
            End Class
        End Class

        Public Class Response_Licensing
            Public Class License
                ''' <summary>The action answered; the handlers' names of an action are the registration or unregistration it does.</summary>
                Public Enum ActionType
                    NotSet = 0
                    Registration
                    Unregistration
                    CheckLicense
                    RequestNewTrial = Registration
                    register = Registration
                    UnregisterPhone = Unregistration
                    unregister_remote = Unregistration
                End Enum
                ''' <summary>
                ''' InitResponseLicense fills the identity fields from the request and sets the
                ''' three dates to NoDate. SetExpiryDays derives the Expiry fields from ValidUntil.
                ''' </summary>
                Public Property BrandID As Integer
                Public Property SchemeGUID As String
                Public Property MachineID As String
                Public Property CustomerNumber As String
                Public Property InvoiceNumber As String
                Public Property LicenseKey As String
                Public Property IsTrial As Boolean
                Public Property IsActive As Boolean
                Public Property LicenseDate As Date
                Public Property ValidUntil As Date
                Public Property TrialRequestedOn As Date
                Public Property ExpiryDays As Integer
                Public Property ExpiryHours As Integer
                Public Property ExpiryMinutes As Integer
                Public Property Registered As Boolean
                Public Property RegisteredPhones As Integer
                Public Property NumberOfLicenses As Integer
                Public Property SDKLicensedFunctionality As String
                Public Property ActionRegistrationSuccess As Boolean
                Public Property ActionUnregistrationSuccess As Boolean
                Public Property ActionLicenseCheckSuccess As Boolean
            End Class
        End Class

        Public Class Response_Polling
            Public Class Polling
                Public Property Command As String
                Public Property TimeStamp As String
                Public Property LicenseDate As String
            End Class
        End Class

        Public Class Tools
            ''' <summary>
            ''' Stands for "no date" in answers. SetExpiryDays treats any year up to 1899 as a key
            ''' without end. That also covers an unset Date, whose year is 1.
            ''' </summary>
            Private Shared ReadOnly NoDate As New Date(1899, 12, 31)

            ''' <summary>
            ''' The answer document: &lt;Cloud_Provisioning RequestType&gt; with the exceptions, the
            ''' request's parameters and the answer object. Default gives the XML text, NinjaOneFile
            ''' its Base64, EncryptedBase64 the text encrypted with the SDK key, Zip gzipped bytes.
            ''' </summary>
            Public Shared Function BuildXML(exceptions As List(Of Exception), requestType As Enums.RequestType, request As IncomingParams.Licensing,
                                            response As Object, format As Enums.XmlOutputFormat) As Object
                ' Passes asBytes False, so the text formats come back as String. Zip still returns
                ' a Byte array.
                Return BuildXML(exceptions, requestType, request, response, False, format)
            End Function

            ''' <summary>As above; asBytes gives the text forms as UTF-8 bytes.</summary>
            Public Shared Function BuildXML(exceptions As List(Of Exception), requestType As Enums.RequestType, request As IncomingParams.Licensing,
                                            response As Object, asBytes As Boolean, format As Enums.XmlOutputFormat) As Object
                Dim doc As New XmlDocument
                doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
                Dim root As XmlElement = doc.AppendChild(doc.CreateElement("Cloud_Provisioning"))
                root.SetAttribute("RequestType", requestType.ToString())
                ' Local time without a zone offset, to the second.
                root.SetAttribute("TimeStamp", Now.ToString("yyyy-MM-ddTHH:mm:ss"))
                ' The Exceptions element is always written, empty when the list is empty or
                ' Nothing.
                Dim exNode As XmlNode = root.AppendChild(doc.CreateElement("Exceptions"))
                For Each e As Exception In If(exceptions, New List(Of Exception))
                    Dim n As XmlElement = exNode.AppendChild(doc.CreateElement("Exception"))
                    n.SetAttribute("code", CStr(e.Code))
                    n.SetAttribute("message", e.Message)
                Next
                ' The request and the response are each serialized with their runtime type into a
                ' separate document, then imported under the root. Either may be Nothing and is
                ' then left out. The empty namespace set keeps xmlns declarations off the imported
                ' elements.
                For Each o As Object In {request, response}
                    If o Is Nothing Then Continue For
                    Dim part As New XmlDocument
                    ' The writer must be closed by End Using before DocumentElement is read, since
                    ' the navigator's writer only adds its nodes to the document on close.
                    Using w As XmlWriter = part.CreateNavigator().AppendChild()
                        Call New XmlSerializer(o.GetType()).Serialize(w, o, New XmlSerializerNamespaces({XmlQualifiedName.Empty}))
                    End Using
                    root.AppendChild(doc.ImportNode(part.DocumentElement, True))
                Next
                ' The gzip stream is closed before ToArray so the last block and trailer are in
                ' the buffer. MemoryStream.ToArray still works after that close. This branch
                ' ignores asBytes.
                If format = Enums.XmlOutputFormat.Zip Then
                    Using ms As New IO.MemoryStream
                        Using gz As New GZipStream(ms, CompressionMode.Compress)
                            Dim data As Byte() = Encoding.UTF8.GetBytes(doc.OuterXml)
                            gz.Write(data, 0, data.Length)
                        End Using
                        Return ms.ToArray()
                    End Using
                End If
                ' OuterXml holds the declaration and no indentation.
                Dim text As String = doc.OuterXml
                ' Base64 of the UTF-8 bytes of the XML text, unencrypted.
                If format = Enums.XmlOutputFormat.NinjaOneFile Then text = Convert.ToBase64String(Encoding.UTF8.GetBytes(text))
                ' The result is Base64 of IV plus cipher, made with the shared SDK key. Clients
                ' reverse it with Decryption and the same key.
                If format = Enums.XmlOutputFormat.EncryptedBase64 Then text = AESCrypto.Encryption.String2String(text, AES_Encryption_SDK_INTERN_KEY)
                ' CObj gives both branches the type Object. Without it, If would need a common
                ' type for a Byte array and a String.
                Return If(asBytes, CObj(Encoding.UTF8.GetBytes(text)), text)
            End Function

            ''' <summary>Tidies parsed request parameters: the clear licence key, and LangCode from LCID when missing.</summary>
            Public Shared Sub ParseRequestData(request As IncomingParams.Licensing)
                ' The key is replaced in the request itself, so this must run before
                ' InitResponseLicense, which copies request.LicenseKey into the answer.
                request.LicenseKey = v1.JugglerLicenser.GetClearCode(request.LicenseKey)
                ' A LangCode of 0 counts as missing. For example, LCID 7 with LangCode 0 leaves
                ' LangCode 7.
                If request.LangCode = 0 Then request.LangCode = request.LCID
            End Sub

            ''' <summary>A licence answer for the request, with no licence in it yet.</summary>
            Public Shared Function InitResponseLicense(request As IncomingParams.Licensing) As Response_Licensing.License
                ' Booleans stay False and counts stay 0 until the caller fills them. The dates
                ' show as NoDate in the serialized answer instead of the year-1 default.
                Return New Response_Licensing.License With {.BrandID = request.BrandID, .SchemeGUID = request.SchemeGUID, .MachineID = request.MachineID,
                    .CustomerNumber = request.CustomerNumber, .LicenseKey = request.LicenseKey, .LicenseDate = NoDate, .ValidUntil = NoDate, .TrialRequestedOn = NoDate}
            End Function

            ''' <summary>The days, hours and minutes left until ValidUntil (none for a key without end).</summary>
            Public Shared Sub SetExpiryDays(license As Response_Licensing.License)
                ' Example: ValidUntil 2 days, 5 hours, 30 minutes and 20 seconds ahead gives 2, 5
                ' and 30, and the seconds are dropped. A date already past or NoDate gives all
                ' zeros.
                Dim left As TimeSpan = If(license.ValidUntil.Year > 1899 AndAlso license.ValidUntil > Now, license.ValidUntil - Now, TimeSpan.Zero)
                license.ExpiryDays = left.Days
                license.ExpiryHours = left.Hours
                license.ExpiryMinutes = left.Minutes
            End Sub

            ''' <summary>The SDK functions licensed to the scheme: its library parameter, or the demo set for a demo.</summary>
            Public Shared Function GetSDKFunctionality(libParams As v2.libParams, isDemo As Boolean) As String
                ' libParams.Value takes the scheme's value before the base value. It gives an
                ' empty string when neither has the parameter.
                Return libParams.Value(If(isDemo, "\CompilerValue\MiaSDK\DemoFunctionality", "\CompilerValue\MiaSDK\LicensedFunctionality"))
            End Function

            Public Shared Function GetSDKFunctionality(schemeGUID As String, isDemo As Boolean) As String
                ' An unknown scheme, or a profile without LibParams, falls back to an empty
                ' libParams, so the answer is an empty string.
                Dim profile As v2.Structures.AutoprovProfile = HelpersAutoprov.Profiles.GetProfile(schemeGUID)
                Return GetSDKFunctionality(If(profile?.LibParams, New v2.libParams), isDemo)
            End Function
        End Class
    End Class
End Namespace

Namespace AutoprovLibs.v2017.Structures
    Public Class LicenseCheckYoda
        Public Property SchemeGUID As String
        Public Property LicenseKey As String
        Public Property LICID As String
        Public Property PreviousLICID As String
        Public Property ValidationDone As Boolean
        Public Property PhoneStatus As Integer
        Public Property ValidateStatus As Integer
        Public Property UnregReason As Integer
        Public Property StrDecrypted As Boolean
        Public Property VersionID As String
        Public Property LocalIP As String
        Public Property WinUser As String
        Public Property User As String
    End Class
End Namespace
