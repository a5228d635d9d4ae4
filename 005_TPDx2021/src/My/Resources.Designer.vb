Namespace My.Resources

    ''' <summary>The project's resources (My\Resources.resx): texts and images looked up by key.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("TPDx2021.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property bin() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bin"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property point_add() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("point_add"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property point_delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("point_delete"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
