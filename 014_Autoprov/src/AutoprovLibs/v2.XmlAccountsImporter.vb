Imports System.IO
Imports System.Xml
Imports AutoprovLibs.v2.Structures
Imports Tables = AutoprovConsts.dbTables

Namespace AutoprovLibs.v2
    ''' <summary>
    ''' Imports the agents of a CRM accounts XML (Provisioning/Tasks/Task/Agents/Agent, values as
    ''' attributes or child elements, SIP accounts in SipAccounts/SipAccount) as accounts, keyed by
    ''' CRMAgentGUID, with their credentials; those of Index 0 are the account row's own too.
    ''' </summary>
    Public Class XmlAccountsImporter
        ''' <summary>
        ''' Reads length bytes of the request into memory and parses them before writing anything.
        ''' Any exception, from parsing or from a statement, ends the whole import at that point and
        ''' becomes one InternalServerError entry. Statements already executed are not undone by
        ''' this method.
        ''' </summary>
        Public Shared Function Import(request As Stream, length As Integer) As XmlAccountsImporter_Response
            Dim response As New XmlAccountsImporter_Response
            Try
                ' With XmlResolver set to Nothing, external entities and DTDs are not fetched
                ' while the document loads.
                Dim doc As New XmlDocument With {.XmlResolver = Nothing}
                doc.Load(New MemoryStream(HelpersObnorelPublic.InOut.StreamToByteArray(request, length)))
                Dim accounts As String = HelpersAutoprov.DB.GetTableName(Tables.NinjaAccounts)
                Dim credentials As String = HelpersAutoprov.DB.GetTableName(Tables.NinjaAccountCredentials)
                For Each agent As XmlNode In doc.SelectNodes("/Provisioning/Tasks/Task/Agents/Agent")
                    Dim guid As String = Value(agent, "CRMAgentGUID")
                    ' REPLACE INTO swaps any row with the same key for this one, so unlisted
                    ' columns such as the credential ones lose their old values until the Index 0
                    ' update below. Only "1" maps to True for active; a FirstName of X with no
                    ' LastName gives "X" after Trim; PcInfo joins the criteria and auth with "|",
                    ' and gives "|" when both are missing.
                    Sql.Execute(String.Format("REPLACE INTO {0} (GUID, SchemeGUID, GroupGUID, active, Description, IntUsername, IntPassword, CostUnit, PcInfo) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)", accounts),
                                guid, Value(agent, "SchemeGUID"), Value(agent, "GroupGUID"), Value(agent, "Active") = "1", (Value(agent, "FirstName") & " " & Value(agent, "LastName")).Trim(),
                                Value(agent, "IntUsername"), Value(agent, "IntPassword"), Value(agent, "CostUnit"), Value(agent, "PCProvisioningCriteria") & "|" & Value(agent, "PCProvisioningAuth"))
                    ' Clearing the agent's credentials first makes a re-import replace the set
                    ' instead of adding duplicates.
                    Sql.Execute(String.Format("DELETE FROM {0} WHERE AccountGUID=@p0", credentials), guid)
                    For Each sip As XmlNode In agent.SelectNodes("SipAccounts/SipAccount")
                        ' A missing or non-numeric Index makes CInt throw, which aborts the
                        ' import.
                        Dim index As Integer = CInt(Value(sip, "Index"))
                        Sql.Execute(String.Format("INSERT INTO {0} (GUID, AccountGUID, CredentialsIndex, DisplayName, Username, AuthUsername, Password) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", credentials),
                                    System.Guid.NewGuid().ToString("N"), guid, index, Value(sip, "DisplayName"), Value(sip, "Username"), Value(sip, "AuthUsername"), Value(sip, "Password"))
                        ' If several SipAccounts have Index 0, the values of the last one end up
                        ' on the account row.
                        If index = 0 Then
                            Sql.Execute(String.Format("UPDATE {0} SET DisplayName=@p1, Username=@p2, AuthUsername=@p3, Password=@p4 WHERE GUID=@p0", accounts),
                                        guid, Value(sip, "DisplayName"), Value(sip, "Username"), Value(sip, "AuthUsername"), Value(sip, "Password"))
                        End If
                    Next
                Next
            Catch ex As Exception
                response.Exceptions.Add(New XmlAccountsImporter_Response.Exception With {.ExceptionType = XmlAccountsImporter_Response.ExType.InternalServerError, .ExceptionMessage = ex.Message})
            End Try
            Return response
        End Function

        Private Shared Function Value(node As XmlNode, name As String) As String
            ' An attribute wins over a child element of the same name; node(name) finds the first
            ' such child, and a value found in neither place reads as an empty string.
            Return If(node.Attributes(name)?.Value, If(node(name)?.InnerText, ""))
        End Function
    End Class
End Namespace
