Namespace My.Resources

    'Strongly typed access to Resources.resx
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Lyon.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property drum0() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum0"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property drum1() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum1"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property drum2() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum2"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property player() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("player"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property drum4() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum4"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property drum5() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum5"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property drum6() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum6"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property drum7() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum7"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property drum8() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum8"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property drum9() As Global.System.IO.MemoryStream
            Get
                Return New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject("drum9"), Byte()))
            End Get
        End Property

        Friend ReadOnly Property ZZT() As Byte()
            Get
                Return CType(ResourceManager.GetObject("ZZT"), Byte())
            End Get
        End Property

        Friend ReadOnly Property Font() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Font"), Byte())
            End Get
        End Property

        Friend ReadOnly Property Lyon() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Lyon"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
