Module 公開函數
    ''' <summary>
    ''' The value of that appSettings entry in the exe's config, read from the file each time; Nothing when it is not there.
    ''' </summary>
    Public Function setInfo(ByVal name As String) As String
        Dim 設定 As Configuration.KeyValueConfigurationElement = 設定檔().AppSettings.Settings(name)
        Return If(設定 Is Nothing, Nothing, 設定.Value)
    End Function

    ''' <summary>
    ''' Stores the path as that appSettings entry of the exe's config, so setInfo reads it back.
    ''' </summary>
    Public Function 寫入game路徑(ByVal name As String, ByVal path As String) As Boolean
        Try
            Dim config As Configuration.Configuration = 設定檔()
            config.AppSettings.Settings.Remove(name)
            config.AppSettings.Settings.Add(name, path)
            config.Save(Configuration.ConfigurationSaveMode.Modified)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function 設定檔() As Configuration.Configuration
        Return Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.None)
    End Function

    Public Function HTTP_GET(ByVal url As String, ByRef 回應 As String, ByVal timeoutMs As Integer) As Boolean
        Return HTTP_送出(url, Nothing, 回應, timeoutMs)
    End Function

    Public Function HTTP_POST(ByVal url As String, ByVal postData As String, ByRef 回應 As String, ByVal timeoutMs As Integer) As Boolean
        Return HTTP_送出(url, postData, 回應, timeoutMs)
    End Function

    ''' <summary>
    ''' True with the response body in 回應; False with the error message in 回應. A POST when postData is given.
    ''' </summary>
    Private Function HTTP_送出(ByVal url As String, ByVal postData As String, ByRef 回應 As String, ByVal timeoutMs As Integer) As Boolean
        Try
            Dim 請求 As Net.HttpWebRequest = CType(Net.WebRequest.Create(url), Net.HttpWebRequest)
            請求.Timeout = timeoutMs
            請求.Proxy = Nothing
            If postData IsNot Nothing Then
                Dim 資料() As Byte = Text.Encoding.UTF8.GetBytes(postData)
                請求.Method = "POST"
                請求.ContentType = "application/x-www-form-urlencoded"
                Using 串流 As IO.Stream = 請求.GetRequestStream()
                    串流.Write(資料, 0, 資料.Length)
                End Using
            End If
            Using 結果 As Net.WebResponse = 請求.GetResponse(), 讀取 As New IO.StreamReader(結果.GetResponseStream())
                回應 = 讀取.ReadToEnd()
            End Using
            Return True
        Catch ex As Exception
            回應 = ex.Message
            Return False
        End Try
    End Function
End Module
