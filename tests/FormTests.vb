'Form1 の各動作を、フォーム自身のハンドラを通して確かめる
Public Class FormTests

    'コントロールの OnXxx（Click, MouseDown など）を呼び、フォームのハンドラに届ける
    Private Sub Fire(ByVal target As Object, ByVal name As String, ByVal e As EventArgs)
        target.GetType().GetMethod("On" & name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    Private ReadOnly appPath As String = IO.Path.GetDirectoryName(GetType(keitai.Form1).Assembly.Location)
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
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Private Function PageOf(ByVal browser As WebBrowser) As String
        If browser.Document Is Nothing Then Return ""
        Return browser.Url.AbsolutePath
    End Function

    '表示してスタートページと webmail ページの読み込みを待つ
    Private Function StartPhone() As keitai.Form1
        Dim form As New keitai.Form1
        form.Show()
        form.Activate()
        Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/index.php" And PageOf(form.WebBrowser2) = "/wwwdoc/webmail/webmail.php"))
        Return form
    End Function

    <Fact>
    Public Sub StartEmptiesTheMailListsMakesAFreshDataFolderAndListsTheCamera()
        IO.File.WriteAllText(appPath & "/MailSendList.txt", "A#c#日時#c#題名#c#本文{CrLf}")
        IO.File.WriteAllText(appPath & "/MailReceiveList.txt", "B#c#日時#c#題名#c#本文{CrLf}")
        IO.Directory.CreateDirectory(appPath & "/data")
        IO.File.WriteAllText(appPath & "/data/old.jpg", "old")
        Using form As New keitai.Form1
            form.Show()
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
            Assert.Equal(My.Computer.Name, form.WebBrowser2.Document.All("MailFrom").InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub ArrowsMoveBetweenLinksEnterFollowsAndLeftRightGoBackAndForward()
        Using form As keitai.Form1 = StartPhone()
            form.btnDown.PerformClick()
            Fire(form, "PreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Down))
            form.btnUp.PerformClick()
            form.btnEnter.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page2.php"))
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
            Assert.True(form.txtURL.Visible And Not form.WebBrowser1.Visible)
            form.txtURL.Text = form.txtURL.Text.Replace("index.php", "page3.php")
            form.btnNet.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page3.php"))
            Assert.True(form.WebBrowser1.Visible And Not form.txtURL.Visible)
            form.btnNet.PerformClick()
            form.txtURL.Text = form.txtURL.Text.Replace("page3.php", "page2.php")
            form.btnURL.PerformClick()
            Assert.True(WaitFor(Function() PageOf(form.WebBrowser1) = "/wwwdoc/page2.php"))
        End Using
    End Sub

    <Fact>
    Public Sub ScrollBarBoxSetsTheBrowsersScrollBarsAndPowerCloses()
        Using form As keitai.Form1 = StartPhone()
            form.CheckBox1.Checked = False
            Assert.False(form.WebBrowser1.ScrollBarsEnabled)
            form.CheckBox1.Checked = True
            Assert.True(form.WebBrowser1.ScrollBarsEnabled)
            form.btnPower.PerformClick()
            Assert.True(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub DragMovesTheWindowByTheMouseMove()
        Using form As New keitai.Form1
            form.Left = 100
            form.Top = 50
            Fire(form, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 30, 40, 0))
            Fire(form, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, 45, 30, 0))
            Assert.Equal(New Point(115, 40), form.Location)
        End Using
    End Sub

End Class
