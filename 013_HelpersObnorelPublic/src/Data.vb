Imports System.Data
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.CompilerServices

Namespace HelpersObnorelPublic
    ''' <summary>
    ''' Rows and query texts mapped onto objects by member name (any case), and objects packed as bytes:
    ''' BinaryFormatter, GZip when compressed, then AES-256 (CBC) under the SHA-256 of the key, with a random
    ''' IV in front.
    ''' </summary>
    Public Class Data

        ''' <summary>A new T, filled from the row's columns when there is a row.</summary>
        Public Shared Function DataRowToGeneric(Of T As New)(row As DataRow) As T
            Dim obj As Object = New T
            If row IsNot Nothing Then
                For Each column As DataColumn In row.Table.Columns
                    SetMember(obj, column.ColumnName, row(column))
                Next
            End If
            Return DirectCast(obj, T)
        End Function

        Public Shared Function DataTableToList(Of T As New)(dt As DataTable) As List(Of T)
            If dt Is Nothing Then Return New List(Of T)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) DataRowToGeneric(Of T)(r)).ToList()
        End Function

        ''' <summary>A new T filled from "name=value" pairs split by separator (a leading ? is skipped).</summary>
        Public Shared Function QueryStringToObject(Of T As New)(text As String, separator As String) As T
            Dim obj As Object = New T
            For Each pair As String In If(text, "").TrimStart("?"c).Split({separator}, StringSplitOptions.RemoveEmptyEntries)
                Dim nameValue As String() = pair.Split({"="c}, 2)
                SetMember(obj, Uri.UnescapeDataString(nameValue(0)), If(nameValue.Length > 1, Uri.UnescapeDataString(nameValue(1)), ""))
            Next
            Return DirectCast(obj, T)
        End Function

        ''' <summary>obj as XML under rootName (the type's own root for "").</summary>
        Public Shared Function GenericToXML(Of T)(obj As T, rootName As String) As XmlDocument
            Dim serializer As XmlSerializer = If(String.IsNullOrEmpty(rootName), New XmlSerializer(GetType(T)), New XmlSerializer(GetType(T), New XmlRootAttribute(rootName)))
            Dim doc As New XmlDocument
            Using writer As XmlWriter = doc.CreateNavigator().AppendChild()
                serializer.Serialize(writer, obj)
            End Using
            Return doc
        End Function

        Public Shared Function SerializeObject(Of T)(obj As T, compress As Boolean, key As String) As Byte()
            Return Pack(obj, compress, key)
        End Function

        ''' <summary>obj packed compressed; Nothing with the reason in errorMessage when it can't be.</summary>
        Public Shared Function SerializeObject(ByRef errorMessage As String, obj As Object, key As String) As Byte()
            Try
                Return Pack(obj, True, key)
            Catch ex As Exception
                errorMessage = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>The object packed by SerializeObject, Nothing when data doesn't unpack under key.</summary>
        Public Shared Function DeserializeObject(Of T)(data As Byte(), compress As Boolean, key As String) As T
            Return DirectCast(Unpack(data, compress, key, ""), T)
        End Function

        ''' <summary>The object packed compressed; Nothing with the reason in errorMessage when it doesn't unpack.</summary>
        Public Shared Function DeserializeObject(ByRef errorMessage As String, data As Byte(), key As String) As Object
            Return Unpack(data, True, key, errorMessage)
        End Function

        Public Shared Function SerializeDataset(ds As DataSet, compress As Boolean, key As String) As Byte()
            Return Pack(ds, compress, key)
        End Function

        ''' <summary>The data set packed by SerializeDataset, an empty one when data doesn't unpack under key.</summary>
        Public Shared Function DeserializeDataset(data As Byte(), compress As Boolean, key As String) As DataSet
            Return If(TryCast(Unpack(data, compress, key, ""), DataSet), New DataSet)
        End Function

        Private Shared Function Pack(obj As Object, compress As Boolean, key As String) As Byte()
            Using ms As New MemoryStream
                Using stream As Stream = If(compress, New GZipStream(ms, CompressionMode.Compress, True), CType(ms, Stream))
                    Dim formatter As New BinaryFormatter
                    formatter.Serialize(stream, obj)
                End Using
                Dim iv(15) As Byte
                Using rng = RandomNumberGenerator.Create()
                    rng.GetBytes(iv)
                End Using
                Return iv.Concat(Crypt.AES.Transform(ms.ToArray(), KeyOf(key), iv, CipherMode.CBC, True)).ToArray()
            End Using
        End Function

        Private Shared Function Unpack(data As Byte(), compress As Boolean, key As String, ByRef errorMessage As String) As Object
            Try
                Dim plain As Byte() = Crypt.AES.Transform(data.Skip(16).ToArray(), KeyOf(key), data.Take(16).ToArray(), CipherMode.CBC, False)
                Using ms As New MemoryStream(plain), stream As Stream = If(compress, New GZipStream(ms, CompressionMode.Decompress), CType(ms, Stream))
                    Return New BinaryFormatter().Deserialize(stream)
                End Using
            Catch ex As Exception
                errorMessage = ex.Message
                Return Nothing
            End Try
        End Function

        Private Shared Function KeyOf(key As String) As Byte()
            Using sha = SHA256.Create()
                Return sha.ComputeHash(Encoding.UTF8.GetBytes(If(key, "")))
            End Using
        End Function

        ''' <summary>Sets the writable property or field called name; a value that doesn't convert is left out.</summary>
        Private Shared Sub SetMember(obj As Object, name As String, value As Object)
            If value Is Nothing OrElse IsDBNull(value) Then Return
            Const flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
            Dim prop As PropertyInfo = obj.GetType().GetProperty(name, flags)
            Dim field As FieldInfo = obj.GetType().GetField(name, flags)
            Try
                If prop IsNot Nothing AndAlso prop.CanWrite Then
                    prop.SetValue(obj, ChangeType(value, prop.PropertyType), Nothing)
                ElseIf field IsNot Nothing Then
                    field.SetValue(obj, ChangeType(value, field.FieldType))
                End If
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
            End Try
        End Sub

        Private Shared Function ChangeType(value As Object, t As Type) As Object
            Dim target As Type = If(Nullable.GetUnderlyingType(t), t)
            If target.IsInstanceOfType(value) Then Return value
            If target.IsEnum Then Return [Enum].ToObject(target, Conversions.ToLong(value))
            Return Conversions.ChangeType(value, target)
        End Function

    End Class
End Namespace
