' Downloads the article pages linked from a cached RSS feed into numbered HTML files. Main first
' reads settings from the config file beside the executable, then walks the feed's items by
' position and asks GetXMLText for each field. Items with a link, a pubDate and a description but
' no category are fetched, unless the description matches SkipRegex. Each page is read as
' Shift_JIS, passed through StrConv to turn half-width katakana and a few entities into full-width
' characters, and written as i.htm in the cache folder. When all items are done, AutoDisconnect
' decides whether disconnect.exe is launched.
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Module Module1
 Public VersionInfo As new System.Version(1, 0, 0, 0)
 Public ReleaseType As String = "beta"
 ''' <summary>
 ''' Shared by Main and GetXMLText; GetXMLText reloads it from orgXmlPath on every call, so each
 ''' field read parses the whole feed again.
 ''' </summary>
 Public doc As XmlDocument = New XmlDocument()
 Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
 ''' <summary>
 ''' Every path below derives from the executable's folder, not from the process's working
 ''' directory.
 ''' </summary>
 Private stCurrentDir As String = System.IO.Path.GetDirectoryName(asm.Location)
 Public WorkDir As String = stCurrentDir & "\cache"
 Public Disconnecter As String = stCurrentDir & "\disconnect.exe"
 Public orgXmlPath As String = WorkDir & "\recv.rss"
 Public AutoDisconnect As Boolean = True
 ''' <summary>
 ''' Default filter, replaced by the SkipRegex value from the config when present; an item is
 ''' skipped when any part of its description matches.
 ''' </summary>
 Public SkipRegex As String = ".*(スポニチ|総合運|今日は何の日|各種指標).*"

 Public Sub Main()
  Dim i, c As Integer
  Dim ItemList As Xml.XmlNodeList
  Dim ItemNode As XmlNode
  Dim reg As Regex 
  Dim match As Match

  ' Must run before the Regex is built below, or a SkipRegex value from the config would be
  ' ignored.
  LoadSettings()

  ' オブジェクトの生成
  reg = New Regex(SkipRegex)

  i = 1
  c = 0
  doc.Load(orgXmlPath)

  ' 以下、<item>以下のそれぞれのノードを取得
  ItemList = doc.SelectNodes("/rss/channel/item/title")


  ' The title nodes only set how many times the loop runs; each field is read again through
  ' GetXMLText using the counter i, which starts at 1 because XPath positions do: item[1] is
  ' saved as 1.htm, the name that the reader opens for its first article.
  For Each ItemNode In ItemList
   Dim Encode As Text.Encoding
   Dim TargetUri As String
 
   Encode = Text.Encoding.GetEncoding("Shift_JIS")
   TargetUri = Uri.UnescapeDataString(GetXMLText("link", i))

   ' Example: an item with link, pubDate and description but a non-empty category is skipped; one
   ' with no category element passes, because GetXMLText returns an empty string for a missing
   ' node.
   If TargetUri <> "" AndAlso (GetXMLText("category", i) = "" And Not (GetXMLText("pubDate", i) = "")) AndAlso GetXMLText("description", i) <> "" Then

    match = reg.Match(GetXMLText("description", i))

    If Not match.Success Then
     c = 0
     ' c runs from 0 to 5, giving up to six attempts; any exception is swallowed and retried, so a
     ' dead link costs six requests and leaves no file.
     Do Until c > 5

      Dim Pstate As PowerState
      Pstate = New PowerState
      Pstate.PowerOn()

      Try

       Dim wReq As System.Net.WebRequest = _
        System.Net.WebRequest.Create(TargetUri)

       Using wRes As System.Net.WebResponse = wReq.GetResponse(), _
             resStream As System.IO.Stream = wRes.GetResponseStream(), _
             sr As New System.IO.StreamReader(resStream, Encode)
        Dim Html As String = sr.ReadToEnd()
        StrConv(Html)
        ' False overwrites any earlier file with the same number.
        Using sw As New System.IO.StreamWriter(WorkDir & "\" & CStr(i) & ".htm", False, Text.Encoding.GetEncoding(932))
         sw.Write(Html)
         ' Exit Do leaves the retry loop once the page is written; the Using blocks still dispose
         ' the writer and response, and c is not incremented.
         Exit Do
        End Using
       End Using

      Catch ex As Exception

      End Try
      c = c + 1
     Loop
    End If
   End If
   i = i + 1
  Next

  ' Started without waiting for it to exit, only after every item has been tried.
  If AutoDisconnect = True Then
   Dim ps As New ProcessStartInfo
   ps.FileName = Disconnecter
   Process.Start(ps)
  End If

 End Sub

 Function GetXMLText(ByVal item As String, ByVal index As Integer) As String
  Dim ItemList As XmlNodeList
  Dim ItemNode As XmlNode
  GetXMLText = ""

  doc.Load(orgXmlPath)
  ' If several nodes match, the loop keeps the last one's text; if none match, the result stays an
  ' empty string.
  ItemList = doc.SelectNodes("/rss/channel/item[" & CStr(index) & "]/" & item)
  For Each ItemNode In ItemList
   GetXMLText = ItemNode.InnerText
  Next
 End Function

 Sub LoadSettings()
  Dim settingsPath As String
  Dim xdoc As XmlDocument
  settingsPath = stCurrentDir & "\WIS2.exe.config"

  xdoc = New XmlDocument()
  xdoc.Load(settingsPath)

  Dim node As XmlNode

  ' Only add elements are read, keys compare case-sensitively and unknown keys are ignored; a
  ' missing file or a value CBool cannot convert throws and stops Main before any download.
  For Each node In xdoc("configuration")("appSettings")
   If node.Name = "add" Then
    Select Case node.Attributes.GetNamedItem("key").Value
     Case "AutoDisconnect"
      AutoDisconnect = CBool(node.Attributes.GetNamedItem("value").Value)
     Case "SkipRegex"
      SkipRegex = node.Attributes.GetNamedItem("value").Value
    End Select
   End If
  Next

 End Sub

 Sub StrConv(ByRef Str As String)
  Dim Buf As System.Text.StringBuilder = New System.Text.StringBuilder()

  ' The two-character voiced and semi-voiced pairs are replaced before the single kana: ｶﾞ becomes
  ' ガ, whereas replacing ｶ first would leave カﾞ, which no later rule joins.
  Buf.Insert(0, Str, 1)

  ' 捨てカナ対策
  Buf.Replace("ｶﾞ", "ガ")
  Buf.Replace("ｷﾞ", "ギ")
  Buf.Replace("ｸﾞ", "グ")
  Buf.Replace("ｹﾞ", "ゲ")
  Buf.Replace("ｺﾞ", "ゴ")
  Buf.Replace("ｻﾞ", "ザ")
  Buf.Replace("ｼﾞ", "ジ")
  Buf.Replace("ｽﾞ", "ズ")
  Buf.Replace("ｾﾞ", "ゼ")
  Buf.Replace("ｿﾞ", "ゾ")
  Buf.Replace("ﾀﾞ", "ダ")
  Buf.Replace("ﾁﾞ", "ヂ")
  Buf.Replace("ﾂﾞ", "ヅ")
  Buf.Replace("ﾃﾞ", "デ")
  Buf.Replace("ﾄﾞ", "ド")
  Buf.Replace("ﾊﾞ", "バ")
  Buf.Replace("ﾋﾞ", "ビ")
  Buf.Replace("ﾌﾞ", "ブ")
  Buf.Replace("ﾍﾞ", "ベ")
  Buf.Replace("ﾎﾞ", "ボ")
  ' 発音可能外文字対応
  Buf.Replace("ｳﾞ", "ヴ")
  ' 半濁点対応
  Buf.Replace("ﾊﾟ", "パ")
  Buf.Replace("ﾋﾟ", "ピ")
  Buf.Replace("ﾌﾟ", "プ")
  Buf.Replace("ﾍﾟ", "ペ")
  Buf.Replace("ﾎﾟ", "ポ")
  ' カナ
  Buf.Replace("ｱ", "ア")
  Buf.Replace("ｲ", "イ")
  Buf.Replace("ｳ", "ウ")
  Buf.Replace("ｴ", "エ")
  Buf.Replace("ｵ", "オ")
  Buf.Replace("ｧ", "ァ")
  Buf.Replace("ｨ", "ィ")
  Buf.Replace("ｩ", "ゥ")
  Buf.Replace("ｪ", "ェ")
  Buf.Replace("ｫ", "ォ")
  Buf.Replace("ｶ", "カ")
  Buf.Replace("ｷ", "キ")
  Buf.Replace("ｸ", "ク")
  Buf.Replace("ｹ", "ケ")
  Buf.Replace("ｺ", "コ")
  Buf.Replace("ｻ", "サ")
  Buf.Replace("ｼ", "シ")
  Buf.Replace("ｽ", "ス")
  Buf.Replace("ｾ", "セ")
  Buf.Replace("ｿ", "ソ")
  Buf.Replace("ﾀ", "タ")
  Buf.Replace("ﾁ", "チ")
  Buf.Replace("ﾂ", "ツ")
  Buf.Replace("ﾃ", "テ")
  Buf.Replace("ﾄ", "ト")
  Buf.Replace("ｯ", "ッ")
  Buf.Replace("ﾅ", "ナ")
  Buf.Replace("ﾆ", "ニ")
  Buf.Replace("ﾇ", "ヌ")
  Buf.Replace("ﾈ", "ネ")
  Buf.Replace("ﾉ", "ノ")
  Buf.Replace("ﾊ", "ハ")
  Buf.Replace("ﾋ", "ヒ")
  Buf.Replace("ﾌ", "フ")
  Buf.Replace("ﾍ", "ヘ")
  Buf.Replace("ﾎ", "ホ")
  Buf.Replace("ﾏ", "マ")
  Buf.Replace("ﾐ", "ミ")
  Buf.Replace("ﾑ", "ム")
  Buf.Replace("ﾒ", "メ")
  Buf.Replace("ﾓ", "モ")
  Buf.Replace("ﾔ", "ヤ")
  Buf.Replace("ﾕ", "ユ")
  Buf.Replace("ﾖ", "ヨ")
  Buf.Replace("ｬ", "ャ")
  Buf.Replace("ｭ", "ュ")
  Buf.Replace("ｮ", "ョ")
  Buf.Replace("ﾗ", "ラ")
  Buf.Replace("ﾘ", "リ")
  Buf.Replace("ﾙ", "ル")
  Buf.Replace("ﾚ", "レ")
  Buf.Replace("ﾛ", "ロ")
  Buf.Replace("ﾜ", "ワ")
  Buf.Replace("ｦ", "ヲ")
  Buf.Replace("ﾝ", "ン")
  Buf.Replace("ｰ", "ー")  ' この場合、全角の長音記号（ー）になります。

 ' エンティティー文字対応
  Buf.Replace("&amp;", "＆")
  ' &amp; is replaced first and becomes a full-width ＆, so "&amp;lt;" ends as "＆lt;" and not as
  ' "＜". &quot; becomes two apostrophes.
  Buf.Replace("&quot;", "''")
  Buf.Replace("&lt;", "＜")
  Buf.Replace("&gt;", "＞")

  ' Written back through ByRef, so Main's Html holds the converted text when it is saved.
  Str = Buf.ToString()
 End Sub

End Module
