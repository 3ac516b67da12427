Imports System.Web
Imports AutoprovConsts
Imports AutoprovLibs.v2.Structures

Namespace HelpersAutoprov.Profiles
    Public Module SchemeProfiles
        Private Const CacheName As String = "AppVarName_Profiles"
        Private ReadOnly profileParamsTypes As ParamsTypes() = {ParamsTypes.ServerType, ParamsTypes.OriginalType, ParamsTypes.CompilerParam}

        ''' <summary>
        ''' The profile of each scheme row: the scheme with its active parameter rows of the server,
        ''' scheme and compiler types, merged in that order.
        ''' </summary>
        Public Function GetAllProfiles(dtSchemes As DataTable, dtParams As DataTable) As List(Of AutoprovProfile)
            Dim order = Function(row As DataRow) Array.IndexOf(profileParamsTypes, CType(CInt(row("paramsType")), ParamsTypes))
            Return dtSchemes.Rows.Cast(Of DataRow)().Select(
                Function(scheme)
                    Dim rows As DataRow() = dtParams.Rows.Cast(Of DataRow)().
                        Where(Function(p) Convert.ToString(p("SchemeGUID")) = Convert.ToString(scheme("GUID")) AndAlso CBool(p("active")) AndAlso order(p) >= 0).
                        OrderBy(order).ToArray()
                    Dim params As List(Of PhoneParams.AprParam) = PhoneParams.GetDbAprParams(rows)
                    Return New AutoprovProfile With {
                        .Scheme = New AutoprovLibs.v2.Structures.DB.Scheme(scheme),
                        .AprParams = params,
                        .LibParams = New AutoprovLibs.v2.libParams(params.Select(Function(p) New AutoprovLibs.v2.Structures.DB.AprValue With {.Name = p.Name, .Value = p.Value}).ToList())}
                End Function).ToList()
        End Function

        ''' <summary>The profile of the scheme from Application("AppVarName_Profiles"), loaded again once when it is not there; Nothing for an unknown scheme.</summary>
        Public Function GetProfile(schemeGUID As String) As AutoprovProfile
            Dim find = Function() TryCast(HttpContext.Current.Application(CacheName), List(Of AutoprovProfile))?.Find(Function(p) String.Equals(p.Scheme.GUID, schemeGUID, StringComparison.OrdinalIgnoreCase))
            Dim profile As AutoprovProfile = find()
            If profile Is Nothing Then
                Application.SetApplicationGlobalVariable(CacheName, True)
                profile = find()
            End If
            Return profile
        End Function
    End Module
End Namespace

Namespace HelpersAutoprov.Application
    Public Module ApplicationState
        ''' <summary>Loads the profiles of all schemes into Application(name); when reload is False only if it holds none.</summary>
        Public Sub SetApplicationGlobalVariable(name As String, reload As Boolean)
            Dim app As HttpApplicationState = HttpContext.Current.Application
            If reload OrElse app(name) Is Nothing Then
                app(name) = Profiles.GetAllProfiles(AutoprovLibs.Sql.Table("SELECT * FROM " & DB.GetTableName(dbTables.NinjaSchemes) & " WHERE Deleted=0"),
                                                    AutoprovLibs.Sql.Table("SELECT * FROM " & DB.GetTableName(dbTables.NinjaParams) & " WHERE Deleted=0"))
            End If
        End Sub
    End Module
End Namespace
