Imports Microsoft.VisualBasic
Imports System.Xml
Imports HelpersObnorelPublic
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Configuration
Imports Newtonsoft.Json
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

''' <summary>
''' Holds the web phone API's data shapes, table names, query-string request handler and the writers
''' that send results back as JavaScript or JSON text.
''' </summary>
Public Class Global_WebPhoneAPI

#Region "Structures"

#Region "DB"

    ''' <summary>
    ''' Container for two groups of shapes: database row shapes under DB, and the objects that
    ''' Response serializes back to the client.
    ''' </summary>
    Public Class Structures

        Public Class DB

            ''' <summary>
            ''' Row shape of the users table. The settings field holds XML text, which the
            ''' audio-save branch reads with paths under root/sip/System.
            ''' </summary>
            Public Class WebPhoneAPI_User

                Public Property GUID As String

                Public Property isActive As Boolean

                Public Property firstname As String

                Public Property lastname As String

                Public Property email As String

                Public Property username As String

                Public Property password As String

                Public Property settings As String

            End Class

            ''' <summary>
            ''' Row shape of the buddies table. RegisterTimer is overwritten by get_settings with a
            ''' value packed from the two timer columns.
            ''' </summary>
            Public Class WebPhoneAPI_UserBuddies

                Public Property GUID As String

                Public Property UserGUID As String

                Public Property Enabled As Boolean

                Public Property UniqueIDOfAccount As String

                Public Property BuddyIdentifier As String

                Public Property Description As String

                Public Property PresenceType As Integer

                Public Property BLFRegisterTimer As Integer

                Public Property PresenceRegisterTimer As Integer

                Public Property RegisterTimer As Integer

            End Class

            Public Class WebPhoneAPI_UserLog

                Public Property GUID As String

                Public Property UserGUID As String

                Public Property LoginDate As DateTime

            End Class

        End Class

        ''' <summary>
        ''' Objects passed to the JSON writers. Their property names become the JSON keys.
        ''' </summary>
        Public Class Response

            ''' <summary>
            ''' Login reply. Settings is blanked by the handler when the user is inactive.
            ''' </summary>
            Public Class User

                Public Property GUID As String

                Public Property isActive As Boolean

                Public Property settings As String

                Public Property buddies As List(Of Global_WebPhoneAPI.Structures.DB.WebPhoneAPI_UserBuddies)

            End Class

            Public Class SaveSettings

                Public Property saved As Boolean

            End Class

        End Class

    End Class

#End Region

#End Region

#Region "Enums"

#End Region

#Region "Constants"

    ''' <summary>
    ''' Table names passed as the first argument to every SQL2 call in the handler.
    ''' </summary>
    Public Class DB_Tables

        Public Const web_phone_api_users As String = "web_phone_api_users"

        Public Const web_phone_api_users_buddies As String = "web_phone_api_users_buddies"

        Public Const web_phone_api_user_logs As String = "web_phone_api_user_logs"

    End Class

#End Region

    Public Class Handler

        ''' <summary>
        ''' Reads the query string of the current request and branches on "type". Any other type
        ''' value, or missing credentials in get_settings, ends the method without writing a
        ''' response body.
        ''' </summary>
        Public Shared Sub HandleRequest()

            Dim context As HttpContext = HttpContext.Current
            Dim CoreRequestType As String = context.Request.QueryString("type")
            Dim username As String = context.Request.QueryString("u")
            Dim password As String = context.Request.QueryString("p")

            Dim guid As String = context.Request.QueryString("guid")
            Dim settings As String = context.Request.QueryString("settings")

            ' Holds the script variable name used only by the save_settings_audio reply.
            Dim responseObjectName As String = context.Request.QueryString("retObj")

            ' Merges the audio device and volume elements from the posted settings XML into the
            ' user's stored settings XML, then saves the result.
            If CoreRequestType = "save_settings_audio" Then

                Dim xmlDocUser As XmlDocument = Nothing
                Dim xmlDocSettings As XmlDocument = Nothing

                ' Doubling single quotes keeps the GUID inside the SQL string literal. A missing
                ' guid becomes an empty string first, so Replace is never called on Nothing.
                Dim userSettings As String = SQL2.SELECT_SCALAR_FROM_TABLE(DB_Tables.web_phone_api_users, "settings", String.Format("GUID='{0}'", If(guid, "").Replace("'", "''")), GetType(String))

                ' VB string comparison treats Nothing as an empty string, so a null or empty
                ' stored value skips parsing and leaves xmlDocUser as Nothing.
                If userSettings > "" Then
                    Try
                        xmlDocUser = New XmlDocument
                        xmlDocUser.LoadXml(userSettings)
                    Catch ex As Exception
                        ' A parse failure is swallowed; the Nothing document then makes the merge
                        ' below skip.
                        xmlDocUser = Nothing
                    End Try
                End If

                If settings > "" Then

                    ' Decodes the value once more, on top of the decoding ASP.NET already applies
                    ' to query-string values.
                    settings = System.Web.HttpUtility.UrlDecode(settings)
                    xmlDocSettings = New XmlDocument
                    Try
                        xmlDocSettings.LoadXml(settings)
                    Catch ex As Exception
                        xmlDocSettings = Nothing
                    End Try

                End If


                ' The merge runs only when both documents parsed. Otherwise the stored document is
                ' saved back unchanged.
                If xmlDocUser IsNot Nothing And xmlDocSettings IsNot Nothing Then

                    ' Parent element that receives any audio element the stored document lacks.
                    Dim nodeRoot As XmlNode = xmlDocUser.SelectSingleNode("root/sip/System")
                    Dim nodeUserInputAudioDeviceName As XmlNode = xmlDocUser.SelectSingleNode("root/sip/System/InputAudioDeviceName")
                    Dim nodeUserOutputAudioDeviceName As XmlNode = xmlDocUser.SelectSingleNode("root/sip/System/OutputAudioDeviceName")
                    Dim nodeUserAuxOutputAudioDeviceName As XmlNode = xmlDocUser.SelectSingleNode("root/sip/System/AuxOutputAudioDeviceName")
                    Dim nodeUserRingtoneAudioDeviceName As XmlNode = xmlDocUser.SelectSingleNode("root/sip/System/RingtoneAudioDeviceName")

                    Dim nodeUserTargetVolumeSettings As XmlNode = xmlDocUser.SelectSingleNode("root/sip/System/TargetVolumeSettings")

                    Dim nodeSettingsInputAudioDeviceName As XmlNode = xmlDocSettings.SelectSingleNode("root/sip/System/InputAudioDeviceName")
                    Dim nodeSettingsOutputAudioDeviceName As XmlNode = xmlDocSettings.SelectSingleNode("root/sip/System/OutputAudioDeviceName")
                    Dim nodeSettingsAuxOutputAudioDeviceName As XmlNode = xmlDocSettings.SelectSingleNode("root/sip/System/AuxOutputAudioDeviceName")
                    Dim nodeSettingsRingtoneAudioDeviceName As XmlNode = xmlDocSettings.SelectSingleNode("root/sip/System/RingtoneAudioDeviceName")

                    Dim nodeSettingsTargetVolumeSettings As XmlNode = xmlDocSettings.SelectSingleNode("root/sip/System/TargetVolumeSettings")

                    ' Each of the five blocks follows the same rule. If the posted XML has the
                    ' element, the stored copy's InnerXml is replaced, or a new element is
                    ' appended under System when there is no stored copy. For example, posted
                    ' InputAudioDeviceName "Mic A" over stored "Mic B" leaves "Mic A". An element
                    ' absent from the posted XML leaves the stored value untouched.
                    If nodeSettingsInputAudioDeviceName IsNot Nothing Then
                        If nodeUserInputAudioDeviceName IsNot Nothing Then
                            nodeUserInputAudioDeviceName.InnerXml = nodeSettingsInputAudioDeviceName.InnerXml
                        Else
                            Dim newElement As XmlElement = xmlDocUser.CreateElement("InputAudioDeviceName")
                            newElement.InnerXml = nodeSettingsInputAudioDeviceName.InnerXml
                            nodeRoot.AppendChild(newElement)
                        End If
                    End If
                    If nodeSettingsOutputAudioDeviceName IsNot Nothing Then
                        If nodeUserOutputAudioDeviceName IsNot Nothing Then
                            nodeUserOutputAudioDeviceName.InnerXml = nodeSettingsOutputAudioDeviceName.InnerXml
                        Else
                            Dim newElement As XmlElement = xmlDocUser.CreateElement("OutputAudioDeviceName")
                            newElement.InnerXml = nodeSettingsOutputAudioDeviceName.InnerXml
                            nodeRoot.AppendChild(newElement)
                        End If
                    End If
                    If nodeSettingsAuxOutputAudioDeviceName IsNot Nothing Then
                        If nodeUserAuxOutputAudioDeviceName IsNot Nothing Then
                            nodeUserAuxOutputAudioDeviceName.InnerXml = nodeSettingsAuxOutputAudioDeviceName.InnerXml
                        Else
                            Dim newElement As XmlElement = xmlDocUser.CreateElement("AuxOutputAudioDeviceName")
                            newElement.InnerXml = nodeSettingsAuxOutputAudioDeviceName.InnerXml
                            nodeRoot.AppendChild(newElement)
                        End If
                    End If
                    If nodeSettingsRingtoneAudioDeviceName IsNot Nothing Then
                        If nodeUserRingtoneAudioDeviceName IsNot Nothing Then
                            nodeUserRingtoneAudioDeviceName.InnerXml = nodeSettingsRingtoneAudioDeviceName.InnerXml
                        Else
                            Dim newElement As XmlElement = xmlDocUser.CreateElement("RingtoneAudioDeviceName")
                            newElement.InnerXml = nodeSettingsRingtoneAudioDeviceName.InnerXml
                            nodeRoot.AppendChild(newElement)
                        End If
                    End If

                    ' InnerXml is copied rather than text, so any nested child elements of the
                    ' volume settings carry over whole.
                    If nodeSettingsTargetVolumeSettings IsNot Nothing Then
                        If nodeUserTargetVolumeSettings IsNot Nothing Then
                            nodeUserTargetVolumeSettings.InnerXml = nodeSettingsTargetVolumeSettings.InnerXml
                        Else
                            Dim newElement As XmlElement = xmlDocUser.CreateElement("TargetVolumeSettings")
                            newElement.InnerXml = nodeSettingsTargetVolumeSettings.InnerXml
                            nodeRoot.AppendChild(newElement)
                        End If
                    End If

                End If


                ' Only the stored document, merged or not, is written back. The posted XML is
                ' never saved as-is, so other stored elements survive.
                settings = HelpersObnorelPublic.XML.Converts.IndentXML(xmlDocUser)

                Dim save_settings_result As Boolean



                Dim user_fvp As New List(Of SQL2.FieldValue)
                user_fvp.Add(New HelpersObnorelPublic.SQL2.FieldValue("settings", settings))

                ' Updates the row whose GUID column matches the request's guid, writing only the
                ' settings column.
                save_settings_result = SQL2.SaveRow(DB_Tables.web_phone_api_users, user_fvp, "GUID", guid, False)
                Dim result As New Global_WebPhoneAPI.Structures.Response.SaveSettings With {
                    .saved = save_settings_result
                    }

                ' The reply is a script assignment named by retObj, carrying whether SaveRow
                ' succeeded.
                Global_WebPhoneAPI.ResponseJSONPObject(result, responseObjectName)

            ElseIf CoreRequestType = "get_settings" Then

                ' Both credentials must be non-empty. Otherwise no query runs and no body is
                ' written.
                If username > "" And password > "" Then

                    Dim q As New ArrayList
                    q.Add(String.Format("username='{0}'", username.Replace("'", "''")))
                    q.Add(String.Format("password='{0}'", password.Replace("'", "''")))

                    ' Joins the two escaped conditions with AND, so both username and password
                    ' must match the same row.
                    Dim dbUserWhere As String = Common.ArrayToString(q, " AND ")
                    Dim dataRow As DataRow = SQL2.SELECT_ROW_FROM_TABLE(DB_Tables.web_phone_api_users, dbUserWhere, True)
                    Dim dbUser As Global_WebPhoneAPI.Structures.DB.WebPhoneAPI_User = HelpersObnorelPublic.Data.DataRowToGeneric(Of Global_WebPhoneAPI.Structures.DB.WebPhoneAPI_User)(dataRow)

                    Dim userBuddies As New List(Of Global_WebPhoneAPI.Structures.DB.WebPhoneAPI_UserBuddies)
                    ' Buddies are queried only when the mapped user has a GUID. Otherwise an empty
                    ' list is returned.
                    If Not String.IsNullOrEmpty(dbUser.GUID) Then
                        ' The GUID here comes from the database row, not from the request.
                        dbUserWhere = String.Format("UserGUID='{0}' AND Enabled=1", dbUser.GUID)
                        ' Only buddies flagged Enabled=1 are returned.
                        Dim dataTable As DataTable = SQL2.SELECT_FROM_TABLE(DB_Tables.web_phone_api_users_buddies, dbUserWhere, "")
                        userBuddies = HelpersObnorelPublic.Data.DataTableToList(Of Global_WebPhoneAPI.Structures.DB.WebPhoneAPI_UserBuddies)(dataTable)
                        ' Packs two timers into one integer: BLFRegisterTimer in the low 15 bits
                        ' and PresenceRegisterTimer shifted left by 15. For example, BLF 60 and
                        ' presence 30 give 60 + 30*32768 = 983100.
                        userBuddies.ForEach(Sub(x) x.RegisterTimer = x.BLFRegisterTimer + (x.PresenceRegisterTimer << 15))
                    End If

                    'response result
                    'response result
                    'response result

                    Dim result As New Global_WebPhoneAPI.Structures.Response.User With {
                        .GUID = dbUser.GUID,
                        .isActive = dbUser.isActive,
                        .settings = IIf(dbUser.isActive, dbUser.settings, ""),
                        .buddies = userBuddies
                    }

                    ' Unlike the save branch, this reply is bare JSON with no variable wrapper.
                    ' For an inactive user the settings value is an empty string.
                    Global_WebPhoneAPI.ResponseJSONPObject_XXX(result)

                End If

            End If


        End Sub


    End Class

#Region "Response"

    ''' <summary>
    ''' Accepts a name whose first character is a letter, letter-number, underscore or $, and whose
    ''' remaining characters may also be combining marks, decimal digits or connector punctuation.
    ''' "cfg_1" passes, while "1cfg", "a.b" and an empty name fail.
    ''' </summary>
    Private Shared Function IsScriptIdentifier(name As String) As Boolean
        Return Not String.IsNullOrEmpty(name) AndAlso Regex.IsMatch(name, "^[\p{L}\p{Nl}_$][\p{L}\p{Nl}\p{Mn}\p{Mc}\p{Nd}\p{Pc}_$]*$")
    End Function

    ''' <summary>
    ''' Writes the object as a JavaScript variable assignment and ends the response. Response.End
    ''' stops further page processing, so nothing after the call in the handler runs.
    ''' </summary>
    Public Shared Sub ResponseJSONPObject(obj As Object, returnObjectName As String)

        ' A name failing the identifier check gets an empty 400 reply, so the name never reaches
        ' the script text.
        If Not IsScriptIdentifier(returnObjectName) Then
            With HttpContext.Current.Response
                .Clear()
                .StatusCode = 400
                .[End]()
            End With
            Return
        End If

        ' With retObj "saveRes" and saved true, this produces var saveRes = {"saved":true};
        Dim json As String = String.Format("var {0} = {1};", returnObjectName, JsonConvert.SerializeObject(obj, Newtonsoft.Json.Formatting.None))

        With HttpContext.Current.Response
            .Clear()
            .Charset = "utf-8"
            .ContentType = "text/javascript"
            .Write(json)
            .[End]()
        End With


    End Sub

    ''' <summary>
    ''' Writes the object as bare, unindented JSON with a text/javascript content type, then ends
    ''' the response.
    ''' </summary>
    Public Shared Sub ResponseJSONPObject_XXX(obj As Object)

        Dim json As String = JsonConvert.SerializeObject(obj, Newtonsoft.Json.Formatting.None)

        With HttpContext.Current.Response
            .Clear()
            .Charset = "utf-8"
            .ContentType = "text/javascript"
            .Write(json)
            .[End]()
        End With


    End Sub

#End Region

End Class
