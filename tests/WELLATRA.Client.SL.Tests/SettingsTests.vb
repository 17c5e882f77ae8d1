Imports System.IO
Imports System.Security.Cryptography
Imports WELLATRA.Client.SL.CryptoLibrary
Imports WELLATRA.Client.SL.Data.Config

Public Class SettingsTests

    ''' <summary>Passes the library's integrity check as a caller does: this assembly's hash, encrypted with the caller key.</summary>
    Friend Shared Sub PassIntegrityCheck()
        Dim hash As String
        Using fs = File.OpenRead(GetType(SettingsTests).Assembly.Location)
            hash = BitConverter.ToString(MD5.Create().ComputeHash(fs)).Replace("-", "")
        End Using
        API.LibSecurity.CID(New SimplyCryptAES().Encrypt(hash, Now.ToString("ddhMMh") & "<CALLER_ID_KEY>"))
    End Sub

    Private Shared ReadOnly SettingsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PELROBEX", "wellaTraClient", "AppConfig.bin")

    <Fact>
    Public Sub SettingsAreSavedEncryptedAndReadBack()
        PassIntegrityCheck()
        Assert.True(API.LibSecurity.IS)
        SharedObject.AppConfig = New AppConfig With {.ClietnName = "Склад 1", .ServiceCheckPeriod = 7}
        SharedObject.AppConfig.OneSDataBases.Add(New OneSDatabaseConfig With {.Name = "1C"})
        SharedObject.Save()
        Assert.DoesNotContain("Склад 1", File.ReadAllText(SettingsFile))

        SharedObject.AppConfig = Nothing
        SharedObject.Load()
        Assert.Equal("Склад 1", SharedObject.AppConfig.ClietnName)
        Assert.Equal(7, SharedObject.AppConfig.ServiceCheckPeriod)
        Assert.Equal("1C", SharedObject.AppConfig.OneSDataBases.Single().Name)
        Assert.DoesNotContain("Склад 1", File.ReadAllText(SettingsFile))
    End Sub

    <Fact>
    Public Sub PlainXmlSettingsAreReadAndThenEncryptedInPlace()
        Dim file = Path.Combine(Path.GetTempPath(), "plain-" & Guid.NewGuid().ToString() & ".bin")
        IO.File.WriteAllText(file, "<?xml version=""1.0""?><AppConfig><ClietnName>Plain</ClietnName></AppConfig>")
        Dim cfg = DataWorker(Of AppConfig).load(file, UseCrypt:=True)
        Assert.Equal("Plain", cfg.ClietnName)
        Assert.DoesNotContain("Plain", IO.File.ReadAllText(file))
        Assert.Equal("Plain", DataWorker(Of AppConfig).load(file, UseCrypt:=True).ClietnName)
    End Sub
    <Fact>
    Public Sub MissingSettingsFileGivesDefaultSettings()
        Dim cfg = DataWorker(Of AppConfig).load(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bin"), UseCrypt:=True)
        Assert.Equal(15, cfg.ServiceCheckPeriod)
        Assert.Empty(cfg.DataBases)
    End Sub

    <Fact>
    Public Sub PipeMessageKeepsDefaultsForMissingFields()
        Dim msg = NamedPipe.Message.Deserialize("{""Text"":""restart"",""Type"":2}")
        Assert.Equal(NamedPipe.Message.Types.Command, msg.Type)
        Assert.Equal("Notification", msg.ID)
        Assert.Equal("restart", NamedPipe.Message.Deserialize(msg.Serialize()).Text)
    End Sub
End Class
