Imports UpDatemoLo

<Collection("本機")>
Public Class 更新Tests
    ''' <summary>
    ''' The mirror's tw folder, holding per-version folders such as m1013 and m1014.
    ''' </summary>
    Private ReadOnly 伺服器資料 As String = Path.Combine(本機伺服器.專案根(), "stubs", "updateserver", "tw")

    ''' <summary>
    ''' An app folder whose check.ini names that version and the test's mirror, with a solroTix.exe that leaves a mark when started.
    ''' </summary>
    Private Function 程式資料夾(ByVal 版號 As String) As String
        Dim 根 As String = 新資料夾()
        File.WriteAllText(Path.Combine(根, "check.ini"), 版號 & vbLf & 本機伺服器.網址 & vbLf)
        寫入腳本(Path.Combine(根, "solroTix.exe"), "touch started")
        Return 根
    End Function

    Private Sub 執行更新(ByVal 根 As String)
        Dim 表單 As New UpDateF()
        表單.根目錄 = 根 & "\"
        表單.Show()
        ' The updater closes its own form when done, then starts the app folder's solroTix.exe,
        ' whose script leaves the started mark.
        Assert.True(等到(Function() 表單.IsDisposed, 30))
        Assert.True(等到(Function() File.Exists(Path.Combine(根, "started")), 10))
    End Sub

    <Fact>
    Public Sub 更新把新版檔案搬進程式資料夾後啟動solroTix()
        ' Starting at 1012 against the mirror's 1014 takes files from both m1013 and m1014.
        Dim 根 As String = 程式資料夾("1012")
        執行更新(根)
        Assert.Equal(File.ReadAllText(Path.Combine(伺服器資料, "m1014", "news.txt")), File.ReadAllText(Path.Combine(根, "news.txt")))
        Assert.Equal(File.ReadAllText(Path.Combine(伺服器資料, "m1013", "data", "notice.txt")), File.ReadAllText(Path.Combine(根, "data", "notice.txt")))
        Assert.Equal("1014", File.ReadAllLines(Path.Combine(根, "check.ini"))(0))
        ' The update staging folder is removed once its files are moved in.
        Assert.False(Directory.Exists(Path.Combine(根, "update")))
    End Sub

    <Fact>
    Public Sub 已是最新版時直接啟動solroTix()
        Dim 根 As String = 程式資料夾("1014")
        執行更新(根)
        ' Already current, nothing is fetched, so no news.txt appears.
        Assert.False(File.Exists(Path.Combine(根, "news.txt")))
    End Sub

    <Fact>
    Public Sub MD5相同的檔案不再下載()
        Dim 根 As String = 程式資料夾("1013")
        Dim 舊檔 As String = Path.Combine(根, "news.txt")
        File.Copy(Path.Combine(伺服器資料, "m1014", "news.txt"), 舊檔)
        ' The old date marks the copy, so an unchanged date after the update proves the file,
        ' equal in MD5 to the mirror's, was not rewritten.
        File.SetLastWriteTime(舊檔, New Date(2000, 1, 1))
        執行更新(根)
        Assert.Equal(New Date(2000, 1, 1), File.GetLastWriteTime(舊檔))
        ' The version still moves to 1014 though the file was skipped.
        Assert.Equal("1014", File.ReadAllLines(Path.Combine(根, "check.ini"))(0))
    End Sub

    <Fact>
    Public Sub 更新含solroTix而它正在執行時不更新()
        Dim 根 As String = 程式資料夾("1012")
        Dim 執行中 As String = Path.Combine(新資料夾(), "solroTix.exe")
        ' A copy of sleep named solroTix.exe keeps a process of that name running through the
        ' update.
        File.Copy("/bin/sleep", 執行中)
        Using 程式 As Process = Process.Start(執行中, "60")
            Dim 表單 As New UpDateF()
            表單.根目錄 = 根 & "\"
            表單.版本 = 0
            表單.Show()
            ' The updater's message box, shown on its download thread, is closed as a user would.
            Assert.True(等到(Function() Application.OpenForms.Count > 1, 30))
            ' The other open form is the updater's message box.
            Dim 訊息 As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f IsNot 表單)
            訊息.Invoke(Sub() 訊息.Close())
            Assert.True(等到(Function() 表單.IsDisposed, 10))
            程式.Kill()
        End Using
        ' Nothing was applied: the version, the script and the absence of the started mark all
        ' stay.
        Assert.Equal("1012", File.ReadAllLines(Path.Combine(根, "check.ini"))(0))
        Assert.Equal("#!/bin/sh" & vbLf & "touch started" & vbLf, File.ReadAllText(Path.Combine(根, "solroTix.exe")))
        Assert.False(File.Exists(Path.Combine(根, "started")))
    End Sub

    <Fact>
    Public Sub 每個載點都用過一次才重複()
        Using 表單 As New UpDateF()
            表單.Url = New String() {"a", "b", "c"}
            For 輪 As Integer = 1 To 2
                Dim 取得 As New List(Of String)
                For i As Integer = 1 To 3
                    取得.Add(表單.取得可用位置())
                Next
                取得.Sort()
                ' Sorted because only the set matters: each round of three calls yields each URL
                ' once.
                Assert.Equal(New String() {"a", "b", "c"}, 取得.ToArray())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub 版本清單的路徑不得跳出下載資料夾()
        Using 表單 As New UpDateF()
            ' The check is private, so it is reached by reflection.
            Dim 位於資料夾內 = GetType(UpDateF).GetMethod("位於資料夾內", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim 基底 As String = 新資料夾() & "\update\ftp\"
            Assert.True(CBool(位於資料夾內.Invoke(表單, New Object() {基底, "data\notice.txt"})))
            ' A path climbing out of the base with .. is rejected.
            Assert.False(CBool(位於資料夾內.Invoke(表單, New Object() {基底, "..\..\solroTix.exe"})))
        End Using
    End Sub

    <Fact>
    Public Sub 下載失敗與存檔失敗各自通知()
        Dim 錯誤網址 As String = Nothing
        Dim 存檔失敗位置 As String = Nothing
        Dim 下載 As New Http下載()
        AddHandler 下載.下載錯誤, Sub(網址, 訊息, 資訊) 錯誤網址 = 網址
        AddHandler 下載.存檔失敗, Sub(位置, 訊息, 資訊) 存檔失敗位置 = 位置
        Dim 檔案 As String = Path.Combine(新資料夾(), "file")
        ' A file whose path is then used as a folder, so saving under it fails.
        File.WriteAllText(檔案, "")
        Try
            下載.下載檔案("http://127.0.0.1:1/check.ini", Path.Combine(新資料夾(), "a"), Nothing)
            下載.下載檔案(本機伺服器.網址 & "tw/check.ini", Path.Combine(檔案, "check.ini"), Nothing)
            ' Events come on the download worker, so the test waits for both.
            Assert.True(等到(Function() 錯誤網址 IsNot Nothing AndAlso 存檔失敗位置 IsNot Nothing, 10))
        Finally
            下載.Dispose()
        End Try
        Assert.Equal("http://127.0.0.1:1/check.ini", 錯誤網址)
        Assert.Equal(Path.Combine(檔案, "check.ini"), 存檔失敗位置)
    End Sub
End Class
