'代替の学校Webサーバ（stand-in）: 本物の学校サーバはここでは使えないため、keitai が呼ぶ部分だけを
'小さく実際に動かす。127.0.0.1 の url.txt のポートで、wwwdoc のページ、webmail.php/.asp（アドレス帳と
'メールの受け渡し）、upload.php/.asp（写真の保存）、webmail/data の写真を返す。
Imports System.Net

''' <summary>
''' Start binds an HttpListener on loopback and serves requests one at a time on a single background
''' thread, so Main sleeps forever to keep the process alive. Answer routes each request by the last
''' segment of its path and sends any exception back as a 500 reply carrying the exception's
''' message. The address book and undelivered mails are kept only in memory and shared under a lock
''' on mails. A mail is handed out once, to a request whose MailFrom equals the mail's recipient,
''' and is then removed.
''' </summary>
Public Module Server

    Private root As String = IO.Path.GetDirectoryName(GetType(Server).Assembly.Location)
    Private addressBook As New List(Of String)
    Private mails As New List(Of String())     '宛先, 差出人, 日時, 題名, 本文

    '引数: keitai の url.txt のパス
    Public Sub Main(ByVal args() As String)
        Start(New Uri(IO.File.ReadAllLines(args(0))(0)).Port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub Start(ByVal port As Integer)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim t As New Threading.Thread(Sub()
                                          Do
                                              Dim context As HttpListenerContext = listener.GetContext()
                                              Try
                                                  Answer(context)
                                              Catch ex As Exception
                                                  Reply(context, 500, "text/plain; charset=utf-8", Text.Encoding.UTF8.GetBytes(ex.Message))
                                              End Try
                                          Loop
                                      End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim path As String = context.Request.Url.AbsolutePath
        Dim body() As Byte
        Using ms As New IO.MemoryStream
            context.Request.InputStream.CopyTo(ms)
            body = ms.ToArray()
        End Using
        Dim name As String = IO.Path.GetFileName(path)
        If name = "webmail.php" Or name = "webmail.asp" Then
            Dim fields = Web.HttpUtility.ParseQueryString(context.Request.Url.Query, Text.Encoding.UTF8)
            fields.Add(Web.HttpUtility.ParseQueryString(Text.Encoding.UTF8.GetString(body), Text.Encoding.UTF8))
            Reply(context, 200, "text/html; charset=utf-8", Text.Encoding.UTF8.GetBytes(WebMail(fields, name)))
        ElseIf name = "upload.php" Or name = "upload.asp" Then
            Upload(context.Request.ContentType, body, root & IO.Path.GetDirectoryName(path) & "/data/")
            Reply(context, 200, "text/plain; charset=utf-8", Text.Encoding.UTF8.GetBytes("OK"))
        ElseIf IO.File.Exists(root & path) Then
            Dim type As String = "application/octet-stream"
            If path.EndsWith(".php") Or path.EndsWith(".asp") Or path.EndsWith(".html") Then type = "text/html; charset=utf-8"
            If path.EndsWith(".jpg") Then type = "image/jpeg"
            Reply(context, 200, type, IO.File.ReadAllBytes(root & path))
        Else
            Reply(context, 404, "text/html; charset=utf-8", Text.Encoding.UTF8.GetBytes("<html><body>Not Found: " & Web.HttpUtility.HtmlEncode(path) & "</body></html>"))
        End If
    End Sub

    Private Sub Reply(ByVal context As HttpListenerContext, ByVal status As Integer, ByVal type As String, ByVal data() As Byte)
        context.Response.StatusCode = status
        context.Response.ContentType = type
        context.Response.OutputStream.Write(data, 0, data.Length)
        context.Response.Close()
    End Sub

    'アドレス帳#WebMailNameEnd#まだ渡していないメール#WebMailListEnd# と webmail フォーム
    Private Function WebMail(ByVal fields As Specialized.NameValueCollection, ByVal self As String) As String
        Dim mailFrom As String = fields("MailFrom") & ""
        Dim mailTo As String = fields("MailTo") & ""
        Dim page As New Text.StringBuilder("<html><head><meta charset=""utf-8""><title>webmail</title></head><body>")
        SyncLock mails
            If mailFrom <> "" And Not addressBook.Contains(mailFrom) Then addressBook.Add(mailFrom)
            If mailTo <> "" Then
                mails.Add(New String() {mailTo, mailFrom, Now.ToString("yyyy/MM/dd HH:mm:ss"), fields("MailSubject") & "", fields("MailBody") & ""})
            End If
            For Each address As String In addressBook
                page.Append(Encode(address) & "#c#")
            Next
            page.Append("#WebMailNameEnd#")
            For Each mail As String() In mails.FindAll(Function(m) mailFrom <> "" And m(0) = mailFrom)
                page.Append(Encode(mail(1)) & "#c#" & Encode(mail(2)) & "#c#" & Encode(mail(3)) & "#c#" & Encode(mail(4)) & "#s#")
                mails.Remove(mail)
            Next
        End SyncLock
        page.Append("#WebMailListEnd#<form method=""post"" action=""" & self & """>")
        For Each field As String In New String() {"MailFrom", "MailTo", "MailSubject"}
            page.Append("<input type=""text"" id=""" & field & """ name=""" & field & """>")
        Next
        page.Append("<textarea id=""MailBody"" name=""MailBody""></textarea><input type=""submit"" value=""send""></form></body></html>")
        Return page.ToString()
    End Function

    Private Function Encode(ByVal s As String) As String
        Return Web.HttpUtility.HtmlEncode(s).Replace(vbCrLf, "<br>").Replace(vbLf, "<br>")
    End Function

    'multipart/form-data の最初のファイルを、そのファイル名（フォルダなし）で保存する
    Private Sub Upload(ByVal contentType As String, ByVal body() As Byte, ByVal folder As String)
        Dim latin As Text.Encoding = Text.Encoding.GetEncoding(28591)
        Dim boundary As String = "--" & contentType.Substring(contentType.IndexOf("boundary=") + 9).Trim(""""c)
        Dim s As String = latin.GetString(body)
        Dim headerStart As Integer = s.IndexOf("filename=""") + 10
        Dim fileName As String = IO.Path.GetFileName(Text.Encoding.UTF8.GetString(latin.GetBytes(s.Substring(headerStart, s.IndexOf("""", headerStart) - headerStart))).Replace("\", "/"))
        Dim dataStart As Integer = s.IndexOf(vbCrLf & vbCrLf, headerStart) + 4
        Dim dataEnd As Integer = s.IndexOf(vbCrLf & boundary, dataStart)
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllBytes(folder & fileName, latin.GetBytes(s.Substring(dataStart, dataEnd - dataStart)))
    End Sub

End Module
