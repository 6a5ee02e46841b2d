' Shows one item of the RSS document held in Form1.doc, chosen through ComboBox1, and lets the
' user step between items, fetch and cache the linked article, and open links, mail, cached pages
' or a stream. Each selection reloads the document from Form1.XmlPath and rebuilds the view from
' the item's category, a cached "<index>.htm" file in Form1.WorkDir, its description and its
' pubDate. HTMLConv cuts fetched HTML down to story text, and GetXMLText reads single fields by
' the same 1-based item position. Settings are read from shared members of Form3, and paths and
' the document from Form1. Closing with DialogResult.OK lets Form2_Deactivate move Form1's list
' selection to the item last shown, and resizing applies one of four fixed layouts.
Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Text.RegularExpressions

Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to False whenever the built-in yareyare1 image stands in for an item picture that is
    ''' empty, missing or unreadable.
    ''' </summary>
    Private PictFlag As Boolean = True
    ''' <summary>
    ''' When True, Up and Down in TextBox1 move the caret by Form3.DescriptionXcrawlAmount instead
    ''' of Form3.DescriptionAmount. Releasing key value 131 sets it while Form3.XcrawlScrollFlag is
    ''' True; each Up or Down step, each release of Up or Down, and Timer1's tick clear it, so the
    ''' larger step covers one press.
    ''' </summary>
    Private XcrawlFlag As Boolean = False
    ''' <summary>
    ''' Holds the second "\r\n"-separated part of the last "Type%3AStream" description seen;
    ''' MenuItem12 unescapes it and passes on the text after "URL:".
    ''' </summary>
    Private WVideoURL As String = ""
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stretching makes a picture of any size fill the 240 by 180 area that every layout gives
        ' PictureBox1.
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    Private Sub Form2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    ''' <summary>
    ''' Deactivate also fires when focus simply moves to another window, so the OK check limits the
    ''' sync to a close through one of the OK paths. The same position is selected in
    ''' Form1.ListBox1, which lines up only if both lists hold the items in the same order.
    ''' </summary>
    Private Sub Form2_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        If Me.DialogResult = DialogResult.OK Then
            Form1.Activate()
            Form1.ListBox1.SelectedIndex = ComboBox1.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Right moves focus forward and Back moves it backward. The loop looks only among the form's
    ''' direct child controls, so when the focused control sits inside a container none is found and
    ''' focus stays where it is, though the key is still marked handled.
    ''' </summary>
    Private Sub Form2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Right
                For Each ctrl As Control In Me.Controls
                    If ctrl.Focused = True Then
                        ' Arguments are forward, tab stops only, include nested controls, and wrap
                        ' from the last control back to the first.
                        SelectNextControl(ctrl, True, True, True, True)
                        Exit For
                    End If
                Next
                e.Handled = True
            Case Keys.Back
                For Each ctrl As Control In Me.Controls
                    If ctrl.Focused = True Then
                        ' Same search as for Right, but backward, so Back steps to the previous
                        ' control and wraps from the first to the last.
                        SelectNextControl(ctrl, False, True, True, True)
                        Exit For
                    End If
                Next
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Left either closes with OK, when Form3.RLChangeFlag is True, or moves focus forward like
    ''' Right does; other keys reach the combo unchanged.
    ''' </summary>
    Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                If Form3.RLChangeFlag Then
                    DialogResult = DialogResult.OK
                    Me.Close()
                    e.Handled = True
                Else
                    For Each ctrl As Control In Me.Controls
                        If ctrl.Focused = True Then
                            SelectNextControl(ctrl, True, True, True, True)
                            Exit For
                        End If
                    Next
                    e.Handled = True
                End If
            Case Else
                'None
        End Select
    End Sub

    ''' <summary>
    ''' Enter closes with OK only when Form3.RLChangeFlag is False, so Left and Enter split the
    ''' closing role between the two settings.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        If e.KeyChar = Chr(13) Then
            If Form3.RLChangeFlag = False Then
                DialogResult = DialogResult.OK
                Me.Close()
            End If
            ' Handled in both modes, so that the combo's text box does not take the Enter and
            ' clear the selection that Form2_Deactivate hands to Form1's list.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down move the caret by a fixed number of characters rather than by lines, then scroll
    ''' it into view. Example with DescriptionAmount 100 and the caret at 250: Up goes to 150, then
    ''' 50, then is clamped to 0.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                If XcrawlFlag = True Then
                    If TextBox1.SelectionStart > Form3.DescriptionXcrawlAmount Then
                        TextBox1.SelectionStart = TextBox1.SelectionStart - Form3.DescriptionXcrawlAmount
                    Else
                        TextBox1.SelectionStart = 0
                    End If
                    TextBox1.ScrollToCaret()
                Else
                    If TextBox1.SelectionStart > Form3.DescriptionAmount Then
                        TextBox1.SelectionStart = TextBox1.SelectionStart - Form3.DescriptionAmount
                    Else
                        TextBox1.SelectionStart = 0
                    End If
                    TextBox1.ScrollToCaret()
                End If
                e.Handled = True
                ' Cleared after the step so the larger amount applies to this one press.
                XcrawlFlag = False
            Case Keys.Down
                If XcrawlFlag = True Then
                    ' The "+ 1" lets a step land exactly on the end. With 300 characters and
                    ' amount 100, a caret at 200 passes (200 < 201) and moves to 300; at 201 it
                    ' fails and is clamped to 300. Text shorter than the amount makes the bound
                    ' negative, so the caret goes straight to the end.
                    If TextBox1.SelectionStart < TextBox1.TextLength - Form3.DescriptionXcrawlAmount + 1 Then
                        TextBox1.SelectionStart = TextBox1.SelectionStart + Form3.DescriptionXcrawlAmount
                    Else
                        TextBox1.SelectionStart = TextBox1.TextLength
                    End If
                    TextBox1.ScrollToCaret()
                Else
                    If TextBox1.SelectionStart < TextBox1.TextLength - Form3.DescriptionAmount + 1 Then
                        TextBox1.SelectionStart = TextBox1.SelectionStart + Form3.DescriptionAmount
                    Else
                        TextBox1.SelectionStart = TextBox1.TextLength
                    End If
                    TextBox1.ScrollToCaret()
                End If
                e.Handled = True
                XcrawlFlag = False
            ' Left in the text box moves focus forward to the next control, not back.
            Case Keys.Left
                For Each ctrl As Control In Me.Controls
                    If ctrl.Focused = True Then
                        SelectNextControl(ctrl, True, True, True, True)
                        Exit For
                    End If
                Next
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' KeyUp comes after KeyDown, so releasing key value 131 arms the larger step for the next Up
    ''' or Down press rather than the current one.
    ''' </summary>
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        Select Case e.KeyCode
            Case Keys.Down
                XcrawlFlag = False
            Case Keys.Up
                XcrawlFlag = False
        End Select
        Select Case e.KeyValue
            Case 131
                If Form3.XcrawlScrollFlag = True Then
                    XcrawlFlag = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Enter is not marked handled; it only moves focus back to ComboBox1, from which a second
    ''' Enter can close the form.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = Chr(13) Then
            ComboBox1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' After each page finishes loading into WebBrowser1, focus moves on from whichever direct
    ''' child control holds it, using the same search as the Right key.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        For Each ctrl As Control In Me.Controls
            If ctrl.Focused = True Then
                SelectNextControl(ctrl, True, True, True, True)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the whole view for the newly selected item. Visibility and menus are first reset to
    ''' the text view; the category loop may then swap the picture, or switch to the browser view
    ''' and leave early. The rest appends a "【title】" line, a body taken from the cached HTML or the
    ''' description, and a "(date)" line, and writes them to TextBox1 in one assignment. Changing
    ''' SelectedIndex from the MenuItem14 and MenuItem15 handlers also runs this handler.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        WebBrowser1.Hide()
        PictureBox1.Show()
        Label1.Show()
        Label2.Show()
        Label3.Hide()
        TextBox1.Show()
        MenuItem6.Enabled = False
        MenuItem4.Enabled = True
        MenuItem11.Enabled = False
        MenuItem12.Enabled = False

        ' Reloaded on every selection, so the view reflects the file on disk at that moment;
        ' GetXMLText reloads it again on each of its calls.
        Form1.doc.Load(Form1.XmlPath)

        Dim XmlNodeList As XmlNodeList
        Dim listDescCon As New StringBuilder

        ' XPath positions start at 1, so combo index 0 maps to item[1]; the third of ten items
        ' shows "[ 3 / 10 ]".
        Dim index As Integer = ComboBox1.SelectedIndex + 1
        Label1.Text = "[ " & index & " / " & ComboBox1.Items.Count & " ]"

        'カテゴリ条件分岐

        XmlNodeList = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/category")
        Dim node As XmlNode
        Dim cate As String
        ' Each category element of the item is handled in document order, so an item with several
        ' categories runs several branches, except that "willcom" leaves the handler. Category
        ' text other than the three listed values does nothing here.
        For Each node In XmlNodeList
            cate = node.InnerText
            Select Case cate
                ' For every image/url, the picture is looked up by file name alone in
                ' Form1.WorkDir, so a url ending in "img/w1.gif" loads WorkDir\w1.gif. With
                ' several url elements the last one wins. MenuItem4 is disabled because this
                ' branch offers no download.
                Case "weather"
                    'PictureBox1を差し替え
                    Dim xmlPict As XmlNodeList
                    Dim node1 As XmlNode
                    Dim pictName As String
                    Dim pictFull As String
                    xmlPict = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/image/url")
                    For Each node1 In xmlPict
                        pictFull = System.Uri.UnescapeDataString(node1.InnerText)
                        ' In VB a string compared with Nothing by "=" treats Nothing as "", so an
                        ' empty url element also takes the fallback image.
                        If pictFull = Nothing Then
                            PictureBox1.Image = My.Resources.yareyare1
                            PictFlag = False
                        Else
                            pictName = Path.GetFileName(pictFull)
                            If File.Exists(Form1.WorkDir & "\" & pictName) = True Then
                                ' Opened as a stream, which takes the folder path as File does; GDI+ given the
                                ' name alone misses a path with "\" under Mono.
                                PictureBox1.Image = New Bitmap(File.OpenRead(Form1.WorkDir & "\" & pictName))
                            Else
                                PictureBox1.Image = My.Resources.yareyare1
                                PictFlag = False
                            End If
                        End If
                    Next
                    MenuItem4.Enabled = False
                ' The content file starts as Form1.Content; an existing WorkDir file named after
                ' an enclosure url takes its place. It is read as Shift_JIS (code page 932),
                ' trimmed to the DOCTYPE section, quoted-printable pieces are decoded, it is cut
                ' before "----", written to Form1.ContentHtml, and shown in WebBrowser1 or offered
                ' to the default program.
                Case "willcom"
                    'もしかしたらあるwmv
                    Dim video As String = ""
                    Dim linkfile As String
                    linkfile = Form1.Content

                    'wmvがあればそっち優先
                    Dim xlist As XmlNodeList
                    Dim node1 As XmlNode
                    xlist = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/enclosure")
                    For Each node1 In xlist
                        'アトリビュート列挙
                        Dim NodeAtt As XmlAttributeCollection
                        Dim nodeattribute As XmlAttribute
                        NodeAtt = node1.Attributes
                        Dim i As Integer
                        ' Attributes are walked with a 1-based counter reading Item(i - 1); every
                        ' non-empty url attribute on every enclosure overwrites the last, so the
                        ' last one wins.
                        For i = 1 To node1.Attributes.Count
                            nodeattribute = NodeAtt.Item(i - 1)
                            If nodeattribute.Name = "url" And nodeattribute.InnerText <> "" Then
                                video = System.Uri.UnescapeDataString(nodeattribute.InnerText)
                                linkfile = Form1.WorkDir & "\" & Path.GetFileName(video)
                            End If
                        Next
                    Next

                    'HTMLというか文字列だけ
                    Dim content As String = ""
                    ' When no enclosure file exists in WorkDir, the plain Form1.Content path is
                    ' used instead.
                    If File.Exists(linkfile) = True Then
                        content = linkfile
                    Else
                        content = Form1.Content
                    End If

                    If File.Exists(content) = True Then
                        ' ファイルを開く
                        Dim sr As New StreamReader(content, System.Text.Encoding.GetEncoding(932))
                        Dim source As String = sr.ReadToEnd
                        sr.Close()


                        Dim DocParts() As String
                        ' Only the text between the first and any second occurrence of this
                        ' DOCTYPE line, matched case-insensitively, is kept. A file without the
                        ' line is kept whole.
                        DocParts = Split(source, "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">", -1, CompareMethod.Text)
                        Dim str As New StringBuilder
                        str.Insert(0, DocParts(Math.Min(1, UBound(DocParts))), 1)
                        ' Quoted-printable "=3D" turns back into "=". The next lines turn "=1B"
                        ' into ESC and drop soft line breaks.
                        str.Replace("=3D", "=")
                        str.Replace("=1B", Chr(27))
                        str.Replace("=" & Chr(13) & Chr(10), "")
                        str.Replace("=20" & Chr(13) & Chr(10), " ")

                        '4つの-------以前がコンテンツ
                        Dim Sections() As String
                        Dim contents As String
                        ' Everything before the first run of four hyphens is kept; a longer run
                        ' such as eight hyphens also cuts at its start, and text without one is
                        ' kept whole.
                        Sections = Split(str.ToString, "----", -1, CompareMethod.Text)
                        contents = Sections(0)


                        ' Overwrites Form1.ContentHtml each time (append is False), again in
                        ' Shift_JIS.
                        Dim sw As New StreamWriter(Form1.ContentHtml, False, System.Text.Encoding.GetEncoding(932))
                        sw.Write(contents)
                        sw.Close()

                        PictureBox1.Hide()
                        Label1.Hide()
                        Label2.Hide()
                        TextBox1.Hide()

                        MenuItem4.Enabled = False
                        ' With Form3.UnuseIEComponent True the embedded browser stays hidden and
                        ' the user is asked first; the default button is the second one, No.
                        If Form3.UnuseIEComponent = False Then
                            WebBrowser1.Show()
                            WebBrowser1.Url = New Uri(Form1.ContentHtml)
                        Else
                            If MessageBox.Show("HTMLコンテンツが見つかりました。" & Chr(13) & Chr(10) & "標準ブラウザで開きますか？", "おしらせ", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                ' The copy to Form1.ContentHtml2 overwrites any earlier one, and
                                ' Process.Start on a file path opens it with the program
                                ' associated with its type.
                                File.Copy(Form1.ContentHtml, Form1.ContentHtml2, True)
                                Dim psi1 As New System.Diagnostics.ProcessStartInfo()
                                psi1.FileName = Form1.ContentHtml2
                                System.Diagnostics.Process.Start(psi1)
                            End If
                        End If
                    Else
                        ' Shown when neither the enclosure file nor Form1.Content exists; the
                        ' handler still exits below, so the text box holds only this line.
                        TextBox1.Text = "表示できる記事はありません。"
                    End If
                    ' Leaving here skips the title, body and date steps below, so the willcom view
                    ' never shows them.
                    Exit Sub
                ' An empty category element gets the same picture handling as "weather", but
                ' inside Try so that any failure, such as an unreadable image file, falls back to
                ' the built-in image. MenuItem4 stays enabled for these items.
                Case ""
                    'pict
                Try

                    'PictureBox1を差し替え
                    Dim xmlPict As XmlNodeList
                    Dim node1 As XmlNode
                    Dim pictName As String
                    Dim pictFull As String
                    xmlPict = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/image/url")
                    For Each node1 In xmlPict
                        pictFull = System.Uri.UnescapeDataString(node1.InnerText)
                        If pictFull = Nothing Then
                            PictureBox1.Image = My.Resources.yareyare1
                            PictFlag = False
                        Else
                            pictName = Path.GetFileName(pictFull)
                            If File.Exists(Form1.WorkDir & "\" & pictName) = True Then
                                ' Opened as a stream, which takes the folder path as File does; GDI+ given the
                                ' name alone misses a path with "\" under Mono.
                                PictureBox1.Image = New Bitmap(File.OpenRead(Form1.WorkDir & "\" & pictName))
                            Else
                                PictureBox1.Image = My.Resources.yareyare1
                                PictFlag = False
                            End If
                        End If
                    Next

                Catch ex As Exception
                    PictureBox1.Image = My.Resources.yareyare1
                    PictFlag = False
                End Try

            End Select
        Next
        cate = Nothing

        ' Appending is done by inserting at the current length; the title line always comes first.
        listDescCon.Insert(listDescCon.Length, "【" & ComboBox1.SelectedItem.ToString() & "】" & Chr(13) & Chr(10), 1)


        Dim pubDate As XmlNodeList
        Dim listDescription As String
        ' MenuItem4 writes "<index>.htm" into WorkDir after a download, so an existing file means
        ' this item was fetched before.
        If File.Exists(Form1.WorkDir & "\" & index.ToString & ".htm") = True Then
            Dim sr As New StreamReader(Form1.WorkDir & "\" & index.ToString & ".htm", System.Text.Encoding.GetEncoding(932))
            Dim source As String = sr.ReadToEnd
            sr.Close()
            'もしHTMLが日付用ファイルだったら
            ' An item without a category element is converted as one with an empty category.
            If XmlNodeList.Count = 0 Then HTMLConv(source)
            ' XmlNodeList still holds the item's category nodes from the loop above. An empty
            ' category converts the cached HTML; a non-empty category clears it, which sends the
            ' item to the description branch below. With several categories each step works on the
            ' result of the one before.
            For Each node In XmlNodeList
                If node.InnerText = "" Then
                    HTMLConv(source)
                Else
                    source = ""
                End If
            Next
            ' An empty source comes from a non-empty category or from HTMLConv failing, which sets
            ' its argument to "". The description is shown instead, marked gray, and MenuItem4 is
            ' disabled.
            If source = "" Then
                XmlNodeList = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/description")
                For Each node In XmlNodeList
                    listDescription = node.InnerText
                Next
                Call Form1.StrConv(listDescription)
                listDescCon.Insert(listDescCon.Length, Chr(13) & Chr(10) & listDescription & Chr(13) & Chr(10) & Chr(13) & Chr(10), 1)

                'ステータスバー変更
                Label2.ForeColor = Color.Gray
                Label2.Text = "未対応の記事"
                MenuItem4.Enabled = False
            Else
                ' The downloaded text is shown, but a stream description still stores its URL and
                ' enables MenuItem12; the description text itself is not appended here.
                Dim des As XmlNodeList
                des = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/description")
                For Each node In des
                    'wmv対応
                    If Regex.IsMatch(node.InnerText, "^Type%3AStream.*") Then
                        Dim wmvURL() As String
                        ' VB string literals have no escapes, so this splits on the four literal
                        ' characters backslash, r, backslash, n as they appear in the feed text;
                        ' part 1 is kept as the stream URL.
                        wmvURL = Split(node.InnerText, "\r\n")
                        Label3.Show()
                        MenuItem12.Enabled = True
                        WVideoURL = wmvURL(1)
                    End If
                Next
                listDescCon.Insert(listDescCon.Length, source, 1)

                'ステータスバー変更
                Label2.ForeColor = Color.Green
                Label2.Text = "ダウンロード済み"
                ' MenuItem6 lets the user switch from the downloaded text back to the description
                ' preview.
                MenuItem6.Enabled = True
            End If
            ' MenuItem11 copies and opens the cached file, so it is enabled only when that file
            ' existed at selection time.
            MenuItem11.Enabled = True
        Else
            ' Without a cache the description is previewed. For a stream, part 2 is the text shown
            ' and part 1 the URL. For a topic, part 0 is dropped and parts 1 onward are rejoined
            ' with the literal "\r\n": "Type%3ATopic\r\nA\r\nB" becomes "≪おしらせ≫\r\nA\r\nB". Any
            ' other description is shown as it stands.
            XmlNodeList = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/description")
            For Each node In XmlNodeList
                'wmv対応
                If Regex.IsMatch(node.InnerText, "^Type%3AStream.*") Then
                    Dim wmvURL() As String
                    wmvURL = Split(node.InnerText, "\r\n")
                    listDescription = wmvURL(2)
                    Label3.Show()
                    MenuItem12.Enabled = True
                    WVideoURL = wmvURL(1)
                ElseIf Regex.IsMatch(node.InnerText, "^Type%3ATopic.*") Then
                    Dim TopicParts() As String
                    TopicParts = Split(node.InnerText, "\r\n")
                    ' listDescription starts as Nothing, which concatenation treats as "", so the
                    ' first part is joined onto an empty string.
                    For j As Integer = 1 To TopicParts.Length - 1
                        listDescription = listDescription & "\r\n" & TopicParts(j)
                    Next j
                    listDescription = "≪おしらせ≫" & listDescription
                Else
                    listDescription = node.InnerText
                End If
            Next
            Form1.StrConv(listDescription)
            listDescCon.Insert(listDescCon.Length, Chr(13) & Chr(10) & listDescription & Chr(13) & Chr(10) & Chr(13) & Chr(10), 1)

            'ステータスバー変更
            Label2.ForeColor = Color.Blue
            Label2.Text = "W+Infoプレビュー"
        End If


        ' When there are several pubDate nodes, the last one wins. With none, the date is empty.
        listDescription = ""
        pubDate = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/pubDate")
        For Each node In pubDate
            listDescription = node.InnerText
        Next
        Form1.StrConv(listDescription)
        ' The placeholder replaces an empty date, and MenuItem4 is disabled even when the item has
        ' a link or a cache.
        If listDescription = "" Then
            listDescription = "更新日時情報なし"
            MenuItem4.Enabled = False
        End If
        listDescCon.Insert(listDescCon.Length, "(" & listDescription & ")", 1)
        '最終かつ唯一の処理
        TextBox1.Text = listDescCon.ToString
    End Sub

    ''' <summary>
    ''' Closing with OK makes Form2_Deactivate select the same item in Form1's list.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' "Next" step. With Form3.NextReverse 0 it moves to the higher index, and any other value
    ''' reverses the direction. At the end of the list it closes with OK instead of wrapping;
    ''' otherwise the index change runs ComboBox1_SelectedIndexChanged, which rebuilds the view.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        'Next Reverse（次と前が逆になる）真＝1、偽＝0
        If Form3.NextReverse = 0 Then
            If ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1 Then
                DialogResult = DialogResult.OK
                Me.Close()
            Else
                ComboBox1.SelectedIndex = ComboBox1.SelectedIndex + 1
            End If
        Else
            If ComboBox1.SelectedIndex = 0 Then
                DialogResult = DialogResult.OK
                Me.Close()
            Else
                ComboBox1.SelectedIndex = ComboBox1.SelectedIndex - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' "Previous" step, the mirror of MenuItem14: it moves the other way under each NextReverse
    ''' setting and closes with OK at the opposite end.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        'Next Reverse（次と前が逆になる）真＝1、偽＝0
        If Form3.NextReverse = 0 Then
            If ComboBox1.SelectedIndex = 0 Then
                DialogResult = DialogResult.OK
                Me.Close()
            Else
                ComboBox1.SelectedIndex = ComboBox1.SelectedIndex - 1
            End If
        Else
            If ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1 Then
                DialogResult = DialogResult.OK
                Me.Close()
            Else
                ComboBox1.SelectedIndex = ComboBox1.SelectedIndex + 1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each tick clears XcrawlFlag and stops the timer, so a single start disarms an unused larger
    ''' step once, after one interval.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        XcrawlFlag = False
        Timer1.Enabled = False
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
    End Sub


    ''' <summary>
    ''' Copies only the selected text; MenuItem7 selects all of it first when the whole text is
    ''' wanted.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Clipboard.SetDataObject(TextBox1.SelectedText)
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        TextBox1.SelectAll()
    End Sub


    ''' <summary>
    ''' Fetches the item's link, saves the raw page as WorkDir\&lt;index&gt;.htm, the cache that the
    ''' selection handler and MenuItem11 read, and shows its HTMLConv text between the title and
    ''' date lines. The page is always decoded as Shift_JIS, whatever charset it declares. Each
    ''' failure shows its own message and closes the form without setting OK, so Form2_Deactivate
    ''' does not sync Form1's list.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Try
            'インデックス・URL検索など初期化
            Dim index As Integer

            Dim href As String = Nothing
            Dim pubDate As String = Nothing

            index = ComboBox1.SelectedIndex + 1

            ' Each GetXMLText call reloads the XML file, so a malformed file raises the
            ' XmlException handled below.
            href = System.Uri.UnescapeDataString(GetXMLText("link", index))
            pubDate = GetXMLText("pubDate", index)
            Call Form1.StrConv(pubDate)

            'ちゃんと記事取れてる？
            If href = "" Then
                MessageBox.Show("この記事に詳細記事へのリンク情報はありません。", "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                'ステータスバー更新
                Label2.ForeColor = Color.Red
                Label2.Text = "ダウンロード中..."
                ' Refresh paints the label now, because the download below runs on the UI thread
                ' and blocks painting until it ends.
                Label2.Refresh()

                'デフォはSJIS
                Dim enc As Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

                System.Threading.Thread.Sleep(500)

                Dim request As WebRequest = WebRequest.Create(href)
                ' Failed connections and error status codes surface as WebException, handled below
                ' with a network message.
                Dim response As WebResponse = request.GetResponse()
                Dim receiveStream As Stream = response.GetResponseStream()
                Dim readStream As StreamReader = New StreamReader(receiveStream, enc)

                Dim sHtml As String
                sHtml = readStream.ReadToEnd()

                readStream.Close()
                receiveStream.Close()

                'ファイル書き込み
                Dim sw As New StreamWriter(Form1.WorkDir & "\" & index.ToString & ".htm", False, System.Text.Encoding.GetEncoding(932))
                ' The raw HTML is saved before conversion, so later selections run HTMLConv on it
                ' again.
                sw.Write(sHtml)
                sw.Close()

                'テキストエリアに表示
                Call HTMLConv(sHtml)
                ' HTMLConv replaces sHtml in place; when it fails the string becomes "", leaving
                ' only the title and date lines.
                TextBox1.Text = "【" & ComboBox1.SelectedItem.ToString() & "】" & Chr(13) & Chr(10) & sHtml & Chr(13) & Chr(10) & "(" & pubDate & ")"


                Label2.ForeColor = Color.Green
                Label2.Text = "ダウンロード完了"

                ' With Form3.AutoDisconnect set, the program at Form1.Disconnecter is started, and
                ' only after a successful download.
                If Form3.AutoDisconnect = True Then

                    Dim psi1 As New System.Diagnostics.ProcessStartInfo()
                    'ファイル名
                    psi1.FileName = Form1.Disconnecter
                    System.Diagnostics.Process.Start(psi1)

                End If
            End If
        Catch ex As XmlException
            'XMLが壊れた場合
            MessageBox.Show("記事ファイルが破損しているみたいです。", "強制終了します", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        Catch ex_ex As IndexOutOfRangeException
            'HTML解析ミス
            MessageBox.Show("HTMLの展開に失敗しました" & Chr(13) & Chr(10) & "Webサイトが変更されたか、この記事を取得する必要がありません。" & ex_ex.Message, "HTMLテキスト変換失敗", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        Catch web As WebException
            'ネットワークエラー
            MessageBox.Show("ネットワークエラーです:" & web.Message, "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        Catch ee As Exception
            'その他エラー
            MessageBox.Show("エラーが発生しました：" & ee.Message, "強制終了します", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Opens the item's link in the default browser after a Yes/No prompt whose default is Yes.
    ''' IsWebLink lets only absolute http and https links through; anything else gets the "no link"
    ''' message.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim index As Integer
        Dim href As String = Nothing


        index = ComboBox1.SelectedIndex + 1
        href = System.Uri.UnescapeDataString(GetXMLText("link", index))

        If href = "" OrElse Not IsWebLink(href) Then
            MessageBox.Show("この記事にWebサイトへのリンク情報はありません。", "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Else
            If MessageBox.Show("標準のWebブラウザで、サイト:" & Chr(13) & Chr(10) & _
                href & Chr(13) & Chr(10) & _
                "に接続しようとしています。" & Chr(13) & Chr(10) & _
                "続行してよろしいですか？", _
                "W+Info Snatcher", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                Dim psi As New System.Diagnostics.ProcessStartInfo()
                '実行するファイル名(フルパスでも可）
                psi.FileName = href
                ' Process.Start on a URL hands it to the program registered for its scheme.
                System.Diagnostics.Process.Start(psi)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the description preview for the current item, like the no-cache path of the
    ''' selection handler, but without topic handling, without storing a stream URL and without
    ''' disabling MenuItem4 on an empty date. It disables itself; the next selection with a cache
    ''' enables it again.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Dim index As Integer
        Dim listDescCon As New StringBuilder
        Dim listDescription As String = Nothing

        index = ComboBox1.SelectedIndex + 1

        listDescCon.Insert(listDescCon.Length, "【" & ComboBox1.SelectedItem.ToString() & "】" & Chr(13) & Chr(10), 1)

        ' GetXMLText gives the text of the last description element, or "" when there is none.
        listDescription = GetXMLText("description", index)
        'wmv対応
        If Regex.IsMatch(listDescription, "^Type%3AStream.*") Then
            Dim wmvURL() As String
            wmvURL = Split(listDescription, "\r\n")
            listDescription = wmvURL(2)
        End If
        Form1.StrConv(listDescription)
        listDescCon.Insert(listDescCon.Length, Chr(13) & Chr(10) & listDescription & Chr(13) & Chr(10) & Chr(13) & Chr(10), 1)
        Label2.ForeColor = Color.Blue
        Label2.Text = "W+Infoプレビュー"

        listDescription = GetXMLText("pubDate", index)
        Form1.StrConv(listDescription)
        If listDescription = "" Then
            listDescription = "更新日時情報なし"
        End If
        listDescCon.Insert(listDescCon.Length, "(" & listDescription & ")", 1)
        TextBox1.Text = listDescCon.ToString()
        MenuItem6.Enabled = False
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim psi As New System.Diagnostics.ProcessStartInfo()
        ' The body is the whole text box, including the title and date lines. Both fields are
        ' percent-encoded, so that "&", "#" and line breaks stay inside them.
        psi.FileName = "mailto:?subject=" & _
            Uri.EscapeDataString(ComboBox1.SelectedItem.ToString()) & _
            "&body=" & Uri.EscapeDataString(TextBox1.Text)
        ' Process.Start on a mailto URI hands the subject and body to the registered mail program.
        System.Diagnostics.Process.Start(psi)
    End Sub

    ''' <summary>
    ''' Copies the cache over Form1.DownloadCache and opens that copy with its associated program;
    ''' the menu is enabled only when the cache existed at selection time.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim index As Integer = ComboBox1.SelectedIndex + 1
        File.Copy(Form1.WorkDir & "\" & index.ToString & ".htm", Form1.DownloadCache, True)
        Dim psi1 As New System.Diagnostics.ProcessStartInfo()
        'ファイル名
        psi1.FileName = Form1.DownloadCache
        System.Diagnostics.Process.Start(psi1)
    End Sub

    ''' <summary>
    ''' WVideoURL comes from the last selected item with a stream description. Any exception,
    ''' including a failure to start the player, shows the same message.
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        Try
            Dim wmvURL As String
            wmvURL = System.Uri.UnescapeDataString(WVideoURL)
            Dim UrlParts() As String
            ' The text after the first "URL:", matched case-insensitively, is passed to the
            ' player. Without that marker, UrlParts(1) throws and the message is shown.
            UrlParts = Split(wmvURL, "URL:", -1, CompareMethod.Text)
            wmvURL = UrlParts(1)
            Dim psi As New System.Diagnostics.ProcessStartInfo()
            psi.FileName = "\Windows\wmplayer.exe"
            psi.Arguments = wmvURL
            System.Diagnostics.Process.Start(psi)
        Catch ee As Exception
            MessageBox.Show("URLが展開できませんでした。", "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    '--------------------関数--------------------
    Private Shared Function IsWebLink(ByVal link As String) As Boolean
        ' An absolute URI with an http or https scheme gives True. "mailto:x" parses but gives
        ' False, and relative or malformed text makes the Uri constructor throw, which also gives
        ' False.
        Try
            Dim u As New Uri(link)
            Return u.Scheme = Uri.UriSchemeHttp OrElse u.Scheme = Uri.UriSchemeHttps
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reloads Form1.doc from disk on every call, replacing what the shared document holds, then
    ''' selects the children named by item under the index-th item (1-based) and returns the last
    ''' one's InnerText, or "" when none match. item is pasted into the XPath as is, so it must form
    ''' a valid path.
    ''' </summary>
    Public Shared Function GetXMLText(ByVal item As String, ByVal index As Integer) As String
        Dim XmlNodeList As XmlNodeList
        Dim node As XmlNode
        Dim innerText As String = ""
        Form1.doc.Load(Form1.XmlPath)
        'XML検索
        XmlNodeList = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/" & item)
        For Each node In XmlNodeList
            innerText = node.InnerText
        Next

        Return innerText
    End Function

    ''' <summary>
    ''' Keeps only the first text line of the page plus the two lines after it. That line is cut
    ''' before '&lt;div align="center"&gt;' and the two lines are appended; tags are then turned
    ''' into line breaks or removed. Example: lines "&lt;html&gt;", "  x",
    ''' "Head&lt;br&gt;text&lt;div align=\"center\"&gt;ad", "more&lt;br&gt;", "end" give CRLF "Head"
    ''' CRLF "textmore" CRLF "end" CRLF CRLF. Any exception sets the result to "".
    ''' </summary>
    Private Sub HTMLConv(ByRef strHTML As String)
        Try
            Dim ssr As New StringReader(strHTML)
            Dim nextLines As String = ""
            Dim story As String = vbCrLf
            Dim line As String


            While ssr.Peek() > -1
                line = ssr.ReadLine()
                ' "" = Nothing is True in VB, so empty lines are skipped as well; lines starting
                ' with a space, "<" or a tab are skipped next.
                If Not line = Nothing Then
                    If line.StartsWith(" ") Or line.StartsWith("<") Or line.StartsWith(Chr(9)) Then
                    Else
                        story = story & line
                        ' The two following lines are joined with no separator; ReadLine past the
                        ' end gives Nothing, which joins as "".
                        nextLines = ssr.ReadLine() + ssr.ReadLine()
                        Exit While
                    End If
                End If
            End While

            ' This split ignores case, while the Replace calls below match case exactly.
            Dim ss() As String = Split(story, "<div align=""center"">", -1, CompareMethod.Text)
            story = ss(0) & nextLines
            story = story.Replace("<div class=""box-news-cp2"">", vbCrLf)
            story = story.Replace("</div></td>", "")
            story = story.Replace("<br>", vbCrLf)
            strHTML = story & vbCrLf & vbCrLf


        Catch ex As Exception
            strHTML = ""
        End Try
    End Sub

    ''' <summary>
    ''' The layout follows the primary screen's bounds, not the form's size, and is reapplied on
    ''' every resize. Width greater than height means landscape, so a square screen counts as
    ''' portrait. A screen 854 pixels on its long side gets the _HW3 variant.
    ''' </summary>
    Private Sub Form2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim rc As Rectangle = Screen.PrimaryScreen.Bounds
        If rc.Width > rc.Height Then
            If Screen.PrimaryScreen.Bounds.Width = 854 Then
                Landscape_HW3()
            Else
                Landscape()
            End If
        Else
            If Screen.PrimaryScreen.Bounds.Height = 854 Then
                Portrait_HW3()
            Else
                Portrait()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Portrait at 480 wide: combo on top, text box from 50 to 516, picture 240 by 180 at bottom
    ''' left, Label3, Label2 and Label1 stacked beside it from 560 down to 696, and WebBrowser1
    ''' covering text and picture from 50 to 696.
    ''' </summary>
    Protected Sub Portrait()
        ComboBox1.Location = New Point(0, 3)
        ComboBox1.Size = New Size(480, 41)

        TextBox1.Location = New Point(0, 50)
        TextBox1.Size = New Size(480, 466)

        PictureBox1.Location = New Point(0, 516)
        PictureBox1.Size = New Size(240, 180)

        Label1.Location = New Point(248, 656)
        Label1.Size = New Size(228, 40)

        Label2.Location = New Point(248, 608)
        Label2.Size = New Size(228, 40)

        Label3.Location = New Point(248, 560)
        Label3.Size = New Size(228, 40)

        WebBrowser1.Location = New Point(3, 50)
        WebBrowser1.Size = New Size(474, 646)
    End Sub

    ''' <summary>
    ''' Landscape at 800 wide: combo across the top, Label1, Label2 and Label3 stacked at the left
    ''' from 48, the picture below them from 196 to 376, and the text box and browser sharing the
    ''' right area from x 240.
    ''' </summary>
    Protected Sub Landscape()
        ComboBox1.Location = New Point(0, 3)
        ComboBox1.Size = New Size(800, 41)
        TextBox1.Location = New Point(240, 48)
        TextBox1.Size = New Size(560, 328)
        PictureBox1.Location = New Point(0, 196)
        PictureBox1.Size = New Size(240, 180)
        Label1.Location = New Point(0, 48)
        Label1.Size = New Size(228, 40)
        Label2.Location = New Point(0, 88)
        Label2.Size = New Size(228, 40)
        Label3.Location = New Point(0, 128)
        Label3.Size = New Size(228, 40)
        WebBrowser1.Location = New Point(240, 48)
        WebBrowser1.Size = New Size(557, 328)
    End Sub

    ''' <summary>
    ''' Same arrangement as Portrait for an 854-pixel-tall screen: the text box is 520 high instead
    ''' of 466, the picture and labels sit lower to match, and the browser is 696 high.
    ''' </summary>
    Protected Sub Portrait_HW3()
        ComboBox1.Location = New Point(0, 3)
        ComboBox1.Size = New Size(480, 41)

        TextBox1.Location = New Point(0, 50)
        TextBox1.Size = New Size(480, 520)

        PictureBox1.Location = New Point(0, 570)
        PictureBox1.Size = New Size(240, 180)

        Label1.Location = New Point(248, 712)
        Label1.Size = New Size(228, 40)

        Label2.Location = New Point(248, 664)
        Label2.Size = New Size(228, 40)

        Label3.Location = New Point(248, 616)
        Label3.Size = New Size(228, 40)

        WebBrowser1.Location = New Point(3, 50)
        WebBrowser1.Size = New Size(474, 696)
    End Sub

    ''' <summary>
    ''' Same arrangement as Landscape widened to 854: the combo and text box reach x 854, and the
    ''' browser starts at (248, 50) and is 603 by 326.
    ''' </summary>
    Protected Sub Landscape_HW3()
        ComboBox1.Location = New Point(0, 3)
        ComboBox1.Size = New Size(854, 41)

        TextBox1.Location = New Point(240, 48)
        TextBox1.Size = New Size(614, 328)

        PictureBox1.Location = New Point(0, 196)
        PictureBox1.Size = New Size(240, 180)

        Label1.Location = New Point(0, 48)
        Label1.Size = New Size(228, 40)

        Label2.Location = New Point(0, 88)
        Label2.Size = New Size(228, 40)

        Label3.Location = New Point(0, 128)
        Label3.Size = New Size(228, 40)

        WebBrowser1.Location = New Point(248, 50)
        WebBrowser1.Size = New Size(603, 326)
    End Sub

End Class
