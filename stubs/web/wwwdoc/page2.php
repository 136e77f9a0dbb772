<html><head><meta charset="utf-8"><title>お知らせ</title></head>
<body>
<h3>お知らせ</h3>
<p>あしたは午前中だけの授業です。</p>
<a href="page3.php">時間割</a><br>
<a href="index.php">トップへもどる</a>
</body></html>
