'代替（stand-in）: Mono の Visual Basic ランタイムでは、showUI=True の My.Computer.Network.UploadFile が
'NullReferenceException を投げる（進行状況ダイアログが作られない）。Windows 以外で作る keitai にだけ入り、
'keitai が呼ぶ形の UploadFile を、ダイアログを出さずにアップロードする。
Namespace My

    Partial Friend Class MyComputer
        Private myNetwork As New NetworkWithoutDialog

        Public Shadows ReadOnly Property Network() As NetworkWithoutDialog
            Get
                Return myNetwork
            End Get
        End Property
    End Class

    Friend Class NetworkWithoutDialog
        Inherits Microsoft.VisualBasic.Devices.Network

        Public Overloads Sub UploadFile(ByVal sourceFileName As String, ByVal address As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal onUserCancel As FileIO.UICancelOption)
            ' Ignores showUI; the real UploadFile shows a progress dialog for True.
            MyBase.UploadFile(sourceFileName, address, userName, password, False, connectionTimeout, onUserCancel)
        End Sub
    End Class

End Namespace
