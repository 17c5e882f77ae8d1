Imports System.IO
Imports System.Security.Cryptography
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.Service.CryptoLibrary

''' <summary>The rules the service's start and its 1C endpoint rest on, in this process.</summary>
Public Class RulesTests

    ''' <summary>This assembly's ID as a caller's own LibSecurity gives it: its hash, encrypted with the caller key.</summary>
    Private Shared Function CallerID() As String
        Dim hash As String
        Using fs = File.OpenRead(GetType(RulesTests).Assembly.Location)
            hash = BitConverter.ToString(MD5.Create().ComputeHash(fs)).Replace("-", "")
        End Using
        Return New SimplyCryptAES().Encrypt(hash, Now.ToString("ddhMMh") & "<CALLER_ID_KEY>")
    End Function

    <Fact>
    Public Sub IntegrityCheckPassesTheUnmodifiedLibraryAndReportsAChangedOne()
        Dim library = New Dictionary(Of String, Func(Of String)) From {{"WELLATRA.Client.SL", Function() SL.API.LibSecurity.ID}}
        Assert.Empty(API.LibSecurity.GetIDs(library, CallerID()))
        Assert.Equal({"*"}, API.LibSecurity.GetIDs(library, "not an id"))

        Dim changed = New Dictionary(Of String, Func(Of String)) From {{"WELLATRA.Client.SL", Function() New SimplyCryptAES().Encrypt("0", "<LIBRARY_ID_KEY>" & Now.ToString("ddMMhh"))}}
        Assert.Single(API.LibSecurity.GetIDs(changed, CallerID()))
    End Sub

    <Fact>
    Public Sub TestclassLeavesTheLibraryOffForACallerWithoutItsOwnCheck()
        SL.API.LibSecurity.CID(New SimplyCryptAES().Encrypt("0", Now.ToString("ddhMMh") & "<CALLER_ID_KEY>"))
        SL.API.LibSecurity.testclass()
        SL.SharedObject.AppConfig = Nothing
        SL.SharedObject.Load()
        Assert.Null(SL.SharedObject.AppConfig)
    End Sub

    <Fact>
    Public Sub EveryOneCOperationRefusesAnUnknownKey()
        SL.API.LibSecurity.CID(CallerID())
        SL.SharedObject.AppConfig = New AppConfig()
        SL.SharedObject.AppConfig.OneSDataBases.Add(New OneSDatabaseConfig With {.Name = "1C", .SecretKey = "KEY1C"})
        SL.SharedObject.Save()

        Dim calc As New CalculatorService()
        Assert.Equal("01", XElement.Parse(calc.GetBills("WRONG#%7701000000")).<error>.<code>.Value)
        Assert.Equal("01", XElement.Parse(calc.GetDT("WRONG#%x#%01.01.2024#%31.01.2024")).<error>.<code>.Value)
    End Sub
End Class
