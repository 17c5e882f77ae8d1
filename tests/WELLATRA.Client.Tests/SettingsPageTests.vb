Imports WELLATRA.Client.SL
Imports WELLATRA.Client.SL.Data.Config

''' <summary>
''' The rules the settings page (001 PageTwiks) rests on that run without WPF: its connection list
''' is bound to AppConfig.DatabaseAll, and its "discard changes" puts back a CloneJson snapshot.
''' </summary>
Public Class SettingsPageTests

    <Fact>
    Public Sub ConnectionListShowsEveryKindAndIsToldOfChanges()
        Dim cfg As New AppConfig
        cfg.DataBases.Add(New AltaDatabaseConfig With {.Name = "Альта"})
        Dim changed As New List(Of String)
        AddHandler cfg.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)

        cfg.OneSDataBases.Add(New OneSDatabaseConfig With {.Name = "1С"})
        cfg.AltaImportDataBases.Add(New AltaImportDatabaseConfig With {.Name = "EDO"})

        Assert.Equal({"Альта", "1С", "EDO"}, cfg.DatabaseAll.Select(Function(d) CStr(CObj(d).Name)))
        Assert.Equal(2, changed.Where(Function(n) n = "DatabaseAll").Count())
    End Sub

    <Fact>
    Public Sub DiscardingChangesRestoresAddedAndRemovedConnections()
        SharedObject.AppConfig = New AppConfig
        SharedObject.AppConfig.DataBases.Add(New AltaDatabaseConfig With {.Name = "A", .ConServerName = "127.0.0.1,1433"})
        SharedObject.AppConfig.OneSDataBases.Add(New OneSDatabaseConfig With {.Name = "B"})
        Dim key = SharedObject.AppConfig.OneSDataBases(0).SecretKey
        Dim previosSettings = SharedObject.AppConfig.CloneJson

        SharedObject.AppConfig.DataBases.Clear()
        SharedObject.AppConfig.OneSDataBases.Add(New OneSDatabaseConfig With {.Name = "C"})
        SharedObject.AppConfig = previosSettings

        Assert.Equal("127.0.0.1,1433", SharedObject.AppConfig.DataBases.Single().ConServerName)
        Assert.Equal(key, SharedObject.AppConfig.OneSDataBases.Single().SecretKey)
        SharedObject.AppConfig.AltaEDDataBases.Add(New AltaEDDatabaseConfig)
        Assert.True(SharedObject.AppConfig.IsModify)
    End Sub
End Class
