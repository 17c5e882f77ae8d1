' Unpacks zlib-compressed data in two ways: a whole stream inflated into a byte array, or Base64
' text in the given encoding, decoded, inflated and read back as a string. Both methods replace
' any failure with a general exception carrying a fixed message, so the original error is lost.
Imports ICSharpCode.SharpZipLib.Zip.Compression.Streams
Imports System.IO
Imports System.IO.Compression

Public Class Zlib
    Public Shared Function DecompressZlib(ByVal source As Stream) As Byte()
        Dim decopmress As Byte() = Nothing
        Try
            Using unpackStream As New MemoryStream()
                Using packStream As New InflaterInputStream(source)
                    packStream.CopyTo(unpackStream)
                End Using
                decopmress = unpackStream.ToArray()
            End Using
        Catch ex As Exception
            Throw New Exception("Ошибка при распаковки архива zLib")
        End Try
        Return decopmress
    End Function

    Public Shared Function DecompressDeflateWrongHeader(ByVal source As Byte(), ByVal enc As Text.Encoding) As String
        Try
            Using deStream As New MemoryStream(), sourceStream As New MemoryStream(Convert.FromBase64String(enc.GetString(source)))
                ' These two bytes are the zlib header; DeflateStream reads only raw deflate data
                ' and would fail on them.
                sourceStream.ReadByte()
                sourceStream.ReadByte()
                Dim deflateStream As New DeflateStream(sourceStream, CompressionMode.Decompress)
                Dim sReader As New StreamReader(deflateStream, enc)
                Return sReader.ReadToEnd()
            End Using
        Catch ex As Exception
            Throw New Exception("Ошибка при распаковки архива zLib")
        End Try

    End Function

End Class
