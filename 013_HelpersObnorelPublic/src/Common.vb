Imports System.Globalization
Imports System.Text
Imports Microsoft.VisualBasic.CompilerServices

Namespace HelpersObnorelPublic.Enums
    Public Enum RamdomType
        ''' <summary>Letters of both cases, digits and - _ . ~</summary>
        All_chars
        ''' <summary>Capital letters and digits.</summary>
        LettersAndNumbers
        ''' <summary>Letters of both cases and digits.</summary>
        AlphaNumeric
    End Enum
End Namespace

Namespace HelpersObnorelPublic
    ''' <summary>Conversions, random values and SQL date texts.</summary>
    Public Module Common

        Public Enum Base64Coding
            UTF8
            CodeUTF8
            ''' <summary>Base64 with - and _ for + and /, without padding.</summary>
            URL_XML
        End Enum

        Private ReadOnly rnd As New Random

        ''' <summary>Compares the texts of two values, ignoring case; Nothing equals "".</summary>
        Public Function StringsEqual(a As Object, b As Object) As Boolean
            Return String.Equals(Convert.ToString(a), Convert.ToString(b), StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function MySqlDate(d As Date, withTime As Boolean) As String
            Return d.ToString(If(withTime, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd"), CultureInfo.InvariantCulture)
        End Function

        Public Function MySqlNow() As String
            Return MySqlDate(Now, True)
        End Function

        Public Function OleDbDate(d As Date, withTime As Boolean) As String
            Return d.ToString(If(withTime, "MM/dd/yyyy HH:mm:ss", "MM/dd/yyyy"), CultureInfo.InvariantCulture)
        End Function

        Public Function SQLiteDate(d As Date) As String
            Return "'" & MySqlDate(d, True) & "'"
        End Function

        ''' <summary>Random lowercase hex of the given length (32 for a row key).</summary>
        Public Function NewGUID(length As Integer) As String
            Dim s As String = ""
            Do While s.Length < length
                s &= Guid.NewGuid().ToString("N")
            Loop
            Return s.Substring(0, length)
        End Function

        ''' <summary>value converted to t; the default of t ("" for String) for Nothing or DBNull.</summary>
        Public Function NotNullValue(value As Object, t As Type) As Object
            If value Is Nothing OrElse IsDBNull(value) Then
                Return If(t Is GetType(String), "", If(t.IsValueType, Activator.CreateInstance(t), Nothing))
            End If
            Return If(t.IsInstanceOfType(value), value, Conversions.ChangeType(value, t))
        End Function

        Public Function GetRandomString(length As Integer, Optional type As Enums.RamdomType = Enums.RamdomType.All_chars) As String
            Const upper As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
            Const lower As String = "abcdefghijklmnopqrstuvwxyz"
            Dim chars As String = If(type = Enums.RamdomType.LettersAndNumbers, upper, If(type = Enums.RamdomType.AlphaNumeric, upper & lower, upper & lower & "-_.~"))
            Dim sb As New StringBuilder
            SyncLock rnd
                For i As Integer = 1 To length
                    sb.Append(chars(rnd.Next(chars.Length)))
                Next
            End SyncLock
            Return sb.ToString()
        End Function

        ''' <summary>A random number from min to max, both included.</summary>
        Public Function GetRandomNumber(min As Integer, max As Integer) As Integer
            SyncLock rnd
                Return rnd.Next(min, max + 1)
            End SyncLock
        End Function

        ''' <summary>The items joined by separator, each between prefix and suffix (no escaping).</summary>
        Public Function ArrayToString(list As ArrayList, separator As String, Optional prefix As String = "", Optional suffix As String = "") As String
            Return String.Join(separator, list.Cast(Of Object)().Select(Function(x) prefix & Convert.ToString(x) & suffix))
        End Function

        Public Function Base64Encode(text As String, Optional coding As Base64Coding = Base64Coding.UTF8) As String
            Dim s As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(If(text, "")))
            Return If(coding = Base64Coding.URL_XML, s.TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c), s)
        End Function

        ''' <summary>The decoded text, "" when text is not Base64.</summary>
        Public Function Base64Decode(text As String, Optional coding As Base64Coding = Base64Coding.UTF8) As String
            Dim s As String = If(text, "").Trim()
            If coding = Base64Coding.URL_XML Then s = s.Replace("-"c, "+"c).Replace("_"c, "/"c).PadRight(((s.Length + 3) \ 4) * 4, "="c)
            Try
                Return Encoding.UTF8.GetString(Convert.FromBase64String(s))
            Catch ex As FormatException
                Return ""
            End Try
        End Function

        ''' <summary>A size such as "1.5 KB", in steps of 1024 (1000 with decimalUnits).</summary>
        Public Function GetFileSize(bytes As Long, decimalUnits As Boolean) As String
            Dim unit As Integer = If(decimalUnits, 1000, 1024)
            Dim size As Double = bytes
            Dim i As Integer = 0
            Do While size >= unit AndAlso i < 4
                size /= unit
                i += 1
            Loop
            Return String.Format(CultureInfo.InvariantCulture, "{0:0.#} {1}", size, {"Bytes", "KB", "MB", "GB", "TB"}(i))
        End Function

    End Module
End Namespace
