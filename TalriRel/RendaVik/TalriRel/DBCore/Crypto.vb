Imports System.Security.Cryptography

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Encryption with a key the two ends share, for what the panel exchanges with its own agents (the AD
    ''' Sync utility's credentials, the Exchange transport agent's requests and answers). Unlike
    ''' Utility.Encrypt, whose key is the installation's, the key here is the caller's: a key string of any
    ''' length, from which the cipher and authentication keys are derived.
    ''' </summary>
    ''' <remarks>
    ''' The ciphertext is Base64 of: a random 16-byte IV, the text (UTF-8) encrypted with AES-256 in CBC mode,
    ''' and an HMAC-SHA256 of the IV and the encrypted text. The keys are the two halves of SHA-512 of the key
    ''' string (UTF-8): the first for AES, the second for the HMAC. A ciphertext made with another key fails
    ''' the HMAC check, so a wrong key is always detected.
    ''' </remarks>
    Public Class Crypto

        Private Const IVLength As Integer = 16
        Private Const MacLength As Integer = 32

        ''' <summary>
        ''' Encrypts text with the key. Nothing and "" give "".
        ''' </summary>
        Public Shared Function Encrypt(ByVal PlainText As String, ByVal Key As String) As String
            If String.IsNullOrEmpty(PlainText) Then Return String.Empty
            Dim cipherKey As Byte() = Nothing
            Dim macKey As Byte() = Nothing
            DeriveKeys(Key, cipherKey, macKey)
            Using cipher As Aes = CreateCipher(cipherKey)
                cipher.GenerateIV()
                Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(PlainText)
                Dim encrypted As Byte()
                Using encryptor As ICryptoTransform = cipher.CreateEncryptor()
                    encrypted = encryptor.TransformFinalBlock(plainBytes, 0, plainBytes.Length)
                End Using
                Dim result(IVLength + encrypted.Length + MacLength - 1) As Byte
                Buffer.BlockCopy(cipher.IV, 0, result, 0, IVLength)
                Buffer.BlockCopy(encrypted, 0, result, IVLength, encrypted.Length)
                Dim mac As Byte() = ComputeMac(macKey, result, IVLength + encrypted.Length)
                Buffer.BlockCopy(mac, 0, result, IVLength + encrypted.Length, MacLength)
                Return Convert.ToBase64String(result)
            End Using
        End Function

        ''' <summary>
        ''' The text Encrypt was given with the same key. Nothing and "" give "". Text that is not Base64
        ''' throws FormatException; a ciphertext of another key, or altered, throws CryptographicException.
        ''' </summary>
        Public Shared Function Decrypt(ByVal CipherText As String, ByVal Key As String) As String
            If String.IsNullOrEmpty(CipherText) Then Return String.Empty
            Dim data As Byte() = Convert.FromBase64String(CipherText.Trim())
            If data.Length < IVLength + MacLength + 16 Then
                Throw New CryptographicException("The text is too short to be an encrypted value.")
            End If
            Dim cipherKey As Byte() = Nothing
            Dim macKey As Byte() = Nothing
            DeriveKeys(Key, cipherKey, macKey)
            Dim signedLength As Integer = data.Length - MacLength
            Dim expected As Byte() = ComputeMac(macKey, data, signedLength)
            Dim difference As Integer = 0
            For i As Integer = 0 To MacLength - 1
                difference = difference Or (expected(i) Xor data(signedLength + i))
            Next
            If difference <> 0 Then
                Throw New CryptographicException("The encrypted value was not made with this key, or was altered.")
            End If
            Using cipher As Aes = CreateCipher(cipherKey)
                Dim iv(IVLength - 1) As Byte
                Buffer.BlockCopy(data, 0, iv, 0, IVLength)
                cipher.IV = iv
                Using decryptor As ICryptoTransform = cipher.CreateDecryptor()
                    Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, IVLength, signedLength - IVLength))
                End Using
            End Using
        End Function

        ''' <summary>
        ''' The AES and HMAC keys of a key string: the halves of its SHA-512.
        ''' </summary>
        Private Shared Sub DeriveKeys(ByVal Key As String, ByRef CipherKey As Byte(), ByRef MacKey As Byte())
            If String.IsNullOrEmpty(Key) Then Throw New ArgumentException("The encryption key is empty.", NameOf(Key))
            Dim hash As Byte()
            Using sha As SHA512 = SHA512.Create()
                hash = sha.ComputeHash(Encoding.UTF8.GetBytes(Key))
            End Using
            CipherKey = New Byte(31) {}
            MacKey = New Byte(31) {}
            Buffer.BlockCopy(hash, 0, CipherKey, 0, 32)
            Buffer.BlockCopy(hash, 32, MacKey, 0, 32)
        End Sub

        Private Shared Function CreateCipher(ByVal CipherKey As Byte()) As Aes
            Dim cipher As Aes = Aes.Create()
            cipher.Mode = CipherMode.CBC
            cipher.Padding = PaddingMode.PKCS7
            cipher.Key = CipherKey
            Return cipher
        End Function

        Private Shared Function ComputeMac(ByVal MacKey As Byte(), ByVal Data As Byte(), ByVal Length As Integer) As Byte()
            Using hmac As New HMACSHA256(MacKey)
                Return hmac.ComputeHash(Data, 0, Length)
            End Using
        End Function

    End Class

End Namespace
