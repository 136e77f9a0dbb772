<html><head><meta charset="utf-8"><title>プレゼント応募</title></head>
<body>
<h3>プレゼント応募</h3>
<p>応募するとメールが送られます。知らない相手にはメールを送らないようにしましょう。</p>
<a href="index.php">トップへもどる</a>
</body></html>
