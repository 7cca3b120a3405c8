''' <summary>
''' The signed-in moLo session, copied from the page, and the start of a game client.
''' </summary>
Public Class Molo登入Class
    Public 連線識別碼 As String = ""
    Public Key As String = ""

    ''' <summary>
    ''' A one-time code from the sign-in service; "" when it cannot be had.
    ''' </summary>
    Public Function 取得OTP() As String
        Dim 回應 As String = ""
        If HTTP_POST(setInfo("moloOTP"), "mologuid=" & 連線識別碼 & "&molokey=" & Key, 回應, 5000) Then
            Return 回應
        End If
        Return ""
    End Function

    Public Function ap登入(ByRef 錯誤訊息 As String, ByVal 路徑 As String, ByVal 參數 As String) As Boolean
        Try
            Dim 遊戲 As New Process()
            遊戲.StartInfo.FileName = 路徑
            遊戲.StartInfo.Arguments = 參數
            遊戲.StartInfo.WorkingDirectory = IO.Path.GetDirectoryName(路徑)
            遊戲.Start()
            遊戲.Dispose()
            Return True
        Catch ex As Exception
            錯誤訊息 = "遊戲啟動失敗：" & 路徑 & " " & ex.Message
            Return False
        End Try
    End Function
End Class
