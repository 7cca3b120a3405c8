Public Class UpDateF
    ''' <summary>
    ''' Ends with a separator, so every local path below is built by appending a relative path
    ''' straight onto it.
    ''' </summary>
    Public 根目錄 As String = Application.StartupPath + "\"

    ''' <summary>
    ''' Each 下載檔案 call passes a 檔案物件 as its last argument, and the handlers below receive it back as
    ''' 附帶資訊 to decide what to do next.
    ''' </summary>
    Private WithEvents http As New Http下載
    Dim 版號 As String = "1012"
    Dim m_最新版號 As String = ""
    ''' <summary>
    ''' Language segment that 取得連線資料 appends to every mirror URL.
    ''' </summary>
    Dim m語系 As String = "tw/"
    ''' <summary>
    ''' 取得連線資料 also accepts 2 and 3, which add other subpaths; any other value makes it reject the
    ''' configuration and close.
    ''' </summary>
    Public 版本 As Integer = 1 '0開發版1穩定版，目前 1 為預設值
    ''' <summary>
    ''' Keyed by relative path, so a file listed in several manifests is queued once, with the first
    ''' manifest read deciding its version folder.
    ''' </summary>
    Dim col需下載 As New Collection
    ''' <summary>
    ''' Queue of version manifests, always taken from index 1; it is set to Nothing once drained,
    ''' which is how http_下載完畢 tells the manifest phase from the file phase.
    ''' </summary>
    Dim col下載版本 As New Collection
    ''' <summary>
    ''' Total and completed counts of update files, used only for the percentage shown in 進度Label.
    ''' </summary>
    Dim m下載總數 As Integer = 0
    Dim m下載進度 As Integer = 0
    ''' <summary>
    ''' Working folder under the root: its top-level files are deleted on load and the whole folder
    ''' is removed on close.
    ''' </summary>
    Dim local存檔路徑 As String = "update\"
    Private checkFileName As String = "check.ini"
    Dim 關閉Yn As Boolean = False
    Public Url() As String
    Public rnd As New Random()
    ''' <summary>
    ''' Mirrors not yet handed out by 取得可用位置; it is refilled from Url when empty.
    ''' </summary>
    Public 載點位置 As New ArrayList
    Dim 失敗重覆旗標 As Integer = 0
    ''' <summary>
    ''' Mirror base used for every new request; it stays Nothing when no mirror was picked, and
    ''' 主程式下載 then does nothing.
    ''' </summary>
    Dim 可下載位置 As String = Nothing
    Dim net As SoftwareInfoBase = Nothing
    Dim vs2015X86 As SoftwareInfoBase = Nothing
    Private m_已下載數 As Long

    ''' <summary>
    ''' Cleared by any exception while moving files, which keeps the old check.ini so the next run
    ''' sees the same old version and updates again.
    ''' </summary>
    Private 搬移檔案_是否無誤 As Boolean = True
    ''' <summary>
    ''' Keeps the VC++ installer from being launched again on later timer ticks.
    ''' </summary>
    Dim vs2015X86安裝已開啟 As Boolean = False
    Dim waitTimeVc2015 As Integer = 0
    Dim waitTimeNet As Integer = 0
    ''' <summary>
    ''' 關閉Yn is set first so download events that arrive after closing call 關閉 and stop rather than
    ''' start new downloads.
    ''' </summary>
    Private Sub UpDateF_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        關閉Yn = True
        If Not http Is Nothing Then
            http.Dispose()
        End If
        Dim 更新資料夾 As New System.IO.DirectoryInfo(根目錄 & Me.local存檔路徑)
        ' The whole update folder, including any leftovers, is removed recursively; errors such as
        ' locked files are swallowed so closing always completes.
        Try
            If 更新資料夾.Exists Then
                更新資料夾.Delete(True)
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub UpDateF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both registry checks run once here and their results are handed to the SoftwareInfoBase
        ' objects that the timer and download handlers read later.
        net = New SoftwareInfoBase("net\", "dotNetFx40_Full_x86_x64.exe", checkdotNet())
        vs2015X86 = New SoftwareInfoBase("net\", "vc_redist.x86.exe", checkVC2015X86())
        ' Putting the labels on the picture box lets the Transparent backgrounds show its image
        ' instead of the form's colour.
        Label1.Parent = Me.PictureBox1
        Label1.BackColor = Color.Transparent
        進度Label.Parent = Me.PictureBox1
        進度Label.BackColor = Color.Transparent
        TextBox1.Parent = Me.PictureBox1
        進度數值lb.Parent = Me.PictureBox1
        進度數值lb.BackColor = Color.Transparent
        連線初始化()
        ' If validation in 取得連線資料 closed and disposed the form, Load stops here instead of showing
        ' it and starting a download.
        If Me.IsDisposed Then
            Exit Sub
        End If
        ' The window is shown before the first request, so the progress labels are visible while
        ' it runs.
        Me.Show()
        可下載位置 = 取得可用位置()
        主程式下載()
    End Sub
    ''' <summary>
    ''' Starts the file with its own folder as working directory and returns True once it has
    ''' started; Close and Dispose release only this Process object, and the started program keeps
    ''' running. Any failure shows the path and returns False.
    ''' </summary>
    Public Function 開啟程式(filePath As String) As Boolean
        Try
            Dim ExeProce As New Process()
            ExeProce.StartInfo.FileName = filePath
            ExeProce.StartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(filePath)
            ExeProce.Start()
            ExeProce.Close()
            ExeProce.Dispose()
            ExeProce = Nothing
            Return True
        Catch ex As Exception

            MsgBox("找不到檔案!請確認無修改過資料夾檔案...  " & filePath)
            Return False
        End Try

    End Function

    Private Function checkdotNet() As Boolean

        Dim 已安裝 As Boolean = False
        ' True as soon as any subkey name under NDP contains "v4", for example "v4" or "v4.0".
        Using registry = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\")
            For Each 版本名稱 In registry.GetSubKeyNames
                If 版本名稱.Contains("v4") Then
                    已安裝 = True
                    Exit For
                End If
            Next
        End Using

        Return 已安裝
    End Function
    Private Function checkVC2015X86() As Boolean
        Dim 已安裝 As Boolean = False
        Using registry = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\")
            Dim name As String = ""
            ' Every uninstall entry is scanned; an entry without DisplayName reads as "" and is
            ' skipped, and only a 2015 or 2017 x86 match whose Installed value is the string "1"
            ' counts.
            For Each keyName In registry.GetSubKeyNames

                Dim k = registry.OpenSubKey(keyName)
                name = CStr(k.GetValue("DisplayName", ""))

                If name <> "" AndAlso (name.Contains("Microsoft Visual C++ 2015 Redistributable (x86)") Or name.Contains("Microsoft Visual C++ 2017 Redistributable (x86)")) Then
                    Dim data = CStr(k.GetValue("Installed", ""))
                    If data = "1" Then
                        已安裝 = True
                    End If
                End If
                ' Each subkey is closed inside the loop, so handles do not pile up across the many
                ' uninstall entries.
                k.Close()
            Next
        End Using
        Return 已安裝
    End Function
    Public Sub 取得連線資料()
        ' The local ini must have at least two lines, a version and one or more mirrors; a missing
        ' file or a single line closes the form.
        Dim ttstr() As String = Mo.讀取ini檔(根目錄 & checkFileName)
        If ttstr Is Nothing Then
            MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝  002")
            Me.Close()
            Exit Sub
        End If
        If ttstr.Length < 2 Then
            MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝  002")
            Me.Close()
            Exit Sub
        End If
        版號 = ttstr(0)

        ' Deletes only the files directly in update\, not its subfolders, and ignores errors so a
        ' locked file does not stop startup.
        Try
            If Not System.IO.Directory.Exists(根目錄 & Me.local存檔路徑) Then
                System.IO.Directory.CreateDirectory(根目錄 & Me.local存檔路徑)
            End If
            Dim 舊檔案 = System.IO.Directory.GetFiles(根目錄 & Me.local存檔路徑)
            For i As Integer = 0 To 舊檔案.Length - 1 Step 1
                System.IO.File.Delete(舊檔案(i))
            Next
        Catch ex As Exception
        End Try
        ' End terminates the whole process at once, skipping the normal close path.
        If Screen.PrimaryScreen.Bounds.Width < 800 Or Screen.PrimaryScreen.Bounds.Height < 600 Then
            MsgBox("螢幕解析度不得小於800*600 ! 請先將解析度調整")
            End
        End If
        Me.CenterToScreen()
        Me.進度Label.Text = "1 %"
        If ttstr Is Nothing OrElse ttstr.Length <= 1 Then
            MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝 003")
            Me.Close()
            Exit Sub
        End If
        Dim tempstr As String
        ' One slot per mirror line: an ini of three lines gives Url(0) and Url(1).
        ReDim Url(ttstr.Length - 2)
        Me.載點位置.Clear()
        For i As Integer = 1 To Url.Length Step 1
            If ttstr(i).Length < 9 Then
                MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝")
                Me.Close()
                Exit Sub
            End If
            tempstr = ttstr(i).Substring(0, 7)
            If tempstr.ToLower = "http://" OrElse tempstr.ToLower = "https:/" Then
                If Me.版本 = 0 Then
                    Url(i - 1) = ttstr(i) & "test/" & Me.m語系
                ElseIf Me.版本 = 1 Then
                    Url(i - 1) = ttstr(i) & (Me.m語系)
                ElseIf Me.版本 = 2 Then
                    Url(i - 1) = ttstr(i) & "test/new/" & (Me.m語系)
                ElseIf Me.版本 = 3 Then
                    Url(i - 1) = ttstr(i) & "solroTixPc/" & (Me.m語系)

                Else
                    MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝 004")
                    Me.Close()
                    Exit Sub
                End If
                tempstr = Url(i - 1)
                If Not tempstr Is Nothing And tempstr <> "" Then
                    Me.載點位置.Add(tempstr)
                End If

            Else

                MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝 004")
                Me.Close()
                Exit Sub
            End If
        Next
        ' Reached only when every line passed, so this guards against an empty pool for 取得可用位置.
        If Me.載點位置.Count <= 0 Then
            MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝 005")
            Me.Close()
            Exit Sub
        End If

    End Sub

    Private Sub 連線初始化()
        Me.進度Label.Text = "1 %"
        If net.installYn AndAlso vs2015X86.installYn Then
        End If
        Me.取得連線資料()
    End Sub

    ''' <summary>
    ''' Called on load and again by the timer after the runtimes are installed; each call restarts
    ''' the flow by fetching the server check.ini into update\.
    ''' </summary>
    Private Sub 主程式下載()
        If Not System.IO.Directory.Exists(根目錄 & Me.local存檔路徑) Then
            System.IO.Directory.CreateDirectory(根目錄 & Me.local存檔路徑)
        End If
        Dim tFile As New 檔案物件
        tFile.MD5 = 取得MD5("TEST" & Me.checkFileName)
        tFile.url相對路徑 = Me.checkFileName
        tFile.存檔相對路徑 = Me.local存檔路徑 & Me.checkFileName

        If 可下載位置 Is Nothing Then
            Exit Sub
        End If
        http.下載檔案(可下載位置 & Me.checkFileName, 根目錄 & tFile.存檔相對路徑, tFile)

        Me.進度Label.Text = "1 %"
    End Sub

    Private Sub http_下載錯誤(下載網址 As String, 錯誤訊息 As String, 附帶資訊 As Object) Handles http.下載錯誤
        Dim tFile As 檔案物件 = CType(附帶資訊, 檔案物件)

        ' The 300 ms pause comes before the retry; after it, a pending close takes priority over
        ' another attempt.
        System.Threading.Thread.Sleep(300)
        If Me.關閉Yn Then
            Me.關閉()
            Exit Sub
        End If

        ' Each file gets up to three retries, each on a newly chosen random mirror, with the same
        ' save path and the same 檔案物件 so its count keeps growing.
        If tFile.已下載次數 < 3 Then
            可下載位置 = Me.取得可用位置()
            tFile.已下載次數 += 1

            http.下載檔案(可下載位置 + tFile.版本 + tFile.url相對路徑, 根目錄 & tFile.存檔相對路徑, tFile)
        Else
            ' Only after the retry count reaches 3 does the user see the error and the window
            ' close.
            MsgBox(下載網址 & "下載失敗 請重新開啟程式，或連絡客服(04-12345678)人員處理 B0003" & 錯誤訊息)
            關閉()
        End If


    End Sub

    Private Sub http_下載完畢(下載網址 As String, 位置 As String, 檔案大小 As Long, 附帶資訊 As Object) Handles http.下載完畢
        失敗重覆旗標 = 0
        If Me.關閉Yn Then

            Me.關閉()
            Exit Sub
        End If
        ' The relative path decides the branch: server check.ini, .NET installer, VC++ installer,
        ' or else a manifest or an update file.
        If 附帶資訊.url相對路徑 = checkFileName Then
            Dim check內容() As String = System.IO.File.ReadAllLines(位置)
            ' Only the first line of the server check.ini is read, as the latest version.
            m_最新版號 = check內容(0)
            If Val(版號) < Val(m_最新版號) Then
                '有新版本需要下載
                For i As Integer = CInt(Val(m_最新版號)) To CInt(Val(版號) + 1) Step -1

                    Dim tempFile As New 檔案物件
                    With tempFile
                        .url相對路徑 = "m" & i.ToString & "\m" & i.ToString & ".ini"
                        .存檔相對路徑 = Me.local存檔路徑 & "tempData\m" & i.ToString & "\m" & i.ToString & ".ini"
                    End With
                    col下載版本.Add(tempFile)
                Next
                Dim tempFile2 As 檔案物件
                ' Collection indexes start at 1; the head is requested and then removed, and each
                ' later completion takes the next head.
                tempFile2 = CType(Me.col下載版本(1), 檔案物件)
                http.下載檔案(可下載位置 + tempFile2.url相對路徑, 根目錄 & tempFile2.存檔相對路徑, tempFile2)
                col下載版本.Remove(1)
            Else
                下載完成()
            End If
        ElseIf 附帶資訊.url相對路徑 = net.urlPath Then
            ' Starts CheckTime through TimeSet, because this handler may run off the UI thread.
            If Not Me.CheckTime.Enabled Then
                Me.TimeSet(True)
            End If

            Me.net.downFileOkYn = True
            Me.通道_Label2("已下載.net完成，請依安裝畫面執行安裝")
            ' The VC++ installer download is chained here, so both runtimes download one after the
            ' other before the .NET installer is launched.
            If vs2015X86.startCheckInstallYn = False Then

                Dim tempFile3 As New 檔案物件
                tempFile3.MD5 = 取得MD5(Me.local存檔路徑 + Me.vs2015X86.urlPath)
                tempFile3.url相對路徑 = Me.vs2015X86.urlPath
                tempFile3.存檔相對路徑 = Me.local存檔路徑 & Me.vs2015X86.fileName
                http.下載檔案(可下載位置 + Me.vs2015X86.urlPath, 根目錄 & tempFile3.存檔相對路徑, tempFile3)
                vs2015X86.downEnable = True
            End If

            If 開啟程式(根目錄 & Me.local存檔路徑 & Me.net.fileName) Then
                Me.net.installingYn = True
            Else
                通道_Label2("程式開啟失敗：" + 根目錄 & Me.local存檔路徑 & Me.net.fileName)
            End If


        ElseIf 附帶資訊.url相對路徑 = Me.vs2015X86.urlPath Then
            If Not Me.CheckTime.Enabled Then
                Me.TimeSet(True)
            End If

            Me.vs2015X86.downFileOkYn = True
            ' The VC++ installer is only marked as downloaded; the timer launches it after .NET is
            ' installed.
            If Me.net.installYn Then
                通道_Label2("已下載完成vs2015 c++ x86，請依安裝畫面執行安裝")
            End If

        Else
            ' Counts every manifest or file completion; the count is reset to 0 when the manifest
            ' phase ends, so only update files count toward the percentage.
            Me.m下載進度 += 1

            Dim tFileSoft As 檔案物件 = CType(附帶資訊, 檔案物件)

            If Not col下載版本 Is Nothing Then
                Dim iniNewData() As String = Mo.讀取ini檔(位置)
                Dim st() As String = 位置.Split("\")
                Dim verData As String = ""
                ' The version folder comes from the saved file name: "...\m1014.ini" loses its
                ' last 4 characters and gives 版本 "m1014/".
                If st.Length < 1 OrElse st(st.Length - 1).Length < 4 Then
                    MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝 005")
                    Me.Close()
                    Exit Sub
                End If
                verData = st(st.Length - 1).Substring(0, st(st.Length - 1).Length - 4)
                For i As Integer = 0 To iniNewData.Length - 1
                    Dim tFile As New 檔案物件
                    ' Manifest lines are comma-separated: field 0 is the relative path and field 2
                    ' the expected MD5; field 1 is not read here.
                    Dim 欄位() As String = iniNewData(i).Split(",")
                    ' Rejects any entry whose resolved path would leave update\ftp\, for example
                    ' one starting with "..\", and closes without downloading anything.
                    If Not 位於資料夾內(根目錄 & Me.local存檔路徑 & "ftp\", 欄位(0)) Then
                        MessageBox.Show("請勿擅動檔案！因為您檔案不正確，請您重新安裝 005")
                        Me.Close()
                        Exit Sub
                    End If
                    tFile.url相對路徑 = 欄位(0)
                    tFile.版本 = verData & "/"
                    tFile.存檔相對路徑 = Me.local存檔路徑 & "ftp\" & 欄位(0)
                    tFile.MD5 = 欄位(2)
                    ' 比對MD5 returns 0 for a missing local file, 1 for a different hash and 2 for a
                    ' match, so only missing or changed files are queued.
                    If 比對MD5(tFile.url相對路徑, tFile.MD5) = 1 Or 比對MD5(tFile.url相對路徑, tFile.MD5) = 0 Then
                        If Not Me.col需下載.Contains(tFile.url相對路徑) Then
                            ' Replacing the main executable needs it not running, so the update
                            ' stops if any process by that name exists.
                            If tFile.url相對路徑 = "solroTix.exe" Then
                                If System.Diagnostics.Process.GetProcessesByName("solroTix").Length > 0 Then
                                    MsgBox("必須關閉所有正在執行的 solroTix App  才能順利更新!")
                                    關閉()
                                    Exit Sub
                                End If
                            End If
                            Me.col需下載.Add(tFile, tFile.url相對路徑)

                        End If
                    End If
                Next
                ' The next manifest is requested and the handler returns, so the file phase starts
                ' only after the last manifest has been read.
                If col下載版本.Count > 0 Then
                    Dim tempFile2 As 檔案物件
                    tempFile2 = CType(Me.col下載版本(1), 檔案物件)
                    http.下載檔案(可下載位置 + tempFile2.版本 + tempFile2.url相對路徑, 根目錄 & tempFile2.存檔相對路徑, tempFile2)
                    col下載版本.Remove(1)
                    Exit Sub
                Else
                    ' Switches to the file phase: the total is fixed at the queued count and
                    ' col下載版本 becomes Nothing.
                    Me.m下載總數 = Me.col需下載.Count
                    m下載進度 = 0
                    col下載版本 = Nothing
                End If
            End If

            ' Count is checked first, so the division below never runs with a total of 0; an empty
            ' queue goes straight to 下載完成.
            If Me.col需下載.Count > 0 Then
                Dim tempFile2 As 檔案物件 = CType(Me.col需下載(1), 檔案物件)
                ' With 4 files and 1 done this gives 25; the first request shows 0, raised to 2,
                ' and the display never reaches 100 until 下載完成.
                Dim m下載百分率 As Decimal = CDec(Math.Round(m下載進度 / m下載總數 * 100, 2))
                If m下載百分率 < 2 Then
                    m下載百分率 = 2
                ElseIf m下載百分率 > 99.97 Then
                    m下載百分率 = 99.97D
                End If
                Me.通道_st(m下載百分率.ToString & "%")
                http.下載檔案(可下載位置 + tempFile2.版本 + tempFile2.url相對路徑, 根目錄 & tempFile2.存檔相對路徑, tempFile2)
                col需下載.Remove(1)
            Else
                下載完成()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows the running byte count of the current download in 進度數值lb.
    ''' </summary>
    Private Sub http_下載進度(m此次長度 As Integer, m目前進度 As Long, m總大小 As Long) Handles http.下載進度
        通道_進度st(m目前進度.ToString)
    End Sub


    ''' <summary>
    ''' When called off the UI thread it queues itself through BeginInvoke and returns at once; the
    ''' label is set only on the UI thread. The two helpers below follow the same pattern.
    ''' </summary>
    Public Sub 通道_st(st As String)

        If Me.InvokeRequired Then
            Dim ta As New 通道_字串(AddressOf 通道_st)
            Me.BeginInvoke(ta, st)
        Else
            Me.進度Label.Text = st
        End If
    End Sub
    Public Sub 通道_Label2(st As String)

        If Me.InvokeRequired Then
            Dim ta As New 通道_字串(AddressOf 通道_Label2)
            Me.BeginInvoke(ta, st)
        Else
            Me.TextBox1.Text = st

        End If
    End Sub
    Public Sub 通道_進度st(st As String)
        If Me.InvokeRequired Then
            Dim ta As New 通道_字串(AddressOf 通道_進度st)
            Me.BeginInvoke(ta, st)
        Else
            Me.進度數值lb.Text = st
        End If
    End Sub
    Private Delegate Sub TimeEnable(boolYn As Boolean)
    ''' <summary>
    ''' Lets download handlers on other threads start or stop CheckTime through the UI thread.
    ''' </summary>
    Public Sub TimeSet(enableYn As Boolean)
        If Me.InvokeRequired Then
            Dim ta As New TimeEnable(AddressOf TimeSet)
            Me.BeginInvoke(ta, enableYn)
        Else
            CheckTime.Enabled = enableYn
        End If
    End Sub
    Private Delegate Sub 通道_關閉程式()
    Private Delegate Sub 通道_關閉()
    ''' <summary>
    ''' Marshals to the UI thread, then disposes http and closes; FormClosed then runs its own
    ''' cleanup as well.
    ''' </summary>
    Public Sub 關閉()
        If Me.InvokeRequired Then
            Dim ta As New 通道_關閉(AddressOf 關閉)
            Me.BeginInvoke(ta)
        Else
            If Not http Is Nothing Then
                http.Dispose()
            End If
            Me.Close()
        End If
    End Sub
    Private Delegate Sub 通道_字串(st As String)

    ''' <summary>
    ''' Moves every file under 目標路徑 &amp; 相對路徑 into the same relative place under 存檔路徑, overwriting,
    ''' and recurses into subfolders; any exception clears 搬移檔案_是否無誤 and ends that level.
    ''' </summary>
    Private Sub 搬移檔案_全部下載完成(目標路徑 As String, 相對路徑 As String, 存檔路徑 As String)
        Dim tempPath As String = 目標路徑 & 相對路徑
        Dim tempoPath As String = 存檔路徑 & 相對路徑
        Dim dirInfo As New System.IO.DirectoryInfo(tempPath)
        If Not dirInfo.Exists Then
            Exit Sub
        End If
        If Not System.IO.Directory.Exists(tempoPath) Then
            System.IO.Directory.CreateDirectory(tempoPath)
        End If
        Try
            Dim pFilePath As String() = System.IO.Directory.GetFiles(tempPath)
            Dim pFileLocalPath As String()
            Dim pFilefileName As String()
            Dim tempFilePath As String
            Dim tempFileImgPath As String
            Dim stPath As String = ""
            For i As Integer = 0 To pFilePath.Length - 1

                stPath = ""
                pFileLocalPath = pFilePath(i).Split("\")


                ' Thumbs.db files are skipped and stay in the source folder.
                If pFileLocalPath(pFileLocalPath.Length - 1) <> "Thumbs.db" Then
                    ' Mid is 1-based, so this keeps everything after the source folder path, i.e.
                    ' the file name.
                    stPath = Mid(pFilePath(i), tempPath.Length + 1)

                    tempFilePath = tempoPath + stPath
                    pFilefileName = tempFilePath.Split("\")
                    ' Strips the file name to get the destination folder, which is created if
                    ' needed before the copy.
                    tempFileImgPath = Mid(tempFilePath, 1, tempFilePath.Length - pFilefileName(pFilefileName.Length - 1).Length)

                    If Not System.IO.Directory.Exists(tempFileImgPath) Then
                        System.IO.Directory.CreateDirectory(tempFileImgPath)
                    End If
                    ' Copy with overwrite and then delete the source acts as a move that replaces
                    ' existing files.
                    System.IO.File.Copy(tempPath + stPath, tempoPath + stPath, True)
                    System.IO.File.Delete(tempPath + stPath)
                End If
            Next
            Dim pPath As String() = System.IO.Directory.GetDirectories(tempPath)
            Dim leftPath As String
            For i As Integer = 0 To pPath.Length - 1

                If Not System.IO.Directory.Exists(pPath(i)) Then
                    System.IO.Directory.CreateDirectory(pPath(i))
                End If
                leftPath = pPath(i).Substring(目標路徑.Length, pPath(i).Length - 目標路徑.Length)

                If leftPath <> "" Then
                    leftPath = leftPath & "\"
                End If
                搬移檔案_全部下載完成(目標路徑, leftPath, 存檔路徑)
            Next
        Catch ex As Exception
            搬移檔案_是否無誤 = False
        End Try
    End Sub


    ''' <summary>
    ''' Runs once every queued file has arrived, or straight away when no newer version exists.
    ''' </summary>
    Private Sub 下載完成()
        Me.通道_st("99.98%")
        '把檔案搬過去
        搬移檔案_是否無誤 = True
        搬移檔案_全部下載完成(根目錄 & Me.local存檔路徑 & "ftp\", "", 根目錄)
        ' The new check.ini is stored only after a clean move, so a failed move leaves the old
        ' version and the next run updates again.
        If 搬移檔案_是否無誤 Then
            System.IO.File.Copy(根目錄 & Me.local存檔路徑 & Me.checkFileName, 根目錄 & Me.checkFileName, True)
        End If
        Me.通道_st("99.99 %")
        開啟程式(根目錄 & "solroTix.exe")
        Me.通道_st("100 %")
        Me.關閉()
    End Sub
    ''' <summary>
    ''' Compares an uppercase hex MD5 of the file under the root, matching case-sensitively, so
    ''' manifest hashes must be uppercase to count as equal.
    ''' </summary>
    Private Function 比對MD5(完整路徑 As String, MD5 As String) As Integer
        If Not IO.File.Exists(根目錄 & "\" & 完整路徑) Then
            Return 0
        End If
        Dim md5Test As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        Dim bytesToBeHashed As Byte() = IO.File.ReadAllBytes(根目錄 & "\" & 完整路徑)
        Dim hash As Byte() = md5Test.ComputeHash(bytesToBeHashed)
        Dim stBuilder As New Text.StringBuilder()
        For i As Integer = 0 To hash.Length - 1
            stBuilder.Append(hash(i).ToString("X2"))
        Next

        If stBuilder.ToString = MD5 Then
            Return 2
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Both paths are resolved with GetFullPath, and the base gets a trailing separator so that a
    ''' sibling such as "ftp2" cannot pass the prefix test.
    ''' </summary>
    Private Function 位於資料夾內(基底路徑 As String, 相對路徑 As String) As Boolean
        Try
            Dim basePath As String = System.IO.Path.GetFullPath(基底路徑)
            If Not basePath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                basePath &= System.IO.Path.DirectorySeparatorChar
            End If
            Dim fullPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(basePath, 相對路徑))
            ' The extra length test rejects a path that resolves to the base folder itself;
            ' invalid paths throw and return False.
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) AndAlso fullPath.Length > basePath.Length
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns "" for a missing file, otherwise the same uppercase hex form that 比對MD5 compares.
    ''' </summary>
    Private Function 取得MD5(完整路徑 As String) As String
        If Not IO.File.Exists(完整路徑) Then
            Return ""
        End If
        Dim md5Test As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        Dim bytesToBeHashed As Byte() = IO.File.ReadAllBytes(完整路徑)
        Dim hash As Byte() = md5Test.ComputeHash(bytesToBeHashed)
        Dim stBuilder As New Text.StringBuilder()
        For i As Integer = 0 To hash.Length - 1
            stBuilder.Append(hash(i).ToString("X2"))
        Next
        Return stBuilder.ToString
    End Function

    ''' <summary>
    ''' Saving failed, so the window closes with no retry.
    ''' </summary>
    Private Sub http_存檔失敗(儲存位置 As String, 錯誤訊息 As String, 附帶資訊 As Object) Handles http.存檔失敗
        MsgBox("無法儲存 " & 儲存位置 & vbNewLine & 錯誤訊息 & vbNewLine & "請嘗試關閉所有正在執行的 solroTix App 才能順利更新!")
        關閉()
    End Sub
    ''' <summary>
    ''' Refills the pool with every URL built by 取得連線資料.
    ''' </summary>
    Public Sub 重設可用位置()
        Me.載點位置.Clear()
        Debug.Print("重設可用位置")
        For i As Integer = 0 To Me.Url.Length - 1 Step 1
            Dim tempStr As String = Me.Url(i)
            Me.載點位置.Add(tempStr)
        Next
    End Sub
    ''' <summary>
    ''' Picks a random mirror and removes it from the pool, so with three mirrors each is used once
    ''' before the pool refills.
    ''' </summary>
    Public Function 取得可用位置() As String
        Dim rndIndex As Integer

        If Me.載點位置.Count <= 0 Then
            重設可用位置()
        End If
        rndIndex = Me.rnd.Next(Me.載點位置.Count)
        取得可用位置 = CType(Me.載點位置(rndIndex), String)
        Me.載點位置.RemoveAt(rndIndex)
    End Function

    ''' <summary>
    ''' The first branch waits on .NET; only when .NET is installed and not installing does the
    ''' second branch handle VC++ and then restart the update.
    ''' </summary>
    Private Sub CheckTime_Tick(sender As Object, e As EventArgs) Handles CheckTime.Tick
        If net.installYn = False OrElse net.installingYn Then
            If net.downEnable AndAlso net.downFileOkYn Then
                ' The installer counts as running while any process name contains this text; once
                ' none does, the registry is checked again.
                net.installingYn = 檢查是否安裝中("dotNetFx40_Full_x86_x64")
                If net.installingYn = False Then
                    net.installYn = checkdotNet()
                    If net.installYn AndAlso vs2015X86.installYn = False Then
                        If vs2015X86.downFileOkYn Then
                            通道_Label2("Net4.0已完裝完成 - 執行vs2015x86安裝中")
                        Else
                            通道_Label2("Microsoft Visual C++ 2015 Redistributable (x86) 下載中")
                        End If

                    ElseIf net.installYn = False Then
                        waitTimeNet += 1
                        通道_Label2("請完成.net 4.0安裝")
                        ' After six ticks in a row with the installer gone and .NET still missing,
                        ' the timer stops and the window closes.
                        If waitTimeNet > 5 Then
                            waitTimeNet = 0
                            CheckTime.Stop()
                            CheckTime.Enabled = False
                            MessageBox.Show("您未完成所需軟體安裝，將關閉程式")
                            Me.Close()
                        End If
                    End If
                End If
            End If
        Else
            If vs2015X86.installYn = False Then

                If vs2015X86.installYn = False OrElse vs2015X86.installingYn Then
                    If vs2015X86.downEnable AndAlso vs2015X86.downFileOkYn Then
                        ' The installer is launched once, even if launching failed; later ticks
                        ' only poll.
                        If Not vs2015X86安裝已開啟 Then
                            vs2015X86安裝已開啟 = True
                            If 開啟程式(根目錄 & Me.local存檔路徑 & Me.vs2015X86.fileName) Then
                                vs2015X86.installingYn = True
                            Else
                                通道_Label2("程式開啟失敗：" + 根目錄 & Me.local存檔路徑 & Me.vs2015X86.fileName)
                            End If
                        End If

                        ' Same polling as for .NET: registry is re-checked only after no process
                        ' name contains "vc_redist.x86".
                        vs2015X86.installingYn = 檢查是否安裝中("vc_redist.x86")
                        If Not vs2015X86.installingYn Then
                            vs2015X86.installYn = checkVC2015X86()
                            If vs2015X86.installYn Then
                                TextBox1.Visible = False
                                CheckTime.Stop()
                                CheckTime.Enabled = False
                                ' With both runtimes in place, the timer stops for good and the
                                ' update starts again from the server check.ini.
                                Me.主程式下載()
                            ElseIf vs2015X86.installYn = False Then
                                waitTimeVc2015 += 1
                                通道_Label2("請完成 Microsoft Visual C++ 2015 Redistributable (x86)安裝")
                                ' Six ticks without a finished VC++ install close the window.
                                If waitTimeVc2015 > 5 Then
                                    waitTimeVc2015 = 0
                                    CheckTime.Stop()
                                    CheckTime.Enabled = False
                                    MessageBox.Show("您未完成所需軟體安裝，將關閉程式")
                                    Me.Close()
                                End If
                            End If
                        End If
                    End If

                End If
            Else
                ' VC++ was already present, so the timer stops and the update starts.
                TextBox1.Visible = False
                CheckTime.Stop()
                CheckTime.Enabled = False
                主程式下載()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Substring match against every running process name, so a longer name that contains fileName
    ''' also counts.
    ''' </summary>
    Public Function 檢查是否安裝中(fileName As String) As Boolean
        Dim tempYn As Boolean = False
        For Each sp As Process In System.Diagnostics.Process.GetProcesses
            If (sp.ProcessName.ToString.Contains(fileName)) Then
                tempYn = True
            End If
        Next
        Return tempYn
    End Function
    ''' <summary>
    ''' Appends one line to a Big5-encoded file at "C:" &amp; pathString &amp; fileName, creating
    ''' the folder and file first; any error is swallowed.
    ''' </summary>
    Sub LogInfoMark(systemInfoLog As String, fileName As String, pathString As String)
        Dim m_dateTime As Date = Date.Now
        Dim di As New IO.DirectoryInfo("C:" & pathString)
        Dim file = New IO.FileInfo("C:" & pathString & fileName)
        SyncLock file
            Try
                If Not di.Exists Then
                    di.Create()
                End If
                If Not file.Exists Then
                    Using ss = file.CreateText()
                    End Using
                End If
                Using output As New System.IO.StreamWriter(file.FullName, True, System.Text.Encoding.GetEncoding("big5"))
                    output.WriteLine(systemInfoLog)
                    output.Flush()
                    output.Close()
                End Using
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' When the message matches Mo.MSG_SHOW, setting TopMost on and off raises the window above
    ''' others without leaving it always on top.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = Mo.MSG_SHOW Then   '顯示目前畫面
            Me.TopMost = True
            Me.TopMost = False
        End If
        MyBase.WndProc(m)
    End Sub


End Class
