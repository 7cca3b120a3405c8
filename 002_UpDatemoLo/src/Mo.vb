Module Mo
    ''' <summary>
    ''' The message another instance posts to bring this window to the front (WM_USER + 1).
    ''' </summary>
    Public ReadOnly MSG_SHOW As Integer = &H401

    ''' <summary>
    ''' The file's lines, or Nothing when the file is missing.
    ''' </summary>
    Public Function 讀取ini檔(ByVal 路徑 As String) As String()
        If Not IO.File.Exists(路徑) Then
            Return Nothing
        End If
        Return IO.File.ReadAllLines(路徑)
    End Function
End Module
