Imports System.Configuration
Imports System.Data
Imports System.Reflection
Imports MySqlConnector

Namespace AutoprovLibs
    ''' <summary>
    ''' The libraries' own queries on the site's database (connection string "autoprov"). Values
    ''' are bound in order to the placeholders @p0, @p1, ...
    ''' </summary>
    Friend NotInheritable Class Sql

        ''' <summary>
        ''' Each call opens and closes its own connection, so consecutive calls share no
        ''' transaction, and a failure in one leaves earlier writes in place.
        ''' </summary>
        Private Shared Function Run(Of T)(text As String, values() As Object, action As Func(Of MySqlCommand, T)) As T
            Using conn As New MySqlConnection(ConfigurationManager.ConnectionStrings("autoprov").ConnectionString)
                conn.Open()
                Using cmd As New MySqlCommand(text, conn)
                    ' The placeholder for a value is its index: in Execute("... WHERE GUID=@p1",
                    ' a, b), b is bound to @p1.
                    For i As Integer = 0 To values.Length - 1
                        Dim v As Object = values(i)
                        ' Enum values are bound as their Integer number, so a status enum is
                        ' stored as 0, 1, 2 and so on, not by name.
                        If v IsNot Nothing AndAlso v.GetType().IsEnum Then v = CInt(v)
                        ' Nothing is bound as DBNull, which matches no row in an "=" comparison.
                        cmd.Parameters.AddWithValue("@p" & i, If(v, DBNull.Value))
                    Next
                    ' The action runs while the connection is still open. Whatever it returns must
                    ' be fully read before Run returns, as the DataTable filled by the adapter is.
                    Return action(cmd)
                End Using
            End Using
        End Function

        Friend Shared Function Table(text As String, ParamArray values() As Object) As DataTable
            Return Run(text, values, Function(cmd)
                                         Dim dt As New DataTable
                                         Using da As New MySqlDataAdapter(cmd)
                                             da.Fill(dt)
                                         End Using
                                         Return dt
                                     End Function)
        End Function

        Friend Shared Function Execute(text As String, ParamArray values() As Object) As Integer
            Return Run(text, values, Function(cmd) cmd.ExecuteNonQuery())
        End Function

        ''' <summary>Rows as objects: each column sets the property or field of the same name.</summary>
        Friend Shared Function List(Of T As New)(text As String, ParamArray values() As Object) As List(Of T)
            ' Each row is mapped into a fresh T. No rows gives an empty list, not Nothing.
            Return Table(text, values).Rows.Cast(Of DataRow)().Select(Function(r) Fill(New T, r)).ToList()
        End Function

        Friend Shared Function First(Of T As New)(text As String, ParamArray values() As Object) As T
            ' When no row matches, a new T with its default values is returned, so callers test a
            ' key field instead of testing for Nothing.
            Return If(List(Of T)(text, values).FirstOrDefault(), New T)
        End Function

        Friend Shared Function Fill(Of T)(obj As T, row As DataRow) As T
            If row Is Nothing Then Return obj
            ' Public instance properties and fields are filled. Read-only properties are skipped
            ' because their type resolves to Nothing.
            For Each m As MemberInfo In GetType(T).GetMembers(BindingFlags.Public Or BindingFlags.Instance)
                Dim p = TryCast(m, PropertyInfo), f = TryCast(m, FieldInfo)
                Dim type As Type = If(p IsNot Nothing, If(p.CanWrite, p.PropertyType, Nothing), f?.FieldType)
                ' DataColumnCollection.Contains ignores case, so column "licensekey" fills
                ' property LicenseKey. A NULL column leaves the member at the value New T gave it.
                If type Is Nothing OrElse Not row.Table.Columns.Contains(m.Name) OrElse IsDBNull(row(m.Name)) Then Continue For
                Dim v As Object = row(m.Name)
                ' Enum members take the column's number through CInt. Other members go through
                ' Convert.ChangeType, so a tinyint 1 becomes True for a Boolean.
                v = If(type.IsEnum, [Enum].ToObject(type, CInt(v)), Convert.ChangeType(v, type))
                If p IsNot Nothing Then p.SetValue(obj, v) Else f.SetValue(obj, v)
            Next
            Return obj
        End Function
    End Class
End Namespace
