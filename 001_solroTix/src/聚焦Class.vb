''' <summary>
''' Runs the login flow for one vendor's games from an embedded web page. It lets the user pick and
''' store the game folder, fetches the account list and draws it as buttons, and on a button click
''' requests a one-time login code and launches the game. A click stores its main window, post body,
''' game path and game id in the pending fields, and CheckPhone, OnTimedEvent and the two result
''' handlers all read them. When the code request answers with "-1", a two-second timer polls a
''' whitelist and retries the same request until it succeeds, fails, or the countdown runs out. Page
''' feedback goes either straight to the web component's scripts or through the main window's
''' 通道_委任_JS執行 methods.
''' </summary>
Public Class 聚焦Class

    ''' <summary>
    ''' Moves the mouse pointer to screen coordinates; used to put the pointer back after the folder
    ''' dialog closes.
    ''' </summary>
    Public Declare Function SetCursorPos Lib "user32.dll" (ByVal X As Integer, ByVal Y As Integer) As Int32

    Private timerPost As New System.Timers.Timer()
    ''' <summary>
    ''' The pending fields are set by 網頁事件_點選聚焦帳號列表 before its request, so CheckPhone, OnTimedEvent
    ''' and PostGetOtpSuccess need a click to have happened first; a later click overwrites them,
    ''' even while the timer is still polling.
    ''' </summary>
    Private pendingSolrotixMeMain As SolrotixMeMain
    Private pendingPostData As String
    Private pendingGamePath As String
    Private pendingGameId As String
    ''' <summary>
    ''' Countdown in ticks. RunTimer resets it to 60 and each handled tick subtracts one, stopping
    ''' once it drops below zero: the 61st handled tick, about 122 seconds at 2000 ms.
    ''' </summary>
    Private totalTime As Integer = 60

    Public Sub New()
        ' Attached once for the object's lifetime, so RunTimer can restart polling without adding
        ' a second handler.
        AddHandler timerPost.Elapsed, AddressOf OnTimedEvent
    End Sub

    Public Sub 網頁事件_設定遊戲開啟路徑(ByRef mSolrotixMeMain As SolrotixMeMain)
        Dim currentMouseX As Integer = Cursor.Position.X
        Dim currentMouseY As Integer = Cursor.Position.Y
        Dim fbd As New FolderBrowserDialog()
        fbd.ShowNewFolderButton = False
        ' Opens the dialog at the previously saved folder when there is one.
        If JX.gamepath <> "" Then
            fbd.SelectedPath = JX.gamepath
        End If
        If fbd.ShowDialog() = DialogResult.OK Then
            Dim FilePath As String = fbd.SelectedPath
            ' These checks look anywhere in the path, not just at the end: for a folder named bin, and
            ' for the letters zhtw_hd. Choosing D:\Game gives D:\Game\bin\zhtw_hd\gameupdater.exe, and
            ' the fallback below tries D:\Game\bin\zhtw\gameupdater.exe.
            If Not (FilePath & "\").Contains("\bin\") Then
                FilePath = FilePath + "\bin"
            End If
            If Not FilePath.Contains("zhtw_hd") Then
                FilePath = FilePath + "\zhtw_hd"
            End If
            FilePath = FilePath + "\gameupdater.exe"
            ' If the HD updater is missing, Replace turns every "zhtw_hd" in the path into "zhtw",
            ' including one the user picked themselves.
            If Not IO.File.Exists(FilePath) Then
                FilePath = FilePath.Replace("zhtw_hd", "zhtw")
                If Not IO.File.Exists(FilePath) Then
                    MessageBox.Show("設定失敗! 此目錄找不到該遊戲執行檔，請設定正確遊戲路徑")
                    ' A failed check puts the pointer back exactly where it was, with no offset.
                    SetCursorPos(currentMouseX, currentMouseY)
                    Return
                End If
            End If

            ' The chosen folder is what gets saved and passed on, not the derived executable path,
            ' which only proves the game is there.
            If Not 寫入game路徑("jxgame", fbd.SelectedPath) Then
                '設定失敗
                MessageBox.Show("路徑設定失敗")
            Else
                ' The page and JX.gamepath are only updated after the write reports success.
                mSolrotixMeMain.web元件.Document.InvokeScript("getgamepath", New Object() {fbd.SelectedPath})
                JX.gamepath = fbd.SelectedPath
            End If
        End If
        ' Reached after a successful save, a failed save or a cancelled dialog; the pointer ends
        ' 130 pixels left of where it started.
        SetCursorPos(currentMouseX - 130, currentMouseY)
    End Sub
    Public Function 網頁事件_點選聚焦帳號列表(ByRef mSolrotixMeMain As SolrotixMeMain, ByRef e As System.Windows.Forms.HtmlElement) As Boolean
        ' For game id 14 the page's checkVal element must hold "1" before any request is made.
        If "14" = e.GetAttribute("game_id") Then
            Try
                Dim EL As System.Windows.Forms.HtmlElement = mSolrotixMeMain.web元件.Document.GetElementById("checkVal")
                Dim strCheckVal As String = EL.GetAttribute("value")
                If ("1" <> strCheckVal) Then
                    mSolrotixMeMain.提示訊息_顯示("您尚未勾選「服務條款」，必需詳閱同意後，才能選擇帳號登入遊戲。")
                    Return False
                End If
            Catch ex As Exception
                mSolrotixMeMain.web元件.Document.InvokeScript("g1Close")
                Return False
            End Try
        End If

        mSolrotixMeMain.web元件.Document.InvokeScript("gLoading")

        Dim postData As String

        Dim strResponse As String = ""

        ' Fourteen-digit timestamp; none of the values below are URL-encoded before being joined.
        postData = "time=" & Date.Now.ToString("yyyyMMddHHmmss")
        postData += "&mologuid=" & mSolrotixMeMain.Molo登入_資訊.連線識別碼
        postData += "&info=" & mSolrotixMeMain.Molo登入_資訊.取得OTP()
        postData += "&game_id=" & e.GetAttribute("game_id")
        postData += "&account=" & e.GetAttribute("account")

        ' Stored before the request because CheckPhone and the result handlers read these fields
        ' rather than taking arguments.
        pendingSolrotixMeMain = mSolrotixMeMain
        pendingPostData = postData
        pendingGamePath = e.GetAttribute("gamePath")
        pendingGameId = e.GetAttribute("game_id")
        ' HTTP_POST fills strResponse by reference and is given 5000 as its last argument. "-1"
        ' anywhere in the reply sends the user to the countdown instead of launching.
        If (HTTP_POST(setInfo("focusAccountOTP"), postData, strResponse, 5000)) Then
            If (strResponse.Contains("-1")) Then
                CheckPhone()
            Else
                PostGetOtpSuccess(strResponse)
            End If
        Else
            PostGetOtpFail(strResponse)
        End If

        ' Returns False on every path.
        Return False
    End Function

    Public Sub CheckPhone()
        ' Closes the loading overlay, shows the countdown message, then starts polling.
        pendingSolrotixMeMain.web元件.Document.InvokeScript("gClose")
        pendingSolrotixMeMain.web元件.Document.InvokeScript("reciprocalMsg")
        RunTimer()
    End Sub

    Public Sub RunTimer()
        ' Resets the countdown so each new wait gets the full 60 ticks.
        totalTime = 60
        timerPost.Enabled = True
        timerPost.Interval = 2000
        timerPost.Start()
    End Sub

    Public Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' A tick that comes while the one before still waits on the server is skipped, so two ticks
        ' never count down or start the game together.
        If Not Threading.Monitor.TryEnter(timerPost) Then Return
        Try
            Dim whiteList = ""
            Dim strResponse = ""
            ' Counted before the network calls, so a tick whose requests fail still uses up time.
            totalTime = totalTime - 1
            ' If this post fails or the reply contains ":0,", nothing else happens on this tick
            ' and polling goes on.
            If (HTTP_POST("https://account.service.example/gameacc/whitelist", "cmd=check&molokey=" & pendingSolrotixMeMain.Molo登入_資訊.Key, whiteList, 5000)) Then
                If Not whiteList.Contains(":0,") Then
                    ' Resends the exact body from the click, with the original timestamp and OTP.
                    If HTTP_POST(setInfo("focusAccountOTP"), pendingPostData, strResponse, 5000) Then
                        ' A second "-1" ends polling with a failure message instead of waiting
                        ' longer.
                        If (strResponse.Contains("-1")) Then
                            timerPost.Stop()
                            pendingSolrotixMeMain.通道_委任_JS執行("reciprocalMsgClose")
                            pendingSolrotixMeMain.通道_委任_JS執行提示訊息("遊戲登入失敗 whiteList - 回應資料錯誤 - moLo遊戲庫")
                        Else
                            timerPost.Stop()
                            PostGetOtpSuccess(strResponse)
                            pendingSolrotixMeMain.通道_委任_JS執行("reciprocalMsgClose")
                        End If
                    Else
                        timerPost.Stop()
                        PostGetOtpFail(strResponse)
                        pendingSolrotixMeMain.通道_委任_JS執行("reciprocalMsgClose")
                    End If
                End If
            End If
            ' Checked on every handled tick, even one that already stopped the timer; stopping
            ' again changes nothing.
            If (totalTime < 0) Then
                timerPost.Stop()
                pendingSolrotixMeMain.通道_委任_JS執行("reciprocalMsgClose")
            End If
        Finally
            Threading.Monitor.Exit(timerPost)
        End Try
    End Sub

    ''' <summary>
    ''' The reply is URL-decoded and split on tabs. A first field of "0" means the second field is
    ''' an error code; otherwise it is login data. For game 14, "1", tab, "u1#t9" becomes the
    ''' arguments "/u:u1 /t:t9".
    ''' </summary>
    Public Sub PostGetOtpSuccess(ByVal 回傳資料 As String)

        回傳資料 = System.Web.HttpUtility.UrlDecode(回傳資料)

        Dim strResponseArr As String() = 回傳資料.Split(New [Char]() {vbTab})

        If (strResponseArr.Length < 2) Then
            pendingSolrotixMeMain.通道_委任_JS執行("g1Close()")
            pendingSolrotixMeMain.通道_委任_JS執行("gClose")
            pendingSolrotixMeMain.通道_委任_JS執行提示訊息("遊戲登入失敗 - 回應資料錯誤 - moLo遊戲庫")
            Return
        End If

        If (strResponseArr(0) = "0") Then
            pendingSolrotixMeMain.通道_委任_JS執行("g1Close")
            pendingSolrotixMeMain.通道_委任_JS執行("gClose")
            pendingSolrotixMeMain.通道_委任_JS執行提示訊息("遊戲登入失敗 - moLo遊戲庫：" & focusErrorConvert(strResponseArr(1)))
        Else


            Dim strError As String = ""
            If "14" = pendingGameId Then
                Dim otp As String = ""
                Try
                    ' If the second field has no "#", the index throws, the error is swallowed,
                    ' and otp stays empty.
                    otp = "/u:" + strResponseArr(1).Split(New [Char]() {"#"c})(0) + " /t:" + strResponseArr(1).Split(New [Char]() {"#"c})(1)
                Catch ex As Exception
                    'Do Nothing
                End Try
                ' Game 14 launches only when the stored path contains zhtw_hd; otherwise the user
                ' just sees a message.
                If Not pendingGamePath.Contains("zhtw_hd") Then
                    pendingSolrotixMeMain.通道_委任_JS執行提示訊息("目前已無法使用現行版，還請由重製版登入")
                Else
                    If Not pendingSolrotixMeMain.Molo登入_資訊.ap登入(strError, pendingGamePath, otp) Then
                        pendingSolrotixMeMain.通道_委任_JS執行提示訊息(strError)
                    End If
                End If
            Else
                ' Other games pass the whole second field to ap登入 unchanged.
                If Not pendingSolrotixMeMain.Molo登入_資訊.ap登入(strError, pendingGamePath, strResponseArr(1)) Then
                    pendingSolrotixMeMain.通道_委任_JS執行提示訊息(strError)
                End If
            End If
            ' Runs after any launch attempt and clears the pending login target.
            pendingSolrotixMeMain.通道_委任_JS執行("g1Close")
            pendingSolrotixMeMain.暫存目標_登入遊戲 = ""
        End If
    End Sub

    Public Sub PostGetOtpFail(ByVal 回傳資料 As String)
        pendingSolrotixMeMain.通道_委任_JS執行("gClose")
        ' The raw response text is appended to the message.
        pendingSolrotixMeMain.通道_委任_JS執行提示訊息("遊戲登入失敗 - moLo遊戲庫 -" & 回傳資料)
    End Sub

    Public Sub 網頁事件_取得聚焦帳號列表(ByRef mSolrotixMeMain As SolrotixMeMain, ByVal mGameSetting As GameSetting)
        ' Only the "focus" company is handled, and only game ids containing "225_A" get a request;
        ' others return after the loading overlay has been shown.
        If (mGameSetting.公司別.ToLower = "focus") Then
            Dim postData As String
            mSolrotixMeMain.web元件.Document.InvokeScript("gLoading")
            Dim strResponse As String = ""

            postData = "time=" & Date.Now.ToString("yyyyMMddHHmmss")

            If (mGameSetting.gameID.Contains("225_A")) Then
                postData += "&mologuid=" & mSolrotixMeMain.Molo登入_資訊.連線識別碼
                postData += "&info=" & mSolrotixMeMain.Molo登入_資訊.取得OTP()
                postData += "&game_id=" & mGameSetting.廠商遊戲id
            Else
                Return
            End If

            If (HTTP_POST(setInfo("focusAccountList"), postData, strResponse, 5000)) Then
                ' Not URL-decoded, unlike PostGetOtpSuccess. The format is status, tab, then
                ' "#"-separated "account,label" pairs: "1", tab, "A1,Main#A2,Alt" gives two
                ' buttons.
                Dim strResponseArr As String() = strResponse.Split(New [Char]() {vbTab})

                If (strResponseArr.Length < 2) Then
                    mSolrotixMeMain.web元件.Document.InvokeScript("g1Close")
                    mSolrotixMeMain.提示訊息_顯示("取得帳號列表失敗 - 回應資料錯誤 - moLo遊戲庫")
                    Return
                End If

                If (strResponseArr(0) = "0") Then
                    mSolrotixMeMain.web元件.Document.InvokeScript("g1Close")
                    mSolrotixMeMain.提示訊息_顯示("帳號取得失敗 - moLo遊戲庫：" & focusErrorConvert(strResponseArr(1)))
                Else
                    Dim strAccounts As String() = strResponseArr(1).Split(New [Char]() {"#"c})

                    If (strAccounts.Length < 1) Then
                        mSolrotixMeMain.web元件.Document.InvokeScript("g1Close")
                        mSolrotixMeMain.提示訊息_顯示("帳號取得失敗 - 0042")
                    End If

                    Dim strTmp As String
                    ' When the game is JX's, JX's own script names draw the list; otherwise the
                    ' fixed gView and gViewAdd are used.
                    If JX.name = mGameSetting.displayname Then
                        mSolrotixMeMain.web元件.Document.InvokeScript(JX.gView, New Object() {mGameSetting.displayname})
                        For i As Integer = 0 To strAccounts.Length - 1
                            Dim slotsTmp As String() = strAccounts(i).Split(New [Char]() {","c})

                            ' Entries without exactly one comma are skipped silently.
                            If (slotsTmp.Length = 2) Then
                                ' Labels longer than 23 characters are cut to 23 plus "...", so a
                                ' 30-character label shows 26.
                                If (slotsTmp(1).Length > 23) Then
                                    slotsTmp(1) = slotsTmp(1).Substring(0, 23) & "..."
                                End If
                                ' The game_id, gamePath and account attributes are what the click
                                ' handler reads back. Account and label are HTML-encoded; the game
                                ' id and path go in as they are.
                                strTmp = "<a class='btn' name='focusAccount' game_id='" & mGameSetting.廠商遊戲id & "' gamePath='" & mGameSetting.端遊啟動_路徑 & "' account='" & System.Web.HttpUtility.HtmlEncode(slotsTmp(0)) & "' >" & System.Web.HttpUtility.HtmlEncode(slotsTmp(1)) & "</a>"
                                mSolrotixMeMain.web元件.Document.InvokeScript(JX.gViewAdd, New Object() {strTmp})
                            End If
                        Next
                    Else
                        mSolrotixMeMain.web元件.Document.InvokeScript("gView", New Object() {mGameSetting.displayname})
                        For i As Integer = 0 To strAccounts.Length - 1
                            Dim slotsTmp As String() = strAccounts(i).Split(New [Char]() {","c})

                            If (slotsTmp.Length = 2) Then
                                If (slotsTmp(1).Length > 23) Then
                                    slotsTmp(1) = slotsTmp(1).Substring(0, 23) & "..."
                                End If
                                strTmp = "<a class='btn' name='focusAccount' game_id='" & mGameSetting.廠商遊戲id & "' gamePath='" & mGameSetting.端遊啟動_路徑 & "' account='" & System.Web.HttpUtility.HtmlEncode(slotsTmp(0)) & "' >" & System.Web.HttpUtility.HtmlEncode(slotsTmp(1)) & "</a>"
                                mSolrotixMeMain.web元件.Document.InvokeScript("gViewAdd", New Object() {strTmp})
                            End If
                        Next
                    End If

                End If
                ' Gives the page focus after either a list or an error message.
                mSolrotixMeMain.web元件.Document.Body.Focus()
            Else
                mSolrotixMeMain.web元件.Document.InvokeScript("g1Close")
                mSolrotixMeMain.提示訊息_顯示("取得帳號列表失敗 - moLo遊戲庫 - " & strResponse)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps codes 801 to 817 to messages that keep the code in brackets; any other code is returned
    ''' unchanged.
    ''' </summary>
    Public Function focusErrorConvert(ByVal szErrorCode As String) As String
        Select Case szErrorCode
            Case "801"
                Return "moLo登入時發生錯誤 - (801)"
            Case "802"
                Return "moLo登入時發生錯誤 - (802)"
            Case "803"
                Return "moLo登入時發生錯誤 - (803)"
            Case "804"
                Return "moLo登入時發生錯誤 - (804)"
            Case "805"
                Return "moLo登入逾時 - (805)"
            Case "806"
                Return "無法連上moLo伺服器 - (806)"
            Case "807"
                Return "moLo伺服器驗證失敗 - (807)"
            Case "808"
                Return "moLo伺服器驗證失敗 - (808)"
            Case "809"
                Return "網路斷線 - (809)"
            Case "810"
                Return "不是moLo會員 - (810)"
            Case "811"
                Return "登出失敗 - (811)"
            Case "812"
                Return "閒置過久，請重新登入 - (812)"
            Case "813"
                Return "資料驗證失敗，請重新登入 - (813)"
            Case "814"
                Return "無法連上moLo伺服器 - (814)"
            Case "815"
                Return "請求帳號逾時 - (815)"
            Case "816"
                Return "請求密碼逾時 - (816)"
            Case "817"
                Return "帳號已被凍結 - (817)"
            Case Else
                Return szErrorCode
        End Select
    End Function

End Class
