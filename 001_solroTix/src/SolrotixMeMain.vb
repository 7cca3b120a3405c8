''' <summary>
''' Hosts a browser page and acts on clicks in it. Each time a document finishes loading, the
''' mologuid and molokey values are copied into Molo登入_資訊 and the document's Click is hooked, so
''' clicks reach 聚焦 by the clicked element's name attribute. The two 通道 methods may be called from
''' any thread; off the UI thread they repost themselves with BeginInvoke and return without
''' waiting.
''' </summary>
Public Class SolrotixMeMain
    Public Molo登入_資訊 As New Molo登入Class
    Public 暫存目標_登入遊戲 As String = ""
    Private 聚焦 As New 聚焦Class

    Private Delegate Sub 通道_字串(ByVal st As String)

    Private Sub SolrotixMeMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        JX.gamepath = setInfo("jxgame")
        web元件.Navigate(solroTixNav.Utilities.NavigatorWebPage.getInstance().getLink())
    End Sub

    Private Sub web元件_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles web元件.DocumentCompleted
        Dim guid As HtmlElement = web元件.Document.GetElementById("mologuid")
        Dim key As HtmlElement = web元件.Document.GetElementById("molokey")
        ' A missing element leaves the value from an earlier page in place.
        If guid IsNot Nothing Then Molo登入_資訊.連線識別碼 = guid.GetAttribute("value")
        If key IsNot Nothing Then Molo登入_資訊.Key = key.GetAttribute("value")
        ' Removing first keeps a repeated DocumentCompleted on the same document from attaching
        ' the handler twice.
        RemoveHandler web元件.Document.Click, AddressOf 網頁_Click
        AddHandler web元件.Document.Click, AddressOf 網頁_Click
    End Sub

    ''' <summary>
    ''' Dispatches a click on the page by the name attribute of the element under the mouse.
    ''' </summary>
    Private Sub 網頁_Click(sender As Object, e As HtmlElementEventArgs)
        Dim 元素 As HtmlElement = web元件.Document.GetElementFromPoint(e.ClientMousePosition)
        If 元素 Is Nothing Then Return
        ' An element without a name attribute matches no case, so the click is ignored.
        Select Case 元素.GetAttribute("name")
            Case "focusAccount"
                聚焦.網頁事件_點選聚焦帳號列表(Me, 元素)
            Case "focusGame"
                Dim 遊戲 As New GameSetting
                遊戲.公司別 = 元素.GetAttribute("company")
                遊戲.gameID = 元素.GetAttribute("gameID")
                遊戲.廠商遊戲id = 元素.GetAttribute("game_id")
                遊戲.displayname = 元素.GetAttribute("displayname")
                遊戲.端遊啟動_路徑 = 元素.GetAttribute("gamePath")
                聚焦.網頁事件_取得聚焦帳號列表(Me, 遊戲)
            Case "setGamePath"
                聚焦.網頁事件_設定遊戲開啟路徑(Me)
        End Select
    End Sub

    Public Sub 提示訊息_顯示(ByVal 訊息 As String)
        MessageBox.Show(訊息)
    End Sub

    Public Sub 通道_委任_JS執行(ByVal 腳本 As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New 通道_字串(AddressOf 通道_委任_JS執行), 腳本)
        Else
            ' InvokeScript runs the page's script function of that name.
            web元件.Document.InvokeScript(腳本)
        End If
    End Sub

    Public Sub 通道_委任_JS執行提示訊息(ByVal 訊息 As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New 通道_字串(AddressOf 通道_委任_JS執行提示訊息), 訊息)
        Else
            提示訊息_顯示(訊息)
        End If
    End Sub
End Class
