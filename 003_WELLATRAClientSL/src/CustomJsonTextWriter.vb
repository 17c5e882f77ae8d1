' JSON writer that counts how many objects are open: CurrentDepth rises when an object starts and
' falls when it ends, so it can be read mid-serialization.
Imports System.IO
Imports Newtonsoft.Json

Public Class CustomJsonTextWriter
    Inherits JsonTextWriter

    Public Property CurrentDepth As Integer

    Public Sub New(textWriter As TextWriter)
        MyBase.New(textWriter)
    End Sub

    Public Overrides Sub WriteStartObject()
        CurrentDepth += 1
        MyBase.WriteStartObject()
    End Sub

    Public Overrides Sub WriteEndObject()
        CurrentDepth -= 1
        MyBase.WriteEndObject()
    End Sub
End Class
