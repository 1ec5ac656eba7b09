Namespace My.Resources

    ''' <summary>
    ''' The program's images, read from My Project/Resources.resx (this module is kept by hand).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager = Nothing

        ''' <summary>
        ''' The resource manager of this module, created on first use.
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SOLVOFEN.Farms.Setup.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

#Region "Images"

        Friend ReadOnly Property About() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("About"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChangeProject() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChangeProject"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FarmsParcelGlyph32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FarmsParcelGlyph32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GDBConnection() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GDBConnection"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GDBConnectionFailed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GDBConnectionFailed"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GDBConnectionOK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GDBConnectionOK"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Help() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NavigateBack() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NavigateBack"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NavigateFinish() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NavigateFinish"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NavigateNext() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NavigateNext"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OverlayLayerAdd() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OverlayLayerAdd"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OverlayLayerEdit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OverlayLayerEdit"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OverlayLayerRemove() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OverlayLayerRemove"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PbaConnectionAdd() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PbaConnectionAdd"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PbaConnectionEdit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PbaConnectionEdit"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PbaConnectionFailed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PbaConnectionFailed"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PbaConnectionOK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PbaConnectionOK"), System.Drawing.Bitmap)
            End Get
        End Property

#End Region

    End Module

End Namespace
