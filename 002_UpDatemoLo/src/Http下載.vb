''' <summary>
''' Downloads files over HTTP one at a time on the worker of 執行緒_單一任務; every event is raised on that worker.
''' </summary>
Public Class Http下載
    Implements IDisposable

    Public Event 下載錯誤(ByVal 下載網址 As String, ByVal 錯誤訊息 As String, ByVal 附帶資訊 As Object)
    Public Event 下載完畢(ByVal 下載網址 As String, ByVal 位置 As String, ByVal 檔案大小 As Long, ByVal 附帶資訊 As Object)
    Public Event 下載進度(ByVal 此次長度 As Integer, ByVal 目前進度 As Long, ByVal 總大小 As Long)
    Public Event 存檔失敗(ByVal 儲存位置 As String, ByVal 錯誤訊息 As String, ByVal 附帶資訊 As Object)

    Private WithEvents 任務 As New 執行緒_單一任務
    ''' <summary>
    ''' Set on the first download so the worker is started once; later calls only queue work.
    ''' </summary>
    Private 已啟動 As Boolean = False

    Public Sub 下載檔案(ByVal 網址 As String, ByVal 存檔位置 As String, ByVal 附帶資訊 As Object)
        If Not 已啟動 Then
            已啟動 = True
            任務.啟動()
        End If
        任務.執行(New Object() {網址, 存檔位置, 附帶資訊})
    End Sub

    ''' <summary>
    ''' obj is the array queued by 下載檔案: URL, save path, and the extra info handed back untouched in
    ''' the events.
    ''' </summary>
    Private Sub 任務_觸發執行(ByVal obj() As Object) Handles 任務.觸發執行
        Dim 網址 As String = CStr(obj(0))
        Dim 存檔位置 As String = CStr(obj(1))
        ' The body is held in memory and written only after the whole download succeeds, so a
        ' failed download leaves no partial file.
        Dim 內容 As New IO.MemoryStream
        Try
            Dim 請求 As Net.WebRequest = Net.WebRequest.Create(網址)
            請求.Proxy = Nothing
            Using 回應 As Net.WebResponse = 請求.GetResponse(), 串流 As IO.Stream = 回應.GetResponseStream()
                Dim buffer(8191) As Byte
                Dim 長度 As Integer = 串流.Read(buffer, 0, buffer.Length)
                While 長度 > 0
                    內容.Write(buffer, 0, 長度)
                    ' 總大小 is -1 when the server sends no length.
                    RaiseEvent 下載進度(長度, 內容.Length, 回應.ContentLength)
                    長度 = 串流.Read(buffer, 0, buffer.Length)
                End While
            End Using
        Catch ex As Exception
            RaiseEvent 下載錯誤(網址, ex.Message, obj(2))
            Return
        End Try
        Try
            ' Missing folders are made; if a file sits where a folder must be, this throws and
            ' 存檔失敗 is raised.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(存檔位置))
            IO.File.WriteAllBytes(存檔位置, 內容.ToArray())
        Catch ex As Exception
            RaiseEvent 存檔失敗(存檔位置, ex.Message, obj(2))
            Return
        End Try
        ' The size is the buffered byte count.
        RaiseEvent 下載完畢(網址, 存檔位置, 內容.Length, obj(2))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        任務.釋放()
    End Sub
End Class
