' Runs one unattended refresh of a news feed on a Windows CE device and then sets up the next
' runs. Form1_Load reads the settings from the application's .config file and clears the cache
' folder. It then enables Timer1, whose one-shot tick downloads the feed to recv.rss, normalises
' its text with StrConv and fetches each listed image and ad page into the same folder.
' Timer1_Tick ends by enabling Timer2, whose tick waits, may start the bulk downloader, registers
' or cancels the three timed runs, and closes the form. All steps share the form's fields, so
' LoadSettings must run before either timer fires.
Imports System.Reflection.Assembly
Imports System.IO.Path
Imports System.Net
Imports System.IO
Imports Microsoft.Win32.Registry
Imports System.Threading
Imports System.Xml
Imports System.Text
Imports Microsoft.WindowsCE.Forms
Imports System.Globalization

Public Class Form1

    Public VersionInfo As New Version(2, 0, 0, 0)
    Public ReleaseType As String = "beta"

#Region "変数宣言"

    '■アセンブリからディレクトリ情報とアプリ名を取得
    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

    ''' <summary>
    ''' Folder of the running assembly; the cache folder and every helper program path below are
    ''' built from it.
    ''' </summary>
    Private stCurrentDir As String = System.IO.Path.GetDirectoryName(asm.Location)

    ''' <summary>
    ''' The settings file is the assembly's CodeBase plus ".config", i.e. the executable's own path
    ''' with ".config" appended; LoadSettings reads it.
    ''' </summary>
    Private appConfigPath As String = asm.GetName.CodeBase & ".config"

    '■作業用ディレクトリ
    Public TmpDir As String = stCurrentDir & "\cache"

    '■ダイアルアップ切断プログラムパス
    Public Disconnecter As String = stCurrentDir & "\disconnect.exe"

    '■一括ダウンロードプログラムパス
    Public AllDownloadPath As String = stCurrentDir & "\AllDownload.exe"

    '■XMLドキュメントデータのフルパス
    Private RecvPath As String = TmpDir & "\recv.rss"

    '■XMLデータを読み込むオブジェクト
    Public doc As New Xml.XmlDocument

#End Region

    '■更新予約で起動するプログラムのパス
    Public WIAPath1 As String = stCurrentDir & "\GetWInfo1.exe"
    Public WIAPath2 As String = stCurrentDir & "\GetWInfo2.exe"
    Public WIAPath3 As String = stCurrentDir & "\GetWInfo3.exe"

    '■更新時刻
    Public strUpdateTime1 As String = Nothing
    ''' <summary>
    ''' Raw "H:mm" or "HH:mm" text from the settings; Timer2_Tick parses each into the matching
    ''' UpdateTime field and fails if any is missing.
    ''' </summary>
    Public strUpdateTime2 As String = Nothing
    Public strUpdateTime3 As String = Nothing
    ''' <summary>
    ''' Only Hour and Minute of these parsed values are used when scheduling.
    ''' </summary>
    Public UpdateTime1 As Date
    Public UpdateTime2 As Date
    Public UpdateTime3 As Date

    '■自動更新オブジェクト定義
    Public EnableUpdate1 As Boolean = False
    Public EnableUpdate2 As Boolean = False
    Public EnableUpdate3 As Boolean = False

    ''' <summary>
    ''' Besides showing the notification balloon, this flag also decides whether a failed download
    ''' waits 3 seconds before the next attempt.
    ''' </summary>
    Public UseNotification As Boolean = True


    '-----------------------------------------起動時設定オブジェクト定義ここまで

#Region "環境設定オブジェクト定義"
    '■ バックライトON設定
    Public WakeupDisplayPoweron As Boolean = False
    '■ 画像なし
    Public NoImage As Boolean = False
    '■ 広告なし
    Public NoAds As Boolean = False
    '■ ダイアルアップ自動切断
    Public AutoDisconnect As Boolean = True
    '■ キャッシュ保持期間(日)
    Public DiskCacheLife As Integer = 3
    '■ マニュアル動作時の特殊更新
    Public ProofManualUpdate As Boolean = False
    '■ 取得時に時間情報を埋め込まない
    Public NoDateTimeID As Boolean = False
    '■ リトライ回数
    Public DownloadRetry As Integer = 3
    '■ 半角カナを全角カナに統一
    Public ConvertKana As Boolean = True
    '■ 取得時のブラウザ名。機種により表示できる文字が異なる
    Public ProofModel As Integer = 1
    '■ 同時に一括ダウンロードを実行するかのフラグ
    '　更新時間予約をかけると一括ダウンロードが起動しない
    '　今代償処置としての動作
    Public AllDownloadAtRefresh As Boolean = False

    ''' <summary>
    ''' When False, StrConv also replaces the percent-encoded entity strings in the feed.
    ''' </summary>
    Public NotConvertCharRef As Boolean = False

#End Region


    '-----------------------------------------Form1 起動時の処理
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Must come first: every setting used below and in both timer ticks is filled here, and an
        ' unreadable config file throws out of Load.
        LoadSettings()

        Dim strFile As String
        Dim strFiles() As String

        If WakeupDisplayPoweron = True Then
            Dim Pstate As New PowerState
            Pstate.PowerOn()
        End If

        '■キャッシュディレクトリが存在しないときは作成
        If Directory.Exists(TmpDir) = False Then
            Directory.CreateDirectory(TmpDir)
        End If

        ' キャッシュディレクトリの htm ファイルを全て消去する
        ' jpg, gif 等は保持期間内なら残す

        '■htmを削除する
        strFiles = Directory.GetFiles(TmpDir, "*.htm")
        ' Every .htm file is removed on each start, so ad pages are always fetched again, while
        ' images may survive until they pass the age limit below.
        For Each strFile In strFiles
            File.Delete(strFile)
        Next

        '■古いキャッシュ取得
        '  指定時間前のファイルを削除
        '  但し FileInfo.CreationTime(セキュリティ情報) 作成時間は +- 4～6時間ずれているので使用禁止
        strFiles = Directory.GetFiles(TmpDir, "*.*")
        ' Compares with midnight today minus DiskCacheLife days: with 3, a file last written at
        ' any time before the start of the day three days ago is deleted; with 0, anything written
        ' before today goes. recv.rss is purged by the same rule.
        For Each strFile In strFiles
            If File.GetLastWriteTime(strFile) < _
                    (DateTime.Today.AddDays(-DiskCacheLife)) Then File.Delete(strFile)
        Next

        '■更新中の告知
        Label1.Text = "W+Info Agent の構成中です..."
        ' The notification text is HTML, hence the <br> breaks; the ticks below update it as the
        ' work moves on.
        If UseNotification = True Then
            'フォームが消えた後のWindowCE通知
            Notification1.Icon = Nothing
            Notification1.Caption = "W+Info の更新"
            Notification1.InitialDuration = 360
            Notification1.Text = "W+Infoサーバから記事を取得しています。<br>" & _
                                 "作業中は一時的に負荷が増大します。<br>" & _
                                 "完了までしばらくお待ちください... "
            Notification1.Visible = True
        Else
            Notification1.Visible = False
        End If
        ' Load only prepares; the network work starts on Timer1's first tick, after Load has
        ' returned.
        Timer1.Enabled = True

    End Sub

    '-----------------------------------------Form1 更新処理
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabled at once so the tick runs a single time; the form is hidden and only the
        ' notification reports progress.
        Timer1.Enabled = False  'タイマーOFF
        Me.Visible = False      'フォームを無効化
        Label1.Text = ""        'テキストをクリア

        '■代理ブラウザID
        Dim BrowserID As String = ""
        ' Only ProofModel 1 changes the agent string, adding a model suffix; 0 and any other value
        ' use the plain name.
        Select Case ProofModel
            Case 0
                BrowserID = "FeedBase Middle"
            Case 1
                BrowserID = "FeedBase Middle (WS027SH)"
            Case Else
                BrowserID = "FeedBase Middle"
        End Select

        Try
            Dim Ps As New PowerState
            Dim enc As System.Text.Encoding = _
                System.Text.Encoding.GetEncoding("Shift_JIS")

            'レジストリからPushURL情報を取得する
            Dim PushURL As String = "http://www.google.co.jp/"

            ' Opened read-only; when the key is absent a built-in feed address is used instead of
            ' the stored PushUrl value.
            Dim reg As Microsoft.Win32.RegistryKey = _
                    CurrentUser.OpenSubKey("Software\Sharp\FeedBase", _
                            False)
            If reg Is Nothing Then
                PushURL = "http://rss1.w-info.jp/rss1/rss.asp"
            Else
                PushURL = CType(reg.GetValue("PushUrl"), String)
                reg.Close()
            End If

            ' Keeps only the part before the first "?", so any query stored in the registry is
            ' dropped before this code adds its own.
            PushURL = Split(PushURL, "?", -1, CompareMethod.Text)(0)

#Region "日時IDを付加する"
            ' The date ID makes each request URL different per minute.
            If NoDateTimeID = False Then
                Dim dte As Date = Date.Now
                Dim DateParts() As String = {dte.Year.ToString, dte.Month.ToString, dte.Day.ToString, _
                                          dte.Hour.ToString, dte.Minute.ToString}
                Dim sPart As String
                Dim sDateID As String = ""
                For Each sPart In DateParts
                    ' Parts are padded to two digits, so month 3 becomes "03" and minute 7 "07";
                    ' the four-digit year is kept as is, giving a 12-digit yyyyMMddHHmm string.
                    If sPart.Length = 1 Then sPart = "0" & sPart
                    sDateID = sDateID & sPart
                Next

                PushURL = PushURL & "?ID=" & sDateID
            End If
#End Region

            '===============================================================================
            'mode=manual(プロキシ作成者の挙動を模倣してマニュアル対応をエミュレートする)
            '===============================================================================
            If ProofManualUpdate = True Then
                ' The date ID, when sent, has already begun the query with "?".
                PushURL = PushURL & If(NoDateTimeID = False, "&", "?") & "mode=manual"
            End If

            '■ダウンロード
            Dim cnt As Integer = 0

            ' cnt runs from 0 to DownloadRetry inclusive, so DownloadRetry = 3 allows up to 4
            ' attempts and a negative value allows none.
            While cnt <= DownloadRetry

                If WakeupDisplayPoweron = True Then
                    Ps.PowerOn()
                End If
                Try
                    Dim req As System.Net.HttpWebRequest = _
                                CType(System.Net.WebRequest.Create(PushURL), _
                                System.Net.HttpWebRequest)


                    req.UserAgent = BrowserID
                    Using res As System.Net.WebResponse = req.GetResponse

                        '  mainPageの受信した情報(StreamReader)を取得
                        Using st As Stream = res.GetResponseStream(), _
                        sr As StreamReader = New StreamReader(st, enc)
                            Dim rcvstring As String = sr.ReadToEnd
                            ' StrConv takes the string ByRef and rewrites rcvstring in place
                            ' before it is saved.
                            StrConv(rcvstring)
                            Using sw As StreamWriter = New StreamWriter(RecvPath, _
                                                                 False, System.Text.Encoding.GetEncoding(932))
                                sw.Write(rcvstring)
                                ' Leaving the loop from inside the Using blocks still disposes the
                                ' writer, reader and response, so the file is flushed and closed.
                                Exit While
                            End Using
                        End Using
                    End Using
                Catch ex As System.Exception
                    ' Without notifications the retries follow each other with no pause.
                    If UseNotification = True Then
                        Notification1.Text = "ダウンロード中にエラーが発生しました。<br>" & _
                                             "リトライしています... "
                        Thread.Sleep(3000)
                    End If
                End Try
                cnt += 1
            End While

            If UseNotification = True Then
                Notification1.Text = "W+Infoサーバから画像を取得しています。<br>" & _
                                         "もうしばらくお待ちください... "
            End If
            ' If every attempt failed, whatever recv.rss remains in the cache is loaded; if there
            ' is none, or it is not well-formed XML, the exception jumps to the outer Catch and
            ' all image and ad downloads are skipped.
            doc.Load(RecvPath)

            Dim NodeList As XmlNodeList

            ' Each item's image URL; the list is taken before the NoImage check but used only when
            ' images are wanted.
            NodeList = doc.SelectNodes("/rss/channel/item/image/url")

            '==============================================
            '■画像なしの場合はスキップ
            '==============================================

            If NoImage = False Then
                Dim Node As Xml.XmlNode
                Dim ImageUrl As String = Nothing


                For Each Node In NodeList
                    ImageUrl = Uri.UnescapeDataString(Node.InnerText)
                    ' A VB string comparison with Nothing treats it as empty, so items whose URL
                    ' text is empty are skipped.
                    If ImageUrl <> Nothing Then
                        ' The cache name is the last path segment, e.g. ".../img/pic01.jpg"
                        ' becomes "pic01.jpg".
                        Dim ImageFile As String = GetFileName(ImageUrl)

                        ' An image already in the cache is not downloaded again; the age purge in
                        ' Form1_Load decides how long it stays.
                        If File.Exists(TmpDir & "\" & ImageFile) = False Then
                            cnt = 0
                            ' failcount is declared per image and counts only failed attempts,
                            ' since a success leaves the loop before the increment.
                            Dim failcount As Integer = 0
                            While cnt <= DownloadRetry
                                If WakeupDisplayPoweron = True Then
                                    Ps.PowerOn()
                                End If
                                Try
                                    Dim req As System.Net.HttpWebRequest = _
                                                CType(System.Net.WebRequest.Create(ImageUrl), _
                                                System.Net.HttpWebRequest)

                                    req.UserAgent = BrowserID
                                    Using res As System.Net.WebResponse = req.GetResponse
                                        Using st As Stream = res.GetResponseStream(), _
                                        fs As FileStream = New FileStream(TmpDir & "\" & ImageFile, FileMode.Create)
                                            ' VB array bounds are inclusive, so this buffer holds
                                            ' 1025 bytes; the loop copies until Read returns 0.
                                            Dim bin(1024) As System.Byte
                                            Dim cntBin As Integer = 0
                                            Do
                                                cntBin = st.Read(bin, 0, bin.Length)
                                                fs.Write(bin, 0, cntBin)
                                            Loop While cntBin <> 0
                                            Exit While
                                        End Using
                                    End Using
                                Catch ex As System.Exception
                                    ' The part that a broken transfer left is removed; later runs
                                    ' would take it for the cached image.
                                    File.Delete(TmpDir & "\" & ImageFile)
                                    If UseNotification = True Then
                                        Notification1.Text = "ダウンロード中にエラーが発生しました。<br>" & _
                                                             "リトライしています... "
                                        Thread.Sleep(3000)
                                    End If
                                End Try
                                cnt += 1
                                failcount += 1
                                ' Exit For leaves the whole image loop, not just this image: with
                                ' DownloadRetry of 10 or more, the 11th failure on one image skips
                                ' all remaining images, while DownloadRetry = 3 never reaches
                                ' this.
                                If failcount > 10 Then Exit For
                            End While

                        End If
                    End If
                    ' Runs for every item, cached or not, letting the device idle between images
                    ' when the display is not forced on.
                    If WakeupDisplayPoweron = False Then
                        Ps.Idle()
                    End If
                Next
            End If 'NoImageに準拠

            If NoAds = False Then
                Dim AdsUrl As String = Nothing

                '■広告もこの処理内でやってしまう
                NodeList = doc.SelectNodes("/rss/channel/item/enclosure")
                ' Ad pages are listed as the url attribute of each item's enclosure element.
                For Each Node As Xml.XmlNode In NodeList
                    Dim xAttrCol As System.Xml.XmlAttributeCollection
                    Dim xAttr As System.Xml.XmlAttribute
                    Dim i As Integer
                    xAttrCol = Node.Attributes
                    ' Attributes are scanned with a 1-based counter and read at i - 1; only a
                    ' non-empty attribute named "url" starts a download.
                    For i = 1 To Node.Attributes.Count
                        xAttr = xAttrCol.Item(i - 1)
                        If xAttr.Name = "url" And xAttr.InnerText <> "" Then
                            AdsUrl = Uri.UnescapeDataString(xAttr.InnerText)
                            Dim AdsHtm As String = GetFileName(AdsUrl)

                            ' Unlike images, ad pages have no cache check and are fetched each
                            ' time; the same cnt counter is reset and reused.
                            cnt = 0
                            While cnt <= DownloadRetry
                                If WakeupDisplayPoweron = True Then
                                    Ps.PowerOn()
                                End If
                                Try
                                    Dim req As System.Net.HttpWebRequest = _
                                                CType(System.Net.WebRequest.Create(AdsUrl), _
                                                System.Net.HttpWebRequest)

                                    req.UserAgent = BrowserID

                                    Using res As System.Net.WebResponse = req.GetResponse

                                        '  広告ページの出力された情報(StreamReader)を取得
                                        Using st As Stream = res.GetResponseStream(), _
                                        sr As StreamReader = New StreamReader(st, enc)
                                            ' Ad text is saved as received, in code page 932,
                                            ' without passing through StrConv.
                                            Dim rcvstring As String = sr.ReadToEnd

                                            Using sw As StreamWriter = New StreamWriter(TmpDir & "\" & AdsHtm, _
                                                                                 False, System.Text.Encoding.GetEncoding(932))
                                                sw.Write(rcvstring)
                                                Exit While
                                            End Using
                                        End Using
                                    End Using
                                Catch ex As System.Exception
                                    If UseNotification = True Then
                                        Notification1.Text = "ダウンロード中にエラーが発生しました。<br>" & _
                                                             "リトライしています... "
                                        Thread.Sleep(3000)
                                    End If
                                End Try
                                cnt += 1
                            End While
                        End If
                    Next
                Next
            End If 'NoAdsに準拠

        Catch pe As XmlException
            ' Whether the feed was malformed or anything else failed, the disconnect program is
            ' started when present and AutoDisconnect is on, and the run still goes on to Timer2.
            If File.Exists(Disconnecter) And AutoDisconnect = True Then
                Dim startInfo As New ProcessStartInfo
                startInfo.FileName = Disconnecter
                Process.Start(startInfo)
            End If
        Catch ex As Exception
            If File.Exists(Disconnecter) And AutoDisconnect = True Then
                Dim startInfo As New ProcessStartInfo
                startInfo.FileName = Disconnecter
                Process.Start(startInfo)
            End If
        End Try

        ' When the bulk download is to follow, no disconnect is requested here, since Timer2_Tick
        ' starts that program next.
        If AllDownloadAtRefresh = False Then
            If File.Exists(Disconnecter) And AutoDisconnect = True Then
                Dim startInfo As New ProcessStartInfo
                startInfo.FileName = Disconnecter
                Dim myProcess As Process = Process.Start(startInfo)
                If myProcess IsNot Nothing Then myProcess.Dispose()
            End If
        End If

        ' Hands over to the one-shot Timer2 tick for scheduling and closing.
        Timer2.Enabled = True
    End Sub

    '-----------------------------------------更新予約からフォームを閉じるまで
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        'Timer2_Tick()呼び出しフラグをOFF
        Timer2.Enabled = False

        '-----------------------------------------アラームセッティング

        Dim Task As WakeUpRun

        '-----------------------------------------時間の設定
        ' Popupが消えてから導出を行わないとシステムが誤動作するため、ここをWaitしなければならない

        If WakeupDisplayPoweron = True Then
            Dim ps As New PowerState
            ps.PowerOn()
        End If

        If UseNotification = True Then
            If AllDownloadAtRefresh = True Then
                Notification1.Text = "W+Info の更新は終了しました。<br>" & _
                                     "続けて一括ダウンロードします。<br>" & _
                                     "この作業には時間がかかる場合があります..."
            Else
                Notification1.Text = "W+Info の更新は終了しました。<br>" & _
                                     "次回の更新の予約登録をしてから終了します..."
            End If
        End If

        ' Blocks the UI thread for 20 seconds, before the bulk download starts and before any
        ' scheduling.
        Thread.Sleep(20000)

        If AllDownloadAtRefresh = True Then
            ' 一括ダウンロードを起動する
            Dim startInfo As New ProcessStartInfo
            startInfo.FileName = AllDownloadPath
            Process.Start(startInfo)
        End If

        ' Accepts both "07:05" and "7:05"; with no format provider the current culture is used.
        Dim Formats() As String = {"HH:mm", "H:mm"}

        ' This handler catches nothing, so all three UpdateTime settings must be present and match
        ' a format even for disabled slots, or the form never reaches Close.
        UpdateTime1 = DateTime.ParseExact(strUpdateTime1, Formats, Nothing, DateTimeStyles.None)
        UpdateTime2 = DateTime.ParseExact(strUpdateTime2, Formats, Nothing, DateTimeStyles.None)
        UpdateTime3 = DateTime.ParseExact(strUpdateTime3, Formats, Nothing, DateTimeStyles.None)

        '============================================================
        '■ 更新予約の登録または解除
        '============================================================
        Task = New WakeUpRun
        ' Each of the three programs is passed to ScheduleApp with its parsed hour and minute when
        ' its slot is enabled, or to CancelSchedule otherwise, so every run rewrites all three
        ' entries.
        If EnableUpdate1 = True Then
            Task.ScheduleApp(WIAPath1, 1, UpdateTime1.Hour, UpdateTime1.Minute)
        Else
            Task.CancelSchedule(WIAPath1)
        End If

        If EnableUpdate2 = True Then
            Task.ScheduleApp(WIAPath2, 1, UpdateTime2.Hour, UpdateTime2.Minute)
        Else
            Task.CancelSchedule(WIAPath2)
        End If

        If EnableUpdate3 = True Then
            Task.ScheduleApp(WIAPath3, 1, UpdateTime3.Hour, UpdateTime3.Minute)
        Else
            Task.CancelSchedule(WIAPath3)
        End If

        If UseNotification = True Then
            '---Notificationオブジェクトのクリア
            Notification1.Visible = False
        End If

        '終了
        ' The form is disabled from the start, and Mono's Windows Forms ignores Close on a disabled
        ' form, so it is enabled first.
        Me.Enabled = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Reads every add element under configuration/appSettings into the fields above; keys it does
    ''' not know are ignored, a repeated key keeps its last value, and a missing key leaves the
    ''' field's initial value.
    ''' </summary>
    Public Sub LoadSettings()

        Dim UsrCnfDoc As New Xml.XmlDocument


        ' Throws if the config file is missing or malformed; the caller, Form1_Load, does not
        ' catch it.
        UsrCnfDoc.Load(appConfigPath)

        '~~~~~~~~~~~~~~~~~ 設定情報の読み込み ~~~~~~~~~~~~~~~~~~~~~
        Dim node As Xml.XmlNode


        ' <add key="" value="" />
        For Each node In UsrCnfDoc("configuration")("appSettings")

            ' Comment nodes and other element types have different names and are passed over.
            If node.Name = "add" Then
                ' An add element without a key attribute makes GetNamedItem return Nothing, and
                ' reading its Value then throws.
                Select Case node.Attributes.GetNamedItem("key").Value
                    Case "UpdateTime1"
                        strUpdateTime1 = node.Attributes.GetNamedItem("value").Value
                    Case "UpdateTime2"
                        strUpdateTime2 = node.Attributes.GetNamedItem("value").Value
                    Case "UpdateTime3"
                        strUpdateTime3 = node.Attributes.GetNamedItem("value").Value

                    Case "EnableUpdate1"
                        ' CBool accepts "True"/"False" and numeric text; any other value throws
                        ' and stops loading.
                        EnableUpdate1 = CBool(node.Attributes.GetNamedItem("value").Value)
                    Case "EnableUpdate2"
                        EnableUpdate2 = CBool(node.Attributes.GetNamedItem("value").Value)
                    Case "EnableUpdate3"
                        EnableUpdate3 = CBool(node.Attributes.GetNamedItem("value").Value)

                    Case "UseNotification"
                        UseNotification = CBool(node.Attributes.GetNamedItem("value").Value)

                    Case "WakeupDisplayPoweron"
                        WakeupDisplayPoweron = CBool(node.Attributes.GetNamedItem("value").Value)

                    Case "NoImage"
                        NoImage = CBool(node.Attributes.GetNamedItem("value").Value)
                    Case "NoAds"
                        NoAds = CBool(node.Attributes.GetNamedItem("value").Value)

                    Case "AutoDisconnect"
                        AutoDisconnect = CBool(node.Attributes.GetNamedItem("value").Value)
                    Case "DiskCacheLife"
                        ' CInt throws on non-numeric text; the value sets the cache age limit in
                        ' days.
                        DiskCacheLife = CInt(node.Attributes.GetNamedItem("value").Value)

                    Case "ProofManualUpdate"
                        ProofManualUpdate = CBool(node.Attributes.GetNamedItem("value").Value)

                    Case "NoDateTimeID"
                        NoDateTimeID = CBool(node.Attributes.GetNamedItem("value").Value)

                    Case "DownloadRetry"
                        DownloadRetry = CInt(node.Attributes.GetNamedItem("value").Value)

                    Case "ConvertKana"
                        ConvertKana = CBool(node.Attributes.GetNamedItem("value").Value)

                    Case "ProofModel"
                        ProofModel = CInt(node.Attributes.GetNamedItem("value").Value)

                    Case "AllDownloadAtRefresh"
                        AllDownloadAtRefresh = CBool(node.Attributes.GetNamedItem("value").Value)

                    Case "NotConvertCharRef"
                        NotConvertCharRef = CBool(node.Attributes.GetNamedItem("value").Value)

                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' Stops both one-shot timers so no pending step runs after the form closes, then closes
    ''' without scheduling anything.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Timer1.Enabled = False
        Timer2.Enabled = False
        Notification1.Visible = False
        Me.Enabled = True
        Me.Close()
    End Sub

    '-----------------------------------------文字列の全角半角文字の統一と文字参照の復元
    Public Sub StrConv(ByRef Str As String)

        ' Works on a StringBuilder copy and writes the result back through the ByRef argument.
        Dim sb As New System.Text.StringBuilder

        sb.Insert(0, Str, 1)

        'Shift_JISの半角カナを全角にする
        If ConvertKana = True Then
            ' Voiced and semi-voiced pairs must be replaced before the single kana: if "ｶ" went
            ' first, "ｶﾞ" would become "カ" followed by a loose half-width mark that no later rule
            ' matches.
            sb.Replace("ｶﾞ", "ガ")
            sb.Replace("ｷﾞ", "ギ")
            sb.Replace("ｸﾞ", "グ")
            sb.Replace("ｹﾞ", "ゲ")
            sb.Replace("ｺﾞ", "ゴ")

            sb.Replace("ｻﾞ", "ザ")
            sb.Replace("ｼﾞ", "ジ")
            sb.Replace("ｽﾞ", "ズ")
            sb.Replace("ｾﾞ", "ゼ")
            sb.Replace("ｿﾞ", "ゾ")

            sb.Replace("ﾀﾞ", "ダ")
            sb.Replace("ﾁﾞ", "ヂ")
            sb.Replace("ﾂﾞ", "ヅ")
            sb.Replace("ﾃﾞ", "デ")
            sb.Replace("ﾄﾞ", "ド")

            sb.Replace("ﾊﾞ", "バ")
            sb.Replace("ﾋﾞ", "ビ")
            sb.Replace("ﾌﾞ", "ブ")
            sb.Replace("ﾍﾞ", "ベ")
            sb.Replace("ﾎﾞ", "ボ")

            sb.Replace("ｳﾞ", "ヴ")

            sb.Replace("ﾊﾟ", "パ")
            sb.Replace("ﾋﾟ", "ピ")
            sb.Replace("ﾌﾟ", "プ")
            sb.Replace("ﾍﾟ", "ペ")
            sb.Replace("ﾎﾟ", "ポ")

            ' Single half-width kana are mapped to their full-width forms one by one; the
            ' half-width voicing marks themselves are not converted when they stand alone.
            sb.Replace("ｱ", "ア")
            sb.Replace("ｲ", "イ")
            sb.Replace("ｳ", "ウ")
            sb.Replace("ｴ", "エ")
            sb.Replace("ｵ", "オ")

            sb.Replace("ｧ", "ァ")
            sb.Replace("ｨ", "ィ")
            sb.Replace("ｩ", "ゥ")
            sb.Replace("ｪ", "ェ")
            sb.Replace("ｫ", "ォ")

            sb.Replace("ｶ", "カ")
            sb.Replace("ｷ", "キ")
            sb.Replace("ｸ", "ク")
            sb.Replace("ｹ", "ケ")
            sb.Replace("ｺ", "コ")

            sb.Replace("ｻ", "サ")
            sb.Replace("ｼ", "シ")
            sb.Replace("ｽ", "ス")
            sb.Replace("ｾ", "セ")
            sb.Replace("ｿ", "ソ")

            sb.Replace("ﾀ", "タ")
            sb.Replace("ﾁ", "チ")
            sb.Replace("ﾂ", "ツ")
            sb.Replace("ﾃ", "テ")
            sb.Replace("ﾄ", "ト")

            sb.Replace("ｯ", "ッ")

            sb.Replace("ﾅ", "ナ")
            sb.Replace("ﾆ", "ニ")
            sb.Replace("ﾇ", "ヌ")
            sb.Replace("ﾈ", "ネ")
            sb.Replace("ﾉ", "ノ")

            sb.Replace("ﾊ", "ハ")
            sb.Replace("ﾋ", "ヒ")
            sb.Replace("ﾌ", "フ")
            sb.Replace("ﾍ", "ヘ")
            sb.Replace("ﾎ", "ホ")

            sb.Replace("ﾏ", "マ")
            sb.Replace("ﾐ", "ミ")
            sb.Replace("ﾑ", "ム")
            sb.Replace("ﾒ", "メ")
            sb.Replace("ﾓ", "モ")

            sb.Replace("ﾔ", "ヤ")
            sb.Replace("ﾕ", "ユ")
            sb.Replace("ﾖ", "ヨ")

            sb.Replace("ｬ", "ャ")
            sb.Replace("ｭ", "ュ")
            sb.Replace("ｮ", "ョ")

            sb.Replace("ﾗ", "ラ")
            sb.Replace("ﾘ", "リ")
            sb.Replace("ﾙ", "ル")
            sb.Replace("ﾚ", "レ")
            sb.Replace("ﾛ", "ロ")

            sb.Replace("ﾜ", "ワ")
            sb.Replace("ｦ", "ヲ")
            sb.Replace("ﾝ", "ン")

            ' The half-width prolonged sound mark becomes the full-width one.
            sb.Replace("ｰ", "ー")
        End If

        ' Each Replace works on literal percent-encoded text, not on decoded characters.
        If NotConvertCharRef = False Then
            '===================================================================================
            'かなり大雑把な取得文字のコントロール。
            'URLエンコードされた文字参照などの特殊文字列を復元する
            '===================================================================================

            sb.Replace("%3Cid%3E", "")

            ' The encoded ampersand, less-than and greater-than entities become their full-width
            ' characters.
            sb.Replace("%26amp%3B", "＆")
            sb.Replace("%26quot%3B", "''")
            sb.Replace("%26lt%3B", "＜")
            sb.Replace("%26gt%3B", "＞")

            ' Must follow the quot replacement: "%26quot%3B" first becomes two apostrophes and is
            ' then collapsed here to one, and any pair already in the text is collapsed too.
            sb.Replace("''", "'")
            sb.Replace("%25", "％")
            ' Replaced after "%25", which this pattern does not contain, so the order of these two
            ' does not matter.
            sb.Replace("%26%2361627%3B", "(C)")
        End If
        ' The caller sees the converted text through the ByRef parameter.
        Str = sb.ToString

    End Sub

End Class
