' Encrypts and decrypts strings with AES-256 using a key and IV derived from a password and a
' random 32-byte salt; the salt is stored in front of the ciphertext and the result is
' Base64-encoded. Encrypt derives the salt, key and IV, then hands off to WriteMemoryStream to
' build the output. Decrypt splits the salt back off, derives the same key and IV, and calls
' DecryptWithAES. Built on that pair are helpers that encrypt every string property of an object,
' or a whole text file in place. Separate shared helpers generate random passwords, hourly
' timestamp strings shifted by the shared Delta, and an MD5 hex key from an object's binary
' serialization.
Imports System.IO
Imports System.Linq
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Namespace CryptoLibrary

Public NotInheritable Class SimplyCryptAES

    ''' <summary>
    ''' Salt length in bytes, and the exact size of the prefix that Encrypt writes and Decrypt
    ''' strips, so both sides must use the same value.
    ''' </summary>
    Private ReadOnly _saltSize As Integer
    Friend Const NonAlphabet = "{}[]()*^&%$#@!"
    ''' <summary>
    ''' Hour offset that all three timestamp methods add after converting to UTC; being Shared, one
    ''' change affects every caller.
    ''' </summary>
    Protected Friend Shared Delta As Integer = 0

    ''' <summary>
    ''' One lock shared by all instances, held around every binary serialization in
    ''' ObjectToByteArray.
    ''' </summary>
    Private Shared ReadOnly locker As New Object

    Public Sub New()
        _saltSize = 32
    End Sub

    ''' <summary>
    ''' Encrypts the plain text using AES encryption
    ''' </summary>
    ''' <param name="plainText"></param>
    ''' <param name="key"></param>
    ''' <returns>A base64 encrypted string</returns>
    Protected Friend Function Encrypt(plainText As String, key As String) As String

        'check arguments
        If [String].IsNullOrEmpty(plainText) Then
            ' Null or empty input comes back unchanged, so Decrypt, which does the same,
            ' round-trips it.
            Return plainText
        End If
        If [String].IsNullOrEmpty(key) Then
            Throw New ArgumentNullException("key")
        End If

        ' This constructor creates a fresh random salt of _saltSize bytes, so the same text and
        ' key give different output on each call.
        Using deriveBytes = New Rfc2898DeriveBytes(key, _saltSize)
            Dim saltBytes = deriveBytes.Salt
            Dim keyBytes = deriveBytes.GetBytes(32)
            ' Successive GetBytes calls continue one derived stream, so the IV is the 16 bytes
            ' after the key; Decrypt must request 32 then 16 in the same order to get the same
            ' pair.
            Dim ivBytes = deriveBytes.GetBytes(16)
            Using aes As New AesManaged()
                aes.KeySize = 256
                Using encryptor As ICryptoTransform = aes.CreateEncryptor(keyBytes, ivBytes)
                    Dim memoryStream As MemoryStream = Nothing
                    Dim cryptoStream As CryptoStream = Nothing
                    ' Output layout is salt followed by ciphertext. For "abc", 3 UTF-8 bytes pad
                    ' to one 16-byte block, making 32+16=48 bytes, which is 64 Base64 characters.
                    Return WriteMemoryStream(plainText, saltBytes, _
                                      encryptor, memoryStream, _
                                      cryptoStream)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Decrypts a base64-encrypted string
    ''' </summary>
    ''' <param name="ciphertext"></param>
    ''' <param name="key"></param>
    ''' <returns></returns>
    Protected Friend Function Decrypt(ciphertext As String, key As String) As String
        'check arguments
        If [String].IsNullOrEmpty(ciphertext) Then
            Return ciphertext
        End If
        If [String].IsNullOrEmpty(key) Then
            Throw New ArgumentNullException("key")
        End If

        'do decryption
        'base64-decode the ciphertext into a byte array
        Dim fullCipher = Convert.FromBase64String(ciphertext)
        'retrieve the salt bytes from the the start of the ciphertext byte array
        Dim saltBytes = fullCipher.Take(_saltSize).ToArray()
        'grab the rest of bytes from the ciphertext
        Dim cipherBytes = fullCipher.Skip(_saltSize).Take((fullCipher.Length) - _saltSize).ToArray()

        Using deriveBytes = New Rfc2898DeriveBytes(key, saltBytes)
            Dim keyBytes = deriveBytes.GetBytes(32)
            Dim ivBytes = deriveBytes.GetBytes(16)
            Return DecryptWithAES(cipherBytes, keyBytes, ivBytes)
        End Using
    End Function

    ''' <summary>
    ''' write memory stream
    ''' </summary>
    ''' <param name="plainText"></param>
    ''' <param name="saltBytes"></param>
    ''' <param name="encryptor"></param>
    ''' <param name="memoryStream"></param>
    ''' <param name="cryptoStream"></param>
    ''' <returns></returns>
    Private Function WriteMemoryStream(plainText As String, ByRef saltBytes As Byte(), _
                                        encryptor As ICryptoTransform, ByRef memoryStream As MemoryStream, _
                                        ByRef cryptoStream As CryptoStream) As String
        Try
            memoryStream = New MemoryStream()
            Dim cipherTextBytes() As Byte

            Try
                cryptoStream = New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
                ' Disposing the writer closes the CryptoStream, which writes the final padded
                ' block. ToArray is read only after this, or the last block would be missing.
                Using myWriter = New StreamWriter(cryptoStream)
                    myWriter.Write(plainText)
                End Using
            Finally
                If (cryptoStream IsNot Nothing) Then
                    cryptoStream.Dispose()
                End If
            End Try
            ' MemoryStream.ToArray still works after the stream has been closed by the writer
            ' above.
            cipherTextBytes = memoryStream.ToArray()

            ' saltBytes is ByRef because Array.Resize swaps in a new, larger array. The ciphertext
            ' is then copied in starting at offset _saltSize, just past the salt.
            Array.Resize(saltBytes, saltBytes.Length + cipherTextBytes.Length)
            Array.Copy(cipherTextBytes, 0, saltBytes, _saltSize, cipherTextBytes.Length)

            Return Convert.ToBase64String(saltBytes)
        Finally
            If (memoryStream IsNot Nothing) Then
                memoryStream.Dispose()
            End If
        End Try
    End Function

    Private Shared Function DecryptWithAES(ciphertextBytes As Byte(), keyBytes As Byte(), ivBytes As Byte()) As String

        ' The 32-byte key passed to CreateDecryptor sets the key size, so no KeySize assignment is
        ' needed here.
        Using aes As New AesManaged()
            Using decryptor As ICryptoTransform = aes.CreateDecryptor(keyBytes, ivBytes)

                'decrypt
                Dim memoryStream As MemoryStream = Nothing
                Dim cryptoStream As CryptoStream = Nothing
                Dim reader As StreamReader = Nothing

                Try
                    memoryStream = New MemoryStream(ciphertextBytes)
                    cryptoStream = New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)
                    reader = New StreamReader(cryptoStream)

                    ' The reader decodes the decrypted bytes as text, giving back what
                    ' StreamWriter wrote in Encrypt.
                    Return reader.ReadToEnd()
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
    ''' Each character comes from 4 random bytes read as a UInt32, taken modulo the length of the
    ''' allowed set. The default set has 25 lowercase letters, 25 uppercase, 10 digits and 6
    ''' specials, so 66 choices. A character repeated in Special or _addCharecter is picked more
    ''' often. A length of 0 gives an empty string.
    ''' </summary>
    Public Shared Function CreateRandomPassword(passwordLength As Integer, Optional ByVal _addCharecter As String = "", Optional ByVal Special As String = "!@$?_-") As String
        Dim allowedCharacters As String = String.Format("abcdefghijkmnopqrstuvwxyzABCDEFGHJKLMNOPQRSTUVWXYZ0123456789{0}{1}", Special, _addCharecter)
        Dim generatedPassword(passwordLength - 1) As Char

        Using rd As New RNGCryptoServiceProvider()
            Dim buffer(3) As Byte
            For i As Integer = 0 To passwordLength - 1
                rd.GetBytes(buffer)
                generatedPassword(i) = allowedCharacters(CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(allowedCharacters.Length)))
            Next
        End Using

        Return New String(generatedPassword)

    End Function

    ''' <summary>
    ''' Получение текущей временой метки
    ''' </summary>
    ''' <returns></returns>
    Friend Shared Function GetTimeStamp() As String
        Dim res As DateTime = DateAndTime.Now
        res = res.ToUniversalTime
        res = res.AddHours(Delta)
        ' Characters other than format specifiers are copied as-is, so the result is '#'-separated
        ' day, four-digit year, month and 12-hour clock hour (hh, 01–12).
        Return res.ToString("#dd#yyyy#MM#hh")
    End Function

    ''' <summary>
    ''' Получение предыдущей временой метки
    ''' </summary>
    ''' <returns></returns>
    Friend Shared Function GetTimeStampPrev() As String
        Dim res As DateTime = DateAndTime.Now
        ' Here the hour is moved back in local time before the UTC conversion and the Delta shift
        ' that GetTimeStamp applies.
        res = res.AddHours(-1)
        res = res.ToUniversalTime
        res = res.AddHours(Delta)
        Return res.ToString("#dd#yyyy#MM#hh")
    End Function

    ''' <summary>
    ''' Получение следующей временой метки
    ''' </summary>
    ''' <returns></returns>
    Friend Shared Function GetTimeStampNext() As String
        Dim res As DateTime = DateAndTime.Now
        ' Here the hour is moved forward in local time before the same UTC conversion and Delta
        ' shift.
        res = res.AddHours(1)
        res = res.ToUniversalTime
        res = res.AddHours(Delta)
        Return res.ToString("#dd#yyyy#MM#hh")
    End Function

    ''' <summary>
    ''' Only String-typed properties are replaced. Each is encrypted with its property name
    ''' prepended to the key, so equal values in two properties give unrelated ciphertexts. The
    ''' object is changed in place and the same reference is returned.
    ''' </summary>
    Protected Friend Function EncryptClass(Of T)(obj As T, key As String) As T
        Dim type = obj.GetType
        Dim props = type.GetProperties
        For Each p In props
            If p.PropertyType Is GetType(String) Then
                p.SetValue(obj, Encrypt(CStr(p.GetValue(obj, Nothing)), p.Name & key), Nothing)
            End If
        Next
        Return obj
    End Function

    ''' <summary>
    ''' Must get the same key that EncryptClass used, because each property's key is rebuilt as
    ''' property name plus key. Null or empty properties stay as they are.
    ''' </summary>
    Protected Friend Function DecryptClass(Of T)(obj As T, key As String) As T
        Dim type = obj.GetType
        Dim props = type.GetProperties
        For Each p In props
            If p.PropertyType Is GetType(String) Then
                p.SetValue(obj, Decrypt(CStr(p.GetValue(obj, Nothing)), p.Name & key), Nothing)
            End If
        Next
        Return obj
    End Function

    Protected Friend Sub EncryptFile(_fileName As String, _key As String)
        ' Overwrites the file with the Base64 text; DecriptFile with the same key restores the
        ' original content.
        File.WriteAllText(_fileName, Encrypt(File.ReadAllText(_fileName), _key))
    End Sub

    Protected Friend Sub DecriptFile(_fileName As String, _key As String)
        File.WriteAllText(_fileName, Decrypt(File.ReadAllText(_fileName), _key))
    End Sub

    Protected Friend Function ReadEncryptedFile(_fileName As String, _key As String) As String
        ' Decrypts into memory only; the file on disk is not changed.
        Return Decrypt(File.ReadAllText(_fileName), _key)
    End Function

    Protected Friend Shared Function GenerateKey(sourceObject As Object) As String
        Dim key As String = ""
        If sourceObject Is Nothing Then
            Throw New ArgumentNullException("Null as parameter is not allowed")
        End If
        Try
            ' If serialization fails with SerializationException, ObjectToByteArray returns
            ' Nothing. ComputeHash then catches the resulting ArgumentNullException and returns
            ' Nothing, so the caller gets Nothing instead of an exception. Other failures are
            ' wrapped in ApplicationException.
            key = ComputeHash(ObjectToByteArray(sourceObject))
            Return key
        Catch ex As Exception
            Throw New ApplicationException("Could not definitely decide if object is serializable. Message:" & ex.Message)
        End Try
    End Function

    Private Shared Function ComputeHash(objectAsBytes As Byte()) As String
        Dim md5 As MD5 = New MD5CryptoServiceProvider()
        Try
            Dim result As Byte() = md5.ComputeHash(objectAsBytes)
            ' Build the final string by converting each byte
            ' into hex and appending it to a StringBuilder
            Dim sb = New StringBuilder()
            For i = 0 To result.Length - 1
                ' "X2" gives two uppercase hex digits per byte, so the 16-byte MD5 result becomes
                ' 32 characters.
                sb.Append(result(i).ToString("X2"))
            Next i
            ' And return it
            Return sb.ToString()
        Catch ex As ArgumentNullException
            'catch ArgumentNullException if objectAsBytes is null
            Console.WriteLine("Hash has not been generated.")
            Return Nothing
        End Try
    End Function

    Private Shared Function ObjectToByteArray(objectToSerialize As [Object]) As Byte()
        Dim fs = New MemoryStream()
        Dim formatter = New BinaryFormatter()
        Try
            ' Serialize the object into the stream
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
