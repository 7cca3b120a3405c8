Imports solroTix
Imports solroTix.solroTixNav.Utilities

''' <summary>
''' Shares the 本機伺服器 fixture, so the local update server is up before these tests run.
''' </summary>
<Collection("本機")>
Public Class solroTixTests
    <Fact>
    Public Sub 導覽取回應答的連結_都不應答時用預設()
        Dim 導覽 As NavigatorWebPage = NavigatorWebPage.getInstance()
        ' _links is private and set by reflection; port 1 on loopback refuses connections, so that
        ' entry never answers.
        Dim 連結 = GetType(NavigatorWebPage).GetField("_links", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        連結.SetValue(導覽, New String() {"http://127.0.0.1:1/", 本機伺服器.網址})
        ' getLink skips the unreachable entry and returns the first that answers.
        Assert.Equal(本機伺服器.網址, 導覽.getLink())
        連結.SetValue(導覽, New String() {"http://127.0.0.1:1/"})
        ' With no entry answering, a fixed default is returned.
        Assert.Equal("http://navigate-stage.example", 導覽.getLink())
    End Sub

    <Fact>
    Public Sub 下載寫入檔案並通知_轉址後亦然()
        Dim 下載 As New solroTixClass()
        Dim 完畢網址 As String = Nothing
        AddHandler 下載.下載完畢, Sub(網址, 位置, 檔名, 版本) 完畢網址 = 網址
        Dim 資料夾 As String = 新資料夾()
        Dim 錯誤 As String = ""
        Assert.True(下載.下載(本機伺服器.網址 & "tw/check.ini", 資料夾 & "\a\check.ini", "check.ini", "1014", "", 錯誤))
        Assert.Equal(本機伺服器.網址 & "tw/check.ini", 完畢網址)
        Assert.Equal(File.ReadAllText(Path.Combine(本機伺服器.專案根(), "stubs", "updateserver", "tw", "check.ini")), File.ReadAllText(Path.Combine(資料夾, "a", "check.ini")))
        ' The server redirects tw to tw/, so the event reports the redirected URL and the saved
        ' file is the folder listing.
        Assert.True(下載.下載(本機伺服器.網址 & "tw", 資料夾 & "\b\index.html", "index.html", "1014", "", 錯誤))
        Assert.Equal(本機伺服器.網址 & "tw/", 完畢網址)
        Assert.Contains("check.ini", File.ReadAllText(Path.Combine(資料夾, "b", "index.html")))
    End Sub

    <Fact>
    Public Sub 下載連不上時通知錯誤()
        Dim 下載 As New solroTixClass()
        Dim 錯誤位置 As String = Nothing
        AddHandler 下載.下載錯誤, Sub(位置, 檔名, 版本, 相對路徑) 錯誤位置 = 位置
        Dim 錯誤 As String = ""
        ' Port 1 refuses; the event gives the save path and the error text comes back through the
        ' ByRef argument.
        Assert.False(下載.下載("http://127.0.0.1:1/check.ini", "/tmp\check.ini", "check.ini", "1014", "", 錯誤))
        Assert.Equal("/tmp\check.ini", 錯誤位置)
        Assert.NotEmpty(錯誤)
    End Sub

    <Fact>
    Public Sub 錯誤碼轉成訊息_未知的照原樣()
        Dim 聚焦 As New 聚焦Class()
        Assert.Equal("moLo登入逾時 - (805)", 聚焦.focusErrorConvert("805"))
        Assert.Equal("999", 聚焦.focusErrorConvert("999"))
    End Sub

    <Fact>
    Public Sub 安裝狀態以標記檔記住()
        ' The marker file is deleted before and after so the state starts absent and does not leak
        ' into other runs.
        File.Delete(Application.StartupPath & "\installedstate.ini")
        Assert.False(MsgHandler.getInstance().readState())
        MsgHandler.getInstance().writeState()
        Assert.True(MsgHandler.getInstance().readState())
        File.Delete(Application.StartupPath & "\installedstate.ini")
    End Sub

    <Fact>
    Public Sub ap登入帶參數在遊戲資料夾啟動_找不到時說明()
        Dim 資料夾 As String = 新資料夾()
        Dim 遊戲 As String = Path.Combine(資料夾, "gameupdater.exe")
        寫入腳本(遊戲, "echo ""$(pwd) $@"" > started")
        Dim 錯誤 As String = ""
        Assert.True(New Molo登入Class().ap登入(錯誤, 遊戲, "/u:user /t:token"))
        ' The game starts asynchronously and the shell creates started before echo fills it, so
        ' the wait needs non-empty content.
        Assert.True(等到(Function() File.Exists(Path.Combine(資料夾, "started")) AndAlso File.ReadAllText(Path.Combine(資料夾, "started")) <> "", 10))
        ' Shows the working folder is the game's own and the arguments pass through as given.
        Assert.Equal(資料夾 & " /u:user /t:token", File.ReadAllText(Path.Combine(資料夾, "started")).Trim())
        ' Starting a missing file throws, so ap登入 returns False with the message set.
        Assert.False(New Molo登入Class().ap登入(錯誤, Path.Combine(資料夾, "missing.exe"), ""))
        Assert.NotEmpty(錯誤)
    End Sub

    <Fact>
    Public Sub HTTP_POST失敗時回傳錯誤訊息()
        Dim 回應 As String = ""
        Assert.False(HTTP_POST("http://127.0.0.1:1/", "a=1", 回應, 1000))
        Assert.NotEmpty(回應)
    End Sub

    <Fact>
    Public Sub 寫入的遊戲路徑由setInfo讀回()
        Dim 路徑 As String = 新資料夾()
        Assert.True(寫入game路徑("jxgame", 路徑))
        ' setInfo opens the config file each call, so it sees the value just saved.
        Assert.Equal(路徑, setInfo("jxgame"))
    End Sub
End Class
