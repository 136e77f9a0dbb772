<html><head><meta charset="utf-8"><title>時間割</title></head>
<body>
<h3>時間割</h3>
<p>1 国語　2 数学　3 英語　4 理科</p>
<a href="index.php">トップへもどる</a>
</body></html>
