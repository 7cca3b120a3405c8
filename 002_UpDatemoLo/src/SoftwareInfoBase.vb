''' <summary>
''' One prerequisite installer: where it lies on the mirror, its file name, and how far its install has got.
''' </summary>
Public Class SoftwareInfoBase
    Public urlPath As String
    Public fileName As String
    Public installYn As Boolean
    Public installingYn As Boolean = False
    Public downEnable As Boolean = False
    Public downFileOkYn As Boolean = False
    Public startCheckInstallYn As Boolean = False

    Public Sub New(ByVal 資料夾 As String, ByVal 檔名 As String, ByVal 已安裝 As Boolean)
        urlPath = 資料夾 & 檔名
        fileName = 檔名
        installYn = 已安裝
    End Sub
End Class
