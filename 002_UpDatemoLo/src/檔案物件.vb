''' <summary>
''' Holds one file's paths, MD5, version, size and download count, with every field starting empty
''' or zero.
''' </summary>
Public Class 檔案物件
    Public url相對路徑 As String = ""
    Public 存檔相對路徑 As String = ""
    Public MD5 As String = ""
    Public 版本 As String = ""
    Public 根路徑 As String = ""
    Public 檔案大小 As Long = 0
    Public 已下載次數 As Integer = 0
End Class
