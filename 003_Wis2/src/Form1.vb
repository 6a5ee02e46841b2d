' Shows the titles of a cached RSS feed in a list, and for each selected item puts a shortened,
' decoded description in the status bar. The feed files live in a cache folder beside the
' executable: recv.rss is the received copy and w-info.xml is the working copy that is parsed into
' doc. On load and on every activation the two files' write times are compared, and the working
' copy is refreshed when the received one is newer. ReadXmlTitle fills ListBox1 and
' Form2.ComboBox1 in the same order, so a list index can be handed straight to Form2. Key handlers
' do wrap-around, paged and timed "crawl" scrolling, using amounts and flags from Form3, whose
' settings are loaded first in Form1_Load.
Imports System.Threading
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Reflection

Public Class Form1

    ''' <summary>
    ''' Shown together with ReleaseType by the version menu item (MenuItem8).
    ''' </summary>
    Public VersionInfo As New System.Version(2, 0, 1, 0)
    Public ReleaseType As String = "beta"
    ''' <summary>
    ''' Shared parsed feed. ReadXmlTitle loads it, and Statusbar_WriteLine later queries it and
    ''' rewrites its description nodes in place.
    ''' </summary>
    Public doc As New XmlDocument
    Dim asm As [Assembly] = [Assembly].GetExecutingAssembly()
    ''' <summary>
    ''' Matches Statusbar_WriteLine so the worker thread can marshal that call onto the UI thread
    ''' through BeginInvoke.
    ''' </summary>
    Public Delegate Function Statusbar_Write(ByVal str As String) As Integer

    ''' <summary>
    ''' Every helper program, the readme and the cache paths below are resolved against the
    ''' executable's own folder, not the current directory.
    ''' </summary>
    Private stCurrentDir As String = Path.GetDirectoryName(asm.Location)
    Public Disconnecter As String = stCurrentDir + "\disconnect.exe"
    Public AllDownloadPath As String = stCurrentDir + "\AllDownload.exe"
    Public ReadmePath As String = stCurrentDir + "\readme.txt"
    Public WorkDir As String = stCurrentDir + "\cache"
    ''' <summary>
    ''' The received feed. It is compared by write time with XmlPath and copied over it when newer.
    ''' </summary>
    Public orgXmlPath As String = WorkDir + "\recv.rss"
    ''' <summary>
    ''' The working copy that is actually parsed, so the received file is only read during the copy.
    ''' </summary>
    Public XmlPath As String = WorkDir + "\w-info.xml"
    Public WeatherImg As String = WorkDir + "\weather.jpg"
    Public Content As String = WorkDir + "\willcom.eml"
    Public ContentHtml As String = WorkDir + "\contents.eht"
    Public ContentHtml2 As String = WorkDir + "\contents.htm"
    Public DownloadCache As String = WorkDir + "\dlcache.htm"

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Form2.Hide()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Detaching Activated keeps Form1_Activated from running its own feed check while Load's
        ' message boxes take and return focus. On the path that closes the form, it is not
        ' attached again.
        RemoveHandler Activated, AddressOf Me.Form1_Activated

        ' Must run before anything reads Form3.WIAExecPath or the scroll settings used by the key
        ' handlers.
        Form3.LoadSettings()

        If File.Exists(orgXmlPath) = False Then

            If MessageBox.Show("記事ファイルが見つかりませんでした。" + ControlChars.CrLf + _
            "今すぐW+Infoサーバに接続して記事を取得しますか？", "W+Info Snatcher", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ' Starts the external updater, asks the user to restart once it finishes, and
                ' closes, because there is nothing to list yet.
                Dim psi As New ProcessStartInfo
                psi.FileName = Form3.WIAExecPath
                Process.Start(psi)

                MessageBox.Show("記事の取得が終わってから改めて起動しなおしてください。", "W+Info Snatcher", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Close()
                Exit Sub
            Else
                MessageBox.Show("W+Infoの記事を読むには、まずW+Info Snatcher自身で記事を取得する必要があります。" + ControlChars.CrLf + _
                "設定から、自動更新予約または手動更新を行ってください。", "W+Info Snatcher", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' With no feed file, the menu items that open an article, bulk-download and the
                ' like are disabled so they cannot act on an empty list.
                MenuItem14.Enabled = False
                MenuItem9.Enabled = False
                MenuItem10.Enabled = False
            End If
        Else

            ' Both files exist, so the working copy is replaced only when the received feed is
            ' newer. In that case the *.txt files in the cache are deleted first, since they
            ' belong to the older feed.
            If File.Exists(orgXmlPath) = True And File.Exists(XmlPath) = True Then
                Dim recvDate As DateTime = File.GetLastWriteTime(orgXmlPath)

                If recvDate.Ticks > File.GetLastWriteTime(XmlPath).Ticks Then
                    Dim files As String() = Directory.GetFiles(WorkDir, "*.txt")
                    Dim TxFile As String
                    For Each TxFile In files
                        File.Delete(TxFile)
                    Next
                    'ファイルコピー
                    File.Copy(orgXmlPath, XmlPath, True)
                End If
            Else
                ' The working copy is missing, so it is created from the received feed.
                File.Copy(orgXmlPath, XmlPath, True)
            End If

            Try
                ReadXmlTitle(XmlPath)
                'FocusをListBox1へ移す
                Me.ListBox1.Focus()
                ' If the feed has no items this throws. The empty Catch swallows that, as well as
                ' any failure from ReadXmlTitle.
                ListBox1.SelectedIndex = 0
            Catch ex As Exception

            End Try
        End If

        AddHandler Activated, AddressOf Me.Form1_Activated
    End Sub

    ''' <summary>
    ''' Runs whenever the form regains focus, so a feed fetched by the external updater while the
    ''' form was in the background is noticed here.
    ''' </summary>
    Private Sub Form1_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If File.Exists(orgXmlPath) = True And File.Exists(XmlPath) = True Then
            Dim recvDate As DateTime = File.GetLastWriteTime(orgXmlPath)

            ' Write times are compared as ticks. For example, received at 10:05 and working copy
            ' at 10:00 means a newer feed has arrived, while equal times do nothing.
            If recvDate.Ticks > File.GetLastWriteTime(XmlPath).Ticks Then
                '新しい記事が来てるみたい

                RemoveHandler Activated, AddressOf Me.Form1_Activated

                ' Whether the user answers Yes or No, the handler is attached again. Because the
                ' working copy is refreshed only on Yes, a No answer makes the prompt reappear on
                ' the next activation.
                If MessageBox.Show("最新の記事が見つかりました。" + ControlChars.CrLf + "記事一覧を更新します。", "W+Info Snatcher", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    RegetTitle()

                    If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = 0
                End If

                AddHandler Activated, AddressOf Me.Form1_Activated

                ' After a short pause, key code &H1C is pressed and released through SendKB once
                ' the dialog has closed.
                Thread.Sleep(500)

                Dim sendKeyClass As New SendKB()
                sendKeyClass.Sendkey(&H1C)
                sendKeyClass.Releasekey(&H1C)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Set by key value 131 when crawl scrolling is enabled in Form3. Timer1_Tick and the arrow-key
    ''' handlers clear it.
    ''' </summary>
    Private XcrawlFlag As Boolean = False

    Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Down
                ' Single steps are skipped while XcrawlFlag is set or Timer1 is running, and in an
                ' empty list. Otherwise stepping wraps from the last item to the first.
                If XcrawlFlag = False And Timer1.Enabled = False And ListBox1.Items.Count > 0 Then
                    ' Wraps around: Down on the last item selects the first. Up on the first item
                    ' selects the last.
                    If ListBox1.SelectedIndex = ListBox1.Items.Count - 1 Then
                        ListBox1.SelectedIndex = 0
                    Else
                        ListBox1.SelectedIndex += 1
                    End If
                End If

                ' Reset on every Down key-down, so a crawl jump in ListBox1_KeyUp only happens if
                ' key value 131 arrives between the key-down and the key-up.
                XcrawlFlag = False

                e.Handled = True
            Case Keys.Up
                If XcrawlFlag = False And Timer1.Enabled = False And ListBox1.Items.Count > 0 Then
                    If ListBox1.SelectedIndex = 0 Then
                        Try
                            ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                        Catch ex As Exception
                            ' If selecting the last item throws, key code &H1C is sent instead of
                            ' changing the selection.
                            Dim sendKeyClass As New SendKB()
                            sendKeyClass.Sendkey(&H1C)
                            sendKeyClass.Releasekey(&H1C)
                        End Try
                    Else
                        ListBox1.SelectedIndex -= 1
                    End If
                End If

                XcrawlFlag = False

                e.Handled = True
            Case Keys.Right
                ' When RLChangeFlag is set, Right opens the article view for the current item
                ' instead of paging.
                If Form3.RLChangeFlag Then
                    Form2.ComboBox1.SelectedIndex = ListBox1.SelectedIndex
                    Form2.ShowDialog()
                Else
                    ' Pages down by RLScrollAmount but never past the last item. With 20 items and
                    ' an amount of 5, index 10 becomes 15 because 10 < 14, while index 14 becomes
                    ' 19.
                    If ListBox1.SelectedIndex < ListBox1.Items.Count - (Form3.RLScrollAmount + 1) Then
                        ListBox1.SelectedIndex += Form3.RLScrollAmount
                    Else
                        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                    End If

                    ' The view is scrolled by the same amount, one step at a time. The ListBox
                    ' limits TopIndex itself at the bottom.
                    For x As Integer = 1 To Form3.RLScrollAmount
                        ListBox1.TopIndex += 1
                    Next
                End If

                e.Handled = True
            Case Keys.Left
                If Form3.RLChangeFlag = False And ListBox1.Items.Count > 0 Then
                    ' Pages up by RLScrollAmount, going to 0 when the step would pass the top.
                    ' With an amount of 5, index 7 becomes 2, and index 5 becomes 0.
                    If ListBox1.SelectedIndex > Form3.RLScrollAmount Then
                        ListBox1.SelectedIndex -= Form3.RLScrollAmount

                        ' The view is scrolled by the same amount, stopping early once it reaches
                        ' the top.
                        For x As Integer = 1 To Form3.RLScrollAmount
                            If ListBox1.TopIndex = 0 Then
                                Exit For
                            Else
                                ListBox1.TopIndex -= 1
                            End If
                        Next
                    Else
                        ListBox1.SelectedIndex = 0
                    End If
                End If

                e.Handled = True
        End Select

        ' Checked separately from KeyCode, so this fires in addition to any arrow handling above.
        Select Case e.KeyValue
            Case 131
                If Form3.XcrawlScrollFlag Then
                    XcrawlFlag = True

                    ' Turning the timer off and on again restarts its interval, so the crawl
                    ' window is counted from the most recent key value 131.
                    Timer1.Enabled = False
                    Timer1.Enabled = True

                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub ListBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        Select Case e.KeyCode
            Case Keys.Down
                ' A crawl jump moves both the view and the selection by XcrawlScrollAmount,
                ' clamped to the last item like the Right-key paging.
                If XcrawlFlag = True Then
                    For x As Integer = 1 To Form3.XcrawlScrollAmount
                        ListBox1.TopIndex += 1
                    Next

                    If ListBox1.SelectedIndex < ListBox1.Items.Count - (Form3.XcrawlScrollAmount + 1) Then
                        ListBox1.SelectedIndex += Form3.XcrawlScrollAmount
                    Else
                        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                    End If
                End If

                XcrawlFlag = False

                e.Handled = True
            Case Keys.Up
                ' The same jump upward: the view stops at the top and the selection clamps to 0.
                If XcrawlFlag = True And ListBox1.Items.Count > 0 Then
                    For x As Integer = 1 To Form3.XcrawlScrollAmount
                        If ListBox1.TopIndex = 0 Then
                            Exit For
                        Else
                            ListBox1.TopIndex -= 1
                        End If
                    Next

                    If ListBox1.SelectedIndex > Form3.XcrawlScrollAmount Then
                        ListBox1.SelectedIndex -= Form3.XcrawlScrollAmount
                    Else
                        ListBox1.SelectedIndex = 0
                    End If
                End If

                XcrawlFlag = False

                e.Handled = True
        End Select
    End Sub

    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        Select Case e.KeyChar
            Case Chr(13) 'Enter
                ' ComboBox1 holds the same titles in the same order as ListBox1, so the index
                ' carries over directly.
                Form2.ComboBox1.SelectedIndex = ListBox1.SelectedIndex
                Form2.ShowDialog()
        End Select
    End Sub


    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Form2.ComboBox1.SelectedIndex = ListBox1.SelectedIndex
        Form2.ShowDialog()
    End Sub

    ''' <summary>
    ''' ByRef lets callers pass a property. Visual Basic copies node.InnerText in and writes the
    ''' decoded result back after the call.
    ''' </summary>
    Sub StrConv(ByRef Str As String)
        Dim sb As New System.Text.StringBuilder()

        sb.Insert(0, Str, 1)
        ' In Visual Basic "\r\n" is four literal characters, not an escape. They are replaced with
        ' a real CR/LF pair before percent-decoding.
        sb.Replace("\r\n", ControlChars.CrLf)

        Try
            Str = Uri.UnescapeDataString(sb.ToString())
        Catch ex As Exception
            ' Any decoding failure, such as a malformed percent sequence, replaces the text with a
            ' fixed placeholder message.
            Str = "（記事が展開できませんでした）"
        End Try
    End Sub

    ''' <summary>
    ''' Appends items without clearing them, so a caller that reloads must clear both lists first,
    ''' as RegetTitle does.
    ''' </summary>
    Sub ReadXmlTitle(ByVal RssPath As String)
        Try
            doc.Load(RssPath)
        Catch ex As XmlException
            ' A parse failure of the feed offers to run the updater, and the form closes whichever
            ' answer is chosen.
            If MessageBox.Show("記事ファイルが破損しているみたいです。" + ControlChars.Lf + "今すぐW+Infoサーバから記事を取得しなおしますか？", _
            "W+Info Snatcher 2", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                Dim psi As New ProcessStartInfo
                psi.FileName = Form3.WIAExecPath
                Process.Start(psi)
                MessageBox.Show("記事の更新が終了してから改めて起動しなおしてください。破損が直らない場合は、W+Infoサーバの一時的な不具合の可能性もありますので、時間をおいて試してみてください。", "W+Info Snatcher 2", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Me.Close()
            Else
                MessageBox.Show("最新の記事の取得をしないと閲覧はできません。" + ControlChars.CrLf + _
                "まずW+Infoを更新してください。", "W+Info Snatcher 2", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("不明なエラーのため、終了します。")
            Me.Close()
            Exit Sub
        End Try

        Try
            Dim nodeSelect As XmlNodeList
            Dim node As XmlNode
            'すべてのtitle要素を選択
            nodeSelect = doc.SelectNodes("/rss/channel/item/title")


            Dim StBuf As String
            ListBox1.BeginUpdate()
            For Each node In nodeSelect
                StBuf = node.InnerText
                ' Percent-encoded entity sequences are turned into full-width characters before
                ' decoding. For example, "A%26amp%3BB" becomes "A＆B".
                StBuf = StBuf.Replace("%26amp%3B", "＆")
                ' Quotes become two apostrophes, and the step on the fourth line below collapses
                ' any pair into a single apostrophe.
                StBuf = StBuf.Replace("%26quot%3B", "''")
                StBuf = StBuf.Replace("%26lt%3B", "＜")
                StBuf = StBuf.Replace("%26gt%3B", "＞")
                StBuf = StBuf.Replace("''", "'")
                ' An encoded percent sign becomes a full-width one, so UnescapeDataString keeps a
                ' literal percent instead of decoding it.
                StBuf = StBuf.Replace("%25", "％")

                ListBox1.Items.Add(Uri.UnescapeDataString(StBuf))
                Form2.ComboBox1.Items.Add(Uri.UnescapeDataString(StBuf))

            Next
            ListBox1.EndUpdate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both title lists from a fresh copy of the feed. It is used by the Refresh menu item
    ''' and by Form1_Activated after the user agrees.
    ''' </summary>
    Private Sub RegetTitle()
        ListBox1.Items.Clear()
        Form2.ComboBox1.Items.Clear()

        ' Without recv.rss (an update that removed it and failed), the working copy is read again.
        If File.Exists(orgXmlPath) Then File.Copy(orgXmlPath, XmlPath, True)

        ' Both lists were cleared just above, so ReadXmlTitle's appends produce a list with no
        ' duplicates.
        ReadXmlTitle(XmlPath)

        'FocusをListBox1へ移す
        Me.ListBox1.Focus()

        If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = 0
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim psi As New ProcessStartInfo
        psi.FileName = Disconnecter
        Process.Start(psi)
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim psi As New ProcessStartInfo
        psi.FileName = Form3.WIAExecPath
        ' The updater runs separately. The new feed is picked up later through Form1_Activated,
        ' not here.
        Process.Start(psi)

        StatusBar1.Text = "W+Infoを更新します。更新完了までお待ちください"
    End Sub


    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        RegetTitle()

        StatusBar1.Text = "記事一覧を再取得しています..."
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Form3.ShowDialog()
    End Sub

    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Ends the crawl window: key-ups after this point take the normal single-step path again.
        XcrawlFlag = False
        Timer1.Enabled = False
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click

        Dim psi As New ProcessStartInfo
        psi.FileName = ReadmePath
        Process.Start(psi)
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        MessageBox.Show("W+Info Snatcher: " + VersionInfo.ToString + " " + ReleaseType, "バージョン情報", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        ' Answering No leaves without starting the bulk downloader.
        If MessageBox.Show("低速環境や設定件数が多い場合、完了まで数分掛かる場合があり、その間端末の動作が緩慢になるかもしれません。" + ControlChars.Lf + _
        "常に一括ダウンロードが必要な場合は、更新時に自動で行うように設定することもできます。" + ControlChars.Lf + _
        ControlChars.Lf + "ダウンロードを開始してよろしいですか？", "一括ダウンロード", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        Dim psi As New ProcessStartInfo
        psi.FileName = AllDownloadPath
        Process.Start(psi)

        StatusBar1.Text = "詳細記事の一括ダウンロードを開始しました。"
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' The UI thread is named once, the first time the selection changes.
        If Thread.CurrentThread.Name Is Nothing Then
            Thread.CurrentThread.Name = "MainThread"
        End If

        ' A short-lived background thread only posts Statusbar_WriteLine back to the UI thread, so
        ' the status text is updated after the selection change has returned.
        Dim newThread As New Thread(AddressOf StatusBar_Multithread)
        newThread.Name = "SubThread"
        newThread.IsBackground = True

        newThread.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and passes that thread's name as the delegate argument.
    ''' </summary>
    Private Sub StatusBar_Multithread()

        Dim retThread As String = Thread.CurrentThread.Name
        Dim SendThread As New Statusbar_Write(AddressOf Statusbar_WriteLine)
        Me.BeginInvoke(SendThread, retThread)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through BeginInvoke. It returns the resulting status-bar text length.
    ''' </summary>
    Private Function Statusbar_WriteLine(ByVal str As String) As Integer
        ' XPath positions start at 1, so list index 0 maps to item[1].
        Dim itemNo As Integer = ListBox1.SelectedIndex + 1

        If itemNo = ListBox1.SelectedIndex + 1 Then
            Dim nodeSelect As XmlNodeList
            Dim node As XmlNode

            nodeSelect = doc.SelectNodes("/rss/channel/item[" & itemNo & "]/description")

            Dim StSplit() As String

            'string[1] -> Topicの中身
            'string[2] -> Streamの中身

            For Each node In nodeSelect
                ' A description starting with "Type%3AStream" is split on the literal
                ' four-character "\r\n" and its third piece is kept. A "Type%3ATopic" description
                ' keeps its second piece.
                If Regex.IsMatch(node.InnerText, "^Type%3AStream.*") Then
                    StSplit = Split(node.InnerText, "\r\n")
                    node.InnerText = StSplit(2)
                ElseIf Regex.IsMatch(node.InnerText, "^Type%3ATopic.*") Then
                    StSplit = Split(node.InnerText, "\r\n")
                    node.InnerText = StSplit(1)
                End If

                ' Trimmed to 128 characters while still encoded, so the decoded status text can be
                ' shorter than 128. An empty description is given a placeholder message instead.
                If node.InnerText.Length > 128 Then
                    node.InnerText = node.InnerText.Remove(128, node.InnerText.Length - 128)
                ElseIf node.InnerText.Length = 0 Then
                    ' Each rewrite is stored back into doc, so selecting the same item again
                    ' starts from the already-shortened text.
                    node.InnerText = "（テキストとしての記事はありません）"
                End If

                'デコード
                StrConv(node.InnerText)
                StatusBar1.Text = node.InnerText

            Next

            Return StatusBar1.Text.Length
        End If
    End Function

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        If MessageBox.Show("ダウンロード済みの記事を全て削除しますか？" + ControlChars.Lf + "（通常この操作は必要ありません。元記事とダウンロードした記事が一致しない場合などに使います。）", "おしらせ", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' Only downloaded *.htm files are removed. The feed copies stay, so the list still
            ' works afterwards.
            Dim files As String() = Directory.GetFiles(WorkDir, "*.htm")
            Dim TxFile As String
            For Each TxFile In files
                File.Delete(TxFile)
            Next
            StatusBar1.Text = "ダウンロード済みのファイルは全て削除されました。"
        End If
    End Sub

    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        If MessageBox.Show("アンインストールのために、作成した作業ファイルを全て削除します。" + ControlChars.Lf + "本当に実行してもよろしいですか？", "おしらせ", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' Deletes every file in the cache, including both feed copies, and then closes the
            ' form.
            Dim files As String() = Directory.GetFiles(WorkDir, "*.*")
            Dim TxFile As String
            For Each TxFile In files
                File.Delete(TxFile)
            Next
            MessageBox.Show("アプリケーションを終了します。" + ControlChars.Lf + "今後このソフトが不要な場合は、別途アンインストールしてください。", "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.Close()
        End If
    End Sub

    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        Dim psRef As New PowerState
        psRef.Standby()
    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        If MessageBox.Show("オペレーティングシステムを再起動しようとしています。" + ControlChars.Lf + "保存していない全ての作業中のデータが失われます。" + ControlChars.Lf + "本当に再起動してもよろしいですか？", "警告", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Dim psRef As New PowerState
            ' Asks for confirmation first, with No as the default button, because this restarts
            ' the system.
            psRef.SystemReset()
        End If
    End Sub

    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        If MessageBox.Show("標準ブラウザで「W+Info配信設定」のページへ接続しますがよろしいですか？" + ControlChars.Lf + _
        "（W+Infoの配信を開始するには、まず配信設定で「登録」する必要があります。）", "W+Info Snatcher", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            Dim psi As New ProcessStartInfo
            psi.FileName = "http://signup.w-info.jp/setup/setup.asp"
            Process.Start(psi)
        End If
    End Sub
End Class
