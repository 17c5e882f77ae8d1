' Encrypts and decrypts strings with AES, using a key and IV derived from a password and a random
' salt. It applies the same scheme to whole files and to the string properties of objects. Encrypt
' derives the key material and passes the transform to WriteMemoryStream, which returns the salt
' followed by the ciphertext as Base64. Decrypt splits that salt off, derives the same key and IV
' again, and hands them to DecryptWithAES. The class also builds random passwords and hour-based
' UTC timestamp strings shifted by the shared Delta. It can also produce a hex key hashed from an
' object's binary serialization.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization


Namespace CryptoLibrary
Public NotInheritable Class SimplyCryptAES
    ''' <summary>
    ''' Salt length in bytes. Encrypt generates a salt of this size and Decrypt treats that many
    ''' leading bytes as salt, so changing it makes existing ciphertexts unreadable.
    ''' </summary>
    Dim _saltSize As Integer = 32
    Friend Const NonAlphabet As String = "{}[]()*^&%$#@!"
    ''' <summary>
    ''' Hour offset added after UTC conversion by all three timestamp functions; it is shared by
    ''' every instance.
    ''' </summary>
    Protected Friend Shared Delta As Integer = 0

    Protected Friend Function Encrypt(plainText As String, key As String) As String


        ' Null or empty text is returned unchanged before the key is checked, so an empty key only
        ' throws for nonempty input.
        If String.IsNullOrEmpty(plainText) Then

            Return plainText

        ElseIf String.IsNullOrEmpty(key) Then

            Throw New ArgumentNullException("key")

        End If
        ' Passing a size makes the class create a random salt of that length, so encrypting the
        ' same text twice gives different output.
        Using rfc2898db = New Rfc2898DeriveBytes(key, _saltSize)

            Dim saltBytes = rfc2898db.Salt
            ' The key must be taken before the IV because both come from one derived byte stream,
            ' and Decrypt reads them in the same order.
            Dim keyBytes = rfc2898db.GetBytes(32)
            Dim ivBytes = rfc2898db.GetBytes(16)


            Using aesManaged = New AesManaged()


                aesManaged.KeySize = 256

                Using encryptor = aesManaged.CreateEncryptor(keyBytes, ivBytes)

                    Dim memoryStream As MemoryStream = Nothing
                    Dim cryptoStream As CryptoStream = Nothing
                    ' The salt array is grown in place so it also holds the ciphertext.
                    Return WriteMemoryStream(plainText, saltBytes, encryptor, memoryStream, cryptoStream)

                End Using
            End Using
        End Using
    End Function

    Protected Friend Function Decrypt(ciphertext As String, key As String) As String


        If String.IsNullOrEmpty(ciphertext) Then

            Return ciphertext

        ElseIf String.IsNullOrEmpty(key) Then

            Throw New ArgumentNullException("key")

        End If
        ' Input that is not valid Base64 throws FormatException here.
        Dim allTheBytes As Byte() = Convert.FromBase64String(ciphertext)
        Dim saltBytes As Byte() = allTheBytes.Take(_saltSize).ToArray()
        ' Everything after the salt is ciphertext; for a 64-byte input that is bytes 32 through
        ' 63.
        Dim ciphertextBytes As Byte() = allTheBytes.Skip(_saltSize).Take(allTheBytes.Length - _saltSize).ToArray()
        Using rfc2898db = New Rfc2898DeriveBytes(key, saltBytes)

            Dim keyBytes As Byte() = rfc2898db.GetBytes(32)
            Dim ivBytes As Byte() = rfc2898db.GetBytes(16)
            Return DecryptWithAES(ciphertextBytes, keyBytes, ivBytes)

        End Using
    End Function

    Private Function WriteMemoryStream(plainText As String, ByRef saltBytes As Byte(), encryptor As ICryptoTransform, ByRef memoryStream As MemoryStream, ByRef cryptoStream As CryptoStream) As String

        Try

            memoryStream = New MemoryStream()

            Try
                cryptoStream = New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
                ' Disposing the writer closes the crypto stream, which writes the final padded
                ' block. The Dispose in Finally covers a failure that happens before that point.
                Using streamWriter = New StreamWriter(cryptoStream)

                    streamWriter.Write(plainText)

                End Using
            Finally
                If cryptoStream IsNot Nothing Then
                    cryptoStream.Dispose()
                End If


            End Try
            ' ToArray still returns the contents after the stream has been closed.
            Dim cipherTextBytes As Byte() = memoryStream.ToArray()

            ' For example, a 3-character ASCII plaintext pads to one 16-byte AES block, so the
            ' 32-byte salt grows to 48 bytes and the Base64 output is 64 characters.
            Array.Resize(saltBytes, saltBytes.Length + cipherTextBytes.Length)
            ' Copying at offset _saltSize assumes the salt is exactly that long, which holds
            ' because Encrypt requested that size.
            Array.Copy(cipherTextBytes, 0, saltBytes, _saltSize, cipherTextBytes.Length)

            Return Convert.ToBase64String(saltBytes)
        Finally
            If memoryStream IsNot Nothing Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    Private Shared Function DecryptWithAES(ciphertextBytes As Byte(), keyBytes As Byte(), ivBytes As Byte()) As String

        Using aesManaged = New AesManaged()

            Using decryptor = aesManaged.CreateDecryptor(keyBytes, ivBytes)

                Dim memoryStream As MemoryStream = Nothing
                Dim cryptoStream As CryptoStream = Nothing
                Try
                    memoryStream = New MemoryStream(ciphertextBytes)
                    cryptoStream = New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)
                    ' The reader decodes the decrypted bytes as UTF-8 by default, which matches
                    ' the writer in WriteMemoryStream.
                    Return New StreamReader(cryptoStream).ReadToEnd()
                Finally
                    If memoryStream IsNot Nothing Then
                        memoryStream.Dispose()
                        memoryStream = Nothing
                    End If
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Each character is chosen by drawing four random bytes, reading them as an unsigned 32-bit
    ''' number and taking that modulo the alphabet size. With the defaults the alphabet has 25
    ''' lowercase letters (no l), 25 uppercase (no I), 10 digits and 6 specials, 66 in all. A length
    ''' of 0 returns an empty string.
    ''' </summary>
    Public Shared Function CreateRandomPassword(passwordLength As Integer, Optional ByVal _addCharecter As String = "", Optional ByVal Special As String = "!@$?_-") As String


        Dim allowedChars As String = String.Format("abcdefghijkmnopqrstuvwxyzABCDEFGHJKLMNOPQRSTUVWXYZ0123456789{0}{1}", Special, _addCharecter)
        Dim chars As Char() = New Char(passwordLength - 1) {}
        Using rd As New RNGCryptoServiceProvider()
            Dim buffer(3) As Byte
            For i As Integer = 0 To passwordLength - 1
                rd.GetBytes(buffer)
                chars(i) = allowedChars.Chars(CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(allowedChars.Length)))
            Next i
        End Using

        Return New String(chars)
    End Function

    ''' <summary>
    ''' Returns day, year, month and hour separated by '#', so the value changes once per hour.
    ''' Because hh is the 12-hour clock, UTC hours 2 and 14 both give 02.
    ''' </summary>
    Friend Shared Function GetTimeStamp() As String
        Dim _date As Date = Now ' get the Current Time()
        _date = _date.ToUniversalTime ' convert to UTC
        _date = _date.AddHours(Delta) ' add or minus hours if need be to get a normalized UTC time
        Return _date.ToString("#dd#yyyy#MM#hh")
    End Function

    ''' <summary>
    ''' Same as GetTimeStamp, but for one hour earlier. Subtracting the hour before UTC conversion
    ''' gives the same instant as subtracting it afterwards.
    ''' </summary>
    Friend Shared Function GetTimeStampPrev() As String
        Dim _date As Date = Now ' get the Current Time()
        _date = _date.AddHours(-1) ' Special use of function
        _date = _date.ToUniversalTime ' convert to UTC
        _date = _date.AddHours(Delta) ' add or minus hours if need be to get a normalized UTC time
        Return _date.ToString("#dd#yyyy#MM#hh")
    End Function

    ''' <summary>
    ''' Counterpart of GetTimeStampPrev for one hour later.
    ''' </summary>
    Friend Shared Function GetTimeStampNext() As String
        Dim _date As Date = Now ' get the Current Time()
        _date = _date.AddHours(1) ' Special use of function
        _date = _date.ToUniversalTime ' convert to UTC
        _date = _date.AddHours(Delta) ' add or minus hours if need be to get a normalized UTC time
        Return _date.ToString("#dd#yyyy#MM#hh")
    End Function

    ''' <summary>
    ''' Encrypts each public String property in place, using the property name followed by the key
    ''' as the password, so each property gets its own key. DecryptClass must be given the same key,
    ''' and null or empty properties stay as they are.
    ''' </summary>
    Protected Friend Function EncryptClass(Of T)(ByVal obj As T, key As String) As T
        Dim _list = obj.GetType.GetProperties
        For Each item In _list
            If item.PropertyType = GetType(String) Then
                item.SetValue(obj, Encrypt(CStr(item.GetValue(obj, Nothing)), item.Name & key), Nothing)
            End If
        Next
        Return obj
    End Function

    ''' <summary>
    ''' Reverses EncryptClass property by property using the same name-plus-key passwords; the
    ''' object is modified in place and also returned.
    ''' </summary>
    Protected Friend Function DecryptClass(Of T)(ByVal obj As T, key As String) As T
        Dim _list = obj.GetType.GetProperties
        For Each item In _list
            If item.PropertyType = GetType(String) Then
                item.SetValue(obj, Decrypt(CStr(item.GetValue(obj, Nothing)), item.Name & key), Nothing)
            End If
        Next
        Return obj
    End Function

    Protected Friend Sub EncryptFile(_fileName As String, _key As String)


        ' Replaces the file's text with its Base64 ciphertext; DecriptFile restores it when given
        ' the same key.
        File.WriteAllText(_fileName, Encrypt(File.ReadAllText(_fileName), _key))
    End Sub

    Protected Friend Sub DecriptFile(_fileName As String, _key As String)
        File.WriteAllText(_fileName, Decrypt(File.ReadAllText(_fileName), _key))

    End Sub

    ''' <summary>
    ''' Decrypts the file contents without changing the file.
    ''' </summary>
    Protected Friend Function ReadEncryptedFile(_fileName As String, _key As String) As String
        Return Decrypt(File.ReadAllText(_fileName), _key)
    End Function

    ''' <summary>
    ''' Shared lock so that only one thread at a time serializes through BinaryFormatter.
    ''' </summary>
    Private Shared locker As New [Object]()

    ''' <summary>
    ''' Hashes the object's binary serialization, so objects that serialize identically give the
    ''' same 32-character hex key. On SerializationException, ObjectToByteArray returns Nothing and
    ''' ComputeHash then returns Nothing, so this method returns Nothing. Other failures are
    ''' rethrown as ApplicationException.
    ''' </summary>
    Protected Friend Shared Function GenerateKey(sourceObject As [Object]) As String
        If sourceObject Is Nothing Then
            Throw New ArgumentNullException("Null as parameter is not allowed")
        End If

        Try
            Return ComputeHash(ObjectToByteArray(sourceObject))
        Catch e As Exception
            Throw New ApplicationException("Could not definitely decide if object is serializable. Message:" & e.Message)
        End Try
    End Function

    Private Shared Function ComputeHash(objectAsBytes As Byte()) As String
        Dim md5 As New MD5CryptoServiceProvider()

        Try
            Dim result As Byte() = md5.ComputeHash(objectAsBytes)

            Dim sb As New StringBuilder()
            For i As Integer = 0 To result.Length - 1
                ' Each of MD5's 16 bytes becomes two uppercase hex digits, giving 32 characters.
                sb.Append(result(i).ToString("X2"))
            Next
            Return sb.ToString()
        Catch e As ArgumentNullException
            Console.WriteLine("Hash has not been generated.")
            Return Nothing
        End Try
    End Function

    Private Shared Function ObjectToByteArray(objectToSerialize As [Object]) As Byte()
        Dim fs As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        Try
            SyncLock locker
                formatter.Serialize(fs, objectToSerialize)
            End SyncLock
            Return fs.ToArray()
        Catch e As SerializationException
            Console.WriteLine("Error occurred during serialization. Message: " + e.Message)
            Return Nothing
        Finally
            fs.Close()
        End Try
    End Function
End Class
End Namespace
