Imports System.Data
Imports System.Text
Imports MySqlConnector
Imports ObnorelPublic.MySQL.Access

Namespace HelpersObnorelPublic
    ''' <summary>
    ''' Database access on MariaDB. SQL given as text runs as it is; rows written from values bind them as
    ''' parameters under backtick-quoted names. Reads throw on a database error, writes answer False.
    ''' </summary>
    Public Class SQL2

        Public Enum dbTypes
            MySql
            OleDb
            SQLite
        End Enum

        ''' <summary>
        ''' NONE leaves ORDER BY out in SELECT_FROM_TABLE; ASC and DESC are written after the field
        ''' under their own names.
        ''' </summary>
        Public Enum OrderBY
            ASC
            DESC
            NONE
        End Enum

        ''' <summary>
        ''' A column name with its value, as the write methods take them; the name is quoted as an
        ''' identifier and the value is bound as a parameter.
        ''' </summary>
        Public Class FieldValue
            Public Property Name As String
            Public Property Value As Object

            Public Sub New(name As String, value As Object)
                Me.Name = name
                Me.Value = value
            End Sub
        End Class

        ''' <summary>
        ''' MySql is answered in every case.
        ''' </summary>
        Public Shared Function GetDbType() As dbTypes
            Return dbTypes.MySql
        End Function

        Public Shared Function DbIsAccessible() As Boolean
            Try
                ' Opening a connection through Connector shows that the server answers; any
                ' exception gives False.
                Using Connector.Open()
                    Return True
                End Using
            Catch
                Return False
            End Try
        End Function

#Region "SQL as text"

        Public Shared Function ExecuteCommand(sql As Object) As Boolean
            ' True when ExecuteNonQuery reports a count of 0 or more; a MySqlException becomes
            ' False in Write.
            Return Write(Function(conn) Connector.Command(conn, sql.ToString()).ExecuteNonQuery() > -1)
        End Function

        ''' <summary>The first value of the first row, Nothing for none or NULL.</summary>
        Public Shared Function GetScalar(sql As Object) As Object
            ' Unlike the writes, reads catch nothing, so a database error reaches the caller.
            Using conn = Connector.Open()
                Dim value As Object = Connector.Command(conn, sql.ToString()).ExecuteScalar()
                ' ExecuteScalar gives Nothing when there is no row and DBNull for a NULL value;
                ' both come back as Nothing.
                Return If(IsDBNull(value), Nothing, value)
            End Using
        End Function

        Public Shared Function GetDataTable(sql As Object) As DataTable
            Return Fill(sql.ToString(), Nothing)
        End Function

        Public Shared Function GetDataRow(sql As Object) As DataRow
            Return FirstRow(GetDataTable(sql))
        End Function

        ''' <summary>The values of the first column.</summary>
        Public Shared Function GetArrayList(sql As Object) As ArrayList
            ' r(0) keeps DBNull values as they are; an empty result gives an empty ArrayList.
            Return New ArrayList(GetDataTable(sql).Rows.Cast(Of DataRow)().Select(Function(r) r(0)).ToArray())
        End Function

#End Region

#Region "Reads"

        Public Shared Function SELECT_ROW_FROM_TABLE(table As String, condition As String, isCondition As Boolean) As DataRow
            ' With isCondition False, condition is treated as a key value and matched against the
            ' GUID column by the overload below.
            If Not isCondition Then Return SELECT_ROW_FROM_TABLE(table, condition)
            Return FirstRow(Query(table, "*", condition, "", 1))
        End Function

        ''' <summary>The first row whose keyField equals value.</summary>
        Public Shared Function SELECT_ROW_FROM_TABLE(table As String, value As Object, Optional keyField As String = "GUID", Optional orderBy As String = "") As DataRow
            ' The key value goes in as parameter @p0 while keyField is backtick-quoted, so table
            ' "t" with the default key gives SELECT * FROM `t` WHERE `GUID`=@p0 LIMIT 1.
            Return FirstRow(Query(table, "*", Name(keyField) & "=@p0", orderBy, 1, {value}))
        End Function

        Public Shared Function SELECT_FROM_TABLE(table As String, condition As String, orderBy As String) As DataTable
            Return Query(table, "*", condition, orderBy, 0)
        End Function

        ''' <summary>A limit of 0 reads all rows.</summary>
        Public Shared Function SELECT_FROM_TABLE(table As String, columns As String, orderField As String, order As OrderBY, condition As String, Optional limit As Integer = 0) As DataTable
            ' For example, orderField "Name" with DESC gives ORDER BY Name DESC, while NONE or an
            ' empty field gives no ORDER BY.
            Return Query(table, columns, condition, If(order = OrderBY.NONE OrElse orderField = "", "", orderField & " " & order.ToString()), limit)
        End Function

        ''' <summary>Rows that meet all the conditions.</summary>
        Public Shared Function SELECT_FROM_TABLE(table As String, conditions As ArrayList, Optional orderBy As String = "") As DataTable
            ' Each condition is wrapped in parentheses so that an OR inside one stays inside it:
            ' {"a=1", "b=2 OR c=3"} gives (a=1) AND (b=2 OR c=3); an empty list gives no WHERE, so
            ' every row is read.
            Return Query(table, "*", String.Join(" AND ", conditions.Cast(Of Object)().Select(Function(c) "(" & c.ToString() & ")")), orderBy, 0)
        End Function

        Public Shared Function SELECT_FROM_TABLE_LIMIT_0(table As String) As DataTable
            ' LIMIT 0 returns no rows, but the adapter still fills in the columns and their types,
            ' which Bind reads.
            Return Fill("SELECT * FROM " & Name(table) & " LIMIT 0", Nothing)
        End Function

        Public Shared Function SELECT_COUNT_FROM_TABLE(table As String, condition As String) As Integer
            Return CInt(GetScalar("SELECT COUNT(*) FROM " & Name(table) & Where(condition)))
        End Function

        ''' <summary>The column of the first row converted to t; the default of t without a row.</summary>
        Public Shared Function SELECT_SCALAR_FROM_TABLE(table As String, column As String, condition As String, t As Type) As Object
            ' column is placed as written, so it may be an expression; no row or NULL gives
            ' Nothing, which NotNullValue turns into "" for String or zero for numbers.
            Return Common.NotNullValue(GetScalar("SELECT " & column & " FROM " & Name(table) & Where(condition) & " LIMIT 1"), t)
        End Function

#End Region

#Region "Writes"

        ''' <summary>
        ''' Updates the row whose keyField is keyValue, else inserts it; an empty keyValue inserts under a new
        ''' GUID. insertOnly inserts without looking for the row.
        ''' </summary>
        Public Shared Function SaveRow(table As String, fields As IEnumerable, keyField As String, keyValue As Object, Optional insertOnly As Boolean = False) As Boolean
            ' The key is taken out of fields so that it is written only once, from key.
            Dim values = WithoutKey(fields.Cast(Of FieldValue)(), keyField)
            Dim isNew As Boolean = IsEmpty(keyValue)
            ' For example, keyValue "" counts as new, gets a fresh 32-digit hex key and goes
            ' straight to Insert.
            Dim key As Object = If(isNew, Common.NewGUID(32), keyValue)
            ' Update runs only for an existing key without insertOnly; when it reports 0 rows, or
            ' is skipped, the row is inserted instead.
            Return Write(Function(conn) (Not (isNew OrElse insertOnly) AndAlso Update(conn, table, values, keyField, key) > 0) OrElse
                                        Insert(conn, table, values, keyField, key, False) > 0)
        End Function

        ''' <summary>
        ''' Inserts the rows, giving a new GUID to a row without a key when the key is a string; ignoreExisting
        ''' skips rows whose key exists. inserted counts the rows written.
        ''' </summary>
        Public Shared Function SaveMultiRows(table As String, rows As List(Of List(Of FieldValue)), keyField As String, keyType As Type, Optional ignoreExisting As Boolean = False, Optional ByRef inserted As Integer = 0) As Boolean
            Dim count As Integer = 0
            Dim result As Boolean = Write(Function(conn)
                                              For Each row In rows
                                                  Dim key As Object = KeyOf(row, keyField)
                                                  ' For a key type other than String, a missing key
                                                  ' stays Nothing, and Insert leaves the key column
                                                  ' out of the statement.
                                                  If key Is Nothing AndAlso keyType Is GetType(String) Then key = Common.NewGUID(32)
                                                  ' With ignoreExisting, INSERT IGNORE reports 0 for a
                                                  ' skipped row, so count counts only the rows
                                                  ' written.
                                                  count += Insert(conn, table, WithoutKey(row, keyField), keyField, key, ignoreExisting)
                                              Next
                                              Return True
                                          End Function)
            ' Assigned after Write even when it fails, so inserted holds the rows counted before
            ' the error.
            inserted = count
            Return result
        End Function

        ''' <summary>Updates each row by the value of its keyField.</summary>
        Public Shared Function UpdateMultiRows(table As String, rows As List(Of List(Of FieldValue)), keyField As String, keyType As Type) As Boolean
            Return Write(Function(conn)
                             For Each row In rows
                                 ' Update counts are not checked, so a row that matches nothing
                                 ' still leaves the result True; a row without a key binds
                                 ' Nothing, and its WHERE matches no row.
                                 Update(conn, table, WithoutKey(row, keyField), keyField, KeyOf(row, keyField))
                             Next
                             Return True
                         End Function)
        End Function

        Public Shared Function DELETE_FROM_TABLE(table As String, value As Object, Optional keyField As String = "GUID") As Boolean
            ' keyField is quoted and value is bound as @p0; deleting no rows still answers True.
            Return Write(Function(conn) Connector.Command(conn, "DELETE FROM " & Name(table) & " WHERE " & Name(keyField) & "=@p0", {value}).ExecuteNonQuery() > -1)
        End Function

        Public Shared Function DELETE_FROM_TABLE(table As String, condition As StringBuilder) As Boolean
            ' The condition text goes in as written; an empty builder gives no WHERE and deletes
            ' every row.
            Return ExecuteCommand("DELETE FROM " & Name(table) & Where(condition.ToString()))
        End Function

        Public Shared Function CLEAR_TABLE(table As String) As Boolean
            Return ExecuteCommand("DELETE FROM " & Name(table))
        End Function

#End Region

        Private Shared Function Name(identifier As String) As String
            ' Doubling backticks keeps the whole name inside the quotes: a`b becomes `a``b`.
            Return "`" & identifier.Replace("`", "``") & "`"
        End Function

        Private Shared Function Where(condition As String) As String
            Return If(String.IsNullOrEmpty(condition), "", " WHERE " & condition)
        End Function

        Private Shared Function FirstRow(dt As DataTable) As DataRow
            ' Nothing for an empty table, so callers must check before reading columns.
            Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
        End Function

        Private Shared Function IsEmpty(value As Object) As Boolean
            ' Nothing, DBNull and any value whose text is "" all count as missing.
            Return value Is Nothing OrElse IsDBNull(value) OrElse value.ToString() = ""
        End Function

        Private Shared Function Fill(sql As String, values As IList(Of Object)) As DataTable
            Dim dt As New DataTable
            ' The connection and the adapter are disposed once Fill returns; the DataTable stays
            ' usable without them.
            Using conn = Connector.Open(), adapter As New MySqlDataAdapter(Connector.Command(conn, sql, values))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        Private Shared Function Query(table As String, columns As String, condition As String, orderBy As String, limit As Integer, Optional values As IList(Of Object) = Nothing) As DataTable
            ' Clauses follow SQL's order of WHERE, ORDER BY, LIMIT: table "t", condition "x=1",
            ' orderBy "id" and limit 5 give SELECT * FROM `t` WHERE x=1 ORDER BY id LIMIT 5.
            Return Fill("SELECT " & columns & " FROM " & Name(table) & Where(condition) &
                                If(String.IsNullOrEmpty(orderBy), "", " ORDER BY " & orderBy) &
                                If(limit > 0, " LIMIT " & limit, ""), values)
        End Function

        Private Shared Function Write(action As Func(Of MySqlConnection, Boolean)) As Boolean
            Try
                Using conn = Connector.Open()
                    ' All statements of one action share this connection.
                    Return action(conn)
                End Using
            Catch ex As MySqlException
                Return False
            End Try
        End Function

        Private Shared Function KeyOf(row As IEnumerable(Of FieldValue), keyField As String) As Object
            ' Names match ignoring case, as in WithoutKey, so "guid" finds the GUID field; the
            ' first match wins.
            Dim key As Object = row.Where(Function(f) String.Equals(f.Name, keyField, StringComparison.OrdinalIgnoreCase)).Select(Function(f) f.Value).FirstOrDefault()
            Return If(IsEmpty(key), Nothing, key)
        End Function

        Private Shared Function WithoutKey(row As IEnumerable(Of FieldValue), keyField As String) As List(Of FieldValue)
            Return row.Where(Function(f) Not String.Equals(f.Name, keyField, StringComparison.OrdinalIgnoreCase)).ToList()
        End Function

        ''' <summary>An enum goes in as its name into a text column, else as its number.</summary>
        Private Shared Function Bind(table As String, fields As List(Of FieldValue)) As List(Of Object)
            Dim columns As DataColumnCollection = Nothing
            ' Values that are not enums pass through unchanged; the table's columns are read at
            ' most once per call, and only when an enum appears.
            Return fields.Select(Function(f)
                                     If Not TypeOf f.Value Is [Enum] Then Return f.Value
                                     If columns Is Nothing Then columns = SELECT_FROM_TABLE_LIMIT_0(table).Columns
                                     ' An enum value Open goes in as "Open" when the column's type
                                     ' is String, and otherwise as its number.
                                     If columns.Contains(f.Name) AndAlso columns(f.Name).DataType Is GetType(String) Then Return f.Value.ToString()
                                     Return CObj(Convert.ToInt64(f.Value))
                                 End Function).ToList()
        End Function

        Private Shared Function Update(conn As MySqlConnection, table As String, fields As List(Of FieldValue), keyField As String, key As Object) As Integer
            ' Parameters are numbered by position: fields a and b give `a`=@p0 and `b`=@p1, and
            ' the key becomes @p2 because it is added after them; with no fields, the SET assigns
            ' the key to itself so that the statement stays valid.
            Dim sets = fields.Select(Function(f, i) Name(f.Name) & "=@p" & i).DefaultIfEmpty(Name(keyField) & "=" & Name(keyField))
            Dim parameters = Bind(table, fields)
            parameters.Add(key)
            Return Connector.Command(conn, "UPDATE " & Name(table) & " SET " & String.Join(", ", sets) &
                                           " WHERE " & Name(keyField) & "=@p" & fields.Count, parameters).ExecuteNonQuery()
        End Function

        Private Shared Function Insert(conn As MySqlConnection, table As String, fields As List(Of FieldValue), keyField As String, key As Object, ignoreExisting As Boolean) As Integer
            ' The key goes first, as @p0, so the column list and the parameter numbers stay
            ' aligned; a Nothing key leaves its column out.
            If key IsNot Nothing Then fields = New List(Of FieldValue)({New FieldValue(keyField, key)}.Concat(fields))
            Return Connector.Command(conn, "INSERT " & If(ignoreExisting, "IGNORE ", "") & "INTO " & Name(table) &
                                           " (" & String.Join(", ", fields.Select(Function(f) Name(f.Name))) & ")" &
                                           " VALUES (" & String.Join(", ", fields.Select(Function(f, i) "@p" & i)) & ")",
                                     Bind(table, fields)).ExecuteNonQuery()
        End Function

    End Class
End Namespace
