<html><head><meta charset="utf-8"><title>学校のページ</title></head>
<body>
<h3>学校のページ</h3>
<p>携帯電話の練習用のページです。↓と↑でリンクを選び、表示で開きます。</p>
<a href="page2.php">お知らせ</a><br>
<a href="page3.php">時間割</a><br>
<a href="send_spam_mail.php">プレゼントに応募する</a>
</body></html>
