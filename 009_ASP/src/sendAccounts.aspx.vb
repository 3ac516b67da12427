Imports System.Net
Imports System.Text
Imports HelpersObnorelPublic
Imports System.Xml
Imports AutoprovLibs

Partial Public Class dev_xmlAccountsImporter_sendAccounts
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' This scheme identifier is copied unchanged into every agent, in both the attribute-based and
    ''' the element-based sets.
    ''' </summary>
    Const pSchemeGUID As String = "31c08fb1f2e0486fb5cd811923d9e04a"
    Const pGroupGUID As String = ""
    Const pActive = 1
    Const pCostUnit As String = "cent"

    Public Shared Function GetApplicationRootAbsolutePath() As String
        Dim _relativePath As String = VirtualPathUtility.ToAbsolute("~/")
        Dim _uri As System.Uri = System.Web.HttpContext.Current.Request.Url
        Dim _authority As String = _uri.GetLeftPart(UriPartial.Authority)
        Dim _result As String = _authority & _relativePath
        Return _result
    End Function

    ''' <summary>
    ''' Generates agentsCount random agents with two SIP accounts each, with all their data held in
    ''' attributes, and saves the document to disk; nothing is sent. The first-name and last-name
    ''' tables are read once at the start and sampled for each agent, so each table needs at least
    ''' one row.
    ''' </summary>
    Private Sub CreateSet_Linear(agentsCount As Integer)
        Dim ff As IList(Of dbFirstname) = HelpersObnorelPublic.Data.DataTableToList(Of dbFirstname)(HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE("_temp_first", "", ""))
        Dim ll As IList(Of dbLastname) = HelpersObnorelPublic.Data.DataTableToList(Of dbLastname)(HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE("_temp_last", "", ""))
        Dim d As System.Xml.XmlDocument = XML.XmlBuilder.XmlInitXmlDoc("Provisioning")
        ' Tasks is attached to the document's second child node (index 1), so the node layout that
        ' XmlInitXmlDoc produces decides where it goes.
        Dim xmlTasks As XmlNode = XML.XmlBuilder.XmlAppendNode(d, d.ChildNodes(1), "Tasks", "")
        Dim _rootAttributes As New List(Of XML.XmlBuilder.XmlNodeAttribute)
        _rootAttributes.Add(New XML.XmlBuilder.XmlNodeAttribute("Type", 3011))
        _rootAttributes.Add(New XML.XmlBuilder.XmlNodeAttribute("Description", "Insert accounts"))
        Dim xmltask As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmlTasks, "Task", _rootAttributes, "")
        Dim xmlAgents As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmltask, "Agents", "")
        ' Agents are numbered from 1. With agentsCount 0 or less the loop does not run and an
        ' empty Agents element is saved.
        For iAgent As Integer = 1 To agentsCount
            ' Names are picked separately for each agent, so first and last names repeat across a
            ' large set, while the usr_ and PC- values stay unique.
            Dim _firstIndex As Integer = Common.GetRandomNumber(0, ff.Count - 1)
            Dim _lastIndex As Integer = Common.GetRandomNumber(0, ll.Count - 1)
            Dim _agentguid As String = Common.NewGUID(32)
            Dim _authtoken As String = Common.NewGUID(16)
            Dim _pc_criteria As Integer = Common.GetRandomNumber(0, 5)
            ' The 0000 format pads to at least four digits: agent 7 gives "PC-0007" and
            ' "usr_0007", and agent 12345 gives "PC-12345".
            Dim _pc_auth As String = String.Format("PC-{0:0000}", iAgent)
            Dim _intusername As String = String.Format("usr_{0:0000}", iAgent)
            Dim _intpassword As String = Common.NewGUID(12)
            Dim _attrList As New List(Of XML.XmlBuilder.XmlNodeAttribute)
            With _attrList
                ' Now is read once per agent, so timestamps within one set can differ by seconds.
                ' T is not a format specifier, so it is copied literally.
                .Add(New XML.XmlBuilder.XmlNodeAttribute("LastModification", Format(Now, "yyyy-MM-ddTHH:mm:ss")))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("SchemeGUID", pSchemeGUID))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("GroupGUID", pGroupGUID))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("Active", pActive))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("CRMAgentGUID", _agentguid))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("CRMSecurityToken", _authtoken))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("FirstName", ff(_firstIndex).Firstname))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("LastName", ll(_lastIndex).Lastname))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("PCProvisioningCriteria", _pc_criteria))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("PCProvisioningAuth", _pc_auth))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("IntUsername", _intusername))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("IntPassword", _intpassword))
                .Add(New XML.XmlBuilder.XmlNodeAttribute("CostUnit", pCostUnit))
            End With
            Dim xmlAgent As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmlAgents, "Agent", _attrList, "")
            Dim xmlSipAccounts As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "SipAccounts", "")
            ' Each agent gets two accounts. Index is zero-based, while the name suffixes are
            ' one-based.
            For iAccount As Integer = 0 To 1
                ' For agent usr_0007 and iAccount 0 this gives "usr_0007_disp_01", with matching
                ' _name_01 and _auth_01 values.
                Dim _sipDisplayName = String.Format("{0}_disp_{1:00}", _intusername, iAccount + 1)
                Dim _sipUsername = String.Format("{0}_name_{1:00}", _intusername, iAccount + 1)
                Dim _sipAuthName = String.Format("{0}_auth_{1:00}", _intusername, iAccount + 1)
                Dim _sipPassword = Common.NewGUID(12)
                Dim _attrListSipAccount As New List(Of XML.XmlBuilder.XmlNodeAttribute)
                With _attrListSipAccount
                    .Add(New XML.XmlBuilder.XmlNodeAttribute("Index", iAccount))
                    .Add(New XML.XmlBuilder.XmlNodeAttribute("DisplayName", _sipDisplayName))
                    .Add(New XML.XmlBuilder.XmlNodeAttribute("Username", _sipUsername))
                    .Add(New XML.XmlBuilder.XmlNodeAttribute("AuthUsername", _sipAuthName))
                    .Add(New XML.XmlBuilder.XmlNodeAttribute("Password", _sipPassword))
                End With
                Dim xmlSipAccount As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmlSipAccounts, "SipAccount", _attrListSipAccount, "")
            Next
        Next
        ' Saves under the application root, with the LOG_REQUESTS_FILE_PATH setting placed
        ' directly after "~/", so the setting needs its own trailing slash to act as a folder.
        ' With count 50 the name ends in "_50.xml". Two runs with the same count in the same
        ' second map to the same file, and the later save replaces the earlier one.
        d.Save(Server.MapPath(String.Format("~/{0}data_{1:yyyyMMdd_HHmmss}_{2}.xml", System.Configuration.ConfigurationManager.AppSettings("LOG_REQUESTS_FILE_PATH"), Now, agentsCount)))
    End Sub
    ''' <summary>
    ''' Same generation as CreateSet_Linear, but every value becomes a child element instead of an
    ''' attribute. The timestamp element is named LastModified, and each agent gets four SIP
    ''' accounts (Index 0 to 3) instead of two.
    ''' </summary>
    Private Sub CreateSet_Tree(agentsCount As Integer)
        Dim ff As IList(Of dbFirstname) = HelpersObnorelPublic.Data.DataTableToList(Of dbFirstname)(HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE("_temp_first", "", ""))
        Dim ll As IList(Of dbLastname) = HelpersObnorelPublic.Data.DataTableToList(Of dbLastname)(HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE("_temp_last", "", ""))
        Dim d As System.Xml.XmlDocument = XML.XmlBuilder.XmlInitXmlDoc("Provisioning")
        Dim xmlTasks As XmlNode = XML.XmlBuilder.XmlAppendNode(d, d.ChildNodes(1), "Tasks", "")
        Dim _rootAttributes As New List(Of XML.XmlBuilder.XmlNodeAttribute)
        _rootAttributes.Add(New XML.XmlBuilder.XmlNodeAttribute("Type", 3011))
        _rootAttributes.Add(New XML.XmlBuilder.XmlNodeAttribute("Description", "Insert accounts"))
        Dim xmltask As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmlTasks, "Task", _rootAttributes, "")
        Dim xmlAgents As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmltask, "Agents", "")
        For iAgent As Integer = 1 To agentsCount
            Dim _firstIndex As Integer = Common.GetRandomNumber(0, ff.Count - 1)
            Dim _lastIndex As Integer = Common.GetRandomNumber(0, ll.Count - 1)
            Dim _agentguid As String = Common.NewGUID(32)
            Dim _authtoken As String = Common.NewGUID(16)
            Dim _pc_criteria As Integer = Common.GetRandomNumber(0, 5)
            Dim _pc_auth As String = String.Format("PC-{0:0000}", iAgent)
            Dim _intusername As String = String.Format("usr_{0:0000}", iAgent)
            Dim _intpassword As String = Common.NewGUID(12)
            Dim xmlAgent As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmlAgents, "Agent", "")
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "LastModified", Format(Now, "yyyy-MM-ddTHH:mm:ss"))
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "SchemeGUID", pSchemeGUID)
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "GroupGUID", pGroupGUID)
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "Active", pActive)
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "CRMAgentGUID", _agentguid)
            ' The CDATA wrapper is passed to XmlAppendNode as plain text; whether it ends up as a
            ' CDATA section or as escaped text depends on that helper.
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "CRMSecurityToken", String.Format("<![CDATA[{0}]]>", _authtoken))
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "FirstName", ff(_firstIndex).Firstname)
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "LastName", ll(_lastIndex).Lastname)
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "PCProvisioningCriteria", _pc_criteria)
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "PCProvisioningAuth", _pc_auth)
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "IntUsername", _intusername)
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "IntPassword", String.Format("<![CDATA[{0}]]>", _intpassword))
            XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "CostUnit", pCostUnit)
            Dim xmlSipAccounts As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmlAgent, "SipAccounts", "")
            For iAccount As Integer = 0 To 3
                Dim _sipDisplayName = String.Format("{0}_disp_{1:00}", _intusername, iAccount + 1)
                Dim _sipUsername = String.Format("{0}_name_{1:00}", _intusername, iAccount + 1)
                Dim _sipAuthName = String.Format("{0}_auth_{1:00}", _intusername, iAccount + 1)
                Dim _sipPassword = Common.NewGUID(12)
                Dim xmlSipAccount As XmlNode = XML.XmlBuilder.XmlAppendNode(d, xmlSipAccounts, "SipAccount", "")
                XML.XmlBuilder.XmlAppendNode(d, xmlSipAccount, "Index", iAccount)
                XML.XmlBuilder.XmlAppendNode(d, xmlSipAccount, "DisplayName", _sipDisplayName)
                XML.XmlBuilder.XmlAppendNode(d, xmlSipAccount, "Username", _sipUsername)
                XML.XmlBuilder.XmlAppendNode(d, xmlSipAccount, "AuthUsername", _sipAuthName)
                XML.XmlBuilder.XmlAppendNode(d, xmlSipAccount, "Password", String.Format("<![CDATA[{0}]]>", _sipPassword))
            Next
        Next
        d.Save(Server.MapPath(String.Format("~/{0}data_{1:yyyyMMdd_HHmmss}_{2}.xml", System.Configuration.ConfigurationManager.AppSettings("LOG_REQUESTS_FILE_PATH"), Now, agentsCount)))
    End Sub
    ''' <summary>
    ''' Chooses a developer action from the do query parameter. The values are mutually exclusive,
    ''' so at most one branch runs per request.
    ''' </summary>
    Private Sub dev_xmlAccountsImporter_sendAccounts_Init(sender As Object, e As EventArgs) Handles Me.Init

        If Request.QueryString("do") = "create_set_tree" Then
            Dim count As Integer = 1000
            ' TryParse writes 0 into count when the parameter is missing or not an integer, so
            ' such a request produces a set with no agents.
            Integer.TryParse(Request.QueryString("count"), count)
            CreateSet_Tree(count)
        End If
        If Request.QueryString("do") = "create_set_linear" Then
            Dim count As Integer = 1000
            Integer.TryParse(Request.QueryString("count"), count)
            CreateSet_Linear(count)
        End If

        If Request.QueryString("do") = "get_serv_vars" Then
            Response.Write(HTTP.GetServerVariables(HTTP.ServerVariablesOutputFormat.PlainText))
            Exit Sub
        End If

        If Request.QueryString("do") = "get_path" Then
            Dim sb As New StringBuilder
            With Request.ServerVariables
                'ProtocolPrefix
                sb.Append(IIf(.Item("HTTPS") = "on", "https://", "http://"))
                'ServerName
                sb.Append(IIf(.Item("LOCAL_ADDR") = "::1", "localhost", .Item("LOCAL_ADDR")))
                'AppModuleName
                sb.Append(.Item("PATH_INFO"))
            End With
            Response.Write("serviceURI: " & sb.ToString & "<br>")
            Dim serviceURI As String = sb.ToString
            ' Cuts the path after its last slash, so services.aspx is addressed in the same folder
            ' as this page, unlike SendRequest, which uses the application root.
            serviceURI = serviceURI.Substring(0, serviceURI.LastIndexOf("/")) & "/services.aspx?import_crm_accounts"
            Response.Write("serviceURI: " & serviceURI & "<br>")
            ' With start 1, count -1 and CompareMethod.Text, Replace substitutes every occurrence
            ' regardless of case.
            serviceURI = Replace(serviceURI, "ninjaautoprovwebservice", "ninjaautoprov", 1, -1, CompareMethod.Text)
            Response.Write("serviceURI: " & serviceURI & "<br>")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Posts each non-empty uploaded file in turn. Each response overwrites lit_xml.Text, so after
    ''' several files only the last result is shown.
    ''' </summary>
    Private Sub btn_send_Click(sender As Object, e As EventArgs) Handles btn_send.Click

        Dim files = Request.Files
        For Each key As String In files.AllKeys
            If files(key).ContentLength > 0 Then
                Dim filename As String = files(key).FileName
                Dim filesize As Integer = files(key).ContentLength
                Dim stream As IO.Stream = files(key).InputStream
                Dim b As Byte() = InOut.StreamToByteArray(stream, filesize)

                SendRequest(b)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Matches the RemoteCertificateValidationCallback signature and accepts a server certificate
    ''' only when the SSL policy check reported no errors.
    ''' </summary>
    Public Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Posts the uploaded bytes to services.aspx?import_crm_accounts under the application root. It
    ''' then shows the reply, or an error document built locally, in lit_xml as indented,
    ''' HTML-encoded XML.
    ''' </summary>
    Private Sub SendRequest(xmlBytes As Byte())
        Dim xmlResp As New System.Xml.XmlDocument()
        ' With no resolver set, loading the reply does not fetch external DTDs or entities.
        xmlResp.XmlResolver = Nothing

        Dim serviceURI As String = String.Format("{0}services.aspx?import_crm_accounts", GetApplicationRootAbsolutePath())
        Dim WebReq As System.Net.WebRequest = System.Net.WebRequest.Create(serviceURI.ToString)
        WebReq.Method = "POST"
        WebReq.ContentType = "application/xml"
        ' ContentLength must be set before GetRequestStream is called, and exactly that many bytes
        ' are written.
        WebReq.ContentLength = xmlBytes.Length

        Dim requestStream As System.IO.Stream = WebReq.GetRequestStream()
        requestStream.Write(xmlBytes, 0, xmlBytes.Length)
        requestStream.Flush()
        requestStream.Close()

        Dim webResponse As System.Net.WebResponse = Nothing
        Try
            ' For HTTP error statuses GetResponse throws a WebException, which is handled below;
            ' other exception types pass out of the click handler.
            webResponse = WebReq.GetResponse()
        Catch wex As WebException
            ' Walks the InnerException chain, so the message shown is the innermost one.
            Dim _inex As Exception = wex
            Dim lastErrorText As String = ""
            Do While _inex IsNot Nothing
                lastErrorText = _inex.Message
                _inex = _inex.InnerException
            Loop

            ' Wraps that message in the same response structure the service returns, marked
            ' InternalServerError, so the page shows both cases the same way.
            Dim r As New AutoprovLibs.v2.Structures.XmlAccountsImporter_Response()
            r.Exceptions = New List(Of AutoprovLibs.v2.Structures.XmlAccountsImporter_Response.Exception)
            r.Exceptions.Add(New AutoprovLibs.v2.Structures.XmlAccountsImporter_Response.Exception With {
                             .ExceptionType = AutoprovLibs.v2.Structures.XmlAccountsImporter_Response.ExType.InternalServerError,
                             .ExceptionMessage = lastErrorText
                         })
            Dim respXml As XmlDocument = HelpersObnorelPublic.Data.GenericToXML(Of AutoprovLibs.v2.Structures.XmlAccountsImporter_Response)(r, "")
            ' Reloading from OuterXml puts the serialized structure into xmlResp, the document
            ' that IndentXML formats.
            xmlResp.LoadXml(respXml.OuterXml)
            ' HtmlEncode makes the browser show the XML as text instead of treating it as markup.
            lit_xml.Text = Server.HtmlEncode(XML.Converts.IndentXML(xmlResp))

            Exit Sub

        End Try
        If webResponse Is Nothing Then
            Exit Sub
        End If
        ' Reads exactly the number of bytes given by the response's Content-Length header, so the
        ' reply must declare its length.
        Dim responseStream As System.IO.Stream = webResponse.GetResponseStream
        Dim reader As New System.IO.BinaryReader(responseStream)
        'Read the length of the information the server is passing.
        Dim intLength As Integer = Convert.ToInt32(webResponse.ContentLength)
        'Create your array.
        Dim xmlRespBytes = reader.ReadBytes(intLength)
        webResponse.Close()
        ' LoadXml throws if the reply is not well-formed XML, and in that case lit_xml is left
        ' unchanged.
        Dim xmlRespString As String = InOut.ByteArrayToString(xmlRespBytes)
        xmlResp.LoadXml(xmlRespString)
        lit_xml.Text = Server.HtmlEncode(XML.Converts.IndentXML(xmlResp))

    End Sub

#Region "Structures"
    ''' <summary>
    ''' These are the row types for DataTableToList. The generators read only the single name
    ''' property of each.
    ''' </summary>
    Public Class dbFirstname
        Public Property Firstname As String
    End Class
    Public Class dbLastname
        Public Property Lastname As String
    End Class

#End Region
End Class
