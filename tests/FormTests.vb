'Form1 の各動作を、フォーム自身のハンドラを通して確かめる
Public Class FormTests

    'コントロールの OnXxx（Click, MouseDown など）を呼び、フォームのハンドラに届ける
    Private Sub Fire(ByVal target As Object, ByVal name As String, ByVal e As EventArgs)
        ' GetMethod with NonPublic also finds protected members declared on base classes, so an
        ' inherited OnClick, OnTick or OnMouseDown is reached. A name with no such method gives
        ' Nothing, and Invoke then throws. An exception inside the handler arrives wrapped in a
        ' TargetInvocationException.
        target.GetType().GetMethod("On" & name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    ''' <summary>
    ''' Folder of the keitai assembly. url.txt, both mail list files, the data folder and the wwwdoc
    ''' pages are all looked up under it.
    ''' </summary>
    Private ReadOnly appPath As String = IO.Path.GetDirectoryName(GetType(keitai.Form1).Assembly.Location)
    ''' <summary>
    ''' Shared because xUnit makes a new instance of this class for every test. One listener then
    ''' serves the whole run, since a second listener on the same prefix would fail to start.
    ''' </summary>
    Private Shared serverStarted As Boolean

    '代替の学校Webサーバを url.txt のポートで一度だけ起動する
    Public Sub New()
        If Not serverStarted Then
            WebServer.Server.Start(New Uri(IO.File.ReadAllLines(appPath & "/url.txt")(0)).Port)
            serverStarted = True
        End If
    End Sub

    'メッセージを処理しながら、条件が成り立つまで（最大 10 秒）待つ
    Private Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim limit As Date = Now.AddSeconds(10)
        Do Until condition() Or Now > limit
            ' DoEvents runs the form's messages on this thread, so page loads, timers and their
            ' handlers can finish while the test waits; the 20 ms sleep keeps the loop from
            ' spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        ' The condition is checked once more after the loop, so one that came true right at the
        ' limit still counts. After 10 seconds without it the result is False, which callers pass
        ' to Assert.True.
        Return condition()
    End Function

    Private Function PageOf(ByVal browser As WebBrowser) As String
        ' Gives an empty string until a document exists, so WaitFor can poll a browser before its
        ' first page. Only the path is compared, so the host and port from url.txt never enter the
        ' checks.
        If browser.Document Is Nothing Then Return ""
        Return browser.Url.AbsolutePath
    End Function

    '別の利用者として webmail に直接送る
    Private Function Post(ByVal mailFrom As String, ByVal mailTo As String, ByVal subject As String, ByVal body As String) As String
        Dim fields As New Specialized.NameValueCollection
        fields.Add("MailFrom", mailFrom)
        fields.Add("MailTo", mailTo)
        fields.Add("MailSubject", subject)
        fields.Add("MailBody", body)
        Using wc As New Net.WebClient
            ' UploadValues sends a form-encoded POST to url.txt's first line with index.php
            ' replaced, so .../wwwdoc/index.php becomes .../wwwdoc/webmail/webmail.php, the page
            ' StartPhone waits for in WebBrowser2. The returned page lists the mail waiting for
            ' mailFrom, which the server then drops. The server also adds mailFrom to its address
            ' book.
            Return Text.Encoding.UTF8.GetString(wc.UploadValues(IO.File.ReadAllLines(appPath & "/url.txt")(0).Replace("index.php", "webmail/webmail.php"), fields))
        End Using
    End Function

    Private Function ReceiveList() As String
        ' Read with the system default encoding, as every check here that compares Japanese text
        ' in a list file does.
        Return IO.File.ReadAllText(appPath & "/MailReceiveList.txt", Text.Encoding.Default)
    End Function

    'メールメニューから n 番目（0 受信Box, 1 送信Box, 2 新規メール作成）を選ぶ
    Private Sub Choose(ByVal form As keitai.Form1, ByVal n As Integer)
        ' Waits for WebBrowser2 to hold a document before the mail button is pressed. Setting
        ' SelectedIndex raises the list's selection change, which is what picks the menu entry.
        Assert.True(WaitFor(Function() form.WebBrowser2.Document IsNot Nothing))
        form.btnMail.PerformClick()
        form.ListBox1.SelectedIndex = n
    End Sub

    '受信Box に、A からの 2 通（新しい方に URL と写真）を受け取って表示する
    Private Function PhoneWithInbox() As keitai.Form1
        Dim form As keitai.Form1 = StartPhone()
        ' Written after StartPhone because starting the form empties the data folder, as the first
        ' test asserts. The 8x8 JPEG gives the newer mail's {photo}p.jpg{/photo} tag an existing
        ' file.
        Call New Bitmap(8, 8).Save(appPath & "/data/p.jpg", Imaging.ImageFormat.Jpeg)
        ' Sent oldest first, so the newest-first inbox puts 新しい題名 at index 0 and 古い題名 at index 1,
        ' the indexes the inbox tests select.
        Post("A", My.Computer.Name, "古い題名", "古い本文")
        Post("A", My.Computer.Name, "新しい題名", "見てください http://127.0.0.1:8716/wwwdoc/page3.php{photo}p.jpg{/photo}")
        Choose(form, 0)
        ' Polled with WaitFor because the two mails need not be listed yet when Choose returns.
        Assert.True(WaitFor(Function() form.ListBox1.Items.Count = 2))
        Return form
    End Function

    '表示してスタートページと webmail ページの読み込みを待つ
    Private Function StartPhone() As keitai.Form1
        Dim form As New keitai.Form1
        form.Show()
        form.Activate()
        ' Both must hold at once: the start page in WebBrowser1 and the webmail page in
        ' WebBrowser2, which the mail tests rely on.
        Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/index.php" And PageOf(form.WebBrowser2) = "/wwwdoc/webmail/webmail.php"))
        Return form
    End Function

    <Fact>
    Public Sub StartEmptiesTheMailListsMakesAFreshDataFolderAndListsTheCamera()
        ' Entries use the list format the later tests match: address, date, subject and body
        ' joined by #c#, each entry ending in the literal text {CrLf}.
        IO.File.WriteAllText(appPath & "/MailSendList.txt", "A#c#日時#c#題名#c#本文{CrLf}")
        IO.File.WriteAllText(appPath & "/MailReceiveList.txt", "B#c#日時#c#題名#c#本文{CrLf}")
        IO.Directory.CreateDirectory(appPath & "/data")
        IO.File.WriteAllText(appPath & "/data/old.jpg", "old")
        Using form As New keitai.Form1
            form.Show()
            ' Checked right after Show with no WaitFor, so the lists and the data folder must
            ' already be cleared when Show returns.
            Assert.Equal("", IO.File.ReadAllText(appPath & "/MailSendList.txt"))
            Assert.Equal("", IO.File.ReadAllText(appPath & "/MailReceiveList.txt"))
            Assert.Empty(IO.Directory.GetFileSystemEntries(appPath & "/data"))
            Assert.Equal(New Object() {"Stand-in Camera"}, form.cboDevice.Items.Cast(Of Object).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub StartShowsTheStartPageAndFillsTheWebmailFormAsThisComputer()
        Using form As keitai.Form1 = StartPhone()
            Assert.Contains("学校のページ", form.WebBrowser1.Document.Body.InnerText)
            ' This computer's name is the phone's own mail address: mails posted to
            ' My.Computer.Name in the other tests reach this form.
            Assert.Equal(My.Computer.Name, form.WebBrowser2.Document.All("MailFrom").InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub ArrowsMoveBetweenLinksEnterFollowsAndLeftRightGoBackAndForward()
        Using form As keitai.Form1 = StartPhone()
            form.btnDown.PerformClick()
            ' Down by button, Down by key, then Up by button leave the selection where Enter is
            ' expected to open page2.php.
            Fire(form, "PreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Down))
            form.btnUp.PerformClick()
            form.btnEnter.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page2.php"))
            ' Left and Right work as back and forward: Left returns to index.php, and btnRight
            ' goes forward to page2.php again.
            Fire(form, "PreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Left))
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/index.php"))
            form.btnRight.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page2.php"))
        End Using
    End Sub

    <Fact>
    Public Sub InetShowsTheAddressBoxAndShowsTheTypedPage()
        Using form As keitai.Form1 = StartPhone()
            form.btnNet.PerformClick()
            ' btnNet toggles. The first press swaps the browser for the address box; the second
            ' loads what was typed and swaps back.
            Assert.True(form.txtURL.Visible And Not form.WebBrowser1.Visible)
            form.txtURL.Text = form.txtURL.Text.Replace("index.php", "page3.php")
            form.btnNet.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page3.php"))
            Assert.True(form.WebBrowser1.Visible And Not form.txtURL.Visible)
            ' Here btnNet only reopens the address box, and btnURL is the press that loads the
            ' typed page.
            form.btnNet.PerformClick()
            form.txtURL.Text = form.txtURL.Text.Replace("page3.php", "page2.php")
            form.btnURL.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page2.php"))
        End Using
    End Sub

    <Fact>
    Public Sub TypedPageThatCannotBeLoadedShowsItsErrorAndTheNextTypedPageShows()
        Using form As keitai.Form1 = StartPhone()
            form.btnNet.PerformClick()
            form.txtURL.Text = form.txtURL.Text.Replace("index.php", "nothere.php")
            form.btnNet.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/nothere.php"))
            ' The server's 404 page is shown as an ordinary page, and the form stays open.
            Assert.Contains("404", form.WebBrowser1.Document.Body.InnerText)
            Assert.True(form.Visible)
            form.btnNet.PerformClick()
            form.txtURL.Text = form.txtURL.Text.Replace("nothere.php", "page3.php")
            ' A following good address must still load after the failed one.
            form.btnURL.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page3.php"))
        End Using
    End Sub

    <Fact>
    Public Sub ScrollBarBoxSetsTheBrowsersScrollBarsAndPowerCloses()
        Using form As keitai.Form1 = StartPhone()
            form.CheckBox1.Checked = False
            Assert.False(form.WebBrowser1.ScrollBarsEnabled)
            form.CheckBox1.Checked = True
            Assert.True(form.WebBrowser1.ScrollBarsEnabled)
            ' Power disposes the form. The End Using then calls Dispose a second time, which a
            ' disposed form ignores.
            form.btnPower.PerformClick()
            Assert.True(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub MailButtonShowsTheMenuAndInetReturnsToTheBrowser()
        Using form As keitai.Form1 = StartPhone()
            form.btnMail.PerformClick()
            Assert.True(form.Panel1.Visible)
            ' Choose's index n relies on the menu order fixed here.
            Assert.Equal(New Object() {"メール受信Box", "メール送信Box", "新規メール作成"}, form.ListBox1.Items.Cast(Of Object).ToArray())
            form.btnNet.PerformClick()
            Assert.True(form.WebBrowser1.Visible And Not form.Panel1.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TimerSubmitReceivesNewMailsFillsTheAddressBookAndShakes()
        Using form As keitai.Form1 = StartPhone()
            Post("A", My.Computer.Name, "題名", "本文")
            ' Timer2's tick is fired by hand instead of waiting for the timer, so receiving starts
            ' at once.
            Fire(form.Timer2, "Tick", EventArgs.Empty)
            Assert.True(WaitFor(Function() ReceiveList() <> ""))
            ' Anchored at both ends, so the list holds exactly one entry, the mail from A; the
            ' date field only has to be non-empty.
            Assert.Matches("^A#c#.+#c#題名#c#本文\{CrLf\}$", ReceiveList())
            Assert.True(WaitFor(Function() form.lblMailSend.Visible And form.lblMailSend.Text = "メールを受信しました"))
            ' Timer3 being enabled is the only check of the shaking named in the test.
            Assert.True(form.Timer3.Enabled)
            Choose(form, 2)
            ' A is offered because the server adds every non-empty MailFrom it receives to the
            ' address book it returns.
            Assert.Contains("A", form.ComboBoxMail.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub InboxShowsTheNewestFirstAndOpensTheAddressInAMail()
        Using form As keitai.Form1 = PhoneWithInbox()
            ' Numbering starts at 1, and the newest mail comes first.
            Assert.Equal(New Object() {"1: 新しい題名", "2: 古い題名"}, form.ListBox1.Items.Cast(Of Object).ToArray())
            form.ListBox1.SelectedIndex = 1
            Assert.Equal("差出人:A", form.lblMailAddress.Text)
            Assert.Matches("^日時:\d{4}/\d\d/\d\d \d\d:\d\d:\d\d$", form.lblMailDate.Text)
            Assert.Equal("古い本文", form.lblMailBody.Text)
            ' The centre button is hidden for the old mail, which has no URL, and shown for the
            ' new one, whose body holds a page3.php link.
            Assert.False(form.lblButtonCenter.Visible)
            form.ListBox1.SelectedIndex = 0
            Assert.True(form.lblButtonCenter.Visible)
            Fire(form.lblButtonCenter, "Click", EventArgs.Empty)
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page3.php"))
            Assert.True(form.WebBrowser1.Visible And Not form.Panel1.Visible And Not form.picMail.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAndUpRemoveTheChosenMailAndRewriteTheList()
        Using form As keitai.Form1 = PhoneWithInbox()
            form.ListBox1.SelectedIndex = 0
            ' lblButtonUp deletes the selected mail, and the file must then hold only the old
            ' mail, so the list file is rewritten too.
            Fire(form.lblButtonUp, "Click", EventArgs.Empty)
            Assert.Equal(New Object() {"1: 古い題名"}, form.ListBox1.Items.Cast(Of Object).ToArray())
            Assert.Matches("^A#c#.+#c#古い題名#c#古い本文\{CrLf\}$", ReceiveList())
            ' btnUp removes the remaining mail the same way, leaving both the ListBox and the file
            ' empty.
            form.btnUp.PerformClick()
            Assert.Empty(form.ListBox1.Items)
            Assert.Equal("", ReceiveList())
        End Using
    End Sub

    <Fact>
    Public Sub ReplyComposesToTheSenderWithReAndTheBody()
        Using form As keitai.Form1 = PhoneWithInbox()
            form.ListBox1.SelectedIndex = 1
            ' On a received mail the left button opens a reply; pressing it again in the compose
            ' view sends.
            Fire(form.lblButtonLeft, "Click", EventArgs.Empty)
            Assert.True(form.txtNewBody.Visible)
            Assert.Equal("A", form.ComboBoxMail.Text)
            Assert.Equal("Re: 古い題名", form.txtNewSubject.Text)
            Assert.Equal("古い本文", form.txtNewBody.Text)
            '写真付きのメールを表示した後でも、写真のないメールへの返信は写真なしで届く
            Fire(form.lblButtonLeft, "Click", EventArgs.Empty)
            ' Posting as A with an empty MailTo stores nothing but returns A's waiting mail. #s#
            ' right after the body means the reply carried no {photo} tag.
            Assert.Matches("#c#Re: 古い題名#c#古い本文#s#", Post("A", "", "", ""))
        End Using
    End Sub

    '新規メール作成で宛先・題名・本文を入れて送信する
    Private Sub Send(ByVal form As keitai.Form1, ByVal mailTo As String, ByVal subject As String, ByVal body As String)
        Choose(form, 2)
        form.ComboBoxMail.Text = mailTo
        form.txtNewSubject.Text = subject
        form.txtNewBody.Text = body
        ' In the compose view the left button sends.
        Fire(form.lblButtonLeft, "Click", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub SendSubmitsTheWebmailFormRecordsTheMailAndTheReceiverGetsIt()
        Using form As keitai.Form1 = StartPhone()
            Send(form, My.Computer.Name, "題名", "本文")
            ' The sending label and the MailSendList entry are checked at once; delivery back to
            ' this computer is waited for separately.
            Assert.True(form.lblMailSend.Visible And form.lblMailSend.Text = "メール送信中")
            Assert.Matches("^" & My.Computer.Name & "#c#.+#c#題名#c#本文\{CrLf\}$", IO.File.ReadAllText(appPath & "/MailSendList.txt", Text.Encoding.Default))
            Assert.True(WaitFor(Function() ReceiveList() <> ""))
            Assert.Matches("^" & My.Computer.Name & "#c#.+#c#題名#c#本文\{CrLf\}$", ReceiveList())
            Assert.True(WaitFor(Function() Not form.lblMailSend.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub SendWithoutAnAddressSendsNothing()
        Using form As keitai.Form1 = StartPhone()
            Send(form, "", "題名", "本文")
            ' With no address, no sending label appears and MailSendList stays empty.
            Assert.False(form.lblMailSend.Visible)
            Assert.Equal("", IO.File.ReadAllText(appPath & "/MailSendList.txt"))
            ' Posting as B with no MailTo only fetches B's waiting mail, which must not hold this
            ' subject.
            Assert.DoesNotContain("#c#題名#c#", Post("B", "", "", ""))
        End Using
    End Sub

    <Fact>
    Public Sub OutboxShowsSentMailsNewestFirstAndComposesAgain()
        Using form As keitai.Form1 = StartPhone()
            Send(form, "B", "一通目", "本文1")
            Send(form, "C", "二通目", "本文2")
            Choose(form, 1)
            ' The outbox also lists newest first, numbered from 1.
            Assert.Equal(New Object() {"1: 二通目", "2: 一通目"}, form.ListBox1.Items.Cast(Of Object).ToArray())
            form.ListBox1.SelectedIndex = 1
            Assert.Equal("宛先:B", form.lblMailAddress.Text)
            Assert.Equal("本文1", form.lblMailBody.Text)
            ' On a sent mail the left button composes again with its receiver, subject and body;
            ' Trim lets the subject box carry surrounding spaces.
            Fire(form.lblButtonLeft, "Click", EventArgs.Empty)
            Assert.True(form.txtNewBody.Visible)
            Assert.Equal("B", form.ComboBoxMail.Text)
            Assert.Equal("一通目", form.txtNewSubject.Text.Trim())
            Assert.Equal("本文1", form.txtNewBody.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SpamPageOpensAPrefilledMailToSpamMailThatSends()
        Using form As keitai.Form1 = StartPhone()
            ' From the start page, Up then Enter reaches the page that opens a compose view with
            ' its fields already filled.
            form.btnUp.PerformClick()
            form.btnEnter.PerformClick()
            Assert.True(WaitFor(Function() form.txtNewBody.Visible))
            Assert.Equal("spam_Mail", form.ComboBoxMail.Text)
            Assert.Equal("登録します", form.txtNewSubject.Text)
            Assert.Equal("メールを送ります", form.txtNewBody.Text)
            Fire(form.lblButtonLeft, "Click", EventArgs.Empty)
            ' Not anchored at the end, so only the start of the entry is fixed.
            Assert.Matches("^spam_Mail#c#.+#c#登録します#c#メールを送ります", IO.File.ReadAllText(appPath & "/MailSendList.txt", Text.Encoding.Default))
        End Using
    End Sub

    '新規メール作成からカメラを起動する
    Private Function PhoneWithCamera() As keitai.Form1
        Dim form As keitai.Form1 = StartPhone()
        Choose(form, 2)
        ' In the compose view lblButtonUp starts the camera.
        Fire(form.lblButtonUp, "Click", EventArgs.Empty)
        Return form
    End Function

    <Fact>
    Public Sub CameraShowsFramesWithTheCountDownAndReturnLeavesWithoutAPhoto()
        Using form As keitai.Form1 = PhoneWithCamera()
            Assert.True(form.pnlCamera.Visible And form.Timer4.Enabled)
            ' Ticks are fired by hand, and each one shows a new frame in picCapture. The countdown
            ' reads 29 after one tick and 28 after three, so it does not drop on every tick.
            Fire(form.Timer4, "Tick", EventArgs.Empty)
            Dim first As Image = form.picCapture.Image
            Assert.NotNull(first)
            Assert.Equal("撮影残り時間　29秒", form.lblCamera3.Text)
            Fire(form.Timer4, "Tick", EventArgs.Empty)
            Fire(form.Timer4, "Tick", EventArgs.Empty)
            Assert.Equal("撮影残り時間　28秒", form.lblCamera3.Text)
            Assert.NotSame(first, form.picCapture.Image)
            ' Inet leaves the camera: the panel hides, Timer4 stops, the up button reads カメラ
            ' again, and no photo is written to data.
            form.btnNet.PerformClick()
            Assert.False(form.pnlCamera.Visible Or form.Timer4.Enabled)
            Assert.Equal("カメラ", form.lblButtonUp.Text)
            Assert.Empty(IO.Directory.GetFiles(appPath & "/data"))
        End Using
    End Sub

    <Fact>
    Public Sub ShootSavesA200x150JpegShownInTheMailAndPhotoDeleteDropsIt()
        Using form As keitai.Form1 = PhoneWithCamera()
            ' While the camera runs, lblButtonUp shoots.
            Fire(form.lblButtonUp, "Click", EventArgs.Empty)
            Dim photo As String = IO.Directory.GetFiles(appPath & "/data").Single()
            ' The file name is the computer name followed by ten digits and .jpg.
            Assert.Matches(My.Computer.Name & "\d{10}\.jpg$", photo)
            Using saved As Image = Image.FromFile(photo)
                Assert.Equal(Imaging.ImageFormat.Jpeg, saved.RawFormat)
                Assert.Equal(New Size(200, 150), saved.Size)
            End Using
            Assert.True(form.picMail.Visible And Not form.pnlCamera.Visible And Not form.Timer4.Enabled)
            Assert.Equal(New Size(200, 150), form.picMail.Image.Size)
            Assert.Equal("写真削除", form.lblButtonCenter.Text)
            ' With a photo attached the centre button reads 写真削除 and removes it, so the mail sent
            ' to B afterwards has no {photo} tag.
            Fire(form.lblButtonCenter, "Click", EventArgs.Empty)
            Assert.False(form.picMail.Visible)
            form.ComboBoxMail.Text = "B"
            Fire(form.lblButtonLeft, "Click", EventArgs.Empty)
            Assert.DoesNotContain("{photo}", IO.File.ReadAllText(appPath & "/MailSendList.txt", Text.Encoding.Default))
        End Using
    End Sub

    'カメラを外してもう一度撮る：開き直したカメラは描け、前の写真は表示も送信もされない
    <Fact>
    Public Sub ShootWithTheCameraUnpluggedShowsAndSendsNoOldPhoto()
        Using form As keitai.Form1 = PhoneWithCamera()
            Fire(form.lblButtonUp, "Click", EventArgs.Empty)
            Environment.SetEnvironmentVariable("STANDIN_NO_CAMERA", "1")
            Try
                ' Reopens the camera after the first shot, with the variable set.
                Fire(form.lblButtonUp, "Click", EventArgs.Empty)
                ' Painting picCapture into a throwaway bitmap must not throw; any exception here
                ' fails the test.
                form.picCapture.DrawToBitmap(New Bitmap(form.picCapture.Width, form.picCapture.Height), form.picCapture.ClientRectangle)
                Fire(form.Timer4, "Tick", EventArgs.Empty)
                Fire(form.lblButtonUp, "Click", EventArgs.Empty)
            Finally
                ' Cleared in Finally, so a failed step cannot leave the variable set for later
                ' tests in the same process.
                Environment.SetEnvironmentVariable("STANDIN_NO_CAMERA", Nothing)
            End Try
            Assert.False(form.picMail.Visible)
            form.ComboBoxMail.Text = "B"
            Fire(form.lblButtonLeft, "Click", EventArgs.Empty)
            Assert.DoesNotContain("{photo}", IO.File.ReadAllText(appPath & "/MailSendList.txt", Text.Encoding.Default))
        End Using
    End Sub

    <Fact>
    Public Sub PhotoMailUploadsThePhotoAndTheInboxShowsIt()
        Using form As keitai.Form1 = PhoneWithCamera()
            Fire(form.lblButtonUp, "Click", EventArgs.Empty)
            ' Single fails unless exactly one file was saved.
            Dim photo As String = IO.Directory.GetFiles(appPath & "/data").Single()
            Dim bytes() As Byte = IO.File.ReadAllBytes(photo)
            'アドレス欄に別のページを入れていても、写真は webmail に送る
            form.txtURL.Text = form.txtURL.Text.Replace("index.php", "page3.php")
            form.ComboBoxMail.Text = My.Computer.Name
            form.txtNewSubject.Text = "写真"
            Fire(form.lblButtonLeft, "Click", EventArgs.Empty)
            ' The server saves uploads under the upload page's own folder plus /data/, so
            ' /wwwdoc/webmail/upload.php stores into wwwdoc/webmail/data. The bytes must match
            ' exactly.
            Assert.Equal(bytes, IO.File.ReadAllBytes(appPath & "/wwwdoc/webmail/data/" & IO.Path.GetFileName(photo)))
            Assert.True(WaitFor(Function() ReceiveList().Contains("{photo}" & IO.Path.GetFileName(photo) & "{/photo}")))
            ' With the local copy deleted, opening the inbox must bring the file back with the
            ' same bytes and show it at 200x150.
            IO.File.Delete(photo)
            Choose(form, 0)
            Assert.True(WaitFor(Function() form.ListBox1.Items.Count = 1))
            Assert.True(form.picMail.Visible)
            Assert.Equal(New Size(200, 150), form.picMail.Image.Size)
            Assert.Equal(bytes, IO.File.ReadAllBytes(photo))
        End Using
    End Sub

    <Fact>
    Public Sub DragMovesTheWindowByTheMouseMove()
        Using form As New keitai.Form1
            form.Left = 100
            form.Top = 50
            Fire(form, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 30, 40, 0))
            Fire(form, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, 45, 30, 0))
            ' MouseDown at (30, 40) and MouseMove to (45, 30) move the form by (15, -10), from
            ' (100, 50) to (115, 40); the form is never shown.
            Assert.Equal(New Point(115, 40), form.Location)
        End Using
    End Sub

End Class
