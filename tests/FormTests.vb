'Form1 の各動作を、フォーム自身のハンドラを通して確かめる
Public Class FormTests

    'コントロールの OnXxx（Click, MouseDown など）を呼び、フォームのハンドラに届ける
    Private Sub Fire(ByVal target As Object, ByVal name As String, ByVal e As EventArgs)
        target.GetType().GetMethod("On" & name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    Private ReadOnly appPath As String = IO.Path.GetDirectoryName(GetType(keitai.Form1).Assembly.Location)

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
