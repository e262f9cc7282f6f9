Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace DocuProSecUtil

    ''' <summary>
    ''' Symmetric encryption of text under a pass-phrase, and a short text hash. Encrypt gives
    ''' Base64 of salt, IV, AES-256-CBC ciphertext of the UTF-8 text and an HMAC-SHA256 tag over
    ''' them; the AES and HMAC keys are derived from the pass-phrase and salt with PBKDF2. Decrypt
    ''' throws on any text that is not such a ciphertext under the same pass-phrase.
    ''' </summary>
    Public Class Security

        Private Const _saltLength As Integer = 16
        Private Const _ivLength As Integer = 16
        Private Const _tagLength As Integer = 32
        Private Const _keyLength As Integer = 32
        Private Const _iterations As Integer = 10000

        ''' <summary>
        ''' Encrypts <paramref name="text"/> under <paramref name="key"/>. A fresh salt and IV make
        ''' each result differ, even for the same text and key.
        ''' </summary>
        Public Function Encrypt(text As String, key As String) As String
            Dim salt = _RandomBytes(_saltLength)
            Dim iv = _RandomBytes(_ivLength)
            Dim cipherKey As Byte() = Nothing
            Dim macKey As Byte() = Nothing
            _DeriveKeys(key, salt, cipherKey, macKey)

            Using aes As Aes = Aes.Create(), output As New MemoryStream()
                output.Write(salt, 0, salt.Length)
                output.Write(iv, 0, iv.Length)
                Using encryptor = aes.CreateEncryptor(cipherKey, iv),
                      crypto As New CryptoStream(output, encryptor, CryptoStreamMode.Write)
                    Dim plain = Encoding.UTF8.GetBytes(If(text, String.Empty))
                    crypto.Write(plain, 0, plain.Length)
                    crypto.FlushFinalBlock()
                    Dim body = output.ToArray()
                    Using hmac As New HMACSHA256(macKey)
                        Dim tag = hmac.ComputeHash(body)
                        Return Convert.ToBase64String(body.Concat(tag).ToArray())
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Decrypts what <see cref="Encrypt"/> gave for the same <paramref name="key"/>.
        ''' </summary>
        ''' <exception cref="FormatException">The text is not Base64.</exception>
        ''' <exception cref="CryptographicException">The text is not a ciphertext of this key.</exception>
        Public Function Decrypt(text As String, key As String) As String
            Dim data = Convert.FromBase64String(If(text, String.Empty))
            Dim bodyLength = data.Length - _tagLength
            If bodyLength < _saltLength + _ivLength + 16 OrElse (bodyLength - _saltLength - _ivLength) Mod 16 <> 0 Then
                Throw New CryptographicException("The text is not an encrypted value.")
            End If

            Dim salt = data.Take(_saltLength).ToArray()
            Dim cipherKey As Byte() = Nothing
            Dim macKey As Byte() = Nothing
            _DeriveKeys(key, salt, cipherKey, macKey)

            Using hmac As New HMACSHA256(macKey)
                Dim tag = hmac.ComputeHash(data, 0, bodyLength)
                If Not tag.SequenceEqual(data.Skip(bodyLength)) Then
                    Throw New CryptographicException("The text is not an encrypted value of this key.")
                End If
            End Using

            Dim iv = data.Skip(_saltLength).Take(_ivLength).ToArray()
            Using aes As Aes = Aes.Create(),
                  decryptor = aes.CreateDecryptor(cipherKey, iv)
                Dim start = _saltLength + _ivLength
                Dim plain = decryptor.TransformFinalBlock(data, start, bodyLength - start)
                Return Encoding.UTF8.GetString(plain)
            End Using
        End Function

        ''' <summary>
        ''' Base64 of the MD5 hash of the UTF-8 text: always 24 characters.
        ''' </summary>
        Public Function GetHash(text As String) As String
            Using md5 As MD5 = MD5.Create()
                Return Convert.ToBase64String(md5.ComputeHash(Encoding.UTF8.GetBytes(If(text, String.Empty))))
            End Using
        End Function

        Private Shared Function _RandomBytes(length As Integer) As Byte()
            Dim bytes(length - 1) As Byte
            Using generator = RandomNumberGenerator.Create()
                generator.GetBytes(bytes)
            End Using
            Return bytes
        End Function

        Private Shared Sub _DeriveKeys(key As String, salt As Byte(), ByRef cipherKey As Byte(), ByRef macKey As Byte())
            Using derive As New Rfc2898DeriveBytes(If(key, String.Empty), salt, _iterations)
                cipherKey = derive.GetBytes(_keyLength)
                macKey = derive.GetBytes(_keyLength)
            End Using
        End Sub

    End Class

End Namespace
