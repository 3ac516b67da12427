Imports System.Security.Cryptography
Imports System.Text

Namespace NinjaTools
    ''' <summary>
    ''' String encryption keyed by a string: AES-256-CBC with a random IV and an HMAC-SHA256 tag,
    ''' both keys derived from the key string, as Base64 text. Text that doesn't decrypt under the key
    ''' (not Base64, too short, another key) gives "", as Nothing or "" does.
    ''' </summary>
    Public Class NinjaComToolsClass
        ''' <summary>
        ''' The IV is one AES block of 16 bytes and is written at the very start of the encrypted
        ''' data.
        ''' </summary>
        Private Const IvLength As Integer = 16
        ''' <summary>
        ''' An HMAC-SHA256 tag is always 32 bytes and sits at the very end of the data.
        ''' </summary>
        Private Const TagLength As Integer = 32

        ''' <summary>
        ''' The output is the IV, then the CBC ciphertext, then a tag over both, all as Base64. For
        ''' example, 5 bytes of text pad to one 16-byte block, giving 16+16+32 = 64 bytes, or 88
        ''' Base64 characters.
        ''' </summary>
        Public Function EncryptString(plainText As String, key As String) As String
            If String.IsNullOrEmpty(plainText) Then Return ""
            Dim aesKey As Byte() = Nothing, macKey As Byte() = Nothing
            DeriveKeys(key, aesKey, macKey)
            Using aes As Aes = Aes.Create()
                aes.Key = aesKey
                ' A fresh IV on each call means the same text and key give a different result
                ' every time.
                aes.GenerateIV()
                Dim plain As Byte() = Encoding.UTF8.GetBytes(plainText)
                Dim cipher As Byte() = aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)
                Dim data As Byte() = aes.IV.Concat(cipher).ToArray()
                Using hmac As New HMACSHA256(macKey)
                    Return Convert.ToBase64String(data.Concat(hmac.ComputeHash(data)).ToArray())
                End Using
            End Using
        End Function

        Public Function DecryptString(cipherText As String, key As String) As String
            If String.IsNullOrEmpty(cipherText) Then Return ""
            Dim aesKey As Byte() = Nothing, macKey As Byte() = Nothing
            DeriveKeys(key, aesKey, macKey)
            Dim all As Byte()
            Try
                ' Spaces are turned back into '+', which URL query decoding turns into spaces.
                all = Convert.FromBase64String(cipherText.Replace(" ", "+"))
            Catch ex As FormatException
                Return ""
            End Try
            ' 64 bytes is the least that encryption can produce: the IV, one padded block (padding
            ' always adds at least one block) and the tag.
            If all.Length < IvLength + 16 + TagLength Then Return ""
            Dim data As Byte() = all.Take(all.Length - TagLength).ToArray()
            Using hmac As New HMACSHA256(macKey)
                ' The tag is checked before decrypting. A wrong key or altered text therefore
                ' gives "" instead of a padding exception or garbled text.
                If Not hmac.ComputeHash(data).SequenceEqual(all.Skip(data.Length)) Then Return ""
            End Using
            Using aes As Aes = Aes.Create()
                aes.Key = aesKey
                aes.IV = data.Take(IvLength).ToArray()
                Return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, IvLength, data.Length - IvLength))
            End Using
        End Function

        ''' <summary>
        ''' SHA-512 gives 64 bytes: the first 32 are the AES-256 key and the last 32 are the HMAC
        ''' key.
        ''' </summary>
        Private Shared Sub DeriveKeys(key As String, ByRef aesKey As Byte(), ByRef macKey As Byte())
            Using sha As SHA512 = SHA512.Create()
                Dim hash As Byte() = sha.ComputeHash(Encoding.UTF8.GetBytes(If(key, "")))
                aesKey = hash.Take(32).ToArray()
                macKey = hash.Skip(32).ToArray()
            End Using
        End Sub
    End Class
End Namespace
