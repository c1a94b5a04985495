Namespace My.Resources

    '厳密に型指定されたリソース クラス（My/Resources.resx）
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LTSJText.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        'ストロークフォント（Resources/KST32B.dat）
        Friend ReadOnly Property KST32B() As Byte()
            Get
                Return CType(ResourceManager.GetObject("KST32B"), Byte())
            End Get
        End Property

        '変換終了の音
        Friend ReadOnly Property チャイム() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("チャイム")
            End Get
        End Property

        '.asc 以外のファイルの音
        Friend ReadOnly Property ブー() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("ブー")
            End Get
        End Property
    End Module
End Namespace
