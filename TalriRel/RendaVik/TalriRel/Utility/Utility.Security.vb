Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography

Namespace RendaVik.TalriRel.Utility

    Partial Public Module Utility

#Region "Encryption"
        ''' <summary>
        ''' Fixed salt of the key derivation: the same EncryptionKey must always give the same
        ''' cipher key, or stored values could not be read back.
        ''' </summary>
        Private ReadOnly KeySalt As Byte() = Encoding.UTF8.GetBytes("RendaVik.TalriRel.Utility.Encryption")
        Private Const KeyIterations As Integer = 10000
        Private ReadOnly CipherLock As New Object()
        Private _cipherPassphrase As String
        Private _cipherKey As Byte()
        Private _cipherIV As Byte()
        ''' <summary>
        ''' The key kept in the panel registry, once read (only used without the setting).
        ''' </summary>
        Private _storedPassphrase As String

        ''' <summary>
        ''' Encrypts text (any Unicode, as UTF-8) with AES-256 in CBC mode and returns it as Base64.
        ''' The key and IV come from the EncryptionKey setting, so equal texts give equal results,
        ''' which lets encrypted columns be compared. Nothing and "" give "".
        ''' </summary>
        Public Function Encrypt(ByVal plainText As String) As String
            If String.IsNullOrEmpty(plainText) Then Return String.Empty
            Using cipher As Aes = CreateCipher(), encryptor As ICryptoTransform = cipher.CreateEncryptor()
                Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
                Return Convert.ToBase64String(encryptor.TransformFinalBlock(plainBytes, 0, plainBytes.Length))
            End Using
        End Function

        ''' <summary>
        ''' The text Encrypt was given. Nothing and "" give "". Spaces are read as "+", which a
        ''' query string that was not URL-encoded turns them into. Anything that is not such
        ''' ciphertext throws (FormatException or CryptographicException); callers that may hold
        ''' foreign values catch it.
        ''' </summary>
        Public Function Decrypt(ByVal cipherText As String) As String
            If String.IsNullOrEmpty(cipherText) Then Return String.Empty
            Dim cipherBytes As Byte() = Convert.FromBase64String(cipherText.Trim().Replace(" "c, "+"c))
            Using cipher As Aes = CreateCipher(), decryptor As ICryptoTransform = cipher.CreateDecryptor()
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipherBytes, 0, cipherBytes.Length))
            End Using
        End Function

        ''' <summary>
        ''' Encrypt, made safe for a query string value.
        ''' </summary>
        Public Function EncryptAndUrlEncode(ByVal plainText As String) As String
            Return HttpUtility.UrlEncode(Encrypt(plainText))
        End Function

        Private Function CreateCipher() As Aes
            Dim cipher As Aes = Aes.Create()
            cipher.Mode = CipherMode.CBC
            cipher.Padding = PaddingMode.PKCS7
            SyncLock CipherLock
                Dim passphrase As String = EncryptionPassphrase()
                If Not String.Equals(passphrase, _cipherPassphrase, StringComparison.Ordinal) Then
                    Using derive As New Rfc2898DeriveBytes(passphrase, KeySalt, KeyIterations)
                        _cipherKey = derive.GetBytes(32)
                        _cipherIV = derive.GetBytes(16)
                    End Using
                    _cipherPassphrase = passphrase
                End If
                cipher.Key = _cipherKey
                cipher.IV = _cipherIV
            End SyncLock
            Return cipher
        End Function

        ''' <summary>
        ''' appSettings "EncryptionKey". Without it a random key is made once and kept in the panel
        ''' registry, so a fresh installation still reads back what it wrote.
        ''' </summary>
        Private Function EncryptionPassphrase() As String
            Dim passphrase As String = Setting("EncryptionKey")
            If passphrase IsNot Nothing Then Return passphrase
            If _storedPassphrase Is Nothing Then
                passphrase = GetRegistryKeyValueFromPanel("EncryptionKey")
                If passphrase.Length = 0 Then
                    passphrase = Convert.ToBase64String(RandomBytes(32))
                    SetRegistryKeyInPanel("EncryptionKey", passphrase)
                End If
                _storedPassphrase = passphrase
            End If
            Return _storedPassphrase
        End Function
#End Region

#Region "Passwords"
        Private Const UpperCaseLetters As String = "ABCDEFGHJKLMNPQRSTUVWXYZ"
        Private Const LowerCaseLetters As String = "abcdefghijkmnopqrstuvwxyz"
        Private Const Digits As String = "23456789"
        ''' <summary>
        ''' Symbols that survive HTML sanitizing, JSON, PowerShell strings and directory services.
        ''' </summary>
        Private Const Symbols As String = "!@#%*-_=+?"
        Private Const MinimumComplexLength As Integer = 8
        Private Const RandomPasswordLength As Integer = 12
        Private ReadOnly RandomSource As New RNGCryptoServiceProvider()

        ''' <summary>
        ''' A random password of the given length (at least 8) with upper- and lower-case letters,
        ''' digits and symbols, at least one of each, as directory-service password policies want.
        ''' Letters and digits that are easily confused (O/0, l/1, I) are left out.
        ''' </summary>
        Public Function GetComplexPassword(ByVal length As Integer) As String
            Return RandomText(Math.Max(length, MinimumComplexLength), UpperCaseLetters, LowerCaseLetters, Digits, Symbols)
        End Function

        ''' <summary>
        ''' A random 12-character password of letters and digits (at least one upper-case letter,
        ''' lower-case letter and digit). Having no symbols, it is also used for file-name prefixes
        ''' and reference codes.
        ''' </summary>
        Public Function GetRandomPassword() As String
            Return RandomText(RandomPasswordLength, UpperCaseLetters, LowerCaseLetters, Digits)
        End Function

        ''' <summary>
        ''' length characters: one from each character class, the rest from all of them, in random
        ''' order.
        ''' </summary>
        Private Function RandomText(ByVal length As Integer, ByVal ParamArray characterClasses As String()) As String
            Dim allCharacters As String = String.Concat(characterClasses)
            Dim result As New List(Of Char)(length)
            For Each characterClass As String In characterClasses
                result.Add(characterClass(RandomIndex(characterClass.Length)))
            Next
            While result.Count < length
                result.Add(allCharacters(RandomIndex(allCharacters.Length)))
            End While
            For i As Integer = result.Count - 1 To 1 Step -1
                Dim j As Integer = RandomIndex(i + 1)
                Dim swap As Char = result(i)
                result(i) = result(j)
                result(j) = swap
            Next
            Return New String(result.ToArray())
        End Function

        ''' <summary>
        ''' A uniformly distributed number from 0 to count - 1.
        ''' </summary>
        Private Function RandomIndex(ByVal count As Integer) As Integer
            Dim limit As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod CUInt(count))
            Dim value As UInteger
            Do
                value = BitConverter.ToUInt32(RandomBytes(4), 0)
            Loop While value >= limit
            Return CInt(value Mod CUInt(count))
        End Function

        Private Function RandomBytes(ByVal count As Integer) As Byte()
            Dim bytes(count - 1) As Byte
            RandomSource.GetBytes(bytes)
            Return bytes
        End Function
#End Region

#Region "Sanitizing"
        ''' <summary>
        ''' Markup: script and style elements with their content, comments, and any tag that starts
        ''' with a letter, "/" or "!". A lone "&lt;" or "&gt;" (as in "a&lt;b") is not markup.
        ''' </summary>
        Private ReadOnly MarkupPattern As New Regex("<(script|style)\b[^>]*>.*?</\1\s*>|<!--.*?-->|</?[a-zA-Z!][^>]*>", RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
        Private ReadOnly ControlCharacterPattern As New Regex("[\x00-\x08\x0B\x0C\x0E-\x1F\x7F]")

        ''' <summary>
        ''' Input made harmless for storing and showing: markup removed, then any remaining "&lt;" and
        ''' "&gt;" and control characters (line breaks and tabs stay), and the result trimmed.
        ''' Plain values (names, e-mail addresses, numbers) come through unchanged. Nothing stays
        ''' Nothing.
        ''' </summary>
        Public Function Sanitize(ByVal value As String) As String
            If value Is Nothing Then Return Nothing
            Dim text As String = SanitizeHtml(value).Replace("<", String.Empty).Replace(">", String.Empty)
            Return ControlCharacterPattern.Replace(text, String.Empty).Trim()
        End Function

        ''' <summary>
        ''' Removes markup only, for secrets such as passwords: every other character, spaces
        ''' included, is kept, so a password without markup is unchanged. Nothing stays Nothing.
        ''' </summary>
        Public Function SanitizeHtml(ByVal value As String) As String
            If value Is Nothing Then Return Nothing
            Return MarkupPattern.Replace(value, String.Empty)
        End Function

        ''' <summary>
        ''' Sanitizes every public string property and field of an object received from a web-service
        ''' client, in nested objects, arrays, lists and dictionaries too, and returns the same
        ''' object. Members whose name contains "Password" get SanitizeHtml, the others Sanitize.
        ''' Framework objects and structures are left as they are.
        ''' </summary>
        Public Function SanitizeObj(Of T)(ByVal value As T) As T
            Return CType(SanitizeValue(value, String.Empty, New HashSet(Of Object)(New ReferenceComparer())), T)
        End Function

        Private Function SanitizeValue(ByVal value As Object, ByVal memberName As String, ByVal visited As HashSet(Of Object)) As Object
            If value Is Nothing Then Return Nothing
            If TypeOf value Is String Then
                If memberName.IndexOf("Password", StringComparison.OrdinalIgnoreCase) >= 0 Then Return SanitizeHtml(CStr(value))
                Return Sanitize(CStr(value))
            End If
            Dim valueType As Type = value.GetType()
            If valueType.IsValueType OrElse Not visited.Add(value) Then Return value

            Dim dictionary As IDictionary = TryCast(value, IDictionary)
            If dictionary IsNot Nothing Then
                For Each key As Object In New ArrayList(dictionary.Keys)
                    SetIfChanged(dictionary(key), SanitizeValue(dictionary(key), Convert.ToString(key), visited), Sub(cleaned) dictionary(key) = cleaned)
                Next
                Return value
            End If
            Dim list As IList = TryCast(value, IList)
            If list IsNot Nothing Then
                For i As Integer = 0 To list.Count - 1
                    Dim index As Integer = i
                    SetIfChanged(list(i), SanitizeValue(list(i), memberName, visited), Sub(cleaned) list(index) = cleaned)
                Next
                Return value
            End If
            If valueType.Namespace IsNot Nothing AndAlso valueType.Namespace.StartsWith("System") Then Return value

            For Each field As FieldInfo In valueType.GetFields(BindingFlags.Public Or BindingFlags.Instance)
                If field.IsInitOnly Then Continue For
                Dim current As Object = field.GetValue(value)
                SetIfChanged(current, SanitizeValue(current, field.Name, visited), Sub(cleaned) field.SetValue(value, cleaned))
            Next
            For Each member As PropertyInfo In valueType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Not member.CanRead OrElse member.GetIndexParameters().Length > 0 Then Continue For
                Dim current As Object = member.GetValue(value, Nothing)
                Dim cleaned As Object = SanitizeValue(current, member.Name, visited)
                If member.GetSetMethod() IsNot Nothing Then SetIfChanged(current, cleaned, Sub(newValue) member.SetValue(value, newValue, Nothing))
            Next
            Return value
        End Function

        ''' <summary>
        ''' Stores a sanitized value only when it differs, so read-only collections and members that
        ''' needed nothing are never written.
        ''' </summary>
        Private Sub SetIfChanged(ByVal current As Object, ByVal cleaned As Object, ByVal store As Action(Of Object))
            If Not Object.Equals(current, cleaned) Then store(cleaned)
        End Sub

        ''' <summary>
        ''' Object identity, so each object is visited once even when it overrides Equals.
        ''' </summary>
        Private NotInheritable Class ReferenceComparer
            Implements IEqualityComparer(Of Object)

            Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
                Return ReferenceEquals(x, y)
            End Function

            Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
                Return RuntimeHelpers.GetHashCode(obj)
            End Function
        End Class
#End Region

    End Module

End Namespace
