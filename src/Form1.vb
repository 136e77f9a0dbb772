Partial Public Class Form1

    '///////////////////////////////////////////////////////////////////////////////////////
    Private Const WM_CAP_START As Short = &H400S
    ''' <summary>
    ''' Both style bits are ORed in PreviewVideo, so the capture window is created as a child inside
    ''' the picture box and is shown immediately without a separate Show call.
    ''' </summary>
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_VISIBLE As Integer = &H10000000
    ''' <summary>
    ''' Each capture message is an offset from WM_CAP_START and is sent to the capture window in
    ''' hWnd through SendMessage; the offsets must match the capture library's message numbering.
    ''' </summary>
    Private Const WM_CAP_DRIVER_CONNECT As Integer = WM_CAP_START + 10
    Private Const WM_CAP_DRIVER_DISCONNECT As Integer = WM_CAP_START + 11
    Private Const WM_CAP_EDIT_COPY As Integer = WM_CAP_START + 30
    Private Const WM_CAP_SEQUENCE As Integer = WM_CAP_START + 62
    Private Const WM_CAP_FILE_SAVEAS As Integer = WM_CAP_START + 23
    Private Const WM_CAP_SET_SCALE As Integer = WM_CAP_START + 53
    Private Const WM_CAP_SET_PREVIEWRATE As Integer = WM_CAP_START + 52
    Private Const WM_CAP_SET_PREVIEW As Integer = WM_CAP_START + 50
    ''' <summary>
    ''' PreviewVideo combines SWP_NOMOVE and SWP_NOZORDER, so its SetWindowPos call only resizes the
    ''' capture window; the HWND_BOTTOM and 0,0 arguments it passes are then ignored by
    ''' SetWindowPos.
    ''' </summary>
    Private Const SWP_NOMOVE As Short = &H2S
    Private Const SWP_NOSIZE As Integer = 1
    Private Const SWP_NOZORDER As Short = &H4S
    Private Const HWND_BOTTOM As Integer = 1
    '/////////////////////////////////////////////////////////////////


    Private myAppPath As String
    ''' <summary>
    ''' Cursor position, relative to the form, at the moment the left button went down;
    ''' Form1_MouseMove subtracts it from the current position to drag the borderless window.
    ''' </summary>
    Private mousePoint As Point

    ''' <summary>
    ''' Screen state that every button, list and timer handler branches on: "W" web page, "W2" URL
    ''' entry, "M" mail menu, "RM" received list, "SM" sent list, "NM" composing, "C" camera
    ''' preview; any other value makes those handlers do nothing.
    ''' </summary>
    Private myMode As String
    ''' <summary>
    ''' Set in Form1_Load only when url.txt names a .php or .asp index page; otherwise it stays
    ''' Nothing and the hidden browser is given no usable address.
    ''' </summary>
    Private myMailURL As String     'webmail.phpのURLを記憶
    Private myMailTo As String
    Private myMailFrom As String
    Private myMailSabject As String
    Private myMailBody As String
    ''' <summary>
    ''' The driver writes its name and version into the caller's fixed-length string buffers;
    ''' Form1_Load passes 80-character buffers with matching 80 sizes.
    ''' </summary>
    Public Declare Function capGetDriverDescriptionA Lib "avicap32.dll" (ByVal wDriverIndex As Short, ByVal lpszName As String, ByVal cbName As Integer, ByVal lpszVer As String, ByVal cbVer As Integer) As Boolean
    ''' <summary>
    ''' Returns the new capture window handle, which PreviewVideo stores in hWnd for every later
    ''' capture message.
    ''' </summary>
    Public Declare Function capCreateCaptureWindowA Lib "avicap32.dll" (ByVal lpszWindowName As String, ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Short, ByVal hWnd As Integer, ByVal nID As Integer) As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Public Declare Function DestroyWindow Lib "user32" (ByVal hndw As Integer) As Boolean

    ''' <summary>
    ''' An empty string means no photo is attached; subSendMail, subCameraClose and
    ''' lblButtonCenter_Click all test or reset it.
    ''' </summary>
    Private myPhotoName As String       '保存する写真ファイルのフルパス
    Private myPhotoFileName As String       '保存する写真ファイルの名
    Private myPhotoBaseURL As String    '送信する写真ファイルのURL（php時）
    ''' <summary>
    ''' Holds 101 slots, filled from index 0 by subMailReceive from the name list the server sends;
    ''' only indexes 0 to myMailAddressMax are read back.
    ''' </summary>
    Private myMailAddressList(100) As String    'メールアドレス帳初期: WebMailフォーム
    Private myMailAddress As String     'メールアドレス帳:位置の記憶（保存用）: WebMailフォーム
    Private myMailSMTP As String
    Private myMailPOP As String
    Private myMailSMTPPort As String
    Private myMailPOPPort As String
    Private myMailID As String
    Private myMailPassword As String

    Private myMailTemp As String
    ''' <summary>
    ''' Scratch table of raw records, one per {CrLf}-terminated entry; DisplayReceiveMail and
    ''' DisplaySendMail both refill it, indexes 0 to 1000.
    ''' </summary>
    Private myMailString(1000) As String
    ''' <summary>
    ''' Parallel arrays shared by the received and sent views: after each Display call index i holds
    ''' the fields of ListBox1 item i, with index 0 being the most recently written record.
    ''' </summary>
    Private mySendAddress(1000) As String
    Private mySendDate(1000) As String
    Private mySendBody(1000) As String
    ''' <summary>
    ''' myMailAddressMax is the last filled address-book index, so it is -1 after a name list with
    ''' no entries; DisplayNewMail shows max + 1 as the count.
    ''' </summary>
    Private myMailAddressMax, myReceiveMax, mySendMax As Integer
    ''' <summary>
    ''' myMailReceiveInterval is declared here, and nothing in this file reads it or assigns it.
    ''' </summary>
    Private myMailReceiveInterval As Integer
    Private strAppPath As String
    ''' <summary>
    ''' Counts Timer4 ticks of 500 ms since the camera started; 60 ticks is the 30-second limit
    ''' after which the photo is taken automatically.
    ''' </summary>
    Private myCameraTimer As Integer
    ''' <summary>
    ''' Shake-animation state: the tick counter, the form's resting position and the pixel offset
    ''' used by Timer3_Tick.
    ''' </summary>
    Private myMailFormMove, myMailFormX, myMailFormY, myMailFormMoveStep As Integer     'メール受信時フォームを動かす
    Private myCameraFlag As Boolean
    ''' <summary>
    ''' 1 once WebBrowser2 has finished loading, 0 right after a submit; Timer2_Tick submits only at
    ''' 1, so a new poll never starts while the last one is still loading.
    ''' </summary>
    Private myWebBrowser2Flag As Integer        'read/receiveが完了しているかをしめす

    ''' <summary>
    ''' Capture driver index passed to the capture window calls: the combo's selected index, or 0
    ''' when the camera button starts a preview.
    ''' </summary>
    Private iVideoSource As Integer
    ''' <summary>
    ''' Handle of the current capture window, shared by PreviewVideo, StopPreviewWindow,
    ''' Capture_and_Save and Timer4_Tick.
    ''' </summary>
    Private hWnd As Integer

    ''' <summary>
    ''' MouseDown is attached here by AddHandler, while MouseMove uses a Handles clause; both are
    ''' needed for dragging the borderless form.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler Me.MouseDown, AddressOf Form1_MouseDown
    End Sub

    ''' <summary>
    ''' Disconnects the driver and destroys the capture window; it is called before each new preview
    ''' and after each capture so that only one capture window is created at a time.
    ''' </summary>
    Private Sub StopPreviewWindow()
        ' Stop previwing and close it
        SendMessage(hWnd, WM_CAP_DRIVER_DISCONNECT, _
           iVideoSource, 0)
        DestroyWindow(hWnd)
    End Sub

    ''' <summary>
    ''' Creates a zero-size child capture window inside pbCtrl and connects driver iVideoSource. On
    ''' success it turns on scaling, sets a 100 ms preview rate and starts the live preview, then
    ''' sizes the window to the picture box. On failure it destroys the window it just made.
    ''' </summary>
    Private Sub PreviewVideo(ByVal pbCtrl As PictureBox)
        ' Preview it to the choosen picturebox
        hWnd = capCreateCaptureWindowA(iVideoSource, _
           WS_VISIBLE Or WS_CHILD, 0, 0, 0, 0, pbCtrl.Handle.ToInt32, 0)
        ' SendMessage returns a nonzero Integer when the driver connects, and VB treats that as
        ' True.
        If SendMessage(hWnd, WM_CAP_DRIVER_CONNECT, _
           iVideoSource, 0) Then
            ' Set the preview scale
            SendMessage(hWnd, WM_CAP_SET_SCALE, True, 0)
            ' Set the preview rate
            SendMessage(hWnd, WM_CAP_SET_PREVIEWRATE, 100, 0)
            ' Start previewing the image
            SendMessage(hWnd, WM_CAP_SET_PREVIEW, True, 0)
            ' Resize child window
            SetWindowPos(hWnd, HWND_BOTTOM, 0, 0, _
               pbCtrl.Width, pbCtrl.Height, _
               SWP_NOMOVE Or SWP_NOZORDER)
        Else
            ' Error connecting to device close window
            DestroyWindow(hWnd)
        End If
    End Sub

    ' Indicate changed video Device
    Private Sub cboDevice_SelectedIndexChanged( _
       ByVal sender As Object, ByVal e As System.EventArgs) _
       Handles cboDevice.SelectedIndexChanged
        ' Stop any previewing Video
        StopPreviewWindow()
        ' StopPreviewWindow runs first so the old capture window is released before PreviewVideo
        ' creates a new one for the newly selected index.
        iVideoSource = cboDevice.SelectedIndex
        ' Preview it in the picVideo
        PreviewVideo(picVideo)
    End Sub

    ''' <summary>
    ''' Takes one frame and saves it. WM_CAP_EDIT_COPY puts the frame on the clipboard, and the
    ''' bitmap is read back and shown. A sound plays if the wave file exists. The frame is then
    ''' scaled into a 200x150 JPEG in the data folder. If the clipboard holds no bitmap, myPhotoName
    ''' stays "", which subCameraClose checks before showing a photo.
    ''' </summary>
    Private Sub Capture_and_Save()

        Dim iData As IDataObject
        ' The countdown and the photo path are reset before capturing, so a failed capture leaves
        ' no path from an earlier photo.
        myCameraTimer = 0
        myPhotoName = ""

        SendMessage(hWnd, WM_CAP_EDIT_COPY, 0, 0)
        ' Capture single frame
        iData = Clipboard.GetDataObject()  ' Get object from clipboard
        If Not iData Is Nothing AndAlso iData.GetDataPresent(GetType(System.Drawing.Bitmap)) Then ' is object bitmap type
            Dim result As Image = iData.GetData(GetType(System.Drawing.Bitmap))
            picCapture.Image = result
            If System.IO.File.Exists(strAppPath & "\se-033.wav") Then
                My.Computer.Audio.Play(strAppPath & "\se-033.wav")
            End If

            ' Every frame is stretched to a fixed 200x150 (4:3) thumbnail, whatever the camera
            ' resolution, to keep uploads small.
            Dim bmp As New Bitmap(200, 150)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.DrawImage(result, 0, 0, 200, 150)

            ' The name is the computer name followed by two-digit month, day, hour, minute and
            ' second; two captures in the same second get the same name, and FileMode.Create then
            ' overwrites the first file.
            myPhotoFileName = My.Computer.Name & Now.ToString("MMddHHmmss") & ".jpg"
            myPhotoName = strAppPath & "\data\" & myPhotoFileName
            Dim fsSave As New System.IO.FileStream(myPhotoName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            bmp.Save(fsSave, System.Drawing.Imaging.ImageFormat.Jpeg)
            fsSave.Close()

            g.Dispose()
            bmp.Dispose()
            ' The picture box lets go of the image before result is disposed, so it never paints a
            ' disposed bitmap.
            picCapture.Image = Nothing
            result.Dispose()

        End If
    End Sub

    Private Sub btnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        '　Webページ表示画面の場合入力したURLをbrowserに送って入る
        WebBrowser1.Focus()
        ' SendKeys goes to whichever window has focus, so the Focus call above must come first.
        My.Computer.Keyboard.SendKeys("{ENTER}")    '表示をクリック
        If myMode = "RM" Then
            '受信したmailにあるURLを呼び出して表示
            subMailToWebPage()


        End If

    End Sub

    '矢印ボタン表示
    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        ' The left and right buttons move through the page history of WebBrowser1.
        WebBrowser1.GoBack()
    End Sub
    Private Sub btnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        WebBrowser1.GoForward()
    End Sub
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        ' Tab and Shift+Tab, sent after focusing the browser, step forward and back through the
        ' links and fields of the page.
        WebBrowser1.Focus()
        My.Computer.Keyboard.SendKeys("{TAB}")

    End Sub
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        WebBrowser1.Focus()
        My.Computer.Keyboard.SendKeys("+{TAB}")
        ' In received-mail mode the up button also deletes the selected mail, because lblButtonUp
        ' is labelled as delete there.
        If myMode = "RM" Then
            subMailDelete()
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the top menu buttons after Form1_PreviewKeyDown has finished routing a key.
    ''' </summary>
    Private Sub myBtnEnabledTrue()
        btnPower.Enabled = True
        btnNet.Enabled = True
        btnMail.Enabled = True
        CheckBox1.Enabled = True
    End Sub
    ''' <summary>
    ''' Disables the top menu buttons while a key is being routed.
    ''' </summary>
    Private Sub myBtnEnabledFalse()
        btnPower.Enabled = False
        btnNet.Enabled = False
        btnMail.Enabled = False
        CheckBox1.Enabled = False

    End Sub

    ''' <summary>
    ''' Turns the arrow keys into browser actions: Left and Right move through history, while Up and
    ''' Down step through the page with Shift+Tab and Tab. Setting IsInputKey marks these keys as
    ''' input for the control rather than focus-navigation keys. The menu buttons are disabled for
    ''' the whole handler and re-enabled at the end whatever the key.
    ''' </summary>
    Private Sub Form1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown, btnLeft.PreviewKeyDown, btnRight.PreviewKeyDown, btnUp.PreviewKeyDown, btnDown.PreviewKeyDown, btnEnter.PreviewKeyDown, btnMail.PreviewKeyDown
        '上のメニューボタンを使用禁止にする
        myBtnEnabledFalse()

        Select Case e.KeyCode
            Case Keys.Left
                e.IsInputKey = True
                btnLeft.Focus()
                WebBrowser1.GoBack()
            Case Keys.Right
                e.IsInputKey = True
                btnRight.Focus()
                WebBrowser1.GoForward()
            Case Keys.Up
                e.IsInputKey = True
                WebBrowser1.Focus()
                My.Computer.Keyboard.SendKeys("+{TAB}")
            Case Keys.Down
                e.IsInputKey = True
                WebBrowser1.Focus()
                My.Computer.Keyboard.SendKeys("{TAB}")
            Case Keys.Tab
                ' ソースがタブキー押下の時にIsInputKeyプロパティをTrueにする。
                e.IsInputKey = True
        End Select
        myBtnEnabledTrue()
    End Sub

    ''' <summary>
    ''' Sets up the session. It resets counters and starts in web mode "W", and makes the window
    ''' borderless with yellow as its transparent colour. It loads the home page from url.txt and
    ''' derives the webmail addresses from it. It empties the local send and receive logs and the
    ''' photo folder, then lists up to ten capture drivers.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myReceiveMax = 0
        mySendMax = 0
        myCameraTimer = 0
        myCameraFlag = False

        lblURL.Visible = False
        txtURL.Visible = False
        btnURL.Visible = False
        lblMailSend.Visible = False
        myMode = "W"        'ウェブページ表示

        ' Any pixel painted exactly in the back colour becomes see-through, so the yellow parts of
        ' the form's design shape the window.
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.BackColor = Color.Yellow
        Me.TransparencyKey = Me.BackColor

        Panel1.Visible = False
        ' アプリケーションのパスを設定する

        myAppPath = System.IO.Path.GetDirectoryName( _
        System.Reflection.Assembly.GetExecutingAssembly.Location)


        ' Only the first line of url.txt is used, trimmed of spaces; if the file is missing the
        ' StreamReader throws and Load stops here.
        Dim sr As New System.IO.StreamReader(myAppPath & "\url.txt", _
            System.Text.Encoding.Default)

        txtURL.Text = Trim(sr.ReadLine)
        sr.Close()
        sr.Dispose()
        '最初のwebページを表示させておく
        Me.WebBrowser1.Navigate(txtURL.Text)

        If txtURL.Text.IndexOf(".php") > 1 Then
            myMailURL = txtURL.Text.Replace("/index.php", "/webmail/webmail.php")
            myPhotoBaseURL = txtURL.Text.Replace("/index.php", "/webmail/data/")
            ' Timer2 then resubmits the hidden webmail form every 30 seconds to check for new
            ' mail.
            Timer2.Interval = 30000
            Timer2.Start()
        ElseIf txtURL.Text.IndexOf(".asp") > 1 Then
            myMailURL = txtURL.Text.Replace("/index.asp", "/webmail/webmail.asp")
            myPhotoBaseURL = txtURL.Text.Replace("/index.asp", "/webmail/data/")
            Timer2.Interval = 30000
            Timer2.Start()
        End If
        '隠しブラウザでwebmailを表示させておく
        Me.WebBrowser2.Navigate(myMailURL)

        '前の時の内容を削除
        ComboBoxMail.Items.Clear()
        ' Opening with append False truncates both log files, so the sent and received lists start
        ' empty every session.
        Dim swDelete As New System.IO.StreamWriter(myAppPath & "\MailSendList.txt", False, System.Text.Encoding.Default)
        swDelete.Write("")
        swDelete.Close()
        swDelete.Dispose()
        Dim sw As New System.IO.StreamWriter(myAppPath & "\MailReceiveList.txt", False, System.Text.Encoding.Default)
        sw.Write("")
        sw.Close()
        sw.Dispose()
        '写真保存用ディレクトリ
        Try
            ' The photo folder and everything in it are deleted; the empty Catch covers the case
            ' where the folder does not exist yet, and CreateDirectory then recreates it.
            System.IO.Directory.Delete(myAppPath & "\data", True)
        Catch
        End Try
        System.IO.Directory.CreateDirectory(myAppPath & "\data")

        btnEnter.Focus()
        ' strAppPath holds the same directory as myAppPath; the photo code uses strAppPath and the
        ' mail code uses myAppPath.
        strAppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        '//////////////////////////////////////////////////////////////////
        ' Load available capture devices
        '/////////////////////////////////////////////////////////////////
        Dim strName As String = Space(80)
        ' Both buffers are 80 characters, matching the 80 passed as cbName and cbVer, so the
        ' driver cannot write past them.
        Dim strVer As String = Space(80)
        Dim bReturn As Boolean
        Dim i As Integer
        ' Loop thru all drivers
        For i = 0 To 9
            ' Get the driver name/version
            bReturn = capGetDriverDescriptionA(i, strName, 80, strVer, 80)
            ' Only indexes 0 through 9 are probed, and only drivers that report success are added
            ' to the combo.
            If bReturn Then
                ' Add driver name to combo
                cboDevice.Items.Add(strName.Trim)
            End If
        Next
        '///////////////////////////////////////////////////////////////////////////
        ' PictureBox to display captured pictures
        '/////////////////////////////////////////////////////////////////////
        picCapture.SizeMode = PictureBoxSizeMode.StretchImage
        myPhotoName = ""



        ' Sets Japanese kana input as the default input mode for the form.
        Me.ImeMode = Windows.Forms.ImeMode.Hiragana

    End Sub

    ''' <summary>
    ''' The checkbox only turns WebBrowser1's scrollbars on or off.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            WebBrowser1.ScrollBarsEnabled = True
        Else
            WebBrowser1.ScrollBarsEnabled = False
        End If

    End Sub

    ''' <summary>
    ''' Only a left-button press is recorded; MouseMove uses this point as the grab offset.
    ''' </summary>
    Private Sub Form1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' マウスの左ボタンが押された位置（フォーム内での位置）を記憶する
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            mousePoint = New Point(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Moving by the difference between the current point and the press point keeps the grab point
    ''' under the cursor. For example, a press at (10,20) followed by a move to (15,18) moves the
    ''' form 5 right and 2 up.
    ''' </summary>
    Private Sub Form1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ' MouseEvent.MouseButtonsはByte型なので、
        ' ビット演算の対象になるMouseEventArgs.Buttonプロパティを調べる
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

            ' 現在のマウス位置（フォーム内での位置）を取得し、
            ' マウスの移動量を求める
            Me.Left += e.X - mousePoint.X
            Me.Top += e.Y - mousePoint.Y

        End If

    End Sub
    ''' <summary>
    ''' Closing the main form ends the application.
    ''' </summary>
    Private Sub btnPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPower.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles both btnNet and the right label, labelled back in the mail screens, and moves one
    ''' step in the mode cycle. M goes to W, W opens URL entry (W2), and W2 loads the typed URL and
    ''' returns to W. C stops the camera and returns to composing. RM, SM and NM return to the mail
    ''' menu.
    ''' </summary>
    Private Sub btnNet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNet.Click, lblButtonRight.Click
        lblButtonUp.Visible = False
        lblButtonCenter.Visible = False
        myCameraFlag = False

        If myMode = "M" Then
            'myMode = Mの時 ->ブラウザからの表示へ変更
            'メールはそのままonmemory
            Panel1.Visible = False
            lblURL.Visible = False
            txtURL.Visible = False
            btnURL.Visible = False
            WebBrowser1.Visible = True
            myMode = "W"
        ElseIf myMode = "W" Then    'ウェブページ表示->ウェブページ入力（非表示に）
            lblURL.Visible = True
            txtURL.Visible = True
            btnURL.Visible = True
            WebBrowser1.Visible = False
            myMode = "W2"
        ElseIf myMode = "W2" Then    '入力してbrowserをネット表示
            lblURL.Visible = False
            txtURL.Visible = False
            btnURL.Visible = False
            WebBrowser1.Visible = True
            WebBrowser1.Navigate(txtURL.Text)
            myMode = "W"
        ElseIf myMode = "C" Then    'write mail から camara
            ' The frame timer is stopped before the capture window is destroyed, so Timer4 does
            ' not copy from a window that no longer exists.
            Timer4.Stop()
            pnlCamera.Visible = False
            lblButtonLeft.Visible = True
            lblButtonUp.Visible = True      'カメラは起動していない
            lblButtonUp.Text = "カメラ"
            StopPreviewWindow()
            ' Leaving the camera this way takes no photo, and the mode returns to composing.
            myMode = "NM"
        ElseIf myMode = "RM" Or myMode = "SM" Or myMode = "NM" Then
            picMail.Visible = False
            'myMode = RM などの時->メールフォームの終了
            myMode = "M"
            ' The mail menu is rebuilt from scratch, and its three fixed items are read by
            ' ListBox1_SelectedIndexChanged in mode M.
            DisplayMailManu()
        End If
    End Sub

    ''' <summary>
    ''' Handles both btnMail and the left label. From the web views it opens the mail menu. In RM it
    ''' builds a reply, and in SM it reloads a sent mail for resending. In NM it sends the draft and
    ''' returns to the menu.
    ''' </summary>
    Private Sub btnMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMail.Click, lblButtonLeft.Click
        lblButtonUp.Visible = False
        lblButtonCenter.Visible = False

        Select Case myMode
            Case "W"            'ウェブ表示 ->メール表示へ変更
                myMode = "M"
                picMail.Visible = False
                DisplayMailManu()
            Case "W2"
                myMode = "M"
                picMail.Visible = False
                DisplayMailManu()
            Case "RM"               '受信メール ->送信する
                'アドレスがなければ無視
                If lblMailAddress.Text.Length = 0 Then Exit Sub
                'メールがなければ無視
                If ListBox1.Items.Count <= 0 Then Exit Sub
                ' With no selection the first (newest) mail is used.
                If ListBox1.SelectedIndex < 0 Then ListBox1.SelectedIndex = 0

                '相手
                Me.ComboBoxMail.Text = lblMailAddress.Text.Substring(4, lblMailAddress.Text.Length - 4)
                '題名
                Me.txtNewSubject.Text = "Re:" & ListBox1.SelectedItem.ToString().Substring(ListBox1.SelectedItem.ToString().IndexOf(":") + 1, ListBox1.SelectedItem.ToString().Length - ListBox1.SelectedItem.ToString().IndexOf(":") - 1)
                myMode = "NM"

                ' The label body has already had its {photo} markup cut off, so a reply quotes
                ' only the text.
                txtNewBody.Text = lblMailBody.Text
                DisplayNewMail()
                txtNewBody.Focus()
            Case "SM"               '送信メールなら送信メールを再送信
                'アドレスがなければ無視
                If lblMailAddress.Text.Length = 0 Then Exit Sub
                'メールがなければ無視
                If ListBox1.Items.Count <= 0 Then Exit Sub
                If ListBox1.SelectedIndex < 0 Then ListBox1.SelectedIndex = 0

                '宛先
                Me.ComboBoxMail.Text = lblMailAddress.Text.Substring(3, lblMailAddress.Text.Length - 3)
                '題名
                Me.txtNewSubject.Text = ListBox1.SelectedItem.ToString().Substring(ListBox1.SelectedItem.ToString().IndexOf(":") + 1, ListBox1.SelectedItem.ToString().Length - ListBox1.SelectedItem.ToString().IndexOf(":") - 1)
                '本文 
                txtNewBody.Text = lblMailBody.Text
                myMode = "NM"
                DisplayNewMail()
                txtNewBody.Focus()
            Case "NM"               '新規メール編集中なら送信へ
                ' Sending happens before the menu is shown, so a failed send throws before the
                ' mode changes.
                subSendMail()
                myMode = "M"
                picMail.Visible = False
                DisplayMailManu()
        End Select

    End Sub
    ''' <summary>
    ''' Loads the typed URL but leaves myMode at W2, so the next btnNet press runs the W2 branch,
    ''' which loads the URL again and returns to W.
    ''' </summary>
    Private Sub btnURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnURL.Click
        'WebURLが表示された際の画面を OK

        lblURL.Visible = False
        txtURL.Visible = False
        btnURL.Visible = False
        WebBrowser1.Visible = True
        WebBrowser1.Navigate(txtURL.Text)

    End Sub

    ''' <summary>
    ''' Sends a mail through the hidden webmail page. It writes sender, recipient, subject and body
    ''' into the form fields and submits. When a photo is attached, the body carries a
    ''' {photo}name{/photo} tag, and the file is uploaded to the server's upload page. The mail is
    ''' then logged to MailSendList.txt, and the sending notice shows for two seconds.
    ''' </summary>
    Private Sub subSendMail()
        Dim strPhotoName As String


        ' An empty recipient sends nothing and logs nothing.
        If ComboBoxMail.Text = "" Then Exit Sub

        lblMailSend.Visible = True
        Dim doc As HtmlDocument
        Dim heFrom, heTo, heSubject, heBody As HtmlElement
        '''' Documentの取得
        doc = WebBrowser2.Document
        '' 各項目をWebMailのフォームに書き込み
        heFrom = doc.All("MailFrom")
        ' The sender field always carries the computer name, never a user address.
        heFrom.InnerText = My.Computer.Name

        heTo = doc.All("MailTo")
        heTo.InnerText = ComboBoxMail.Text

        heSubject = doc.All("MailSubject")
        heSubject.InnerText = txtNewSubject.Text

        heBody = doc.All("MailBody")
        If picMail.Visible And myPhotoName <> "" Then
            ' Replace removes the local folder path, so the tag carries only the file name, such
            ' as "{photo}name.jpg{/photo}", which the reader joins to myPhotoBaseURL.
            heBody.InnerText = txtNewBody.Text & "{photo}" & Replace(myPhotoName, strAppPath & "\data\", "") & "{/photo}"
        Else
            heBody.InnerText = txtNewBody.Text
        End If

        ' The form is submitted before the photo upload; setting the flag to 0 stops Timer2 from
        ' resubmitting until this page has reloaded.
        doc.Forms(0).InvokeMember("submit")
        myWebBrowser2Flag = 0

        ''''前処理　写真アップロード
        If picMail.Visible And myPhotoName <> "" Then
            '正式URLにmail urlで読み替え
            strPhotoName = myMailURL.Replace("/webmail.asp", "/upload.asp")
            If myMailURL.IndexOf(".php") > 1 Then
                strPhotoName = myMailURL.Replace("/webmail.php", "/upload.php")
            End If
            ' Shows the progress UI, waits up to 60000 ms, and does nothing if the user cancels.
            My.Computer.Network.UploadFile(myPhotoName, strPhotoName, "", "", True, 60000, FileIO.UICancelOption.DoNothing)
        End If

        ' lblMailSend was made visible near the top of this method, so logging runs on every send
        ' that passed the recipient check.
        If lblMailSend.Visible = True Then
            '送信中表示の時間
            Timer1.Interval = 2000
            ' Timer1_Tick hides the notice after this two-second interval and stops itself.
            Timer1.Start()
            '送信メールの記録
            Dim swSend As New System.IO.StreamWriter(myAppPath & "\MailSendList.txt", True, System.Text.Encoding.Default)
            If picMail.Visible Then
                ' Each record is recipient#c#date#c#subject#c#body followed by the literal marker
                ' {CrLf}, not a real line break, so multi-line bodies stay in one record that
                ' DisplaySendMail can split.
                swSend.Write(ComboBoxMail.Text & "#c#" & Now() & "#c#" & txtNewSubject.Text & "#c#" & txtNewBody.Text & "{photo}" & _
                Replace(myPhotoName, strAppPath & "\data\", "") & _
                "{/photo}{CrLf}")
            Else
                swSend.Write(ComboBoxMail.Text & "#c#" & Now() & "#c#" & txtNewSubject.Text & "#c#" & txtNewBody.Text & "{CrLf}")
            End If

            swSend.Close()
            swSend.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Shows the mail menu panel with its three fixed entries, for received, sent and new mail, and
    ''' hides the detail and compose controls. ListBox1_SelectedIndexChanged maps the entries to
    ''' indexes 0, 1 and 2.
    ''' </summary>
    Private Sub DisplayMailManu()
        lblMailTitle.BackColor = Color.Aquamarine
        lblURL.Visible = False
        txtURL.Visible = False
        btnURL.Visible = False

        lblNewAddress.Visible = False
        lblNewSubject.Visible = False
        lblNewBody.Visible = False
        ComboBoxMail.Visible = False
        txtNewSubject.Visible = False
        txtNewBody.Visible = False

        lblMailTitle.Text = "メール " & My.Computer.Name

        ListBox1.Visible = True
        lblMailAddress.Visible = False
        lblMailDate.Visible = False
        lblMailBody.Visible = False

        lblButtonLeft.Visible = False
        lblButtonUp.Visible = False
        ' The up label is given the delete caption here but stays hidden until a received mail is
        ' displayed.
        lblButtonUp.Text = "削除"
        lblButtonRight.Text = "もどる"

        Panel1.Visible = True

        '表示
        ListBox1.Items.Clear()
        ListBox1.Items.Add("メール受信Box")
        ListBox1.Items.Add("メール送信Box")
        ListBox1.Items.Add("新規メール作成")
        '表示*****

    End Sub

    ''' <summary>
    ''' Loads MailReceiveList.txt and splits it into records at each {CrLf}. It reverses the order
    ''' so the newest appended record is item 1, then splits each record at #c# into sender, date,
    ''' subject and body. It shows the first record, loading any attached photo from the data folder
    ''' or from the server.
    ''' </summary>
    Private Sub DisplayReceiveMail()
        Dim i, j As Integer
        Dim strPhotoName, strMailString, strPhotoURL As String
        Dim wc As System.Net.WebClient


        lblMailTitle.BackColor = Color.GreenYellow
        lblNewAddress.Visible = False
        lblNewSubject.Visible = False
        lblNewBody.Visible = False
        ComboBoxMail.Visible = False
        txtNewSubject.Visible = False
        txtNewBody.Visible = False

        lblMailTitle.Text = "受信Box " & My.Computer.Name
        ListBox1.Visible = True
        lblMailAddress.Visible = True
        lblMailDate.Visible = True
        lblMailBody.Visible = True

        lblButtonLeft.Text = "返信"
        lblButtonLeft.Visible = True
        lblButtonRight.Text = "もどる"
        Panel1.Visible = True

        '表示
        ListBox1.Items.Clear()


        Dim srMailReceiveList As New System.IO.StreamReader(myAppPath & "\MailReceiveList.txt", _
            System.Text.Encoding.Default)

        strMailString = srMailReceiveList.ReadToEnd()
        srMailReceiveList.Close()
        srMailReceiveList.Dispose()
        i = 0
        ' The loop runs while a marker is found past position 0. Each pass stores the text before
        ' the marker and drops the text up to and including it, and any text after the last marker
        ' is ignored.
        Do While strMailString.IndexOf("{CrLf}") > 0        '改行までを一つの文字列に
            myMailString(i) = strMailString.Substring(0, strMailString.IndexOf("{CrLf}"))
            ' 6 is the length of "{CrLf}".
            strMailString = strMailString.Substring(strMailString.IndexOf("{CrLf}") + 6, strMailString.Length - strMailString.IndexOf("{CrLf}") - 6)
            i = i + 1
        Loop

        ' j is the last record index; with an empty file it is -1, the For loop does not run and
        ' the empty branch below hides the buttons.
        j = i - 1
        For i = 0 To j
            ' Reading from j - i reverses the order. With three records, item 0 takes record 2,
            ' which is the last one appended and so the newest.
            strMailString = myMailString(j - i)
            'さらに#cで文字列を切る
            mySendAddress(i) = strMailString.Substring(0, strMailString.IndexOf("#c#"))
            '項目終了
            strMailString = strMailString.Substring(strMailString.IndexOf("#c#") + 3, strMailString.Length - strMailString.IndexOf("#c#") - 3)
            'さらに#cで文字列を切る
            mySendDate(i) = strMailString.Substring(0, strMailString.IndexOf("#c#"))
            '項目終了
            strMailString = strMailString.Substring(strMailString.IndexOf("#c#") + 3, strMailString.Length - strMailString.IndexOf("#c#") - 3)
            'さらに#cで文字列を切る
            ListBox1.Items.Add((i + 1).ToString & ": " & strMailString.Substring(0, strMailString.IndexOf("#c#")))
            '項目終了
            strMailString = strMailString.Substring(strMailString.IndexOf("#c#") + 3, strMailString.Length - strMailString.IndexOf("#c#") - 3)
            'さらに#cで文字列を切る
            mySendBody(i) = Trim(strMailString.Replace("#c#", ""))

        Next i
        ' Only the newest mail is shown in detail here; other mails are shown when the list
        ' selection changes.
        If j >= 0 Then  '最近の受信を表示
            lblMailAddress.Text = "差出人:" & mySendAddress(0)
            lblMailDate.Text = "日時:" & mySendDate(0)
            lblMailBody.Text = mySendBody(0)
            ' Mid is 1-based, so IndexOf + 1 starts at "{photo}", and the length runs up to
            ' "{/photo}". For "hi{photo}a.jpg{/photo}", Mid(s, 3, 12) gives "{photo}a.jpg", and
            ' the Replace below leaves "a.jpg".
            If lblMailBody.Text.IndexOf("{photo}") >= 0 Then
                wc = New System.Net.WebClient()
                strPhotoName = Mid(lblMailBody.Text, lblMailBody.Text.IndexOf("{photo}") + 1, lblMailBody.Text.IndexOf("{/photo}") - lblMailBody.Text.IndexOf("{photo}"))
                strPhotoName = Replace(strPhotoName, "{photo}", "")
                strPhotoURL = myPhotoBaseURL & strPhotoName
                ' Names that resolve outside the data folder are never read or downloaded. A local
                ' copy is used when one exists. Otherwise the file is downloaded from
                ' myPhotoBaseURL into the data folder, and any failure simply hides the picture.
                If Not IsPhotoNameInDataFolder(strPhotoName) Then
                    picMail.Visible = False
                ElseIf System.IO.File.Exists(myAppPath & "\data\" & strPhotoName) Then
                    myPhotoName = myAppPath & "\data\" & strPhotoName
                    Dim fs As New System.IO.FileStream( _
        myPhotoName, _
        System.IO.FileMode.Open, _
        System.IO.FileAccess.Read)
                    picMail.Image = System.Drawing.Image.FromStream(fs)
                    fs.Close()
                    picMail.Visible = True
                    picMail.Left = Panel1.Left + 50
                Else
                    Try
                        wc.DownloadFile(strPhotoURL, myAppPath & "\data\" & strPhotoName)
                        myPhotoName = myAppPath & "\data\" & strPhotoName
                        Dim fs As New System.IO.FileStream( _
           myPhotoName, _
           System.IO.FileMode.Open, _
           System.IO.FileAccess.Read)
                        picMail.Image = System.Drawing.Image.FromStream(fs)
                        fs.Close()
                        picMail.Visible = True
                        picMail.Left = Panel1.Left + 50
                    Catch
                        picMail.Visible = False
                    End Try
                End If

                ' The body is cut at the opening photo tag, so only the text before it is
                ' displayed.
                lblMailBody.Text = Strings.Left(lblMailBody.Text, lblMailBody.Text.IndexOf("{photo}"))
            Else
                picMail.Visible = False
            End If
            ' The delete label is given the same height and bold font size as the left label so
            ' the two buttons match.
            lblButtonUp.Visible = True
            lblButtonUp.Height = lblButtonLeft.Height
            lblButtonUp.Font = New Font(lblButtonUp.Font.Name, lblButtonLeft.Font.Size, FontStyle.Bold)
            ListBox1.Focus()
        Else
            ' With no mail there is nothing to reply to or delete, so both labels are hidden.
            lblButtonLeft.Visible = False
            lblButtonUp.Visible = False
        End If
        '表示＊＊＊
    End Sub

    '受信したメールのレイアウト
    '[MailAddress]:[MailBody]    'ウェッブメールに記入
    'メールを出した日が常に最後になる。

    '上記を読み込んでここに表示


    Private Sub DisplaySendMail()
        ' Works like DisplayReceiveMail but reads MailSendList.txt, prefixes the address as
        ' recipient, and labels the left button for re-editing; it leaves the up label as it was.
        Dim i, j As Integer
        Dim strPhotoName, strMailString, strPhotoURL As String
        Dim wc As System.Net.WebClient


        lblMailTitle.BackColor = Color.LightSkyBlue
        lblNewAddress.Visible = False
        lblNewSubject.Visible = False
        lblNewBody.Visible = False
        ComboBoxMail.Visible = False
        txtNewSubject.Visible = False
        txtNewBody.Visible = False


        lblMailTitle.Text = "送信Box " & My.Computer.Name
        ListBox1.Visible = True
        lblMailAddress.Visible = True
        lblMailDate.Visible = True
        lblMailBody.Visible = True

        lblButtonLeft.Text = "再編集"
        lblButtonLeft.Visible = True
        lblButtonRight.Text = "もどる"
        Panel1.Visible = True

        '表示
        ListBox1.Items.Clear()

        Dim srMailSendList As New System.IO.StreamReader(myAppPath & "\MailSendList.txt", _
            System.Text.Encoding.Default)

        strMailString = srMailSendList.ReadToEnd()
        srMailSendList.Close()
        srMailSendList.Dispose()
        i = 0
        ' Splits the sent log at each {CrLf} marker; text after the last marker is ignored.
        Do While strMailString.IndexOf("{CrLf}") > 0        '改行までを一つの文字列に
            myMailString(i) = strMailString.Substring(0, strMailString.IndexOf("{CrLf}"))
            strMailString = strMailString.Substring(strMailString.IndexOf("{CrLf}") + 6, strMailString.Length - strMailString.IndexOf("{CrLf}") - 6)
            i = i + 1
        Loop

        j = i - 1
        For i = 0 To j
            ' Reversed as in the received view, so item 1 is the last mail sent.
            strMailString = myMailString(j - i)
            'さらに#cで文字列を切る
            mySendAddress(i) = strMailString.Substring(0, strMailString.IndexOf("#c#"))
            '項目終了
            strMailString = strMailString.Substring(strMailString.IndexOf("#c#") + 3, strMailString.Length - strMailString.IndexOf("#c#") - 3)
            'さらに#cで文字列を切る
            mySendDate(i) = strMailString.Substring(0, strMailString.IndexOf("#c#"))
            '項目終了
            strMailString = strMailString.Substring(strMailString.IndexOf("#c#") + 3, strMailString.Length - strMailString.IndexOf("#c#") - 3)
            'さらに#cで文字列を切る
            ListBox1.Items.Add((i + 1).ToString & ": " & strMailString.Substring(0, strMailString.IndexOf("#c#")))
            '項目終了
            strMailString = strMailString.Substring(strMailString.IndexOf("#c#") + 3, strMailString.Length - strMailString.IndexOf("#c#") - 3)
            'さらに#cで文字列を切る
            mySendBody(i) = Trim(strMailString.Replace("#c#", ""))

        Next i
        ' Only the most recent sent mail is shown in detail until another item is selected.
        If j >= 0 Then  '最近の送信を表示
            lblMailAddress.Text = "宛先:" & mySendAddress(0)
            lblMailDate.Text = "日時:" & mySendDate(0)
            lblMailBody.Text = mySendBody(0)
            If lblMailBody.Text.IndexOf("{photo}") >= 0 Then
                wc = New System.Net.WebClient()
                ' Extracts the file name between the photo tags the same way as the received view,
                ' for example "a.jpg" from "hi{photo}a.jpg{/photo}".
                strPhotoName = Mid(lblMailBody.Text, lblMailBody.Text.IndexOf("{photo}") + 1, lblMailBody.Text.IndexOf("{/photo}") - lblMailBody.Text.IndexOf("{photo}"))
                strPhotoName = Replace(strPhotoName, "{photo}", "")
                strPhotoURL = myPhotoBaseURL & strPhotoName
                ' The photo is loaded locally when present and downloaded otherwise; paths outside
                ' the data folder and failed downloads leave the picture hidden.
                If Not IsPhotoNameInDataFolder(strPhotoName) Then
                    picMail.Visible = False
                ElseIf System.IO.File.Exists(myAppPath & "\data\" & strPhotoName) Then
                    myPhotoName = myAppPath & "\data\" & strPhotoName
                    Dim fs As New System.IO.FileStream( _
        myPhotoName, _
        System.IO.FileMode.Open, _
        System.IO.FileAccess.Read)
                    picMail.Image = System.Drawing.Image.FromStream(fs)
                    fs.Close()
                    picMail.Visible = True
                    picMail.Left = Panel1.Left + 50
                Else
                    Try
                        wc.DownloadFile(strPhotoURL, myAppPath & "\data\" & strPhotoName)
                        myPhotoName = myAppPath & "\data\" & strPhotoName
                        Dim fs As New System.IO.FileStream( _
           myPhotoName, _
           System.IO.FileMode.Open, _
           System.IO.FileAccess.Read)
                        picMail.Image = System.Drawing.Image.FromStream(fs)
                        fs.Close()
                        picMail.Visible = True
                        picMail.Left = Panel1.Left + 50
                    Catch
                        picMail.Visible = False
                    End Try
                End If
                lblMailBody.Text = Strings.Left(lblMailBody.Text, lblMailBody.Text.IndexOf("{photo}"))
            Else
                picMail.Visible = False
            End If
            ListBox1.Focus()
        Else
            lblButtonLeft.Visible = False
        End If
        '表示＊＊＊
    End Sub

    ''' <summary>
    ''' Switches to the compose view. It shows the address, subject and body inputs, labels the
    ''' buttons for camera, send and back, and fills the address combo from the names received from
    ''' the server.
    ''' </summary>
    Private Sub DisplayNewMail()
        '表示
        lblMailTitle.BackColor = Color.LemonChiffon
        lblNewAddress.Visible = True
        lblNewSubject.Visible = True
        lblNewBody.Visible = True
        ComboBoxMail.Visible = True
        txtNewSubject.Visible = True
        txtNewBody.Visible = True

        lblMailTitle.Text = "新規メール作成 " & My.Computer.Name
        ListBox1.Visible = False
        lblMailAddress.Visible = False
        lblMailDate.Visible = False
        lblMailBody.Visible = False

        lblButtonUp.Visible = True

        lblButtonUp.Text = "カメラ"
        lblButtonUp.Height = lblButtonLeft.Height
        lblButtonUp.Font = New Font(lblButtonUp.Font.Name, lblButtonLeft.Font.Size, FontStyle.Bold)
        lblButtonLeft.Text = "送信"
        lblButtonLeft.Visible = True
        lblButtonRight.Text = "もどる"
        Panel1.Visible = True

        Dim i As Integer
        ' The count shown is myMailAddressMax + 1. Before any name list arrives the field is still
        ' 0, so the label shows 1 while the loop below finds only Nothing at index 0 and adds no
        ' entry.
        lblNewAddress.Text = "アドレス (" & (myMailAddressMax + 1).ToString & "名登録)"
        '表示
        ComboBoxMail.Items.Clear()
        For i = 0 To myMailAddressMax
            ' Empty slots are skipped, so the combo contains only names that were actually
            ' received.
            If myMailAddressList(i) IsNot Nothing Then
                ComboBoxMail.Items.Add(myMailAddressList(i))
            End If
        Next i
        '表示＊＊＊
    End Sub

    'Webブラウザをクリア

    Private Sub DisplayWebBrowser()
        ' Hiding the mail panel leaves the web page underneath visible.
        Panel1.Visible = False
    End Sub

    '写真ファイル名がdataフォルダ内を指しているか
    Private Function IsPhotoNameInDataFolder(ByVal fileName As String) As Boolean
        Try
            Dim baseDir As String = System.IO.Path.GetFullPath(myAppPath & "\data\")
            Dim fullPath As String = System.IO.Path.GetFullPath(myAppPath & "\data\" & fileName)
            Return fullPath.Length > baseDir.Length AndAlso fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' In menu mode, picking an entry first resubmits the hidden form so the mail lists are fresh,
    ''' clears any attached photo, and opens the received, sent or compose view. In SM and RM modes
    ''' it shows the selected record from the shared arrays, including any photo.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim strPhotoName, strPhotoURL As String
        Dim wc As System.Net.WebClient
        Dim doc As HtmlDocument
        If myMode = "M" Then

            ' Clearing or changing the list can raise this event with no selected item; those
            ' calls return here.
            If ListBox1.SelectedItem = Nothing Then Exit Sub

            doc = WebBrowser2.Document
            ' Submitting here forces an immediate mail check; setting the flag to 0 blocks Timer2
            ' until the reload completes.
            doc.Forms(0).InvokeMember("submit")
            myWebBrowser2Flag = 0

            myPhotoName = ""
            myPhotoFileName = ""

            ' Indexes 0, 1 and 2 match the order of the entries added by DisplayMailManu.
            Select Case ListBox1.SelectedIndex
                Case 0  '受信メールを閲覧

                    lblButtonUp.Text = "削除"
                    lblButtonUp.Visible = True
                    lblButtonCenter.Text = "表示"
                    DisplayReceiveMail()
                    txtNewSubject.Focus()
                    ' The mode is set after the view is built.
                    myMode = "RM"
                Case 1  '送信メールを閲覧
                    lblButtonCenter.Text = "表示"
                    DisplaySendMail()
                    txtNewSubject.Focus()
                    myMode = "SM"
                Case 2       'ウェブメールを作成
                    ' A new mail starts with an empty recipient, subject and body; a reply or
                    ' resend instead fills these in btnMail_Click.
                    ComboBoxMail.Text = ""
                    txtNewSubject.Text = ""
                    txtNewBody.Text = ""
                    DisplayNewMail()
                    myMode = "NM"
            End Select

        ElseIf myMode = "SM" Then
            '送信メールの場合
            If ListBox1.SelectedItem = Nothing Then Exit Sub
            ' The center label is hidden in the sent view, because it is only used to open
            ' addresses from received mail.
            lblButtonCenter.Visible = False

            ' The selected index matches the array index because the display code filled both from
            ' the same loop.
            lblMailAddress.Text = "宛先:" & mySendAddress(ListBox1.SelectedIndex)
            lblMailDate.Text = "日時:" & mySendDate(ListBox1.SelectedIndex)
            lblMailBody.Text = mySendBody(ListBox1.SelectedIndex)
            If lblMailBody.Text.IndexOf("{photo}") >= 0 Then
                wc = New System.Net.WebClient()
                strPhotoName = Mid(lblMailBody.Text, lblMailBody.Text.IndexOf("{photo}") + 1, lblMailBody.Text.IndexOf("{/photo}") - lblMailBody.Text.IndexOf("{photo}"))
                strPhotoName = Replace(strPhotoName, "{photo}", "")
                strPhotoURL = myPhotoBaseURL & strPhotoName
                ' Uses the same photo rules as the display methods: paths must stay in the data
                ' folder, a local file is tried first, then a download, and any failure hides the
                ' picture.
                If Not IsPhotoNameInDataFolder(strPhotoName) Then
                    picMail.Visible = False
                ElseIf System.IO.File.Exists(myAppPath & "\data\" & strPhotoName) Then
                    myPhotoName = myAppPath & "\data\" & strPhotoName
                    Dim fs As New System.IO.FileStream( _
        myPhotoName, _
        System.IO.FileMode.Open, _
        System.IO.FileAccess.Read)
                    picMail.Image = System.Drawing.Image.FromStream(fs)
                    fs.Close()
                    picMail.Visible = True
                    picMail.Left = Panel1.Left + 50
                Else
                    Try
                        wc.DownloadFile(strPhotoURL, myAppPath & "\data\" & strPhotoName)
                        myPhotoName = myAppPath & "\data\" & strPhotoName
                        Dim fs As New System.IO.FileStream( _
           myPhotoName, _
           System.IO.FileMode.Open, _
           System.IO.FileAccess.Read)
                        picMail.Image = System.Drawing.Image.FromStream(fs)
                        fs.Close()
                        picMail.Visible = True
                        picMail.Left = Panel1.Left + 50
                    Catch
                        picMail.Visible = False
                    End Try
                End If
                lblMailBody.Text = Strings.Left(lblMailBody.Text, lblMailBody.Text.IndexOf("{photo}"))
            Else
                picMail.Visible = False
                lblMailBody.Text = mySendBody(ListBox1.SelectedIndex)
            End If
        ElseIf myMode = "RM" Then
            '受信メールの場合
            If ListBox1.SelectedItem = Nothing Then Exit Sub
            ' The received view uses the sender prefix, which btnMail_Click later strips with
            ' Substring(4).
            lblMailAddress.Text = "差出人:" & mySendAddress(ListBox1.SelectedIndex)
            lblMailDate.Text = "日時:" & mySendDate(ListBox1.SelectedIndex)
            lblMailBody.Text = mySendBody(ListBox1.SelectedIndex)
            If lblMailBody.Text.IndexOf("{photo}") >= 0 Then
                wc = New System.Net.WebClient()
                strPhotoName = Mid(lblMailBody.Text, lblMailBody.Text.IndexOf("{photo}") + 1, lblMailBody.Text.IndexOf("{/photo}") - lblMailBody.Text.IndexOf("{photo}"))
                strPhotoName = Replace(strPhotoName, "{photo}", "")
                strPhotoURL = myPhotoBaseURL & strPhotoName
                ' Uses the same path check, local lookup and download fallback as the other photo
                ' blocks.
                If Not IsPhotoNameInDataFolder(strPhotoName) Then
                    picMail.Visible = False
                ElseIf System.IO.File.Exists(myAppPath & "\data\" & strPhotoName) Then
                    myPhotoName = myAppPath & "\data\" & strPhotoName
                    Dim fs As New System.IO.FileStream( _
        myPhotoName, _
        System.IO.FileMode.Open, _
        System.IO.FileAccess.Read)
                    picMail.Image = System.Drawing.Image.FromStream(fs)
                    fs.Close()
                    picMail.Visible = True
                    picMail.Left = Panel1.Left + 50
                Else
                    Try
                        wc.DownloadFile(strPhotoURL, myAppPath & "\data\" & strPhotoName)
                        myPhotoName = myAppPath & "\data\" & strPhotoName
                        Dim fs As New System.IO.FileStream( _
           myPhotoName, _
           System.IO.FileMode.Open, _
           System.IO.FileAccess.Read)
                        picMail.Image = System.Drawing.Image.FromStream(fs)
                        fs.Close()
                        picMail.Visible = True
                        picMail.Left = Panel1.Left + 50
                    Catch
                        picMail.Visible = False
                    End Try
                End If
                lblMailBody.Text = Strings.Left(lblMailBody.Text, lblMailBody.Text.IndexOf("{photo}"))
            Else
                picMail.Visible = False
            End If
            lblButtonCenter.Text = "表示"
            lblButtonUp.Text = "削除"

            If lblMailBody.Text.IndexOf("http://") >= 0 Then
                lblButtonCenter.Visible = True
                lblButtonUp.Height = lblButtonCenter.Height
                lblButtonUp.Font = New Font(lblButtonUp.Font.Name, lblButtonCenter.Font.Size, FontStyle.Bold)
            Else
                lblButtonCenter.Visible = False
                lblButtonUp.Height = lblButtonLeft.Height
                lblButtonUp.Font = New Font(lblButtonUp.Font.Name, lblButtonLeft.Font.Size, FontStyle.Bold)
            End If

        End If

    End Sub

    ''' <summary>
    ''' One-shot timer: it hides the sending notice after the interval set by subSendMail and then
    ''' stops itself.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'lblMailSend・　　非表示

        lblMailSend.Visible = False
        Timer1.Stop()

    End Sub


    '読み込み用隠しブラウザの定期読み込み
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        'webmail.phpをアクティブに
        If myWebBrowser2Flag <> 1 Then Exit Sub
        ' Each completed load sets the flag to 1 and each submit resets it to 0, so ticks that
        ' arrive during a slow load are skipped.
        Dim doc As HtmlDocument
        doc = WebBrowser2.Document
        doc.Forms(0).InvokeMember("submit")
        myWebBrowser2Flag = 0

    End Sub

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ' The 8-step cycle moves the form diagonally by myMailFormMoveStep, returns it to rest and
        ' moves it the other way. Even steps offset the form and odd steps restore it; 32 ticks at
        ' 50 ms give four cycles of about 1.6 seconds.
        Select Case myMailFormMove Mod 8
            Case 0
                ' The shared notice label is reused to announce received mail during the shake.
                lblMailSend.Text = "メールを受信しました"
                lblMailSend.Visible = True
                Me.Left = myMailFormX + myMailFormMoveStep
                Me.Top = myMailFormY - myMailFormMoveStep
            Case 1
                Me.Left = myMailFormX
                Me.Top = myMailFormY
            Case 2
                Me.Left = myMailFormX - myMailFormMoveStep
                Me.Top = myMailFormY + myMailFormMoveStep
            Case 3
                Me.Left = myMailFormX
                Me.Top = myMailFormY
            Case 4
                Me.Left = myMailFormX - myMailFormMoveStep
                Me.Top = myMailFormY - myMailFormMoveStep
            Case 5
                Me.Left = myMailFormX
                Me.Top = myMailFormY
            Case 6
                Me.Left = myMailFormX + myMailFormMoveStep
                Me.Top = myMailFormY + myMailFormMoveStep
            Case 7
                Me.Left = myMailFormX
                Me.Top = myMailFormY
        End Select
        myMailFormMove = myMailFormMove + 1
        ' Tick 31 is step 7, which restores the resting position, so the form always stops where
        ' it started; the label text is then set back to the sending text that subSendMail relies
        ' on.
        If myMailFormMove >= 32 Then
            lblMailSend.Visible = False
            lblMailSend.Text = "メール送信中"
            Timer3.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Runs every 500 ms while the camera is open. It copies the live frame to the clipboard, shows
    ''' it in picCapture and updates the remaining-time label. At tick 10 the label shows Int((60 -
    ''' 10) / 2) = 25 seconds. At tick 60, with the camera flag set, it takes the photo through
    ''' subCameraClose.
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        ' Copy the image to the clipboard
        Dim img As Image
        SendMessage(hWnd, WM_CAP_EDIT_COPY, 0, 0)
        ' Retrieve the image from clipboard and convert it to the bitmap.
        img = Clipboard.GetImage()
        If Not img Is Nothing Then
            picCapture.Image = img
        End If
        ' Putting an empty data object on the clipboard discards this tick's frame, so a later
        ' tick only shows an image copied on that tick.
        System.Windows.Forms.Clipboard.SetDataObject(New System.Windows.Forms.DataObject)
        myCameraTimer = myCameraTimer + 1
        ' Ticks 1 to 59 count down; tick 59 already shows Int(1 / 2) = 0 seconds.
        If myCameraTimer <= 59 Then
            lblCamera3.Text = "撮影残り時間" & ChrW(&H3000) & CStr(Int((60 - myCameraTimer) / 2)) & "秒"
        ElseIf (myCameraTimer = 60 And myCameraFlag = True) Then
            myCameraTimer = 0
            lblCamera3.Text = "撮影終了！！"
            subCameraClose()
        End If
    End Sub

    ''' <summary>
    ''' Parses the page the hidden browser has just loaded. It resets the form fields so the next
    ''' submit is only a check, then reads the address names before #WebMailNameEnd#. Each
    ''' #s#-separated mail after that marker is appended to MailReceiveList.txt. The form shakes
    ''' when any mail arrived, and the list is refreshed if it is on screen.
    ''' </summary>
    Private Sub subMailReceive()
        'メール受信後の動作
        'サーバは最新の内容を送信してくる。
        '　送信項目　名前#c#...#WebMailNameEnd#メール#s#メール#s#...

        Dim j As Integer
        ' At most 21 mails, indexes 0 to 20, are taken from one page.
        Dim mailBody(20) As String

        Dim doc As HtmlDocument
        Dim heFrom As HtmlElement
        Dim heTo As HtmlElement
        Dim heSubject As HtmlElement
        Dim heBody As HtmlElement

        doc = WebBrowser2.Document
        heFrom = doc.All("MailFrom")
        ' A page without the MailFrom field is not the webmail form, so nothing is parsed or
        ' changed.
        If heFrom Is Nothing Then Exit Sub
        ' Only the sender is filled in; the other fields are blanked so that Timer2's next submit
        ' carries no mail content.
        heFrom.InnerText = My.Computer.Name
        heTo = doc.All("MailTo")
        heTo.InnerText = ""
        heSubject = doc.All("MailSubject")
        heSubject.InnerText = ""
        heBody = doc.All("MailBody")
        heBody.InnerText = ""

        Dim strMailReceive As String = WebBrowser2.Document.Body.InnerText
        'name#WebMailNameEnd#list#WebMailListEnd#list2
        strMailReceive = strMailReceive.Substring(0, strMailReceive.IndexOf("#WebMailNameEnd#"))
        'account#c#list  
        j = 0
        ' Each name ends with #c#. For "a#c#b#c#" the list gets "a" and "b", and myMailAddressMax
        ' becomes 1; text after the last #c# is ignored.
        Do While strMailReceive.IndexOf("#c#") > 0        '区切りまでを一つの文字列に
            myMailAddressList(j) = strMailReceive.Substring(0, strMailReceive.IndexOf("#c#"))
            strMailReceive = strMailReceive.Substring(strMailReceive.IndexOf("#c#") + 3)
            j += 1
        Loop
        myMailAddressMax = j - 1

        strMailReceive = WebBrowser2.Document.Body.InnerText
        ' The substring starts at the marker itself, so both marker strings are removed next and
        ' only the mail list remains.
        strMailReceive = strMailReceive.Substring(strMailReceive.IndexOf("#WebMailNameEnd#"))
        strMailReceive = strMailReceive.Replace("#WebMailNameEnd#", "")
        strMailReceive = strMailReceive.Replace("#WebMailListEnd#", "")
        j = 0
        ' Each mail ends with #s#; text after the last separator is ignored. Mails are stored
        ' unchanged and later split at #c# by DisplayReceiveMail.
        Do While strMailReceive.IndexOf("#s#") > 0        '区切りまでを一つの文字列に
            mailBody(j) = strMailReceive.Substring(0, strMailReceive.IndexOf("#s#"))
            strMailReceive = strMailReceive.Substring(strMailReceive.IndexOf("#s#") + 3)
            j += 1
        Loop
        j = j - 1

        For i As Integer = 0 To j
            ' The file is opened in append mode for each mail, so new mails are added after the
            ' existing ones, which DisplayReceiveMail reads as newest.
            Dim sw As New System.IO.StreamWriter(myAppPath & "\MailReceiveList.txt", True, System.Text.Encoding.Default)
            sw.Write(mailBody(i) & "{CrLf}")
            sw.Close()
            sw.Dispose()
        Next
        ' The shake starts from the current position, with a 10-pixel step and a 50 ms tick, only
        ' when at least one mail was parsed.
        If j >= 0 Then
            'メールが来たらフォームを揺らして通知
            myMailFormX = Me.Left
            myMailFormY = Me.Top
            myMailFormMoveStep = 10
            myMailFormMove = 0
            Timer3.Interval = 50
            Timer3.Start()
        End If
        ' The received list is redrawn only while it is on screen; other views read the file the
        ' next time they open.
        If myMode = "RM" Then
            DisplayReceiveMail()
        End If
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' When the loaded page's address contains this text after position 1, the app leaves the
        ' browser and opens the compose view with a fixed recipient, subject and body.
        If InStr(WebBrowser1.Url.ToString(), "send_spam_mail") > 1 Then
            lblButtonUp.Visible = False
            lblButtonCenter.Visible = False

            lblMailTitle.BackColor = Color.Aquamarine
            lblURL.Visible = False
            txtURL.Visible = False
            btnURL.Visible = False


            lblNewAddress.Visible = False
            lblNewSubject.Visible = False
            lblNewBody.Visible = False
            ComboBoxMail.Visible = False
            txtNewSubject.Visible = False
            txtNewBody.Visible = False
            lblMailTitle.Text = "メール " & My.Computer.Name
            ListBox1.Visible = True
            lblMailAddress.Visible = False
            lblMailDate.Visible = False
            lblMailBody.Visible = False
            lblButtonLeft.Visible = False
            lblButtonUp.Visible = False
            lblButtonUp.Text = "削除"
            lblButtonRight.Text = "もどる"
            Panel1.Visible = True
            ComboBoxMail.Text = "spam_Mail"
            txtNewSubject.Text = "登録します"
            txtNewBody.Text = "メールを送ります"
            myMode = "NM"
            DisplayNewMail()
            txtNewBody.Focus()
        End If
    End Sub
    Private Sub WebBrowser2_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        ' The page is parsed before the flag is set, so Timer2 cannot submit again while parsing
        ' is still in progress.
        subMailReceive()
        myWebBrowser2Flag = 1
    End Sub

    ''' <summary>
    ''' In compose mode it opens the camera on driver 0, starts the 500 ms frame timer and enters
    ''' mode C. In mode C it takes the photo. In every other mode it deletes the selected received
    ''' mail and redraws the list.
    ''' </summary>
    Private Sub lblButtonUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblButtonUp.Click
        If myMode = "NM" Then
            'カメラ動作開始
            myCameraTimer = 0
            myCameraFlag = True
            picMail.Visible = False
            pnlCamera.Visible = True
            pnlCamera.Left = Panel1.Left + 4

            ' Any earlier capture window is released before the camera preview is created in
            ' picVideo.
            StopPreviewWindow()
            iVideoSource = 0
            PreviewVideo(picVideo)

            ' 500 ms per tick, so Timer4's 60-tick limit amounts to 30 seconds.
            Timer4.Interval = 500
            Timer4.Start()
            lblButtonUp.Text = "撮影"
            lblButtonUp.Height = lblButtonLeft.Height
            lblButtonLeft.Visible = False
            lblButtonCenter.Visible = False
            myMode = "C"

        ElseIf myMode = "C" Then            'カメラ内メニュー　から撮影
            subCameraClose()
        Else    '受信メールを削除する
            subMailDelete()
            DisplayReceiveMail()
        End If
    End Sub

    ''' <summary>
    ''' Finishes camera mode. It stops the frame timer and saves a frame, then shows the saved photo
    ''' in picMail when one was written. The center label becomes "写真削除", which
    ''' lblButtonCenter_Click uses in NM to drop the photo. The capture window is closed last
    ''' because Capture_and_Save copies from it.
    ''' </summary>
    Private Sub subCameraClose()
        Timer4.Stop()
        myCameraTimer = 0
        myCameraFlag = False

        pnlCamera.Visible = False
        Capture_and_Save()
        ' An empty myPhotoName means the clipboard held no bitmap, so no picture is attached.
        If myPhotoName <> "" Then
            picMail.Visible = True
            picMail.Left = Panel1.Left + 50
            Dim fs As New System.IO.FileStream( _
                myPhotoName, _
                System.IO.FileMode.Open, _
                System.IO.FileAccess.Read)
            picMail.Image = System.Drawing.Image.FromStream(fs)
            fs.Close()
        End If

        lblButtonLeft.Visible = True
        lblButtonUp.Text = "カメラ"
        lblButtonUp.Font = lblButtonLeft.Font
        lblButtonCenter.Visible = False
        lblButtonUp.Font = lblButtonCenter.Font
        lblButtonUp.Height = lblButtonCenter.Height
        lblButtonCenter.Text = "写真削除"
        lblButtonCenter.Visible = True
        myMode = "NM"

        StopPreviewWindow()
    End Sub

    ''' <summary>
    ''' Deletes the selected mail from the shared arrays and the list, then rewrites
    ''' MailReceiveList.txt from the remaining items. They are written from the highest index down,
    ''' so the newest item (index 0) is written last, keeping the file's oldest-first order that
    ''' DisplayReceiveMail reverses.
    ''' </summary>
    Private Sub subMailDelete()
        Dim i As Integer
        If ListBox1.Items.Count <= 0 Then Exit Sub
        ' With no selection the first (newest) item is the one deleted.
        If ListBox1.SelectedIndex < 0 Then ListBox1.SelectedIndex = 0


        lblMailBody.Text = ""

        mySendAddress(ListBox1.Items.Count) = ""
        mySendDate(ListBox1.Items.Count) = ""
        mySendBody(ListBox1.Items.Count) = ""
        ' Entries after the selection shift down one place. With items 0 to 3 and item 1 deleted,
        ' slot 1 takes item 2 and slot 2 takes item 3, and the list then holds three items.
        For i = ListBox1.SelectedIndex To ListBox1.Items.Count - 2
            mySendAddress(i) = mySendAddress(i + 1)
            mySendDate(i) = mySendDate(i + 1)
            mySendBody(i) = mySendBody(i + 1)
        Next
        i = ListBox1.SelectedIndex

        ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)

        ' Opening with append False empties the file before the remaining records are written
        ' back.
        Dim swDelete As New System.IO.StreamWriter(myAppPath & "\MailReceiveList.txt", False, System.Text.Encoding.Default)
        swDelete.Write("")
        swDelete.Close()
        swDelete.Dispose()

        Dim sw As New System.IO.StreamWriter(myAppPath & "\MailReceiveList.txt", True, System.Text.Encoding.Default)
        For i = ListBox1.Items.Count - 1 To 0 Step -1
            Dim strSubject As String = ListBox1.Items.Item(i).ToString
            ' The subject is recovered from the list text after the first colon and its following
            ' space, so "2: Hello" gives "Hello".
            strSubject = strSubject.Substring(strSubject.IndexOf(":") + 2)
            sw.Write(mySendAddress(i) & "#c#" & mySendDate(i) & "#c#" & _
                strSubject & "#c#" & mySendBody(i) & "{CrLf}")
        Next
        sw.Close()
        sw.Dispose()
    End Sub


    ''' <summary>
    ''' While composing, the center label removes the attached photo by clearing myPhotoName, so
    ''' subSendMail adds no tag and uploads no file; in other modes it opens the address in the mail
    ''' body.
    ''' </summary>
    Private Sub lblButtonCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblButtonCenter.Click
        '表示
        If myMode = "NM" Then
            myPhotoName = ""
            lblButtonUp.Height = lblButtonLeft.Height
            lblButtonUp.Font = lblButtonLeft.Font
            lblButtonCenter.Visible = False
            picMail.Visible = False
        Else
            subMailToWebPage()
        End If
    End Sub

    Private Sub subMailToWebPage()
        Dim i, j, iURLStart, iCharCode As Integer
        Dim strURL As String
        strURL = lblMailBody.Text
        iURLStart = strURL.IndexOf("http://")
        If iURLStart < 0 Then
            Exit Sub
        Else
            j = iURLStart
        End If
        For i = iURLStart + 7 To strURL.Length - 1  '最後のBODY
            iCharCode = Asc(strURL.Substring(i, 1))
            If iCharCode >= &H2D And iCharCode <= &H7E Then
                j = i
            Else

                Exit For
            End If
        Next i
        strURL = strURL.Substring(iURLStart, j - iURLStart + 1)

        Panel1.Visible = False
        picMail.Visible = False
        lblURL.Visible = False
        txtURL.Visible = False
        btnURL.Visible = False
        WebBrowser1.Visible = True
        myMode = "W"            'ウェブページ表示
        ' The mode changes to web display before navigating, so the next btnNet press opens URL
        ' entry.
        WebBrowser1.Navigate(strURL)

    End Sub

End Class
