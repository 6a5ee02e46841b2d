''' <summary>
''' Drives the Wis2 reader's list, article and settings screens through their shared default
''' instances, using the sample feed copied into the cache. OpenReader shows the list and pumps
''' messages so loading finishes. OpenArticle picks a row in the article screen's title combo, which
''' fills the article. Tests act by raising the forms' private handlers through Fixture.Raise or by
''' PerformClick, then check the texts, the cache files and the coredll log. Dispose sets the
''' default instances to Nothing so the next test gets new forms.
''' </summary>
Public Class ReaderTests
    Implements IDisposable
    Private fx As New Fixture

    ''' <summary>The reader's forms as the program joins them: the default instances of My.Forms.</summary>
    Private Shared Function Forms() As Wis2.My.MyProject.MyForms
        Return Wis2.My.MyProject.Forms
    End Function

    Private Shared Sub Pump()
        For i As Integer = 1 To 10
            ' Ten rounds of DoEvents with 30 ms pauses, about 300 ms, give the messages queued by
            ' Show and by file changes time to run.
            Application.DoEvents()
            Threading.Thread.Sleep(30)
        Next
    End Sub

    Private Shared Function OpenReader() As Wis2.Form1
        Fixture.PutFeed()
        Forms.Form1.Show()
        Pump()
        Return Forms.Form1
    End Function

    Private Shared Function OpenArticle(ByVal index As Integer) As Wis2.Form2
        ' Changing the combo's index fills the article screen; choosing the row it already shows
        ' changes nothing.
        Forms.Form2.ComboBox1.SelectedIndex = index
        Return Forms.Form2
    End Function

    <Fact>
    Public Sub ListShowsDecodedTitlesAndPreviewsTheSelection()
        Dim list As Wis2.Form1 = OpenReader()

        Assert.Equal(7, list.ListBox1.Items.Count)
        ' Row 1's title comes out with its escapes decoded to full-width signs.
        Assert.Equal("株価＜速報＞ ％50 '上昇'", list.ListBox1.Items(1))
        Assert.Equal("ｶﾞｿﾘﾝ価格が上がりました。" & vbLf & "詳しくは本文で。", list.StatusBar1.Text)
    End Sub

    <Fact>
    Public Sub PreviewIsCutAt128EscapedCharactersAndShowsTheTextOfTypedItems()
        Dim list As Wis2.Form1 = OpenReader()

        list.ListBox1.SelectedIndex = 1
        Pump()
        ' "%E3%80%90" is 9 characters before decoding and one after: 128 - 9 + 1.
        Assert.Equal(120, list.StatusBar1.Text.Length)
        list.ListBox1.SelectedIndex = 6
        Pump()
        ' Row 6's preview is its text.
        Assert.Equal("動画のﾆｭｰｽです。", list.StatusBar1.Text)
        list.ListBox1.SelectedIndex = 5
        Pump()
        ' Row 5's preview is that item's text, the same line that 719 finds in the article.
        Assert.Equal("メンテナンスのお知らせ", list.StatusBar1.Text)
    End Sub

    <Fact>
    Public Sub NewerFeedIsOfferedOnActivationAndReloaded()
        Dim log As String = Fixture.CoredllLog()
        Dim list As Wis2.Form1 = OpenReader()
        ' A write time one minute ahead makes the cache file newer than the loaded list, which is
        ' what activation checks.
        IO.File.SetLastWriteTime(Path.Combine(Fixture.CacheDir, "recv.rss"), Date.Now.AddMinutes(1))

        ' Fixture answers the prompt on a 200 ms timer while the message box is open.
        Fixture.AnswerMessageBox(DialogResult.Yes)
        Fixture.Raise(list, "Form1_Activated")

        Assert.Equal(7, list.ListBox1.Items.Count)
        Assert.Equal(7, Forms.Form2.ComboBox1.Items.Count)
        ' The whole log is these two key events, so the reload made no other coredll call.
        Assert.Equal("keybd_event key=0x1C down" & vbLf & "keybd_event key=0x1C up" & vbLf, IO.File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub ArticleShowsPreviewWithDatePicturesVideoAndHtmlContent()
        OpenReader()
        Dim article As Wis2.Form2 = OpenArticle(0)
        ' The label shows the row number counted from 1 and the item count.
        Assert.Equal("[ 1 / 7 ]", article.Label1.Text)
        Assert.StartsWith("【ｶﾞｿﾘﾝ価格 ＆ 物価ﾃﾞｰﾀ】" & vbCrLf & vbCrLf & "ｶﾞｿﾘﾝ価格が上がりました。", article.TextBox1.Text)
        Assert.EndsWith("(Tue, 15 Dec 2026 08:00:00 +0900)", article.TextBox1.Text)

        IO.File.Copy(Path.Combine(Fixture.ServerDir, "weather.png"), Path.Combine(Fixture.CacheDir, "weather.png"))
        OpenArticle(3)
        Assert.Equal(32, article.PictureBox1.Image.Width)
        IO.File.Delete(Path.Combine(Fixture.CacheDir, "weather.png"))
        ' Row 2 comes first so that row 3 is a new selection and the picture is loaded again
        ' without the cached file.
        OpenArticle(2)
        OpenArticle(3)
        Assert.Equal(240, article.PictureBox1.Image.Width)
        ' Row 3 offers no download.
        Assert.False(article.MenuItem4.Enabled)

        OpenArticle(6)
        ' Row 6 has MenuItem12 enabled, and its text appears without a URL line.
        Assert.True(article.MenuItem12.Enabled)
        Assert.Contains(vbCrLf & "動画のﾆｭｰｽです。" & vbCrLf, article.TextBox1.Text)
        Assert.DoesNotContain("URL:", article.TextBox1.Text)

        OpenArticle(5)
        Assert.Contains("≪おしらせ≫" & vbCrLf & "メンテナンスのお知らせ" & vbCrLf & "夜間に停止します。", article.TextBox1.Text)

        IO.File.Copy(Path.Combine(Fixture.ServerDir, "willcom.eml"), Path.Combine(Fixture.CacheDir, "willcom.eml"))
        OpenArticle(4)
        ' Opening row 4 writes contents.eht from the cached willcom.eml; the dashed lines of the
        ' source are not in it.
        Dim content As String = Fixture.ReadSJIS(Path.Combine(Fixture.CacheDir, "contents.eht"))
        Assert.Contains("<font size=""4"">ウィルコムからのお知らせです。</font><p>", content)
        Assert.DoesNotContain("------", content)

        ' A content file without the DOCTYPE line is shown whole.
        IO.File.WriteAllText(Path.Combine(Fixture.CacheDir, "willcom.eml"), "<html><body>お知らせ</body></html>", Fixture.SJIS)
        ' Row 3 first, so that row 4 is a new selection and contents.eht is written again.
        OpenArticle(3)
        OpenArticle(4)
        Assert.Equal("<html><body>お知らせ</body></html>", Fixture.ReadSJIS(Path.Combine(Fixture.CacheDir, "contents.eht")))
    End Sub

    <Fact>
    Public Sub DownloadSavesTheLinkedPageShowsItsStoryAndDisconnects()
        Dim list As Wis2.Form1 = OpenReader()
        Dim marker As String = Path.Combine(Fixture.CacheDir, "disconnected")
        ' The disconnect after a download runs the marker script.
        list.Disconnecter = Fixture.MarkerScript(marker)
        Dim article As Wis2.Form2 = OpenArticle(0)

        ' MenuItem4 downloads row 0's page as 1.htm and shows its story in place of the feed text.
        article.MenuItem4.PerformClick()

        Assert.True(IO.File.Exists(Path.Combine(Fixture.CacheDir, "1.htm")))
        Assert.Contains("物価にも影響" & vbCrLf & "ﾃﾞｰﾀは&lt;速報&gt;です。" & vbCrLf & "本文の二行目です。", article.TextBox1.Text)
        ' The advertisement part of the saved page is left out of the story.
        Assert.DoesNotContain("広告", article.TextBox1.Text)
        Assert.True(Fixture.WaitFor(marker))

        ' Opened again, the article shows the saved story, and MenuItem6 goes back to the feed text.
        OpenArticle(1)
        OpenArticle(0)
        ' A row whose page is saved reopens with the saved story and this label.
        Assert.Equal("ダウンロード済み", article.Label2.Text)
        Assert.Contains("ﾃﾞｰﾀは&lt;速報&gt;です。", article.TextBox1.Text)
        article.MenuItem6.PerformClick()
        Assert.Contains("ｶﾞｿﾘﾝ価格が上がりました。", article.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub RemovedOrEmptyFeedIsReloadedAndTheEmptyListTakesKeys()
        Dim list As Wis2.Form1 = OpenReader()
        ' An update removed recv.rss and failed: the reload reads the working copy again.
        IO.File.Delete(Path.Combine(Fixture.CacheDir, "recv.rss"))
        ' MenuItem5 reloads the list, and with recv.rss gone it still finds the seven items.
        list.MenuItem5.PerformClick()
        Assert.Equal(7, list.ListBox1.Items.Count)

        ' A newer feed without items is taken at the prompt, and the list keys leave the empty list.
        IO.File.WriteAllText(Path.Combine(Fixture.CacheDir, "recv.rss"), "<rss><channel></channel></rss>")
        IO.File.SetLastWriteTime(Path.Combine(Fixture.CacheDir, "recv.rss"), Date.Now.AddMinutes(1))
        Fixture.AnswerMessageBox(DialogResult.Yes)
        Fixture.Raise(list, "Form1_Activated")
        ' Down, Up and Left on the empty list must not throw; Raise would pass an exception out.
        For Each key As Keys In {Keys.Down, Keys.Up, Keys.Left}
            Fixture.Raise(list, "ListBox1_KeyDown", New KeyEventArgs(key))
        Next
        Assert.Empty(list.ListBox1.Items)
        Assert.Equal(-1, list.ListBox1.SelectedIndex)
    End Sub

    <Fact>
    Public Sub StandbyReleasesTheUnattendedModeItAsksFor()
        Dim log As String = Fixture.CoredllLog()
        Dim list As Wis2.Form1 = OpenReader()

        list.MenuItem20.PerformClick()

        ' 0x200000 and 0x1000 are the values of POWER_STATE_SUSPEND and POWER_FORCE in
        ' PowerState's enums. The request is released right after the state is set.
        Assert.Contains("PowerPolicyNotify message=3 data=1" & vbLf & "SetSystemPowerState state=(null) flags=0x200000 options=0x1000" & vbLf & "PowerPolicyNotify message=3 data=0" & vbLf, IO.File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheDownloadedArticles()
        Dim list As Wis2.Form1 = OpenReader()
        IO.File.WriteAllText(Path.Combine(Fixture.CacheDir, "1.htm"), "x")
        IO.File.WriteAllText(Path.Combine(Fixture.CacheDir, "2.htm"), "x")

        Fixture.AnswerMessageBox(DialogResult.Yes)
        list.MenuItem12.PerformClick()

        ' Every .htm file goes, whatever its number, while the feed stays.
        Assert.Empty(Directory.GetFiles(Fixture.CacheDir, "*.htm"))
        Assert.True(IO.File.Exists(Path.Combine(Fixture.CacheDir, "recv.rss")))
    End Sub

    <Fact>
    Public Sub NextStepsAsNextReverseSaysAndClosesAtTheEnds()
        Dim list As Wis2.Form1 = OpenReader()
        ' With 0, MenuItem14 steps down the list: from row 5 to 6, and at the last row it closes
        ' with OK.
        Forms.Form3.NextReverse = 0
        Dim article As Wis2.Form2 = OpenArticle(5)
        article.MenuItem14.PerformClick()
        Assert.Equal(6, article.ComboBox1.SelectedIndex)
        Assert.Equal(DialogResult.None, article.DialogResult)
        article.MenuItem14.PerformClick()
        Assert.Equal(DialogResult.OK, article.DialogResult)

        ' Closed before it was shown, the article screen is gone; MenuItem5 fills the new one.
        list.MenuItem5.PerformClick()
        ' Reversed, MenuItem14 steps up and MenuItem15 down: 1 to 0, back to 1, to 0, and one more
        ' step past the top closes with OK.
        Forms.Form3.NextReverse = 1
        article = OpenArticle(1)
        article.MenuItem14.PerformClick()
        Assert.Equal(0, article.ComboBox1.SelectedIndex)
        article.MenuItem15.PerformClick()
        Assert.Equal(1, article.ComboBox1.SelectedIndex)
        article.MenuItem14.PerformClick()
        article.MenuItem14.PerformClick()
        Assert.Equal(DialogResult.OK, article.DialogResult)
    End Sub

    <Fact>
    Public Sub ListKeysWrapAtTheEndsAndPageByRLScrollAmount()
        Dim list As Wis2.Form1 = OpenReader()
        ' Down and Up wrap between 6 and 0, while Right and Left move by 2 and stop at the ends: 0
        ' to 2, 5 to 6, 6 to 4, and 1 to 0.
        Forms.Form3.RLScrollAmount = 2
        Dim press = Sub(key As Keys) Fixture.Raise(list, "ListBox1_KeyDown", New KeyEventArgs(key))

        list.ListBox1.SelectedIndex = 6
        press(Keys.Down)
        Assert.Equal(0, list.ListBox1.SelectedIndex)
        press(Keys.Up)
        Assert.Equal(6, list.ListBox1.SelectedIndex)
        list.ListBox1.SelectedIndex = 0
        press(Keys.Right)
        Assert.Equal(2, list.ListBox1.SelectedIndex)
        list.ListBox1.SelectedIndex = 5
        press(Keys.Right)
        Assert.Equal(6, list.ListBox1.SelectedIndex)
        press(Keys.Left)
        Assert.Equal(4, list.ListBox1.SelectedIndex)
        list.ListBox1.SelectedIndex = 1
        press(Keys.Left)
        Assert.Equal(0, list.ListBox1.SelectedIndex)
    End Sub

    ''' <summary>Once the article screen shows, delivers an Enter to its title combo as the display
    ''' does, a WM_CHAR 13, then runs what follows.</summary>
    Private Shared Sub EnterInTheTitleListWhenShown(ByVal article As Wis2.Form2, Optional ByVal after As Action = Nothing)
        ' The tick runs while the article screen holds the message loop, so the Enter arrives once
        ' it is shown.
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Dim m As Message = Message.Create(article.ComboBox1.Handle, &H102, New IntPtr(13), IntPtr.Zero)
                               ' WndProc is protected, so it is reached by reflection on ComboBox.
                               GetType(ComboBox).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(article.ComboBox1, New Object() {m})
                               If after IsNot Nothing Then after()
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub EnterInTheTitleListClosesTheArticleOnItsRow()
        Dim list As Wis2.Form1 = OpenReader()
        list.ListBox1.SelectedIndex = 3
        Dim article As Wis2.Form2 = Forms.Form2
        EnterInTheTitleListWhenShown(article)
        ' Enter on the list opens row 3; the timer closes it from the title combo.
        Fixture.Raise(list, "ListBox1_KeyPress", New KeyPressEventArgs(Chr(13)))
        Fixture.Raise(article, "Form2_Deactivate")

        Assert.Equal(3, list.ListBox1.SelectedIndex)
        Fixture.Raise(list, "ListBox1_KeyDown", New KeyEventArgs(Keys.Up))
        ' Up moves from 3 to 2, which shows the list kept the row the article closed on.
        Assert.Equal(2, list.ListBox1.SelectedIndex)
    End Sub

    <Fact>
    Public Sub WithRightOpeningEnterInTheTitleListChangesNothingAndLeftClosesOnTheRow()
        Dim list As Wis2.Form1 = OpenReader()
        list.ListBox1.SelectedIndex = 3
        ' Dispose drops this Form3, so the next test starts with the flag off again.
        Forms.Form3.RLChangeFlag = True
        Dim article As Wis2.Form2 = Forms.Form2
        Dim afterEnter As DialogResult
        EnterInTheTitleListWhenShown(article, Sub()
                                                  afterEnter = article.DialogResult
                                                  Fixture.Raise(article, "ComboBox1_KeyDown", New KeyEventArgs(Keys.Left))
                                              End Sub)
        ' With the keys swapped, Right opens the article.
        Fixture.Raise(list, "ListBox1_KeyDown", New KeyEventArgs(Keys.Right))
        Fixture.Raise(article, "Form2_Deactivate")

        ' Enter left the article open; only the Left pressed afterwards closed it.
        Assert.Equal(DialogResult.None, afterEnter)
        Assert.Equal(3, list.ListBox1.SelectedIndex)
        Fixture.Raise(list, "ListBox1_KeyDown", New KeyEventArgs(Keys.Up))
        Assert.Equal(2, list.ListBox1.SelectedIndex)
    End Sub

    <Fact>
    Public Sub TextKeysMoveTheCaretByDescriptionAmountAndOnceByTheCrawlAmount()
        OpenReader()
        Dim article As Wis2.Form2 = OpenArticle(1)
        Forms.Form3.DescriptionAmount = 10
        Forms.Form3.DescriptionXcrawlAmount = 30
        Forms.Form3.XcrawlScrollFlag = True
        Dim down = Sub() Fixture.Raise(article, "TextBox1_KeyDown", New KeyEventArgs(Keys.Down))

        article.TextBox1.SelectionStart = 0
        ' A Down moves the caret by DescriptionAmount: 0 to 10.
        down()
        Assert.Equal(10, article.TextBox1.SelectionStart)
        Fixture.Raise(article, "TextBox1_KeyUp", New KeyEventArgs(CType(131, Keys)))
        down()
        ' After the KeyUp with code 131, the next Down moves by the crawl amount, 10 to 40, and
        ' the one after by DescriptionAmount again, 40 to 50.
        Assert.Equal(40, article.TextBox1.SelectionStart)
        down()
        Assert.Equal(50, article.TextBox1.SelectionStart)
        article.TextBox1.SelectionStart = article.TextBox1.TextLength - 5
        down()
        ' Five characters from the end, a step of 10 stops at TextLength.
        Assert.Equal(article.TextBox1.TextLength, article.TextBox1.SelectionStart)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' With the default instances set to Nothing, My.Forms builds new forms for the next test.
        Forms.Form2 = Nothing
        Forms.Form3 = Nothing
        Forms.Form1 = Nothing
        fx.Dispose()
    End Sub
End Class
