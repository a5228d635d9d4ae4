Namespace My.Resources

    ''' <summary>The project's resources (My Project\Resources.resx): the pictures of the forms.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SolvaRex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _1101_logo_tornera_final() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1101_logo_tornera_final"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CYDAFEN_Logo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CYDAFEN_Logo"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Panneau_zoom() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Panneau_zoom"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TasRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TasRed"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brick_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("brick_add"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
