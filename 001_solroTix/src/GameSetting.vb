''' <summary>
''' The game a focusGame button on the page stands for.
''' </summary>
Public Class GameSetting
    Public 公司別 As String = ""
    Public gameID As String = ""
    Public 廠商遊戲id As String = ""
    Public displayname As String = ""
    Public 端遊啟動_路徑 As String = ""
End Class
