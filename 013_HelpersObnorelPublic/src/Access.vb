Imports System.Configuration
Imports MySqlConnector

Namespace ObnorelPublic.MySQL.Access
    ''' <summary>
    ''' Connections to the site's MariaDB database (connection string "autoprov"), with TINYINT(1) read as a
    ''' number and UPDATE reporting the rows it matched, and commands whose values are bound to @p0, @p1, ...
    ''' </summary>
    Public NotInheritable Class Connector

        Public Shared Function Open() As MySqlConnection
            Dim builder As New MySqlConnectionStringBuilder(ConfigurationManager.ConnectionStrings("autoprov").ConnectionString) With {
                .TreatTinyAsBoolean = False,
                .UseAffectedRows = False
            }
            Dim conn As New MySqlConnection(builder.ConnectionString)
            conn.Open()
            Return conn
        End Function

        Public Shared Function Command(conn As MySqlConnection, sql As String, Optional values As IList(Of Object) = Nothing) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, conn)
            If values IsNot Nothing Then
                For i As Integer = 0 To values.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
                Next
            End If
            Return cmd
        End Function

    End Class
End Namespace
