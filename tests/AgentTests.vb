''' <summary>
''' Tests the agent form W_InfoAgent.Form1 by calling its private handlers directly against the
''' local news server from Fixture. Timer1_Tick runs a feed update that saves the feed, images and
''' enclosures into the cache. Timer2_Tick books or cancels the three GetWInfo programs, as the
''' coredll log shows. Form1_Load prunes old cache files, and MenuItem1 closes the form. Each test
''' gets a new Fixture, so it starts with an empty cache and the saved reader config.
''' </summary>
Public Class AgentTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so this Fixture clears the cache and starts the
    ''' server once per test.
    ''' </summary>
    Private fx As New Fixture

    ''' <summary>The agent as Form1_Load leaves it, without the pauses that only the notification needs.</summary>
    Private Function NewAgent() As W_InfoAgent.Form1
        Dim agent As New W_InfoAgent.Form1
        agent.LoadSettings()
        agent.UseNotification = False
        Return agent
    End Function

    <Fact>
    Public Sub UpdateRunSavesConvertedFeedImagesAndEnclosures()
        Dim agent As W_InfoAgent.Form1 = NewAgent()
        ' One tick runs a whole update on this thread, so the files can be checked as soon as it
        ' returns.
        Fixture.Raise(agent, "Timer1_Tick")

        Dim feed As String = Fixture.ReadSJIS(Path.Combine(Fixture.CacheDir, "recv.rss"))
        Assert.Contains("<title>ガソリン価格 ＆ 物価データ</title>", feed)
        Assert.True(IO.File.Exists(Path.Combine(Fixture.CacheDir, "weather.png")))
        Assert.True(IO.File.Exists(Path.Combine(Fixture.CacheDir, "willcom.eml")))
        ' One request only, whose path carries a twelve-digit ID and no mode, followed by the user
        ' agent that Fixture appends after a space.
        Assert.Matches("^/rss.asp\?ID=\d{12} FeedBase Middle \(WS027SH\)$", fx.RequestsFor("/rss.asp").Single())

        ' A second run finds the image in the cache and does not fetch it again.
        agent = NewAgent()
        agent.ProofManualUpdate = True
        Fixture.Raise(agent, "Timer1_Tick")
        ' Counted over both runs: the image was fetched once and then read from the cache, while
        ' the enclosure at 335 was fetched again.
        Assert.Single(fx.RequestsFor("/weather.png"))
        Assert.Equal(2, fx.RequestsFor("/willcom.eml").Count)
        ' Index 1 is the second run's feed request; ProofManualUpdate adds &mode=manual to it.
        Assert.Matches("^/rss.asp\?ID=\d{12}&mode=manual ", fx.RequestsFor("/rss.asp")(1))
    End Sub

    <Fact>
    Public Sub ImageBrokenPartwayLeavesNoFileToPassForTheCachedOne()
        ' The feed is not answered, so the run reads the copy that an earlier run left. Its image
        ' server sends half the picture and then drops the line.
        fx.FailWith = 500
        ' The cached feed points its image at port 8932, which the TcpListener below serves
        ' instead of Fixture's server.
        IO.File.WriteAllText(Path.Combine(Fixture.CacheDir, "recv.rss"), "<rss><channel><item><image><url>http://127.0.0.1:8932/cut.png</url></image></item></channel></rss>")
        Dim server As New Sockets.TcpListener(IPAddress.Loopback, 8932)
        server.Start()
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              Dim sock As Sockets.Socket = server.AcceptSocket()
                                              sock.Receive(New Byte(1023) {})
                                              ' The header promises 2000 bytes, but only 1000
                                              ' follow before the reset, so the body is short.
                                              sock.Send(Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 2000" & vbCrLf & vbCrLf))
                                              sock.Send(New Byte(999) {})
                                              Threading.Thread.Sleep(500)
                                              ' Closed at once, without lingering: the line is reset.
                                              sock.LingerState = New Sockets.LingerOption(True, 0)
                                              sock.Close()
                                          Catch ex As Exception
                                          End Try
                                      End Sub)
        t.Start()
        Dim agent As W_InfoAgent.Form1 = NewAgent()
        ' No retries, so a single attempt meets the one connection that the server thread accepts.
        agent.DownloadRetry = 0

        Fixture.Raise(agent, "Timer1_Tick")

        server.Stop()
        Assert.False(IO.File.Exists(Path.Combine(Fixture.CacheDir, "cut.png")))
    End Sub

    <Fact>
    Public Sub BookingBooksEnabledSlotsAtTheirNextTimeAndCancelsTheOthers()
        Dim log As String = Fixture.CoredllLog()
        Dim agent As New W_InfoAgent.Form1
        agent.Show()
        agent.Timer1.Enabled = False
        agent.UseNotification = False
        ' Slot 1 is still ahead today (unless the test runs in the last minute of the day), slot 3
        ' is already past and goes to tomorrow, slot 2 is off.
        agent.EnableUpdate1 = True
        agent.strUpdateTime1 = "23:59"
        agent.EnableUpdate3 = True
        agent.strUpdateTime3 = "0:00"
        ' Mirrors the rule in WakeUpRun.ScheduleApp: a time still ahead today stays today, and one
        ' already past moves on. At 10:00, 23:59 is today while 0:00 has passed.
        Dim ahead As Date = If(Date.Now < Date.Today.AddMinutes(23 * 60 + 59), Date.Today, Date.Today.AddDays(1))

        ' Show ran Form1_Load, and the timer was stopped above so that only this booking tick
        ' runs.
        Fixture.Raise(agent, "Timer2_Tick")

        Dim booked As String = IO.File.ReadAllText(log)
        Assert.Contains("GetWInfo1.exe at " & ahead.ToString("yyyy-MM-dd") & " 23:59", booked)
        Assert.Contains("GetWInfo2.exe cancelled", booked)
        Assert.Contains("GetWInfo3.exe at " & Date.Today.AddDays(1).ToString("yyyy-MM-dd") & " 00:00", booked)
        ' The form disposes itself once the booking is done.
        Assert.True(agent.IsDisposed)
    End Sub

    <Fact>
    Public Sub StrConvFollowsConvertKanaAndNotConvertCharRef()
        Dim agent As New W_InfoAgent.Form1
        Dim s As String = "ｶﾞｽ %26quot%3Bx%26quot%3B %25 %26amp%3B"
        agent.StrConv(s)
        ' Half-width kana become full width, the escaped &quot; becomes an apostrophe, and the
        ' escaped % and &amp; become full-width ％ and ＆.
        Assert.Equal("ガス 'x' ％ ＆", s)

        agent.ConvertKana = False
        agent.NotConvertCharRef = True
        s = "ｶﾞｽ %25"
        agent.StrConv(s)
        ' With both switches flipped, neither kana nor the escape is touched.
        Assert.Equal("ｶﾞｽ %25", s)
    End Sub

    <Fact>
    Public Sub LoadDeletesPagesAndFilesOlderThanDiskCacheLife()
        Dim old As String = Path.Combine(Fixture.CacheDir, "old.gif")
        Dim recent As String = Path.Combine(Fixture.CacheDir, "recent.gif")
        Dim page As String = Path.Combine(Fixture.CacheDir, "1.htm")
        For Each f As String In {old, recent, page}
            IO.File.WriteAllText(f, "x")
        Next
        IO.File.SetLastWriteTime(old, Date.Today.AddDays(-4))
        ' One file four days old and one three days old: the test expects the first removed and
        ' the second kept.
        IO.File.SetLastWriteTime(recent, Date.Today.AddDays(-3))

        Dim agent As New W_InfoAgent.Form1
        Fixture.Raise(agent, "Form1_Load")
        agent.Timer1.Enabled = False

        Assert.False(IO.File.Exists(old))
        Assert.True(IO.File.Exists(recent))
        ' The page goes even though it was just written, unlike the other files, which are judged
        ' by age.
        Assert.False(IO.File.Exists(page))
    End Sub

    <Fact>
    Public Sub UnansweredFeedIsTriedDownloadRetryPlusOneTimes()
        fx.FailWith = 500
        Dim agent As W_InfoAgent.Form1 = NewAgent()
        agent.DownloadRetry = 2

        Fixture.Raise(agent, "Timer1_Tick")

        ' Two retries mean one try plus two, so 3 requests. None succeeds, so no recv.rss is left.
        Assert.Equal(3, fx.RequestsFor("/rss.asp").Count)
        Assert.False(IO.File.Exists(Path.Combine(Fixture.CacheDir, "recv.rss")))
    End Sub

    <Fact>
    Public Sub CancelClosesAtOnceAndBooksNothing()
        Dim log As String = Fixture.CoredllLog()
        Dim agent As W_InfoAgent.Form1 = NewAgent()
        Fixture.Raise(agent, "Form1_Load")

        ' MenuItem1 is the cancel item; it disposes the form and stops Timer1.
        agent.MenuItem1.PerformClick()

        Assert.True(agent.IsDisposed)
        Assert.False(agent.Timer1.Enabled)
        ' CoredllLog only sets COREDLL_LOG, so the file exists only if some coredll call was made
        ' after that.
        Assert.False(IO.File.Exists(log))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        fx.Dispose()
    End Sub
End Class
