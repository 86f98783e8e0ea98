Namespace My.Resources

    ''' <summary>The images of Resources.resx.</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("ArcMapClassGeODin.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property cboComTools_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cboComTools_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cmdComToolHotlink_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cmdComToolHotlink_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cmdComToolLayout_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cmdComToolLayout_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cmdComToolLayoutExclamation_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cmdComToolLayoutExclamation_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cmdComToolSelection_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cmdComToolSelection_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cmdXtnExplorer_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cmdXtnExplorer_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GeODinXtnStandardConnection() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GeODinXtnStandardConnection"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GeODinXtnStandardConnectionBroken() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GeODinXtnStandardConnectionBroken"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CommonOpen_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CommonOpen_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
