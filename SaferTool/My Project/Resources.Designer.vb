Namespace My.Resources

    ''' <summary>
    ''' The images in Resources.resx, looked up by name.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private _ResourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _ResourceManager Is Nothing Then
                    _ResourceManager = New Global.System.Resources.ResourceManager("SaferTool.Resources", GetType(Resources).Assembly)
                End If
                Return _ResourceManager
            End Get
        End Property

        Friend ReadOnly Property BlankFormBackground300() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BlankFormBackground300"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Close() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Close"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ControlBackGround() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ControlBackGround"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetReport() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GetReport"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Help() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
