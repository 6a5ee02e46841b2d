''' <summary>
''' Runs the AllDownload program's Module1.Main on the sample feed in the cache and checks what it
''' leaves: the saved pages, the run of the disconnect program, and the power calls in the coredll
''' log. Module1 holds its settings in shared fields, so Dispose puts AutoDisconnect back before the
''' fixture restores the reader config.
''' </summary>
Public Class AllDownloadTests
    Implements IDisposable
    Private fx As New Fixture

    <Fact>
    Public Sub SavesEachEligibleItemAsItsNumberAndDisconnects()
        ' Main reads the feed from cache\recv.rss, not from the server.
        Fixture.PutFeed()
        Dim log As String = Fixture.CoredllLog()
        Dim marker As String = Path.Combine(Fixture.CacheDir, "disconnected")
        ' The disconnect step runs this script, which leaves a marker file instead of touching a
        ' real line.
        Module1.Disconnecter = Fixture.MarkerScript(marker)

        Module1.Main()

        ' Items 1, 2 and the last, 7, qualify; 3 matches SkipRegex, 4 and 5 have a category, 6 has no pubDate.
        Dim saved = Directory.GetFiles(Fixture.CacheDir, "*.htm").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f)
        Assert.Equal({"1.htm", "2.htm", "7.htm"}, saved)
        Dim page As String = Fixture.ReadSJIS(Path.Combine(Fixture.CacheDir, "1.htm"))
        Assert.Contains("ガソリン価格が上昇 ＆ 物価にも影響", page)
        Assert.Contains("データは＜速報＞です。", page)
        Assert.Empty(fx.RequestsFor("/skip.htm"))
        Assert.Empty(fx.RequestsFor("/topic.htm"))
        Assert.True(Fixture.WaitFor(marker))
        ' Each attempt's request for unattended mode is released again.
        Dim calls As String = IO.File.ReadAllText(log)
        ' Counts the unattended-mode requests against their releases, three of each.
        Assert.Equal(3, RegularExpressions.Regex.Matches(calls, "message=3 data=1").Count)
        Assert.Equal(3, RegularExpressions.Regex.Matches(calls, "message=3 data=0").Count)
    End Sub

    <Fact>
    Public Sub StrConvJoinsVoicedKanaBeforeSingleOnesAndAmpFirst()
        Dim s As String = "ｶﾞｽ ﾊﾟﾝ &amp;lt; &lt;b&gt; &quot;"
        Module1.StrConv(s)
        ' Joined voiced kana such as ｶﾞ become one full-width letter. &amp; becomes ＆ and is not
        ' read again as &lt;, while the plain &lt; and &gt; become ＜ and ＞.
        Assert.Equal("ガス パン ＆lt; ＜b＞ ''", s)
    End Sub

    <Fact>
    Public Sub AutoDisconnectFalseStartsNothing()
        ' Turns the switch off in the reader config that Main reads. Fixture.Dispose restores the
        ' file.
        IO.File.WriteAllText(Fixture.ReaderConfig, IO.File.ReadAllText(Fixture.ReaderConfig).Replace("""AutoDisconnect"" value=""True""", """AutoDisconnect"" value=""False"""))
        IO.File.WriteAllText(Path.Combine(Fixture.CacheDir, "recv.rss"), "<rss><channel></channel></rss>")
        Dim marker As String = Path.Combine(Fixture.CacheDir, "disconnected")
        Module1.Disconnecter = Fixture.MarkerScript(marker)

        Module1.Main()

        ' WaitFor polls for about five seconds, so False means the script never ran in that time.
        Assert.False(Fixture.WaitFor(marker))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Main leaves the shared field set from the config, so it is put back for the next test.
        Module1.AutoDisconnect = True
        fx.Dispose()
    End Sub
End Class
