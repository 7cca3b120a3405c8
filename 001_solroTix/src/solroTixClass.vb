''' <summary>
''' Downloads one URL into memory and saves the bytes to a local file, reporting the outcome through
''' the 下載完畢 and 下載錯誤 events. 下載 opens the response, re-requests once if the final address differs
''' from the given URL, and then reads the body in 8192-byte chunks. Each chunk is cut with 陣列_取出
''' and appended with 陣列_合併 before the whole array is written. The fields m目前下載量 and m開始下載時間 persist
''' across calls. Setting m是否關閉 ends the read loop early.
''' </summary>
Public Class solroTixClass

    Private 緩衝區長度 As Integer = 8192

    Public Event 下載完畢(ByVal 下載網址 As String, ByVal 位置 As String,
        ByVal 檔名 As String, ByVal 版本 As String)
    Public Event 下載錯誤(ByVal 位置 As String, ByVal 檔名 As String,
        ByVal 版本 As String, ByVal 相對路徑 As String)

    Private m是否關閉 As Boolean = False
    Private m目前下載量 As Long
    Private m開始下載時間 As Date

    Function 下載(ByVal 下載網址 As String,
               ByVal 儲存位置 As String,
               ByVal 檔名 As String,
               ByVal 版本 As String,
               ByVal 相對路徑 As String,
               ByRef 錯誤訊息 As String) As Boolean


        '取代檔名正反斜線
        下載網址 = 下載網址.Replace("\", "/")
        儲存位置 = 儲存位置.Replace("\\", "\")

        Dim HttpW As Net.HttpWebRequest
        Dim webStream As IO.Stream
        Dim webStream下載量 As Integer
        Dim webStream總下載量 As Long

        Dim buffer(緩衝區長度 - 1) As Byte
        Dim ByteSum As Long
        Dim 已轉向 As Boolean = False

        ' The loop runs at most twice: if the final Address differs from the URL, that address
        ' replaces it and the request is repeated, and the second pass exits because 已轉向 is then
        ' True.
        Do
            HttpW = Nothing
            webStream = Nothing

            '開啟串流
            Try
                HttpW = Net.WebRequest.Create(下載網址)
                HttpW.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; " &
                    "Windows NT 5.1)"
                ' Timeout is in milliseconds, so a server that answers slower than one second ends
                ' in the catch below.
                HttpW.Timeout = 1000
                HttpW.Proxy = Nothing
                webStream = HttpW.GetResponse.GetResponseStream
            Catch ex As Exception
                '錯誤訊息
                RaiseEvent 下載錯誤(儲存位置, 檔名, 版本, 相對路徑)
                錯誤訊息 = ex.Message
                ' Only failures while opening raise 下載錯誤; a failure while writing sets 錯誤訊息
                ' without it.
                Return False
            End Try
            webStream總下載量 = HttpW.GetResponse.ContentLength
            If 已轉向 = False Then
                If HttpW.Address.AbsoluteUri <> 下載網址 Then
                    已轉向 = True
                    下載網址 = HttpW.Address.AbsoluteUri
                    '關閉串流
                    Try
                        webStream.Close()
                        webStream.Dispose()
                        webStream = Nothing
                    Catch ex As Exception
                    End Try
                    '關閉網頁
                    Try
                        HttpW.GetResponse.Close()
                        HttpW = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If

        Loop
        '下載機制
        webStream下載量 = 0 '檔案
        ByteSum = 0 '串流
        Dim D檔案內容() As Byte = Nothing
        ' The running total is never reset here, so the start time is stamped only on the first
        ' call.
        If m目前下載量 = 0 Then
            m開始下載時間 = Now
        End If

        Do
            '下載
            webStream下載量 = webStream.Read(buffer, 0, 緩衝區長度)
            ByteSum += webStream下載量
            m目前下載量 += webStream下載量

            If webStream下載量 > 0 Then
                ' Only the bytes actually read are copied out, because buffer may still hold bytes
                ' from an earlier read past that count.
                Dim 取出() As Byte =
                    陣列_取出(buffer, 0, webStream下載量)
                If D檔案內容 Is Nothing Then
                    D檔案內容 = 取出
                Else
                    D檔案內容 =
                        陣列_合併(D檔案內容, 取出)
                End If

            End If
            If m是否關閉 = True Or webStream下載量 = 0 Then
                Exit Do
            End If
        Loop
        ' When m是否關閉 is set, nothing is written and no event is raised, but the method still
        ' returns True.
        If m是否關閉 = False Then
            Try
                Dim 裂開() As String = 儲存位置.Split("\"c)
                ' Removes the last backslash segment from the path: for C:\a\b.txt the segment
                ' b.txt has length 5, so Mid keeps the first 5 characters, C:\a\. A path with no
                ' backslash gives an empty folder.
                Dim 資料夾 As String = Mid(儲存位置, 1, 儲存位置.Length - 裂開(裂開.Length - 1).Length)
                If 資料夾 <> "" AndAlso IO.Directory.Exists(資料夾) = False Then
                    IO.Directory.CreateDirectory(資料夾)
                End If
                If D檔案內容 Is Nothing Then
                    Dim FS As IO.FileStream = IO.File.Create(儲存位置)
                    FS.Close()
                    FS = Nothing
                Else
                    IO.File.WriteAllBytes(儲存位置, D檔案內容)
                End If
                RaiseEvent 下載完畢(下載網址, 儲存位置, 檔名, 版本)
            Catch ex As Exception
                錯誤訊息 = ex.Message
                webStream.Close()
                HttpW.GetResponse.Close()
                Return False
            End Try
        End If


        '關閉串流
        Try
            webStream.Close()
            webStream.Dispose()
            webStream = Nothing
        Catch ex As Exception
        End Try

        '關閉網頁
        Try
            HttpW.GetResponse.Close()
            HttpW = Nothing
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sums all the lengths, allocates once, and copies each array at the running offset: for
    ''' lengths 3 and 2, the result has 5 bytes, with the second array starting at index 3.
    ''' </summary>
    Public Function 陣列_合併(ByVal ParamArray 陣列()() As Byte) As Byte()
        Dim 合併長度 As Integer = 0
        For i As Integer = 0 To 陣列.Length - 1
            合併長度 += 陣列(i).Length
        Next
        Dim 合併陣列(合併長度 - 1) As Byte
        Dim 合併長度2 As Integer = 0
        For i As Integer = 0 To 陣列.Length - 1
            Array.Copy(陣列(i), 0, 合併陣列, 合併長度2, 陣列(i).Length)
            合併長度2 += 陣列(i).Length
        Next

        Return 合併陣列

    End Function

    Public Function 陣列_取出(ByVal 陣列() As Byte,
                           ByVal 起點 As Integer,
                           ByVal 取出長度 As Integer) As Byte()
        ' Returns a new array of exactly 取出長度 bytes, taken from 陣列 starting at 起點.
        Dim buffer(取出長度 - 1) As Byte
        Array.Copy(陣列, 起點, buffer, 0, 取出長度)

        Return buffer
    End Function

End Class
