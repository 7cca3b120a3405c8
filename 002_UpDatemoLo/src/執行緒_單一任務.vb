''' <summary>
''' Queues object arrays from any thread and delivers them in arrival order to one background
''' thread, which raises 觸發執行 for each, so handlers run one at a time. Nothing is delivered until 啟動
''' starts the loop, and 釋放 ends it.
''' </summary>
Public Class 執行緒_單一任務
    Public Event 觸發執行(ByVal obj() As Object)
    Private 執行緒 As System.Threading.Thread
    Private 執行旗標 As Boolean
    Private col As New Collection
    Public Sub 執行(ByVal obj() As Object)
        SyncLock col
            col.Add(obj)
        End SyncLock
    End Sub

    Public Sub 啟動()
        執行緒 = New System.Threading.Thread(AddressOf Me.運轉)
        執行旗標 = True
        執行緒.Start()
        System.Threading.Thread.Sleep(1)
    End Sub


    Private Sub 運轉()
        While True = 執行旗標
            '在這裡塞入方法，可同時處理多個執行緒呼叫的問題（現在是單一執行緒處理多份呼叫）
            System.Threading.Thread.Sleep(1)

            ' The count is read once per pass, so items added while the For loop runs wait for the
            ' next pass.
            Dim 筆數 As Integer = col.Count
            If 筆數 > 0 Then
                For i = 1 To 筆數
                    Dim ob() As Object
                    SyncLock col
                        ob = col.Item(1) '先取第一筆出來
                        col.Remove(1) '刪除第一筆
                    End SyncLock
                    ' The event is raised outside the lock, so 執行 can keep queuing while a handler
                    ' runs.
                    RaiseEvent 觸發執行(ob)
                    ob = Nothing
                Next
            End If
        End While
    End Sub

    Public Sub 釋放()
        執行旗標 = False
        If 執行緒 IsNot Nothing Then
            System.Threading.Thread.Sleep(1)
            執行旗標 = False
            If 執行緒 IsNot Nothing Then
                If 執行緒.IsAlive Then
                    執行緒.Abort()
                End If
                執行緒 = Nothing
            End If
        End If
    End Sub

End Class
