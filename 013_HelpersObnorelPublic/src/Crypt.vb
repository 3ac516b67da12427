Imports System.Security.Cryptography
Imports System.Text

Namespace HelpersObnorelPublic.Crypt
    ''' <summary>
    ''' Computes an MD5 digest of text and writes it out as hexadecimal digits.
    ''' </summary>
    Public Class MD5

        Public Enum MD5Format
            ''' <summary>Capital hex digits.</summary>
            Hex
            ''' <summary>
            ''' Small hex digits, as the format "x2" writes them.
            ''' </summary>
            LowerCase
        End Enum

        ''' <summary>The MD5 of the UTF-8 text as 32 hex digits.</summary>
        Public Shared Function MD5Hash(text As String, Optional format As MD5Format = MD5Format.Hex) As String
            Using algorithm = System.Security.Cryptography.MD5.Create()
                Dim hash As Byte() = algorithm.ComputeHash(Encoding.UTF8.GetBytes(If(text, "")))
                ' Each of the 16 hash bytes becomes exactly two digits, so the result always has
                ' 32 characters; the byte 10 comes out as "0A" under Hex and "0a" under LowerCase.
                Return String.Concat(hash.Select(Function(b) b.ToString(If(format = MD5Format.LowerCase, "x2", "X2"))))
            End Using
        End Function

    End Class

    ''' <summary>
    ''' AES on texts with a key and IV given as text (their bytes in the given encoding, fitted to the key size
    ''' and to 16); the cipher text is Base64.
    ''' </summary>
    Public Class AES
        Private ReadOnly key As Byte()
        Private ReadOnly iv As Byte()
        Private ReadOnly mode As CipherMode
        Private ReadOnly enc As Encoding

        Public Sub New(key As String, iv As String, keySize As Integer, mode As CipherMode, enc As Encoding)
            Me.key = enc.GetBytes(If(key, ""))
            ' Array.Resize cuts longer key bytes and pads shorter ones with zero bytes, so a
            ' keySize of 256 always gives a 32-byte key whatever the length of the key text.
            Array.Resize(Me.key, keySize \ 8)
            Me.iv = enc.GetBytes(If(iv, ""))
            ' The IV is fitted the same way, to the 16-byte AES block.
            Array.Resize(Me.iv, 16)
            Me.mode = mode
            Me.enc = enc
        End Sub

        Public Function EncryptData(text As String) As String
            Return Convert.ToBase64String(Transform(enc.GetBytes(text), key, iv, mode, True))
        End Function

        Public Function DecryptData(text As String) As String
            ' Convert.FromBase64String throws FormatException when text is not Base64.
            Return enc.GetString(Transform(Convert.FromBase64String(text), key, iv, mode, False))
        End Function

        ''' <summary>
        ''' Data also calls this, with its own hashed key and random IV; PKCS7 padding makes the
        ''' cipher text the input length rounded up to the next multiple of 16, for example 5 bytes
        ''' become 16 and 16 bytes become 32.
        ''' </summary>
        Friend Shared Function Transform(data As Byte(), key As Byte(), iv As Byte(), mode As CipherMode, encrypt As Boolean) As Byte()
            Using algorithm As New AesManaged With {.Key = key, .IV = iv, .Mode = mode, .Padding = PaddingMode.PKCS7},
                  transformer = If(encrypt, algorithm.CreateEncryptor(), algorithm.CreateDecryptor())
                Return transformer.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Function

    End Class
End Namespace
