' Checks assembly files against encrypted tokens. Each file is reduced to its MD5 hex string, and
' tokens are SimplyCryptAES ciphertexts whose keys embed the current date and hour. ID and myID
' produce tokens for this assembly's own file. CID, testclass and GetIDs decrypt a token and
' compare it with the hash of the calling assembly's file, store the outcome in the shared flag
' exposed by [IS], and call Application.aj on success. GetIDs also checks referenced assemblies
' named in a filter. Because the keys come from the clock, a token only decrypts correctly while
' the day, month and hour still match those used when it was made.
Imports System.IO
Imports System.Security.Cryptography
Imports WELLATRA.Client.SL.CryptoLibrary


Namespace API
    Public NotInheritable Class LibSecurity

        ''' <summary>
        ''' Caller key format "ddhMMh": at 3 PM on 7 May it gives "073053", which is day, 12-hour
        ''' hour, month and hour again. The same key is rebuilt in CID, testclass and GetIDs.
        ''' </summary>
        Protected Friend Shared ReadOnly Property myID As String
            Get
                Return New CryptoLibrary.SimplyCryptAES().Encrypt(HashFromFile(System.Reflection.Assembly.GetExecutingAssembly.Location), DateAndTime.Now.ToString("ddhMMh") & "<CALLER_ID_KEY>")

            End Get
        End Property
        Public Shared ReadOnly Property ID As String
            Get
                ' The library key puts the fixed text first and uses "ddMMhh" ("070503" for the
                ' same moment). GetIDs decrypts filter tokens with this key.
                Return New CryptoLibrary.SimplyCryptAES().Encrypt(HashFromFile(System.Reflection.Assembly.GetExecutingAssembly.Location), "<LIBRARY_ID_KEY>" & DateAndTime.Now.ToString("ddMMhh"))

            End Get
        End Property
        ''' <summary>
        ''' False until a check succeeds. A hash mismatch sets it back to False, but a check that
        ''' throws leaves it unchanged.
        ''' </summary>
        Protected Friend Shared ReadOnly Property [IS] As Boolean
            Get
                Return _is
            End Get
        End Property
        ' Real SOFTS . Dont Move
        Private Shared _is As Boolean = False

        ''' <exception cref="FileNotFoundException"></exception>
        Private Shared Function HashFromFile(ByVal filepath As String) As String
            ' Produces the whole-file MD5 as 32 uppercase hex characters with no dashes.
            ' FileShare.ReadWrite allows reading a file that others hold open for writing.
            If Not File.Exists(filepath) Then Throw New FileNotFoundException("Could find  not specified  the File.", filepath)
            'this byte array is going to be used to hold the Hash code
            Dim list_() As Byte
            'create an MD5shs program 
            Dim m As MD5 = New MD5CryptoServiceProvider()
            'and a file stream to stream the File to obtian the hash
            Dim fs As Stream = New FileStream(filepath, _
                                              FileMode.Open, _
                                              FileAccess.Read, _
                                              FileShare.ReadWrite)

            'get the Hash code
            list_ = m.ComputeHash(fs)
            'convert the List_ back to a string
            Dim result As String = BitConverter.ToString(list_)

            'return result
            Return result.Replace("-", String.Empty)

        End Function

        Public Overloads Shared Sub CID(ByVal _s As String)

            Try
                ' Any exception, such as a bad ciphertext or a missing file, is swallowed by the
                ' empty Catch.
                If Not HashFromFile(System.Reflection.Assembly.GetCallingAssembly.Location) =
                    New CryptoLibrary.SimplyCryptAES().Decrypt(_s,
                        DateAndTime.Now.ToString("ddhMMh") & "<CALLER_ID_KEY>") Then
                    _is = False
                Else
                    _is = True
                    Application.aj()
                End If

            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' CID for a caller that hands over no ID (the service): the ID is the one the caller's own
        ''' copy of this class gives (its myID), checked against the caller's file as CID does.
        ''' </summary>
        Public Shared Sub testclass()
            ' Captured before the Try so it still refers to the assembly that called testclass.
            Dim caller = System.Reflection.Assembly.GetCallingAssembly
            Try
                ' Looks up the type named "<caller assembly name>.API.LibSecurity" and reads its
                ' non-public static myID. A missing type throws, because throwOnError is True, and
                ' the empty Catch swallows it.
                Dim callerID = caller.GetType(caller.GetName.Name & ".API.LibSecurity", True).GetProperty("myID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
                If Not HashFromFile(caller.Location) =
                    New CryptoLibrary.SimplyCryptAES().Decrypt(callerID,
                        DateAndTime.Now.ToString("ddhMMh") & "<CALLER_ID_KEY>") Then
                    _is = False
                Else
                    _is = True
                    Application.aj()
                End If

            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Returns problems as a list. "*" means the caller's own check failed or threw. Each extra
        ''' item is the hash of a filtered referenced assembly whose token does not match. An empty
        ''' list means everything passed. Unlike CID, a mismatch here does not reset the flag.
        ''' </summary>
        Friend Shared ReadOnly Property GetIDs(ByVal _filter As Dictionary(Of String, Func(Of String)), ByVal _l As String) As IList(Of String)
            Get
                Dim empty As IList(Of String) = New List(Of String)
                Try
                    If Not HashFromFile(System.Reflection.Assembly.GetCallingAssembly.Location) =
                         New CryptoLibrary.SimplyCryptAES().Decrypt(_l,
                             DateAndTime.Now.ToString("ddhMMh") & "<CALLER_ID_KEY>") Then
                        empty.Add("*")
                    Else
                        _is = True
                        Application.aj()
                    End If

                Catch ex As Exception
                    empty.Add("*")

                End Try
                ' Only referenced assemblies whose names are keys in _filter are checked. Each one
                ' is loaded by full name, and its token comes from invoking the matching Func.
                ' Exceptions in this loop are not caught and reach the caller.
                For Each addins In System.Reflection.Assembly.GetCallingAssembly.GetReferencedAssemblies.Where(Function(elem) _filter.ContainsKey(elem.Name)).Select(Function(elem) elem)
                    Dim _asm = System.Reflection.Assembly.Load(addins.ToString)
                    If Not HashFromFile(_asm.Location) = New CryptoLibrary.SimplyCryptAES().Decrypt(_filter(addins.Name).Invoke, "<LIBRARY_ID_KEY>" & DateAndTime.Now.ToString("ddMMhh")) Then
                        empty.Add(HashFromFile(_asm.Location))
                    End If
                Next
                Return empty
            End Get
        End Property


    End Class
End Namespace
