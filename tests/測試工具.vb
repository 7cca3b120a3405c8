<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Serves stubs/updateserver on a loopback port of its own for the whole run, and stops it afterwards.
''' </summary>
Public Class 本機伺服器
    Implements IDisposable
    Public Const 網址 As String = "http://127.0.0.1:8766/"
    Private ReadOnly 伺服器 As Process

    Public Sub New()
        Dim 資料夾 As String = Path.Combine(專案根(), "stubs", "updateserver")
        伺服器 = Process.Start(New ProcessStartInfo("python3", "-m http.server 8766 --bind 127.0.0.1 --directory """ & 資料夾 & """") With {
            .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        Dim 回應 As String = ""
        Assert.True(等到(Function() solroTix.HTTP_GET(網址, 回應, 1000), 10), 回應)
    End Sub

    Public Shared Function 專案根() As String
        Dim 資料夾 As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(資料夾, "stubs"))
            資料夾 = Path.GetDirectoryName(資料夾.TrimEnd("/"c))
        End While
        Return 資料夾
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        伺服器.Kill()
        伺服器.WaitForExit()
    End Sub
End Class

<CollectionDefinition("本機")>
Public Class 本機集合
    Implements ICollectionFixture(Of 本機伺服器)
End Class

Public Module 測試工具
    ''' <summary>
    ''' Pumps the window messages until the condition holds or the seconds run out.
    ''' </summary>
    Public Function 等到(ByVal 條件 As Func(Of Boolean), ByVal 秒 As Integer) As Boolean
        Dim 期限 As Date = Date.Now.AddSeconds(秒)
        While Not 條件() AndAlso Date.Now < 期限
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return 條件()
    End Function

    Public Function 新資料夾() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>
    ''' An executable shell script at that path.
    ''' </summary>
    Public Sub 寫入腳本(ByVal 路徑 As String, ByVal 內容 As String)
        File.WriteAllText(路徑, "#!/bin/sh" & vbLf & 內容 & vbLf)
        Process.Start("chmod", "+x """ & 路徑 & """").WaitForExit()
    End Sub
End Module
