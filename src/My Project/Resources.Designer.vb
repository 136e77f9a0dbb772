Namespace My.Resources

    'プロジェクトの画像リソース（melsator907R: 電話の外観）
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("keitai.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property melsator907R() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("melsator907R"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
