Namespace My.Resources

    ''' <summary>The project's resources (My Project\Resources.resx): the pictures of the forms and the products.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("RenvoLio.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Armstrong_CoolZone_152() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Armstrong_CoolZone_152"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CYDAFEN_Logo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CYDAFEN_Logo"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RAL() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RAL"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RALLETEC_aug12_2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RALLETEC_aug12_2"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Scherff_152() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Scherff_152"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TasRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TasRed"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Title___tag_line() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Title___tag_line"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brick_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("brick_add"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ebb_152() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ebb_152"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ralletec_152() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ralletec_152"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rigips_152() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rigips_152"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sg_weber_152() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sg_weber_152"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
