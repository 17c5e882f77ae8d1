' Produces and checks hour-dependent identifiers built from the MD5 hash of assembly files. The
' hash is AES-encrypted with a fixed key text joined to the current day, month and 12-hour hour.
' Identifiers from ID are what GetIDs expects the filter delegates to return. Identifiers from
' myID are what CID and GetIDs decrypt and compare against the calling assembly's own hash. A
' match sets the shared _is flag read through [IS]. Producer and checker must build the key in the
' same hour, or the decrypted hash differs.
Imports System.Reflection


Imports System.IO
Imports System.Security.Cryptography
Imports WELLATRA.Client.CryptoLibrary

Namespace API
Public NotInheritable Class LibSecurity
    Private Shared _is As Boolean = False

    ''' <summary>
    ''' Идентификатор для подключения Прикладная Библиотека 
    ''' </summary>
    Public Shared ReadOnly Property ID() As String
        Get

            ' The key puts the fixed text first and the date in "ddMMhh" form. At 14:xx on 5 March
            ' that date text is "050302", so the identifier changes every hour.
            Dim _m As New SimplyCryptAES()

            Dim myID = _m.Encrypt(HashFromFile(Assembly.GetExecutingAssembly.Location), "<LIBRARY_ID_KEY>" & Now.ToString("ddMMhh"))

            Return myID
        End Get

    End Property

    Protected Friend Shared ReadOnly Property myID As String
        Get

            Dim _m As New SimplyCryptAES()

            ' Uses the "ddhMMh" form with the fixed text last, unlike ID, so the two identifiers
            ' cannot stand in for each other. At 14:xx on 5 March the prefix is "052032", because
            ' a single h gives the hour without a leading zero.
            Dim encodedID = _m.Encrypt(HashFromFile(Assembly.GetExecutingAssembly.Location), Now.ToString("ddhMMh") & "<CALLER_ID_KEY>")

            Return encodedID
        End Get

    End Property

    ''' <summary>
    ''' Проверка идентификатора
    ''' </summary>
    ''' <param name="_s">Идентификатор для проверки</param>

    Public Shared Sub CID(_s As String)
        ' Any exception, including a decrypt failure or a missing caller file, is swallowed, and
        ' _is keeps whatever value it had before.
        Try
            Dim _m As New SimplyCryptAES()


            ' GetCallingAssembly is the assembly whose code invoked CID, so each caller must pass
            ' an identifier made from its own file.
            If HashFromFile(Assembly.GetCallingAssembly.Location) <> _m.Decrypt(_s, Now.ToString("ddhMMh") & "<CALLER_ID_KEY>") Then

                _is = False
            Else
                _is = True
                Application.al()
            End If

        Catch ex As Exception
        End Try

    End Sub
    Protected Friend Shared ReadOnly Property [IS] As Boolean
        Get
            Return _is
        End Get
    End Property

    ''' <summary>
    ''' Returns a list that is empty when every check passes. It holds "*" when the caller's
    ''' identifier fails, plus the current hash of each filtered referenced assembly whose expected
    ''' identifier does not match.
    ''' </summary>
    Friend Shared ReadOnly Property GetIDs(_filter As Dictionary(Of String, Func(Of String)), _l As String) As IList(Of String)
        Get
            Dim lst As New List(Of String)
            Try

                Dim _m As New SimplyCryptAES()


                ' A mismatch only records "*" and leaves _is unchanged.
                If HashFromFile(Assembly.GetCallingAssembly.Location) <> _m.Decrypt(_l, Now.ToString("ddhMMh") & "<CALLER_ID_KEY>") Then

                    lst.Add("*")
                Else
                    _is = True
                    Application.al()

                End If

            Catch ex As Exception
                lst.Add("*")
            End Try

            ' Only referenced assemblies whose simple name is a key in _filter are checked; each
            ' key's delegate must return that assembly's ID value.
            For Each elem In From q In Assembly.GetCallingAssembly.GetReferencedAssemblies Where _filter.ContainsKey(q.Name) Select q
                Dim assm = Assembly.Load(elem.ToString)

                '1. Пересчитываем подпись сборки
                Dim _m As New SimplyCryptAES()
                ' This comparison uses the ID key form, not the myID form used above.
                If HashFromFile(assm.Location) <> _m.Decrypt(_filter(elem.Name).Invoke, "<LIBRARY_ID_KEY>" & Now.ToString("ddMMhh")) Then
                    lst.Add(HashFromFile(assm.Location))
                End If


            Next


            Return lst

        End Get
    End Property

    ''' <summary>
    ''' Returns the MD5 digest as 32 uppercase hex characters with the dashes from BitConverter
    ''' removed. It throws FileNotFoundException when the path does not exist.
    ''' </summary>
    Private Shared Function HashFromFile(filepath As String) As String
        If Not System.IO.File.Exists(filepath) Then
            Throw New System.IO.FileNotFoundException("Could find  not specified  the File.", filepath)
        End If

        Dim md5 As New MD5CryptoServiceProvider()
        ' FileShare.ReadWrite lets the file be hashed while another process has it open for
        ' writing.
        Dim stream As Stream = New FileStream(filepath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Return BitConverter.ToString(md5.ComputeHash(stream)).Replace("-", String.Empty)
    End Function

End Class
End Namespace
