' Stand-in for the NamedPipeWrapper package, which no registry here serves. A server and a client
' over System.IO.Pipes that carry each message as one line of JSON; only the members this
' project calls.
Imports System.IO
Imports System.IO.Pipes
Imports System.Threading
Imports Newtonsoft.Json

Public Class NamedPipeServer(Of T As Class)
    Private ReadOnly _pipeName As String
    Private ReadOnly _clients As New List(Of StreamWriter)
    Private _running As Boolean

    Public Event ClientConnected()
    Public Event ClientMessage(message As T)

    Public Sub New(pipeName As String)
        _pipeName = pipeName
    End Sub

    Public Sub Start()
        _running = True
        Dim listener As New Thread(AddressOf Listen) With {.IsBackground = True}
        listener.Start()
    End Sub

    Public Sub [Stop]()
        _running = False
        SyncLock _clients
            For Each w In _clients
                Try
                    w.BaseStream.Dispose()
                Catch
                End Try
            Next
            _clients.Clear()
        End SyncLock
    End Sub

    ''' <summary>Sends the message to every connected client.</summary>
    Public Sub PushMessage(message As T)
        Dim line = JsonConvert.SerializeObject(message)
        SyncLock _clients
            For Each w In _clients.ToArray()
                Try
                    w.WriteLine(line)
                    w.Flush()
                Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
                    ' That client has gone: its reader closed the pipe at the end of its stream.
                    _clients.Remove(w)
                End Try
            Next
        End SyncLock
    End Sub

    Private Sub Listen()
        While _running
            Dim pipe As New NamedPipeServerStream(_pipeName, PipeDirection.InOut, NamedPipeServerStream.MaxAllowedServerInstances, PipeTransmissionMode.Byte, PipeOptions.Asynchronous)
            pipe.WaitForConnection()
            If Not _running Then pipe.Dispose() : Exit While
            SyncLock _clients
                _clients.Add(New StreamWriter(pipe))
            End SyncLock
            RaiseEvent ClientConnected()
            Dim reader As New Thread(Sub() ReadLines(pipe, Sub(m) RaiseEvent ClientMessage(m))) With {.IsBackground = True}
            reader.Start()
        End While
    End Sub

    Friend Shared Sub ReadLines(pipe As Stream, handler As Action(Of T))
        Try
            Using r As New StreamReader(pipe)
                Dim line = r.ReadLine()
                While line IsNot Nothing
                    handler(JsonConvert.DeserializeObject(Of T)(line))
                    line = r.ReadLine()
                End While
            End Using
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
    End Sub
End Class

Public Class NamedPipeClient(Of T As Class)
    Private ReadOnly _pipeName As String
    Private _pipe As NamedPipeClientStream
    Private _writer As StreamWriter

    Public Event ServerMessage(message As T)

    Public Sub New(pipeName As String)
        _pipeName = pipeName
    End Sub

    ''' <summary>Connects to the server on this machine, waiting at most timeout milliseconds.</summary>
    Public Sub Start(Optional timeout As Integer = Timeout.Infinite)
        _pipe = New NamedPipeClientStream(".", _pipeName, PipeDirection.InOut, PipeOptions.Asynchronous)
        _pipe.Connect(timeout)
        _writer = New StreamWriter(_pipe)
        Dim reader As New Thread(Sub() NamedPipeServer(Of T).ReadLines(_pipe, Sub(m) RaiseEvent ServerMessage(m))) With {.IsBackground = True}
        reader.Start()
    End Sub

    Public Sub PushMessage(message As T)
        _writer.WriteLine(JsonConvert.SerializeObject(message))
        _writer.Flush()
    End Sub

    Public Sub [Stop]()
        If _pipe IsNot Nothing Then _pipe.Dispose()
    End Sub
End Class
