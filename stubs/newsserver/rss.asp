<?xml version="1.0" encoding="Shift_JIS"?>
<rss version="2.0">
<channel>
<title>W+Info</title>
<item>
<title>ｶﾞｿﾘﾝ価格 %26amp%3B 物価ﾃﾞｰﾀ</title>
<link>http://127.0.0.1:8931/news1.htm</link>
<description>ｶﾞｿﾘﾝ価格が上がりました。%0A詳しくは本文で。</description>
<pubDate>Tue, 15 Dec 2026 08:00:00 +0900</pubDate>
<category></category>
</item>
<item>
<title>株価%26lt%3B速報%26gt%3B %2550 %26quot%3B上昇%26quot%3B</title>
<link>http://127.0.0.1:8931/news2.htm</link>
<description>%E3%80%90記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事記事</description>
<pubDate>Tue, 15 Dec 2026 08:00:00 +0900</pubDate>
<category></category>
</item>
<item>
<title>今日は何の日</title>
<link>http://127.0.0.1:8931/skip.htm</link>
<description>今日は何の日：記念日です。</description>
<pubDate>Tue, 15 Dec 2026 08:00:00 +0900</pubDate>
<category></category>
</item>
<item>
<title>天気予報</title>
<link>http://127.0.0.1:8931/weather.htm</link>
<description>晴れのち曇り</description>
<pubDate>Tue, 15 Dec 2026 08:00:00 +0900</pubDate>
<category>weather</category>
<image><url>http://127.0.0.1:8931/weather.png</url></image>
</item>
<item>
<title>ウィルコムからのお知らせ</title>
<link>http://127.0.0.1:8931/willcom.htm</link>
<description>HTMLのお知らせ</description>
<pubDate>Tue, 15 Dec 2026 08:00:00 +0900</pubDate>
<category>willcom</category>
<enclosure url="http://127.0.0.1:8931/willcom.eml" type="message/rfc822" />
</item>
<item>
<title>サービスのお知らせ</title>
<link>http://127.0.0.1:8931/topic.htm</link>
<description>Type%3ATopic\r\nメンテナンスのお知らせ\r\n夜間に停止します。</description>
<category></category>
</item>
<item>
<title>動画ニュース</title>
<link>http://127.0.0.1:8931/news3.htm</link>
<description>Type%3AStream\r\nURL:mms%3A%2F%2F127.0.0.1%2Fvideo.wmv\r\n動画のﾆｭｰｽです。</description>
<pubDate>Tue, 15 Dec 2026 08:00:00 +0900</pubDate>
<category></category>
</item>
</channel>
</rss>
